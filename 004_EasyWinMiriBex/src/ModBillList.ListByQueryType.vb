' Opens a data-list window for a stored query and picks the route by the query's source type. For
' report queries it reads the report SQL from t_r_main and gets the WHERE, HAVING and ORDER BY
' text from the EasyWhere filter dialog or from the initial parameters. It then splits the stored
' SQL into base, GROUP BY, HAVING and ORDER BY parts and rebuilds the grid's SQL with fixed,
' event-supplied and user filters. Grid columns come from t_r_sql_query_field. Data is loaded
' behind a splash window, and the saved layout, size and window state are restored before the form
' is shown modally, as an MDI child, owned, inside a panel or as a tab page. Types 1, 3 and 4 are
' handed to CustomDataList, EasyBase.BaseManager and BillList.
Option Strict Off
Option Explicit On

Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyPrint

Imports Easy.Win.EasyReport
Imports C1.Win.C1FlexGrid
Partial Module ModBillList
	
    ''' <summary>
    ''' Owner may be a Form, a Panel, or any object with a TabPages collection; anything else
    ''' reaches the late-bound TabPages.Add call.
    ''' </summary>
    Public Sub CustomDataList(ByVal Modal As FormShowConstants, ByVal Owner As Object, ByVal QueryID As String, ByVal SourceStyle As Win.EasyWhere.QueryTypeEnum, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal FormText As String = Nothing, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        Dim rsReportInfo As DataRow
        Dim rsGridInfo As DataTable

        Dim frmDataList As CustomDataListForm

        Dim strWhereDepiction As String
        Dim strHavingString As String
        Dim lngPos As Integer

        Dim strSelectString As String
        Dim strOrderByString As String

        Dim lParameterCollection As ParameterCollection

        Dim lWaiting As frmSplash

        Dim strSaved As String

        Dim strWhereString As String
		
        ' The Report case uses the enum, while the others compare against literal numbers; type 5
        ' and any value not listed do nothing.
        Select Case SourceStyle
            Case Win.EasyWhere.QueryTypeEnum.Report
                ' Only rows with FReportStyle=0 match; a Nothing result shows a message box and
                ' returns before any form is created.
                rsReportInfo = CnnMain.GetSingleRow("Select FReportName,FSourceString from t_r_main where FReportID='" & Replace(QueryID, "'", "''") & "' And FReportStyle=0")

                If rsReportInfo Is Nothing Then
                    MsgBox("指定查询代码不存在，或者不是SQL语句报表！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Sub
                End If

                ' If GetWhere returns False, the method exits with no form. The clause texts are
                ' read from EasyWhere's properties straight after the call, before any other
                ' EasyWhere call can replace them.
                If RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Then
                    If EasyWhere.GetWhere(QueryID, Win.EasyWhere.QueryTypeEnum.Report, Nothing, False, Nothing) = False Then
                        Exit Sub
                    End If
                    strWhereString = EasyWhere.WhereString
                    strHavingString = EasyWhere.HavingString
                    strOrderByString = EasyWhere.OrderByString
                    strWhereDepiction = EasyWhere.WhereDepiction
                ElseIf RetrieveAfterOpen = RetrieveAfterOpenEnum.NotShowFilterDialog Then
                    ' The parameters are set up only when saved parameters exist for this query
                    ' with FQueryType=0. For any RetrieveAfterOpen value other than the two modes,
                    ' no filter is gathered and the grid is not retrieved later.
                    If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=0") > 0 Then
                        lParameterCollection = New ParameterCollection
                        strWhereDepiction = EasyWhere.SetInitParameter(QueryID, ParameterTypeEnum.Report, lParameterCollection, Nothing, strWhereString)
                        lParameterCollection = Nothing
                    End If
                End If

                frmDataList = New CustomDataListForm
                frmDataList.QueryID = QueryID
                frmDataList.QueryType = 0

                ' System parameters are substituted before the SQL is split, so the clause search
                ' runs on the final text.
                frmDataList.SourceString = EasyWhere.SetSysPara(rsReportInfo.Item("FSourceString"))

                ' A trailing "@" is dropped; otherwise the last " @ " is cut out with its spaces.
                ' For example, "abc @ def" gives lngPos 4, Left gives "abc" and Mid from 7 gives
                ' "def", so the result is "abcdef".
                If Right(frmDataList.SourceString, 1) = "@" Then
                    frmDataList.SourceString = Left(frmDataList.SourceString, Len(frmDataList.SourceString) - 1)
                Else
                    lngPos = InStrRev(frmDataList.SourceString, " @ ")
                    If lngPos > 0 Then
                        frmDataList.SourceString = Left(frmDataList.SourceString, lngPos - 1) & Mid(frmDataList.SourceString, lngPos + 3)
                    End If
                End If

                ' An empty source after cleanup ends the call without a message.
                If frmDataList.SourceString = "" Then
                    frmDataList = Nothing
                    Exit Sub
                End If

                ' Clauses are cut from the end in the order ORDER, HAVING, GROUP BY, so each
                ' stored tail holds only its own clause. Cutting GROUP BY first would carry HAVING
                ' and ORDER BY inside GroupByString.
                lngPos = EasyWhere.FindSQLWord(frmDataList.SourceString, "order")
                If lngPos > 0 Then
                    frmDataList.OrderByString = Mid(frmDataList.SourceString, lngPos)
                    frmDataList.SourceString = Left(frmDataList.SourceString, lngPos - 1)
                End If

                lngPos = EasyWhere.FindSQLWord(frmDataList.SourceString, "having")
                If lngPos > 0 Then
                    frmDataList.HavingString = Mid(frmDataList.SourceString, lngPos)
                    frmDataList.SourceString = Left(frmDataList.SourceString, lngPos - 1)
                End If

                lngPos = EasyWhere.FindSQLWord(frmDataList.SourceString, "group by")
                If lngPos > 0 Then
                    frmDataList.GroupByString = Mid(frmDataList.SourceString, lngPos)
                    frmDataList.SourceString = Left(frmDataList.SourceString, lngPos - 1)
                End If

                ' WithSQLWhere decides whether each later filter is joined with " And " or " Where
                ' ".
                If EasyWhere.FindSQLWhere(frmDataList.SourceString) > 0 Then
                    frmDataList.WithSQLWhere = True
                End If

                If FixedAttachFilterWhere <> "" Then
                    ' The parentheses keep an OR inside the fixed filter from binding with the
                    ' existing WHERE conditions.
                    frmDataList.SourceString = frmDataList.SourceString & IIf(frmDataList.WithSQLWhere, " And ", " Where ") & "(" & FixedAttachFilterWhere & ")"
                    frmDataList.WithSQLWhere = True
                End If

                ' Load handlers get the query ID, type and grid, and may return AttachFilter. That
                ' filter is appended the same way, after the fixed filter.
                Dim lrsEventHandler As EventHandler.DataListLoadEventArgs
                lrsEventHandler = New EventHandler.DataListLoadEventArgs
                lrsEventHandler._QueryID = QueryID
                lrsEventHandler.m_QueryType = frmDataList.QueryType
                lrsEventHandler._Grid = frmDataList.Grid
                IEventHandler._CustomDataListFormLoad(frmDataList, lrsEventHandler)
                If lrsEventHandler.AttachFilter <> "" Then
                    frmDataList.SourceString = frmDataList.SourceString & IIf(frmDataList.WithSQLWhere, " And ", " Where ") & "(" & lrsEventHandler.AttachFilter & ")"
                    frmDataList.WithSQLWhere = True
                End If
                lrsEventHandler = Nothing

                ' The grid SQL is the base SQL plus the user WHERE, then the stored GROUP BY and
                ' HAVING. The user WHERE is not wrapped in parentheses.
                If strWhereString <> "" Then
                    frmDataList.Grid.SourceString = frmDataList.SourceString & IIf(frmDataList.WithSQLWhere, " And ", " Where ") & strWhereString & frmDataList.GroupByString & frmDataList.HavingString
                Else
                    frmDataList.Grid.SourceString = frmDataList.SourceString & frmDataList.GroupByString & frmDataList.HavingString
                End If

                If FixedAttachFilterHaving <> "" Then
                    ' The fixed HAVING joins HavingString, and the grid SQL is rebuilt from the
                    ' parts, replacing the text built just above.
                    frmDataList.HavingString = frmDataList.HavingString & IIf(frmDataList.HavingString = "", " Having ", " And ") & FixedAttachFilterHaving
                    frmDataList.Grid.SourceString = frmDataList.SourceString & IIf(strWhereString <> "", IIf(frmDataList.WithSQLWhere, " And ", " Where ") & strWhereString, "") & frmDataList.GroupByString & frmDataList.HavingString
                End If

                If strHavingString <> "" Then
                    ' The user HAVING is added only to the grid SQL, not to HavingString. It is
                    ' joined with " And " when a stored or fixed HAVING already exists.
                    frmDataList.Grid.SourceString = frmDataList.Grid.SourceString & IIf(frmDataList.HavingString = "", " Having ", " And ") & strHavingString
                End If

                ' A user ORDER BY replaces the stored ORDER BY clause completely.
                If strOrderByString = "" Then
                    frmDataList.Grid.SourceString = frmDataList.Grid.SourceString & frmDataList.OrderByString
                Else
                    frmDataList.Grid.SourceString = frmDataList.Grid.SourceString & " Order By " & strOrderByString
                End If

                frmDataList.Text = rsReportInfo.Item("FReportName") & IIf(FormText = "", "", "-" & FormText)
                frmDataList.lblDataName.Text = rsReportInfo.Item("FReportName")

                ' Only output fields are read, in FIndex order, and a non-empty alias is used in
                ' place of the field name.
                strSelectString = "Select FCaption,FFieldName=case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end,FDataType,FVisible,FVisibleExpress,FSrcTable,FSrcEditorType from t_r_sql_query_field where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=0 And FOutPut=1 Order by FIndex"
                rsGridInfo = CnnMain.GetDataTable(strSelectString)

                ' rsReportInfo is reused as the loop variable, so the report row is not available
                ' after this point; the title is set above for that reason.
                For Each rsReportInfo In rsGridInfo.Rows
                    With frmDataList.Grid.Cols.Add
                        .Caption = rsReportInfo.Item("FCaption")
                        .FieldName = rsReportInfo.Item("FFieldName")
                        .FieldType = rsReportInfo.Item("FDataType")
                        ' Type 2 is right-aligned and type 4 is centred. Image and Document
                        ' columns get their editor type and source table, and Image columns are
                        ' also top-aligned.
                        Select Case rsReportInfo.Item("FDataType")
                            Case 2
                                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                            Case 4
                                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                            Case Easy.Win.EasyGrid.Column.FieldTypeEnum.Image
								.DB_EditorType = rsReportInfo.Item("FSrcEditorType")

								.DB_TempAttachFilter = rsReportInfo.Item("FSrcTable")
                                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.GeneralTop

                            Case Easy.Win.EasyGrid.Column.FieldTypeEnum.Document
                                .DB_EditorType = rsReportInfo.Item("FSrcEditorType")
								.DB_TempAttachFilter = rsReportInfo.Item("FSrcTable")

                        End Select
                        .Visible = rsReportInfo.Item("FVisible")
                        .Visible2 = rsReportInfo.Item("FVisible")
                        ' FVisibleExpress is evaluated only for columns already marked visible.
                        ' Its result then overrides both Visible and Visible2, so it can hide a
                        ' column but never show one marked invisible.
                        If .Visible2 Then
                            If rsReportInfo.Item("FVisibleExpress") <> "" Then
                                .Visible2 = EasyFC.Evaluate(EasyWhere.SetSysPara(rsReportInfo.Item("FVisibleExpress")))
                                .Visible = .Visible2
                            End If
                        End If
                    End With
                Next rsReportInfo

                rsGridInfo = Nothing
                ' Column metadata comes through CnnMain, but the grid's data is fetched through
                ' CnnAccount.
                frmDataList.Grid.Connection = CnnAccount
                If RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Or RetrieveAfterOpen = RetrieveAfterOpenEnum.NotShowFilterDialog Then
                    lWaiting = New frmSplash
                    lWaiting.Label1.Text = "正在查询并装载数据，请稍等..."
                    lWaiting.Show()
                    lWaiting.Refresh()

                    ' The Finally block closes and disposes the splash even when Retrieve throws,
                    ' so a failed query does not leave it on screen.
                    Try
                        frmDataList.Grid.Retrieve()
                        frmDataList.Grid.AutoSizeCols(False)
                    Finally
                        lWaiting.Close()
                        lWaiting.Dispose()
                        lWaiting = Nothing
                    End Try
                End If

                ' This key, the size key and the window-state key share the
                ' "MiriBex-type-QueryID" prefix. Renaming them loses layouts users have already
                ' saved.
                EasyUser.ReadGridSetting(frmDataList.Grid, "MiriBex" & "-" & Win.EasyWhere.QueryTypeEnum.Report & "-" & QueryID & "-" & "CustomDataList")

                ' When nothing was retrieved, the count shown is the grid's row count without
                ' data.
                frmDataList.stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & CStr(frmDataList.Grid.Rows.Count) & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")
                ' The saved value is "width,height"; for example, "800,600" gives Width 800 and
                ' Height 600. Val turns non-numeric parts into 0.
                strSaved = EasyUser.ReadLocalValue("MiriBex" & "-" & Win.EasyWhere.QueryTypeEnum.Report & "-" & QueryID & "-" & "CustomDataList", "")
                If strSaved <> "" Then
                    frmDataList.Width = CInt(Val(EasyFC.GetSubString(strSaved, ",", 1)))
                    frmDataList.Height = CInt(Val(EasyFC.GetSubString(strSaved, ",", 2)))
                End If
                ' With no saved state, the window state read back is 0.
                frmDataList.WindowState = EasyUser.ReadLocalValue("MiriBex" & "-" & Win.EasyWhere.QueryTypeEnum.Report & "-" & QueryID & "-" & "CustomDataListWindowState", 0)

                ' In the modal path the form is disposed as soon as the dialog closes.
                If Modal = FormShowConstants.vbModal Then
                    frmDataList.ShowDialog()
                    frmDataList.Dispose()
                    frmDataList = Nothing
                Else
                    ' A Form MdiParent makes the list an MDI child. Any other non-Nothing
                    ' MdiParent is used as the owner only when the caller passed none.
                    If Not MdiParent Is Nothing Then
                        If TypeOf MdiParent Is Form Then
                            frmDataList.MdiParent = MdiParent
                        ElseIf Owner Is Nothing Then
                            Owner = MdiParent
                        End If
                    End If
                    If Owner Is Nothing Then
                        frmDataList.Show()
                    Else
                        frmDataList.ShowInTaskbar = False
                        ' Form owners show it as an owned window. Panel owners host it as a
                        ' non-top-level form filling the panel. Other owners get it through the
                        ' late-bound TabPages.Add.
                        If TypeOf Owner Is Form Then
                            frmDataList.Show(Owner)
                        ElseIf TypeOf Owner Is Panel Then
                            frmDataList.TopLevel = False
                            frmDataList.Dock = DockStyle.Fill
                            frmDataList.Show()
                            Owner.Controls.Add(frmDataList)
                        Else
                            ' When the main status panels exist, the form's own status strip is
                            ' hidden; otherwise only its client, account and user labels are
                            ' hidden.
                            If Not StatusBarStatePanel Is Nothing Or Not StatusBarHelpPanel Is Nothing Then
                                frmDataList.StatusStrip1.Visible = False
                            Else
                                frmDataList.stbClientName.Visible = False
                                frmDataList.stbAccountName.Visible = False
                                frmDataList.stbUserName.Visible = False
                            End If
                            Owner.TabPages.Add(frmDataList)
                        End If
                    End If
                End If
            Case 1
                ' Type 1 calls the other CustomDataList overload, which takes the filter arguments
                ' without a source type.
                CustomDataList(Modal, Owner, QueryID, FixedAttachFilterWhere, FixedAttachFilterHaving, FormText, RetrieveAfterOpen, Nothing, FormBorderStyle.Sizable, True, True, True)
            Case 3
                Dim BaseManagerModal As Easy.Win.EasyBase.FormShowConstants

                ' Modal is copied into EasyBase's FormShowConstants to pass it as the BaseManager
                ' modal argument.
                BaseManagerModal = Modal
                EasyBase.BaseManager(QueryID, FixedAttachFilterWhere, "", "", FormModal:=BaseManagerModal)
            Case 4
                ' Type 4 opens a bill list with the same filter, title and retrieve mode.
                BillList(Modal, Owner, QueryID, FixedAttachFilterWhere, FormText, RetrieveAfterOpen, Nothing, Nothing, FormBorderStyle.Sizable, True, True, True)
            Case 5
        End Select
    End Sub
 
End Module
