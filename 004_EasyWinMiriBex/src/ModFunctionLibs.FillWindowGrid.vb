' Copies rows of a DataTable into an EasyGrid, matching each grid column to a data column by field
' name or source field. Image and document columns get special handling: raw bytes are decoded to
' pictures, stored file names are turned into display text, and file bytes are fetched from the
' server. The main routine keeps a target RowIndex and decides for each data row whether to reuse,
' overwrite or insert a grid row. It raises the DataWindow events in a fixed order: _GridFilling
' before each data row, _GridFillRowEnd after it, and _GridFillEnd once at the end. The two other
' overloads only build the DataTable, from SQL text or from a query id and type, and then
' delegate.
Imports System.Data
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1BarCode
Imports Easy.Win.Input

Partial Module ModFunctionLibs
    ''' <summary>
    ''' Fills Grid from dt row by row. CheckExistsByUnique with OverWriterExists lets matching grid
    ''' rows be found and reused. OverWriterCurRow writes the first data row into the current grid
    ''' row. RaiseItemChanged is passed to every cell write.
    ''' </summary>
    Sub FillGrid(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal dt As System.Data.DataTable, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal OverWriterCurRow As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        ' An empty table returns before any event fires or AllowEditing is touched.
        If dt.Rows.Count = 0 Then Return

        Dim ArgsGridFilling As DataWindow.GridFillingEventArgs, ArgsFill As DataWindow.GridEventArgs
        Dim Cols() As String, FillRow As Boolean, UniqueCols() As String
        Dim NoRowID() As String, DataRowCount As Integer, ExistsRowIndex As Integer, i As Integer, n As Integer, CheckRowIndex As Integer
        Dim NoRowArg() As Object, n_Cols As Integer, Value As Object, FileByte() As Byte
        Dim MyStream As MemoryStream, Value_Bytes() As Byte, Value_Str As String, MyStream2 As MemoryStream
        Dim RowIndex As Integer, Temp_FilePath As String, AttachPath As String
        '填充时的检查，暂时仅支持检测gGrid中是否有同样的单据。
        If CheckExistsByUnique Then
            ' Builds two parallel arrays: UniqueCols holds grid field names and NoRowID holds the
            ' matching data column names. DataRowCount counts unique columns here, not data rows.
            For i = 0 To Grid.Cols.Count - 1
                '暂时仅支持检测单据相关的检查
                If Grid.Cols(i).Unique Then
                    ' A column with no source table but a source field is looked up only by that
                    ' source field. Other columns try the field name first and fall back to the
                    ' source field.
                    If Grid.Cols(i).DB_SrcTable = "" And Grid.Cols(i).DB_SrcField <> "" Then
                        If dt.Columns.IndexOf(Grid.Cols(i).DB_SrcField) >= 0 Then
                            ReDim Preserve UniqueCols(DataRowCount)
                            UniqueCols(DataRowCount) = Grid.Cols(i).FieldName
                            ReDim Preserve NoRowID(DataRowCount)
                            NoRowID(DataRowCount) = Grid.Cols(i).DB_SrcField
                            DataRowCount += 1
                        End If
                    Else
                        If dt.Columns.IndexOf(Grid.Cols(i).FieldName) >= 0 Then
                            ReDim Preserve UniqueCols(DataRowCount)
                            UniqueCols(DataRowCount) = Grid.Cols(i).FieldName
                            ReDim Preserve NoRowID(DataRowCount)
                            NoRowID(DataRowCount) = Grid.Cols(i).FieldName
                            DataRowCount += 1
                        ElseIf dt.Columns.IndexOf(Grid.Cols(i).DB_SrcField) >= 0 Then
                            ReDim Preserve UniqueCols(DataRowCount)
                            UniqueCols(DataRowCount) = Grid.Cols(i).FieldName
                            ReDim Preserve NoRowID(DataRowCount)
                            NoRowID(DataRowCount) = Grid.Cols(i).DB_SrcField
                            DataRowCount += 1
                        End If
                    End If
                End If
            Next
            ' NoRowArg gets one slot per unique column for FindRow. If no unique column is found
            ' in dt, UniqueCols stays Nothing and the per-row check is skipped.
            If DataRowCount > 0 Then
                ReDim NoRowArg(DataRowCount - 1)
            End If
        End If

        FillRow = True
        Dim ExprID As String
        ' The second tab-separated part of DB_EditableExpress is an expression id evaluated for
        ' the current row. A False result forbids adding rows, so the fill stops wherever a new
        ' row would be needed.
        ExprID = Trim(GetSubString(Grid.DB_EditableExpress, vbTab, 2S))
        If ExprID <> "" Then
            FillRow = GetBaseItemExpressionValue(dw, Grid, Grid.Row, ExprID)
        End If

        ' NotFillCols is a comma-separated list of field names. When it is empty, Cols stays
        ' Nothing.
        If NotFillCols <> "" Then
            Cols = Split(NotFillCols, ",")
        End If

        Dim IsAllowEdit As Boolean
        ' Editing is switched off during the fill and restored on each exit after this point.
        IsAllowEdit = Grid.AllowEditing
        Grid.AllowEditing = False
        ' An empty grid gets one row to write into, unless rows may not be added, in which case
        ' nothing is filled.
        If Grid.Rows.Count = 0 Then
            If Not FillRow Then
                Grid.AllowEditing = IsAllowEdit
                Exit Sub
            Else
                Grid.Rows.Insert()
            End If
        End If
        ArgsGridFilling = New DataWindow.GridFillingEventArgs
        ArgsGridFilling._Grid = Grid
        ' The event name falls back to UpdateTableName when the grid has no Name.
        ArgsGridFilling._Name = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
        ArgsGridFilling.DataRowCount = dt.Rows.Count
        ArgsFill = New DataWindow.GridEventArgs
        ArgsFill._Grid = Grid
        ArgsFill._Name = ArgsGridFilling.Name
        ExistsRowIndex = -1

        ' The fill starts at the first row whose state is NewModified, otherwise at the current
        ' row. For example, saved rows 0 to 2 followed by a new row 3 give RowIndex 3.
        RowIndex = Grid.Row
        For n = 0 To Grid.Rows.Count - 1
            If Grid.ItemState(n, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NewModified Then
                RowIndex = n
                Exit For
            End If
        Next

        For i = 0 To dt.Rows.Count - 1
            ' The count is 1-based, so the third data row reports 3 out of DataRowCount.
            ArgsGridFilling.FilledDataRowCount = i + 1
            dw._GridFilling(ArgsGridFilling)
            If CheckExistsByUnique Then
                If Not UniqueCols Is Nothing Then
                    For n = 0 To UniqueCols.Length - 1
                        ' Values are taken in the same order as UniqueCols so FindRow can compare
                        ' them pair by pair.
                        NoRowArg(n) = dt.Rows(i).Item(NoRowID(n))
                    Next
                    ' Searches the grid from row 0 for a row matching all unique values; -1 means
                    ' no match.
                    ExistsRowIndex = Grid.FindRow(NoRowArg, 0, UniqueCols, False, False)

                    ' A matching row becomes the target only when OverWriterExists is set.
                    If ExistsRowIndex >= 0 Then
                        If OverWriterExists Then
                            RowIndex = ExistsRowIndex
                        End If
                    End If
                End If
            End If
            ' A matched row without OverWriterExists skips every cell write, but _GridFillRowEnd
            ' below still fires for it.
            If ExistsRowIndex = -1 Or OverWriterExists Then
                If ExistsRowIndex = -1 Then
                    ' OverWriterCurRow affects only the first data row, and only when the grid has
                    ' a current row.
                    If OverWriterCurRow AndAlso i = 0 AndAlso Grid.Row >= 0 Then
                        RowIndex = Grid.Row
                    ElseIf RowIndex = Grid.Rows.Count Then
                        If Not FillRow Then
                            Exit For
                        Else
                            RowIndex = Grid.Rows.Insert()
                            Grid.Row = RowIndex
                        End If
                    ElseIf RowIndex = Grid.Rows.Count - 1 Then
                        ' The last row is reused only if it is still a new, unsaved row; otherwise
                        ' a row is appended after it.
                        If Grid.ItemState(RowIndex, BufferNameEnum.PrimaryBuffer) <> ModifiedStateEnum.NewModified Then
                            If Not FillRow Then
                                Exit For
                            Else
                                RowIndex = Grid.Rows.Insert()
                                Grid.Row = RowIndex
                            End If
                        End If
                    Else
                        ' A saved row in the middle is not overwritten: a new row is inserted
                        ' right after it. For example, a saved row 2 leads to an insert at 3. A
                        ' NewModified row is reused in place.
                        If Grid.ItemState(RowIndex, BufferNameEnum.PrimaryBuffer) <> ModifiedStateEnum.NewModified Then
                            If Not FillRow Then
                                Exit For
                            Else
                                RowIndex = Grid.Rows.Insert(RowIndex + 1)
                                Grid.Row = RowIndex
                            End If
                        Else
                            Grid.Row = RowIndex
                        End If
                    End If
                Else
                    If Not OverWriterExists Then '如果该值已经存在的话
                        GoTo DetailFill_NextRow
                    End If
                End If
                For n_Cols = 0 To Grid.Cols.Count - 1
                    ' Columns are skipped if they are listed in NotFillCols, are named fbillid or
                    ' forder (trimmed, any case), or have a blank field name.
                    If Not (InNotFillCols(Cols, Grid.Cols(n_Cols).FieldName) Or LCase(Trim(Grid.Cols(n_Cols).FieldName)) = "fbillid" Or LCase(Trim(Grid.Cols(n_Cols).FieldName)) = "forder" Or Trim(Grid.Cols(n_Cols).FieldName) = "") Then
                        Value = Nothing
                        ' Value stays Nothing when no data column matches, which leaves the cell
                        ' untouched. A DBNull value is different: it clears the cell.
                        If Grid.Cols(n_Cols).DB_SrcTable = "" And Grid.Cols(n_Cols).DB_SrcField <> "" Then
                            If dt.Columns.IndexOf(Grid.Cols(n_Cols).DB_SrcField) >= 0 Then
                                Value = dt.Rows(i).Item(Grid.Cols(n_Cols).DB_SrcField)
                            End If
                        Else
                            If dt.Columns.IndexOf(Grid.Cols(n_Cols).FieldName) >= 0 Then
                                Value = dt.Rows(i).Item(Grid.Cols(n_Cols).FieldName)
                            ElseIf FillByRelSrcField Then
                                If dt.Columns.IndexOf(Grid.Cols(n_Cols).DB_SrcField) >= 0 Then
                                    Value = dt.Rows(i).Item(Grid.Cols(n_Cols).DB_SrcField)
                                End If
                            End If
                        End If

                        If Not IsNothing(Value) Then
                            Select Case Grid.Cols(n_Cols).FieldType
                                Case Easy.Win.EasyGrid.Column.FieldTypeEnum.Image
                                    ' Editor type 0 means the data holds the image bytes
                                    ' themselves. Otherwise it holds a file name on the server.
                                    If Grid.Cols(n_Cols).DB_EditorType = 0 Then
                                        If IsDBNull(Value) Then
                                            Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Nothing
                                            Grid.FlexGrid.SetUserData(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1, Nothing)
                                        Else
                                            ' The bytes are decoded into an Image for display. The
                                            ' raw bytes go into FlexGrid user data only for
                                            ' updatable columns. FlexGrid positions are offset by
                                            ' the fixed rows and by one column.
                                            FileByte = Value
                                            MyStream = New MemoryStream(FileByte)
                                            Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Image.FromStream(MyStream)
                                            MyStream = Nothing
                                            If Grid.Cols(n_Cols).Update Then
                                                Grid.FlexGrid.SetUserData(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1, FileByte)
                                            End If
                                            FileByte = Nothing
                                        End If
                                    Else
                                        ' IsNull turns a null value into "", so an empty or
                                        ' missing name clears the text, the picture and the stored
                                        ' bytes.
                                        If IsNull(Value, "", "", False) = "" Then
                                            Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""
                                            Grid.FlexGrid.SetCellImage(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1, Nothing)
                                            Grid.Cell(RowIndex, n_Cols).UserData = Nothing
                                        Else
                                            If Grid.Cols(n_Cols).Update Then
                                                ' When GetSubStringN returns 2 for the pipe
                                                ' separator, the second piece is the folder. For
                                                ' example, "x|attach/img" with "p.jpg" requests
                                                ' "attach/img/p.jpg". Otherwise the whole filter is
                                                ' used as the folder.
                                                If GetSubStringN(Grid.Cols(n_Cols).DB_TempAttachFilter, "|") = 2 Then
                                                    AttachPath = GetSubString(Grid.Cols(n_Cols).DB_TempAttachFilter, "|", 2S)
                                                Else
                                                    AttachPath = Grid.Cols(n_Cols).DB_TempAttachFilter
                                                End If
                                                Value_Bytes = GetServerFileBytes(CnnMain, AttachPath & "/" & Value)
                                                ' A missing or zero-length download clears the cell
                                                ' as if no file name had been given.
                                                If Not Value_Bytes Is Nothing AndAlso Value_Bytes.Length > 0 Then
                                                    Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Value
                                                    MyStream2 = New MemoryStream(Value_Bytes)
                                                    Grid.FlexGrid.SetCellImage(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1, Image.FromStream(MyStream2))
                                                    MyStream2 = Nothing
                                                    Grid.Cell(RowIndex, n_Cols).UserData = Value_Bytes
                                                    Value_Bytes = Nothing
                                                Else
                                                    Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""
                                                    Grid.FlexGrid.SetCellImage(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1, Nothing)
                                                    Grid.Cell(RowIndex, n_Cols).UserData = Nothing
                                                End If
                                            Else
                                                ' Non-updatable columns keep only the file name; no
                                                ' picture is loaded.
                                                Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Value
                                            End If
                                        End If
                                    End If
                                Case Easy.Win.EasyGrid.Column.FieldTypeEnum.Document
                                    If Grid.Cols(n_Cols).DB_EditorType = 0 Then
                                        If IsDBNull(Value) Then
                                            Grid.FlexGrid(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1) = ""
                                            Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Nothing
                                        Else
                                            Value_Str = ""
                                            ' DB_DynFixedAttachFilter names another grid column.
                                            ' That column's value in the same data row supplies
                                            ' the display text, found by the same source-field
                                            ' rules as above.
                                            CheckRowIndex = Grid.Cols.IndexOf(Grid.Cols(n_Cols).DB_DynFixedAttachFilter, True)
                                            If CheckRowIndex >= 0 Then
                                                If Grid.Cols(CheckRowIndex).DB_SrcTable = "" And Grid.Cols(CheckRowIndex).DB_SrcField <> "" Then
                                                    If dt.Columns.IndexOf(Grid.Cols(CheckRowIndex).DB_SrcField) >= 0 Then
                                                        Value_Str = IsNull(dt.Rows(i).Item(Grid.Cols(CheckRowIndex).DB_SrcField), "", "", False)
                                                    End If
                                                Else
                                                    If dt.Columns.IndexOf(Grid.Cols(CheckRowIndex).FieldName) >= 0 Then
                                                        Value_Str = IsNull(dt.Rows(i).Item(Grid.Cols(CheckRowIndex).FieldName), "", "", False)
                                                    Else
                                                        If FillByRelSrcField Then
                                                            If dt.Columns.IndexOf(Grid.Cols(CheckRowIndex).DB_SrcField) >= 0 Then
                                                                Value_Str = IsNull(dt.Rows(i).Item(Grid.Cols(CheckRowIndex).DB_SrcField), "", "", False)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' Format "0" shows that text as is. Any other format
                                            ' drops the first character and appends MessageText1,
                                            ' so ".pdf" shows as "pdf" followed by that text.
                                            If Grid.Cols(n_Cols).Format = "0" Then
                                                Grid.FlexGrid(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1) = Value_Str
                                            Else
                                                Grid.FlexGrid(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1) = Mid(Value_Str, 2) & EasyDocument.MessageText1
                                            End If
                                            ' The stored item keeps the original value while the
                                            ' FlexGrid shows the derived text.
                                            Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Value

                                        End If
                                    Else
                                        ' For other editor types the value is a file name; an
                                        ' empty one clears text, item and user data.
                                        If IsNull(Value, "", "", False) = "" Then
                                            Grid.FlexGrid(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1) = ""
                                            Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""
                                            Grid.Cell(RowIndex, n_Cols).UserData = Nothing
                                        Else
                                            If Grid.Cols(n_Cols).Format = "0" Then
                                                If Grid.Cols(n_Cols).DB_DynFixedAttachFilter <> "" Then
                                                    Value_Str = ""
                                                    CheckRowIndex = Grid.Cols.IndexOf(Grid.Cols(n_Cols).DB_DynFixedAttachFilter, True)
                                                    If CheckRowIndex >= 0 Then
                                                        If Grid.Cols(CheckRowIndex).DB_SrcTable = "" And Grid.Cols(CheckRowIndex).DB_SrcField <> "" Then
                                                            If dt.Columns.IndexOf(Grid.Cols(CheckRowIndex).DB_SrcField) >= 0 Then
                                                                Value_Str = IsNull(dt.Rows(i).Item(Grid.Cols(CheckRowIndex).DB_SrcField), "", "", False)
                                                            End If
                                                        Else
                                                            If dt.Columns.IndexOf(Grid.Cols(CheckRowIndex).FieldName) >= 0 Then
                                                                Value_Str = IsNull(dt.Rows(i).Item(Grid.Cols(CheckRowIndex).FieldName), "", "", False)
                                                            ElseIf FillByRelSrcField Then
                                                                If dt.Columns.IndexOf(Grid.Cols(CheckRowIndex).DB_SrcField) >= 0 Then
                                                                    Value_Str = IsNull(dt.Rows(i).Item(Grid.Cols(CheckRowIndex).DB_SrcField), "", "", False)
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    Grid.FlexGrid(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1) = Value_Str
                                                Else
                                                    ' Without a linked column the text comes from the
                                                    ' file extension: "a.docx" gives "docx" followed by
                                                    ' MessageText1.
                                                    Grid.FlexGrid(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1) = Mid(Path.GetExtension(Value), 2) & EasyDocument.MessageText1
                                                End If

                                            Else
                                                Grid.FlexGrid(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1) = Mid(Path.GetExtension(Value), 2) & EasyDocument.MessageText1
                                            End If
                                            Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Value
                                            ' Updatable columns download the file bytes into the
                                            ' cell's user data, built from the same folder rule as
                                            ' for images. The file name itself goes into FlexGrid
                                            ' user data.
                                            If Grid.Cols(n_Cols).Update Then
                                                If GetSubStringN(Grid.Cols(n_Cols).DB_TempAttachFilter, "|") = 2 Then
                                                    Temp_FilePath = GetSubString(Grid.Cols(n_Cols).DB_TempAttachFilter, "|", 2S)
                                                Else
                                                    Temp_FilePath = Grid.Cols(n_Cols).DB_TempAttachFilter
                                                End If
                                                Grid.Cell(RowIndex, n_Cols).UserData = GetServerFileBytes(CnnMain, Temp_FilePath & "/" & Value)
                                            End If
                                            Grid.FlexGrid.SetUserData(RowIndex + Grid.FlexGrid.Rows.Fixed, n_Cols + 1, Value)
                                        End If
                                    End If
                                Case Else
                                    ' All other field types take the value directly, including
                                    ' DBNull.
                                    Grid.Item(RowIndex, n_Cols, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Value
                            End Select
                        End If
                    End If
                Next
            End If

            ' Fires after each data row, including rows skipped because they already exist.
            dw._GridFillRowEnd(ArgsFill)
            ' Editing is switched off again after the event, so the following writes run with it
            ' off even if a handler turned it on.
            Grid.AllowEditing = False
            ' With OverWriterCurRow, a filled last row that is not a new row gets a fresh row
            ' appended for the next data row. When rows may not be added, the fill stops here.
            If ExistsRowIndex = -1 Then
                If OverWriterCurRow Then
                    If RowIndex = Grid.Rows.Count - 1 Then
                        If Not FillRow Then
                            Exit For
                        Else
                            If Grid.ItemState(RowIndex, BufferNameEnum.PrimaryBuffer) <> ModifiedStateEnum.NewModified Then
                                RowIndex = Grid.Rows.Insert()
                                Grid.Row = RowIndex
                            End If
                        End If
                    End If
                End If
            End If
DetailFill_NextRow:
        Next

        ' When item-change events were suppressed, footers are recomputed once after all writes.
        If Not RaiseItemChanged Then Grid.ReSetFooter()
        Grid.AllowEditing = IsAllowEdit
        ' The end event fires once, including when the loop was left early.
        dw._GridFillEnd(ArgsFill)
        ArgsGridFilling = Nothing
        ArgsFill = Nothing
    End Sub

    ''' <summary>
    ''' Loads the table from SQL text through CnnAccount, fills with OverWriterCurRow off, and
    ''' disposes the table afterwards.
    ''' </summary>
    Public Sub FillGrid(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal SourceString As String, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Dim dt As System.Data.DataTable
        dt = CnnAccount.GetDataTable(SourceString)
        FillGrid(dw, Grid, dt, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, False, RaiseItemChanged)
        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Builds SQL from a query id according to SourceStyle, appends an optional filter, and hands
    ''' it to the SQL-text overload.
    ''' </summary>
    Public Sub FillGrid(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal QueryID As String, ByVal SourceStyle As QueryTypeEnum, Optional ByVal GridID As Integer = 0, Optional ByVal AttachFilter As String = Nothing, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Dim SQL As String
        Select Case SourceStyle
            Case QueryTypeEnum.BillBase
                SQL = GetBillBaseSQL(QueryID, True, Nothing)
            Case QueryTypeEnum.BillDetail
                SQL = GetBillDetailSQL(QueryID, GridID, False)
                ' The detail SQL is cut just before its WHERE clause. If FindSQLWhere returns 40,
                ' the first 39 characters are kept.
                SQL = Strings.Left(SQL, EasyWhere.FindSQLWhere(SQL) - 1)
            Case QueryTypeEnum.CustomQuery
                SQL = GetQuerySQL(CnnMain, QueryID, 1, True)
        End Select
        If AttachFilter <> "" Then
            ' FindSQLWhere returning 0 means there is no WHERE clause, so the filter starts one.
            ' Otherwise it is joined with " And ".
            SQL = SQL & IIf(EasyWhere.FindSQLWhere(SQL) = 0, " Where ", " And ") & AttachFilter
        End If
        FillGrid(dw, Grid, SQL, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, RaiseItemChanged)
    End Sub

End Module
