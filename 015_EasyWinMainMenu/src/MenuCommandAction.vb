' Provides a clickable menu command control whose hover effect and click action are set through
' properties. On hover it either nudges itself 2 pixels up and right (MoveUp) or swaps to the
' Active image, colours and font and back to the Fixed ones (Fixed). MoveUp nudges are limited by
' MoveCount, which Timer1 resets. A click is dispatched on ActiveCommandID, written as
' prefix:argument, to open user, base-data, bill, report or filter windows, start a URL looked up
' in the database, show a navigation layer, or pass a command name to IEventHandler.
Imports Easy.Win.EasyBase

Public Class MenuCommandAction

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Expected in the form prefix:argument; an empty value makes a click raise a command named
    ''' after the control instead.
    ''' </summary>
    Private m_ActiveCommandID As String
    Public Property ActiveCommandID() As String
        Get
            Return Me.m_ActiveCommandID
        End Get
        Set(ByVal Value As String)
            Me.m_ActiveCommandID = Value
        End Set
    End Property
    Private m_ActiveCommandText As String
    Public ReadOnly Property ActiveCommandText() As String
        Get
            Return Me.m_ActiveCommandText
        End Get
    End Property
    ''' <summary>
    ''' Counts MoveUp hover cycles; once it reaches 50 the control stops moving until Timer1 resets
    ''' it to 0.
    ''' </summary>
    Private MoveCount As Short
    Private m_UserText As String
    ''' <summary>
    ''' A non-empty UserText overrides ActiveCommandText as the caption, but only while ShowLabel is
    ''' true.
    ''' </summary>
    Public Property UserText() As String
        Get
            Return Me.m_UserText
        End Get
        Set(ByVal Value As String)
            Me.m_UserText = Value
            If Me.m_ShowLabel Then
                If Me.m_UserText <> "" Then
                    Me.Text = Value
                Else
                    Me.Text = Me.m_ActiveCommandText
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to true; when false the caption is blanked, and the stored UserText is re-applied
    ''' once the label is shown again.
    ''' </summary>
    Private m_ShowLabel As Boolean = True
    Public Property ShowLabel() As Boolean
        Get
            Return Me.m_ShowLabel
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ShowLabel = Value
            If Me.m_ShowLabel Then
                If Me.m_UserText <> "" Then
                    Me.Text = Me.m_UserText
                Else
                    Me.Text = Me.m_ActiveCommandText
                End If
            Else
                Me.Text = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hold the position saved on MouseEnter and restored on MouseLeave, so repeated nudges cannot
    ''' pile up.
    ''' </summary>
    Private FixedTop As Integer
    Private FixedLeft As Integer
    Private Sub MenuCommandAction_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Example: at Top 100 and Left 20, entering moves the control to Top 98 and Left 22;
        ' leaving puts it back at 100/20, adds 1 to MoveCount and starts Timer1.
        If Me.m_ActiveStyle = MenuCommandAction.ActiveStyleEnum.MoveUp Then
            If MoveCount < 50 Then
                Me.FixedTop = Me.Top
                Me.FixedLeft = Me.Left
                Me.Top = Me.Top - 2
                Me.Left = Me.Left + 2
            End If
        Else
            ' The image is swapped only if an active image exists, but the colours and font are
            ' always replaced by their Active values.
            If Not (Me.ActiveImage Is Nothing) Then
                Me.Image = Me.ActiveImage
            End If
            Me.BackColor = Me.ActiveBackColor
            Me.ForeColor = Me.ActiveForeColor
            Me.Font = Me.ActiveFont
        End If
    End Sub
    Private Sub MenuCommandAction_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        If Me.m_ActiveStyle = MenuCommandAction.ActiveStyleEnum.MoveUp Then
            If MoveCount < 50 Then
                Me.Top = Me.FixedTop
                Me.Left = Me.FixedLeft
                MoveCount = MoveCount + 1
                Me.Timer1.Enabled = True
            End If
        Else
            ' Restores the Fixed values that the Fixed* setters recorded.
            Me.Image = Me.m_FixedImage
            Me.BackColor = Me.m_FixedBackColor
            Me.ForeColor = Me.m_FixedForeColor
            Me.Font = Me.m_FixedFont
        End If

    End Sub
    Private Sub MenuCommandAction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Dim s As String
        ' With no command ID, a named control raises a command click carrying its own Name; an
        ' unnamed control does nothing.
        If Me.m_ActiveCommandID = "" Then
            If Me.Name <> "" Then
                Dim ee As EventHandler.CommandClickEventArgs
                ee = New EventHandler.CommandClickEventArgs
                ee._CommandName = Me.Name
                IEventHandler._CommandClick(Me, ee)
                ee = Nothing
            End If
        Else
            ' Splits at the first colon. Example: "Basic:t_Item" gives prefix "Basic" and argument
            ' "t_Item"; ":UserMgr" gives an empty prefix and the built-in command "UserMgr".
            s = Mid(Me.m_ActiveCommandID, InStr(Me.m_ActiveCommandID, ":") + 1)
            Select Case Strings.Left(Me.m_ActiveCommandID, InStr(Me.m_ActiveCommandID, ":") - 1)
                Case ""
                    Select Case s
                        Case "UserMgr"
                            EasyUser.ShowUser(Me.FindForm)
                        Case "UserEntrustMgr"
                            EasyUser.UserEntrustMgr()
                        Case "AccountMgr"
                            EasyUser.AccountMgr(Me.FindForm)
                        Case "CodeFormatSet"
                            EasyUser.DataCodeFormatSet(Me.FindForm)
                        Case "BasicSet"
                            ' The window opens under the shared tab control unless the layout is
                            ' WindowsTask or there is no tab control, in which case this control's
                            ' form is used; Basic, Template-List and FilterExpand follow the same
                            ' rule.
                            If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse ModMainMenu.MdiTabControl Is Nothing Then
                                EasyBase.Show(Me.FindForm)
                            Else
                                EasyBase.Show(ModMainMenu.MdiTabControl)
                            End If
                    End Select
                Case "Basic"
                    If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse ModMainMenu.MdiTabControl Is Nothing Then
                        EasyBase.BaseManager(Me.FindForm, s, "", "", "", Nothing)
                    Else
                        EasyBase.BaseManager(ModMainMenu.MdiTabControl, s, "", "", "", Nothing)
                    End If
                Case "Ass"
                    ' Opens t_SubMessage filtered by FTypeID equal to the argument; single quotes
                    ' are doubled so the argument stays inside the SQL string literal, as in the
                    ' lookups below.
                    EasyBase.BaseManager(Me.FindForm, "t_SubMessage", "FTypeID='" & Replace(s, "'", "''") & "'", "", "", Nothing)
                Case "Template"
                    MiriBex.ShowBill(s, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing)
                Case "Template-List"
                    ' The list's retrieve-after-open mode comes from the template's t_m_form row.
                    Dim mode As MiriBex.RetrieveAfterOpenEnum = ModMainMenu.Cnn.GetSingleValue("Select FListRetrieveAfterOpen from t_m_form Where FTemplateID='" & Replace(s, "'", "''") & "'")
                    If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse ModMainMenu.MdiTabControl Is Nothing Then
                        MiriBex.BillList(Me.FindForm, s, Nothing, "列表", mode)
                    Else
                        MiriBex.BillList(ModMainMenu.MdiTabControl, s, Nothing, "列表", mode)
                    End If
                Case "Report"
                    EasyReport.ShowReport(s, Nothing)
                Case "UDFBill"
                    Dim url As String
                    ' A non-empty FUserSourceString is started as a process; an empty one raises a
                    ' command click named after the argument. Any exception from starting the
                    ' process is caught and nothing else happens.
                    url = ModMainMenu.Cnn.GetSingleValue("Select IsNull(FUserSourceString,'') from t_m_form Where FTemplateID='" & Replace(s, "'", "''") & "'")
                    If url = "" Then
                        Dim ee As EventHandler.CommandClickEventArgs
                        ee = New EventHandler.CommandClickEventArgs
                        ee._CommandName = s
                        IEventHandler._CommandClick(Me, ee)
                        ee = Nothing
                    Else
                        Try
                            System.Diagnostics.Process.Start(url)
                        Catch ex As System.Exception
                        End Try
                    End If
                Case "UDFReport"
                    Dim url As String
                    ' Same pattern as UDFBill, using the report's FFilterSQLDefault column as the
                    ' target.
                    url = ModMainMenu.Cnn.GetSingleValue("Select isnull(FFilterSQLDefault,'') from t_r_main Where FReportID='" & Replace(s, "'", "''") & "'")
                    If url = "" Then
                        Dim ee As EventHandler.CommandClickEventArgs
                        ee = New EventHandler.CommandClickEventArgs
                        ee._CommandName = s
                        IEventHandler._CommandClick(Me, ee)
                        ee = Nothing
                    Else
                        Try
                            System.Diagnostics.Process.Start(url)
                        Catch ex As System.Exception
                        End Try
                    End If

                Case "UDF"
                    Dim url As String
                    ' Same pattern, using FNavigateUrl of the matching row in
                    ' t_menu_tvw_udf_command.
                    url = Cnn.GetSingleValue("Select FNavigateUrl from t_menu_tvw_udf_command Where FCommandName='" & Replace(s, "'", "''") & "'")
                    If url = "" Then
                        Dim ee As EventHandler.CommandClickEventArgs
                        ee = New EventHandler.CommandClickEventArgs
                        ee._CommandName = s
                        IEventHandler._CommandClick(Me, ee)
                        ee = Nothing
                    Else
                        Try
                            System.Diagnostics.Process.Start(url)
                        Catch ex As System.Exception
                        End Try
                    End If
                Case "FilterExpand"
                    If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse ModMainMenu.MdiTabControl Is Nothing Then
                        OpenFilterExpand(Me.FindForm, s)
                    Else
                        OpenFilterExpand(ModMainMenu.MdiTabControl, s)
                    End If
                Case "Layer"
                    Dim container As Object
                    ' Starts two levels up and walks the parent chain to the first
                    ' NavigationPanel, calling ShowLayer late-bound; if no panel is found, nothing
                    ' happens.
                    container = Me.Parent.Parent
                    Do While container IsNot Nothing
                        If TypeOf (container) Is NavigationPanel Then
                            container.ShowLayer(s)
                            Exit Do
                        End If
                        container = container.Parent
                    Loop
            End Select

        End If
    End Sub
    ''' <summary>
    ''' MoveUp has the value 0, so a new control starts in MoveUp style.
    ''' </summary>
    Public Enum ActiveStyleEnum As Integer
        MoveUp
        Fixed
    End Enum
    Private m_ActiveStyle As ActiveStyleEnum
    Public Property ActiveStyle() As ActiveStyleEnum
        Get
            Return Me.m_ActiveStyle
        End Get
        Set(ByVal Value As ActiveStyleEnum)
            Me.m_ActiveStyle = Value
        End Set
    End Property
    Private m_FixedImage As Image
    Private m_ActiveImage As Image
    ''' <summary>
    ''' Fixed* setters apply their value at once and are what MouseLeave restores; Active* setters
    ''' only store the value for MouseEnter.
    ''' </summary>
    Public Property FixedImage() As Image
        Get
            Return Me.m_FixedImage
        End Get
        Set(ByVal Value As Image)
            Me.m_FixedImage = Value
            Me.Image = Value
        End Set
    End Property
    Public Property ActiveImage() As Image
        Get
            Return Me.m_ActiveImage
        End Get
        Set(ByVal Value As Image)
            Me.m_ActiveImage = Value
        End Set
    End Property
    Private m_FixedBackColor, m_ActiveBackColor, m_FixedForeColor, m_ActiveForeColor As Color
    Public Property FixedBackColor() As Color
        Get
            Return Me.m_FixedBackColor
        End Get
        Set(ByVal Value As Color)
            Me.m_FixedBackColor = Value
            Me.BackColor = Value
        End Set
    End Property
    Public Property ActiveBackColor() As Color
        Get
            Return Me.m_ActiveBackColor
        End Get
        Set(ByVal Value As Color)
            Me.m_ActiveBackColor = Value
        End Set
    End Property
    Public Property FixedForeColor() As Color
        Get
            Return Me.m_FixedForeColor
        End Get
        Set(ByVal Value As Color)
            Me.m_FixedForeColor = Value
            Me.ForeColor = Value
        End Set
    End Property
    Public Property ActiveForeColor() As Color
        Get
            Return Me.m_ActiveForeColor
        End Get
        Set(ByVal Value As Color)
            Me.m_ActiveForeColor = Value
        End Set
    End Property
    Private m_FixedFont, m_ActiveFont As Font
    Public Property FixedFont() As Font
        Get
            Return Me.m_FixedFont
        End Get
        Set(ByVal Value As Font)
            Me.m_FixedFont = Value
            Me.Font = Value
        End Set
    End Property
    Public Property ActiveFont() As Font
        Get
            Return Me.m_ActiveFont
        End Get
        Set(ByVal Value As Font)
            Me.m_ActiveFont = Value
        End Set
    End Property
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.MoveCount = 0
        ' sender is Timer1, so the timer stops after one tick and MoveUp hovering can resume.
        sender.Enabled = False
    End Sub
End Class
