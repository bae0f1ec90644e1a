' Fills an EasyGrid from a basic-data selection, a bill or bill-detail list, a custom query, or a
' plain SQL statement run directly. The filter text is built from the grid's settings, the
' GridItemSetDynamicFilter event and the value of a controlling object. FillDataToGrid has two
' paths. The grid-wide path runs when the relation column is edited or a controlling object is
' passed, and picks the source from the prefix of DB_SelSourceString. The per-column path at
' SelLoop asks GetSrcDataStyle for the source of the edited column. Both paths hand the DataTable
' to ModFunctionLibs.FillGrid and then dispose it.
Imports System.ComponentModel
Imports System.Drawing.Printing

Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyTree
Imports Easy.Win
Imports Easy.Win.Input
Imports System.Runtime.InteropServices

Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

#Region "控件方法部分"
#Region "当子控件触发事件时，父控件亦触发事件"

#End Region

#Region "私有方法部分"
    ''' <summary>
    ''' Col is the edited column, and -1 means none. SelActiveByObj is the control whose value
    ''' restricts the selection; when it is omitted, it is looked up from DB_SelActiveBy. The
    ''' function never sets tmpOK, and the early Exit Function and Return Nothing paths also leave
    ''' the Boolean result at its default.
    ''' </summary>
    Private Function FillDataToGrid(ByVal ToGrid As EasyGrid, Optional ByVal Col As Integer = -1, Optional ByVal SelActiveByObj As Object = Nothing) As Boolean
        Dim tmpStr As String, tmpStr2 As String
        Dim ifield As Easy.Win.EasyWhere.QueryTypeEnum
        Dim tmpSelTable, tmpSelSqlExpress, tmpSelAllTempFilter, tmpSelFixTempFilter, tmpSelArgs As String
        Dim tmpSrcBill As String
        Dim tmpDT As DataTable
        Dim c As Integer, tmpOrderby As String
        Dim tmpWhere As Integer
        Dim tmpOK As Boolean
        Dim tmpTempAttachFilter As String
        Try
            Debug.WriteLine("第" & ToGrid.Col & "单元格即将填充数据 " & DateTime.Now.ToString)
            ' The grid-wide path is taken only for the relation column or when a controlling
            ' object is supplied. Every other column goes straight to the per-column path at
            ' SelLoop.
            If Col = ToGrid.Cols.IndexOf(ToGrid.DB_RelField, False) OrElse Not SelActiveByObj Is Nothing Then
                If ToGrid.DB_SelSourceString <> "" Then
                    If SelActiveByObj Is Nothing Then
                        ' A plain "select " source with no controlling object passed in is not
                        ' handled here, so the call ends without filling.
                        If LCase(Strings.Left(ToGrid.DB_SelSourceString, 7)) = "select " Then Exit Function
                        ' Looks up the controlling control through this DataWindow's default
                        ' indexer, using the name stored in DB_SelActiveBy. All members read from
                        ' it later are late-bound.
                        SelActiveByObj = Me(ToGrid.DB_SelActiveBy)
                    End If
                    ' If the controlling value is empty, or is a Boolean 0, and input is not
                    ' mandatory, a real column falls back to the per-column fill instead of
                    ' filtering by that value.
                    If Col >= 0 AndAlso (SelActiveByObj Is Nothing OrElse (((SelActiveByObj.DataType = EasyComboBox.FieldTypeEnum.Boolean AndAlso SelActiveByObj.Value = 0) OrElse SelActiveByObj.Value = Nothing) AndAlso Not SelActiveByObj.DB_MustInput)) Then
                        GoTo SelLoop
                    ElseIf SelActiveByObj.DataType = EasyComboBox.FieldTypeEnum.Boolean AndAlso SelActiveByObj.Value = 0 Then
                        Exit Function
                    ElseIf SelActiveByObj.Value = Nothing Then
                        Exit Function
                    End If
                End If
                ' Dynamic filters exist only for a real column. With Col = -1 both filter strings
                ' stay empty.
                If Col >= 0 Then
                    Dim e As New GridItemSetDynamicFilterEventArgs
                    ' When the grid has no Name, the event identifies it by UpdateTableName
                    ' instead.
                    e._Grid = ToGrid : e._Name = IIf(ToGrid.Name = "", ToGrid.UpdateTableName, ToGrid.Name) : e._Row = ToGrid.Row : e._Col = Col : e._SrcTable = ToGrid.Cols(Col).DB_SrcTable
                    RaiseEvent GridItemSetDynamicFilter(Me, e)
                    ' Each handler-supplied filter is wrapped in parentheses, so any Or inside it
                    ' stays grouped when " And " joins it to other conditions.
                    tmpSelFixTempFilter = IIf(e.DynamicFixedFilter <> "", "(" & e.DynamicFixedFilter & ")", "")
                    tmpSelAllTempFilter = IIf(e.DynamicTempFilter <> "", "(" & e.DynamicTempFilter & ")", "")
                    e = Nothing
                    ' Column-level attach filters are first expanded by ModDW.SetDynFilter and
                    ' then appended, with " And " used only when a filter is already present.
                    If ToGrid.Cols(Col).DB_DynFixedAttachFilter <> "" Then tmpSelFixTempFilter &= IIf(tmpSelFixTempFilter <> "", " And ", "") & ModDW.SetDynFilter(Me, ToGrid, ToGrid.Cols(Col).DB_DynFixedAttachFilter)
                    If ToGrid.Cols(Col).DB_DynTempAttachFilter <> "" Then tmpSelAllTempFilter &= IIf(tmpSelAllTempFilter <> "", " And ", "") & ModDW.SetDynFilter(Me, ToGrid, ToGrid.Cols(Col).DB_DynTempAttachFilter)
                End If
                Try
                    Select Case True
                        Case LCase(Strings.Left(ToGrid.DB_SelSourceString, 5)) = "bill:"
                            ifield = Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                            ' The text after "bill:" is the template ID.
                            tmpSelArgs = Mid(ToGrid.DB_SelSourceString, 6)
                            If ToGrid.DB_FilterField = "" Then
                                ' With no DB_FilterField set, the condition is qualified with the
                                ' form's update table, read from t_m_form for that template. The
                                ' result has the form table.DB_SrcField = marked value.
                                tmpSelSqlExpress = ModMain.CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & tmpSelArgs & "'") & "." & SelActiveByObj.DB_SrcField & "=" & GetMarkedValue(SelActiveByObj)
                            Else
                                tmpSelSqlExpress = ToGrid.DB_FilterField & "=" & GetMarkedValue(SelActiveByObj)
                            End If
                        Case LCase(Strings.Left(ToGrid.DB_SelSourceString, 11)) = "billdetail:"
                            ifield = Easy.Win.EasyWhere.QueryTypeEnum.BillDetail
                            ' For "billdetail:" the lookup in t_m_ctl_grid uses grid 0 of the
                            ' template.
                            tmpSelArgs = Mid(ToGrid.DB_SelSourceString, 12)
                            If ToGrid.DB_FilterField = "" Then
                                tmpSelSqlExpress = ModMain.CnnMain.GetSingleValue("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & tmpSelArgs & "' And FGridID=0") & "." & SelActiveByObj.DB_SrcField & "=" & GetMarkedValue(SelActiveByObj)
                            Else
                                tmpSelSqlExpress = ToGrid.DB_FilterField & "=" & GetMarkedValue(SelActiveByObj)
                            End If
                        Case LCase(Strings.Left(ToGrid.DB_SelSourceString, 11)) = "billdetail."
                            ifield = Easy.Win.EasyWhere.QueryTypeEnum.BillDetail
                            ' The form is "billdetail.<table>:<template>". For
                            ' "billdetail.T_Items:ABC" the colon is at position 19, so tmpSrcBill
                            ' = Mid(s, 12, 7) = "T_Items" and tmpSelArgs = "ABC".
                            c = InStr(ToGrid.DB_SelSourceString, ":")
                            ' tmpSrcBill is set only when a table name sits between the dot and
                            ' the colon. Otherwise it stays empty, and grid 0 is used further
                            ' down.
                            If c > 11 Then tmpSrcBill = Mid(ToGrid.DB_SelSourceString, 12, c - 12)
                            tmpSelArgs = Mid(ToGrid.DB_SelSourceString, c + 1)
                            If ToGrid.DB_FilterField = "" Then
                                tmpSelSqlExpress = ModMain.CnnMain.GetSingleValue("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & tmpSelArgs & "' And FUpdateTableName='" & tmpSrcBill & "'") & "." & SelActiveByObj.DB_SrcField & "=" & GetMarkedValue(SelActiveByObj)
                            Else
                                tmpSelSqlExpress = ToGrid.DB_FilterField & "=" & GetMarkedValue(SelActiveByObj)
                            End If
                        Case LCase(Strings.Left(ToGrid.DB_SelSourceString, 6)) = "query:"
                            ifield = Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                            tmpSelArgs = Mid(ToGrid.DB_SelSourceString, 7)
                            ' A custom query or plain SELECT gets a key condition only when
                            ' DB_FilterField names the field to compare.
                            If ToGrid.DB_FilterField <> "" Then
                                tmpSelSqlExpress = ToGrid.DB_FilterField & "=" & GetMarkedValue(SelActiveByObj)
                            End If
                        Case LCase(Strings.Left(ToGrid.DB_SelSourceString, 7)) = "select "
                            ifield = -1
                            If ToGrid.DB_FilterField <> "" Then
                                tmpSelSqlExpress = ToGrid.DB_FilterField & "=" & GetMarkedValue(SelActiveByObj)
                            End If
                        ' An empty source does not open a selection. The grid is read directly
                        ' from DB_SourceFilter, if that is set.
                        Case ToGrid.DB_SelSourceString = ""
                            If ToGrid.DB_SourceFilter <> "" Then ModDW.ReadGridDataBySourceFilter(Me, ToGrid)
                            Exit Function
                        Case Else
                            Exit Function
                    End Select
                    ' The static attach filter joins the key condition with " And ". The temporary
                    ' attach filter is kept apart and passed as its own argument.
                    If ToGrid.DB_SelSrcAttachFilter <> "" Then tmpSelSqlExpress &= IIf(tmpSelSqlExpress <> "", " And ", "") & ToGrid.DB_SelSrcAttachFilter
                    If Trim(ToGrid.DB_SelSrcTempAttachFilter) <> "" Then tmpTempAttachFilter = ToGrid.DB_SelSrcTempAttachFilter
                    '加载下拉的数据
                    Select Case ifield
                        Case Easy.Win.EasyWhere.QueryTypeEnum.Basic
                            ' The selection opens modal with the table's own load-at-open setting (RetrieveAtOpen left at None).
                            Dim tmpRs As DataTable = ModFunctionLibs.EasyBase.BaseSelect(ToGrid.Cols(Col).DB_SrcTable, tmpSelSqlExpress & IIf(tmpSelSqlExpress <> "" AndAlso tmpSelFixTempFilter <> "", " And ", "") & tmpSelFixTempFilter, tmpTempAttachFilter & IIf(tmpTempAttachFilter <> "" AndAlso tmpSelAllTempFilter <> "", " And ", "") & tmpSelAllTempFilter, True, ToGrid.Cols(Col).Editor.Text, True)
                            ' A Nothing result ends the call without touching the grid. No data is
                            ' filled.
                            If tmpRs Is Nothing Then Return Nothing
                            ' The grid-wide path passes Nothing as the field list, unlike the
                            ' per-column path.
                            ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, Nothing, True, False, False, False, True)
                            tmpRs.Dispose() : tmpRs = Nothing
                        Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                            ComboDataChanged = False
                            Dim tmpRs As DataTable = ModBillList.SelBill(tmpSelArgs, tmpSelSqlExpress & IIf(tmpSelSqlExpress <> "" AndAlso tmpSelFixTempFilter <> "", " And ", "") & tmpSelFixTempFilter, tmpTempAttachFilter & IIf(tmpTempAttachFilter <> "" AndAlso tmpSelAllTempFilter <> "", " And ", "") & tmpSelAllTempFilter, True)
                            If tmpRs Is Nothing Then Return Nothing
                            ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, Nothing, True, False, False, False, True)
                            tmpRs.Dispose() : tmpRs = Nothing
                        Case Easy.Win.EasyWhere.QueryTypeEnum.BillDetail
                            ' The grid ID is 0 unless a table name was parsed from
                            ' "billdetail.<table>:", in which case GetGridID resolves it for that
                            ' template.
                            Dim tmpRs As DataTable = ModBillList.SelBillDetail(tmpSelArgs, IIf(tmpSrcBill = "", 0, ModFunctionLibs.GetGridID(tmpSelArgs, tmpSrcBill)), tmpSelSqlExpress & IIf(tmpSelSqlExpress <> "" AndAlso tmpSelFixTempFilter <> "", " And ", "") & tmpSelFixTempFilter, tmpTempAttachFilter & IIf(tmpTempAttachFilter <> "" AndAlso tmpSelAllTempFilter <> "", " And ", "") & tmpSelAllTempFilter, True)
                            If tmpRs Is Nothing Then Return Nothing
                            ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, Nothing, True, False, False, False, True)
                            tmpRs.Dispose() : tmpRs = Nothing
                        Case Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                            ' The custom query is opened with NotShowFilterDialog, so the data
                            ' comes back without showing its filter dialog.
                            Dim tmpRs As DataTable = ModBillList.SelCustomData(tmpSelArgs, tmpSelSqlExpress & IIf(tmpSelSqlExpress <> "" AndAlso tmpSelFixTempFilter <> "", " And ", "") & tmpSelFixTempFilter, tmpTempAttachFilter & IIf(tmpTempAttachFilter <> "" AndAlso tmpSelAllTempFilter <> "", " And ", "") & tmpSelAllTempFilter, Nothing, Nothing, True, RetrieveAfterOpenEnum.NotShowFilterDialog)
                            If tmpRs Is Nothing Then Return Nothing
                            ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, Nothing, True, False, False, False, True)
                            tmpRs.Dispose() : tmpRs = Nothing
                        Case -1
                            '执行Select From命令
                            '先分理连接字句
                            '取字段定义
                            tmpStr = ModDW.SetSqlExpress(Me, ToGrid.DB_SelSourceString)
                            tmpOrderby = ""
                            ' A positive position from FindSQLWord splits the ORDER BY tail off.
                            ' The tail is added back after the new condition, so the condition
                            ' does not land after the sort clause.
                            c = ModFunctionLibs.EasyWhere.FindSQLWord(tmpStr, "order")
                            If c > 0 Then
                                tmpOrderby = Mid(tmpStr, c)
                                tmpStr = Strings.Left(tmpStr, c - 1)
                            End If
                            tmpWhere = ModFunctionLibs.EasyWhere.FindSQLWhere(tmpStr)
                            ' The key condition is added with " And " if the statement already has
                            ' a WHERE, and with " Where " if it does not.
                            If tmpSelSqlExpress <> "" Then tmpStr &= IIf(tmpWhere > 0, " And ", " Where ") & tmpSelSqlExpress
                            tmpStr &= tmpOrderby
                            ' This path runs on CnnAccount, not on CnnMain, which is the
                            ' connection the template lookups above use.
                            tmpDT = ModMain.CnnAccount.GetDataTable(tmpStr)
                            ModFunctionLibs.FillGrid(Me, ToGrid, tmpDT, Nothing, True, False, False, False, True)
                            tmpDT.Dispose() : tmpDT = Nothing
                        Case 0 '无下拉数据
                        Case Easy.Win.EasyWhere.QueryTypeEnum.CustomFilter
                    End Select
                Catch ex As Exception
                    ' Any failure while querying or filling is reported in a message box and not
                    ' rethrown. The Finally log line below still runs.
                    MsgBox("调用查询模块出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, ModFunctionLibs.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End Try
            Else
' This is the per-column path. It is reached directly, or by GoTo from the grid-wide path when the
' controlling value is empty and optional.
SelLoop:
                Dim fe As New GridItemSetDynamicFilterEventArgs
                fe._Grid = ToGrid : fe._Name = IIf(ToGrid.Name = "", ToGrid.UpdateTableName, ToGrid.Name) : fe._Row = ToGrid.Row : fe._Col = Col : fe._SrcTable = ToGrid.Cols(Col).DB_SrcTable
                RaiseEvent GridItemSetDynamicFilter(Me, fe)
                tmpSelFixTempFilter = IIf(fe.DynamicFixedFilter <> "", "(" & fe.DynamicFixedFilter & ")", "")
                tmpSelAllTempFilter = IIf(fe.DynamicTempFilter <> "", "(" & fe.DynamicTempFilter & ")", "")
                fe = Nothing
                If ToGrid.Cols(Col).DB_DynFixedAttachFilter <> "" Then tmpSelFixTempFilter &= IIf(tmpSelFixTempFilter <> "", " And ", "") & ModDW.SetDynFilter(Me, ToGrid, ToGrid.Cols(Col).DB_DynFixedAttachFilter)
                If ToGrid.Cols(Col).DB_DynTempAttachFilter <> "" Then tmpSelAllTempFilter &= IIf(tmpSelAllTempFilter <> "", " And ", "") & ModDW.SetDynFilter(Me, ToGrid, ToGrid.Cols(Col).DB_DynTempAttachFilter)
                ' Here the temporary filter comes from the column's own DB_TempAttachFilter, not
                ' from the grid's DB_SelSrcTempAttachFilter.
                tmpTempAttachFilter = ToGrid.Cols(Col).DB_TempAttachFilter
                ' Builds a comma-separated list of every column's FieldName except Col, and passes
                ' it to FillGrid. tmpStr2 starts as Nothing, which compares equal to "", so no
                ' comma is placed before the first name.
                For c = 0 To ToGrid.Cols.Count - 1
                    If c <> Col Then tmpStr2 &= IIf(tmpStr2 <> "", ",", "") & ToGrid.Cols(c).FieldName
                Next
                '试试是否是单据取数
                Try
                    ' GetSrcDataStyle classifies the column's source table. The tmpSelTable and
                    ' tmpSelSqlExpress it receives are then used by the cases below.
                    Select Case ModFunctionLibs.GetSrcDataStyle(ToGrid.Cols(Col).DB_SrcTable, ToGrid.Cols(Col).DB_AttachFilter, tmpSelTable, tmpSelSqlExpress)
                        Case Easy.Win.EasyWhere.QueryTypeEnum.Basic
                            ' ComboDataChanged is cleared before the selection and read after it.
                            ' Whatever sets it during the selection or FillGrid decides whether an
                            ' ItemChanged is raised here.
                            ComboDataChanged = False
                            ' The selection opens modal with the table's own load-at-open setting (RetrieveAtOpen left at None).
                            Dim tmpRs As DataTable = ModFunctionLibs.EasyBase.BaseSelect(ToGrid.Cols(Col).DB_SrcTable, tmpSelSqlExpress & IIf(Not tmpSelSqlExpress = "" And Not tmpSelFixTempFilter = "", " And ", "") & tmpSelFixTempFilter, tmpTempAttachFilter & IIf(Not tmpTempAttachFilter = "" And Not tmpSelAllTempFilter = "", " And ", "") & tmpSelAllTempFilter, True, ToGrid.Cols(Col).Editor.Text, True)
                            If Not tmpRs Is Nothing Then
                                ' Clearing _RaiseEvent and recording _EditRow and _EditCol before
                                ' FillGrid lets code run during the fill see which cell is being
                                ' changed. They also let that code report that an event was
                                ' already raised.
                                _RaiseEvent = False
                                _EditRow = ToGrid.Row : _EditCol = Col '这个是存储修改了数据的单元格
                                ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, tmpStr2, True, False, False, True, True)
                                ' If data changed and nothing set _RaiseEvent back, ItemChanged is
                                ' raised here for the edited cell. The current value is passed as
                                ' both the new and the shown value, and ItemOriginal as the old
                                ' one.
                                If ComboDataChanged And Not _RaiseEvent Then
                                    Dim e As New EasyGrid.ItemChangedEventArgs(_EditRow, Col, ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.ItemOriginal(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer))
                                    EasyGrid_ItemChanged(ToGrid, e)
                                    e = Nothing
                                End If
                                tmpRs.Dispose() : tmpRs = Nothing
                                ' Editing is restarted on the grid after it is filled.
                                ToGrid.StartEditing()
                            ElseIf ComboDataChanged Then
                                Dim e As New EasyGrid.ItemChangedEventArgs(_EditRow, Col, ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.ItemOriginal(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer))
                                EasyGrid_ItemChanged(ToGrid, e)
                                e = Nothing
                            End If
                            ' After any change, the column editor's DataLoaded flag is cleared.
                            If ComboDataChanged Then ToGrid.Cols(Col).Editor.DataLoaded = False
                            Exit Function
                        Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                            ComboDataChanged = False
                            Dim tmpRs As DataTable = ModBillList.SelBill(tmpSelTable, tmpSelSqlExpress & IIf(Not tmpSelSqlExpress = "" And Not tmpSelFixTempFilter = "", " And ", "") & tmpSelFixTempFilter, tmpTempAttachFilter & IIf(Not tmpTempAttachFilter = "" And Not tmpSelAllTempFilter = "", " And ", "") & tmpSelAllTempFilter, True)
                            If Not tmpRs Is Nothing Then
                                _RaiseEvent = False
                                _EditRow = ToGrid.Row : _EditCol = Col
                                ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, tmpStr2, True, False, False, True, True)
                                If ComboDataChanged And Not _RaiseEvent Then
                                    Dim e As New EasyGrid.ItemChangedEventArgs(_EditRow, Col, ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.ItemOriginal(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer))
                                    EasyGrid_ItemChanged(ToGrid, e)
                                    e = Nothing
                                End If
                                tmpRs.Dispose() : tmpRs = Nothing
                                ToGrid.StartEditing()
                            ElseIf ComboDataChanged Then
                                Dim e As New EasyGrid.ItemChangedEventArgs(_EditRow, Col, ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.Item(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True), ToGrid.ItemOriginal(_EditRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer))
                                EasyGrid_ItemChanged(ToGrid, e)
                                e = Nothing
                            End If
                            If ComboDataChanged Then ToGrid.Cols(Col).Editor.DataLoaded = False
                            Exit Function
                        Case Easy.Win.EasyWhere.QueryTypeEnum.BillDetail
                            ' For a bill-detail source, tmpSelTable holds two tab-separated parts:
                            ' the template ID first and the grid ID second. The second part must
                            ' convert with CInt.
                            Dim tmpRs As DataTable = ModBillList.SelBillDetail(EasyFC.GetSubString(tmpSelTable, vbTab, 1), CInt(EasyFC.GetSubString(tmpSelTable, vbTab, 2)), tmpSelSqlExpress & IIf(Not tmpSelSqlExpress = "" And Not tmpSelFixTempFilter = "", " And ", "") & tmpSelFixTempFilter, tmpTempAttachFilter & IIf(Not tmpTempAttachFilter = "" And Not tmpSelAllTempFilter = "", " And ", "") & tmpSelAllTempFilter, True)
                            ' Unlike the two cases above, bill-detail and custom-query fills do
                            ' not reset the change flags or raise ItemChanged. A Nothing result
                            ' here simply falls through to the final return.
                            If Not tmpRs Is Nothing Then
                                ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, tmpStr2, True, False, False, True, True)
                                tmpRs.Dispose() : tmpRs = Nothing
                                ToGrid.StartEditing()
                                Exit Function
                            End If
                        Case Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                            ' For a custom query, only the fixed dynamic filter goes in as the
                            ' main condition. The tmpSelSqlExpress from GetSrcDataStyle is not
                            ' used here.
                            Dim tmpRs As DataTable = ModBillList.SelCustomData(tmpSelTable, tmpSelFixTempFilter, tmpTempAttachFilter & IIf(Not tmpTempAttachFilter = "" And Not tmpSelAllTempFilter = "", " And ", "") & tmpSelAllTempFilter, Nothing, Nothing, True, RetrieveAfterOpenEnum.NotShowFilterDialog)
                            If Not tmpRs Is Nothing Then
                                ModFunctionLibs.FillGrid(Me, ToGrid, tmpRs, tmpStr2, True, False, False, True, True)
                                tmpRs.Dispose() : tmpRs = Nothing
                            End If
                        Case Easy.Win.EasyWhere.QueryTypeEnum.CustomFilter
                        Case Else
                            Exit Function
                    End Select
                Catch Ex As Exception
                    MsgBox("调用查询模块出错，错误信息：" & Ex.Message, MsgBoxStyle.Exclamation, ModFunctionLibs.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End Try
            End If
            Return tmpOK
        Finally
            ' Logged in Finally, so it also appears after an early Exit Function or Return.
            Debug.WriteLine("第" & ToGrid.Col & "单元格填充数据完成 " & DateTime.Now.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Obj is late-bound and must expose DataType and Value. EasyFC.GetMark picks the delimiter for
    ''' that data type, and the same delimiter is placed on both sides.
    ''' </summary>
    Private Shared Function GetMarkedValue(ByVal Obj As Object) As String
        Dim tmpMark As String = EasyFC.GetMark(Obj.DataType)
        ' When the delimiter is a single quote, each embedded quote is doubled so the literal
        ' stays closed. For example, it's becomes 'it''s'.
        If tmpMark = "'" Then Return tmpMark & CStr(Obj.Value).Replace("'", "''") & tmpMark
        ' Other delimiters are placed around the value without any escaping.
        Return tmpMark & Obj.Value & tmpMark
    End Function

#End Region

#End Region
End Class


#Region "此部分是插入商品成功后激发的窗口事件"

#End Region
