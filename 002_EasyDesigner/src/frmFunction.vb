' Edits a tree of business organizations (folders, image index 0) and business units (image index
' 1) stored in t_OA_Func, and each unit's list of documents taken from t_OA_DocInfo, whose
' per-document settings live in t_OA_FuncDocs. Both trees load lazily: each folder gets an unnamed
' placeholder child, and the AfterExpand handlers replace it with the rows whose FParentID is that
' folder's key. Edits stay in memory until cmdSave writes them: in node Tags, in FuncInfo and Doc
' objects, and in the DeleteInfo list. cmdSave.Enabled doubles as the unsaved-changes flag that
' closing, export and import check. Export copies the saved rows into a new Jet database file,
' with a marker table telling whether the whole tree or one subtree was written.
Option Strict Off
Option Explicit On
Imports C1.C1Excel
Imports Easy.Win.EasyFC

Public Class frmFunction

    ''' <summary>
    ''' Stored in the Tag of a unit node once that unit has been created or first selected. SaveInfo
    ''' inserts the t_OA_Func row while IsNew is True and otherwise updates it. It then clears
    ''' IsNew, so a second save updates the row instead of inserting it again.
    ''' </summary>
    Private Class FuncInfo
        Public IsNew As Boolean
        ''' <summary>
        ''' Read from FFuncType on first selection and written back unchanged on save; nothing on
        ''' this form changes it, so a newly created unit keeps the default 0.
        ''' </summary>
        Public FuncType As Short
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '公文信息集合:Key=DataID,Tag=Doc
        Public Docs As New Collection
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    End Class
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '公文信息，Tag为DocInfo
    Private Class Doc
        ''' <summary>
        ''' AfterSelect inserts the tvwUnit node at this position, cmdSortUnitDoc renumbers it from
        ''' 0 in display order, and SaveInfo stores it as FIndex.
        ''' </summary>
        Public Index As Integer '序号
        Public DataID As String '数据ID
        Public MustProc As Boolean '是否必须处理
        ''' <summary>
        ''' Holds the DataID of another document of the same unit, picked in cmbMustHaveDoc; the
        ''' blank entry gives Nothing, which SaveInfo turns into an empty string by appending "".
        ''' </summary>
        Public MustHaveDoc As String '下面文书必须有内容：
        Public MaxDocs As Short '最大公文篇数
        Public ProcLimitDays As Short '处理期限最多：天
        ''' <summary>
        ''' One of the cmbShareLevel values added on load: 0 to 4, or 10.
        ''' </summary>
        Public ShareLevel As Short '公文共享级别：
        ''' <summary>
        ''' These three start True only for documents added through btnAddDoc; documents read from
        ''' the database take their stored flags.
        ''' </summary>
        Public Addable As Boolean = True
        Public Editable As Boolean = True
        Public Delable As Boolean = True
        Public InitOpen As Boolean
        Public CloseDocPack As Boolean
    End Class
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '删除的数据
    Private DeleteInfo As ArrayList
    ''' <summary>
    ''' True while code fills the detail controls, so their change handlers neither copy the values
    ''' back into a Doc nor mark the form dirty.
    ''' </summary>
    Private IsLoading As Boolean
    ''' <summary>
    ''' Node that DragOver last painted blue; the next DragOver or the DragDrop restores its white
    ''' background and black text before doing anything else.
    ''' </summary>
    Private LastDragToNode As TreeNode
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub frmFunction_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each item's value is the number stored in FShareLevel, so ShowUnitInfo can select by
        ' Doc.ShareLevel and the change handler converts the chosen string back, e.g. "10" becomes
        ' 10.
        cmbShareLevel.AddItem("私人数据", "0")
        cmbShareLevel.AddItem("岗位共享", "1")
        cmbShareLevel.AddItem("本部门共享", "2")
        cmbShareLevel.AddItem("上级部门共享", "3")
        cmbShareLevel.AddItem("完全共享", "4")
        cmbShareLevel.AddItem("发布者共享", "10")

        ' An empty ParentID loads only the top level of both trees; deeper levels load when a
        ' folder is expanded.
        LoadChild(tvwFunction.Nodes, "")
        LoadAppDataChild(tvwAppData.Nodes, "")
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub LoadAppDataChild(ByVal Nodes As TreeNodeCollection, ByVal ParentID As String)
        Dim t As DataTable, Row As DataRow

        ' Only FType=0 rows are shown, ordered by FIndex so siblings appear in their stored order.
        t = Cnn.GetDataTable("Select FDocInfoID,FDocInfoName,FNodeType from t_OA_DocInfo Where FParentID='" & SQLEncode(ParentID) & "' And FType=0 Order By FIndex")
        For Each Row In t.Rows
            ' Node is declared as Object and the row values are Objects, so under Option Strict
            ' Off the Add overload is chosen at run time. Here FNodeType is a string used as the
            ' image key, and the node key is FDocInfoID, which Nodes.Find relies on later.
            Dim Node As Object = Nodes.Add(Row("FDocInfoID"), Row("FDocInfoName"), Row("FNodeType"), Row("FNodeType"))

            ' Folders get an unnamed placeholder child so they show an expand sign;
            ' tvwAppData_AfterExpand removes it and loads the real children.
            If Row("FNodeType") = "folder" Then
                Node.Nodes.Add("")
            End If
        Next
        t.Dispose()
        t = Nothing
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub frmFunction_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' If Yes, the form saves and then closes. If No, it closes and drops the in-memory edits
        ' and the pending deletes. Cancel keeps the form open.
        If cmdSave.Enabled Then
            Select Case MsgBox("是否保存所做的修改？", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "提示")
                Case MsgBoxResult.Yes
                    cmdSave_Click(cmdSave, Nothing)
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub LoadChild(ByVal Nodes As TreeNodeCollection, ByVal ParentID As String)
        Dim t As DataTable, Row As DataRow

        ' Same lazy loading as LoadAppDataChild, but FNodeType is numeric here: 0 for an
        ' organization folder and 1 for a unit. That number becomes the image index that the rest
        ' of the form tests.
        t = Cnn.GetDataTable("Select FFuncID,FFuncName,FNodeType from t_OA_Func Where FParentID='" & SQLEncode(ParentID) & "' And FType=0 Order By FIndex")
        For Each Row In t.Rows
            Dim Node As Object = Nodes.Add(Row("FFuncID"), Row("FFuncName"), Row("FNodeType"), Row("FNodeType"))

            ' Only folders get the placeholder child that tvwFunction_AfterExpand replaces.
            If Row("FNodeType") = 0 Then
                Node.Nodes.Add("")
            End If
        Next
        t.Dispose()
        t = Nothing
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdAddFolder_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddFolder.Click
        ' The key is a new braced upper-case GUID of 38 characters (32 hex digits, 4 hyphens, 2
        ' braces), which fits the VarChar(38) key columns of the export file; it becomes FFuncID
        ' on save.
        Dim Node As TreeNode = tvwFunction.Nodes.Add("{" & System.Guid.NewGuid.ToString.ToUpper & "}", "新业务组织", 0, 0)

        tvwFunction.SelectedNode = Node
        ' The string "New" in the Tag makes SaveInfo insert this folder instead of updating it;
        ' SaveInfo clears the Tag afterwards.
        Node.Tag = "New"
        ' Label editing starts at once so the user can replace the default name; AfterLabelEdit
        ' rejects a blank one.
        Node.BeginEdit()
        cmdSave.Enabled = True
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdAddChildFolder_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddChildFolder.Click
        If Not tvwFunction.SelectedNode Is Nothing Then
            ' Expanding first replaces the placeholder with the stored children, so the new folder
            ' is appended after them.
            tvwFunction.SelectedNode.Expand()
            Dim Node As TreeNode = tvwFunction.SelectedNode.Nodes.Add("{" & System.Guid.NewGuid.ToString.ToUpper & "}", "新子业务组织", 0, 0)

            tvwFunction.SelectedNode = Node
            Node.Tag = "New"
            Node.BeginEdit()
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdAddFunc_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddFunc.Click
        Dim Nodes As TreeNodeCollection

        ' With a selection, the new unit becomes its child, and AfterSelect enables this command
        ' only for folders. With no selection, the unit goes to the top level.
        If Not tvwFunction.SelectedNode Is Nothing Then
            tvwFunction.SelectedNode.Expand()
            Nodes = tvwFunction.SelectedNode.Nodes
        Else
            Nodes = tvwFunction.Nodes
        End If

        Dim Node As TreeNode = Nodes.Add("{" & System.Guid.NewGuid.ToString.ToUpper & "}", "新业务单元", 1, 1)
        ' A new unit gets its FuncInfo at once, with IsNew set and an empty Docs collection, so
        ' AfterSelect never queries the database for it.
        Dim FuncInfo As New FuncInfo

        FuncInfo.IsNew = True
        Node.Tag = FuncInfo
        tvwFunction.SelectedNode = Node
        Node.BeginEdit()
        cmdSave.Enabled = True
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwFunction_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFunction.AfterExpand
        ' An unnamed first child is the placeholder from LoadChild. Once it is removed and the
        ' children are loaded, later expands skip this branch.
        If e.Node.FirstNode.Name = "" Then
            e.Node.FirstNode.Remove()
            LoadChild(e.Node.Nodes, e.Node.Name)
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwFunction_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwFunction.AfterLabelEdit
        ' e.Label is Nothing when the user cancels or leaves the text unchanged, so nothing is
        ' marked dirty then.
        If IsNothing(e.Label) = False Then
            If Trim(e.Label) = "" Then
                MsgBox("名称不能空！", MsgBoxStyle.Exclamation, "提示")
                ' Cancelling keeps the previous label; the node text is what SaveInfo stores as
                ' FFuncName.
                e.CancelEdit = True
            Else
                cmdSave.Enabled = True
            End If
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwFunction_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFunction.AfterSelect
        IsLoading = True
        ' Image index 0 means a folder, which enables the folder commands and disables the
        ' document area; any other index is treated as a unit.
        If e.Node.ImageIndex = 0 Then
            cmdAddChildFolder.Enabled = True
            cmdAddFunc.Enabled = True
            cmdSortChild.Enabled = True
            splDocs.Enabled = False
            pnlDocInfo.Enabled = False

            tvwUnit.Nodes.Clear()
            cmbMustHaveDoc.SelectedValue = ""
        Else
            cmdAddChildFolder.Enabled = False
            cmdAddFunc.Enabled = False
            cmdSortChild.Enabled = False
            splDocs.Enabled = True

            Dim FuncInfo As FuncInfo = e.Node.Tag

            ' On the first selection of a stored unit, its row and its document list are read once
            ' and cached in the Tag. Every later edit works on this cached copy until it is saved.
            If FuncInfo Is Nothing Then
                FuncInfo = New FuncInfo

                Dim FuncRow As DataRow

                FuncRow = Cnn.GetSingleRow("Select * from t_OA_Func Where FFuncID='" & SQLEncode(e.Node.Name) & "'")
                ' If the t_OA_Func row is missing, the unit keeps an empty FuncInfo with IsNew
                ' False.
                If Not FuncRow Is Nothing Then
                    FuncInfo.FuncType = FuncRow("FFuncType")

                    Dim t As DataTable, dRow As DataRow, Doc As Doc

                    t = Cnn.GetDataTable("Select * from t_OA_FuncDocs Where FFuncID='" & SQLEncode(e.Node.Name) & "' Order By FIndex")
                    For Each dRow In t.Rows
                        Doc = New Doc
                        Doc.Index = dRow("FIndex")
                        Doc.DataID = dRow("FDocInfoID")
                        Doc.MustProc = dRow("FMustProc")
                        Doc.MaxDocs = dRow("FMaxDocs")
                        Doc.MustHaveDoc = dRow("FMustHaveDoc")
                        Doc.ProcLimitDays = dRow("FProcLimitDays")
                        Doc.ShareLevel = dRow("FShareLevel")

                        Doc.Addable = dRow("FAddable")
                        Doc.Editable = dRow("FEditable")
                        Doc.Delable = dRow("FDelable")

                        Doc.InitOpen = dRow("FInitOpen")
                        Doc.CloseDocPack = dRow("FCloseDocPack")

                        ' The Collection is keyed by DataID, which lets the change handlers find
                        ' the Doc from the key of the selected tvwUnit node.
                        FuncInfo.Docs.Add(Doc, Doc.DataID)
                    Next
                    t.Dispose()
                    t = Nothing
                End If

                e.Node.Tag = FuncInfo
            End If

            tvwUnit.Nodes.Clear()
            cmbMustHaveDoc.Clear()

            Dim uDataInfo As Doc, Row As DataRow

            ' Collection order follows the FIndex order of the query, and each node is inserted at
            ' its Doc.Index. A Doc whose FDocInfoID has no t_OA_DocInfo row gets no node, but it
            ' stays in Docs and is saved again.
            For Each uDataInfo In FuncInfo.Docs
                Row = Cnn.GetSingleRow("Select FDocInfoName,FNodeType from t_OA_DocInfo Where FDocInfoID='" & SQLEncode(uDataInfo.DataID & "") & "'")
                If Not Row Is Nothing Then
                    tvwUnit.Nodes.Insert(uDataInfo.Index, uDataInfo.DataID, Row("FDocInfoName"), Row("FNodeType"), Row("FNodeType"))
                End If
            Next

            If tvwUnit.Nodes.Count > 0 Then
                btnRemoveDoc.Enabled = True
                pnlDocInfo.Enabled = True
                ' Selecting the first document raises tvwUnit_AfterSelect, which fills the detail
                ' panel for it.
                tvwUnit.SelectedNode = tvwUnit.Nodes(0)
            Else
                btnRemoveDoc.Enabled = False
                pnlDocInfo.Enabled = False
            End If
        End If
        IsLoading = False

        ' Shows the selected node's key, its FFuncID, for either node type.
        txtDataID.Text = e.Node.Name
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwFunction_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFunction.MouseUp
        If e.Button = MouseButtons.Right Then
            ' A right click first moves the selection to the node under the pointer, so the
            ' context menu commands act on that node. A click on empty space keeps the old
            ' selection.
            Dim Node As TreeNode = tvwFunction.GetNodeAt(e.X, e.Y)

            If Not Node Is Nothing Then
                tvwFunction.SelectedNode = Node
            End If

            C1ContextMenu1.ShowContextMenu(sender, e.Location)
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        ' Deletes run after SaveInfo, and DeleteData removes children before the row itself,
        ' following FParentID at every level.
        SaveInfo("", tvwFunction.Nodes)
        ' DeleteInfo exists only after cmdDelete has run; resetting it to Nothing means each
        ' recorded key is deleted by one save only.
        If Not DeleteInfo Is Nothing Then
            Dim ID As String

            For Each ID In DeleteInfo
                DeleteData(ID)
            Next
            DeleteInfo = Nothing
        End If
        ' Clearing the dirty flag lets the form close, export or import without a prompt.
        cmdSave.Enabled = False
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub DeleteData(ByVal ID As String)
        Dim t As DataTable, Row As DataRow

        t = Cnn.GetDataTable("Select FFuncID from t_OA_Func Where FParentID='" & SQLEncode(ID) & "'")
        For Each Row In t.Rows
            DeleteData(Row("FFuncID"))
        Next
        t.Dispose()
        t = Nothing

        Cnn.Execute("Delete from t_OA_Func Where FFuncID='" & SQLEncode(ID) & "'")
        ' The unit's document links are removed together with its t_OA_Func row.
        Cnn.Execute("Delete from t_OA_FuncDocs Where FFuncID='" & SQLEncode(ID) & "'")
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub SaveInfo(ByVal ParentID As String, ByVal Nodes As TreeNodeCollection)
        ' Walks the tree depth first and writes each node under its parent's key, which is empty
        ' at the top level. FIndex comes from the node's position among its siblings and FFullName
        ' from Node.FullPath. For example, unit B under folder A is stored as "A\B" with the
        ' default path separator.
        Dim SQL As String, Node As TreeNode, FuncInfo As FuncInfo = Nothing, Doc As Doc, i As Integer, ShareLeval As Short

        ' Placeholder children have an empty Name and are skipped below, so the stored children of
        ' folders never expanded are left untouched.
        For Each Node In Nodes
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Node.Name <> "" Then
                ShareLeval = 0

                If Node.ImageIndex = 0 Then
                    '业务组织
                    If Node.Tag = "New" Then
                        ' Folder rows are inserted with FNodeType 0 and take the parent key passed
                        ' down by the recursive call.
                        SQL = "Insert Into t_OA_Func(FParentID,FFuncID,FFuncName,FFullName,FNodeType,FIndex)" & _
                            "Values('" & SQLEncode(ParentID) & "','" & SQLEncode(Node.Name) & "','" & SQLEncode(Node.Text) & "','" & SQLEncode(Node.FullPath) & "',0," & Node.Index & ")"
                        Cnn.Execute(SQL)

                        ' Clearing the Tag makes the next save update this folder instead of
                        ' inserting it again.
                        Node.Tag = Nothing
                    Else
                        ' Existing folders are updated in full, so renames, moves by drag and drop
                        ' and new sort positions all reach the database.
                        SQL = "Update t_OA_Func set FParentID='" & SQLEncode(ParentID) & "',FFuncName='" & SQLEncode(Node.Text) & "',FFullName='" & SQLEncode(Node.FullPath) & _
                            "',FIndex=" & Node.Index & " Where FFuncID='" & SQLEncode(Node.Name) & "'"
                        Cnn.Execute(SQL)
                    End If
                    ' Children are written after their parent, with this folder's key as their
                    ' FParentID.
                    SaveInfo(Node.Name, Node.Nodes)
                Else
                    '业务单元
                    FuncInfo = Node.Tag

                    ' A unit that was never selected has no FuncInfo, so only its FIndex is
                    ' written; its other columns and its documents were never loaded.
                    If FuncInfo Is Nothing Then
                        '只排序
                        SQL = "Update t_OA_Func set FIndex=" & Node.Index & " Where FFuncID='" & SQLEncode(Node.Name) & "'"
                        Cnn.Execute(SQL)
                    Else
                        If FuncInfo.IsNew Then
                            SQL = "Insert Into t_OA_Func(FParentID,FFuncID,FFuncName,FFullName,FNodeType,FFuncType,FIndex)" & _
                                "Values('" & SQLEncode(ParentID) & "','" & SQLEncode(Node.Name) & "','" & SQLEncode(Node.Text) & "','" & SQLEncode(Node.FullPath) & "'," & Node.ImageIndex & "," & _
                                FuncInfo.FuncType & "," & Node.Index & ")"
                            Cnn.Execute(SQL)

                            FuncInfo.IsNew = False
                        Else
                            SQL = "Update t_OA_Func set FParentID='" & SQLEncode(ParentID) & "',FFuncName='" & SQLEncode(Node.Text) & "',FFullName='" & SQLEncode(Node.FullPath) & "',FFuncType=" & FuncInfo.FuncType & _
                                ",FIndex=" & Node.Index & " Where FFuncID='" & SQLEncode(Node.Name) & "'"
                            Cnn.Execute(SQL)
                        End If
                        ' Document links are rewritten wholesale: every stored link of the unit is
                        ' deleted, then each Doc in the collection is inserted again, so removals
                        ' from Docs reach the database.
                        Cnn.Execute("Delete from t_OA_FuncDocs Where FFuncID='" & SQLEncode(Node.Name) & "'")
                        ' Collection items are indexed from 1; each Boolean is written as 1 or 0.
                        For i = 1 To FuncInfo.Docs.Count
                            Doc = FuncInfo.Docs(i)
                            SQL = "Insert Into t_OA_FuncDocs(FFuncID" & _
                                ",FDocInfoID,FMustProc,FMustHaveDoc,FMaxDocs,FProcLimitDays,FShareLevel,FAddable,FEditable,FDelable,FInitOpen,FCloseDocPack,FIndex)" & _
                                "Values('" & SQLEncode(Node.Name) & "','" & _
                                SQLEncode(Doc.DataID & "") & "'," & IIf(Doc.MustProc, 1, 0) & ",'" & SQLEncode(Doc.MustHaveDoc & "") & "'," & Doc.MaxDocs & _
                                "," & Doc.ProcLimitDays & "," & Doc.ShareLevel & "," & IIf(Doc.Addable, 1, 0) & _
                                "," & IIf(Doc.Editable, 1, 0) & "," & IIf(Doc.Delable, 1, 0) & _
                                "," & IIf(Doc.InitOpen, 1, 0) & "," & IIf(Doc.CloseDocPack, 1, 0) & _
                                "," & Doc.Index & ")"
                            Cnn.Execute(SQL)
                        Next i
                    End If
                End If
            End If
        Next
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdSortChild_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSortChild.Click
        Dim Dlg As frmNodeSort

        If Not tvwFunction.SelectedNode Is Nothing Then
            ' Expanding loads the stored children, so the sort dialog receives real nodes and not
            ' the placeholder.
            If Not tvwFunction.SelectedNode.IsExpanded Then
                tvwFunction.SelectedNode.Expand()
            End If

            Dlg = New frmNodeSort

            Dlg.Nodes = tvwFunction.SelectedNode.Nodes
            ' Only an OK result marks the form dirty; the next save then writes each child's
            ' position as its FIndex.
            If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                cmdSave.Enabled = True
            End If
            Dlg.Dispose()
            Dlg = Nothing
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdSortRoot_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSortRoot.Click
        Dim Dlg As frmNodeSort = New frmNodeSort

        ' Works on the top-level nodes, which are loaded at startup and so need no expand.
        Dlg.Nodes = tvwFunction.Nodes
        If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            cmdSave.Enabled = True
        End If
        Dlg.Dispose()
        Dlg = Nothing
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
        If tvwFunction.SelectedNode Is Nothing Then Exit Sub

        If DeleteInfo Is Nothing Then
            DeleteInfo = New ArrayList
        End If

        ' Only the key is recorded, and the node leaves the tree at once. The rows, including
        ' every stored descendant, are deleted by cmdSave, so closing without saving drops the
        ' deletion. A node that was never saved is recorded too, and its delete statements then
        ' match no rows.
        DeleteInfo.Add(tvwFunction.SelectedNode.Name)
        tvwFunction.SelectedNode.Remove()

        cmdSave.Enabled = True
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwUnit_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwUnit.AfterLabelEdit
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwUnit_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwUnit.AfterSelect
        IsLoading = True

        ' The Tag of the selected unit holds its FuncInfo, which AfterSelect set before filling
        ' tvwUnit.
        Dim uFuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag

        ' IsLoading keeps the change handlers quiet while ShowUnitInfo sets the controls.
        ShowUnitInfo(uFuncInfo.Docs(e.Node.Name))
        IsLoading = False

        ' Find searches only the nodes already loaded in tvwAppData; if the document sits under a
        ' folder never expanded, LocateAppData loads the path down to it.
        Dim Nodes() As TreeNode = tvwAppData.Nodes.Find(e.Node.Name, True)

        If Nodes.Length > 0 Then
            tvwAppData.SelectedNode = Nodes(0)
        Else
            tvwAppData.SelectedNode = LocateAppData(e.Node.Name)
        End If

        If Not tvwAppData.SelectedNode Is Nothing Then
            tvwAppData.SelectedNode.EnsureVisible()
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function LocateAppData(ByVal DataID As String) As TreeNode
        ' Climbs FParentID links until it reaches an ancestor already in tvwAppData, then expands
        ' back down. Example: document D sits in folder B, which sits in top-level folder A, and
        ' only A is loaded. B is not found but its parent A is, so A is expanded and B returned.
        ' Then B is expanded and D returned.
        Dim Node As TreeNode = Nothing, ParentID As String = Cnn.GetSingleValue("Select FParentID from t_OA_DocInfo Where FDocInfoID='" & SQLEncode(DataID) & "'")

        ' A top-level item has an empty FParentID, so an item that Find missed at the top level
        ' yields Nothing.
        If ParentID <> "" Then
            Dim Nodes() As TreeNode = tvwAppData.Nodes.Find(ParentID, True)

            If Nodes.Length > 0 Then
                Node = Nodes(0)
            Else
                Node = LocateAppData(ParentID)
            End If
            If Not Node Is Nothing Then
                ' Expanding raises tvwAppData_AfterExpand, which loads the children that the
                ' following Find searches.
                Node.Expand()
                Nodes = Node.Nodes.Find(DataID, True)
                If Nodes.Length > 0 Then
                    Return Nodes(0)
                End If
            End If
        End If
        ' If the item is not among the ancestor's children, the ancestor itself is returned and
        ' becomes the selection instead.
        Return Node
    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ShowUnitInfo(ByVal Doc As Doc)
        ' Copies one Doc into the detail controls; its caller sets IsLoading around the call so
        ' the change handlers ignore these assignments.
        Dim n As TreeNode

        chkMustProc.Checked = Doc.MustProc
        cmbMustHaveDoc.Clear()
        ' The first item is blank and has no value, meaning no required document.
        cmbMustHaveDoc.AddItem("", Nothing)
        For Each n In tvwUnit.Nodes
            ' Reads as (n Is SelectedNode) = False, so every other document of the unit is
            ' offered, but not the one being edited.
            If n Is tvwUnit.SelectedNode = False Then
                cmbMustHaveDoc.AddItem(n.Text, n.Name)
            End If
        Next
        ' The list is rebuilt for each document shown, so it matches the current tvwUnit nodes
        ' before the stored DataID is selected.
        cmbMustHaveDoc.SelectedValue = Doc.MustHaveDoc

        cmbShareLevel.SelectedValue = Doc.ShareLevel

        chkAddable.Checked = Doc.Addable
        chkEditable.Checked = Doc.Editable
        chkDelable.Checked = Doc.Delable

        numMaxDocs.Value = Doc.MaxDocs
        numProcLimitDays.Value = Doc.ProcLimitDays

        chkInitOpen.Checked = Doc.InitOpen
        chkCloseDocPack.Checked = Doc.CloseDocPack
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwUnit_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwUnit.MouseUp
        ' The menu opens only when some document is already selected, and a right click on a node
        ' selects that node first.
        If tvwUnit.SelectedNode Is Nothing = False Then
            If e.Button = MouseButtons.Right Then
                Dim Node As TreeNode = tvwUnit.GetNodeAt(e.X, e.Y)

                If Not Node Is Nothing Then
                    tvwUnit.SelectedNode = Node
                End If

                ContextMenuUnit.ShowContextMenu(sender, e.Location)
            End If
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwAppData_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwAppData.AfterExpand
        ' Same placeholder check as tvwFunction_AfterExpand, but it loads t_OA_DocInfo children.
        If e.Node.FirstNode.Name = "" Then
            e.Node.FirstNode.Remove()
            LoadAppDataChild(e.Node.Nodes, e.Node.Name)
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub btnAddDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDoc.Click
        If Not tvwAppData.SelectedNode Is Nothing Then
            ' Folders cannot be attached; only non-folder items of tvwAppData become documents of
            ' the unit.
            If tvwAppData.SelectedNode.ImageKey <> "folder" Then
                ' The unit's FuncInfo was cached in the Tag when AfterSelect ran for it.
                Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag

                ' The DataID is the Collection key, so a document can appear only once per unit; a
                ' second attempt shows a message instead.
                If FuncInfo.Docs.Contains(tvwAppData.SelectedNode.Name) = False Then
                    ' The new Doc keeps the field defaults: Index 0, the Addable, Editable and
                    ' Delable flags True, and everything else False or 0.
                    Dim Doc As New Doc

                    Doc.DataID = tvwAppData.SelectedNode.Name
                    FuncInfo.Docs.Add(Doc, tvwAppData.SelectedNode.Name)

                    ' Selecting the new node shows its settings through tvwUnit_AfterSelect.
                    tvwUnit.SelectedNode = tvwUnit.Nodes.Add(tvwAppData.SelectedNode.Name, tvwAppData.SelectedNode.Text, tvwAppData.SelectedNode.ImageKey, tvwAppData.SelectedNode.ImageKey)
                    btnRemoveDoc.Enabled = True
                    pnlDocInfo.Enabled = True
                    cmdSave.Enabled = True
                Else
                    MsgBox("该文档已经在业务单元中！", MsgBoxStyle.Information, "提示")
                End If
            End If
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub btnRemoveDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveDoc.Click
        Dim FuncInfo As FuncInfo

        If Not tvwUnit.SelectedNode Is Nothing Then
            FuncInfo = tvwFunction.SelectedNode.Tag
            ' Removing by key keeps Docs and tvwUnit in step; the next save rewrites the unit's
            ' links without this document.
            FuncInfo.Docs.Remove(tvwUnit.SelectedNode.Name)

            tvwUnit.SelectedNode.Remove()
            cmdSave.Enabled = True
        End If
        ' The remove button and the detail panel stay enabled only while the unit still has
        ' documents.
        btnRemoveDoc.Enabled = tvwUnit.Nodes.Count > 0
        pnlDocInfo.Enabled = btnRemoveDoc.Enabled
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdRemoveDoc_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRemoveDoc.Click
        ' The context menu command reuses the button's handler.
        btnRemoveDoc_Click(btnRemoveDoc, Nothing)
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdSortUnitDoc_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSortUnitDoc.Click
        Dim Dlg As frmNodeSort = New frmNodeSort, i%

        Dlg.Nodes = tvwUnit.Nodes
        If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag

            ' Positions are renumbered from 0 in the new order. For example, A,B,C sorted to C,A,B
            ' gives C 0, A 1 and B 2. SaveInfo stores these as FIndex, and AfterSelect inserts by
            ' them on the next load.
            For i = 0 To tvwUnit.Nodes.Count - 1
                FuncInfo.Docs(tvwUnit.Nodes(i).Name).Index = i
            Next i
            cmdSave.Enabled = True
        End If
        Dlg.Dispose()
        Dlg = Nothing
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub chkMustProc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMustProc.CheckedChanged
        ' Every detail handler follows this pattern: ignore changes made while loading, otherwise
        ' copy the control value into the Doc keyed by the selected tvwUnit node and mark the form
        ' dirty.
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            Doc.MustProc = chkMustProc.Checked
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmbMustHaveDoc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMustHaveDoc.SelectedIndexChanged
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            ' The blank entry has the value Nothing, which is saved as an empty string.
            Doc.MustHaveDoc = cmbMustHaveDoc.SelectedValue
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmbShareLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbShareLevel.SelectedIndexChanged
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            ' The string value converts implicitly under Option Strict Off, e.g. "3" becomes 3.
            Doc.ShareLevel = cmbShareLevel.SelectedValue
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub numMaxDocs_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numMaxDocs.ValueChanged
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            ' The control value is narrowed to Short by implicit conversion.
            Doc.MaxDocs = numMaxDocs.Value
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub numProcLimitDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numProcLimitDays.ValueChanged
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            Doc.ProcLimitDays = numProcLimitDays.Value
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub chkInitOpen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInitOpen.CheckedChanged
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            Doc.InitOpen = chkInitOpen.Checked
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwFunction_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFunction.DragDrop
        ' Removes the highlight that DragOver left on the last target.
        If Not LastDragToNode Is Nothing Then
            LastDragToNode.BackColor = Color.White
            LastDragToNode.ForeColor = Color.Black
        End If

        ' sender is the tree itself, used late-bound; its SelectedNode is the dragged node, which
        ' ItemDrag selected.
        If sender.SelectedNode Is Nothing Then Exit Sub

        Dim pt As Point = sender.PointToClient(New Point(e.X, e.Y))
        Dim toNode As TreeNode = sender.GetNodeAt(pt.X, pt.Y)

        ' The node moves by cloning it with its subtree, adding the clone under the target or at
        ' the top level, and removing the original. The key is kept, so SaveInfo updates the
        ' existing row with its new FParentID and FIndex.
        Dim newNode As TreeNode = sender.SelectedNode.Clone

        ' Dropping on empty space makes the node top-level. DragOver has already refused units,
        ' the node itself and its descendants as targets.
        If toNode Is Nothing Then
            tvwFunction.Nodes.Add(newNode)
        Else
            ' Expanding the target loads its stored children first, so the moved node is appended
            ' after them.
            toNode.Expand()
            toNode.Nodes.Add(newNode)
        End If
        sender.SelectedNode.Remove()
        cmdSave.Enabled = True
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwFunction_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFunction.DragOver
        If Not LastDragToNode Is Nothing Then
            LastDragToNode.BackColor = Color.White
            LastDragToNode.ForeColor = Color.Black
        End If

        Dim pt As Point = sender.PointToClient(New Point(e.X, e.Y))
        Dim toNode As TreeNode = sender.GetNodeAt(pt.X, pt.Y)

        ' Empty space is an accepted target and means the top level.
        If toNode Is Nothing Then
            e.Effect = DragDropEffects.Move
            Exit Sub
        End If
        ' Dropping on the node itself or on a unit (image index 1) is refused.
        If toNode Is sender.SelectedNode OrElse toNode.ImageIndex = 1 Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        ' Walking up from the target refuses a drop into the dragged node's own subtree, where the
        ' clone would land inside the node that DragDrop then removes.
        Dim Node As TreeNode = toNode.Parent

        While Not Node Is Nothing
            If Node Is sender.SelectedNode Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            Node = Node.Parent
        End While

        e.Effect = DragDropEffects.Move
        ' The accepted target is painted and remembered, so the next DragOver or the drop can
        ' restore its colours.
        toNode.BackColor = Color.Blue
        toNode.ForeColor = Color.White
        LastDragToNode = toNode
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwFunction_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwFunction.ItemDrag
        ' Selects the node under the pointer before dragging, because DragOver and DragDrop treat
        ' the selected node as the dragged one.
        Dim pt As Point = sender.PointToClient(Control.MousePosition)
        Dim tn As TreeNode = sender.GetNodeAt(pt.X, pt.Y)

        If sender.SelectedNode IsNot tn Then
            sender.SelectedNode = tn
        End If

        If Not sender.SelectedNode Is Nothing Then
            sender.DoDragDrop(sender.SelectedNode, DragDropEffects.Move)
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub chkEditable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEditable.CheckedChanged
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            Doc.Editable = chkEditable.Checked
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub chkDelable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDelable.Click
        ' Click fires for user clicks and not when ShowUnitInfo sets Checked, unlike the
        ' CheckedChanged event used for the other boxes.
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            Doc.Delable = chkDelable.Checked
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub chkAddable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddable.Click
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            Doc.Addable = chkAddable.Checked
            cmdSave.Enabled = True
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        ' Export reads the database and not the tree, so unsaved edits must be saved first.
        If cmdSave.Enabled Then
            MsgBox("请先保存所做的修改！", MsgBoxStyle.Information, "提示")
        Else
            Dim Dlg As New frmExportType, Type As Short

            If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Type stays 0 when the dialog is cancelled. A value of 1 exports the whole tree,
                ' and 2 exports the selected node plus, for a folder, its subtree.
                Type = IIf(Dlg.RadioButton1.Checked, 1, 2)
            End If
            Dlg.Dispose()
            Dlg = Nothing
            If Type = 0 Then Exit Sub
            If Type = 2 AndAlso tvwFunction.SelectedNode Is Nothing Then Exit Sub

            Dim SaveDlg As New System.Windows.Forms.SaveFileDialog, FileName As String = ""

            SaveDlg.Filter = "功能环节定义文件(*.func)|*.func"
            If Type = 1 Then
                SaveDlg.FileName = "全部功能环节定义"
            Else
                SaveDlg.FileName = tvwFunction.SelectedNode.Text
            End If
            If SaveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                FileName = SaveDlg.FileName
            End If
            SaveDlg.Dispose()
            SaveDlg = Nothing

            If FileName = "" Then Exit Sub

            Try
                ' An existing file is deleted first so that Catalog.Create builds a new, empty Jet
                ' database at that path.
                If IO.File.Exists(FileName) Then
                    IO.File.Delete(FileName)
                End If
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            Try
                Dim Catalog As New ADOX.Catalog

                Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
                ' Closing the catalog's connection releases the file before AccessCnn opens it.
                Catalog.ActiveConnection.Close()
                Catalog = Nothing
            Catch ex As Exception
                MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            Dim AccessCnn As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB), SQL As String

            Try
                AccessCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
                AccessCnn.Open()

                ' These two tables follow the column layout of t_OA_Func and t_OA_FuncDocs; the
                ' 38-character key columns fit the braced GUID keys.
                SQL = "CREATE TABLE `t_OA_Func` (`FFuncID` VarChar (38) , `FFuncName` VarChar (255) , `FParentID` VarChar (38) , `FFullName` LongText , `FNodeType` VarChar (50) , `FFuncType` Long , `FIndex` Long , `FType` Long )"
                AccessCnn.Execute(SQL)

                SQL = "CREATE TABLE `t_OA_FuncDocs` (`FFuncID` VarChar (38) , `FDocInfoID` VarChar (38) , `FMustProc` Bit , `FMustHaveDoc` VarChar (38) , `FMaxDocs` Long , `FProcLimitDays` Long , `FShareLevel` Long ,`FInitOpen` Bit , `FCloseDocPack` Bit , `FIndex` Long , `FCtrlByOwner` Long , `FEditable` Bit , `FDelable` Bit , `FAddable` Bit )"
                AccessCnn.Execute(SQL)

                ' t_ImportType records the kind of export. A whole export writes one row with FAll
                ' 1; a subtree export writes FAll 0 with the root FFuncID.
                SQL = "CREATE TABLE `t_ImportType` (`FAll` Bit NULL, `FFuncID` VarChar(50) NULL )"
                AccessCnn.Execute(SQL)

                ' The whole export passes an empty condition to CopyData; the subtree export
                ' passes an FFuncID condition for each node.
                If Type = 1 Then
                    '全部
                    Cnn.CopyData("t_OA_Func", AccessCnn, "")
                    Cnn.CopyData("t_OA_FuncDocs", AccessCnn, "")

                    AccessCnn.Execute("Insert Into t_ImportType(FAll)Values(1)")
                Else
                    Cnn.CopyData("t_OA_Func", AccessCnn, "FFuncID='" & SQLEncode(tvwFunction.SelectedNode.Name) & "'")
                    Cnn.CopyData("t_OA_FuncDocs", AccessCnn, "FFuncID='" & SQLEncode(tvwFunction.SelectedNode.Name) & "'")

                    ' Only folders have children to follow; ExportChild copies each descendant's
                    ' row and its document links.
                    If tvwFunction.SelectedNode.ImageIndex = 0 Then
                        ExportChild(AccessCnn, tvwFunction.SelectedNode.Name)
                    End If
                    AccessCnn.Execute("Insert Into t_ImportType(FAll,FFuncID)Values(0,'" & SQLEncode(tvwFunction.SelectedNode.Name) & "')")
                End If

                AccessCnn.Dispose()
                AccessCnn = Nothing
            Catch ex As Exception
                ' The connection is disposed on failure too, before the message is shown.
                AccessCnn.Dispose()
                AccessCnn = Nothing
                MsgBox("导出功能环节定义出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            End Try
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ExportChild(ByVal AccessCnn As Win.EasyDBConnection, ByVal ParentID As String)
        Dim t As DataTable, Row As DataRow

        ' Copies each child and its document links, then recurses only into children whose
        ' FNodeType is 0, so units end the recursion.
        t = Cnn.GetDataTable("Select FFuncID,FNodeType from t_OA_Func Where FParentID='" & SQLEncode(ParentID) & "'")
        For Each Row In t.Rows
            Cnn.CopyData("t_OA_Func", AccessCnn, "FFuncID='" & SQLEncode(Row("FFuncID") & "") & "'")
            Cnn.CopyData("t_OA_FuncDocs", AccessCnn, "FFuncID='" & SQLEncode(Row("FFuncID") & "") & "'")

            If Row("FNodeType") = 0 Then
                ExportChild(AccessCnn, Row("FFuncID"))
            End If
        Next
        t.Dispose()
        t = Nothing
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImport.Click
        ' As with export, import is refused while edits are unsaved.
        If cmdSave.Enabled Then
            MsgBox("请先保存所做的修改！", MsgBoxStyle.Information, "提示")
        Else
            Dim Dlg As New System.Windows.Forms.OpenFileDialog, FileName As String = ""

            Dlg.Filter = "功能环节定义文件(*.func)|*.func"
            If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                FileName = Dlg.FileName
            End If
            Dlg.Dispose()
            Dlg = Nothing
            If FileName <> "" Then
                ' On a True result the tree is cleared, which drops every cached FuncInfo and
                ' placeholder, and the top level is read again from the database.
                If ImportFunc(FileName, True) Then
                    tvwFunction.Nodes.Clear()

                    LoadChild(tvwFunction.Nodes, "")
                    If tvwFunction.Nodes.Count > 0 Then
                        ' Selecting the first node fills the detail area through AfterSelect.
                        tvwFunction.SelectedNode = tvwFunction.Nodes(0)
                    End If
                End If

            End If
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Sub DeleteChild(ByVal ParentID As String)
        ' Deletes every stored descendant of ParentID but not the ParentID row itself. Each
        ' child's rows are deleted before the recursion, which follows only folders (FNodeType 0).
        ' Being Shared, it works through Cnn alone and touches no tree on this form.
        Dim t As DataTable, Row As DataRow

        t = Cnn.GetDataTable("Select FFuncID,FNodeType from t_OA_Func Where FParentID='" & SQLEncode(ParentID) & "'")
        For Each Row In t.Rows
            Cnn.Execute("Delete from t_OA_Func Where FFuncID='" & SQLEncode(Row("FFuncID") & "") & "'")
            Cnn.Execute("Delete from t_OA_FuncDocs Where FFuncID='" & SQLEncode(Row("FFuncID") & "") & "'")

            If Row("FNodeType") = 0 Then
                DeleteChild(Row("FFuncID"))
            End If
        Next
        t.Dispose()
        t = Nothing
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub chkCloseDocPack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCloseDocPack.CheckedChanged
        If IsLoading = False Then
            Dim FuncInfo As FuncInfo = tvwFunction.SelectedNode.Tag, Doc As Doc = FuncInfo.Docs(tvwUnit.SelectedNode.Name)

            Doc.CloseDocPack = chkCloseDocPack.Checked
            cmdSave.Enabled = True

        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
End Class
