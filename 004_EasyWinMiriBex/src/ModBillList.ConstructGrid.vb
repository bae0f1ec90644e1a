' Builds the columns and source SQL of an EasyGrid from metadata tables, choosing the metadata
' table and the column rules by the kind of source passed in. ContructGrid clears the grid, adds
' one column per metadata row with caption, type, alignment and visibility, and then sets
' Grid.SourceString. Bill headers and bill detail grids get that SQL from GetBillBaseSQL and
' GetBillDetailSQL, asking for image columns to be removed. Report and filter sources read stored
' SQL. For basic item classes the SELECT and its joins are assembled column by column.
Imports Easy.Win.DB
Imports Easy.Win.FC
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid

Partial Friend Module ModBillList

    ''' <summary>
    ''' 构建表格
    ''' </summary>
    Public Sub ContructGrid(ByVal QueryID As String, ByVal Grid As EasyGrid, ByVal SourceStyle As QueryTypeEnum, Optional ByVal GridID As Integer = 0)
        Try
            Dim Dr As DataRow
            Dim Dt As DataTable
            Dim HasFooter As Boolean 'Grid表格是否有要汇总的列

            ' Columns are cleared before any branch runs, so the grid starts empty even if an
            ' exception later aborts the build.
            Grid.Cols.Clear()

            Select Case SourceStyle
                Case QueryTypeEnum.BillBase
                    ' The caption is FDescript when set; otherwise it is FLabelText with one
                    ' trailing full-width or ASCII colon removed ("Amount:" becomes "Amount");
                    ' otherwise it is FFieldName. The field name prefers FDisplayField. Rows with
                    ' no field name or FDataType 7 are skipped, and the rest are ordered by
                    ' on-screen position, top first, then left.
                    For Each Dr In CnnMain.GetDataTable("Select FCtlClass,FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end,FColumnInfo,FFieldName=case isnull(FDisplayField,'') when '' then FFieldName else FDisplayField end,FDataType,FVisible,FUpdate,isnull(FSrcTable,'') as FSrcTable,isnull(FSrcField,'') as FSrcField,FFieldName,FProtect,FViewableUsers from t_m_ctl_base where FTemplateID='" & Replace(QueryID, "'", "''") & "' And FFieldName<>'' And FDataType<>7 Order by FTop,FLeft,FVisible desc").Rows
                        With Grid.Cols.Add
                            .FieldName = Dr.Item("FFieldName")
                            Select Case Dr.Item("FDataType")
                                ' Type 2 becomes a right-aligned numeric column unless the control
                                ' is a ComboBox, which keeps the default type and alignment.
                                Case 2
                                    .Caption = Dr.Item("FCaption")
                                    If Dr.Item("FCtlClass") <> "ComboBox" Then
                                        .FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                                        .TextAlign = EasyGrid.Column.AlignEnum.Right
                                    End If
                                Case 3
                                    .Caption = Dr.Item("FCaption")
                                    .FieldType = EasyGrid.Column.FieldTypeEnum.Date
                                Case 4
                                    ' For type 4 the caption falls back to FColumnInfo when the
                                    ' computed caption is only the field name, meaning neither
                                    ' FDescript nor FLabelText was filled.
                                    .Caption = IIf(Dr.Item("FCaption") = Dr.Item("FFieldName"), Dr.Item("FColumnInfo"), Dr.Item("FCaption"))
                                    .FieldType = EasyGrid.Column.FieldTypeEnum.Boolean
                                    .TextAlign = EasyGrid.Column.AlignEnum.Center
                                Case 8
                                    ' Type 8 gets no caption at all.
                                    .FieldType = EasyGrid.Column.FieldTypeEnum.Image
                                Case Else
                                    .Caption = Dr.Item("FCaption")
                            End Select
                            ' For protected fields, Visible2 holds the result of
                            ' EasyUser.CheckEnabled on FViewableUsers. The column is shown only
                            ' when both that result and FVisible are true.
                            If Dr.Item("FProtect") Then
                                .Visible2 = EasyUser.CheckEnabled(Dr.Item("FViewableUsers"), 0)
                                .Visible = Dr.Item("FVisible") And .Visible2
                            Else
                                .Visible = Dr.Item("FVisible")
                            End If
                        End With
                    Next
                    ' True asks GetBillBaseSQL to strip image columns from the source SQL.
                    Grid.SourceString = GetBillBaseSQL(QueryID, True)
                Case QueryTypeEnum.BillDetail
                    ' Detail columns come from the grid column table for this template and grid
                    ' number, skipping field types 6 and 7, in FIndex order.
                    For Each Dr In CnnMain.GetDataTable("Select FCaption,FFieldName,FFieldType,FFormat,FVisible,FFooter1,FFooter2,FWidth,FProtect,FViewableUsers from t_m_ctl_gridcol where FTemplateID='" & Replace(QueryID, "'", "''") & "' And FGridID=" & GridID & " And FFieldType<>6 And FFieldType<>7 order by FIndex").Rows
                        With Grid.Cols.Add
                            .FieldName = Dr.Item("FFieldName")
                            .Caption = Dr.Item("FCaption")
                            ' The stored numeric type is assigned straight to FieldType. The cases
                            ' below read it back to pick alignment: 1 and 3 left, 2 right, 4
                            ' centre. Any other type keeps the default alignment.
                            .FieldType = Dr.Item("FFieldType")
                            Select Case .FieldType
                                Case 1, 3
                                    .TextAlign = EasyGrid.Column.AlignEnum.Left
                                Case 2
                                    .TextAlign = EasyGrid.Column.AlignEnum.Right
                                Case 4
                                    .TextAlign = EasyGrid.Column.AlignEnum.Center
                            End Select
                            .Format = Dr.Item("FFormat")
                            If Dr.Item("FProtect") Then
                                .Visible2 = EasyUser.CheckEnabled(Dr.Item("FViewableUsers"), 0)
                                .Visible = Dr.Item("FVisible") And .Visible2
                            Else
                                .Visible = Dr.Item("FVisible")
                            End If

                            .Footer1 = Dr.Item("FFooter1")
                            .Footer2 = Dr.Item("FFooter2")
                            .Width = Dr.Item("FWidth")
                        End With
                        ' A single column with a non-blank first or second footer is enough to
                        ' switch the grid footer on.
                        If Trim(Dr.Item("FFooter1")) <> "" Or Trim(Dr.Item("FFooter2")) <> "" Then
                            HasFooter = True
                        End If
                    Next
                    ' HasFooter starts False, so a grid whose columns have no footers hides the
                    ' footer row.
                    Grid.ShowFooter = HasFooter
                    Grid.SourceString = GetBillDetailSQL(QueryID, GridID, True)
                Case QueryTypeEnum.Report, QueryTypeEnum.CustomQuery
                    For Each Dr In CnnMain.GetDataTable("Select FCaption,FFieldName=case FFieldAlias when '' then FFieldName else FFieldAlias end,FDataType,FVisible,FVisibleExpress,FSrcTable,FSrcEditorType from t_r_sql_query_field where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1 And FOutPut=1 Order by FIndex").Rows
                        With Grid.Cols.Add
                            .FieldName = Dr.Item("FFieldName")
                            .Caption = Dr.Item("FCaption")
                            .FieldType = Dr.Item("FDataType")
                            .Visible = Dr.Item("FVisible")
                            .Visible2 = .Visible
                            ' A visibility expression is evaluated only for columns already
                            ' flagged visible. Its result then replaces both Visible and Visible2.
                            If .Visible2 Then
                                If Dr.Item("FVisibleExpress") <> "" Then
                                    .Visible2 = EasyFC.Evaluate(EasyWhere.SetSysPara(Dr.Item("FVisibleExpress")))
                                    .Visible = .Visible2
                                End If
                            End If

                            Select Case Dr.Item("FDataType")
                                Case 2
                                    .TextAlign = EasyGrid.Column.AlignEnum.Right
                                Case 3
                                    .TextAlign = EasyGrid.Column.AlignEnum.Left
                                Case 4
                                    .TextAlign = EasyGrid.Column.AlignEnum.Center
                                Case 6
                                    ' Types 6 and 7 copy FSrcEditorType and FSrcTable into the
                                    ' column's DB_ properties. Type 6 is also left-aligned, while
                                    ' type 7 keeps the default alignment.
                                    .DB_EditorType = Dr.Item("FSrcEditorType")
                                    .DB_TempAttachFilter = Dr.Item("FSrcTable")
                                    .TextAlign = EasyGrid.Column.AlignEnum.Left
                                Case 7
                                    .DB_EditorType = Dr.Item("FSrcEditorType")
                                    .DB_TempAttachFilter = Dr.Item("FSrcTable")
                                Case Else
                                    .TextAlign = EasyGrid.Column.AlignEnum.Left
                            End Select
                        End With
                    Next
                    ' Report and custom-query columns come from query fields with FQueryType=1. The condition
                    ' branch below uses FQueryType=0 and reads its source from t_r_main.
                    Grid.SourceString = EasyWhere.SetSysPara(GetQuerySQL(CnnMain, QueryID, 1, True))
                ' Same column rules as the report branch, but the fields have FQueryType=0.
                Case QueryTypeEnum.CustomFilter
                    For Each Dr In CnnMain.GetDataTable("Select FCaption,FFieldName=case FFieldAlias when '' then FFieldName else FFieldAlias end,FDataType,FVisible,FVisibleExpress,FSrcTable,FSrcEditorType from t_r_sql_query_field where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=0 And FOutPut=1 Order by FIndex").Rows
                        With Grid.Cols.Add
                            .FieldName = Dr.Item("FFieldName")
                            .Caption = Dr.Item("FCaption")
                            .FieldType = Dr.Item("FDataType")
                            .Visible = Dr.Item("FVisible")
                            .Visible2 = .Visible
                            If .Visible2 Then
                                If Dr.Item("FVisibleExpress") <> "" Then
                                    .Visible2 = EasyFC.Evaluate(EasyWhere.SetSysPara(Dr.Item("FVisibleExpress")))
                                    .Visible = .Visible2
                                End If
                            End If
                            Select Case Dr.Item("FDataType")
                                Case 2
                                    .TextAlign = EasyGrid.Column.AlignEnum.Right
                                Case 3
                                    .TextAlign = EasyGrid.Column.AlignEnum.Left
                                Case 4
                                    .TextAlign = EasyGrid.Column.AlignEnum.Center
                                Case 6
                                    .DB_EditorType = Dr.Item("FSrcEditorType")
                                    .DB_TempAttachFilter = Dr.Item("FSrcTable")
                                    .TextAlign = EasyGrid.Column.AlignEnum.Left
                                Case 7
                                    .DB_EditorType = Dr.Item("FSrcEditorType")
                                    .DB_TempAttachFilter = Dr.Item("FSrcTable")
                                Case Else
                                    .TextAlign = EasyGrid.Column.AlignEnum.Left
                            End Select
                        End With
                    Next
                    ' The grid SQL is read as stored text from t_r_main and passed through
                    ' EasyWhere.SetSysPara, not rebuilt from the field list.
                    Grid.SourceString = EasyWhere.SetSysPara(CnnMain.GetSingleValue("Select FSourceString from t_r_main Where FReportID='" & Replace(QueryID, "'", "''") & "'"))
                Case QueryTypeEnum.Basic
                    Dim I As Integer, StrSelect As String, strFromTable As String, strFrom As String, SFName As String
                    StrSelect = "Select "
                    ' QueryID may be either an item class ID or a table name. When the class
                    ' lookup returns nothing, QueryID is taken as the table name and the class ID
                    ' is looked up from it.
                    strFromTable = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(QueryID, "'", "''") & "'")
                    If strFromTable = "" Then
                        strFromTable = QueryID
                        SFName = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(QueryID, "'", "''") & "'")
                    Else
                        strFromTable = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(QueryID, "'", "''") & "'")
                        SFName = QueryID
                    End If
                    strFrom = "From " & strFromTable
                    Dt = CnnMain.GetDataTable("Select * from t_ItemPropDesc Where FItemClassID='" & Replace(SFName, "'", "''") & "' and FDataType<>'图像' and FDataType<>'文档' Order by FIndex")
                    For I = 0 To Dt.Rows.Count - 1
                        Grid.Cols.Add()
                        ' A property is selected directly from the base table when it has no
                        ' source table, or when its source field is fname (case ignored).
                        ' Otherwise it is joined.
                        If Trim(EasyFC.IsNull(Dt.Rows(I).Item("FSrcTable"), "", "", False)) = "" OrElse LCase(Trim(Dt.Rows(I).Item("FSrcField"))) = "fname" Then
                            StrSelect = StrSelect & strFromTable & "." & Dt.Rows(I).Item("FSQLColumnName") & ","
                            Grid.Cols(I).FieldName = Dt.Rows(I).Item("FSQLColumnName")
                            Select Case Dt.Rows(I).Item("FDataType")
                                Case "整数", "实数", "货币"
                                    Grid.Cols(I).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                                    Grid.Cols(I).TextAlign = EasyGrid.Column.AlignEnum.Right
                                Case "日期"
                                    Grid.Cols(I).FieldType = EasyGrid.Column.FieldTypeEnum.Date
                                Case "逻辑"
                                    Grid.Cols(I).FieldType = EasyGrid.Column.FieldTypeEnum.Boolean
                                    Grid.Cols(I).TextAlign = EasyGrid.Column.AlignEnum.Center
                            End Select
                        Else
                            Dim StrTempName As String
                            ' Each joined property gets its own alias, so two properties pointing
                            ' at the same source table do not clash. For example, FSQLColumnName
                            ' "FUnitID" with FSrcField "FItemID" gives alias FUnitID_FItemID. The
                            ' join becomes "Left Outer Join <FSrcTable> FUnitID_FItemID On
                            ' <table>.FUnitID=FUnitID_FItemID.FItemID", and the column shows
                            ' FUnitID_FItemID.<FDisplayField>.
                            StrTempName = Trim(Dt.Rows(I).Item("FSQLColumnName")) & "_" & Trim(Dt.Rows(I).Item("FSrcField"))
                            StrSelect = StrSelect & StrTempName & "." & Dt.Rows(I).Item("FDisplayField") & " As " & StrTempName & ","
                            ' Sources in T_ITEMGROUP also select that alias's FNodeKey, which adds
                            ' no grid column.
                            If UCase(Trim(Dt.Rows(I).Item("FSrcTable"))) = "T_ITEMGROUP" Then
                                StrSelect = StrSelect & StrTempName & ".FNodeKey,"
                            End If
                            strFrom = strFrom & " Left Outer Join " & Dt.Rows(I).Item("FSrcTable") & " " & StrTempName & " On " & strFromTable & "." & Dt.Rows(I).Item("FSQLColumnName") & "=" & StrTempName & "." & Dt.Rows(I).Item("FSrcField")
                            Grid.Cols(I).FieldName = StrTempName
                        End If
                        Grid.Cols(I).Caption = Dt.Rows(I).Item("FName")
                        If Dt.Rows(I).Item("FProtect") Then
                            Grid.Cols(I).Visible2 = EasyUser.CheckEnabled(Dt.Rows(I).Item("FViewableUsers"), 0)
                            Grid.Cols(I).Visible = Dt.Rows(I).Item("FVisible") And Grid.Cols(I).Visible2
                        Else
                            Grid.Cols(I).Visible = Dt.Rows(I).Item("FVisible")
                        End If
                        ' This runs after the rights check, only for columns still visible,
                        ' and the expression result then overwrites Visible and Visible2.
                        If Grid.Cols(I).Visible Then
                            If Dt.Rows(I).Item("FVisibleExpress") <> "" Then
                                Grid.Cols(I).Visible2 = EasyFC.Evaluate(EasyWhere.SetSysPara(Dt.Rows(I).Item("FVisibleExpress")))
                                Grid.Cols(I).Visible = Grid.Cols(I).Visible2
                            End If
                        End If
                    Next
                    ' The first two columns are always hidden, whatever their settings. With fewer
                    ' than two property rows this indexing throws, and the Catch below reports it.
                    Grid.Cols(0).Visible = False
                    Grid.Cols(1).Visible = False
                    ' The last character is dropped to remove the trailing comma. "Select
                    ' t.FNumber,t.FName," becomes "Select t.FNumber,t.FName" followed by the FROM
                    ' clause and its joins.
                    Grid.SourceString = Strings.Left(StrSelect, Len(StrSelect) - 1) & " " & strFrom
                    ' Updates are aimed at the base table, not at any joined alias.
                    Grid.UpdateTableName = strFromTable
            End Select
            Dt = Nothing
        Catch ex As Exception
            ' Any failure is only shown to the user and not rethrown, so the grid may be left with
            ' some columns and no SourceString.
            MsgBox("构建表格出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    ''' <summary>
    ''' 获得单据的来源SQL语句, 此语句包含权限过滤
    ''' </summary>
    ''' <param name="TemplateID"></param>
    ''' <param name="Cnn"></param>
    ''' <param name="RemoveImageColumns">是否移除图像列</param>
    ''' <returns></returns>
    Public Function GetBillBaseSQL(ByVal TemplateID As String, Optional ByVal RemoveImageColumns As Boolean = False, Optional ByVal Cnn As EasyDBConnection = Nothing) As String
        ' Without a connection argument, the form row is read through CnnMain.
        If Cnn Is Nothing Then
            Cnn = CnnMain
        End If
        Dim Result As String
        Dim Dr As DataRow = Cnn.GetSingleRow("Select FUpdateTableName,FMultiData,FSourceString,FFixedAttachFilter from t_m_form Where FTemplateID='" & Replace(TemplateID, "'", "''") & "'")
        ' When the template has no t_m_form row, Result stays Nothing, and that value is what
        ' RemoveImageColumns receives.
        If Not Dr Is Nothing Then
            Result = EasyWhere.SetSysPara(Dr.Item("FSourceString"))
            ' Multi-data forms share one update table across bill types, so rows are limited to
            ' this template. With TemplateID "SO" and update table "t_SO" this appends " Where
            ' t_SO.FBillType='SO'".
            If Dr.Item("FMultiData") Then
                Result = Result & " Where " & Dr.Item("FUpdateTableName") & ".FBillType='" & Replace(TemplateID, "'", "''") & "'"
            End If
            If Dr.Item("FFixedAttachFilter") <> "" Then
                ' The fixed filter is wrapped in parentheses and joined with And when the
                ' bill-type Where is already present, otherwise with Where.
                Result = Result & IIf(Dr.Item("FMultiData"), " And ", " Where ") & "(" & EasyWhere.SetSysPara(Cnn, Dr.Item("FFixedAttachFilter")) & ")"
            End If
        End If
        If RemoveImageColumns Then
            ' This overload takes the connection so image columns are looked up on the same
            ' connection the SQL came from.
            Result = Easy.Win.MiriBex.ModBillList.RemoveImageColumns(TemplateID, Result, Cnn)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' 根据单据ID,GridID,返回单据体的来源SQL语句
    ''' </summary>
    ''' <param name="TemplateID"></param>
    ''' <param name="GridID"></param>
    ''' <returns></returns>
    Public Function GetBillDetailSQL(ByVal TemplateID As String, Optional ByVal GridID As Integer = 0, Optional ByVal RemoveImageColumns As Boolean = False) As String
        ' The detail SQL is stored per template and grid number. GridID defaults to 0, the first
        ' grid.
        Dim Result As String = CnnMain.GetSingleValue("Select FSourceString from t_m_ctl_grid Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FGridID=" & GridID)
        If RemoveImageColumns Then
            Result = Easy.Win.MiriBex.ModBillList.RemoveImageColumns(TemplateID, GridID, Result)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' 根据单据ID,UpdateTableName,返回单据体的来源SQL语句
    ''' </summary>
    ''' <param name="TemplateID"></param>
    ''' <param name="TableName"></param>
    ''' <returns></returns>
    Public Function GetBillDetailSQL(ByVal TemplateID As String, ByVal TableName As String, Optional ByVal RemoveImageColumns As Boolean = False) As String
        ' The grid is found by its update table name instead of its number.
        Dim Result As String = CnnMain.GetSingleValue("Select FSourceString from t_m_ctl_grid Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FUpdateTableName='" & Replace(TableName, "'", "''") & "'")

        If RemoveImageColumns Then
            Dim GridID As Integer
            ' Image-column removal is keyed on the grid number, so that number is fetched with the
            ' same filter before the call.
            GridID = CnnMain.GetSingleValue("Select FGridID from t_m_ctl_grid Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FUpdateTableName='" & Replace(TableName, "'", "''") & "'")
            Result = Easy.Win.MiriBex.ModBillList.RemoveImageColumns(TemplateID, GridID, Result)
        End If
        Return Result
    End Function

End Module
