' Fills a report grid and refreshes its data for a report form. LoadReport3Grid builds the grid
' from three stored tables: column definitions, rows and cells. It then records each row's
' starting values. RefreshData2 first lets the before-refresh handler cancel the refresh or supply
' filters. It then turns the tree selection into report parameters and a basic-data filter, shows
' the filter text, and rebuilds the grid through BuildReport3Grid. After that come subtotals,
' column visibility, the after-refresh handler and the chart, with grid redraw switched off until
' the end.
Imports Easy.Win.EasyReport.EventHandler

Partial Module ModRefreshData

    ''' <summary>
    ''' Rebuilds the report for the form's current tree selection and filters, raising the before-
    ''' and after-refresh events around the query.
    ''' </summary>
    Public Sub RefreshData2(ByVal Form As ReportForm)
        Dim ArgsAttFilterDescr, ResourceFilter, ResultAttFilterSQL, ResultAttFilterDescr As String
        Dim ResourceConnection As EasyDBConnection
        If Form.SystemID = 0 Then
            ResourceConnection = CnnAccount
        Else
            ResourceConnection = EasyUser.BuildSrcConnection(CnnMain, Form.SystemID)
        End If

        ' The handler gets the tree, grid and parameters before anything is queried. If it sets
        ' Cancel, nothing on the form changes. If it clears UseNodeFilterSQL, its own
        ' NodeFilterSQL replaces the tree-based filter further down.
        Dim e As New BeforeRefreshDataEventArgs()
        e._ReportID = Form.ReportID
        e._BasicTree = Form.TreeView1
        e._ReportGrid = Form.Grid
        e.m_Parameters = Form.Parameters
        e.NodeFilterSQL = ResourceFilter
        e.NodeFilterDescribe = ArgsAttFilterDescr
        e.UseNodeFilterSQL = True
        IEventHandler._BeforeRefreshData(Form, e)
        If e.Cancel Then Exit Sub
        ResultAttFilterSQL = e.DynamicFilterSQL
        ResultAttFilterDescr = e.DynamicFilterDescribe


        Form.StatusBarStateText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbState", "状态：正在从服务器读取数据......")
        Dim I As Integer
        Dim FullAttachFilterSQL As String '汇总的附加过滤条件
        Dim Filter As String '基础资料树过滤条件
        Dim SelectNodeDescrTree As String '基础资料树过滤条件描述
        Dim FullAttachFilterDescr As String
        ' The handler's dynamic filter is added in brackets after the form's attach filter. For
        ' example, "a.F1=1" and "b.F2=2" give "a.F1=1 And (b.F2=2)". An empty form filter gives
        ' just "(b.F2=2)", and an empty dynamic filter leaves the form filter as it is.
        FullAttachFilterSQL = Form.AttachFilterSQL & IIf(Trim(Form.AttachFilterSQL) <> "" And Trim(ResultAttFilterSQL) <> "", " And ", "") & IIf(Trim(ResultAttFilterSQL) <> "", "(" & ResultAttFilterSQL & ")", "")
        FullAttachFilterDescr = Form.AttachFilterDescribe & IIf(Trim(Form.AttachFilterDescribe) <> "" And Trim(ResultAttFilterDescr) <> "", " 并且 ", "") & ResultAttFilterDescr


        If e.UseNodeFilterSQL Then

            ' Nothing is selected in the tree (group, node and item IDs all zero). The tree
            ' parameters are reset to empty or zero and no basic filter is applied.
            If Form.TreeView1.SelectedGroupID = 0 And Form.TreeView1.SelectedNID = 0 And Form.TreeView1.SelectedItemID = 0 Then
                If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                    Form.Parameters.Item("@NodeKey").Value = ""
                    Form.Parameters.Item("@NodeKey").Descript = ""
                End If
                If Form.Parameters.IndexOf("@ID") <> -1 Then
                    Form.Parameters.Item("@ID").Value = 0
                    Form.Parameters.Item("@ID").Descript = ""
                End If
                If Form.Parameters.IndexOf("@NID") <> -1 Then
                    Form.Parameters.Item("@NID").Value = 0
                    Form.Parameters.Item("@NID").Descript = ""
                End If
                Filter = ""
            Else

                ' A group node matches by key prefix, so every node under it is included. For
                ' example, key "01" with alias g gives "g.FNodeKey Like '01%'", with any quotes in
                ' the key doubled.
                If Form.TreeView1.SelectedGroupNodeKey <> "" Then
                    If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                        Form.Parameters.Item("@NodeKey").Value = Form.TreeView1.SelectedGroupNodeKey
                        Form.Parameters.Item("@NodeKey").Descript = Form.TreeView1.SelectedNode.Text
                    End If
                    If Form.Parameters.IndexOf("@ID") <> -1 Then
                        ' @ID gets the selected item only when FilterBasicDataStyle is not 0; when
                        ' it is 0, @ID stays cleared even though a group is selected.
                        If Form.FilterBasicDataStyle = 0 Then   '设置为不按基础资料过滤
                            Form.Parameters.Item("@ID").Value = 0
                            Form.Parameters.Item("@ID").Descript = ""
                        Else
                            Form.Parameters.Item("@ID").Value = Form.TreeView1.SelectedItemID
                            Form.Parameters.Item("@ID").Descript = Form.TreeView1.SelectedNode.Text
                        End If
                    End If
                    If Form.Parameters.IndexOf("@NID") <> -1 Then
                        Form.Parameters.Item("@NID").Value = 0
                        Form.Parameters.Item("@NID").Descript = ""
                    End If
                    SelectNodeDescrTree = SelectNodeDescrTree & "类别 等于 " & Form.TreeView1.SelectedNode.Text
                    Filter = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & Replace(Form.TreeView1.SelectedGroupNodeKey, "'", "''") & "%'"
                ElseIf Form.TreeView1.SelectedNID > 0 Then
                    If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                        Form.Parameters.Item("@NodeKey").Value = ""
                        Form.Parameters.Item("@NodeKey").Descript = ""
                    End If

                    If Form.Parameters.IndexOf("@ID") <> -1 Then
                        Form.Parameters.Item("@ID").Value = 0
                        Form.Parameters.Item("@ID").Descript = ""
                    End If
                    If Form.Parameters.IndexOf("@NID") <> -1 Then
                        Form.Parameters.Item("@NID").Value = Form.TreeView1.SelectedNID
                        Form.Parameters.Item("@NID").Descript = Form.TreeView1.SelectedNode.Text
                    End If

                    SelectNodeDescrTree = SelectNodeDescrTree & "类别 等于 " & Form.TreeView1.SelectedNode.Text
                    Filter = Form.FilterBasicTableAlias & ".FParentID=" & Form.TreeView1.SelectedNID
                Else
                    If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                        Form.Parameters.Item("@NodeKey").Value = ""
                        Form.Parameters.Item("@NodeKey").Descript = ""
                    End If
                    If Form.Parameters.IndexOf("@ID") <> -1 Then
                        Form.Parameters.Item("@ID").Value = Form.TreeView1.SelectedItemID
                        Form.Parameters.Item("@ID").Descript = Form.TreeView1.SelectedNode.Text
                    End If
                    If Form.Parameters.IndexOf("@NID") <> -1 Then
                        Form.Parameters.Item("@NID").Value = 0
                        Form.Parameters.Item("@NID").Descript = ""
                    End If
                    SelectNodeDescrTree = SelectNodeDescrTree & Form.TreeView1.Nodes(0).Text & " 等于 " & Form.TreeView1.SelectedNode.Text
                    Filter = Form.FilterBasicTableAlias & ".FID=" & Form.TreeView1.SelectedItemID
                End If
                ' For t_item the item class goes in front of the node filter, joined with And. For
                ' example, class 3 with item 12 gives "a.FItemClassID='3' And a.FID=12". The class
                ' name also goes in front of the combined description built above.
                If LCase(Form.FilterBasicTableName) = "t_item" Then
                    If Form.Parameters.IndexOf("@ItemClassID") <> -1 Then
                        Form.Parameters.Item("@ItemClassID").Value = Form.TreeView1.SelectedItemClassID
                        Form.Parameters.Item("@ItemClassID").Descript = ""
                    End If
                    If Form.TreeView1.SelectedItemClassID <> "" Then
                        Filter = Form.FilterBasicTableAlias & ".FItemClassID='" _
                        & Replace(Form.TreeView1.SelectedItemClassID, "'", "''") _
                        & "'" _
                        & IIf(Filter <> "", " And " & Filter, "")
                        FullAttachFilterDescr = "基础资料=" & Form.TreeView1.SelectedItemClassName & IIf(Trim(FullAttachFilterDescr) <> "", " 并且 ", "") & FullAttachFilterDescr
                    End If
                End If
            End If
            ' The tree filter is handed over through @BasicFilter only when the report defines
            ' that parameter. The dynamic-filter branch leaves it untouched.
            If Form.Parameters.IndexOf("@BasicFilter") <> -1 Then
                Form.Parameters.Item("@BasicFilter").Value = Filter
                Form.Parameters.Item("@BasicFilter").Descript = ""
            End If
        Else '使用动态过滤方式
            ' Only this branch assigns ResourceFilter and ArgsAttFilterDescr from the handler. The
            ' handler's node filter goes in front of the combined attach filter, joined with And,
            ' while Filter stays unassigned.
            ResourceFilter = e.NodeFilterSQL
            ArgsAttFilterDescr = e.NodeFilterDescribe
            FullAttachFilterSQL = ResourceFilter & IIf(ResourceFilter <> "" And FullAttachFilterSQL <> "", " And ", "") & FullAttachFilterSQL
            SelectNodeDescrTree = ArgsAttFilterDescr
        End If
        ' With no tree description and no filter description, the label reads as the whole range.
        ' The node label then shows the selected node only while the tree is shown.
        If Trim(SelectNodeDescrTree) = "" And Trim(FullAttachFilterDescr) = "" Then
            Form.lblFilterDesc.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围：") & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部")
            If Form.cmdShowTree.Pressed And Form.cmdShowTree.Visible Then
                Form.lblNodeText.Text = Form.TreeView1.SelectedNode.Text + "-" & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部")
            Else
                Form.lblNodeText.Text = ""
            End If
        Else
            Form.lblFilterDesc.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围：") & SelectNodeDescrTree & IIf(Trim(FullAttachFilterDescr) <> "" And Trim(SelectNodeDescrTree) <> "", " 并且 ", "") & FullAttachFilterDescr
            ' Shows the root text followed by the selected node. When the selected node has no
            ' parent, the word for "all" is shown in its place.
            Form.lblNodeText.Text = Form.TreeView1.Nodes(0).Text & "-" & IIf(Form.TreeView1.SelectedNode.Parent Is Nothing, EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部"), Form.TreeView1.SelectedNode.Text)
        End If

        ' Redraw stays off through the rebuild, subtotals and column changes; the Finally block
        ' always turns it back on, also after an error.
        Form.Grid.Redraw = False
        e = Nothing
        ' The subtotal rows of the last refresh go first: the grid keeps no state and no row information for them, and
        ' UpdateSubtotal adds them anew below.
        Form.Grid.FlexGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)

        ' The combined attach filter and the tree filter go in as separate arguments, together
        ' with the form's parameters as set above.
        Call BuildReport3Grid(Form.ReportID, Form.SystemID, Form.SourceString, Form.Grid, Form.Parameters, FullAttachFilterSQL, Filter, Form.AllowSetGrid, Form.AttachDynID, Form.AllowSetGridColFooter)
        Try

            Form.StatusBarStateText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbState2", "状态：数据查询完毕(返回记录") & Form.Grid.Rows.Count & ")"
            ' Subtotals are added only when the form names subtotal fields, and only after the
            ' grid rows have been rebuilt.
            If Form.SubtotalFields <> "" Then
                Call UpdateSubtotal(Form, Form.Grid, Form.SubtotalFields, Form.SubtotalTexts)
            End If

            ' A column with a visible expression has the parameters and both filters put into that
            ' expression before it is evaluated. The result shows or hides the column, and columns
            ' without an expression keep their visibility.
            For I = 0 To Form.Grid.Cols.Count - 1
                If Form.Grid.Cols(I).DB_VisibleExpress <> "" Then
                    Form.Grid.Cols(I).Visible = EasyFC.Evaluate(ModMain.EasyWhere.SetSysPara(SetPara(Form.Grid.Cols(I).DB_VisibleExpress, Form.Parameters, FullAttachFilterSQL, Filter, False)))
                End If
            Next
            ' The after-refresh event gets the form's own attach filter and the handler's filters
            ' as separate values, not the combined string used for the query.
            Dim args As New AfterRefreshDataEventArgs()
            args._ReportID = Form.ReportID
            args.m_SourceString = Form.SourceString
            args._BasicTree = Form.TreeView1
            args._ReportGrid = Form.Grid
            args.m_AttachFilterSQL = Form.AttachFilterSQL
            args.m_AttachFilterDescribe = Form.AttachFilterDescribe
            args.m_Parameters = Form.Parameters
            args.m_NodeFilterSQL = ResourceFilter
            args.m_NodeFilterDescribe = ArgsAttFilterDescr
            args.m_DynamicFilterSQL = ResultAttFilterSQL
            args.m_DynamicFilterDescribe = ResultAttFilterDescr
            IEventHandler._AfterRefreshData(Form, args)
            args = Nothing

            ' The chart is rebuilt from the refreshed grid only while the chart button is pressed.
            If Form.cmdShowChart.Pressed Then
                Call RefreshChartData(Form, Form.ReportID, Form.Chart, Form.Grid, -1)
            End If
        Catch ex As Exception
            Grid = Nothing
            Form.StatusBarStateText = "查询错误:" & ex.Message
            MsgBox("报表查询错误，错误信息:" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        Finally
            Form.Grid.Redraw = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid layout from three stored tables for the report: columns in FIndex order,
    ''' rows in FIndex order, then cells. When LoadStyle is False, row and cell styles are not
    ''' applied, but heights, texts and tags are still loaded.
    ''' </summary>
    Public Sub LoadReport3Grid(ByVal ReportID As String, ByVal Grid As EasyGrid, ByVal LoadStyle As Boolean)
        Dim DtData As DataTable
        Dim Row As DataRow
        ' The report ID is placed in the SQL with its single quotes doubled.
        DtData = CnnMain.GetDataTable("Select * from t_r_ud_grid_col Where FReportID='" & Replace(ReportID, "'", "''") & "' Order by FIndex")
        Dim FC As New System.Drawing.FontConverter
        For Each Row In DtData.Rows
            With Grid.Cols.Add()
                .FieldName = Row("FFieldName")
                If Row("FName") <> "" Then
                    .Name = Row("FName")
                ElseIf Row("FFieldName") <> "" Then
                    .Name = Row("FFieldName")
                Else
                    ' A column with only a 标题 is named by its position, so that it keeps its own texts (below).
                    .Name = "#" & Grid.Cols.Count
                End If
                .FieldType = Row("FFieldType")
                ' Numeric columns align right and Boolean columns align center. For Object columns
                ' the alignment is replaced below by a stored value.
                If .FieldType = EasyGrid.Column.FieldTypeEnum.Numeric Then
                    .TextAlign = EasyGrid.Column.AlignEnum.Right
                ElseIf .FieldType = EasyGrid.Column.FieldTypeEnum.Boolean Then
                    .TextAlign = EasyGrid.Column.AlignEnum.Center
                End If
                .Width = Row("FWidth")
                .Caption = Row("FCaption")
                .DB_SrcTable = Row("FCaption")
                ' The stored colour is a single packed ARGB integer.
                .BackColor = System.Drawing.Color.FromArgb(Row("FBackColor"))
                .ForeColor = System.Drawing.Color.FromArgb(Row("FForeColor"))
                ' Object columns read the stored fields in a different way: FExpress gives the
                ' editor type, FSourceString the temporary attach filter, and FDynamicValueField
                ' the alignment. Other columns use FExpress as both the expression and the
                ' editable expression.
                If .FieldType = EasyGrid.Column.FieldTypeEnum.Object Then
                    .DB_EditorType = Val(Row("FExpress"))
                    .DB_TempAttachFilter = Row("FSourceString")
                    .TextAlign = Val(Row("FDynamicValueField"))
                Else
                    .DB_SourceString = Row("FSourceString")
                    .DB_SrcField = Row("FDynamicValueField")
                    .Expression = Row("FExpress")
                    .DB_EditableExpress = Row("FExpress")
                End If

                .DB_ColumnInfo = Row("FDynamicSourceString")
                .DB_Descript = Row("FDynamicCaptionField")
                .DB_RelationField = Row("FDynamicTextField")
                .DB_VisibleExpress = Row("FVisibleexpress")
            End With
        Next
        FC = Nothing
        DtData.Dispose()
        DtData = Nothing

        DtData = CnnMain.GetDataTable("Select * from t_r_ud_grid_row Where FReportID='" & Replace(ReportID, "'", "''") & "' Order by FIndex")
        Dim RS As EasyGrid.RowCollection.Row
        For Each Row In DtData.Rows
            ' Every row added here gets a RowInfo tag. The cast in the final loop depends on that.
            RS = Grid.Rows.Add()
            If LoadStyle Then
                RS.Style.ParseString(Row("FStyle"))
            End If
            RS.Height = Row("FHeight")
            Dim RowInfo As New RowInfo()
            RowInfo.SourceString = Row("FSourceString")
            RowInfo.DynamicSourceString = Row("FDynamicSourceString")
            RS.Tag = RowInfo
        Next
        DtData.Dispose()
        DtData = Nothing
        DtData = CnnMain.GetDataTable("Select * from t_r_ud_grid_cell Where FReportID='" & Replace(ReportID, "'", "''") & "'")
        Dim CellInfo As CellInfo
        Dim CS As C1.Win.C1FlexGrid.CellStyle
        For Each Row In DtData.Rows
            ' Cell positions refer to the rows and columns loaded above. Object columns get no
            ' stored text, but they still get a CellInfo tag.
            If Grid.Cols.Item(Row("FColIndex")).FieldType <> EasyGrid.Column.FieldTypeEnum.Object Then
                Grid.Item(Row("FRowIndex"), Row("FColIndex"), EasyGrid.BufferNameEnum.PrimaryBuffer, True) = Row("FText")
            End If
            CellInfo = New CellInfo()
            CellInfo.ColSrc_ValueField = Row("FColSrc_ValueField")
            CellInfo.SourceString = Row("FSourceString")
            CellInfo.Express = Row("FExpress")
            Grid.Cell(Row("FRowIndex"), Row("FColIndex")).tag = CellInfo
            If LoadStyle Then
                If Row("FStyle") <> "" Then
                    ' Each styled cell gets its own style, named after its row and column, for
                    ' example "Cell(2,5)".
                    CS = Grid.Styles.Add("Cell(" & Row("FRowIndex") & "," & Row("FColIndex") & ")")
                    CS.ParseString(Row("FStyle"))
                    Grid.Cell(Row("FRowIndex"), Row("FColIndex")).Style = CS
                End If
            End If
        Next
        DtData.Dispose()
        DtData = Nothing
        ' This records each row's original values, keyed by column name (the field name when the
        ' column has no name, its position when it has neither), so that each column keeps its own texts.
        For I As Integer = 0 To Grid.Rows.Count - 1
            With CType(Grid.Rows.Item(I).Tag, RowInfo)
                For J As Integer = 0 To Grid.Cols.Count - 1

                    ' Only the first column with a given name is recorded, so the value of any
                    ' later column with the same name is skipped.
                    If Not .OriginalItemValue.Contains(Grid.Cols.Item(J).Name) Then
                        .OriginalItemValue.Add(Grid.Item(I, J, EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cols.Item(J).Name)
                    End If

                Next
            End With
        Next

    End Sub
End Module
