' Part of the DataWindow user control that moves between records by primary key, hands out editor
' controls by name with their expected types, follows the user's language and skin changes,
' rescales child controls on resize, and re-raises editor key presses as its own event. Every
' record move goes through MoveToRecord: it stores m_CurDataID, calls ReadData, switches to browse
' mode with SetVisible and raises RecordChanged. RefreshData first re-queries the database to
' check that the current key still exists. The resize code depends on the stored layout arrays
' (nTop, nLeft, nHeight, nWidth) and on nFormWidth and nFormHeight having been filled beforehand.
Imports Easy.Win
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.Input
Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

#Region "公有事件"
    ''' <summary>
    ''' Raised by EasyBaseItem_KeyPress for each key press it receives from an editor, so handlers
    ''' can inspect the key and set Handled.
    ''' </summary>
    Public Event BaseItemKeyPress As BaseItemKeyPressEventHandler
#End Region

#Region "基本变量"
    '组件集合，用于递归处理属性、起始Tab顺序等
    '保存数据时更新的表
    '数据源
    '控制调整控件大小的方案
#End Region

#Region "私有事件"
    ''' <summary>
    ''' Assigned in DataWindow_Load only when a skin exists. Without a skin, this instance never
    ''' receives LanguageChanged or SkinChanged.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
#End Region

#Region "基本事件"
#End Region

#Region "友元方法"
#End Region

#Region "查询语句定义"
#End Region

#Region "公有方法"
#End Region

#Region "公有属性"
#End Region

#Region "私有方法"
    '增加事件处理函数的原因是多个整体控件可以拖出多个实例，当某个实例销毁时，将EventHandler设置为Nothing将导致其它实例也不会响应 EventHandler.LanguageChanged ，
    '所以必须去掉所以监听器，才不会在销毁时为其它仍然存活的实例也抛出事件。
#End Region

#Region "控件事件"
#End Region
#Region "刷新记录 RefreshData()"
    ''' <summary>
    ''' 刷新记录
    ''' </summary>
    Public Sub RefreshData()
        Dim strSQL, strFixedFilter As String
        strFixedFilter = ""
        ' The database filter is added as it stands, while FixedAttachFilter is wrapped in
        ' parentheses so that an Or inside it stays grouped. For example, "A=1" and "B=2 Or C=3"
        ' give " And A=1 And (B=2 Or C=3)".
        If Me.DBFixedAttachFilter <> "" Then strFixedFilter = " And " & Me.DBFixedAttachFilter
        If Me.FixedAttachFilter <> "" Then strFixedFilter = strFixedFilter & " And (" & Me.FixedAttachFilter & ")"
        ' Reuses the text after the "from" keyword of m_SourceString, so the query checks the key
        ' against the same tables and joins as the source. Single quotes in the ID are doubled, so
        ' ab'c is sent as 'ab''c'.
        strSQL = "Select " & m_UpdateTableName & "." & m_DBPrimaryKey & " From " & Mid(Me.m_SourceString, EasyWhere.FindSQLWord(Me.m_SourceString, "from") + 6) & " Where " & m_UpdateTableName & "." & m_DBPrimaryKey & "='" & Replace(CStr(Me.CurDataID & ""), "'", "''") & "'" & strFixedFilter
        m_CurDataID = CnnAccount.GetSingleValue(strSQL)
        ' This is a string comparison, so a key such as "15" passes because "1" sorts after "0".
        If Me.CurDataID > "0" Then
            Call ReadData(Me, False, True)
        Else
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.RefreshDataNoExistsPrompt", "当前记录已不存在，系统将自动显示下一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            ' The record is gone, so the next record is shown instead. This passes False as the
            ' last argument to GetDataID, whereas the MoveData methods pass True.
            MoveToRecord(GetDataID(DirectionEnum.Next, Nothing, False))
        End If
        ' Both branches end in browse mode and raise RecordChanged, even when MoveToRecord
        ' returned early without loading anything.
        SetVisible(Me, OperateModeEnum.Brow)
        RaiseEvent RecordChanged(Me, New System.EventArgs)
    End Sub
