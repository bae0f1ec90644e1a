' Shows a modal picker for a stored custom query (type 1 in t_r_sql_query) and returns the form's
' ReturnDt after the dialog closes, or Nothing if the query is missing, its SQL is empty or the
' filter dialog is cancelled. The stored SQL is split into its body and its GROUP BY, HAVING and
' ORDER BY tails. Fixed, fast-filter or dialog, and temporary filters are added to the body in
' that order, and the statement is rebuilt on the grid in SQL clause order. Grid columns come from
' t_r_sql_query_field. The saved layout, size and window state are read under keys built from the
' query ID.
Imports System.Data.SqlClient
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports System.Windows.Forms
Imports Easy.Win.MiriBex.ModFunctionLibs
Imports Easy.Win.EasyGrid

Partial Module ModBillList
#Region "选择自定义数据"
    Public Function SelCustomData(ByVal QueryID As String, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal TempAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal TempAttachFilterHaving As String = Nothing, Optional ByVal MultiSel As Boolean = False, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.NotShowFilterDialog) As DataTable
        Dim dr As DataRow, dt As DataTable
        ' Single quotes are doubled so the ID stays inside the SQL literal.
        dr = CnnMain.GetSingleRow("Select FQueryName from t_r_sql_query where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1")
        If dr Is Nothing Then
            MsgBox("指定查询代码不存在！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            ' Exiting here leaves the DataTable result as Nothing.
            Exit Function
        Else
            If RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Then
                ' A False result from the filter dialog ends the call with Nothing. Otherwise
                ' EasyWhere's WhereString, HavingString and Parameters are read further down.
                If Not EasyWhere.GetWhere(QueryID, QueryTypeEnum.CustomQuery, Nothing, False, Nothing) Then Exit Function
            End If
            Dim frm As frmSelCustomData
            frm = New frmSelCustomData
            frm.QueryID = QueryID
            frm.QueryType = 1
            frm.SourceString = GetQuerySQL(CnnMain, QueryID, 1, True)
            Dim i As Integer
            ' An empty query text also returns Nothing, before any column or grid work is done.
            If frm.SourceString = "" Then
                frm = Nothing
                Exit Function
            End If
            ' Tails are cut from the end in reverse clause order, each at its last lowercase match
            ' with spaces around it. For "select a from t where x=1 group by a having count(*)>1
            ' order by a", the first cut leaves "... having count(*)>1" and " order by a" goes to
            ' OrderByString; the next two cuts then take the HAVING and GROUP BY parts.
            i = InStrRev(LCase(frm.SourceString), " order ")
            If i > 0 Then
                frm.OrderByString = Mid(frm.SourceString, i)
                frm.SourceString = Strings.Left(frm.SourceString, i - 1)
            End If
            i = InStrRev(LCase(frm.SourceString), " having ")
            If i > 0 Then
                frm.HavingString = Mid(frm.SourceString, i)
                frm.SourceString = Strings.Left(frm.SourceString, i - 1)
            End If
            i = InStrRev(LCase(frm.SourceString), " group by ")
            If i > 0 Then
                frm.GroupByString = Mid(frm.SourceString, i)
                frm.SourceString = Strings.Left(frm.SourceString, i - 1)
            End If
            ' WithSQLWhere decides whether each later filter starts with " Where " or joins with "
            ' And ".
            If EasyWhere.FindSQLWhere(frm.SourceString) > 0 Then frm.WithSQLWhere = True


            If FixedAttachFilterWhere <> "" Then
                ' The parentheses keep an OR inside the filter from widening the whole condition.
                frm.SourceString = frm.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & FixedAttachFilterWhere & ")"
                frm.WithSQLWhere = True
            End If
            ' From here, fast, dialog and temporary filters go only onto the grid's string.
            ' frm.SourceString keeps just the body plus the fixed filter.
            frm.Grid.SourceString = frm.SourceString
            '处理常挂列表having条件
            If FixedAttachFilterHaving <> "" Then frm.HavingString = frm.HavingString & IIf(frm.HavingString = "", " Having ", " And ") & FixedAttachFilterHaving
            '给快速查询赋制初始值
            frm.FastFilter1.QueryID = QueryID
            frm.FastFilter1.QueryType = QueryTypeEnum.CustomQuery
            ' QueryID and QueryType are set first because InitFastFilter runs with them.
            frm.FastFilter1.InitFastFilter()
            ' Without the dialog, the fast filter's values are read through GetValues. EasyWhere's
            ' strings are then taken directly after.
            If RetrieveAfterOpen = RetrieveAfterOpenEnum.NotShowFilterDialog Then
                If frm.FastFilter1.Parameters IsNot Nothing Then
                    frm.FastFilter1.GetValues()
                    If EasyWhere.WhereString <> "" Then
                        frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & EasyWhere.WhereString & ")"
                        frm.WithSQLWhere = True
                    End If
                    If EasyWhere.HavingString <> "" Then frm.HavingString = frm.HavingString & IIf(frm.HavingString = "", " Having ", " And ") & EasyWhere.HavingString
                End If
            ElseIf RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Then
                If frm.FastFilter1.Parameters IsNot Nothing Then
                    ' The dialog's parameters are copied into the fast filter so it shows the
                    ' values that were chosen.
                    frm.FastFilter1.Parameters = EasyWhere.Parameters
                    frm.FastFilter1.SetValues()
                End If
                If EasyWhere.WhereString <> "" Then
                    frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & EasyWhere.WhereString & ")"
                    frm.WithSQLWhere = True
                End If
                If EasyWhere.HavingString <> "" Then frm.HavingString = frm.HavingString & IIf(frm.HavingString = "", " Having ", " And ") & EasyWhere.HavingString
            End If

            If TempAttachFilterWhere <> "" Then
                frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & TempAttachFilterWhere & ")"
                ' A temporary filter also makes cmdMore visible and is kept on the form.
                frm.cmdMore.Visible = True
                frm.tempAttachFilter = TempAttachFilterWhere
            End If
            ' GROUP BY and HAVING are added only after every WHERE part, which keeps the clause
            ' order valid.
            frm.Grid.SourceString = frm.Grid.SourceString & frm.GroupByString & frm.HavingString
            If TempAttachFilterHaving <> "" Then
                ' Whether to start with Having or join with And depends on the HAVING text built
                ' so far.
                frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.HavingString = "", " Having ", " And ") & "(" & TempAttachFilterHaving & ")"
                frm.cmdMore.Visible = True
                frm.tempHavingString = TempAttachFilterHaving
            End If
            ' ORDER BY is always added last.
            frm.Grid.SourceString = frm.Grid.SourceString & frm.OrderByString

            frm.Text = dr("FQueryName")
            frm.lblDataName.Text = dr("FQueryName")
            Dim strSql As String
            ' A non-empty alias replaces the field name. Only output fields are read, in FIndex
            ' order.
            strSql = "Select FCaption,FFieldName=case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end,FDataType,FVisible,FVisibleExpress,FSrcTable,FSrcEditorType from t_r_sql_query_field where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1 And FOutPut=1 Order by FIndex"
            dt = CnnMain.GetDataTable(strSql)
            For Each dr In dt.Rows
                Dim t As EasyGrid.Column
                t = frm.Grid.Cols.Add()
                t.Caption = dr("FCaption")
                t.FieldName = dr("FFieldName")
                t.FieldType = dr("FDataType")
                ' Type code 2 is right-aligned and 4 is centred. Image and Document columns also
                ' take their editor type and source table.
                Select Case dr("FDataType")
                    Case 2
                        t.TextAlign = EasyGrid.Column.AlignEnum.Right
                    Case 4
                        t.TextAlign = EasyGrid.Column.AlignEnum.Center
                    Case EasyGrid.Column.FieldTypeEnum.Image
                        t.DB_EditorType = dr("FSrcEditorType")
                        t.DB_TempAttachFilter = dr("FSrcTable")
                        t.TextAlign = EasyGrid.Column.AlignEnum.Left
                    Case EasyGrid.Column.FieldTypeEnum.Document
                        t.DB_EditorType = dr("FSrcEditorType")
                        t.DB_TempAttachFilter = dr("FSrcTable")
                End Select
                t.Visible = dr("FVisible")
                t.Visible2 = dr("FVisible")
                ' The visibility expression is only evaluated for fields already marked visible.
                ' Its result, after system parameters are filled in, replaces both flags.
                If t.Visible2 Then
                    If dr("FVisibleExpress") <> "" Then
                        t.Visible2 = EasyFC.Evaluate(EasyWhere.SetSysPara(dr("FVisibleExpress")))
                        t.Visible = t.Visible2
                    End If
                End If
            Next
            dt = Nothing
            ' Column metadata comes through CnnMain, but the rows are retrieved through
            ' CnnAccount.
            frm.Grid.Connection = CnnAccount
            ' With None the grid is not retrieved, so the status line shows the grid's current row
            ' count.
            If RetrieveAfterOpen <> RetrieveAfterOpenEnum.None Then
                frm.Grid.Retrieve()
                frm.Grid.AutoSizeCols(False)
            End If
            ' Saved settings are read after retrieval and auto-sizing, so a stored layout is
            ' applied over the automatic widths.
            EasyUser.ReadGridSetting(frm.Grid, "MiriBex-1-" & QueryID & "-SelCustomDataList") '读取列表设置
            frm.stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & frm.Grid.Rows.Count & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")
            frm.MultiSel = MultiSel '设置是否能多选
            If MultiSel Then
                frm.Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
            Else
                frm.cmdSelAll.Visible = False
                frm.tlbSelect.Delimiter = True
            End If

            Dim s As String
            s = EasyUser.ReadLocalValue("MiriBex-1-" & QueryID & "-SelCustomDataList", "") '处理选择对话框的宽度、高度
            If s <> "" Then
                ' The stored value is "width,height". Val turns a non-numeric part into 0.
                frm.Width = Val(EasyFC.GetSubString(s, ",", 1))
                frm.Height = Val(EasyFC.GetSubString(s, ",", 2))
            End If
            ' Without a stored value, the window state is 0.
            frm.WindowState = EasyUser.ReadLocalValue("MiriBex-1-" & QueryID & "-SelCustomDataListWindowState", 0) '处理WindowState属性
            frm.ShowDialog()

            ' ReturnDt is read before the form is disposed.
            SelCustomData = frm.ReturnDt
            frm.Dispose()
            frm = Nothing
        End If
    End Function
#End Region

End Module
