' Turns a database table's field list into a configured EasyGrid on the designer's active
' container. BuildGrid reads the table's fields in FIndex order and calls BuildGridCol once per
' field. It reads them from the custom-table metadata when GetTableNameType returns 3, and from
' the system metadata otherwise. BuildGridCol looks up one field's metadata and adds its column,
' and for fields with a source table it adds lookup columns and hides the raw ID column. Both set
' DesignForm.Edited so the design counts as changed.
Option Strict Off
Option Explicit On

Partial Public Class frmBillTemplateObjectBuilder
    Inherits System.Windows.Forms.Form

#Region "创建控件"
    ''' <summary>
    ''' No return type is declared, so the grid comes back as Object. The table must be registered
    ''' in the metadata, because the inner GetSingleValue result is spliced unquoted into the outer
    ''' SQL.
    ''' </summary>
    Private Function BuildGrid(ByVal TableName As String)
        Dim xGrid As New Win.EasyGrid
        Dim Row As DataRow
        Dim Tbl As DataTable
        xGrid.UpdateTableName = TableName
        ' Type 3 reads t_CustomTable limited to FSystemID=0, and any other type reads t_m_DBTable.
        ' Single quotes in the name are doubled so it stays inside the SQL string literal.
        If GetTableNameType(TableName) = 3 Then
            Tbl = Cnn.GetDataTable("Select FSQLColumnName,FSrcTable from t_CustomTableField Where FTableID=" & Cnn.GetSingleValue("Select FTableID from t_CustomTable Where FSQLTableName='" & Replace(TableName, "'", "''") & "' And FSystemID=0") & " Order by FIndex")
        Else
            Tbl = Cnn.GetDataTable("Select FSQLColumnName,FSrcTable from t_m_DBField Where FTableID=" & Cnn.GetSingleValue("Select FTableID from t_m_DBTable Where FSQLTableName='" & Replace(TableName, "'", "''") & "'") & " Order by FIndex")
        End If
        For Each Row In Tbl.Rows
            ' Columns are appended in FIndex order, so each lookup field's generated code and name
            ' columns follow directly after its own column.
            BuildGridCol(xGrid, Row("FSQLColumnName"))
        Next
        xGrid.ShowRowNumber = True
        xGrid.RowNumberWidth = 32
        xGrid.ShowFooter = True
        ' Editable in the bill window (the property window's 可编辑); in the designer the grid stays as placed.
        xGrid.DB_AllowEditing = True
        xGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        xGrid.Name = ""
        ' AddObj places the grid in whichever container is active in the designer, and SetGridID
        ' is then applied to the grid already added there.
        Call AddObj(DesignForm.ActiveContainer, xGrid, False)
        SetGridID(DesignForm, xGrid)
        DesignForm.Edited = True
        Return xGrid
    End Function

    Private Sub BuildGridCol(ByVal Grid As Win.EasyGrid, ByVal FieldName As String)
        Dim SQL As String
        Dim Row As DataRow
        Dim xColumn As Win.EasyGrid.Column
        SQL = "Select b.* From t_m_DBTable a Inner Join t_m_DBField b on a.FTableID=b.FTableID Where a.FSQLTableName='" & Replace(Grid.UpdateTableName, "'", "''") & "' And b.FSQLColumnName='" & Replace(FieldName, "'", "''") & "'"
        ' The system metadata is tried first and the custom tables are the fallback. If neither
        ' has the field, Row stays Nothing and the Row("FName") read below fails.
        Row = Cnn.GetSingleRow(SQL)
        If Row Is Nothing Then
            SQL = "Select b.* From t_CustomTable a Inner Join t_CustomTableField b on a.FTableID=b.FTableID Where a.FSQLTableName='" & Replace(Grid.UpdateTableName, "'", "''") & "' And b.FSQLColumnName='" & Replace(FieldName, "'", "''") & "'"
            Row = Cnn.GetSingleRow(SQL)
        End If

        ''添加文本字段
        xColumn = Grid.Cols.Add()
        xColumn.Caption = Row("FName")
        xColumn.FieldName = FieldName
        ' The stored data type is converted and then mapped to the grid's type ID. That ID picks
        ' the alignment below: numbers right, booleans centred, everything else left.
        xColumn.FieldType = ModProperty.GetDataTypeID(ConverDataType(Row("FDataType")))
        Select Case xColumn.FieldType
            Case Win.EasyGrid.Column.FieldTypeEnum.Numeric
                xColumn.TextAlign = Win.EasyGrid.Column.AlignEnum.Right
            Case Win.EasyGrid.Column.FieldTypeEnum.Boolean
                xColumn.TextAlign = Win.EasyGrid.Column.AlignEnum.Center
            Case Win.EasyGrid.Column.FieldTypeEnum.Date, Win.EasyGrid.Column.FieldTypeEnum.[Date]
                xColumn.TextAlign = Win.EasyGrid.Column.AlignEnum.Left
                ' Date columns are excluded from filtering.
                xColumn.DB_Filter = False
                If xColumn.FieldType = Win.EasyGrid.Column.FieldTypeEnum.[Date] Then
                    xColumn.TextAlign = Win.EasyGrid.Column.AlignEnum.Left
                Else
                    xColumn.Format = "0" '此格式不设置,则取不到正确数据。 
                End If
            Case Else
                xColumn.TextAlign = Win.EasyGrid.Column.AlignEnum.Left
        End Select
        xColumn.Update = True
        ' FBillID and FOrder, matched in any letter case, become hidden, read-only key columns;
        ' every other field is editable.
        If LCase(FieldName) = "fbillid" Or LCase(FieldName) = "forder" Then
            xColumn.Visible = False
            xColumn.DB_Visible = 0
            xColumn.DBKey = True
            xColumn.DB_AllowEditing = False
            xColumn.BackColor = Color.FromArgb(-31)
            xColumn.DB_Filter = False
        Else
            xColumn.DB_AllowEditing = True
        End If
        xColumn.DB_SrcTable = Row("FSrcTable")
        xColumn.DB_SrcField = Row("FSrcField")
        xColumn = Nothing

        Dim xColumn1 As Win.EasyGrid.Column
        Dim sDBVouType As String
        Dim sAttachFilter As String
        ' Fields without a source table end here with only their single column.
        If Row("FSrcTable") <> "" Then
            Select Case GetTableNameType(Row("FSrcTable"))
                Case 1
#Region "1.基础资料"
                    ' For a basic-data source this adds an editable code column and a read-only
                    ' name column. Both are tied back to the original field through
                    ' DB_RelationField.
                    xColumn = Grid.Cols.Add()
                    xColumn.Caption = Row("FName") & "代码"
                    xColumn.FieldName = Row("FSQLColumnName") & "_FCode"
                    xColumn.DB_AllowEditing = True
                    xColumn.DB_SrcTable = Row("FSrcTable")
                    xColumn.DB_SrcField = "FCode"

                    ' The lookup list shows FCode and FName and keeps FID hidden; a tab separates
                    ' the column specs.
                    xColumn.DB_ColumnInfo = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True" ''显示的列
                    Select Case LCase(xColumn.DB_SrcTable)
                        Case "t_submessage"
                            ' For t_SubMessage, FSrcFilter supplies the FTypeID. The lookup list
                            ' also adds FDisabled=0, while the filter condition keeps only the
                            ' type.
                            sAttachFilter = "FTypeID='" & Row("FSrcFilter") & "'"   '代码获得焦点之后，值列表中的附加条件
                            xColumn.DB_AttachFilter = sAttachFilter & " And FDisabled=0"    '代码获得焦点之后，值列表中的附加条件
                            xColumn.DB_FilterAttachFilter = sAttachFilter
                        Case "t_item"
                            ' Example: FSrcFilter "1,2" gives "t_Item.FItemClassID In (1,2) And
                            ' t_Item.FDetail=1 And t_Item.FDisabled=0", and an empty filter leaves
                            ' only the FDetail and FDisabled terms. The filter version below omits
                            ' FDisabled.
                            xColumn.DB_AttachFilter = IIf(Row("FSrcFilter") <> "", "t_Item.FItemClassID In (" & Row("FSrcFilter") & ") And ", "") & "t_Item.FDetail=1 And t_Item.FDisabled=0"   '代码获得焦点之后，值列表中的附加条件
                            xColumn.DB_FilterAttachFilter = IIf(Row("FSrcFilter") <> "", "t_Item.FItemClassID In (" & Row("FSrcFilter") & ") And ", "") & "t_Item.FDetail=1"
                        Case Else
                            ' Other source tables get only FDisabled=0 and no separate filter
                            ' condition.
                            xColumn.DB_AttachFilter = xColumn.DB_SrcTable & ".FDisabled=0"  '代码获得焦点之后，值列表中的附加条件
                    End Select
                    xColumn.DB_RelationField = Row("FSQLColumnName") '值列表中FCode影响
                    xColumn.DB_Filter = False
                    xColumn = Nothing


                    xColumn = Grid.Cols.Add()
                    xColumn.Caption = Row("FName") & "名称"
                    xColumn.FieldName = Row("FSQLColumnName") & "_FName"
                    xColumn.DB_AllowEditing = False
                    xColumn.BackColor = Color.FromArgb(-31)
                    xColumn.DB_SelActiveByField = Row("FSQLColumnName") & "_FCode" '代码列名称
                    xColumn.DB_RelationField = Row("FSQLColumnName")
                    xColumn.DB_SrcTable = Row("FSrcTable")
                    xColumn.DB_SrcField = "FName"
                    xColumn.DB_Filter = False
                    xColumn = Nothing

                    ' The original ID column is hidden and locked, and is linked to the _FCode
                    ' column through DB_SelActiveByField.
                    xColumn1 = Grid.Cols(FieldName)
                    xColumn1.Visible = False
                    xColumn1.DB_Visible = 0
                    xColumn1.DB_AllowEditing = False
                    xColumn1.BackColor = Color.FromArgb(-31)
                    xColumn1.DB_SelActiveByField = Row("FSQLColumnName") & "_FCode" '代码列名称
                    xColumn1 = Nothing
#End Region
                Case 2
#Region "2.单据"
                    ' For a bill source this adds one editable bill-number column, looked up in
                    ' the source table.
                    xColumn = Grid.Cols.Add()
                    xColumn.Caption = Row("FName") & "单号"
                    xColumn.FieldName = Row("FSQLColumnName") & "_FBillNo"
                    xColumn.DB_AllowEditing = True
                    xColumn.DB_SrcTable = Row("FSrcTable")
                    xColumn.DB_SrcField = "FBillNo"
                    xColumn.DB_ColumnInfo = "Name:FBillID;Visible:False" & vbTab & "Name:FBillNo;Visible:True" ''显示的列
                    ' Example: source table T with FSrcFilter "X" gives "T.FBillType='X' And
                    ' T.FCheck1=1" for the lookup list, while the filter uses only the bill-type
                    ' term.
                    sDBVouType = xColumn.DB_SrcTable & ".FBillType='" & Row("FSrcFilter") & "'"
                    xColumn.DB_AttachFilter = sDBVouType & " And " & xColumn.DB_SrcTable & ".FCheck1=1"   '代码获得焦点之后，值列表中的附加条件
                    xColumn.DB_FilterAttachFilter = sDBVouType
                    xColumn.DB_RelationField = Row("FSQLColumnName") '值列表中FCode影响
                    xColumn.DB_Filter = False
                    xColumn = Nothing

                    ' As with basic data, the raw ID column is hidden, locked and linked to the
                    ' _FBillNo column.
                    xColumn1 = Grid.Cols(FieldName)
                    xColumn1.Visible = False
                    xColumn1.DB_Visible = 0
                    xColumn1.DB_AllowEditing = False
                    xColumn1.BackColor = Color.FromArgb(-31)
                    xColumn1.DB_SelActiveByField = Row("FSQLColumnName") & "_FBillNo" '代码列名称
                    xColumn1 = Nothing
#End Region
            End Select
        End If
        ' Also set here, so adding columns through this method alone marks the design as changed.
        DesignForm.Edited = True
    End Sub
#End Region

End Class
