' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): command links and their collection.
' A link puts a command into a menu, main menu or toolbar; its items (ToolStrip items) show the command.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    ''' <summary>Something that shows a list of links and rebuilds its items when the list changes.</summary>
    Friend Interface ILinkOwner
        Sub LinksChanged()
    End Interface

    ''' <summary>One appearance of a command in a menu or toolbar: order, delimiter, own text and look.</summary>
    <ToolboxItem(False)> _
    Public Class C1CommandLink
        Inherits Component

        Private m_Command As C1Command
        Private m_Text As String = ""
        Private m_ToolTipText As String = ""
        Private m_ButtonLook As ButtonLookFlags = ButtonLookFlags.Default
        Private m_Delimiter As Boolean
        Private m_SortOrder As Integer
        Private m_MergeOrder As Integer
        Private m_MergeType As MenuMerge = MenuMerge.Add
        Private m_DefaultItem As Boolean
        Private m_Enabled As Boolean = True

        ''' <summary>The collection that holds this link.</summary>
        Friend Collection As C1CommandLinks
        ''' <summary>The items that show this link (one per bar or drop-down that shows it).</summary>
        Friend ReadOnly Items As New List(Of ToolStripItem)
        ''' <summary>The item last clicked (for Bounds).</summary>
        Friend LastItem As ToolStripItem

        Public Sub New()
        End Sub

        Public Sub New(ByVal command As C1Command)
            Me.Command = command
        End Sub

        Friend ReadOnly Property Owner() As ILinkOwner
            Get
                If Collection Is Nothing Then Return Nothing
                Return Collection.Owner
            End Get
        End Property

        Public Property Command() As C1Command
            Get
                Return m_Command
            End Get
            Set(ByVal value As C1Command)
                If value Is m_Command Then Return
                If m_Command IsNot Nothing Then m_Command.Links.Remove(Me)
                m_Command = value
                If m_Command IsNot Nothing Then m_Command.Links.Add(Me)
                If Owner IsNot Nothing Then Owner.LinksChanged()
            End Set
        End Property

        ''' <summary>The text shown: the link's own text, else the command's.</summary>
        Public Property Text() As String
            Get
                If m_Text <> "" OrElse m_Command Is Nothing Then Return m_Text
                Return m_Command.Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
                Refresh()
            End Set
        End Property

        Public Property ToolTipText() As String
            Get
                If m_ToolTipText <> "" OrElse m_Command Is Nothing Then Return m_ToolTipText
                Return m_Command.ToolTipText
            End Get
            Set(ByVal value As String)
                m_ToolTipText = If(value, "")
                Refresh()
            End Set
        End Property

        ''' <summary>What the link's toolbar button shows; Default takes the toolbar's setting.</summary>
        Public Property ButtonLook() As ButtonLookFlags
            Get
                Return m_ButtonLook
            End Get
            Set(ByVal value As ButtonLookFlags)
                m_ButtonLook = value
                Refresh()
            End Set
        End Property

        ''' <summary>Whether a separator stands before this link.</summary>
        Public Property Delimiter() As Boolean
            Get
                Return m_Delimiter
            End Get
            Set(ByVal value As Boolean)
                If m_Delimiter = value Then Return
                m_Delimiter = value
                If Owner IsNot Nothing Then Owner.LinksChanged()
            End Set
        End Property

        ''' <summary>Position of the link in its collection; setting it moves the link there.</summary>
        Public Property SortOrder() As Integer
            Get
                If Collection IsNot Nothing Then Return Collection.IndexOf(Me)
                Return m_SortOrder
            End Get
            Set(ByVal value As Integer)
                m_SortOrder = value
                If Collection IsNot Nothing Then Collection.MoveTo(Me, value)
            End Set
        End Property

        ''' <summary>Position of the item when an MDI child's menu merges into its parent's.</summary>
        Public Property MergeOrder() As Integer
            Get
                Return m_MergeOrder
            End Get
            Set(ByVal value As Integer)
                m_MergeOrder = value
                Refresh()
            End Set
        End Property

        Public Property MergeType() As MenuMerge
            Get
                Return m_MergeType
            End Get
            Set(ByVal value As MenuMerge)
                m_MergeType = value
                Refresh()
            End Set
        End Property

        ''' <summary>Shows the item in bold, as the menu's default choice.</summary>
        Public Property DefaultItem() As Boolean
            Get
                Return m_DefaultItem
            End Get
            Set(ByVal value As Boolean)
                m_DefaultItem = value
                Refresh()
            End Set
        End Property

        ''' <summary>Whether this link can be clicked (besides its command's Enabled).</summary>
        Public Property Enabled() As Boolean
            Get
                Return m_Enabled AndAlso (m_Command Is Nothing OrElse m_Command.Enabled)
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value
                Refresh()
            End Set
        End Property

        ''' <summary>The link's item rectangle in its bar (toolbar, menu) coordinates.</summary>
        Public ReadOnly Property Bounds() As Rectangle
            Get
                Dim it As ToolStripItem = ShownItem()
                If it Is Nothing Then Return Rectangle.Empty
                Return it.Bounds
            End Get
        End Property

        ''' <summary>The item last clicked, else the first one on a bar.</summary>
        Friend Function ShownItem() As ToolStripItem
            If LastItem IsNot Nothing AndAlso Items.Contains(LastItem) Then Return LastItem
            For Each it As ToolStripItem In Items
                If it.Owner IsNot Nothing AndAlso Not TypeOf it.Owner Is ToolStripDropDown Then Return it
            Next
            If Items.Count > 0 Then Return Items(0)
            Return Nothing
        End Function

        ''' <summary>Shows the command's current text, image and state in every item of this link.</summary>
        Friend Sub Refresh()
            For Each it As ToolStripItem In Items.ToArray()
                CommandItems.Apply(Me, it)
            Next
        End Sub
    End Class

    ''' <summary>The ordered links of a menu or toolbar (an ArrayList: the program casts it to one).</summary>
    Public Class C1CommandLinks
        Inherits ArrayList

        Friend ReadOnly Owner As ILinkOwner
        Private m_Updating As Integer

        Friend Sub New(ByVal owner As ILinkOwner)
            Me.Owner = owner
        End Sub

        Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As C1CommandLink
            Get
                Return CType(MyBase.Item(index), C1CommandLink)
            End Get
        End Property

        Public Overrides Function Add(ByVal value As Object) As Integer
            Dim link As C1CommandLink = Take(value)
            Dim i As Integer = MyBase.Add(link)
            Changed()
            Return i
        End Function

        Public Overrides Sub AddRange(ByVal c As ICollection)
            BeginUpdate()
            Try
                For Each link As Object In c
                    Add(link)
                Next
            Finally
                EndUpdate()
            End Try
        End Sub

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            Dim link As C1CommandLink = Take(value)
            MyBase.Insert(Math.Min(index, Count), link)
            Changed()
        End Sub

        Public Overrides Sub Remove(ByVal obj As Object)
            Dim i As Integer = IndexOf(obj)
            If i >= 0 Then RemoveAt(i)
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            Dim link As C1CommandLink = Item(index)
            MyBase.RemoveAt(index)
            If link.Collection Is Me Then link.Collection = Nothing
            Changed()
        End Sub

        Public Overrides Sub Clear()
            For Each link As C1CommandLink In Me
                If link.Collection Is Me Then link.Collection = Nothing
            Next
            MyBase.Clear()
            Changed()
        End Sub

        ''' <summary>Holds back the rebuilding of the bar until EndUpdate.</summary>
        Public Sub BeginUpdate()
            m_Updating += 1
        End Sub

        Public Sub EndUpdate()
            If m_Updating > 0 Then m_Updating -= 1
            If m_Updating = 0 Then Changed()
        End Sub

        ''' <summary>Takes a link out of any other collection and makes it this one's.</summary>
        Private Function Take(ByVal value As Object) As C1CommandLink
            Dim link As C1CommandLink = TryCast(value, C1CommandLink)
            If link Is Nothing Then Throw New ArgumentException("A C1CommandLink is expected.")
            If link.Collection IsNot Nothing Then link.Collection.Remove(link)
            link.Collection = Me
            Return link
        End Function

        Friend Sub MoveTo(ByVal link As C1CommandLink, ByVal index As Integer)
            Dim i As Integer = IndexOf(link)
            If i < 0 Then Return
            index = Math.Max(0, Math.Min(index, Count - 1))
            If i = index Then Return
            MyBase.RemoveAt(i)
            MyBase.Insert(index, link)
            Changed()
        End Sub

        Private Sub Changed()
            If m_Updating = 0 AndAlso Owner IsNot Nothing Then Owner.LinksChanged()
        End Sub
    End Class

End Namespace
