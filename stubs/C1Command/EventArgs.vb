' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): event data and handlers of commands,
' command holders and docking tabs.
Namespace C1.Win.C1Command

    Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As ClickEventArgs)
    Public Delegate Sub CommandClickEventHandler(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Public Delegate Sub CommandStateQueryEventHandler(ByVal sender As Object, ByVal e As CommandStateQueryEventArgs)
    Public Delegate Sub DropDownEventHandler(ByVal sender As Object, ByVal e As DropDownEventArgs)
    Public Delegate Sub SelectedIndexChangingEventHandler(ByVal sender As Object, ByVal e As SelectedIndexChangingEventArgs)

    ''' <summary>Data of a command's Click: how it was invoked and through which link.</summary>
    Public Class ClickEventArgs
        Inherits EventArgs

        Private ReadOnly m_Source As ClickSourceEnum
        Private ReadOnly m_CallerLink As C1CommandLink
        Private ReadOnly m_Caller As Object

        Public Sub New(ByVal source As ClickSourceEnum, ByVal callerLink As C1CommandLink, ByVal caller As Object)
            m_Source = source
            m_CallerLink = callerLink
            m_Caller = caller
        End Sub

        ''' <summary>The link (menu item, toolbar button) that was clicked; Nothing for a shortcut key.</summary>
        Public ReadOnly Property CallerLink() As C1CommandLink
            Get
                Return m_CallerLink
            End Get
        End Property
    End Class

    ''' <summary>Data of a command holder's CommandClick: the command that was invoked.</summary>
    Public Class CommandClickEventArgs
        Inherits EventArgs

        Private ReadOnly m_Command As C1Command
        Private ReadOnly m_Click As ClickEventArgs

        Public Sub New(ByVal command As C1Command, ByVal e As ClickEventArgs)
            m_Command = command
            m_Click = e
        End Sub

        Public ReadOnly Property Command() As C1Command
            Get
                Return m_Command
            End Get
        End Property
    End Class

    ''' <summary>Asks a command's handler for its current state; Enabled starts as the command's own.</summary>
    Public Class CommandStateQueryEventArgs
        Inherits EventArgs

        Private m_Enabled As Boolean

        Public Sub New(ByVal enabled As Boolean)
            m_Enabled = enabled
        End Sub

        Public Property Enabled() As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value
            End Set
        End Property
    End Class

    ''' <summary>Data of a drop-down button's arrow click: the link and its button's rectangle.</summary>
    Public Class DropDownEventArgs
        Inherits EventArgs

        Private ReadOnly m_CallerLink As C1CommandLink
        Private ReadOnly m_LinkRect As Rectangle

        Public Sub New(ByVal callerLink As C1CommandLink, ByVal linkRect As Rectangle)
            m_CallerLink = callerLink
            m_LinkRect = linkRect
        End Sub

        Public ReadOnly Property CallerLink() As C1CommandLink
            Get
                Return m_CallerLink
            End Get
        End Property

        ''' <summary>The button's rectangle in screen coordinates.</summary>
        Public ReadOnly Property LinkRect() As Rectangle
            Get
                Return m_LinkRect
            End Get
        End Property
    End Class

    ''' <summary>Raised by a docking tab before another page is selected.</summary>
    Public Class SelectedIndexChangingEventArgs
        Inherits EventArgs
    End Class

End Namespace
