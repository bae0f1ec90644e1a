' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): commands, command menus, context
' menus and commands that host a control. A command holds text, image and state; its links (menu items, toolbar
' buttons) show them and raise its Click.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    ''' <summary>An action with text, image, shortcut and state, shown by the links that point at it.</summary>
    <DefaultEvent("Click"), ToolboxItem(False)> _
    Public Class C1Command
        Inherits Component

        Private m_Name As String = ""
        Private m_Text As String = ""
        Private m_Category As String = ""
        Private m_ToolTipText As String = ""
        Private m_Enabled As Boolean = True
        Private m_Visible As Boolean = True
        Private m_Checked As Boolean
        Private m_Pressed As Boolean
        Private m_ImageIndex As Integer = -1
        Private m_Image As Image
        Private m_Icon As Icon
        Private m_Shortcut As Shortcut = Shortcut.None
        Private m_ShowShortcut As Boolean = True
        Private m_ShowTextAsToolTip As Boolean = True
        Private m_DropDown As Boolean
        Private m_ContextMenu As C1ContextMenu
        Private m_UserData As Object

        ''' <summary>The holder whose Commands list holds this command.</summary>
        Friend Holder As C1CommandHolder
        ''' <summary>The links that show this command.</summary>
        Friend ReadOnly Links As New List(Of C1CommandLink)

        Public Event Click As ClickEventHandler
        Public Event CommandStateQuery As CommandStateQueryEventHandler
        Public Event DropDownClicked As DropDownEventHandler
        Public Event PressedChanged As EventHandler

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = If(value, "")
            End Set
        End Property

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
                Changed()
            End Set
        End Property

        ''' <summary>Free text for the program (it keeps encoded settings here).</summary>
        Public Property Category() As String
            Get
                Return m_Category
            End Get
            Set(ByVal value As String)
                m_Category = If(value, "")
            End Set
        End Property

        Public Property ToolTipText() As String
            Get
                Return m_ToolTipText
            End Get
            Set(ByVal value As String)
                m_ToolTipText = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                If m_Enabled = value Then Return
                m_Enabled = value
                Changed()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If m_Visible = value Then Return
                m_Visible = value
                Changed()
            End Set
        End Property

        ''' <summary>Shows a check mark in menus.</summary>
        Public Property Checked() As Boolean
            Get
                Return m_Checked
            End Get
            Set(ByVal value As Boolean)
                If m_Checked = value Then Return
                m_Checked = value
                Changed()
            End Set
        End Property

        ''' <summary>Shows the command's toolbar buttons pressed in (and checked in menus).</summary>
        Public Property Pressed() As Boolean
            Get
                Return m_Pressed
            End Get
            Set(ByVal value As Boolean)
                If m_Pressed = value Then Return
                m_Pressed = value
                Changed()
                RaiseEvent PressedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Index of the image in the holder's ImageList (-1: none).</summary>
        Public Property ImageIndex() As Integer
            Get
                Return m_ImageIndex
            End Get
            Set(ByVal value As Integer)
                m_ImageIndex = value
                Changed()
            End Set
        End Property

        Public Property Image() As Image
            Get
                Return m_Image
            End Get
            Set(ByVal value As Image)
                m_Image = value
                Changed()
            End Set
        End Property

        Public Property Icon() As Icon
            Get
                Return m_Icon
            End Get
            Set(ByVal value As Icon)
                m_Icon = value
                Changed()
            End Set
        End Property

        ''' <summary>Key that invokes the command while its holder's form is active.</summary>
        Public Property Shortcut() As Shortcut
            Get
                Return m_Shortcut
            End Get
            Set(ByVal value As Shortcut)
                m_Shortcut = value
                Changed()
            End Set
        End Property

        ''' <summary>Whether menu items show the shortcut key.</summary>
        Public Property ShowShortcut() As Boolean
            Get
                Return m_ShowShortcut
            End Get
            Set(ByVal value As Boolean)
                m_ShowShortcut = value
                Changed()
            End Set
        End Property

        ''' <summary>Whether a button that shows no text gives its text as tool tip.</summary>
        Public Property ShowTextAsToolTip() As Boolean
            Get
                Return m_ShowTextAsToolTip
            End Get
            Set(ByVal value As Boolean)
                m_ShowTextAsToolTip = value
                Changed()
            End Set
        End Property

        ''' <summary>Whether toolbar buttons of this command have a drop-down arrow (raises DropDownClicked).</summary>
        Public Property DropDown() As Boolean
            Get
                Return m_DropDown
            End Get
            Set(ByVal value As Boolean)
                If m_DropDown = value Then Return
                m_DropDown = value
                RebuildLinks()
            End Set
        End Property

        ''' <summary>The menu a drop-down arrow of this command opens when no DropDownClicked handler does it.</summary>
        Public Property C1ContextMenu() As C1ContextMenu
            Get
                Return m_ContextMenu
            End Get
            Set(ByVal value As C1ContextMenu)
                m_ContextMenu = value
            End Set
        End Property

        ''' <summary>Free value for the program.</summary>
        Public Property UserData() As Object
            Get
                Return m_UserData
            End Get
            Set(ByVal value As Object)
                m_UserData = value
            End Set
        End Property

        ''' <summary>The image the links show: Image, else Icon, else the holder's ImageList entry.</summary>
        Friend Function GetImage() As Image
            If m_Image IsNot Nothing Then Return m_Image
            If m_Icon IsNot Nothing Then Return m_Icon.ToBitmap()
            If m_ImageIndex >= 0 AndAlso Holder IsNot Nothing AndAlso Holder.ImageList IsNot Nothing _
                AndAlso m_ImageIndex < Holder.ImageList.Images.Count Then
                Return Holder.ImageList.Images(m_ImageIndex)
            End If
            Return Nothing
        End Function

        ''' <summary>Updates every link's item after a change of text, image or state.</summary>
        Friend Sub Changed()
            For Each link As C1CommandLink In Links.ToArray()
                link.Refresh()
            Next
        End Sub

        ''' <summary>Rebuilds the bars that show this command (the kind of item changes).</summary>
        Friend Sub RebuildLinks()
            For Each link As C1CommandLink In Links.ToArray()
                If link.Owner IsNot Nothing Then link.Owner.LinksChanged()
            Next
        End Sub

        ''' <summary>Runs the command: raises Click, then the holder's CommandClick.</summary>
        Friend Sub Invoke(ByVal source As ClickSourceEnum, ByVal link As C1CommandLink)
            If Not m_Enabled Then Return
            Dim e As New ClickEventArgs(source, link, Nothing)
            RaiseEvent Click(Me, e)
            If Holder IsNot Nothing Then Holder.RaiseCommandClick(Me, e)
        End Sub

        Friend Function HasClickHandler() As Boolean
            Return ClickEvent IsNot Nothing
        End Function

        Friend Function HasStateQuery() As Boolean
            Return CommandStateQueryEvent IsNot Nothing
        End Function

        ''' <summary>Asks the CommandStateQuery handlers for the state and takes their Enabled.</summary>
        Friend Sub QueryState()
            If CommandStateQueryEvent Is Nothing Then Return
            Dim Before As Boolean = m_Enabled
            Dim e As New CommandStateQueryEventArgs(m_Enabled)
            RaiseEvent CommandStateQuery(Me, e)
            If e.Enabled <> Before Then Enabled = e.Enabled
        End Sub

        Friend Function HasDropDownHandler() As Boolean
            Return DropDownClickedEvent IsNot Nothing
        End Function

        Friend Sub RaiseDropDownClicked(ByVal e As DropDownEventArgs)
            RaiseEvent DropDownClicked(Me, e)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Holder IsNot Nothing Then Holder.Commands.Remove(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A command that opens a list of links (a submenu, or a drop-down on a toolbar).</summary>
    Public Class C1CommandMenu
        Inherits C1Command
        Implements ILinkOwner

        Private ReadOnly m_Links As C1CommandLinks
        Private m_HideNonRecentLinks As Boolean = True
        Private m_ShowToolTips As Boolean

        ''' <summary>Raised before the menu opens.</summary>
        Public Event Popup As EventHandler

        Public Sub New()
            m_Links = New C1CommandLinks(Me)
        End Sub

        Public ReadOnly Property CommandLinks() As C1CommandLinks
            Get
                Return m_Links
            End Get
        End Property

        ''' <summary>Kept for the callers; every link is always shown.</summary>
        Public Property HideNonRecentLinks() As Boolean
            Get
                Return m_HideNonRecentLinks
            End Get
            Set(ByVal value As Boolean)
                m_HideNonRecentLinks = value
            End Set
        End Property

        ''' <summary>Whether the menu's items show tool tips.</summary>
        Public Property ShowToolTips() As Boolean
            Get
                Return m_ShowToolTips
            End Get
            Set(ByVal value As Boolean)
                m_ShowToolTips = value
            End Set
        End Property

        ''' <summary>Items that show this menu's links in some drop-down.</summary>
        Friend ReadOnly DropDowns As New List(Of ToolStripDropDown)

        Friend Sub LinksChanged() Implements ILinkOwner.LinksChanged
            For Each dd As ToolStripDropDown In DropDowns.ToArray()
                CommandItems.Fill(dd, m_Links, BarKind.DropDown)
            Next
        End Sub

        ''' <summary>Before opening: raises Popup and the state queries, then refills the drop-down.</summary>
        Friend Sub Opening(ByVal dropDown As ToolStripDropDown)
            RaiseEvent Popup(Me, EventArgs.Empty)
            QueryState()
            For Each link As C1CommandLink In m_Links
                If link.Command IsNot Nothing Then link.Command.QueryState()
            Next
            dropDown.ShowItemToolTips = m_ShowToolTips
            CommandItems.Fill(dropDown, m_Links, BarKind.DropDown)
        End Sub
    End Class

    ''' <summary>A menu that pops up at a point (right click); it lives in a holder's Commands like other commands.</summary>
    Public Class C1ContextMenu
        Inherits C1CommandMenu

        Private m_Strip As ContextMenuStrip
        Private m_BackColor As Color = Color.Empty

        Public Property BackColor() As Color
            Get
                Return m_BackColor
            End Get
            Set(ByVal value As Color)
                m_BackColor = value
                If m_Strip IsNot Nothing Then m_Strip.BackColor = If(value.IsEmpty, SystemColors.Menu, value)
            End Set
        End Property

        ''' <summary>Pops the menu up at pt: in the control's coordinates, or on the screen when control is Nothing.</summary>
        Public Sub ShowContextMenu(ByVal control As Control, ByVal pt As Point)
            If m_Strip Is Nothing Then
                m_Strip = New ContextMenuStrip()
                If Not m_BackColor.IsEmpty Then m_Strip.BackColor = m_BackColor
                DropDowns.Add(m_Strip)
            End If
            Opening(m_Strip)
            If m_Strip.Items.Count = 0 Then Return
            If control Is Nothing Then
                m_Strip.Show(pt)
            Else
                m_Strip.Show(control, pt)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Strip IsNot Nothing Then
                DropDowns.Remove(m_Strip)
                m_Strip.Dispose()
                m_Strip = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A command whose toolbar links show a control (e.g. a label) instead of a button.</summary>
    Public Class C1CommandControl
        Inherits C1Command

        Private m_Control As Control

        Public Property Control() As Control
            Get
                Return m_Control
            End Get
            Set(ByVal value As Control)
                m_Control = value
                RebuildLinks()
            End Set
        End Property
    End Class

End Namespace
