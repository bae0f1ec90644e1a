' Builds a query definition inside three grids owned by the opener: tables, join relations and
' output fields. The definition comes from stored form and item-class metadata. The user picks a
' bill template in Grid_BillBase, one of its grids in Grid_BillDetail, or an item class in
' Grid_Basic. Each import button asks for confirmation, empties the three grids, and refills them
' through ImportBillBase, ImportBillDetail and/or ImportBasic. It then re-enables editing and
' closes. Each import routine adds its main table to GridTable, points GridField's DB_Source
' properties at it, walks the metadata rows in order, then blanks those properties.
Option Explicit On

Public Class FrmReportStyle1_ImportSQLDefine
    ''' <summary>
    ''' GridTable, GridRelation and GridField are never created in this form, so the opener must
    ''' assign them before any import button is pressed. GridTable takes table rows (FTableName,
    ''' optional FTableAlias), GridRelation takes join rows pairing an alias and field on each side,
    ''' and GridField takes output column rows.
    ''' </summary>
    Friend GridTable As Easy.Win.EasyGrid
    Friend GridRelation As Easy.Win.EasyGrid
    Friend GridField As Easy.Win.EasyGrid
    Friend ImportSQLDefine_Bill_Base_TableName As String
    Friend ImportSQLDefine_Bill_Base_TemplateID As String

    ''' <summary>
    ''' Only the template list and the item-class list are retrieved here. Grid_BillDetail just gets
    ''' its connection, and its rows come from the row-change handler below, filtered by the
    ''' selected template ID.
    ''' </summary>
    Private Sub FrmReportStyle1_ImportSQLDefine_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Grid_BillDetail.Connection = Cnn
        Me.Grid_BillBase.Connection = Cnn
        Me.Grid_BillBase.Retrieve()
        Me.Grid_Basic.Connection = Cnn
        Me.Grid_Basic.Retrieve()
    End Sub

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal, e.g. a'b becomes
    ''' a''b. Convert.ToString turns Nothing or DBNull into an empty string, so the query then
    ''' compares against ''.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        Return Replace(Convert.ToString(Value), "'", "''")
    End Function

    ''' <summary>
    ''' The comparison skips column-only moves, so the detail list is re-queried only when a
    ''' different template row is selected.
    ''' </summary>
    Private Sub Grid_BillBase_AfterRowColChange(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.AfterRowColChangeEventArgs) Handles Grid_BillBase.AfterRowColChange
        If e.NewRow <> e.OldRow Then
            Grid_BillDetail.Retrieve(Me.Grid_BillBase.Item(e.NewRow, "FTemplateID"))
        End If
    End Sub

    Private Sub btnCancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel1.Click, btnCancel2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Imports the selected template's header table and the selected detail grid's table together,
    ''' joined header-to-detail. The result is one definition covering both.
    ''' </summary>
    Private Sub btnImportBillBaseRelGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportBillBaseRelGrid.Click
        Dim BillBaseTableName, BillDetailTableName As String

        ' An empty template list ends the click silently. The Row check then requires a selected
        ' row before asking for confirmation.
        If Grid_BillBase.Rows.Count = 0 Then Exit Sub
        If Grid_BillBase.Row >= 0 Then
            If MsgBox("确定导入选定单据与选定表格关联SQL定义？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                ' Editing is turned off on all three target grids before they are emptied, and
                ' back on only after the import finishes. There is no Try block here, so an
                ' exception during the import leaves editing off and the form open.
                GridTable.AllowEditing = False
                GridRelation.AllowEditing = False
                GridField.AllowEditing = False
                GridTable.Rows.DeleteAll()
                GridRelation.Rows.DeleteAll()
                GridField.Rows.DeleteAll()
                ' Both table names are looked up before anything is imported because the
                ' header-to-detail relation row below needs them. FGridID goes through Val, so a
                ' non-numeric or empty value becomes 0 in the query.
                BillBaseTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlText(Me.Grid_BillBase.Item(, "FTemplateID")) & "'")
                BillDetailTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & SqlText(Me.Grid_BillBase.Item(, "FTemplateID")) & "' And FGridID=" & Val(Me.Grid_BillDetail.Item(, "FGridID")))
                ImportBillBase(Grid_BillBase.Item(, "FTemplateID"))
                ' The relation is added after ImportBillBase has filled GridTable with the header
                ' table and its lookup tables, and before ImportBillDetail adds the detail table.
                With GridRelation.Rows.Add()
                    .Item("FTableAlias1", False) = BillBaseTableName
                    ' The join column depends on the template's FClass. For example, FClass 0
                    ' joins header.FBillID = detail.FBillID, and any other value joins on FID on
                    ' both sides.
                    .Item("FFieldName1", False) = IIf(Grid_BillBase.Item(, "FClass") = 0, "FBillID", "FID")
                    .Item("FRelation") = "="
                    .Item("FTableAlias2", False) = BillDetailTableName
                    .Item("FFieldName2", False) = IIf(Grid_BillBase.Item(, "FClass") = 0, "FBillID", "FID")
                End With
                ImportBillDetail()
                GridTable.AllowEditing = True
                GridRelation.AllowEditing = True
                GridField.AllowEditing = True
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Imports only the header table of the selected template, with its lookup joins and calculated
    ''' columns, and no detail grid.
    ''' </summary>
    Private Sub btnImportBillBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportBillBase.Click
        If Grid_BillBase.Rows.Count = 0 Then Exit Sub
        If Grid_BillBase.Row >= 0 Then
            If MsgBox("确定导入选定单据表外项SQL定义？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                GridTable.AllowEditing = False
                GridRelation.AllowEditing = False
                GridField.AllowEditing = False
                GridTable.Rows.DeleteAll()
                GridRelation.Rows.DeleteAll()
                GridField.Rows.DeleteAll()
                ImportBillBase(Grid_BillBase.Item(, "FTemplateID"))
                GridTable.AllowEditing = True
                GridRelation.AllowEditing = True
                GridField.AllowEditing = True
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the header fields of the template TemplateID (the current Grid_BillBase row's, or a
    ''' free-edit-form class's own), read from t_m_ctl_base in FTabIndex order.
    ''' </summary>
    Private Sub ImportBillBase(ByVal TemplateID As String)
        Dim BillBaseTableName, FieldCaption As String
        Dim DetailTableIndex, TableIndex, StartIndex, EndIndex As Integer
        Dim drField As DataRow
        Dim dtField As DataTable

        ' The header table is looked up in t_m_form by template ID. It becomes the first GridTable
        ' row, which the inserted row receives as the current row.
        BillBaseTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlText(TemplateID) & "'")
        GridTable.Rows.Insert()
        GridTable.Item(, "FTableName") = BillBaseTableName
        ' These two properties tell GridField the source table and template or class ID while rows
        ' are added. They are blanked at the end of the method.
        GridField.DB_SourceString = BillBaseTableName
        GridField.DB_SourceFilter = TemplateID
        ' The computed FCaption prefers FDescript, then FLabelText with one trailing ASCII or
        ' full-width colon removed, then FFieldName. For example, an empty FDescript and a label
        ' of Qty: gives Qty. Rows come in FTabIndex order, which is also the order of the output
        ' columns.
        dtField = Cnn.GetDataTable("Select *,FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end from t_m_ctl_base Where FTemplateID='" & SqlText(TemplateID) & "' Order by FTabIndex")
        For Each drField In dtField.Rows
            ' Controls with an empty FFieldName add nothing. FUpdate true marks a column stored in
            ' the header table itself, which is always added as a field row first.
            If drField.Item("FFieldName") <> "" Then
                If CBool(drField.Item("FUpdate")) = True Then
                    With GridField.Rows.Add
                        .Item("FTableAlias") = BillBaseTableName
                        .Item("FFieldName") = drField.Item("FFieldName")
                    End With
                    If drField.Item("FSrcTable") = "" Then
                        '单据表本身内字段
                        If Easy.Win.EasyFC.IsNull(drField.Item("FSourceString"), "", "", False) <> "" Then
                            ' The FSourceString is written to GridField's current row, the field
                            ' row just added above.
                            Me.GridField.Item(, "FSrcTable") = drField.Item("FSourceString")  'gridtable关联定义保存于gridfield.fsrctable
                        End If
                    Else
                        '单据表关联形成字段
                        If UCase(drField.Item("FSrcField")) = "FID" _
                            Or UCase(drField.Item("FSrcField")) = "FBILLID" Then
                            '单据表本身内字段基础资料关联
                            With GridTable
                                ' Counts the tables already in GridTable with the same name,
                                ' ignoring case, to make a unique alias. For example, with t_Item
                                ' listed twice already, TableIndex is 2 and the alias is t_Item_2.
                                ' With none, the plain table name is used and FTableAlias stays
                                ' empty.
                                TableIndex = 0
                                For DetailTableIndex = 0 To GridTable.Rows.Count - 1
                                    If LCase(GridTable.Item(DetailTableIndex, "FTableName")) = LCase(drField.Item("FSrcTable")) Then
                                        TableIndex = TableIndex + 1
                                    End If
                                Next
                                .Rows.Insert()
                                .Item(, "FTableName") = drField.Item("FSrcTable")
                                If TableIndex = 0 Then
                                    FieldCaption = drField.Item("FSrcTable")
                                Else
                                    FieldCaption = drField.Item("FSrcTable") & "_" & TableIndex
                                    .Item(, "FTableAlias", , False) = FieldCaption
                                End If
                            End With
                            ' Joins the header column to the key column (FID or FBillID) of the
                            ' lookup table instance just added, addressed by its alias.
                            With GridRelation.Rows.Add
                                .Item("FTableAlias1", False) = BillBaseTableName
                                .Item("FFieldName1", False) = drField.Item("FFieldName")
                                .Item("FTableAlias2", False) = FieldCaption
                                .Item("FFieldName2", False) = drField.Item("FSrcField")
                            End With
                            ' The key column row added before the lookup is marked as not output.
                            ' The lookup's code and name columns below stand in for it.
                            Me.GridField.Item(, "FOutput") = 0
                            With GridField.Rows.Add
                                .Item("FTableAlias") = FieldCaption
                                .Item("FFieldName") = drField.Item("FTextField")
                                ' The alias joins the header column and the lookup column, e.g.
                                ' FItemID_FNumber. Two controls reading the same lookup column
                                ' therefore still get distinct aliases.
                                .Item("FFieldAlias") = drField.Item("FFieldName") & "_" & drField.Item("FTextField")
                                .Item("FCaption") = drField.Item("FCaption") & "代码"
                                .Item("FFilter") = 0
                            End With
                            ' A separate name column is added only when FFormat differs from
                            ' FTextField, with nulls treated as empty. If both are equal, only the
                            ' code column is added.
                            If Easy.Win.EasyFC.IsNull(drField.Item("FFormat"), "", "", False) <> Easy.Win.EasyFC.IsNull(drField.Item("FTextField"), "", "", False) Then
                                With GridField.Rows.Add
                                    .Item("FTableAlias") = FieldCaption
                                    .Item("FFieldName") = drField.Item("FFormat")
                                    .Item("FFieldAlias") = drField.Item("FFieldName") & "_" & drField.Item("FFormat")
                                    .Item("FCaption") = drField.Item("FCaption") & "名称"
                                    .Item("FFilter") = 0
                                End With
                            End If
                        End If
                    End If
                Else
                    ' Columns not stored in the table are either copied from a table joined
                    ' earlier or calculated. InStr is 1-based and returns 0 when sql: is absent,
                    ' and LCase makes the match case-insensitive.
                    StartIndex = InStr(LCase(drField.Item("FExpression")), "sql:")
                    If StartIndex = 0 Then

                        ' The source table must already be in GridTable, joined by an earlier row
                        ' in FTabIndex order. Otherwise the control adds nothing.
                        TableIndex = GridTable.FindRow(drField.Item("FSrcTable"), 0, "FTableName", False, True, True)
                        If TableIndex >= 0 Then
                            With GridField.Rows.Add
                                ' The table's alias is used when it has one, so a column from a
                                ' numbered instance such as t_Item_1 points at that instance.
                                .Item("FTableAlias") = IIf(GridTable.Item(TableIndex, "FTableAlias") <> "", GridTable.Item(TableIndex, "FTableAlias"), drField.Item("FSrcTable"))
                                .Item("FFieldName") = drField.Item("FSrcField")
                                .Item("FFieldAlias") = drField.Item("FFieldName")
                                .Item("FFilter") = 0
                                .Item("FCaption") = drField.Item("FCaption")
                            End With
                        End If
                    Else
                        ' The expression is the text between sql: and local:, taken from the
                        ' original string so its case is kept. For example, SQL:select x LOCAL:y
                        ' has StartIndex 1 and EndIndex 14, giving Mid(…, 5, 9) = "select x " with
                        ' its trailing space. Without local:, or with local: before sql:,
                        ' everything after sql: is taken.
                        EndIndex = InStr(LCase(drField.Item("FExpression")), "local:")
                        If StartIndex > EndIndex Or EndIndex = 0 Then
                            FieldCaption = Mid(drField.Item("FExpression"), StartIndex + 4)
                        Else
                            FieldCaption = Mid(drField.Item("FExpression"), StartIndex + 4, EndIndex - StartIndex - 4)
                        End If
                        With GridField.Rows.Add
                            .Item("FFieldName") = FieldCaption
                            .Item("FFieldAlias") = drField.Item("FFieldName")
                            .Item("FDataType") = drField.Item("FDataType")
                            .Item("FCaption") = drField.Item("FCaption")
                        End With
                    End If

                End If
            End If
        Next
        ' Blanking both properties after the loop means later edits in GridField no longer carry
        ' this import's table and ID.
        GridField.DB_SourceString = ""
        GridField.DB_SourceFilter = ""
    End Sub

    ''' <summary>
    ''' Adds the selected detail grid's table and its columns for the current template and grid. It
    ''' is used alone or after ImportBillBase, which is why GridTable is appended to rather than
    ''' cleared here.
    ''' </summary>
    Private Sub ImportBillDetail()
        Dim DetailTableName, FieldCaption As String
        Dim DetailTableIndex, TableIndex, StartIndex, EndIndex As Integer
        Dim drField As DataRow
        Dim dtField As DataTable

        ' The table comes from t_m_ctl_grid for the current template row and the current
        ' Grid_BillDetail row's FGridID.
        DetailTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & SqlText(Grid_BillBase.Item(, "FTemplateID")) & "' And FGridID=" & Val(Grid_BillDetail.Item(, "FGridID")))
        GridTable.Rows.Insert()
        GridTable.Item(, "FTableName") = DetailTableName
        GridField.DB_SourceString = DetailTableName
        GridField.DB_SourceFilter = Grid_BillBase.Item(, "FTemplateID")
        ' Caption falls back from FCaption to FDescript to FFieldName. The query leaves the
        ' FBillID column out of the list, and columns come in FIndex order.
        dtField = Cnn.GetDataTable("Select *,FCaption=case FCaption when '' then case FDescript when '' then FFieldName else FDescript end else FCaption end from t_m_ctl_gridcol Where FTemplateID='" & SqlText(Grid_BillBase.Item(, "FTemplateID")) & "' And FGridID=" & Val(Grid_BillDetail.Item(, "FGridID")) & " And FFieldName<>'FBillID' Order by FIndex")
        For Each drField In dtField.Rows
            If drField.Item("FFieldName") <> "" Then
                ' Stored columns also carry their data type and caption. The code and name columns
                ' of a joined lookup are not added here, only the join.
                If CBool(drField.Item("FUpdate")) = True Then
                    With GridField.Rows.Add
                        .Item("FTableAlias") = DetailTableName
                        .Item("FFieldName") = drField.Item("FFieldName")
                        .Item("FDataType") = drField.Item("FFieldType")
                        .Item("FCaption") = drField.Item("FCaption")
                    End With
                    If drField.Item("FSrcTable") = "" Then
                        '单据表体本身内字段
                        If Easy.Win.EasyFC.IsNull(drField.Item("FSourceString"), "", "", False) <> "" Then
                            Me.GridField.Item(, "FSrcTable") = drField.Item("FSourceString")  'gridtable关联定义保存于gridfield.fsrctable
                        End If
                    Else
                        ' A lookup table is joined only when no table of that name is in GridTable
                        ' yet. A second column reading the same table reuses that existing table
                        ' instead of adding another instance.
                        If GridTable.FindRow(drField.Item("FSrcTable"), 0, "FTableName", False, True, True) = -1 Then
                            '单据表体关联形成字段基础资料关联
                            With GridTable
                                TableIndex = 0
                                For DetailTableIndex = 0 To GridTable.Rows.Count - 1
                                    If LCase(GridTable.Item(DetailTableIndex, "FTableName")) = LCase(drField.Item("FSrcTable")) Then
                                        TableIndex = TableIndex + 1
                                    End If
                                Next
                                .Rows.Insert()
                                .Item(, "FTableName") = drField.Item("FSrcTable")
                                If TableIndex = 0 Then
                                    FieldCaption = drField.Item("FSrcTable")
                                Else
                                    FieldCaption = drField.Item("FSrcTable") & "_" & TableIndex
                                    .Item(, "FTableAlias", , False) = FieldCaption
                                End If
                            End With
                            ' This runs before any other GridField row is added, so it lands on
                            ' the stored column row added above.
                            Me.GridField.Item(, "FOutput") = 0
                            With GridRelation.Rows.Add
                                .Item("FTableAlias1", False) = DetailTableName
                                .Item("FFieldName1", False) = drField.Item("FFieldName")
                                .Item("FTableAlias2", False) = FieldCaption
                                .Item("FFieldName2", False) = drField.Item("FSrcField")
                            End With
                        End If
                    End If
                Else
                    ' Same handling as for the header: a column from a table already in GridTable,
                    ' or a calculated sql: expression cut at local:. Both take the data type from
                    ' FFieldType.
                    StartIndex = InStr(LCase(drField.Item("FExpression")), "sql:")
                    If StartIndex = 0 Then
                        TableIndex = GridTable.FindRow(drField.Item("FSrcTable"), 0, "FTableName", False, True, True)
                        If TableIndex >= 0 Then
                            With GridField.Rows.Add
                                .Item("FTableAlias") = IIf(GridTable.Item(TableIndex, "FTableAlias") <> "", GridTable.Item(TableIndex, "FTableAlias"), drField.Item("FSrcTable"))
                                .Item("FFieldName") = drField.Item("FSrcField")
                                .Item("FFieldAlias") = drField.Item("FFieldName")
                                .Item("FDataType") = drField.Item("FFieldType")
                                .Item("FCaption") = drField.Item("FCaption")
                                .Item("FFilter") = 0
                            End With
                        End If
                    Else
                        EndIndex = InStr(LCase(drField.Item("FExpression")), "local:")
                        If StartIndex > EndIndex Or EndIndex = 0 Then
                            FieldCaption = Mid(drField.Item("FExpression"), StartIndex + 4)
                        Else
                            FieldCaption = Mid(drField.Item("FExpression"), StartIndex + 4, EndIndex - StartIndex - 4)
                        End If
                        With GridField.Rows.Add
                            .Item("FFieldName") = FieldCaption
                            .Item("FFieldAlias") = drField.Item("FFieldName")
                            .Item("FDataType") = drField.Item("FFieldType")
                            .Item("FCaption") = drField.Item("FCaption")
                        End With
                    End If

                End If
            End If
        Next
        GridField.DB_SourceString = ""
        GridField.DB_SourceFilter = ""
    End Sub

    ''' <summary>
    ''' Imports only the selected detail grid of the selected template.
    ''' </summary>
    Private Sub btnImportBillGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportBillGrid.Click
        If Grid_BillBase.Rows.Count = 0 Then Exit Sub
        ' This needs a selected detail row, unlike the other buttons. ImportBillDetail reads
        ' FGridID from that row.
        If Grid_BillDetail.Row >= 0 Then
            If MsgBox("确定导入选定单据表格SQL定义？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                GridTable.AllowEditing = False
                GridRelation.AllowEditing = False
                GridField.AllowEditing = False
                GridTable.Rows.DeleteAll()
                GridRelation.Rows.DeleteAll()
                GridField.Rows.DeleteAll()
                ImportBillDetail()
                GridTable.AllowEditing = True
                GridRelation.AllowEditing = True
                GridField.AllowEditing = True
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the definition from an item class's property list in t_ItemPropDesc instead of from
    ''' form controls. The main table name comes from t_ItemClass.FSQLTableName.
    ''' </summary>
    Private Sub ImportBasic()
        Dim TempTableName, FieldCaption As String
        Dim DetailTableIndex, TableIndex, StartIndex, EndIndex As Integer
        Dim drField As DataRow
        Dim dtField As DataTable

        TempTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & SqlText(Grid_Basic.Item(, "FItemClassID")) & "'")
        GridTable.Rows.Insert()
        GridTable.Item(, "FTableName") = TempTableName
        GridField.DB_SourceString = TempTableName
        GridField.DB_SourceFilter = Grid_Basic.Item(, "FItemClassID")
        ' Properties come in FIndex order. FSQLColumnName plays the role FFieldName plays in the
        ' form imports, and FName supplies the caption.
        dtField = Cnn.GetDataTable("Select * from t_ItemPropDesc Where FItemClassID='" & SqlText(Grid_Basic.Item(, "FItemClassID")) & "' Order by FIndex")
        For Each drField In dtField.Rows
            ' Without sql: in FExpress, the property is a stored column and is always added. A
            ' join is added only when FSrcTable is set and FSrcField is FID or FBILLID, ignoring
            ' case.
            StartIndex = InStr(LCase(drField.Item("FExpress")), "sql:")
            If StartIndex = 0 Then
                With GridField.Rows.Add
                    .Item("FTableAlias") = TempTableName
                    .Item("FFieldName") = drField.Item("FSQLColumnName")
                End With
                If drField.Item("FSrcTable") <> "" Then
                    '基础资料表关联形成字段
                    If UCase(drField.Item("FSrcField")) = "FID" _
                        Or UCase(drField.Item("FSrcField")) = "FBILLID" Then
                        '基础资料表本身内字段基础资料关联
                        With GridTable
                            TableIndex = 0
                            For DetailTableIndex = 0 To GridTable.Rows.Count - 1
                                If LCase(GridTable.Item(DetailTableIndex, "FTableName")) = LCase(drField.Item("FSrcTable")) Then
                                    TableIndex = TableIndex + 1
                                End If
                            Next
                            .Rows.Insert()
                            .Item(, "FTableName") = drField.Item("FSrcTable")
                            If TableIndex = 0 Then
                                FieldCaption = drField.Item("FSrcTable")
                            Else
                                FieldCaption = drField.Item("FSrcTable") & "_" & TableIndex
                                .Item(, "FTableAlias", , False) = FieldCaption
                            End If
                        End With
                        With GridRelation.Rows.Add
                            .Item("FTableAlias1", False) = TempTableName
                            .Item("FFieldName1", False) = drField.Item("FSQLColumnName")
                            .Item("FTableAlias2", False) = FieldCaption
                            .Item("FFieldName2", False) = drField.Item("FSrcField")
                        End With
                        ' The key column row is marked not output before the code and name rows
                        ' below are added.
                        Me.GridField.Item(, "FOutput") = 0
                        With GridField.Rows.Add
                            .Item("FTableAlias") = FieldCaption
                            .Item("FFieldName") = drField.Item("FFilterField")
                            ' FFilterField supplies the lookup's code column and FDisplayField its
                            ' name column. For example, the alias is FSQLColumnName_FFilterField.
                            .Item("FFieldAlias") = drField.Item("FSQLColumnName") & "_" & drField.Item("FFilterField")
                            .Item("FCaption") = drField.Item("FName") & "代码"
                            .Item("FFilter") = 0
                        End With
                        ' The name column is skipped when the display and filter fields match,
                        ' with nulls treated as empty.
                        If Easy.Win.EasyFC.IsNull(drField.Item("FDisplayField"), "", "", False) <> Easy.Win.EasyFC.IsNull(drField.Item("FFilterField"), "", "", False) Then
                            With GridField.Rows.Add
                                .Item("FTableAlias") = FieldCaption
                                .Item("FFieldName") = drField.Item("FDisplayField")
                                .Item("FFieldAlias") = drField.Item("FSQLColumnName") & "_" & drField.Item("FDisplayField")
                                .Item("FCaption") = drField.Item("FName") & "名称"
                                .Item("FFilter") = 0
                            End With
                        End If
                    End If
                End If
            Else
                EndIndex = InStr(LCase(drField.Item("FExpress")), "local:")
                If StartIndex > EndIndex Or EndIndex = 0 Then
                    FieldCaption = Mid(drField.Item("FExpress"), StartIndex + 4)
                Else
                    FieldCaption = Mid(drField.Item("FExpress"), StartIndex + 4, EndIndex - StartIndex - 4)
                End If
                With GridField.Rows.Add
                    .Item("FFieldName") = FieldCaption
                    .Item("FFieldAlias") = drField.Item("FSQLColumnName")
                    ' Maps the stored type names to FieldType: text and memo become String,
                    ' integer, real and currency become Numeric, date becomes Date, and logical
                    ' becomes Boolean. Any other name leaves FDataType unset on the row.
                    Select Case drField.Item("FDataType")
                        Case "文本", "备注"
                            .Item("FDataType") = Easy.Win.EasyFC.FieldType.String
                        Case "整数", "实数", "货币"
                            .Item("FDataType") = Easy.Win.EasyFC.FieldType.Numeric
                        Case "日期"
                            .Item("FDataType") = Easy.Win.EasyFC.FieldType.Date
                        Case "逻辑"
                            .Item("FDataType") = Easy.Win.EasyFC.FieldType.Boolean
                    End Select
                    .Item("FCaption") = drField.Item("FName")
                End With
            End If
        Next
        GridField.DB_SourceString = ""
        GridField.DB_SourceFilter = ""
    End Sub

    ''' <summary>
    ''' Imports the selected item class. No Rows.Count guard is made here; only a selected row (Row
    ''' &gt;= 0) is required.
    ''' </summary>
    Private Sub btnImportBasic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportBasic.Click
        If Grid_Basic.Row >= 0 Then
            If MsgBox("确定导入选定基础资料SQL定义？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                GridTable.AllowEditing = False
                GridRelation.AllowEditing = False
                GridField.AllowEditing = False
                GridTable.Rows.DeleteAll()
                GridRelation.Rows.DeleteAll()
                GridField.Rows.DeleteAll()
                ' Classes flagged FUseFreeEditForm are imported through the header import instead
                ' of from t_ItemPropDesc, from their edit form, whose template ID is the class ID.
                If CBool(Cnn.GetSingleValue("Select FUseFreeEditForm from t_ItemClass Where FItemClassID='" & SqlText(Grid_Basic.Item(, "FItemClassID")) & "'")) Then
                    ImportBillBase(Grid_Basic.Item(, "FItemClassID"))
                Else
                    ImportBasic()
                End If
                ' Editing is restored on all three grids whichever import ran, and the form then
                ' closes.
                GridTable.AllowEditing = True
                GridRelation.AllowEditing = True
                GridField.AllowEditing = True
                Me.Close()
            End If
        End If
    End Sub

End Class
