''' <summary>
''' The tree of groups on the left of the basic data lists. BasicTableName chooses what it shows:
''' the table of one basic data class (its groups under one root node for the class), "t_Item" (a
''' root node "基础资料" with every class under it), or any other table with FID, FName and
''' FParentID columns (a custom group table: its rows as a tree). Children are read when a node is
''' first expanded.
''' A node's Name tells what it is: "" for the root of all classes, the class ID for a class node,
''' "class|style|FID|FNodeKey" for a group node. The style is the one the lists filter by (as in
''' the tags of BaseManagerForm's tree): 0 a group of t_ItemGroup (or of a tree-style group table),
''' 1 a record of a tree-style class, 2 a group of the flat class whose table groups the items,
''' 3 a record of that flat group table (or of a custom group table).
''' </summary>
Public Class BasicNodeTreeView
    Inherits System.Windows.Forms.TreeView

    Private m_BasicTableName As String
    Private m_AttachFilter As String
    ''' <summary>
    ''' The t_ItemClass rows of the classes shown, by class ID.
    ''' </summary>
    Protected Classes As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Set by BasicTreeView, which lists the items themselves under their groups.
    ''' </summary>
    Protected ShowItems As Boolean

    ''' <summary>
    ''' The table whose groups are shown; setting it (re)builds the tree.
    ''' </summary>
    Public Property BasicTableName() As String
        Get
            Return m_BasicTableName
        End Get
        Set(ByVal Value As String)
            m_BasicTableName = Value
            If Not DesignMode AndAlso Value <> "" Then RefreshTree()
        End Set
    End Property

    ''' <summary>
    ''' A condition on the data shown. For the tree of all classes, the classes named by
    ''' "FItemClassID In (...)" in it are the ones listed.
    ''' </summary>
    Public Property AttachFilter() As String
        Get
            Return m_AttachFilter
        End Get
        Set(ByVal Value As String)
            m_AttachFilter = Value
        End Set
    End Property

    Protected ReadOnly Property Cnn() As EasyDBConnection
        Get
            If CnnAccount Is Nothing Then Return CnnMain
            Return CnnAccount
        End Get
    End Property

#Region "Selected node"
    Protected Function NodePart(ByVal n As Short) As String
        If Me.SelectedNode Is Nothing Then Return ""
        Return EasyFC.GetSubString(Me.SelectedNode.Name, "|", n)
    End Function

    ''' <summary>
    ''' The class of the selected node; "" for the root of all classes.
    ''' </summary>
    Public ReadOnly Property SelectedItemClassID() As String
        Get
            Return NodePart(1)
        End Get
    End Property

    ''' <summary>
    ''' The style of the selected group node (see the class summary); for a class node the style
    ''' of its groups; -1 for the root of all classes.
    ''' </summary>
    Public ReadOnly Property SelectedDataStyle() As Integer
        Get
            If Me.SelectedNode Is Nothing Then Return -1
            If NodePart(2) <> "" AndAlso NodePart(2) <> "I" Then Return CInt(Val(NodePart(2)))
            If NodePart(1) = "" OrElse Not Classes.ContainsKey(NodePart(1)) Then Return -1
            Return ClassStyle(Classes(NodePart(1)))
        End Get
    End Property

    ''' <summary>
    ''' The ID of the selected group (styles 0, 1 and 2), which is the FParentID of the items in it.
    ''' </summary>
    Public ReadOnly Property SelectedGroupID() As Integer
        Get
            Select Case NodePart(2)
                Case "0", "1", "2"
                    Return CInt(Val(NodePart(3)))
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The node key of the selected group (styles 0, 1 and 2): the items of the group and of its
    ''' sub-groups have keys that start with it.
    ''' </summary>
    Public ReadOnly Property SelectedGroupNodeKey() As String
        Get
            Select Case NodePart(2)
                Case "0", "1", "2"
                    Return NodePart(4)
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The ID of the selected record of a group table (style 3).
    ''' </summary>
    Public ReadOnly Property SelectedNID() As Integer
        Get
            If NodePart(2) = "3" Then Return CInt(Val(NodePart(3)))
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The ID of the record behind the selected node, whatever it is; 0 for class nodes.
    ''' </summary>
    Public ReadOnly Property SelectedItemID() As Integer
        Get
            Return CInt(Val(NodePart(3)))
        End Get
    End Property

    ''' <summary>
    ''' Selects the node of a group or record by its ID, reading the tree down as far as needed;
    ''' the first node stays selected when none has that ID.
    ''' </summary>
    Public Sub SelectNode(ByVal ID As Integer)
        Dim Node As TreeNode = FindNode(Me.Nodes, ID)
        If Node Is Nothing Then
            If Me.Nodes.Count > 0 Then Me.SelectedNode = Me.Nodes(0)
        Else
            Me.SelectedNode = Node
            Node.EnsureVisible()
        End If
    End Sub

    Protected Function FindNode(ByVal Nodes As TreeNodeCollection, ByVal ID As Integer) As TreeNode
        For Each Node As TreeNode In Nodes
            If EasyFC.GetSubStringN(Node.Name, "|") > 2 AndAlso Val(EasyFC.GetSubString(Node.Name, "|", 3)) = ID Then Return Node
        Next
        For Each Node As TreeNode In Nodes
            LoadIfNeeded(Node)
            Dim Found As TreeNode = FindNode(Node.Nodes, ID)
            If Not Found Is Nothing Then Return Found
        Next
        Return Nothing
    End Function
#End Region

#Region "Loading"
    ''' <summary>
    ''' Reads the tree again; the root node is expanded.
    ''' </summary>
    Public Sub RefreshTree()
        Dim Root As TreeNode, dr As DataRow
        ' A chosen node is chosen again (its group, else the root), so the list beside the tree is read again (刷新).
        Dim Chosen As TreeNode = Me.SelectedNode, ID As Integer = SelectedItemID
        Me.BeginUpdate()
        Me.Nodes.Clear()
        Classes.Clear()
        If Not CnnMain Is Nothing AndAlso m_BasicTableName <> "" Then
            If LCase(m_BasicTableName) = "t_item" Then
                Root = Me.Nodes.Add("", EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料"))
                Root.Nodes.Add("")
            Else
                dr = CnnMain.GetSingleRow("Select * from t_ItemClass Where FSQLTableName='" & EasyFC.SQLEncode(m_BasicTableName) & "'")
                If dr Is Nothing Then
                    Root = Me.Nodes.Add("|3|0|", m_BasicTableName)
                Else
                    Root = AddClassNode(Me.Nodes, dr)
                End If
                Root.Nodes.Add("")
            End If
            Root.Expand()
        End If
        Me.EndUpdate()
        If Chosen Is Nothing OrElse Me.Nodes.Count = 0 Then Return
        If ID > 0 Then SelectNode(ID) Else Me.SelectedNode = Me.Nodes(0)
    End Sub

    Protected Function AddClassNode(ByVal Nodes As TreeNodeCollection, ByVal dr As DataRow) As TreeNode
        Classes(CStr(dr("FItemClassID"))) = dr
        Return Nodes.Add(CStr(dr("FItemClassID")), CStr(dr("FName")))
    End Function

    ''' <summary>
    ''' The style of the groups of a class: 1 for a tree-style class, 2 when a flat class table
    ''' groups its items, else 0.
    ''' </summary>
    Protected Function ClassStyle(ByVal dr As DataRow) As Integer
        If Val(dr("FDataStyle") & "") = 1 Then Return 1
        Dim GroupTable As String = Trim(dr("FGroupTableName") & "")
        If GroupTable = "" OrElse LCase(GroupTable) = "t_itemgroup" Then Return 0
        If Val(CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & EasyFC.SQLEncode(GroupTable) & "'") & "") = 0 Then Return 2
        Return 0
    End Function

    Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
        LoadIfNeeded(e.Node)
        MyBase.OnBeforeExpand(e)
    End Sub

    ''' <summary>
    ''' A node whose only child is an empty placeholder gets its real children.
    ''' </summary>
    Protected Sub LoadIfNeeded(ByVal Node As TreeNode)
        If Node.Nodes.Count = 1 AndAlso Node.Nodes(0).Text = "" AndAlso Node.Nodes(0).Name = "" Then
            Node.Nodes.Clear()
            LoadChildren(Node)
        End If
    End Sub

    Protected Sub LoadChildren(ByVal Node As TreeNode)
        Dim dt As DataTable, dr As DataRow, cls As String, Style As String, ID As Integer
        Dim ItemFilter As String
        If Node.Name = "" Then
            ' The root of all classes: the visible classes, those of AttachFilter if it names any.
            ItemFilter = ModBase.GetItemFilterValueFromSQLWhere(m_AttachFilter & "", "FItemClassID")
            dt = CnnMain.GetDataTable("Select * from t_ItemClass Where FVisible=1" & IIf(ItemFilter <> "", " And FItemClassID In (" & ItemFilter & ")", "") & " Order by FIndex")
            For Each dr In dt.Rows
                If EasyUser.CheckEnabledBasicClass(CStr(dr("FItemClassID")), 0, False, False, 0) Then
                    AddClassNode(Node.Nodes, dr).Nodes.Add("")
                End If
            Next
            Exit Sub
        End If
        cls = EasyFC.GetSubString(Node.Name, "|", 1)
        Style = EasyFC.GetSubString(Node.Name, "|", 2)
        ID = CInt(Val(EasyFC.GetSubString(Node.Name, "|", 3)))
        If Style = "I" Then Exit Sub
        If cls = "" Then
            ' A custom group table: its rows under the row they name as FParentID.
            AddDataNodes(Node, "", "3", "Select FID,FName,'' as FNodeKey,(Select count(*) from " & m_BasicTableName & " c Where c.FParentID=t.FID) as FChildCount from " & m_BasicTableName & " t Where t.FParentID=" & ID & " Order by t.FID")
            Exit Sub
        End If
        If Not Classes.ContainsKey(cls) Then Exit Sub
        dr = Classes(cls)
        Dim Table As String = CStr(dr("FSQLTableName"))
        Dim GroupTable As String = Trim(dr("FGroupTableName") & "")
        If Style = "" Then Style = CStr(ClassStyle(dr))
        Select Case Style
            Case "1"
                AddDataNodes(Node, cls, "1", GroupSQL(Table, "", ID))
            Case "0"
                If Val(dr("FDataStyle") & "") = 1 OrElse CBool(IIf(IsDBNull(dr("FAllowGroup")), True, dr("FAllowGroup"))) Then
                    If GroupTable = "" OrElse LCase(GroupTable) = "t_itemgroup" Then
                        AddDataNodes(Node, cls, "0", GroupSQL("t_ItemGroup", cls, ID))
                    Else
                        AddDataNodes(Node, cls, "0", GroupSQL(GroupTable, "", ID))
                    End If
                End If
            Case "2"
                ' The groups of the class whose flat table groups the items, then that table's
                ' records in the group.
                Dim GroupClass As String = CStr(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & EasyFC.SQLEncode(GroupTable) & "'") & "")
                AddDataNodes(Node, cls, "2", GroupSQL("t_ItemGroup", GroupClass, ID))
                AddDataNodes(Node, cls, "3", "Select FID,FName,'' as FNodeKey,0 as FChildCount from " & GroupTable & " Where FParentID=" & ID & " Order by FCode")
        End Select
        If ShowItems Then AddItemNodes(Node, cls, Style, ID)
    End Sub

    ''' <summary>
    ''' The groups of a table under one parent, with their number of sub-groups.
    ''' </summary>
    Private Function GroupSQL(ByVal Table As String, ByVal ItemClassID As String, ByVal ParentID As Integer) As String
        Dim ClassFilter As String = ""
        If ItemClassID <> "" Then ClassFilter = " And t.FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'"
        Return "Select t.FID,t.FName,t.FNodeKey,(Select count(*) from " & Table & " c Where c.FParentID=t.FID" & Replace(ClassFilter, "t.", "c.") & ") as FChildCount from " & Table & " t Where t.FParentID=" & ParentID & ClassFilter & " Order by t.FCode"
    End Function

    Private Sub AddDataNodes(ByVal Node As TreeNode, ByVal ItemClassID As String, ByVal Style As String, ByVal SQL As String)
        Dim dt As DataTable = Cnn.GetDataTable(SQL)
        If dt Is Nothing Then Exit Sub
        For Each dr As DataRow In dt.Rows
            Dim Child As TreeNode = Node.Nodes.Add(ItemClassID & "|" & Style & "|" & dr("FID") & "|" & Trim(dr("FNodeKey") & ""), CStr(dr("FName") & ""))
            Child.ImageIndex = Me.ImageIndex
            Child.SelectedImageIndex = Me.SelectedImageIndex
            ' Items are listed under every group, so every group of a BasicTreeView can open.
            If ShowItems OrElse Val(dr("FChildCount") & "") > 0 OrElse Style = "2" Then Child.Nodes.Add("")
        Next
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Lists the items of a group (BasicTreeView).
    ''' </summary>
    Protected Overridable Sub AddItemNodes(ByVal Node As TreeNode, ByVal ItemClassID As String, ByVal Style As String, ByVal ParentID As Integer)
    End Sub
#End Region
End Class
