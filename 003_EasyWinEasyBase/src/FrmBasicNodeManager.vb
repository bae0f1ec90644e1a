''' <summary>
''' The tree of the nodes of a class that NodeKeySelect opens: the groups of t_ItemGroup of
''' ItemClassID, or the records of a tree-style class table (GroupTableName). A node is picked
''' (ReturnDT holds its row; with MustSelLeaf only a node without sub-nodes) or, with
''' ManageEnable, nodes are added, edited and deleted (ModBase.BasicNodeAdd, -Edit, -Delete).
''' Node texts follow GroupNodeFormat ("FCode+ +FName"), or "code(name)" when it is empty.
''' </summary>
Friend Class FrmBasicNodeManager
    Inherits System.Windows.Forms.Form

    Friend Manager As Boolean
    Friend GroupTableName As String
    Friend ItemClassID As String
    Friend ItemClassName As String
    Friend NodeKeyLength As Integer
    Friend GroupNodeFormat As String
    Friend ManageEnable As Boolean = True
    Friend MustSelLeaf As Boolean
    Friend RecordViewProtect As Integer
    Friend ReturnDT As DataTable

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnSelect = New System.Windows.Forms.ToolStripButton("选择")
        Me.btnNew = New System.Windows.Forms.ToolStripButton("新增")
        Me.btnEdit = New System.Windows.Forms.ToolStripButton("修改")
        Me.btnDelete = New System.Windows.Forms.ToolStripButton("删除")
        Me.btnRefresh = New System.Windows.Forms.ToolStripButton("刷新")
        Me.btnClose = New System.Windows.Forms.ToolStripButton("关闭")
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        Me.btnSelect.Name = "btnSelect"
        Me.btnNew.Name = "btnNew"
        Me.btnEdit.Name = "btnEdit"
        Me.btnDelete.Name = "btnDelete"
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnClose.Name = "btnClose"
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.btnSelect, Me.btnNew, Me.btnEdit, Me.btnDelete, Me.btnRefresh, Me.btnClose})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.TreeView1.Dock = DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.TabIndex = 0
        Me.ClientSize = New System.Drawing.Size(320, 420)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "FrmBasicNodeManager"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub FrmBasicNodeManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.FrmBasicNodeManager", Me)
        Me.Text = EasyUser.GetLanguageText("Basic.Basic", "基础资料") & "-" & ItemClassName
        btnSelect.Visible = Not Manager
        btnNew.Visible = ManageEnable
        btnEdit.Visible = ManageEnable
        btnDelete.Visible = ManageEnable
        RefreshTree()
    End Sub

    Private ReadOnly Property IsGroupTable() As Boolean
        Get
            ' Both an empty name and "t_ItemGroup" in any letter case select the t_ItemGroup
            ' table. Every other name is used as its own tree-style table.
            Return LCase(Trim(GroupTableName & "")) = "t_itemgroup" OrElse Trim(GroupTableName & "") = ""
        End Get
    End Property

    ''' <summary>
    ''' The root's Tag "0|" reads as ID 0, so top-level rows with FParentID=0 load under it. With
    ''' the root selected, Select, Edit and Delete do nothing, and New passes parent 0.
    ''' </summary>
    Private Sub RefreshTree()
        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()
        Dim Root As TreeNode = TreeView1.Nodes.Add(ItemClassName)
        Root.Tag = "0|"
        LoadChildren(Root)
        Root.Expand()
        TreeView1.SelectedNode = Root
        TreeView1.EndUpdate()
    End Sub

    ''' <summary>
    ''' The sub-nodes of a node (Tag "FID|FNodeKey"); each gets an empty child when it has sub-nodes
    ''' of its own, so that it can be opened.
    ''' </summary>
    Private Sub LoadChildren(ByVal Node As TreeNode)
        ' IsGroupTable is read for each node loaded, so the table name, the filter and the FID
        ' lookup in btnSelect_Click always refer to the same table.
        Dim Table As String = IIf(IsGroupTable, "t_ItemGroup", GroupTableName)
        ' The "{0}" placeholder is filled with "c" for the child-count subquery and "t" for the
        ' outer rows, so both queries filter the same way under different aliases.
        Dim Filter As String = IIf(IsGroupTable, " And {0}.FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'", " And {0}.FDisabled=0")
        ' Val reads the digits before "|" in the Tag, for example "15|0103" gives parent 15.
        ' RecordViewProtect above 0 applies the OperateAllow test to the listed rows only, not to
        ' FChildCount.
        Dim SQL As String = "Select t.*,(Select count(*) from " & Table & " c Where c.FParentID=t.FID" & String.Format(Filter, "c") & ") as FChildCount from " & Table & " t Where t.FParentID=" & CInt(Val(Node.Tag & "")) & String.Format(Filter, "t") _
            & IIf(RecordViewProtect > 0, " And dbo.OperateAllow(t.FViewableUsers," & ModMain.UserID & ")=1", "") & " Order by t.FCode"
        Dim dt As DataTable = CnnAccount.GetDataTable(SQL)
        If dt Is Nothing Then Exit Sub
        For Each dr As DataRow In dt.Rows
            Dim Child As TreeNode = Node.Nodes.Add(NodeText(dr))
            Child.Tag = dr("FID") & "|" & Trim(dr("FNodeKey") & "")
            ' This empty placeholder has a Nothing Tag, which TreeView1_BeforeExpand uses to tell
            ' an unloaded node from a loaded one.
            If Val(dr("FChildCount") & "") > 0 Then Child.Nodes.Add("")
        Next
    End Sub

    ''' <summary>
    ''' GroupNodeFormat is split on "+", and each part that names a column is replaced by its value
    ''' while other parts stay literal. For example, "FCode+ +FName" with code 01 and name Cash
    ''' gives "01 Cash".
    ''' </summary>
    Private Function NodeText(ByVal dr As DataRow) As String
        If Trim(GroupNodeFormat & "") = "" Then Return dr("FCode") & "(" & dr("FName") & ")"
        Dim s As String = ""
        For Each Part As String In Split(GroupNodeFormat, "+")
            If dr.Table.Columns.Contains(Part) Then s = s & dr(Part) Else s = s & Part
        Next
        Return s
    End Function

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        ' Loaded children always carry a "FID|FNodeKey" Tag, so only the placeholder matches here
        ' and each node loads its children once.
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing Then
            e.Node.Nodes.Clear()
            LoadChildren(e.Node)
        End If
    End Sub

    Private ReadOnly Property SelectedID() As Integer
        Get
            If TreeView1.SelectedNode Is Nothing Then Return 0
            Return CInt(Val(TreeView1.SelectedNode.Tag & ""))
        End Get
    End Property

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If SelectedID = 0 Then Exit Sub
        ' An unexpanded node still holds its placeholder, so a node with children counts as a
        ' non-leaf before it is opened.
        If MustSelLeaf AndAlso TreeView1.SelectedNode.Nodes.Count > 0 Then
            MsgBox(EasyUser.GetLanguageText("Basic.FrmBasicNodeManager.Prompt1", "请选择明细节点！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' The row is read again from the table by FID, so ReturnDT holds every column, not just
        ' the text shown in the tree.
        ReturnDT = CnnAccount.GetDataTable("Select * from " & IIf(IsGroupTable, "t_ItemGroup", GroupTableName) & " Where FID=" & SelectedID)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        ' A double-click selects only in pick mode and only on nodes without sub-nodes or a
        ' placeholder.
        If Not Manager AndAlso e.Node.Nodes.Count = 0 Then btnSelect_Click(btnSelect, e)
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' The new node goes under the selected node, and RefreshTree then rebuilds the whole tree,
        ' which collapses nodes that were expanded.
        If ModBase.BasicNodeAdd(ItemClassID, SelectedID) > 0 Then RefreshTree()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        ' Node 0 is the root and is never edited.
        If SelectedID > 0 AndAlso ModBase.BasicNodeEdit(ItemClassID, SelectedID) Then RefreshTree()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' The tree is rebuilt only when ModBase.BasicNodeDelete returns True.
        If SelectedID > 0 AndAlso ModBase.BasicNodeDelete(ItemClassID, SelectedID, True) Then RefreshTree()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshTree()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
