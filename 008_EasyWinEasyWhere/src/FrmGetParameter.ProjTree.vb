' Manages saved parameter schemes for one query through a tree with two roots. The first root
' holds schemes in the local SQLite config store. The second holds schemes on the main connection
' CnnMain, which are loaded only on first expand. Every scheme is keyed by a filter ID built as
' "w-" + QueryType + "-" + QueryID plus a scheme name, and spans three tables: t_filterproj,
' t_filterprojDetail and t_filterprojSortFields. Selecting a node enables the commands that apply
' to it and copies the stored values into the grid or into ParasFilter1, whichever is showing.
' Save-as, save, rename and delete write through SaveProject or direct SQL to the store that
' matches the node's root, and keep the tree in step.
Partial Friend Class FrmGetParameter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every selection. It first sets which scheme commands apply, then, for any non-root
    ''' node, reads that scheme's rows and pushes them into the visible editor. Roots allow only
    ''' save-as. The local node keyed 默认方案 may be saved but not deleted or renamed. Every other node
    ''' allows all four commands.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If e.Node.Parent Is Nothing Then
            '根
            cmdDeleteProj.Enabled = False
            cmdEditProjName.Enabled = False
            cmdSave.Enabled = False
            cmdSaveAsProj.Enabled = True
        ElseIf (e.Node.Parent Is TreeView1.Nodes(0)) And e.Node.Name = "默认方案" Then
            '默认方案节点
            cmdDeleteProj.Enabled = False
            cmdEditProjName.Enabled = False
            cmdSave.Enabled = True
            cmdSaveAsProj.Enabled = True
        Else
            cmdDeleteProj.Enabled = True
            cmdEditProjName.Enabled = True
            cmdSave.Enabled = True
            cmdSaveAsProj.Enabled = True
        End If

        ' Roots hold no scheme of their own, so nothing is loaded for them.
        If e.Node.Parent Is Nothing Then Exit Sub

        Dim LocalCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        Dim Cnn As EasyDBConnection
        ' The parent root picks the store: local schemes open the SQLite config, server schemes
        ' use CnnMain. If the local store cannot be opened, the values on screen are left as they
        ' are.
        If e.Node.Parent Is TreeView1.Nodes(0) Then
            If Not EasyUser.GetLocalConfigConnection(LocalCnn) Then Exit Sub
            Cnn = LocalCnn
        Else
            Cnn = CnnMain
        End If

        Dim dr As DataRow
        ' The scheme name comes from the node key, SQL-encoded. If QueryType converts to "2" and
        ' QueryID is "R01", the filter ID is "w-2-R01". Rows come back in FIndex order, so the
        ' formula editor receives conditions in their saved sequence.
        Dim dt As DataTable = Cnn.GetDataTable("Select * from t_filterprojDetail Where FFilterID='w-" + CStr(QueryType) + "-" + QueryID + "' And FProjName='" + EasyFC.SQLEncode(e.Node.Name) + "' Order by FIndex")
        Dim rowIndex As Integer
        If Grid.Visible = True Then
            '表格
            With Grid
                For Each dr In dt.Rows
                    ' Each saved row is matched to a grid row by its field alias in the ParaName
                    ' column. Saved aliases with no grid row are skipped, and grid rows with no
                    ' saved row keep their current values.
                    rowIndex = .FindRow(dr.Item("FFieldAlias"), 0, "ParaName", False, True, True)
                    If rowIndex >= 0 Then
                        .Item(rowIndex, "InputValue", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = dr.Item("FInputValue")
                        .Item(rowIndex, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = dr.Item("FReturnValue")
                        .Item(rowIndex, "DescriptValue", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = dr.Item("FDescriptValue")
                    End If
                Next
            End With

        Else
            '公式输入
            For Each dr In dt.Rows
                ' In formula mode the whole row, including its operator and its position FIndex,
                ' goes to ParasFilter1 instead of being matched by alias.
                ParasFilter1.SetValue(dr.Item("FIndex"), dr.Item("FOperater"), dr.Item("FReturnValue"), dr.Item("FInputValue"), dr.Item("FDescriptValue"))
            Next
        End If

        ' LocalCnn is created on every pass that gets this far, so it is disposed here even when
        ' CnnMain supplied the data.
        LocalCnn.Dispose()
        LocalCnn = Nothing

    End Sub

    ''' <summary>
    ''' Splits the Item column's drop-down list on "|" and, for each entry, takes a comma-delimited
    ''' part through GetSubString with index 1. FieldAlias is compared case-insensitively against
    ''' that part from its fifth character on: for "abcdName", Mid gives "Name", so FieldAlias
    ''' "name" matches and "abcdName" is returned. With no match the function ends without Return
    ''' and yields Nothing.
    ''' </summary>
    Private Function Item(ByVal Grid As EasyGrid, ByVal FieldAlias As String) As String
        Dim i As Integer
        Dim Items() As String
        Dim s As String
        Items = Split(Grid.Cols("Item").ComboList, "|")
        For i = 0 To Items.Length - 1
            s = EasyFC.GetSubString(Items(i), ",", 1)
            If LCase(FieldAlias) = LCase(Mid(s, 5)) Then
                Return s
            End If
        Next
    End Function

    ''' <summary>
    ''' Loads the server root's children lazily. While its first child is a blank placeholder, the
    ''' placeholder is removed and replaced by one node per scheme name stored for this filter ID on
    ''' CnnMain, each keyed and labelled by the name. After that the first child has text, so later
    ''' expands do nothing.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        If e.Node Is TreeView1.Nodes(1) Then
            If e.Node.Nodes(0).Text = "" Then
                e.Node.Nodes.Remove(e.Node.Nodes(0))
                Dim dt As DataTable = CnnMain.GetDataTable("Select FProjName from t_filterproj Where FFilterID='w-" + CStr(QueryType) + "-" + QueryID + "'")
                Dim dr As DataRow
                Dim nde As TreeNode
                For Each dr In dt.Rows
                    nde = e.Node.Nodes.Add(dr.Item("FProjName"), dr.Item("FProjName"))
                    ' Image index 5 is also given to the scheme nodes created by save-as, so all
                    ' scheme nodes carry the same image.
                    nde.ImageIndex = 5
                    nde.SelectedImageIndex = 5
                Next

                dt = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Right-click first selects the node under the pointer so that the context menu commands act
    ''' on it; a blank area keeps the current selection.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If TreeView1.GetNodeAt(e.X, e.Y) IsNot Nothing Then TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Opens the context menu on right-button release at the pointer, after MouseDown has already
    ''' moved the selection, so the menu commands see the node that was clicked.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If

    End Sub

    ''' <summary>
    ''' F2 in the InputValue editor runs a lookup for the current grid row and writes the first
    ''' returned record into the editor. The row's ColumnInfo tag names the source class; an empty
    ''' tag ends the handler with no lookup.
    ''' </summary>
    Private Sub EasyComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EasyComboBox1.KeyDown
        If e.KeyCode <> Keys.F2 Then Exit Sub
        If Grid.Col <> Grid.Cols.IndexOf("InputValue") Then Exit Sub

        Dim pClass As String
        pClass = CStr(Grid.Cell(Grid.Row, "ColumnInfo").Tag)
        If pClass = "" Then Exit Sub

        Dim QueryTypeEnum As QueryTypeEnum
        Dim strEncrypt As String

        ' GetSrcDataStyle maps the class and the row's fixed filter to a source kind and fills
        ' strEncrypt, which only the BillBase branch uses. A result of -1 ends the handler.
        QueryTypeEnum = GetSrcDataStyle(pClass, CStr(Grid.Item(Grid.Row, "FixedFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), strEncrypt)

        If QueryTypeEnum = -1 Then
            Exit Sub
        End If

        Dim pDt As DataTable
        Select Case QueryTypeEnum
            Case Easy.Win.EasyWhere.QueryTypeEnum.Basic
                Dim EasyBase As New Easy.Win.EasyBase.EasyBase
                ' The filter joins FixedFilter and DynamicFilter with " And " only when both are
                ' non-empty: "A=1" and "B=2" give "A=1 And B=2", while "" and "B=2" give "B=2".
                ' The DynamicFilter cell's tag and the editor's current text are passed along as
                ' further arguments.
                pDt = EasyBase.BaseSelect(pClass, Grid.Item(, "FixedFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & IIf((Grid.Item(, "FixedFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "") And (Grid.Item(, "DynamicFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> ""), " And ", "") & Grid.Item(, "DynamicFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(Grid.Row, "DynamicFilter").Tag, , sender.Text)
                If Not pDt Is Nothing Then
                    If pDt.Rows.Count > 0 Then
                        Dim Editor As Easy.Win.Input.EasyComboBox = CType(Grid.Cols("InputValue").Editor, Easy.Win.Input.EasyComboBox)
                        ' Only the first returned row is used, read through the editor's
                        ' ValueField; an empty or missing result leaves the editor value
                        ' untouched.
                        Editor.Value() = pDt.Rows(0).Item(Editor.ValueField)
                        pDt.Dispose()
                        pDt = Nothing
                    End If
                End If
                EasyBase = Nothing

            Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                Dim MiriBex As New Easy.Win.MiriBex.MiriBex
                ' Uses the same combined filter as the basic case, but the lookup goes through
                ' MiriBex.SelBill with the strEncrypt value from GetSrcDataStyle.
                pDt = MiriBex.SelBill(strEncrypt, Grid.Item(, "FixedFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & IIf((Grid.Item(, "FixedFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "") And (Grid.Item(, "DynamicFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> ""), " And ", "") & Grid.Item(, "DynamicFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True), CStr(Grid.Cell(Grid.Row, "DynamicFilter").Tag), False)
                If Not pDt Is Nothing Then
                    If pDt.Rows.Count > 0 Then
                        Dim Editor As Easy.Win.Input.EasyComboBox = CType(Grid.Cols("InputValue").Editor, Easy.Win.Input.EasyComboBox)
                        Editor.Value() = pDt.Rows(0).Item(Editor.ValueField)
                        pDt.Dispose()
                        pDt = Nothing
                    End If
                End If
                MiriBex = Nothing

            ' Bill-detail sources have no branch body here, so F2 does nothing for them.
            Case Easy.Win.EasyWhere.QueryTypeEnum.BillDetail

        End Select

    End Sub

    ''' <summary>
    ''' Saves the current inputs as a new or overwritten scheme in the store the user picks.
    ''' FinishEditing commits any cell still being edited before SaveProject runs.
    ''' </summary>
    Private Sub cmdSaveAsProj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAsProj.Click
        Grid.FinishEditing()

        Dim frmSaveAsProj1 As New frmSaveAsProj
        Dim ProjName As String
        Dim Place As Integer
        ' The dialog defaults to the local store when the local root or one of its schemes is
        ' selected, and to the server store otherwise.
        If TreeView1.SelectedNode Is TreeView1.Nodes(0) Or TreeView1.SelectedNode.Parent Is TreeView1.Nodes(0) Then
            frmSaveAsProj1.RadioButton1.Checked = True
        Else
            frmSaveAsProj1.RadioButton2.Checked = True
        End If
        If frmSaveAsProj1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ProjName = Trim(frmSaveAsProj1.txtProjName.Text)
            ' Place 0 means the local SQLite store and 1 means CnnMain. If the dialog is
            ' cancelled, ProjName stays Nothing, which VB compares equal to "", so the check below
            ' ends the save.
            Place = CType(IIf(frmSaveAsProj1.RadioButton2.Checked, 1, 0), Integer)
        End If
        frmSaveAsProj1.Dispose()
        frmSaveAsProj1 = Nothing

        If ProjName = "" Then Exit Sub

        Dim FilterID As String

        FilterID = "w-" + CStr(QueryType) + "-" + QueryID

        If Place = 0 Then
            Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            If EasyUser.GetLocalConfigConnection(Cnn) Then
                ' If the name is already used for this filter ID, the user is asked to overwrite.
                ' Yes removes the old rows from all three tables before the fresh insert; No
                ' abandons the save. Only a name not yet used gets a new tree node.
                If Not EasyUser.IsUnique(Cnn, "t_filterproj", "FProjName", ProjName, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FFilterID='" + FilterID + "'", "", _
                                         Easy.Win.EasyUser.DBKeyDataType.String) Then
                    If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt14", "该查询方案名称已存在，是否覆盖？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                        Cnn.Execute("Delete from t_filterproj Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(ProjName) + "'")
                        Cnn.Execute("Delete from t_filterprojDetail Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(ProjName) + "'")
                        Cnn.Execute("Delete from t_filterprojSortFields Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(ProjName) + "'")
                    Else
                        Exit Sub

                    End If
                Else
                    Dim nde As TreeNode
                    nde = TreeView1.Nodes(0).Nodes.Add(ProjName, ProjName)
                    nde.ImageIndex = 5
                    nde.SelectedImageIndex = 5
                End If
                ' The header row is inserted first, then SaveProject receives the same connection
                ' and name.
                Cnn.Execute("Insert into t_filterproj(FFilterID,FProjName)values('" + FilterID + "','" + EasyFC.SQLEncode(ProjName) + "')")
                SaveProject(Cnn, ProjName)
            End If
        Else
            If Not EasyUser.IsUnique(CnnMain, "t_filterproj", "FProjName", ProjName, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FFilterID='" + FilterID + "'", "", _
                                     Easy.Win.EasyUser.DBKeyDataType.String) Then
                If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt14", "该查询方案名称已存在，是否覆盖？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    CnnMain.Execute("Delete from t_filterproj Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(ProjName) + "'")
                    CnnMain.Execute("Delete from t_filterprojDetail Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(ProjName) + "'")
                    CnnMain.Execute("Delete from t_filterprojSortFields Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(ProjName) + "'")
                Else
                    Exit Sub
                End If
            Else
                Dim IsAdd As Boolean
                Dim IsOk As Boolean
                ' A new server node is added only when the server root's children are real ones:
                ' either there are none (IsAdd) or the first child has text (IsOk). While the
                ' blank placeholder is still there, no node is added, because the first expand
                ' will read this name from t_filterproj along with the others.
                IsAdd = TreeView1.Nodes(1).GetNodeCount(False) = 0
                If TreeView1.Nodes(1).GetNodeCount(False) = 0 Then
                    IsOk = False
                Else
                    If TreeView1.Nodes(1).Nodes(0).Text = "" Then
                        IsOk = False
                    Else
                        IsOk = True
                    End If
                End If

                If IsAdd Or IsOk Then
                    Dim nde As TreeNode
                    nde = TreeView1.Nodes(1).Nodes.Add(ProjName, ProjName)
                    nde.ImageIndex = 5
                    nde.SelectedImageIndex = 5
                End If

            End If
            CnnMain.Execute("Insert into t_filterproj(FFilterID,FProjName)values('" + FilterID + "','" + EasyFC.SQLEncode(ProjName) + "')")
            SaveProject(CnnMain, ProjName)
        End If

    End Sub

    Private Sub cmdDeleteProj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteProj.Click
        ' After confirmation, deletes the selected scheme's rows for this filter ID from all three
        ' tables in its root's store, then removes the node. Rows are matched by node text while
        ' AfterSelect loads by node key; the rename below keeps the two equal.
        If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt15", "确定删除选定方案：") + TreeView1.SelectedNode.Text + "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then

            Dim FilterID As String

            FilterID = "w-" + CStr(QueryType) + "-" + QueryID

            If TreeView1.SelectedNode.Parent Is TreeView1.Nodes(0) Then
                Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
                If EasyUser.GetLocalConfigConnection(Cnn) Then
                    Cnn.Execute("Delete from t_filterproj Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                    Cnn.Execute("Delete from t_filterprojDetail Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                    Cnn.Execute("Delete from t_filterprojSortFields Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                End If
            ElseIf TreeView1.SelectedNode.Parent Is TreeView1.Nodes(1) Then
                CnnMain.Execute("Delete from t_filterproj Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                CnnMain.Execute("Delete from t_filterprojDetail Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                CnnMain.Execute("Delete from t_filterprojSortFields Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
            End If
            TreeView1.Nodes.Remove(TreeView1.SelectedNode)
        End If
    End Sub

    Private Sub cmdEditProjName_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditProjName.Click
        Dim ProjName As String
        ' InputBox offers the current name; cancelling or entering only spaces gives "", which
        ' stops the rename.
        ProjName = Trim(InputBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxPrompt", "新方案名称："), EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxTitle", "方案名称"), TreeView1.SelectedNode.Text))
        If ProjName = "" Then Exit Sub

        Dim FilterID As String
        FilterID = "w-" + CStr(QueryType) + "-" + QueryID

        If TreeView1.SelectedNode.Parent Is TreeView1.Nodes(0) Then
            Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            ' The local store is opened first, since the name check below reads it.
            If Not EasyUser.GetLocalConfigConnection(Cnn) Then Exit Sub
            ' IsUnique is called in Edit mode with the old name and the duplicate-name message.
            ' Only when it passes is the name changed, in all three tables together.
            If EasyUser.IsUnique(Cnn, "t_filterproj", "FProjName", ProjName, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, TreeView1.SelectedNode.Text, "FFilterID='" + FilterID + "'", EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt16", "该方案名称已存在！"), Easy.Win.EasyUser.DBKeyDataType.String) Then
                Cnn.Execute("Update t_filterproj set FProjName='" + EasyFC.SQLEncode(ProjName) + "' Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                Cnn.Execute("Update t_filterprojDetail set FProjName='" + EasyFC.SQLEncode(ProjName) + "' Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                Cnn.Execute("Update t_filterprojSortFields set FProjName='" + EasyFC.SQLEncode(ProjName) + "' Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
            Else
                Exit Sub
            End If
        ElseIf TreeView1.SelectedNode.Parent Is TreeView1.Nodes(1) Then
            ' Server schemes go through the same check and the same three-table update on CnnMain.
            If Not EasyUser.IsUnique(CnnMain, "t_filterproj", "FProjName", ProjName, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, TreeView1.SelectedNode.Text, "FFilterID='" + FilterID + "'", EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt16", "该方案名称已存在！"), Easy.Win.EasyUser.DBKeyDataType.String) Then
                Exit Sub
            Else
                CnnMain.Execute("Update t_filterproj set FProjName='" + EasyFC.SQLEncode(ProjName) + "' Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                CnnMain.Execute("Update t_filterprojDetail set FProjName='" + EasyFC.SQLEncode(ProjName) + "' Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
                CnnMain.Execute("Update t_filterprojSortFields set FProjName='" + EasyFC.SQLEncode(ProjName) + "' Where FFilterID='" + FilterID + "' And FProjName='" + EasyFC.SQLEncode(TreeView1.SelectedNode.Text) + "'")
            End If
        End If
        ' Selecting a scheme loads it by the node key, so the key is renamed along with the text.
        TreeView1.SelectedNode.Name = ProjName
        TreeView1.SelectedNode.Text = ProjName
    End Sub

    ''' <summary>
    ''' After confirmation, overwrites the selected scheme with the current inputs in its root's
    ''' store. A local node keyed 默认方案 is passed over here without a prompt; that scheme is written
    ''' by cmdSaveAsFilterExpand_Click. Roots match neither branch, so nothing is saved for them.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        Grid.FinishEditing()

        If TreeView1.SelectedNode.Parent Is TreeView1.Nodes.Item(0) Then
            If TreeView1.SelectedNode.Name <> "默认方案" Then
                If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt17", "确定保存当前方案内容？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
                    If EasyUser.GetLocalConfigConnection(Cnn) Then
                        SaveProject(Cnn, TreeView1.SelectedNode.Text)
                    End If
                    Cnn.Dispose()
                    Cnn = Nothing
                End If
            End If
        ElseIf TreeView1.SelectedNode.Parent Is TreeView1.Nodes.Item(1) Then
            If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt17", "确定保存当前方案内容？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                SaveProject(CnnMain, TreeView1.SelectedNode.Text)
            End If
        End If
    End Sub

    Private Sub Grid_BeforeEdit(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs) Handles Grid.BeforeEdit
        Select Case e.Col
            Case Grid.Cols.IndexOf("Operater")
                ' An Operater cell whose Tag is True cannot be edited. An empty Tag converts to
                ' False, so untagged cells stay editable.
                e.Cancel = CType(Grid.Cell(e.Row, e.Col).Tag, Boolean)
        End Select
    End Sub

    ''' <summary>
    ''' Opens the filter-expansion manager modally with this query's identity, parameters and
    ''' description format, and Type "p". Whether expansion to My Reports is allowed comes from this
    ''' command's UserData.
    ''' </summary>
    Private Sub cmdFilterExpandMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterExpandMgr.Click
        Dim frmFilterProjExpandMgr1 As New frmFilterProjExpandMgr
        frmFilterProjExpandMgr1.Type = "p"
        frmFilterProjExpandMgr1.QueryID = QueryID
        frmFilterProjExpandMgr1.QueryType = QueryType
        frmFilterProjExpandMgr1.Parameters = Parameters
        frmFilterProjExpandMgr1.FilterParaDescFormat = FilterParaDescFormat
        frmFilterProjExpandMgr1.FilterExpandToMyReportsAllow = CType(cmdFilterExpandMgr.UserData, Boolean)
        frmFilterProjExpandMgr1.ShowDialog()
        frmFilterProjExpandMgr1.Dispose()
        frmFilterProjExpandMgr1 = Nothing
    End Sub

    ''' <summary>
    ''' Stops unless GetSqlWhere succeeds. It then stores the current inputs as the local 默认方案
    ''' scheme before opening the export dialog, prefilled with the selected node's text as the
    ''' name. The allow flag is read from cmdFilterExpandMgr's UserData, the same source the manager
    ''' uses.
    ''' </summary>
    Private Sub cmdSaveAsFilterExpand_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAsFilterExpand.Click
        If Not GetSqlWhere() Then Exit Sub

        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(Cnn) Then
            SaveProject(Cnn, "默认方案")
        End If
        Cnn.Dispose()
        Cnn = Nothing

        Dim frmFilterProjExpToMenu1 As New frmFilterProjExpToMenu
        frmFilterProjExpToMenu1.Type = "p"
        frmFilterProjExpToMenu1.QueryType = QueryType
        frmFilterProjExpToMenu1.QueryID = QueryID
        frmFilterProjExpToMenu1.FilterParaDescFormat = FilterParaDescFormat
        frmFilterProjExpToMenu1.FilterExpandToMyReportsAllow = CType(cmdFilterExpandMgr.UserData, Boolean)
        frmFilterProjExpToMenu1.txtProjName.Text = TreeView1.SelectedNode.Text
        frmFilterProjExpToMenu1.ShowDialog()
        frmFilterProjExpToMenu1.Dispose()
        frmFilterProjExpToMenu1 = Nothing
    End Sub

End Class
