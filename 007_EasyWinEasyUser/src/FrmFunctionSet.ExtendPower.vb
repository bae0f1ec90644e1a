' Shows and edits the custom extended-permission tree on this form, plus the per-row record-view
' popups on flxgrdBase. LoadCustomFunctionTree fills the tree from t_CustomFunctions, and
' RefreshCustomFunctionTree reloads it after the add, edit and delete commands while keeping
' expanded and selected nodes. Node kind is carried by ImageIndex (1 group, 2 function, 0 root of
' a popup), and ForeColor carries state: SteelBlue is inherited and locked, Gray is partly
' checked, Black is fully decided. The check handlers cascade checks down to children and roll
' them up to ancestors, and they rely on those colours to do so.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Command
Imports Easy.Win.FC
Imports Easy.Win.EasyComponent
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyReport


Partial Friend Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

#Region "动态增加自定义扩展权限"
    'ParentID为0时为根节点
    Private Sub LoadCustomFunctionTree(ByVal ParentNode As TreeNode, ByVal ParentID As Integer)
        ' Builds the children of ParentNode depth-first, one query per level, so a whole subtree
        ' loads before its next sibling. Group nodes recurse, and function nodes are leaves whose
        ' check comes from FAbleUsers compared with the form's ID and Type.
        Dim dtbCustomFunction As DataTable
        Dim drCustomFunction As DataRow
        Dim Node As TreeNode
        dtbCustomFunction = m_Cnn.GetDataTable("Select * from t_CustomFunctions Where FParentID=" & ParentID & " Order by FIndex,FCode")
        For Each drCustomFunction In dtbCustomFunction.Rows
            ' The "FCode " prefix is added only when EnabledEditCustomPower is set;
            ' cmdCopyFunctionID_Click reads the code back from the text before the first space.
            Node = ParentNode.Nodes.Add(IIf(EnabledEditCustomPower, drCustomFunction("FCode") & " ", "") & drCustomFunction("FName"))
            Node.ForeColor = Color.Black
            If CBool(drCustomFunction("FIsFunction")) Then
                Node.ImageIndex = 2
                Node.SelectedImageIndex = 2
                ' Function tags hold "FID|FAbleUsers", so Val(Tag) still yields the FID, while
                ' GetNode must match the whole string.
                Node.Tag = drCustomFunction("FID") & "|" & EasyFC.IsNull(drCustomFunction("FAbleUsers"), "", "", False)
                ' A SteelBlue node is checked because a group (Type 1) or a parent group (Type 2)
                ' holds the right; tvwExtendPower_BeforeCheck then refuses to uncheck it.
                If Type = 1 AndAlso ModSys.GroupIdIsInList(EasyFC.IsNull(drCustomFunction("FAbleUsers"), "", "", False), ID, Nothing) Then
                    Node.Checked = True
                    Node.ForeColor = Color.SteelBlue
                ElseIf Type = 2 AndAlso ParentGroupIDsInList(EasyFC.IsNull(drCustomFunction("FAbleUsers"), "", "", False), ID) Then
                    Node.Checked = True
                    Node.ForeColor = Color.SteelBlue
                Else
                    ' Otherwise the check reflects only a direct listing of ID in FAbleUsers for
                    ' this Type.
                    Node.Checked = ModSys.IDIsInList(EasyFC.IsNull(drCustomFunction("FAbleUsers"), "", "", False), ID, Type)
                End If
            Else
                Node.ImageIndex = 1
                Node.SelectedImageIndex = 1
                ' Group tags hold only the FID, which is also the FParentID that its children are
                ' queried by.
                Node.Tag = drCustomFunction("FID")
                LoadCustomFunctionTree(Node, CInt(drCustomFunction("FID")))
            End If
            ' Recomputes every ancestor after each child is added, so parents always show the
            ' state of the children loaded so far.
            SetParentNodeChecked(Node.Parent)
        Next
        dtbCustomFunction.Dispose()
        dtbCustomFunction = Nothing
    End Sub

    ''' <summary>
    ''' Records the selected tag and the tags of expanded nodes, rebuilds everything under the root,
    ''' then restores expansion and selection by matching tags, because the old TreeNode objects are
    ''' discarded.
    ''' </summary>
    Private Sub RefreshCustomFunctionTree()
        Dim i As Integer
        Dim Node As TreeNode
        Dim ExpandedNodeArr() As String
        Dim SelectedNodeID As String
        If Not tvwExtendPower.SelectedNode Is Nothing Then
            SelectedNodeID = tvwExtendPower.SelectedNode.Tag
        End If
        GetExpandedNodes(tvwExtendPower.Nodes, ExpandedNodeArr)
        ' Only the root's children are cleared; the root node itself must already exist.
        tvwExtendPower.Nodes(0).Nodes.Clear()
        LoadCustomFunctionTree(tvwExtendPower.Nodes(0), 0)
        ' GetExpandedNodes leaves the array as Nothing when no node is expanded, so the root is
        ' selected instead.
        If ExpandedNodeArr Is Nothing Then
            tvwExtendPower.SelectedNode = tvwExtendPower.Nodes(0)
            Return
        End If
        For i = 0 To UBound(ExpandedNodeArr)
            Node = GetNode(tvwExtendPower.Nodes, ExpandedNodeArr(i))
            If Not Node Is Nothing Then
                Node.Expand()
            End If
        Next
        ' If the old selection no longer exists after the reload, selection falls back to whatever
        ' the TreeView reports as selected, and then to the root.
        Node = GetNode(tvwExtendPower.Nodes, SelectedNodeID)
        If Node Is Nothing Then
            Node = tvwExtendPower.SelectedNode
        End If
        If Node Is Nothing Then
            Node = tvwExtendPower.Nodes(0)
        End If
        tvwExtendPower.SelectedNode = Node
    End Sub

    ''' <summary>
    ''' Pre-order depth-first search that returns the first node whose tag, converted to a string,
    ''' equals nodeTag, or Nothing when no node matches.
    ''' </summary>
    Private Function GetNode(ByVal Nodes As TreeNodeCollection, ByVal nodeTag As String) As TreeNode
        Dim Node As TreeNode
        For Each Node In Nodes
            If CStr(Node.Tag) = nodeTag Then
                GetNode = Node
                Exit Function
            Else
                GetNode = GetNode(Node.Nodes, nodeTag)
                If Not GetNode Is Nothing Then
                    Exit Function
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Appends the tags of expanded nodes in pre-order, growing the ByRef array by one slot each
    ''' time. It descends only into expanded nodes, because children of a collapsed node are not
    ''' visible when restored.
    ''' </summary>
    Private Sub GetExpandedNodes(ByVal Nodes As TreeNodeCollection, ByRef ExpandedNodeArr() As String)
        Dim i As Integer
        Dim Node As TreeNode
        For Each Node In Nodes
            If Node.IsExpanded Then
                If ExpandedNodeArr Is Nothing Then
                    ReDim Preserve ExpandedNodeArr(0)
                    i = 0
                Else
                    i = ExpandedNodeArr.Length
                    ReDim Preserve ExpandedNodeArr(ExpandedNodeArr.Length)
                End If
                ExpandedNodeArr(i) = CStr(Node.Tag)
                GetExpandedNodes(Node.Nodes, ExpandedNodeArr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Enables commands by node kind. The root allows adding only, a function leaf (image 2) allows
    ''' modify, delete and copy-code, and a group allows everything except copy-code.
    ''' </summary>
    Private Sub tvwExtendPower_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwExtendPower.AfterSelect
        If e.Node.Parent Is Nothing Then '根目录
            cmdFunctionMgr.Enabled = True
            cmdAddGroupNode.Enabled = True
            cmdAddFunction.Enabled = True
            cmdModiNode.Enabled = False
            cmdDeleteNode.Enabled = False
            cmdCopyFunctionID.Enabled = False
            btnCopyFunctionID.Enabled = False
        ElseIf e.Node.ImageIndex = 2 Then
            cmdFunctionMgr.Enabled = False
            cmdAddGroupNode.Enabled = False
            cmdAddFunction.Enabled = False
            cmdModiNode.Enabled = True
            cmdDeleteNode.Enabled = True
            cmdCopyFunctionID.Enabled = True
            btnCopyFunctionID.Enabled = True
        Else
            cmdFunctionMgr.Enabled = True
            cmdAddGroupNode.Enabled = True
            cmdAddFunction.Enabled = True
            cmdModiNode.Enabled = True
            cmdDeleteNode.Enabled = True
            cmdCopyFunctionID.Enabled = False
            btnCopyFunctionID.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The context menu opens only in edit mode. A right-click on a node selects it first, and a
    ''' click on empty space falls back to the current selection.
    ''' </summary>
    Private Sub tvwExtendPower_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwExtendPower.MouseUp
        Dim Node As TreeNode
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If EnabledEditCustomPower Then
                Node = tvwExtendPower.GetNodeAt(e.X, e.Y)
            Else
                Exit Sub
            End If
            If Node Is Nothing Then
                Node = tvwExtendPower.SelectedNode
            Else
                tvwExtendPower.SelectedNode = Node
            End If
            cmdExpand.Enabled = Not Node.IsExpanded
            cmdCollapse.Enabled = Node.IsExpanded
            C1ContextMenu1.ShowContextMenu(CType(sender, Control), New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub btnExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandAll.Click
        tvwExtendPower.ExpandAll()
    End Sub

    Private Sub btnCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseAll.Click
        tvwExtendPower.CollapseAll()
        ' Reopens the root so the top-level entries stay visible after collapsing.
        tvwExtendPower.Nodes(0).Expand()
    End Sub

    Private Sub btnCopyFunctionID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyFunctionID.Click
        ' Reuses the menu handler; Nothing is passed because that handler ignores its event args.
        cmdCopyFunctionID_Click(cmdCopyFunctionID, Nothing)
    End Sub

    Private Sub cmdCopyFunctionID_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopyFunctionID.Click
        Dim FunctionID As String
        ' Takes the text before the first space, for example "A01 Print" gives "A01", so it
        ' depends on the code prefix added in edit mode.
        FunctionID = Strings.Left(tvwExtendPower.SelectedNode.Text, InStr(tvwExtendPower.SelectedNode.Text, " ") - 1)
        Clipboard.SetDataObject(FunctionID)
        MsgBox("已将权限代码(" & FunctionID & ")复制到剪贴板！", MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
    End Sub

    ''' <summary>
    ''' Inherited (SteelBlue) checks can't be toggled. The warning wording depends on whether Type
    ''' is 1 or 2.
    ''' </summary>
    Private Sub tvwExtendPower_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwExtendPower.BeforeCheck
        If e.Node.ForeColor.Equals(Color.SteelBlue) Then
            If Type = 1 Then
                MsgBox(GetLanguageText("User.frmFunctionSet.Prompt1", "不能撤销组所拥有权限，请修改所属组权限或用户所属组！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Else
                MsgBox(GetLanguageText("User.frmFunctionSet.Prompt1.1", "不能撤销上级组所拥有权限，请修改所属上级组权限！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            End If
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Pushes a node's check state down the tree. Groups always follow and recurse, and are reset
    ''' to Black. Function leaves follow unless they are SteelBlue, so inherited rights stay checked
    ''' and the BeforeCheck prompt does not fire during the cascade.
    ''' </summary>
    Private Sub SetChildNodeChecked(ByVal Node As TreeNode)
        Dim ChildNode As TreeNode
        For Each ChildNode In Node.Nodes
            If ChildNode.ImageIndex = 1 Then
                ChildNode.Checked = Node.Checked
                SetChildNodeChecked(ChildNode)
                ChildNode.ForeColor = Color.Black
            ElseIf Not ChildNode.ForeColor.Equals(Color.SteelBlue) Then
                ChildNode.Checked = Node.Checked
                ChildNode.ForeColor = Color.Black
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rolls child state up to the root. A node is checked if any child is checked, and it is Black
    ''' only when every child is checked and Black or SteelBlue; otherwise it is Gray. For example,
    ''' 3 children with 2 checked Black gives CheckedCount 2 and CheckedGroup 2, which is not 3, so
    ''' the node is checked and Gray. A checked Gray child counts only in CheckedCount, so a partial
    ''' state propagates upward.
    ''' </summary>
    Private Sub SetParentNodeChecked(ByVal Node As TreeNode)
        Dim ChildNode As TreeNode
        Dim CheckedCount As Integer
        Dim CheckedGroup As Integer
        If Not Node Is Nothing Then
            CheckedCount = 0
            CheckedGroup = 0
            For Each ChildNode In Node.Nodes
                If ChildNode.Checked Then
                    CheckedCount = CheckedCount + 1
                    If ChildNode.ForeColor.Equals(Color.Black) Or ChildNode.ForeColor.Equals(Color.SteelBlue) Then
                        CheckedGroup = CheckedGroup + 1
                    End If
                End If
            Next
            If CheckedCount = 0 Then
                Node.Checked = False
                Node.ForeColor = Color.Black
            Else
                Node.Checked = True
                If CheckedGroup = Node.GetNodeCount(False) Then
                    Node.ForeColor = Color.Black
                Else
                    Node.ForeColor = Color.Gray
                End If
            End If
            SetParentNodeChecked(Node.Parent)
        End If
    End Sub

    Private Sub tvwExtendPower_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwExtendPower.AfterCheck
        ' Checks set in code arrive with Action Unknown and are ignored here. This stops the
        ' cascade and the loading code from re-triggering this handler for every node they touch.
        If e.Action <> TreeViewAction.Unknown Then
            SetChildNodeChecked(e.Node)
            ' A node the user toggled directly is fully decided, so it loses any Gray or SteelBlue
            ' colour.
            e.Node.ForeColor = Color.Black
            SetParentNodeChecked(e.Node.Parent)
        End If
    End Sub

    Private Sub cmdAddGroupNode_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddGroupNode.Click
        Dim dlgFunctionSetCustomNodeEdit As New frmFunctionSetCustomNodeEdit
        dlgFunctionSetCustomNodeEdit.EditMode = DBKeyAddOrEdit.recAdd
        ' Val reads the leading digits of the tag, giving the FID that becomes the new group's
        ' parent.
        dlgFunctionSetCustomNodeEdit.ParentID = Val(tvwExtendPower.SelectedNode.Tag)
        If dlgFunctionSetCustomNodeEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
            RefreshCustomFunctionTree()
        End If
        dlgFunctionSetCustomNodeEdit.Dispose()
        dlgFunctionSetCustomNodeEdit = Nothing
    End Sub

    Private Sub cmdAddFunction_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddFunction.Click
        Dim dlgFunctionSetCustomNodeEdit As New frmFunctionSetCustomNodeEdit
        dlgFunctionSetCustomNodeEdit.EditFunction = True
        dlgFunctionSetCustomNodeEdit.EditMode = DBKeyAddOrEdit.recAdd
        ' Same dialog in function mode; the new function is placed under the selected node's FID.
        dlgFunctionSetCustomNodeEdit.ParentID = Val(tvwExtendPower.SelectedNode.Tag)
        If dlgFunctionSetCustomNodeEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
            RefreshCustomFunctionTree()
        End If
        dlgFunctionSetCustomNodeEdit.Dispose()
        dlgFunctionSetCustomNodeEdit = Nothing
    End Sub

    Private Sub cmdDeleteNode_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteNode.Click
        If MsgBox("确定删除选定节点？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
            ' Only childless nodes are deleted. The row is removed from the database and the node
            ' is taken out of the tree directly, without a reload.
            If tvwExtendPower.SelectedNode.Nodes.Count = 0 Then
                m_Cnn.Execute("Delete from t_CustomFunctions Where FID=" & Val(tvwExtendPower.SelectedNode.Tag))
                tvwExtendPower.Nodes.Remove(tvwExtendPower.SelectedNode)
            Else
                MsgBox("请先删除子节点！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Sub

    Private Sub cmdModiNode_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdModiNode.Click
        Dim dlgFunctionSetCustomNodeEdit As New frmFunctionSetCustomNodeEdit
        ' The dialog edits a function or a group depending on the node's image index.
        If tvwExtendPower.SelectedNode.ImageIndex = 2 Then
            dlgFunctionSetCustomNodeEdit.EditFunction = True
        End If
        dlgFunctionSetCustomNodeEdit.EditMode = DBKeyAddOrEdit.recEdit
        ' For a function tag such as "12|3,4", Val stops at the "|" and returns 12.
        dlgFunctionSetCustomNodeEdit.ID = Val(tvwExtendPower.SelectedNode.Tag)
        If dlgFunctionSetCustomNodeEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
            RefreshCustomFunctionTree()
        End If
        dlgFunctionSetCustomNodeEdit.Dispose()
        dlgFunctionSetCustomNodeEdit = Nothing
    End Sub

    Private Sub cmdExpand_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExpand.Click
        ' Guards against having no selected node.
        If Not tvwExtendPower.SelectedNode Is Nothing Then
            tvwExtendPower.SelectedNode.Expand()
        End If
    End Sub

    Private Sub cmdCollapse_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCollapse.Click
        If Not tvwExtendPower.SelectedNode Is Nothing Then
            tvwExtendPower.SelectedNode.Collapse()
        End If
    End Sub

    '记录视图查看权限设置
    Private Function build_tvwBasicNode(ByVal row As Integer, ByVal ItemClassID As String) As TreeView
        ' Creates a hidden checkbox tree for one grid row, with the root captioned by the item
        ' class name and filled by LoadBasicNodes. It is hosted inside flxgrdBase so it can float
        ' over the cells.
        Dim Node As TreeNode
        Dim tvwBasicNode As New TreeView()
        tvwBasicNode.Visible = False
        tvwBasicNode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        tvwBasicNode.CheckBoxes = True
        tvwBasicNode.ImageList = ImageListBasicNode
        ' Single quotes in ItemClassID are doubled so the value stays inside the SQL string
        ' literal.
        Node = tvwBasicNode.Nodes.Add(m_Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'"))

        LoadBasicNodes(ItemClassID, Node, 0)

        Node.ImageIndex = 0
        Node.SelectedImageIndex = 0
        Node.Expand()

        tvwBasicNode.ExpandAll()

        tvwBasicNode.Width = 250
        tvwBasicNode.Height = 260
        flxgrdBase.Controls.Add(tvwBasicNode)
        ' The row's Tag caches the tree, so flxgrdBase_Click builds it only once per row.
        flxgrdBase.Rows(row).Tag = tvwBasicNode


        AddHandler tvwBasicNode.AfterCheck, AddressOf tvwBasicNode_AfterCheck
        AddHandler tvwBasicNode.BeforeCheck, AddressOf tvwBasicNode_BeforeCheck
        Return tvwBasicNode
    End Function
 
    Private Sub flxgrdBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flxgrdBase.Click
        ' Acts only on a RecordViewPowerSet cell that shows an image; a click anywhere else hides
        ' the open popup.
        If flxgrdBase.MouseCol = flxgrdBase.Cols.IndexOf("RecordViewPowerSet", True) AndAlso _
            flxgrdBase.FlexGrid.GetCellImage(flxgrdBase.FlexGrid.MouseRow, flxgrdBase.FlexGrid.MouseCol) IsNot Nothing Then
            Dim tvwBasicNode As TreeView
            tvwBasicNode = flxgrdBase.Rows(flxgrdBase.MouseRow).Tag
            If tvwBasicNode Is Nothing Then
                ' Builds the tree for this row on first use, keyed by the row's FID.
                tvwBasicNode = build_tvwBasicNode(flxgrdBase.MouseRow, flxgrdBase.Item(flxgrdBase.MouseRow, "FID"))
            End If
            If tvwBasicNode.Visible Then
                tvwBasicNode.Visible = False
            Else
                '设置当前显示节点不可见
                If VisibleTvwBasicNode IsNot Nothing Then
                    VisibleTvwBasicNode.Visible = False
                End If
                ' Places the popup just below the clicked row, adjusted by the grid's scroll
                ' position.
                tvwBasicNode.Top = flxgrdBase.FlexGrid.Rows(flxgrdBase.FlexGrid.MouseRow).Bottom + _
                    flxgrdBase.FlexGrid.ScrollPosition.Y
                ' Puts the popup's right edge 8 pixels past the centre of the column. For a column
                ' at Left 400 with Width 60, Left is 400 - 250 + 30 + 8 = 188, so the right edge
                ' is at 438.
                tvwBasicNode.Left = flxgrdBase.FlexGrid.Cols("RecordViewPowerSet").Left - _
                                            tvwBasicNode.Width + _
                                            flxgrdBase.Cols("RecordViewPowerSet").Width / 2 + 8 + _
                                            flxgrdBase.FlexGrid.ScrollPosition.X
                tvwBasicNode.BringToFront()
                tvwBasicNode.Visible = True
                VisibleTvwBasicNode = tvwBasicNode
            End If
        Else
            If VisibleTvwBasicNode IsNot Nothing Then
                VisibleTvwBasicNode.Visible = False
            End If
        End If
    End Sub
#End Region

End Class
