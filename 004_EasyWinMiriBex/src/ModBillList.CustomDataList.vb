' Opens a grid form listing the result of a saved custom query (query type 1). CustomDataList
' reads the query's SQL and strips its trailing ORDER BY, HAVING and GROUP BY clauses. This lets
' filters from the caller, the filter dialog and the load event handler go into the WHERE part
' before the statement is rebuilt for the grid. Column definitions come from t_r_sql_query_field
' through CnnMain, while the grid fetches rows through CnnAccount. The form is then shown modally,
' as an MDI child, owned by a form, docked in a panel, or added as a tab page.
Imports System.Data.SqlClient
Imports Easy.Win.EasyWhere

Partial Friend Module ModBillList
#Region "自定义数据列表"
    ''' <summary>
    ''' Returns the shown form on the non-modal path. Returns Nothing when the query ID is unknown,
    ''' the filter dialog is cancelled or the query SQL is empty, and also after a modal display.
    ''' </summary>
    Public Function CustomDataList(ByVal Modal As FormShowConstants, ByVal Owner As Object, ByVal QueryID As String, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal FormText As String = Nothing, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog, Optional ByVal FormBound As Object = Nothing, Optional ByVal FormBorderStyle As System.Windows.Forms.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable, Optional ByVal ShowMenu As Boolean = True, Optional ByVal ShowToolBar As Boolean = True, Optional ByVal ShowStatusBar As Boolean = True) As Windows.Forms.Form
        Dim i As Integer
        Dim strExcute As String
        Dim dr, dr2 As DataRow
        Dim dt As DataTable
        Dim myFrom As CustomDataListForm
        Dim splash As frmSplash
        Dim strWhere, strHaving, strOrderBy, strWhereDepiction As String
        Dim LoadArgs As EventHandler.DataListLoadEventArgs
        ' QueryID has its quotes doubled before being spliced in. The row's FQueryName later
        ' becomes the window title and data label.
        dr = CnnMain.GetSingleRow("Select FQueryName from t_r_sql_query where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1")
        If dr Is Nothing Then
            MsgBox("指定查询代码不存在！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' ShowFilterDialog lets the user build WHERE, HAVING and ORDER BY text, and cancelling
        ' aborts. NotShowFilterDialog uses only the parameters' initial values, and only when
        ' t_r_sql_para has rows for the query. Any other mode leaves all four strings empty.
        If RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Then
            If EasyWhere.GetWhere(QueryID, 1) = False Then Exit Function
            strWhere = EasyWhere.WhereString
            strHaving = EasyWhere.HavingString
            strOrderBy = EasyWhere.OrderByString
            strWhereDepiction = EasyWhere.WhereDepiction
        ElseIf RetrieveAfterOpen = RetrieveAfterOpenEnum.NotShowFilterDialog Then
            If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1") > 0 Then
                Dim Param As New ParameterCollection
                ' strWhere is handed to SetInitParameter and read later when the grid SQL is
                ' assembled. The returned text is the filter description.
                strWhereDepiction = EasyWhere.SetInitParameter(QueryID, ParameterTypeEnum.Custom, Param, , strWhere, Nothing)
                Param = Nothing
            End If
        End If
        myFrom = New CustomDataListForm
        myFrom.QueryID = QueryID
        myFrom.QueryType = 1
        myFrom.SourceString = GetQuerySQL(CnnMain, QueryID, 1, True)
        If myFrom.SourceString = "" Then
            myFrom = Nothing
            Exit Function
        End If
        ' Clauses are cut from the end backwards (ORDER BY, then HAVING, then GROUP BY), so each
        ' search finds the clause that is currently last. For example, "select a,sum(b) from t
        ' where x=1 group by a having sum(b)>0 order by a" leaves "select a,sum(b) from t where
        ' x=1". It also yields " group by a", " having sum(b)>0" and " order by a", each keeping
        ' its leading space.
        i = InStrRev(LCase(myFrom.SourceString), " order ")
        If i > 0 Then
            myFrom.OrderByString = Mid$(myFrom.SourceString, i)
            myFrom.SourceString = Left$(myFrom.SourceString, i - 1)
        End If
        i = InStrRev(LCase(myFrom.SourceString), " having ")
        If i > 0 Then
            myFrom.HavingString = Mid$(myFrom.SourceString, i)
            myFrom.SourceString = Left$(myFrom.SourceString, i - 1)
        End If
        i = InStrRev(LCase(myFrom.SourceString), " group by ")
        If i > 0 Then
            myFrom.GroupByString = Mid$(myFrom.SourceString, i)
            myFrom.SourceString = Left$(myFrom.SourceString, i - 1)
        End If
        ' WithSQLWhere records whether a WHERE already exists, so each later filter is joined with
        ' And instead of starting a new Where.
        If EasyWhere.FindSQLWhere(myFrom.SourceString) > 0 Then
            myFrom.WithSQLWhere = True
        End If
        ' The fixed filter is parenthesised so an OR inside it stays within its own condition.
        If FixedAttachFilterWhere <> "" Then
            myFrom.SourceString = myFrom.SourceString & IIf(myFrom.WithSQLWhere, " And ", " Where ") & "(" & FixedAttachFilterWhere & ")"
            myFrom.WithSQLWhere = True
        End If
        myFrom.Text = dr("FQueryName") & IIf(FormText <> "", "-" & FormText, "")
        myFrom.lblDataName.Text = dr("FQueryName")
        ' Only fields with FOutPut=1 become columns, in FIndex order. A non-empty FFieldAlias
        ' replaces FFieldName as the column's field name.
        strExcute = "Select FCaption,FFieldName=case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end,FDataType,FVisible,FVisibleExpress,FSrcTable,FSrcEditorType from t_r_sql_query_field where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1 And FOutPut=1 Order by FIndex"
        dt = CnnMain.GetDataTable(strExcute)
        For Each dr2 In dt.Rows
            With myFrom.Grid.Cols.Add
                .Caption = dr2("FCaption")
                .FieldName = dr2("FFieldName")
                .FieldType = dr2("FDataType")
                ' Types 6 and 7 both take an editor type and source table from the field row; only
                ' type 6 also sets an alignment.
                Select Case dr2("FDataType")
                    Case 2 '数值型
                        .TextAlign = 7
                    Case 4 '日期型
                        .FieldType = 4
                        .TextAlign = 4
                    Case 6 '下拉或放大镜可编辑型
                        .DB_EditorType = dr2("FSrcEditorType")
                        .DB_TempAttachFilter = dr2("FSrcTable")
                        .TextAlign = 9
                    Case 7 '下拉或放大镜可只读型
                        .DB_EditorType = dr2("FSrcEditorType")
                        .DB_TempAttachFilter = dr2("FSrcTable")
                End Select
                .Visible = dr2("FVisible")
                .Visible2 = dr2("FVisible")
                ' The expression is evaluated, after system parameters are substituted, only for
                ' columns already visible. It can therefore hide a column but never show one whose
                ' FVisible is false.
                If .Visible2 = True AndAlso dr2("FVisibleExpress") <> "" Then
                    .Visible2 = EasyFC.Evaluate(EasyWhere.SetSysPara(dr2("FVisibleExpress")))
                    .Visible = .Visible2
                End If
            End With
        Next
        dt = Nothing
        myFrom.Grid.Connection = CnnAccount
        LoadArgs = New EventHandler.DataListLoadEventArgs
        With LoadArgs
            ._QueryID = QueryID
            .m_QueryType = myFrom.QueryType
            ._Grid = myFrom.Grid
            ' The load handler gets the query ID, type and grid, and may return an AttachFilter.
            ' That filter is added to the base SQL ahead of the user's WHERE and before GROUP BY.
            IEventHandler._CustomDataListFormLoad(myFrom, LoadArgs)
            If .AttachFilter <> "" Then
                myFrom.SourceString = myFrom.SourceString & IIf(myFrom.WithSQLWhere, " And ", " Where ") & "(" & .AttachFilter & ")"
                myFrom.WithSQLWhere = True
            End If
        End With
        LoadArgs = Nothing
        ' The user's WHERE text is not parenthesised or stored on the form. With base "select *
        ' from t", no WHERE and strWhere "a=1", the result is "select * from t Where a=1".
        If strWhere <> "" Then
            myFrom.Grid.SourceString = myFrom.SourceString & IIf(myFrom.WithSQLWhere, " And ", " Where ") & strWhere & myFrom.GroupByString & myFrom.HavingString
        Else
            myFrom.Grid.SourceString = myFrom.SourceString & myFrom.GroupByString & myFrom.HavingString
        End If
        ' The fixed HAVING condition is also saved into HavingString, which makes the following
        ' strHaving join with And. The user's HAVING text goes into the grid SQL only.
        If FixedAttachFilterHaving <> "" Then
            myFrom.Grid.SourceString = myFrom.Grid.SourceString & IIf(myFrom.HavingString = "", " Having ", " And ") & FixedAttachFilterHaving
            myFrom.HavingString = myFrom.HavingString & IIf(myFrom.HavingString = "", " Having ", " And ") & FixedAttachFilterHaving
        End If
        If strHaving <> "" Then
            myFrom.Grid.SourceString = myFrom.Grid.SourceString & IIf(myFrom.HavingString = "", " Having ", " And ") & strHaving
        End If
        ' A user-chosen ORDER BY replaces the query's own ORDER BY rather than extending it.
        If strOrderBy = "" Then
            myFrom.Grid.SourceString = myFrom.Grid.SourceString & myFrom.OrderByString
        Else
            myFrom.Grid.SourceString = myFrom.Grid.SourceString & " Order By " & strOrderBy
        End If
        ' Rows are fetched only in the two filter modes; other modes open the form with an empty
        ' grid.
        If RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog OrElse RetrieveAfterOpen = RetrieveAfterOpenEnum.NotShowFilterDialog Then
            If FormBound Is Nothing Then
                splash = New Easy.Win.MiriBex.frmSplash
                splash.Label1.Text = "正在查询并装载数据，请稍等..."
                splash.Show()
                splash.Refresh()
            End If
            ' The splash is closed even if Retrieve throws. It is guarded by the same FormBound
            ' test that created it.
            Try
                myFrom.Grid.Retrieve()
                myFrom.Grid.AutoSizeCols()
            Finally
                If FormBound Is Nothing Then
                    splash.Close()
                    splash.Dispose()
                    splash = Nothing
                End If
            End Try
        End If
        'Grid保存的相对路径
        EasyUser.ReadGridSetting(myFrom.Grid, "MiriBex-1-" & QueryID & "-CustomDataList")
        myFrom.stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & myFrom.Grid.Rows.Count & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")
        '如果窗体的大小等不是预设,读取本地保存的窗体尺寸信息保存的相对路径
        If FormBound Is Nothing Then
            Dim str As String
            ' The saved value has the form "width,height", so "800,600" sets Width 800 and Height
            ' 600. An empty value keeps the designer size, and the window state defaults to 0.
            str = EasyUser.ReadLocalValue("MiriBex-1-" & QueryID & "-CustomDataList")
            If str <> "" Then
                myFrom.Width = Val(EasyFC.GetSubString(str, ",", 1))
                myFrom.Height = Val(EasyFC.GetSubString(str, ",", 2))
            End If
            myFrom.WindowState = EasyUser.ReadLocalValue("MiriBex-1-" & QueryID & "-CustomDataListWindowState", 0)
        Else
            ' Border style and the menu, toolbar and status bar flags apply only when FormBound is
            ' given. FormBound is read late-bound for Top, Left, Width and Height.
            If FormBorderStyle = FormBorderStyle.FixedSingle Then
                myFrom.FormBorderStyle = FormBorderStyle.FixedSingle
                myFrom.MaximizeBox = False
                myFrom.MinimizeBox = False
            ElseIf FormBorderStyle = FormBorderStyle.None Then
                myFrom.FormBorderStyle = FormBorderStyle.None
                myFrom.cmdExit.Visible = False
            End If
            myFrom.C1MainMenu1.Visible = ShowMenu
            myFrom.C1ToolBar1.Visible = ShowToolBar
            myFrom.StatusStrip1.Visible = ShowStatusBar
            myFrom.StartPosition = FormStartPosition.Manual
            myFrom.Top = FormBound.Top
            myFrom.Left = FormBound.Left
            myFrom.Width = FormBound.Width
            myFrom.Height = FormBound.Height
        End If
        ' The modal path disposes the form after it closes and ends without a Return, so the
        ' caller receives Nothing.
        If Modal = FormShowConstants.vbModal Then
            myFrom.ShowDialog()
            myFrom.Dispose()
            myFrom = Nothing
        Else
            ' A module-level MdiParent that is a Form makes the list an MDI child. Otherwise it
            ' serves as Owner when the caller passed none.
            If MdiParent IsNot Nothing Then
                If TypeOf MdiParent Is Form Then
                    myFrom.MdiParent = MdiParent
                ElseIf Owner Is Nothing Then
                    Owner = MdiParent
                End If
            End If
            If Owner Is Nothing Then
                myFrom.Show()
            Else
                myFrom.ShowInTaskbar = False
                If TypeOf Owner Is Form Then
                    myFrom.Show(Owner)
                ElseIf TypeOf Owner Is Panel Then
                    ' The form must stop being top-level before the panel can host it as a child
                    ' control that fills it.
                    myFrom.TopLevel = False
                    myFrom.Dock = DockStyle.Fill
                    myFrom.Show()
                    Owner.Controls.Add(myFrom)
                Else
                    ' Any other Owner is used late-bound as a tab host. If either status panel is
                    ' set, the whole status strip is hidden; otherwise only the client, account
                    ' and user labels are.
                    If StatusBarStatePanel IsNot Nothing Or StatusBarHelpPanel IsNot Nothing Then
                        myFrom.StatusStrip1.Visible = False
                    Else
                        myFrom.stbClientName.Visible = False
                        myFrom.stbAccountName.Visible = False
                        myFrom.stbUserName.Visible = False
                    End If
                    Owner.TabPages.Add(myFrom)
                End If
            End If
            Return myFrom
        End If
    End Function
#End Region


End Module