#End Region

    Public Sub MoveToRecord(ByVal DataID As Object)
        MoveToRecord(DataID, False)
    End Sub
    Public Sub MoveToRecord(ByVal DataID As Object, ByVal IgnoreErr As Boolean)
        ' With late binding, comparing to Nothing also matches an empty string or a numeric zero.
        ' Any of those, or "0", leaves the current record, the mode and the event untouched.
        If DataID = Nothing Then
            Exit Sub
        ElseIf DataID = "0" Then
            Exit Sub
        End If
        ' The ID is stored before ReadData runs, because ReadData is handed only the control
        ' itself.
        m_CurDataID = DataID
        ReadData(Me, IgnoreErr, False)
        SetVisible(Me, OperateModeEnum.Brow)
        RaiseEvent RecordChanged(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Default indexer, so dw("Name") returns the editor. Combo boxes go through
    ''' GetBaseItemSourceString before they are returned, in the same way as in BaseItemValue and
    ''' BaseItemComboBox.
    ''' </summary>
    Default Public ReadOnly Property [BaseItemEditor](ByVal Name As String) As Object
        Get
            Dim Control As Object
            Control = ModDW.BaseItemEditor(Me, Name)
            If TypeOf Control Is EasyComboBox Then
                Call GetBaseItemSourceString(DirectCast(Control, EasyComboBox))
            End If
            Return Control
        End Get
    End Property

    ''' <summary>
    ''' Each navigation method asks GetDataID for the key in one direction. When it returns Nothing
    ''' or "0", MoveToRecord keeps the current record.
    ''' </summary>
    Public Sub MoveDataTop()
        MoveToRecord(GetDataID(DirectionEnum.Top, Nothing, True))
    End Sub

    Public Sub MoveDataPrior()
        MoveToRecord(GetDataID(DirectionEnum.Prior, Nothing, True))
    End Sub

    Public Sub MoveDataNext()
        MoveToRecord(GetDataID(DirectionEnum.Next, Nothing, True))
    End Sub

    Public Sub MoveDataEnd()
        MoveToRecord(GetDataID(DirectionEnum.End, Nothing, True))
    End Sub


#Region "公共属性"
    Public Property [BaseItemValue](ByVal Name As String) As Object
        Get
            ' The getter reads Value late-bound and does not call GetBaseItemSourceString first,
            ' unlike the setter.
            Return ModDW.BaseItemEditor(Me, Name).Value
        End Get
        Set(ByVal Value As Object)
            Dim Control As Object
            Control = ModDW.BaseItemEditor(Me, Name)
            If TypeOf Control Is EasyComboBox Then
                Call GetBaseItemSourceString(DirectCast(Control, EasyComboBox))
            End If
            Control.Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Like the typed accessors below, this returns Nothing when the name is empty or the editor
    ''' found is of another type.
    ''' </summary>
    Public ReadOnly Property [BaseItemComboBox](ByVal Name As String) As EasyComboBox
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyComboBox Then
                    Call GetBaseItemSourceString(DirectCast(Control, EasyComboBox))
                    Return Control
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike the combo box accessor, this returns the editor without any preparation.
    ''' </summary>
    Public ReadOnly Property [BaseItemTextBox](ByVal Name As String) As EasyTextBox
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyTextBox Then
                    Return Control
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemDatePicker](ByVal Name As String) As EasyDatePicker
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyDatePicker Then
                    Return Control
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemCheckBox](ByVal Name As String) As EasyCheckBox
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyCheckBox Then
                    Return Control
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemRadioButton](ByVal Name As String) As EasyRadioButton
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyRadioButton Then
                    Return Control
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemNumericBox](ByVal Name As String) As EasyNumericBox
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyNumericBox Then
                    Return Control
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Looks up only ControlsBaseByName and does not go through ModDW.BaseItemEditor, so a label is
    ''' found by control name alone.
    ''' </summary>
    Public ReadOnly Property [BaseItemLabel](ByVal Name As String) As EasyLabel
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ControlsBaseByName.Item(Name)
                If TypeOf Control Is EasyLabel Then
                    Return Control
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tries three lookups in order: by field name, then by control name, and finally a linear scan
    ''' of ControlsX that matches either DB_FieldName or Name case-insensitively. It returns Nothing
    ''' when all three fail.
    ''' </summary>
    Public ReadOnly Property [BaseItemImage](ByVal Name As String) As EasyImage
        Get
            Dim Control As Object
            Dim Obj As Object
            If Name <> "" Then
                Control = ControlsBaseByFieldName.Item(Name)
                If Control Is Nothing Then
                    Control = ControlsBaseByName.Item(Name)
                End If
                If TypeOf Control Is EasyImage Then
                    Return Control
                Else
                    For Each Obj In ControlsX
                        If TypeOf Obj Is EasyImage Then
                            If LCase(Obj.DB_FieldName) = LCase(Name) OrElse LCase(Obj.Name) = LCase(Name) Then
                                Return Obj
                            End If
                        End If
                    Next Obj
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemDocument](ByVal Name As String) As EasyDocument
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyDocument Then
                    Return Control
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemColor](ByVal Name As String) As EasyColor
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is EasyColor Then
                    Return Control
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemBarCode](ByVal Name As String) As BarCode
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is BarCode Then
                    Return Control
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [BaseItemBarCode2](ByVal Name As String) As BarCode2
        Get
            Dim Control As Object
            If Name <> "" Then
                Control = ModDW.BaseItemEditor(Me, Name)
                If TypeOf Control Is BarCode2 Then
                    Return Control
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Browsable(False) keeps this property out of the designer's property grid. The grid chosen
    ''' without a name is decided by ModDW.Grid.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Grid() As Win.EasyGrid
        Get
            Return ModDW.Grid(Me)
        End Get
    End Property

    Public ReadOnly Property [Grid](ByVal Name As String) As Win.EasyGrid
        Get
            Return ModDW.Grid(Me, Name)
        End Get
    End Property

    Public ReadOnly Property [TabControl](ByVal Name As String) As C1.Win.C1Command.C1DockingTab
        Get
            Return ModDW.TabControl(Me, Name)
        End Get
    End Property

    Public ReadOnly Property [GroupBox](ByVal Name As String) As System.Windows.Forms.GroupBox
        Get
            Return ModDW.GroupBox(Me, Name)
        End Get
    End Property

    Public ReadOnly Property [Button](ByVal Name As String) As Easy.Win.Input.Button
        Get
            Return ModDW.Button(Me, Name)
        End Get
    End Property

    Public ReadOnly Property [Panel](ByVal Name As String) As System.Windows.Forms.Panel
        Get
            Return ModDW.Panel(Me, Name)
        End Get
    End Property

    Public ReadOnly Property [SplitContainer](ByVal Name As String) As System.Windows.Forms.SplitContainer
        Get
            Return ModDW.SplitContainer(Me, Name)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Grids() As GridCollection
        Get
            Return ModDW.Grids(Me)
        End Get
    End Property

