' Picks one or more rows from a stored query and returns them as a DataTable, or Nothing when
' nothing is picked. SourceStyle decides the path. Basic, bill, bill-detail and custom-query
' styles are handed to their own selectors. For a report, the saved SQL is read and split into
' clauses, and the fixed, filter and temporary conditions are added. The SQL is then rebuilt for
' frmSelCustomData, whose grid columns come from the report's field list, and the form is shown
' modally. The rows are read back from its ReturnDt.
Partial Module ModBillList
    Public Function SelCustomData(ByVal QueryID As String, ByVal SourceStyle As Easy.Win.EasyWhere.QueryTypeEnum, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal TempAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal TempAttachFilterHaving As String = Nothing, Optional ByVal MultiSel As Boolean = False, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.NotShowFilterDialog) As DataTable
        Dim drQuery As DataRow
        Dim dt As DataTable
        Dim frm As frmSelCustomData
        Dim intP As Integer
        Dim strSQL As String, strSetting As String
        Dim dr As DataRow
        Dim col As Easy.Win.EasyGrid.Column
        Select Case SourceStyle
            Case Easy.Win.EasyWhere.QueryTypeEnum.Report
                ' Only SQL-statement reports (FReportStyle=0) are found; quotes in QueryID are
                ' doubled before being placed in the SQL text.
                drQuery = CnnMain.GetSingleRow("Select FReportName,FSourceString from t_r_main Where FReportID='" & Replace(QueryID, "'", "''") & "' And FReportStyle=0")
                If drQuery Is Nothing Then
                    MsgBox("指定查询代码不存在，或者不是SQL语句报表！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Function
                End If
                If RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Then
                    ' Cancelling the filter dialog leaves the function returning Nothing; on
                    ' success, EasyWhere's shared WhereString, HavingString and Parameters are
                    ' read further down.
                    If Not EasyWhere.GetWhere(QueryID, Easy.Win.EasyWhere.QueryTypeEnum.Report) Then Exit Function
                End If
                frm = New frmSelCustomData
                frm.QueryID = QueryID
                frm.QueryType = 0
                frm.SourceString = EasyWhere.SetSysPara(drQuery("FSourceString"))
                If frm.SourceString = "" Then
                    frm = Nothing
                    Exit Function
                End If
                '判断是否带有条件
                If Microsoft.VisualBasic.Right(frm.SourceString, 1) = "@" Then
                    frm.SourceString = Left(frm.SourceString, Len(frm.SourceString) - 1)
                Else
                    intP = InStrRev(frm.SourceString, " @ ")
                    If intP > 0 Then
                        frm.SourceString = Left(frm.SourceString, intP - 1) & Mid(frm.SourceString, intP + 2)
                    End If
                End If
                '分离where order,having,group
                intP = EasyWhere.FindSQLWord(frm.SourceString, "order")
                If intP > 0 Then
                    frm.OrderByString = Mid(frm.SourceString, intP)
                    frm.SourceString = Left(frm.SourceString, intP - 1)
                End If
                intP = EasyWhere.FindSQLWord(frm.SourceString, "having")
                If intP > 0 Then
                    frm.HavingString = Mid(frm.SourceString, intP)
                    frm.SourceString = Left(frm.SourceString, intP - 1)
                End If
                intP = EasyWhere.FindSQLWord(frm.SourceString, "group by")
                If intP > 0 Then
                    frm.GroupByString = Mid(frm.SourceString, intP)
                    frm.SourceString = Left(frm.SourceString, intP - 1)
                End If
                ' Once the remaining SQL has a WHERE, every later condition is joined with " And "
                ' instead of starting with " Where ".
                If EasyWhere.FindSQLWhere(frm.SourceString) > 0 Then
                    frm.WithSQLWhere = True
                End If
                ' The fixed filter goes into frm.SourceString itself. The fast-filter, dialog and
                ' temporary conditions below are added only to Grid.SourceString, so the form
                ' keeps a base query without them.
                If FixedAttachFilterWhere <> "" Then
                    frm.SourceString = frm.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & FixedAttachFilterWhere & ")"
                    frm.WithSQLWhere = True
                End If
                frm.Grid.SourceString = frm.SourceString
                ' The fixed HAVING condition is added unparenthesised, opening a Having clause if
                ' the report had none.
                If FixedAttachFilterHaving <> "" Then
                    frm.HavingString = frm.HavingString & IIf(frm.HavingString = "", " Having ", " And ") & FixedAttachFilterHaving
                End If
                '设置快捷筛选的可用性和初始化
                frm.FastFilter1.QueryID = QueryID
                frm.FastFilter1.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Report
                frm.FastFilter1.InitFastFilter()
                '根据设定调入数据
                If RetrieveAfterOpen = RetrieveAfterOpenEnum.NotShowFilterDialog Then
                    '没有则从FastFilter中取值
                    If Not frm.FastFilter1.Parameters Is Nothing Then
                        frm.FastFilter1.GetValues()
                        If EasyWhere.WhereString <> "" Then
                            frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & EasyWhere.WhereString & ")"
                            frm.WithSQLWhere = True
                        End If
                        If EasyWhere.HavingString <> "" Then
                            frm.HavingString = frm.HavingString & IIf(frm.HavingString = "", " Having ", " And ") & EasyWhere.HavingString
                        End If
                    End If
                ElseIf RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Then
                    '如果调整过或者是自己决定Parameters
                    If Not frm.FastFilter1.Parameters Is Nothing Then
                        ' The parameters chosen in the dialog are copied into the fast filter so
                        ' the form shows the values used for this retrieval.
                        frm.FastFilter1.Parameters = EasyWhere.Parameters
                        frm.FastFilter1.SetValues()
                    End If
                    If EasyWhere.WhereString <> "" Then
                        frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & EasyWhere.WhereString & ")"
                        frm.WithSQLWhere = True
                    End If
                    If EasyWhere.HavingString <> "" Then
                        frm.HavingString = frm.HavingString & IIf(frm.HavingString = "", " Having ", " And ") & EasyWhere.HavingString
                    End If
                End If
                ' The temporary WHERE is kept in tempAttachFilter and shown through cmdMore.
                ' WithSQLWhere is not set here, and no further WHERE text is added after this
                ' point.
                If TempAttachFilterWhere <> "" Then
                    frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.WithSQLWhere, " And ", " Where ") & "(" & TempAttachFilterWhere & ")"
                    frm.cmdMore.Visible = True
                    frm.tempAttachFilter = TempAttachFilterWhere
                End If
                ' The SQL is reassembled in clause order: filtered source, then GROUP BY, then
                ' HAVING, then the temporary HAVING and the ORDER BY last.
                frm.Grid.SourceString = frm.Grid.SourceString & frm.GroupByString & frm.HavingString
                If TempAttachFilterHaving <> "" Then
                    ' This tests frm.HavingString, which does not include the temporary condition,
                    ' so a report without HAVING gets " Having (cond)".
                    frm.Grid.SourceString = frm.Grid.SourceString & IIf(frm.HavingString = "", " Having ", " And ") & "(" & TempAttachFilterHaving & ")"
                    frm.cmdMore.Visible = True
                    frm.tempHavingString = TempAttachFilterHaving
                End If
                frm.Grid.SourceString = frm.Grid.SourceString & frm.OrderByString
                frm.Text = drQuery("FReportName")
                frm.lblDataName.Text = drQuery("FReportName")
                ' The grid field name is the alias when FFieldAlias is null or empty, otherwise
                ' the raw field name; only output fields are taken, ordered by FIndex.
                strSQL = "Select FCaption,FFieldName=case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end," & _
                         "FDataType,FVisible,FVisibleExpress,FSrcTable,FSrcEditorType from t_r_sql_query_field where FQueryID='" & _
                         Replace(QueryID, "'", "''") & "' And FQueryType=0 And FOutPut=1 Order by FIndex"
                dt = CnnMain.GetDataTable(strSQL)
                For Each dr In dt.Rows
                    col = frm.Grid.Cols.Add
                    col.Caption = dr("FCaption")
                    col.FieldName = dr("FFieldName")
                    col.FieldType = CType(dr("FDataType"), Easy.Win.EasyGrid.Column.FieldTypeEnum)
                    ' Numeric columns are right-aligned; image and document columns also take
                    ' their editor type and source table from the field row.
                    Select Case dr("FDataType")
                        Case EasyGrid.Column.FieldTypeEnum.Numeric
                            col.TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.Right
                        Case EasyGrid.Column.FieldTypeEnum.Numeric
                            col.TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.Right
                        Case EasyGrid.Column.FieldTypeEnum.Image
                            col.DB_EditorType = dr("FSrcEditorType")
                            col.DB_TempAttachFilter = dr("FSrcTable")
                            col.TextAlign = EasyGrid.Column.AlignEnum.Left
                        Case EasyGrid.Column.FieldTypeEnum.Document
                            col.DB_EditorType = dr("FSrcEditorType")
                            col.DB_TempAttachFilter = dr("FSrcTable")
                    End Select
                    col.Visible = dr("FVisible")
                    col.Visible2 = dr("FVisible")
                    ' FVisibleExpress is evaluated only for fields already marked visible, so an
                    ' expression can hide a column but never show one whose FVisible is false.
                    If col.Visible2 Then
                        If dr("FVisibleExpress") <> "" Then
                            col.Visible2 = EasyFC.Evaluate(EasyWhere.SetSysPara(dr("FVisibleExpress")))
                            col.Visible = col.Visible2
                        End If
                    End If
                    col = Nothing
                Next
                dt = Nothing
                ' Columns must exist before Retrieve. The data comes from CnnAccount, while the
                ' report definitions above are read through CnnMain.
                frm.Grid.Connection = CnnAccount
                frm.Grid.Retrieve()
                frm.Grid.AutoSizeCols(False)
                ' Saved grid settings are applied after AutoSizeCols, so stored widths override
                ' the automatic sizing.
                EasyUser.ReadGridSetting(frm.Grid, "MiriBex-0-" & QueryID & "-SelCustomDataList")
                frm.stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & frm.Grid.Rows.Count & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")
                frm.MultiSel = MultiSel
                ' Multi-select uses ListBox selection; in single-select mode the select-all button
                ' is hidden.
                If MultiSel Then
                    frm.Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
                Else
                    frm.cmdSelAll.Visible = False
                    frm.tlbSelect.Delimiter = True
                End If

                ' The stored value is "width,height"; non-numeric parts make Val return 0.
                strSetting = EasyUser.ReadLocalValue("MiriBex-0-" & QueryID & "-SelCustomDataList", "")
                If strSetting <> "" Then
                    frm.Width = Val(EasyFC.GetSubString(strSetting, ",", 1))
                    frm.Height = Val(EasyFC.GetSubString(strSetting, ",", 2))
                End If
                ' The saved window state defaults to 0 when no value is stored.
                frm.WindowState = EasyUser.ReadLocalValue("MiriBex-0-" & QueryID & "-SelCustomDataListWindowState", 0)

                frm.ShowDialog()
                ' ReturnDt is read after the modal dialog closes and before the form is disposed.
                SelCustomData = frm.ReturnDt
                frm.Dispose()
                frm = Nothing
            Case Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                ' Custom queries go to the overload without a query-type argument and always use
                ' NotShowFilterDialog, whatever RetrieveAfterOpen was.
                SelCustomData = SelCustomData(QueryID, FixedAttachFilterWhere, TempAttachFilterWhere, FixedAttachFilterHaving, TempAttachFilterHaving, MultiSel, RetrieveAfterOpenEnum.NotShowFilterDialog)
            Case Easy.Win.EasyWhere.QueryTypeEnum.Basic
                ' Basic selection takes no HAVING filters; the fixed and temporary HAVING
                ' arguments are not passed to it, nor to SelBill or SelBillDetail.
                SelCustomData = EasyBase.BaseSelect(QueryID, FixedAttachFilterWhere, TempAttachFilterWhere, MultiSel, "", True)
            Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                SelCustomData = SelBill(QueryID, FixedAttachFilterWhere, TempAttachFilterWhere, MultiSel)
            Case Easy.Win.EasyWhere.QueryTypeEnum.BillDetail
                ' Any SourceStyle not listed here matches no case and returns Nothing.
                SelCustomData = SelBillDetail(QueryID, 0, FixedAttachFilterWhere, TempAttachFilterWhere, MultiSel)
        End Select
    End Function
End Module
