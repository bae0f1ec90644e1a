' Recomputes grid column expressions when a base item's value changes, loads attachment bytes from
' the server, and carries out the grid row buttons (add, insert, delete, clear, move, copy, paste)
' for a DataWindow. Each column's expression is rebuilt from the template in
' DB_FilterAttachFilter: [field] placeholders become base item values and gridfooter references
' become footer values. The result is then written to the column and recalculated. Every row
' button first requires Grid.AllowEditing and shows a read-only message when it is off, and
' returns False whenever a check fails. Copy and paste share Grid.DB_CopyRow: the public
' GridCopyRow stores one Row or an array of selected rows, and GridPasteRow reads it back through
' the private GridCopyRow overload.
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports Easy.Win.EasyBase

Partial Module ModDW

    ''' <summary>
    ''' Scans every column of every EasyGrid in dw.ControlsX, but a column's expression is only
    ''' replaced and recalculated when one of its placeholders names FieldName, compared
    ''' case-insensitively. Columns that do not use the changed field keep their current expression.
    ''' A placeholder naming no base item shows a message and leaves the whole sub, so later grids
    ''' and columns are not processed.
    ''' </summary>
    Public Sub ReCalGridColExpressionForBaseItemValueChanged(ByVal dw As DataWindow, ByVal FieldName As String)
        Dim OldExpression As String, Expression As String, PosIndex As Integer, PosIndex1 As Integer
        Dim MarkString As String
        Dim IsCalExpr As Boolean
        Dim ControlX As Object, FieldValue As String
        Dim BaseItem As Object
        Dim ParaExpr1 As String
        For Each ControlX In dw.ControlsX
            If TypeOf ControlX Is EasyGrid Then
                Dim ColIndex As Integer
                For ColIndex = 0 To ControlX.Cols.Count - 1
                    ' The template is reread on every call, so each recalculation starts from
                    ' unsubstituted text rather than from an earlier result.
                    OldExpression = ControlX.Cols(ColIndex).DB_FilterAttachFilter
                    If OldExpression <> "" Then
                        Expression = EasyWhere.SetSysPara(OldExpression)
                        IsCalExpr = False
                        PosIndex = InStr(Expression, "[")
                        If PosIndex > 0 Then
                            Do While PosIndex > 0
                                FieldValue = ""
                                ' With no closing bracket PosIndex1 is 0, FieldValue stays empty,
                                ' and the scan just moves one character on.
                                PosIndex1 = InStr(PosIndex + 1, Expression, "]")
                                If PosIndex1 > 0 Then
                                    ParaExpr1 = Mid(Expression, PosIndex + 1, PosIndex1 - PosIndex - 1)
                                    ' [Row.xxx] placeholders are left in the text unchanged here;
                                    ' only other names are looked up as base items.
                                    If Left(ParaExpr1, 4) <> "Row." Then
                                        BaseItem = BaseItemEditor(dw, ParaExpr1)
                                        If BaseItem IsNot Nothing Then
                                            ' An @DB: expression gets the value, with any mark in it
                                            ' doubled, wrapped in the
                                            ' mark GetMark returns for its data type, instead of
                                            ' the literal forms below.
                                            If Left(Expression, 4) <> "@DB:" Then

                                                ' Numeric and boolean values go in bare, dates as
                                                ' CDate("value") or an empty string literal, and
                                                ' anything else quoted after ExprEncode. For
                                                ' example, [Qty] with 5 becomes 5, and [Name] with
                                                ' abc becomes "abc".
                                                Select Case BaseItem.DataType
                                                    Case EasyComboBox.FieldTypeEnum.Numeric, EasyComboBox.FieldTypeEnum.Boolean
                                                        FieldValue = BaseItem.Value
                                                    Case EasyComboBox.FieldTypeEnum.Date
                                                        If BaseItem.Value <> Nothing Then
                                                            FieldValue = "CDate(""" & BaseItem.Value & """)"
                                                        Else
                                                            FieldValue = """"""
                                                        End If
                                                    Case Else
                                                        FieldValue = """" & EasyFC.ExprEncode(BaseItem.Value) & """"
                                                End Select
                                                ' The splice removes the brackets together with the
                                                ' name, so "[Qty]*2" becomes "5*2".
                                                Expression = Left(Expression, PosIndex - 1) & FieldValue & _
                                                             Mid(Expression, PosIndex1 + 1)
                                            Else
                                                ' For example, if GetMark returned a single quote
                                                ' and the value were O'Neil, the placeholder would
                                                ' become 'O''Neil'.
                                                MarkString = EasyFC.GetMark(BaseItem.DataType)
                                                Expression = Left(Expression, PosIndex - 1) & MarkString & Replace(BaseItem.Value & "", MarkString, MarkString & MarkString) & MarkString & Mid(Expression, PosIndex1 + 1)
                                            End If
                                            ' Only a placeholder that matches the changed field
                                            ' marks the column for recalculation; other
                                            ' placeholders are still substituted.
                                            If LCase(ParaExpr1) = LCase(FieldName) Then
                                                IsCalExpr = True
                                            End If
                                        Else
                                            MsgBox("计算表达式内无效的字段对象：[" & ParaExpr1 & "]！", MsgBoxStyle.Exclamation)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                                ' The search resumes after the inserted value so a bracket inside
                                ' it is not rescanned. With "[A]+[B]" and A = 10, the text becomes
                                ' "10+[B]" and the search starts at 1 + 2 = 3, finding the next
                                ' "[" at 4. When FieldValue is empty it resumes one character on.
                                PosIndex = InStr(PosIndex + IIf(FieldValue = "", 1, Len(FieldValue)), Expression, "[")
                            Loop
                        End If
                        If IsCalExpr Then
                            Dim i As Integer
                            ' Footer references are resolved only for columns that are being
                            ' recalculated.
                            i = InStr(LCase(Expression), "gridfooter")
                            If i > 0 Then
                                Dim Grid As EasyGrid, Exists As Boolean, GridName As String
                                Dim Row1 As Integer, Col1 As Integer, FooterType As Integer
                                Dim v As String
                                Exists = False
                                Do While i > 0
                                    ' After the call the code reads GridName, Col1 and FooterType.
                                    ' GridName's length is what gets cut from the text at position
                                    ' i.
                                    Grid = GetGridInExpression(dw, Expression, GridName, i, Col1, FooterType)
                                    If Not Grid Is Nothing Then
                                        ' FooterType 1 takes the first footer's value; any other
                                        ' value takes the second footer.
                                        If FooterType = 1 Then
                                            v = Grid.Cols(Col1).Footer1Value
                                        Else
                                            v = Grid.Cols(Col1).Footer2Value
                                        End If
                                        Expression = Left(Expression, i - 1) & v & Mid(Expression, i + Len(GridName))
                                        ' Skipping past the inserted footer value keeps the next
                                        ' search from matching text inside it.
                                        i = i + Len(v)
                                    End If
                                    i = InStr(i + 1, LCase(Expression), "gridfooter")
                                Loop
                            End If

                            ' The substituted text goes into Expression while
                            ' DB_FilterAttachFilter keeps the template, then only this column is
                            ' recalculated.
                            ControlX.Cols(ColIndex).Expression = Expression
                            ControlX.ReCalculate(ColIndex)
                        End If
                    End If
                Next ColIndex
            End If
        Next
    End Sub



#Region " 附件处理 "
    ''' <summary>
    ''' The file path is the "|"-separated segment of the sender's DB_ServerStorePath that
    ''' GetSubString returns at index 1, then "/", then the document's Value. The sender is accessed
    ''' late-bound.
    ''' </summary>
    Private Sub EasyDocument_GetServerFileBytes(ByVal sender As Object, ByVal e As Easy.Win.Input.EasyDocument.GetServerFileBytesEventArgs)
        e.FileBytes = EasyFC.GetServerFileBytes( _
             cnnMain, EasyFC.GetSubString(sender.DB_ServerStorePath, "|", 1) & "/" & sender.Value)
    End Sub