#End Region

#Region "用户事件处理方法"
    '用户语言及皮肤改变时，需改变所有控件的语言及皮肤
    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        ' Reapplies menu texts under the "Bill.Component.DataWindow.Menu" key prefix whenever the
        ' user's language changes.
        EasyUser.SetCommandLanguage("Bill.Component.DataWindow.Menu", C1CommandHolder1)
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        ' Unlike DataWindow_Load, this always overwrites Page.BackColor, whatever colour was set
        ' at design time.
        Page.BackColor = e.NewSkin.ContainerBackColor
        Page.BorderStyle = e.NewSkin.ControlBorderStyle
        C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel
        C1ToolBarImage.BackColor = e.NewSkin.CommandBackColor
        C1ContextMenuImage.BackColor = e.NewSkin.CommandBackColor
        Dim Obj As Object
        ' Only grids and docking tabs in ControlsX get the new skin. Other controls keep their
        ' colours.
        For Each Obj In ControlsX
            If TypeOf Obj Is Win.EasyGrid Then
                e.NewSkin.GridStyle.SetSkin(DirectCast(Obj, Win.EasyGrid))
            ElseIf TypeOf Obj Is C1.Win.C1Command.C1DockingTab Then
                e.NewSkin.TabControlStyle.SetSkin(DirectCast(Obj, C1.Win.C1Command.C1DockingTab))
            End If
        Next Obj
    End Sub
#End Region

