' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): the command holder of a form, its
' command list, the shortcut keys of its commands and the periodic CommandStateQuery of its commands.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    ''' <summary>Holds a form's commands; raises CommandClick after any of them is clicked.</summary>
    <ToolboxItem(False)> _
    Public Class C1CommandHolder
        Inherits Component
        Implements ISupportInitialize, IMessageFilter

        Private Const WM_KEYDOWN As Integer = &H100
        Private Const WM_SYSKEYDOWN As Integer = &H104

        Private ReadOnly m_Commands As C1Commands
        Private m_Owner As Control
        Private m_ImageList As ImageList
        Private m_LookAndFeel As LookAndFeelEnum = LookAndFeelEnum.Default
        Private m_Filtering As Boolean
        Private WithEvents m_Timer As Timer
        ''' <summary>The main menus and toolbars that show this holder's commands.</summary>
        Friend ReadOnly Bars As New List(Of ToolStrip)

        ''' <summary>Raised after a command of this holder has raised its Click.</summary>
        Public Event CommandClick As CommandClickEventHandler

        Public Sub New()
            m_Commands = New C1Commands(Me)
        End Sub

        Public ReadOnly Property Commands() As C1Commands
            Get
                Return m_Commands
            End Get
        End Property

        ''' <summary>The form (or user control) whose keys run the commands' shortcuts.</summary>
        Public Property Owner() As Control
            Get
                Return m_Owner
            End Get
            Set(ByVal value As Control)
                If m_Owner IsNot Nothing Then RemoveHandler m_Owner.Disposed, AddressOf OwnerDisposed
                m_Owner = value
                If m_Owner IsNot Nothing Then
                    AddHandler m_Owner.Disposed, AddressOf OwnerDisposed
                    Start()
                End If
            End Set
        End Property

        ''' <summary>Images of the commands' ImageIndex.</summary>
        Public Property ImageList() As ImageList
            Get
                Return m_ImageList
            End Get
            Set(ByVal value As ImageList)
                m_ImageList = value
                For Each c As C1Command In m_Commands
                    c.Changed()
                Next
            End Set
        End Property

        ''' <summary>Drawing style of the menus and toolbars: Classic draws them as the system does.</summary>
        Public Property LookAndFeel() As LookAndFeelEnum
            Get
                Return m_LookAndFeel
            End Get
            Set(ByVal value As LookAndFeelEnum)
                m_LookAndFeel = value
                For Each bar As ToolStrip In Bars
                    ApplyLook(bar)
                Next
            End Set
        End Property

        Friend Sub ApplyLook(ByVal bar As ToolStrip)
            bar.RenderMode = If(m_LookAndFeel = LookAndFeelEnum.Classic, ToolStripRenderMode.System, ToolStripRenderMode.ManagerRenderMode)
        End Sub

        Friend Sub AttachBar(ByVal bar As ToolStrip)
            If Not Bars.Contains(bar) Then Bars.Add(bar)
            ApplyLook(bar)
            Start()
        End Sub

        Friend Sub DetachBar(ByVal bar As ToolStrip)
            Bars.Remove(bar)
        End Sub

        Friend Sub RaiseCommandClick(ByVal command As C1Command, ByVal e As ClickEventArgs)
            RaiseEvent CommandClick(Me, New CommandClickEventArgs(command, e))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The form whose keys and visibility count for this holder.</summary>
        Private Function OwnerForm() As Form
            If m_Owner IsNot Nothing Then
                If TypeOf m_Owner Is Form Then Return CType(m_Owner, Form)
                Return m_Owner.FindForm()
            End If
            For Each bar As ToolStrip In Bars
                Dim f As Form = bar.FindForm()
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function

        ''' <summary>Starts the shortcut filter and the state-query timer.</summary>
        Private Sub Start()
            If Not m_Filtering Then
                Application.AddMessageFilter(Me)
                m_Filtering = True
            End If
            If m_Timer Is Nothing Then
                m_Timer = New Timer()
                m_Timer.Interval = 300
                m_Timer.Start()
            End If
        End Sub

        Private Sub [Stop]()
            If m_Filtering Then
                Application.RemoveMessageFilter(Me)
                m_Filtering = False
            End If
            If m_Timer IsNot Nothing Then
                m_Timer.Dispose()
                m_Timer = Nothing
            End If
        End Sub

        Private Sub OwnerDisposed(ByVal sender As Object, ByVal e As EventArgs)
            [Stop]()
        End Sub

        ''' <summary>While the form shows, asks the CommandStateQuery handlers of the commands (not menus) for their state.</summary>
        Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            Dim f As Form = OwnerForm()
            If f Is Nothing AndAlso m_Owner Is Nothing AndAlso Bars.Count = 0 OrElse f IsNot Nothing AndAlso f.IsDisposed Then
                [Stop]()
                Return
            End If
            If f Is Nothing OrElse Not f.Visible Then Return
            For Each c As C1Command In m_Commands.ToArray()
                If Not TypeOf c Is C1CommandMenu AndAlso c.HasStateQuery() Then
                    ' A handler that fails now is asked again at the next tick.
                    Try
                        c.QueryState()
                    Catch ex As Exception
                        Debug.WriteLine(ex.Message)
                    End Try
                End If
            Next
        End Sub

        ''' <summary>Runs the command whose Shortcut is the key pressed in this holder's form.</summary>
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
            Dim keyData As Keys = CType(m.WParam.ToInt64() And &HFFFF, Keys) Or Control.ModifierKeys
            Dim target As C1Command = Nothing
            For Each c As C1Command In m_Commands
                If c.Shortcut <> Shortcut.None AndAlso CType(c.Shortcut, Keys) = keyData Then
                    target = c
                    Exit For
                End If
            Next
            If target Is Nothing Then Return False
            Dim f As Form = OwnerForm()
            Dim focused As Control = Control.FromChildHandle(m.HWnd)
            If f Is Nothing OrElse focused Is Nothing Then Return False
            Dim ff As Form = focused.FindForm()
            If ff IsNot f AndAlso (ff Is Nothing OrElse ff.MdiParent IsNot f) Then Return False
            If Not f.Enabled Then Return False
            target.QueryState()
            If Not target.Visible OrElse Not target.Enabled Then Return False
            f.BeginInvoke(New Action(Sub() target.Invoke(ClickSourceEnum.Keyboard, Nothing)))
            Return True
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then [Stop]()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>The commands of a holder (an ArrayList: the program casts it to one); Item takes an index or a Name.</summary>
    Public Class C1Commands
        Inherits ArrayList

        Private ReadOnly m_Holder As C1CommandHolder

        Friend Sub New(ByVal holder As C1CommandHolder)
            m_Holder = holder
        End Sub

        ''' <summary>The command at an index, or the command with a name (Nothing when none has it).</summary>
        Default Public Shadows ReadOnly Property Item(ByVal key As Object) As C1Command
            Get
                If TypeOf key Is String Then
                    Dim i As Integer = IndexOfKey(CStr(key))
                    If i < 0 Then Return Nothing
                    Return CType(MyBase.Item(i), C1Command)
                End If
                Return CType(MyBase.Item(CInt(key)), C1Command)
            End Get
        End Property

        Public Overrides Function Add(ByVal value As Object) As Integer
            Dim c As C1Command = TryCast(value, C1Command)
            If c Is Nothing Then Throw New ArgumentException("A C1Command is expected.")
            Dim i As Integer = MyBase.Add(c)
            c.Holder = m_Holder
            c.Changed()
            Return i
        End Function

        Public Overrides Sub Remove(ByVal obj As Object)
            Dim i As Integer = IndexOf(obj)
            If i >= 0 Then RemoveAt(i)
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            Dim c As C1Command = Item(index)
            MyBase.RemoveAt(index)
            If c.Holder Is m_Holder Then c.Holder = Nothing
        End Sub

        ''' <summary>Index of the command with this Name (case ignored), or -1.</summary>
        Public Function IndexOfKey(ByVal name As String) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(CType(MyBase.Item(i), C1Command).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Friend Shadows Function ToArray() As C1Command()
            Return CType(MyBase.ToArray(GetType(C1Command)), C1Command())
        End Function
    End Class

End Namespace
