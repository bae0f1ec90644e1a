Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid

' The commands of the filter dialog that no file of this part wrote: OK, the scheme commands of
' the tree's menu, the scheme expansion commands, the F2 lookup of the value editor and the
' multi-selector's value, written after the same commands of FrmGetParameter.
Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    '连接符的键转为SQL：并且 → And，或者 → Or，括号不变，如 ")并且" → ") And"
    Private Function GetJoin(ByVal Join As Object) As String
        ' Appending "" turns Nothing into an empty string. "或者(" becomes " Or (" and is then
        ' trimmed to "Or (". A blank join key becomes "".
        Return Trim(Replace(Replace(Trim(Join & ""), "或者", " Or "), "并且", " And "))
    End Function

    '过滤方案在本地配置库和主库中的键
    Private Function ProjFilterID() As String
        ' For example, a QueryType whose integer value is 2 with QueryID "R01" gives "w-2-R01", or
        ' "w-2-R01-A" when AttachFilterID is "A". The delete, rename and uniqueness commands below
        ' all scope their rows by this key.
        Return "w-" & CInt(QueryType) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
    End Function

    '分析各页的参数和条件，结果写入主模块的条件变量
    Private Function GetSqlWhere() As Boolean
        ' Each page's Tag is either a value grid or a split layout. In the split layout,
        ' Panel1.Tag holds the parameter panel and Panel2.Tag holds the value grid. The custom
        ' conditions of all grids are joined with And, while the parameter strings come from the
        ' split pages' parameter panels.
        Dim ParaWhere As String = "", ParaHaving As String = "", ParaDepiction As String = ""
        Dim CustomWhere As String = "", CustomHaving As String = "", CustomDepiction As String = ""
        Dim PageTag As Object, ParaPanel As Object, Grid As EasyGrid
        Dim w As String, h As String, d As String

        For i As Integer = 0 To TabControlWhere.TabPages.Count - 1
            PageTag = TabControlWhere.TabPages(i).Tag
            Grid = Nothing
            If TypeOf PageTag Is EasyGrid Then
                Grid = PageTag
            ElseIf TypeOf PageTag Is SplitContainer Then
                ParaPanel = CType(PageTag, SplitContainer).Panel1.Tag
                If TypeOf ParaPanel Is EasyGrid Then
                    ' Pending cell edits are committed first so the builder reads what the user
                    ' typed.
                    CType(ParaPanel, EasyGrid).FinishEditing()
                    If Not BuildSQLParaWhere(ParaPanel, ParaWhere, ParaDepiction, ParaHaving) Then Return False
                ElseIf TypeOf ParaPanel Is ParasFilter Then
                    If Not CType(ParaPanel, ParasFilter).GetValues() Then Return False
                    ' The panel's parameter collection is adopted only when the form has none yet.
                    If Parameters Is Nothing Then Parameters = CType(ParaPanel, ParasFilter).Parameters
                    ' After a successful GetValues the strings are read back from the form's own
                    ' parameter fields.
                    ParaWhere = WhereStringParameter
                    ParaHaving = HavingStringParameter
                    ParaDepiction = WhereDepictionParameter
                End If
                Grid = TryCast(CType(PageTag, SplitContainer).Panel2.Tag, EasyGrid)
            End If
            If Not Grid Is Nothing Then
                Grid.FinishEditing()
                ' These are reset for each grid so a grid that yields nothing adds nothing.
                w = "" : h = "" : d = ""
                If Not BuildSQLWhere(Grid, w, h, d) Then
                    ' On failure the offending tab is selected so the user sees the grid that
                    ' could not be built.
                    TabControlWhere.SelectedIndex = i
                    Return False
                End If
                ' For example, "a=1" from one grid and "b=2" from the next give "a=1 And b=2". The
                ' first non-empty part gets no leading And.
                If w <> "" Then CustomWhere = CustomWhere & IIf(CustomWhere <> "", " And ", "") & w
                If h <> "" Then CustomHaving = CustomHaving & IIf(CustomHaving <> "", " And ", "") & h
                ' Descriptions are joined with the localized word for "and" rather than the SQL
                ' keyword.
                If d <> "" Then CustomDepiction = CustomDepiction & IIf(CustomDepiction <> "", " " & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " ", "") & d
            End If
        Next

        WhereStringParameter = ParaWhere
        HavingStringParameter = ParaHaving
        WhereDepictionParameter = ParaDepiction
        WhereStringCustom = CustomWhere
        HavingStringCustom = CustomHaving
        WhereDepictionCustom = CustomDepiction
        ' And is inserted only when both halves are non-empty, so "" plus "x=1" gives "x=1".
        WhereString = ParaWhere & IIf(ParaWhere <> "" And CustomWhere <> "", " And ", "") & CustomWhere
        HavingString = ParaHaving & IIf(ParaHaving <> "" And CustomHaving <> "", " And ", "") & CustomHaving
        WhereDepiction = ParaDepiction & IIf(ParaDepiction <> "" And CustomDepiction <> "", " " & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " ", "") & CustomDepiction

        ' Sorting is cleared first, so when the order-by tab is not shown the results carry no
        ' ordering.
        OrderByString = ""
        OrderByDepiction = ""
        If TabControl1.TabPages.Contains(tbpOrderBy) Then
            gridOrderByFields.FinishEditing()
            BuildSQLOrder()
        End If

        '将当前条件保存到Parameters("@CustomFilter")
        If Not Parameters Is Nothing Then
            ' The current condition is stored only when the collection already holds an
            ' "@CustomFilter" entry.
            If Parameters.IndexOf("@CustomFilter") <> -1 Then
                Parameters.Item("@CustomFilter").Descript = WhereDepiction
                Parameters.Item("@CustomFilter").Value = WhereString
            End If
        End If
        ' The results are published to the main module together with the parameter collection.
        ModMain.Parameters = Parameters
        Return True
    End Function

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' If the conditions cannot be built, the dialog stays open.
        If Not GetSqlWhere() Then Exit Sub
        '当前条件作为本地的默认方案保存
        Dim dbCon As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(dbCon) Then
            ' Every confirmed filter overwrites the local default scheme, when a local
            ' configuration database can be opened.
            SaveProject(dbCon, "默认方案")
        End If
        dbCon.Dispose()
        ' Root nodes are group headers. Only a child node is a scheme whose name is reported.
        If Not TreeView1.SelectedNode Is Nothing AndAlso Not TreeView1.SelectedNode.Parent Is Nothing Then
            FilterProjName = TreeView1.SelectedNode.Text
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdDeleteProj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteProj.Click
        ' Root nodes are not schemes, so the command does nothing on them.
        If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
        If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt15", "确定删除选定方案：") & TreeView1.SelectedNode.Text & "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Dim Cnn As EasyDBConnection = ProjConnection(TreeView1.SelectedNode)
        If Not Cnn Is Nothing Then
            ' A scheme's rows live in three tables, all keyed by the filter key and the node's
            ' Name.
            For Each Table As String In New String() {"t_filterproj", "t_filterprojDetail", "t_filterprojSortFields"}
                ExecuteSQL(Cnn, "Delete from " & Table & " Where FFilterID=@p0 And FProjName=@p1", ProjFilterID, TreeView1.SelectedNode.Name)
            Next
            ' The main connection is shared and stays open. A local connection created by
            ' ProjConnection is released here.
            If Not Cnn Is CnnMain Then Cnn.Dispose()
        End If
        ' The node is removed from the tree even when no connection could be obtained.
        TreeView1.Nodes.Remove(TreeView1.SelectedNode)
    End Sub

    Private Sub cmdEditProjName_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditProjName.Click
        If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
        ' The current name is offered as the default. Cancelling returns "", which the next line
        ' treats as no change.
        Dim ProjName As String = Trim(InputBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxPrompt", "新方案名称："), EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxTitle", "方案名称"), TreeView1.SelectedNode.Text))
        If ProjName = "" OrElse ProjName = TreeView1.SelectedNode.Name Then Exit Sub
        Dim Cnn As EasyDBConnection = ProjConnection(TreeView1.SelectedNode)
        If Cnn Is Nothing Then Exit Sub
        ' IsUnique is called in edit mode with the old name as the edited key. It checks only
        ' within this filter's schemes, and the filter key is escaped before it is inlined into
        ' the condition.
        If Not EasyUser.IsUnique(Cnn, "t_filterproj", "FProjName", ProjName, DBKeyAddOrEdit.Edit, TreeView1.SelectedNode.Name, "FFilterID='" & EasyFC.SQLEncode(ProjFilterID) & "'", EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt16", "该方案名称已存在！"), DBKeyDataType.String) Then
            If Not Cnn Is CnnMain Then Cnn.Dispose()
            Exit Sub
        End If
        For Each Table As String In New String() {"t_filterproj", "t_filterprojDetail", "t_filterprojSortFields"}
            ' All three tables are renamed in the same way that deletion removes them.
            ExecuteSQL(Cnn, "Update " & Table & " set FProjName=@p0 Where FFilterID=@p1 And FProjName=@p2", ProjName, ProjFilterID, TreeView1.SelectedNode.Name)
        Next
        If Not Cnn Is CnnMain Then Cnn.Dispose()
        ' Name is the key the SQL uses, while Text is what is shown and reported as
        ' FilterProjName, so both are updated.
        TreeView1.SelectedNode.Name = ProjName
        TreeView1.SelectedNode.Text = ProjName
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
        If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt17", "确定保存当前方案内容？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Dim Cnn As EasyDBConnection = ProjConnection(TreeView1.SelectedNode)
        If Cnn Is Nothing Then Exit Sub
        SaveProject(Cnn, TreeView1.SelectedNode.Name)
        If Not Cnn Is CnnMain Then Cnn.Dispose()
    End Sub

    '方案所在的库：私有方案在本地配置库，共享方案在主库；取不到本地库时为 Nothing
    Private Function ProjConnection(ByVal Node As TreeNode) As EasyDBConnection
        ' Schemes under the second root node use the main connection. All others use the local
        ' configuration database.
        If Node.Parent Is TreeView1.Nodes(1) Then Return CnnMain
        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(Cnn) Then Return Cnn
        ' When the local database is unavailable, the connection is released and callers stop on
        ' Nothing.
        Cnn.Dispose()
        Return Nothing
    End Function

    Private Sub cmdFilterExpandMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterExpandMgr.Click
        Dim frmFilterProjExpandMgr1 As New frmFilterProjExpandMgr
        ' Type "w" and the QueryID with the attached suffix match the parts of ProjFilterID.
        frmFilterProjExpandMgr1.Type = "w"
        frmFilterProjExpandMgr1.QueryID = QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
        frmFilterProjExpandMgr1.QueryType = QueryType
        frmFilterProjExpandMgr1.Parameters = Parameters
        frmFilterProjExpandMgr1.FilterParaDescFormat = FilterParaDescFormat
        ' The menu command's UserData decides whether expansion to personal reports is allowed.
        frmFilterProjExpandMgr1.FilterExpandToMyReportsAllow = CType(cmdFilterExpandMgr.UserData, Boolean)
        frmFilterProjExpandMgr1.ShowDialog()
        frmFilterProjExpandMgr1.Dispose()
    End Sub

    Private Sub cmdSaveAsFilterExpand_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAsFilterExpand.Click
        ' The current conditions are saved as the default scheme before the expansion form opens.
        ' The selected node's text is then prefilled as the name.
        If Not GetSqlWhere() Then Exit Sub
        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(Cnn) Then
            SaveProject(Cnn, "默认方案")
        End If
        Cnn.Dispose()
        Dim frmFilterProjExpToMenu1 As New frmFilterProjExpToMenu
        frmFilterProjExpToMenu1.Type = "w"
        frmFilterProjExpToMenu1.QueryType = QueryType
        frmFilterProjExpToMenu1.QueryID = QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
        frmFilterProjExpToMenu1.FilterParaDescFormat = FilterParaDescFormat
        frmFilterProjExpToMenu1.FilterExpandToMyReportsAllow = CType(cmdFilterExpandMgr.UserData, Boolean)
        If Not TreeView1.SelectedNode Is Nothing Then frmFilterProjExpToMenu1.txtProjName.Text = TreeView1.SelectedNode.Text
        frmFilterProjExpToMenu1.ShowDialog()
        frmFilterProjExpToMenu1.Dispose()
    End Sub

    'F2 打开来源数据的选择窗口，取第一行选中的值
    Private Sub EasyComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode <> Keys.F2 Then Exit Sub
        Dim Grid As EasyGrid = TryCast(CType(sender, Control).Parent, EasyGrid)
        ' The lookup works only while the value column is the current column.
        If Grid Is Nothing OrElse Grid.Col <> Grid.Cols.IndexOf("InputValue") Then Exit Sub
        Dim SrcTable As String
        ' When the grid has a ParaName column, the source comes from the ColumnInfo cell's Tag.
        ' Otherwise it comes from the TableAlias cell's Tag.
        If Grid.Cols.IndexOf("ParaName", False) >= 0 Then
            SrcTable = Grid.Cell(Grid.Row, "ColumnInfo").Tag & ""
        Else
            SrcTable = Grid.Cell(Grid.Row, "TableAlias").Tag & ""
        End If
        If SrcTable = "" Then Exit Sub
        Dim FixedFilter As String = Grid.Item(Grid.Row, "FixedFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ""
        Dim DynamicFilter As String = Grid.Item(Grid.Row, "DynamicFilter", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ""
        ' For example, a fixed filter "A=1" with no dynamic filter gives "A=1". With both present
        ' they are joined by And.
        Dim Filter As String = FixedFilter & IIf(FixedFilter <> "" And DynamicFilter <> "", " And ", "") & DynamicFilter
        Dim BillTemplateID As String = ""
        Dim pDt As DataTable = Nothing
        ' The source style picks the selector. Any style other than Basic or BillBase leaves pDt
        ' as Nothing, and the value is unchanged.
        Select Case GetSrcDataStyle(SrcTable, FixedFilter, BillTemplateID)
            Case QueryTypeEnum.Basic
                ' The editor's current text is passed on to the base selector.
                pDt = EasyBase.BaseSelect(SrcTable, Filter, Grid.Cell(Grid.Row, "DynamicFilter").Tag & "", , sender.Text)
            Case QueryTypeEnum.BillBase
                pDt = MiriBex.SelBill(BillTemplateID, Filter, Grid.Cell(Grid.Row, "DynamicFilter").Tag & "", False)
        End Select
        If Not pDt Is Nothing Then
            If pDt.Rows.Count > 0 Then
                ' Only the first returned row is used, read through the editor's ValueField
                ' column.
                sender.Value = pDt.Rows(0).Item(sender.ValueField)
            End If
            pDt.Dispose()
        End If
    End Sub

    '多选框选定后，把文字、值和描述写入其所在表格的当前行
    Private Sub MultiSelector_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Grid As EasyGrid = sender.Tag
        ' Editing is finished before the cell is written so the open editor does not overwrite the
        ' new text, and then editing is reopened.
        Grid.FinishEditing()
        Grid.Item(Grid.Row, Grid.Col) = sender.Text
        Grid.StartEditing()
        ' The value and the description are kept in their own columns apart from the displayed
        ' text.
        Grid.Item(Grid.Row, "ReturnValue") = sender.Value
        Grid.Item(Grid.Row, "DescriptValue") = sender.Descript
    End Sub

End Class
