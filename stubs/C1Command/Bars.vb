' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): the main menu and the toolbar (a
' WinForms MenuStrip and ToolStrip that show command links) and the command dock that holds toolbars or docking tabs.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    ''' <summary>A form's menu bar: one menu item per link, submenus for command menus.</summary>
    Public Class C1MainMenu
        Inherits MenuStrip
        Implements ILinkOwner

        Private ReadOnly m_Links As C1CommandLinks
        Private m_Holder As C1CommandHolder
        Private m_Dirty As Boolean

        Public Sub New()
            m_Links = New C1CommandLinks(Me)
            Dock = DockStyle.None
        End Sub

        Public ReadOnly Property CommandLinks() As C1CommandLinks
            Get
                Return m_Links
            End Get
        End Property

        Public Property CommandHolder() As C1CommandHolder
            Get
                Return m_Holder
            End Get
            Set(ByVal value As C1CommandHolder)
                If m_Holder IsNot Nothing Then m_Holder.DetachBar(Me)
                m_Holder = value
                If m_Holder IsNot Nothing Then m_Holder.AttachBar(Me)
            End Set
        End Property

        ''' <summary>Rebuilds the items; before the bar's window exists, once when it is created.</summary>
        Friend Sub LinksChanged() Implements ILinkOwner.LinksChanged
            If Not IsHandleCreated Then
                m_Dirty = True
                Return
            End If
            m_Dirty = False
            CommandItems.Fill(Me, m_Links, BarKind.MainMenu)
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If m_Dirty Then LinksChanged()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Holder IsNot Nothing Then m_Holder.DetachBar(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A toolbar: one button per link, showing text and/or image as ButtonLook says.</summary>
    Public Class C1ToolBar
        Inherits ToolStrip
        Implements ILinkOwner

        Private ReadOnly m_Links As C1CommandLinks
        Private m_Holder As C1CommandHolder
        Private m_Dirty As Boolean
        Private m_LookHorz As ButtonLookFlags = ButtonLookFlags.Default
        Private m_LookVert As ButtonLookFlags = ButtonLookFlags.Default
        Private m_LayoutHorz As ButtonLayoutEnum = ButtonLayoutEnum.NoLayout
        Private m_LayoutVert As ButtonLayoutEnum = ButtonLayoutEnum.NoLayout
        Private m_Movable As Boolean = True
        Private m_MinButtonSize As Integer

        Public Sub New()
            MyBase.New()
            m_Links = New C1CommandLinks(Me)
            Dock = DockStyle.None
            GripStyle = ToolStripGripStyle.Hidden
        End Sub

        ''' <summary>Horizontal also when docked at a side (a WinForms toolbar would stand its buttons on end there).</summary>
        Public Overrides Property Dock() As DockStyle
            Get
                Return MyBase.Dock
            End Get
            Set(ByVal value As DockStyle)
                MyBase.Dock = value
                LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            End Set
        End Property

        Public ReadOnly Property CommandLinks() As C1CommandLinks
            Get
                Return m_Links
            End Get
        End Property

        Public Property CommandHolder() As C1CommandHolder
            Get
                Return m_Holder
            End Get
            Set(ByVal value As C1CommandHolder)
                If m_Holder IsNot Nothing Then m_Holder.DetachBar(Me)
                m_Holder = value
                If m_Holder IsNot Nothing Then m_Holder.AttachBar(Me)
            End Set
        End Property

        ''' <summary>What the buttons show while the toolbar is horizontal (links with ButtonLook Default).</summary>
        Public Property ButtonLookHorz() As ButtonLookFlags
            Get
                Return m_LookHorz
            End Get
            Set(ByVal value As ButtonLookFlags)
                m_LookHorz = value
                RefreshLinks()
            End Set
        End Property

        Public Property ButtonLookVert() As ButtonLookFlags
            Get
                Return m_LookVert
            End Get
            Set(ByVal value As ButtonLookFlags)
                m_LookVert = value
                RefreshLinks()
            End Set
        End Property

        ''' <summary>Where the buttons' text stands by the image while the toolbar is horizontal.</summary>
        Public Property ButtonLayoutHorz() As ButtonLayoutEnum
            Get
                Return m_LayoutHorz
            End Get
            Set(ByVal value As ButtonLayoutEnum)
                m_LayoutHorz = value
                RefreshLinks()
            End Set
        End Property

        Public Property ButtonLayoutVert() As ButtonLayoutEnum
            Get
                Return m_LayoutVert
            End Get
            Set(ByVal value As ButtonLayoutEnum)
                m_LayoutVert = value
                RefreshLinks()
            End Set
        End Property

        ''' <summary>Whether the toolbar shows a grip to move it by.</summary>
        Public Property Movable() As Boolean
            Get
                Return m_Movable
            End Get
            Set(ByVal value As Boolean)
                m_Movable = value
                GripStyle = If(value AndAlso TypeOf Parent Is C1CommandDock, ToolStripGripStyle.Visible, ToolStripGripStyle.Hidden)
            End Set
        End Property

        ''' <summary>Smallest width of a button (0: as wide as its content).</summary>
        Public Property MinButtonSize() As Integer
            Get
                Return m_MinButtonSize
            End Get
            Set(ByVal value As Integer)
                m_MinButtonSize = value
                RefreshLinks()
            End Set
        End Property

        Public Property ShowToolTips() As Boolean
            Get
                Return ShowItemToolTips
            End Get
            Set(ByVal value As Boolean)
                ShowItemToolTips = value
            End Set
        End Property

        Private Sub RefreshLinks()
            For Each it As ToolStripItem In Items
                Dim link As C1CommandLink = TryCast(it.Tag, C1CommandLink)
                If link IsNot Nothing AndAlso Not TypeOf it Is ToolStripSeparator Then CommandItems.Apply(link, it)
            Next
        End Sub

        ''' <summary>Rebuilds the items; before the bar's window exists, once when it is created.</summary>
        Friend Sub LinksChanged() Implements ILinkOwner.LinksChanged
            If Not IsHandleCreated Then
                m_Dirty = True
                Return
            End If
            m_Dirty = False
            CommandItems.Fill(Me, m_Links, BarKind.ToolBar)
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If m_Dirty Then LinksChanged()
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            MyBase.OnParentChanged(e)
            Movable = m_Movable
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Holder IsNot Nothing Then m_Holder.DetachBar(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A docked area (top by default) that holds toolbars, or a docking tab; it fits its height to its toolbars.</summary>
    Public Class C1CommandDock
        Inherits Panel
        Implements ISupportInitialize

        Private m_Id As Integer

        Public Sub New()
            Dock = DockStyle.Top
        End Sub

        ''' <summary>Number of the dock within its form.</summary>
        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal value As Integer)
                m_Id = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            AddHandler e.Control.SizeChanged, AddressOf ChildChanged
            AddHandler e.Control.VisibleChanged, AddressOf ChildChanged
            AddHandler e.Control.LocationChanged, AddressOf ChildChanged
            FitHeight()
        End Sub

        Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
            RemoveHandler e.Control.SizeChanged, AddressOf ChildChanged
            RemoveHandler e.Control.VisibleChanged, AddressOf ChildChanged
            RemoveHandler e.Control.LocationChanged, AddressOf ChildChanged
            MyBase.OnControlRemoved(e)
        End Sub

        Private Sub ChildChanged(ByVal sender As Object, ByVal e As EventArgs)
            FitHeight()
        End Sub

        ''' <summary>Docked at the top or bottom and holding only toolbars: as high as the toolbars reach.</summary>
        Private Sub FitHeight()
            If Dock <> DockStyle.Top AndAlso Dock <> DockStyle.Bottom Then Return
            Dim bottom As Integer = 0
            For Each c As Control In Controls
                If Not TypeOf c Is ToolStrip Then Return
                If c.Visible OrElse Not IsHandleCreated Then bottom = Math.Max(bottom, c.Bottom)
            Next
            If bottom > 0 Then Height = bottom
        End Sub
    End Class

End Namespace