#Region "控件事件处理方法"
    ''' <summary>
    ''' Setting the WithEvents fields to Nothing removes only this instance's handlers. The shared
    ''' handlers stay alive, so other DataWindow instances still receive their events.
    ''' </summary>
    Private Sub DataWindow_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.UserEvent = Nothing
        Me.BaseEvent = Nothing
    End Sub

    Private Sub DataWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If EasyUser.IsDefaultLanguage = False Then
            Call EasyUser.SetCommandLanguage("Bill.Component.DataWindow.Menu", C1CommandHolder1)
        End If
        If (EasyUser.Skin IsNot Nothing) Then
            ' The skin colour is applied only while the ARGB value is -1, so any other back colour
            ' chosen for the page is kept.
            If Page.BackColor.ToArgb = -1 Then
                Page.BackColor = EasyUser.Skin.ContainerBackColor '设置界面背景色
            End If
            Page.BorderStyle = EasyUser.Skin.ControlBorderStyle
            C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
            C1ToolBarImage.BackColor = EasyUser.Skin.CommandBackColor
            C1ContextMenuImage.BackColor = EasyUser.Skin.CommandBackColor
            Me.UserEvent = EasyUser.EventHandler
        End If
        ' BaseEvent is hooked whether or not a skin exists.
        Me.BaseEvent = EasyBase.EventHandler


        ' When ClientSN is empty and CnnMain is set, CheckEnabled is called, and any non-negative
        ' result shows FrmAbout modally. The form is then disposed.
        If EasyUser.ClientSN = "" AndAlso Not (CnnMain Is Nothing) Then
            Dim lngEnabled As Integer
            lngEnabled = EasyUser.CheckEnabled()
            If lngEnabled >= 0 Then
                Dim Frm As FrmAbout
                Frm = New FrmAbout
                Frm.ShowDialog()
                Frm.Dispose()
                Frm = Nothing
            End If
        End If
    End Sub

    Private Sub DataWindow_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim i As Integer
        Dim nOffsetX As Double
        Dim nOffsetY As Double
        Dim nScaleX As Double
        Dim nScaleY As Double
        Select Case Me.ScaleControlStyle
            Case 0
                ' A zero nFormWidth means no original size was recorded. Exiting here avoids
                ' scaling with a zero ratio.
                If nFormWidth = 0 Then Exit Sub
                Page.SuspendLayout()
                ' The ratio is the recorded size divided by the current page size. For example,
                ' with 800 recorded and a page 1000 wide, nOffsetX is 0.8, and a control recorded
                ' at Left 100 moves to Int(100 / 0.8) = 125.
                nOffsetY = nFormHeight / Page.Height
                nOffsetX = nFormWidth / Page.Width
                ' An error on one control only skips that statement, so the loop still reaches the
                ' remaining controls.
                On Error Resume Next
                For i = 0 To nNumOfControls
                    ' ControlsX is indexed from 1 while the layout arrays start at 0. The loop
                    ' runs to nNumOfControls inclusive.
                    With ControlsX.Item(i + 1)
                        ' Controls placed directly on Page are offset by AutoScrollPosition so
                        ' that they keep their place while the page is scrolled.
                        .Top = Int(nTop(i) / nOffsetY) + IIf(.Parent Is Page, Page.AutoScrollPosition.Y, 0)
                        .Left = Int(nLeft(i) / nOffsetX) + IIf(.Parent Is Page, Page.AutoScrollPosition.X, 0)
                        .Height = Int(nHeight(i) / nOffsetY)
                        .Width = Int(nWidth(i) / nOffsetX)
                    End With
                Next i
                Page.ResumeLayout()
            Case Else
                If nFormWidth = 0 Then Exit Sub
                Page.SuspendLayout()
                On Error Resume Next
                For i = 0 To nNumOfControls
                    With ControlsX.Item(i + 1)
                        ' In this mode, controls placed directly on Page are never moved. Only
                        ' children of an Easy Panel or GroupBox whose own ScaleControlStyle is not
                        ' 0 are rescaled.
                        If .Parent Is Page Then
                        ElseIf TypeOf .Parent Is Easy.Win.Input.Panel OrElse TypeOf .Parent Is Easy.Win.Input.GroupBox Then
                            '有Panel
                            If .Parent.ScaleControlStyle <> 0 Then
                                ' The scale comes from the parent's initial size against its
                                ' current size. For example, with InitWidth 200 and Width 400,
                                ' nScaleX is 0.5, so a recorded width of 50 becomes 100.
                                nScaleY = CDbl(.Parent.InitHeight / .Parent.Height)
                                nScaleX = CDbl(.Parent.InitWidth / .Parent.Width)
                                .Top = Int(nTop(i) / nScaleY)
                                .Left = Int(nLeft(i) / nScaleX)
                                .Height = Int(nHeight(i) / nScaleY)
                                .Width = Int(nWidth(i) / nScaleX)
                            End If
                        End If
                    End With
                Next i
                Page.ResumeLayout()
        End Select
    End Sub

    Friend Sub EasyBaseItem_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Arg As New BaseItemKeyPressEventArgs
        Arg.KeyChar = e.KeyChar
        Arg._Handled = e.Handled
        Arg._Editor = sender
        ' Falls back to DB_FieldName when the editor has no control name, so handlers always get
        ' some identifier.
        Arg._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
        RaiseEvent BaseItemKeyPress(Me, Arg)
        ' Copies Handled back after the event, so a handler that sets it suppresses the key in the
        ' original editor.
        e.Handled = Arg.Handled
        Arg = Nothing
    End Sub
#End Region

End Class