#End Region

#Region " 按钮事件 "
#Region " 表格 "
    '增加
    Public Function GridAddRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        ' Appends a row with Rows.Insert() and no position. A negative index means nothing was
        ' inserted and the function returns False.
        If Grid.AllowEditing Then
            If CanAddRow(dw, Grid) Then
                Dim RowIndex As Integer
                RowIndex = Grid.Rows.Insert()
                If RowIndex >= 0 Then
                    Grid.ScrollToRow(RowIndex)
                    Grid.StartEditing()
                    Return True
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt2", "表格数据只读！"), MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function
    ''' <summary>
    ''' Inserts at the current row position and needs both CanAddRow and CanMoveRow to pass;
    ''' otherwise it behaves like GridAddRow.
    ''' </summary>
    Public Function GridInsertRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        If Grid.AllowEditing Then
            If CanAddRow(dw, Grid) Then
                If CanMoveRow(dw, Grid) Then
                    Dim RowIndex As Integer
                    RowIndex = Grid.Rows.Insert(Grid.Row)
                    If RowIndex >= 0 Then
                        Grid.ScrollToRow(RowIndex)
                        Grid.StartEditing()
                        Return True
                    End If
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt2", "表格数据只读！"), MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function
    '删除
    Public Function GridDeleteRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        If Grid.AllowEditing Then
            ' A current row is required even in multi-select mode, where the deletion itself
            ' ignores the current row.
            If Grid.Row >= 0 Then
                If CanDelRow(dw, Grid) Then
                    ' In row selection mode only the current row is deleted; other modes delete
                    ' every selected row.
                    If Grid.SelectionMode = SelectionModeEnum.Row Then
                        If Grid.Rows.Delete(Grid.Row) Then
                            If Grid.Rows.Count > 0 Then Grid.StartEditing()
                            Return True
                        End If
                    Else
                        Dim i As Integer
                        ' The loop bound is fixed at the starting count, so the guard skips
                        ' indices past the shrinking end. i -= 1 re-examines the index the next
                        ' row moved into. With rows 0 to 3 and rows 1 and 2 selected, both are
                        ' caught at index 1 and indices 2 and 3 are skipped. This path returns
                        ' True even if no row was selected.
                        For i = 0 To Grid.Rows.Count - 1
                            If i < Grid.Rows.Count Then
                                If Grid.Rows(i).Selected Then
                                    If Grid.Rows.Delete(i) Then i -= 1
                                End If
                            End If
                        Next
                        If Grid.Rows.Count > 0 Then Grid.StartEditing()
                        Return True
                    End If
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt2", "表格数据只读！"), MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function
    '清空所有
    Public Function GridClearRows(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        If Grid.AllowEditing Then
            ' Clearing all rows is allowed only when row dragging is permitted (Both or Rows), the
            ' same rule as the move buttons.
            If Grid.AllowDragging = AllowDraggingEnum.Both OrElse Grid.AllowDragging = AllowDraggingEnum.Rows Then
                If CanDelRow(dw, Grid) Then
                    ' The active cell edit is ended before the rows it belongs to are removed.
                    Grid.FinishEditing()
                    Grid.Rows.DeleteAll()
                    Return True
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt2", "表格数据只读！"), MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function
    '行顺序上移
    Public Function GridMoveRowUp(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        If Grid.AllowEditing Then
            If Grid.AllowDragging = AllowDraggingEnum.Both OrElse Grid.AllowDragging = AllowDraggingEnum.Rows Then
                ' Row > 0 excludes the first row and the no-current-row case, so the move target
                ' Row - 1 is never negative.
                If Grid.Row > 0 Then
                    If CanMoveRow(dw, Grid) Then
                        Grid.FinishEditing()
                        Grid.Rows.Move(Grid.Row, Grid.Row - 1)
                        Return True
                    End If
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt2", "表格数据只读！"), MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function
    '行顺序下移
    Public Function GridMoveRowDown(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        If Grid.AllowEditing Then
            If Grid.AllowDragging = AllowDraggingEnum.Both OrElse Grid.AllowDragging = AllowDraggingEnum.Rows Then
                ' The last row cannot move down, so Row + 1 stays within the row count.
                If Grid.Row < Grid.Rows.Count - 1 Then
                    If CanMoveRow(dw, Grid) Then
                        Grid.FinishEditing()
                        Grid.Rows.Move(Grid.Row, Grid.Row + 1)
                        Return True
                    End If
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt2", "表格数据只读！"), MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function

    Public Sub GridCopyRow(ByVal Grid As EasyGrid)
        If Grid.AllowEditing Then
            ' In ListBox mode the selected rows are gathered into an array that grows by one per
            ' match. If none are selected r stays Nothing, so DB_CopyRow becomes Nothing and a
            ' later paste does nothing. Other modes store only the current row.
            If Grid.SelectionMode = SelectionModeEnum.ListBox Then
                Dim i As Integer
                Dim r() As EasyGrid.RowCollection.Row
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        If r Is Nothing Then
                            ReDim Preserve r(0)
                        Else
                            ReDim Preserve r(r.Length)
                        End If
                        r(r.Length - 1) = Grid.Rows(i)
                    End If
                Next
                Grid.DB_CopyRow = r
            Else
                Grid.DB_CopyRow = Grid.Rows(Grid.Row)
            End If
        End If
    End Sub
    Private Sub GridCopyRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal CopyRow As EasyGrid.RowCollection.Row, ByVal r As Integer, ByVal RaiseItemChanged As Boolean)
        Dim c As Integer
        For c = 0 To Grid.Cols.Count - 1
            If LCase(Grid.Cols(c).FieldName) <> "forder" AndAlso _
               LCase(Grid.Cols(c).FieldName) <> LCase(dw.DBPrimaryKey) AndAlso _
                Grid.Cols(c).DB_IsCopy AndAlso Grid.Cols(c).DefaultValue <> "@GUID" AndAlso Grid.Cols(c).DefaultValue <> "@SUID" AndAlso Left(Grid.Cols(c).DefaultValue, 5) <> "@Key(" AndAlso Left(Grid.Cols(c).DefaultValue, 6) <> "@Key2(" Then
                Select Case Grid.Cols(c).FieldType
                    Case EasyGrid.Column.FieldTypeEnum.Image
                        ' With the Standard editor, the image and user data are copied directly
                        ' from the source FlexGrid cell.
                        If Grid.Cols(c).DB_EditorType = EasyGrid.Column.EditorTypeEnum.Standard Then
                            Grid.FlexGrid.SetCellImage(r + Grid.FlexGrid.Rows.Fixed, c + 1, Grid.FlexGrid.GetCellImage(CopyRow.Index + Grid.FlexGrid.Rows.Fixed, c + 1))
                            Grid.FlexGrid.SetUserData(r + Grid.FlexGrid.Rows.Fixed, c + 1, Grid.FlexGrid.GetUserData(CopyRow.Index + Grid.FlexGrid.Rows.Fixed, c + 1))
                        Else
                            If Grid.Cols(c).Update Then
                                ' For an unchanged source cell the bytes are fetched again from
                                ' the server, using the first "|" segment of DB_TempAttachFilter
                                ' when it has two segments and the whole string otherwise. A
                                ' source cell edited in this session instead shares its in-memory
                                ' image and UserData.
                                If Grid.ItemState(CopyRow.Index, c, EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.NotModified Then
                                    Dim ds As String, Data() As Byte
                                    If EasyFC.GetSubStringN(Grid.Cols(c).DB_TempAttachFilter, "|") = 2 Then
                                        ds = EasyFC.GetSubString(Grid.Cols(c).DB_TempAttachFilter, "|", 1)
                                    Else
                                        ds = Grid.Cols(c).DB_TempAttachFilter
                                    End If
                                    Data = EasyFC.GetServerFileBytes(cnnMain, ds & "/" & CopyRow(c, True))

                                    ' An empty file name or missing bytes clears the target: empty
                                    ' value, no image, no UserData.
                                    If CopyRow(c, True) <> "" AndAlso Data IsNot Nothing AndAlso Data.Length > 0 Then
                                        Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = CopyRow(c, True)

                                        Dim Stream As New IO.MemoryStream(Data)
                                        Grid.FlexGrid.SetCellImage(r + Grid.FlexGrid.Rows.Fixed, c + 1, Image.FromStream(Stream))
                                        Stream = Nothing

                                        Grid.Cell(r, c).UserData = Data
                                        Data = Nothing
                                    Else
                                        Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""
                                        Grid.FlexGrid.SetCellImage(r + Grid.FlexGrid.Rows.Fixed, c + 1, Nothing)
                                        Grid.Cell(r, c).UserData = Nothing
                                    End If
                                Else
                                    Grid.FlexGrid.SetCellImage(r + Grid.FlexGrid.Rows.Fixed, c + 1, Grid.FlexGrid.GetCellImage(CopyRow.Index + Grid.FlexGrid.Rows.Fixed, c + 1))
                                    Grid.Cell(r, c).UserData = Grid.Cell(CopyRow.Index, c).UserData
                                End If
                            Else
                                ' For a column that is not updated, only the value is copied and
                                ' the cell image is left as it was.
                                Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = CopyRow(c, True)
                            End If
                        End If
                    Case EasyGrid.Column.FieldTypeEnum.Document
                        ' Standard document columns copy the value and the FlexGrid user data.
                        If Grid.Cols(c).DB_EditorType = EasyGrid.Column.EditorTypeEnum.Standard Then
                            Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = CopyRow(c, True)
                            Grid.FlexGrid.SetUserData(r + Grid.FlexGrid.Rows.Fixed, c + 1, Grid.FlexGrid.GetUserData(CopyRow.Index + Grid.FlexGrid.Rows.Fixed, c + 1))
                        Else
                            ' An empty source clears the target's display text, value and UserData
                            ' together.
                            If CopyRow(c, True) = "" Then
                                Grid.FlexGrid(r + Grid.FlexGrid.Rows.Fixed, c + 1) = ""
                                Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""
                                Grid.Cell(r, c).UserData = Nothing
                            Else
                                Grid.FlexGrid(r + Grid.FlexGrid.Rows.Fixed, c + 1) = Grid.FlexGrid(CopyRow.Index + Grid.FlexGrid.Rows.Fixed, c + 1)
                                Grid.FlexGrid.SetUserData(r + Grid.FlexGrid.Rows.Fixed, c + 1, Grid.FlexGrid.GetUserData(CopyRow.Index + Grid.FlexGrid.Rows.Fixed, c + 1))
                                Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = CopyRow(c, True)
                                ' File bytes are reloaded from the server only for an Update
                                ' column whose source cell is unmodified; a modified source shares
                                ' its UserData.
                                If Grid.Cols(c).Update Then
                                    If Grid.ItemState(CopyRow.Index, c, EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.NotModified Then
                                        Dim ds As String
                                        If EasyFC.GetSubStringN(Grid.Cols(c).DB_TempAttachFilter, "|") = 2 Then
                                            ds = EasyFC.GetSubString(Grid.Cols(c).DB_TempAttachFilter, "|", 1)
                                        Else
                                            ds = Grid.Cols(c).DB_TempAttachFilter
                                        End If
                                        Grid.Cell(r, c).UserData = EasyFC.GetServerFileBytes(cnnMain, ds & "/" & CopyRow(c, True))
                                    Else
                                        Grid.Cell(r, c).UserData = Grid.Cell(CopyRow.Index, c).UserData
                                    End If
                                End If
                            End If
                        End If
                    Case Else
                        ' All other field types copy the value alone.
                        Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = CopyRow(c, True)
                End Select
            End If
        Next c
    End Sub
    Public Sub GridPasteRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal RaiseItemChanged As Boolean)
        ' AllowEditing is switched off during the paste and set back to True in Finally, even if
        ' copying throws. Because it had to be True to enter, this restores the state found on
        ' entry.
        If Grid.DB_CopyRow IsNot Nothing AndAlso Grid.AllowEditing Then
            Grid.AllowEditing = False
            Try
            ' A single stored row is pasted over the current row. If its index is no longer within
            ' the grid, the stored copy is discarded instead.
            If TypeOf Grid.DB_CopyRow Is EasyGrid.RowCollection.Row Then
                Dim CopyRow As EasyGrid.RowCollection.Row = Grid.DB_CopyRow
                If CopyRow.Index >= 0 AndAlso CopyRow.Index < Grid.Rows.Count Then
                    GridCopyRow(dw, Grid, CopyRow, Grid.Row, RaiseItemChanged)
                Else
                    Grid.DB_CopyRow = Nothing
                End If
            Else
                Dim i As Integer, CopyRow As EasyGrid.RowCollection.Row, r As Integer
                ' The first stored row overwrites the current row, and each further one goes into
                ' a new row from Rows.Insert(). For example, three stored rows fill the current
                ' row plus two added rows. A failed insert stops the loop, and an out-of-range
                ' source clears DB_CopyRow; rows already pasted are kept in both cases.
                For i = 0 To Grid.DB_CopyRow.Length - 1
                    CopyRow = Grid.DB_CopyRow(i)
                    If CopyRow.Index >= 0 AndAlso CopyRow.Index < Grid.Rows.Count Then
                        If i = 0 Then
                            r = Grid.Row
                        Else
                            r = Grid.Rows.Insert()
                            If r < 0 Then Exit For
                        End If
                        GridCopyRow(dw, Grid, CopyRow, r, RaiseItemChanged)
                    Else
                        Grid.DB_CopyRow = Nothing
                        Exit For
                    End If
                Next
            End If
            Finally
            Grid.AllowEditing = True
            End Try
        End If
    End Sub
#End Region
#End Region
End Module
