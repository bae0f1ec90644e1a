' Handles mouse and resize events of the wrapped C1FlexGrid and offers row search and single-row
' retrieval for EasyGrid. Clicking a check cell raises a cancellable BeforeEdit and then writes 1
' or 0 through Item in the primary buffer. Clicking another cell can open the editor. Resizing
' re-docks the footer grid, resets the tail row and stretches columns through ExtendCol, so footer
' widths follow the main grid. The FindRow overloads take data-row indexes and convert them to and
' from grid rows by the fixed-row count; data column i is grid column i + 1.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Resources
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win.DB

#End Region

Partial Public Class [EasyGrid]
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Toggling only happens when no edit cancel is pending, row state exists and the mouse is
    ''' inside the non-fixed cell area, but the Click event at the end is raised in every case.
    ''' </summary>
    Private Sub C1FlexGrid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles C1FlexGrid.Click
        If (_CancelEdit = False) AndAlso (m_Rows.nRowState IsNot Nothing) AndAlso (C1FlexGrid.MouseRow >= C1FlexGrid.Rows.Fixed) AndAlso (C1FlexGrid.MouseCol >= C1FlexGrid.Cols.Fixed) AndAlso (C1FlexGrid.MouseRow < C1FlexGrid.Rows.Count) AndAlso (C1FlexGrid.MouseCol < C1FlexGrid.Cols.Count) Then
            If C1FlexGrid.GetCellCheck(C1FlexGrid.MouseRow, C1FlexGrid.MouseCol) <> CheckEnum.None Then
                ' 可編輯
                If (C1FlexGrid.AllowEditing And C1FlexGrid.Cols(C1FlexGrid.MouseCol).AllowEditing) Then
                    If (C1FlexGrid.GetCellCheck(C1FlexGrid.MouseRow, C1FlexGrid.MouseCol) = CheckEnum.Unchecked) Then
                        ' 勾選

                        If (_C1Processing = False) Then
                            ' Grid coordinates become data coordinates: with Rows.Fixed = 1,
                            ' MouseRow 3 and MouseCol 4 give m_Row 2 and m_Col 3.
                            Dim e1 As EasyGrid.RowColEventArgs = New EasyGrid.RowColEventArgs()
                            e1.m_Row = C1FlexGrid.MouseRow - C1FlexGrid.Rows.Fixed
                            e1.m_Col = C1FlexGrid.MouseCol - 1
                            ' BeforeEdit is raised only when the clicked cell is not already the
                            ' current cell; otherwise the write below depends only on e1.Cancel as
                            ' constructed.
                            If (C1FlexGrid.Row <> C1FlexGrid.MouseRow) Or (C1FlexGrid.Col <> C1FlexGrid.MouseCol) Then
                                RaiseEvent BeforeEdit(Me, e1)
                            End If
                            If (e1.Cancel = False) Then
                                Item(C1FlexGrid.MouseRow - C1FlexGrid.Rows.Fixed, C1FlexGrid.MouseCol - 1, BufferNameEnum.PrimaryBuffer, True) = 1
                            End If
                            e1 = Nothing
                        End If
                        ' The flag is cleared after every check click, so a True set elsewhere
                        ' suppresses the toggle for just one click.
                        _C1Processing = False
                    Else
                        ' 不勾選

                        If (_C1Processing = False) Then
                            Dim e1 As EasyGrid.RowColEventArgs = New EasyGrid.RowColEventArgs()
                            e1.m_Row = C1FlexGrid.MouseRow - C1FlexGrid.Rows.Fixed
                            e1.m_Col = C1FlexGrid.MouseCol - 1
                            If (C1FlexGrid.Row <> C1FlexGrid.MouseRow) Or (C1FlexGrid.Col <> C1FlexGrid.MouseCol) Then
                                RaiseEvent BeforeEdit(Me, e1)
                            End If
                            If (e1.Cancel = False) Then
                                Item(C1FlexGrid.MouseRow - C1FlexGrid.Rows.Fixed, C1FlexGrid.MouseCol - 1, BufferNameEnum.PrimaryBuffer, True) = 0
                            End If
                            e1 = Nothing
                        End If
                        _C1Processing = False
                    End If
                End If

            Else
                ' Uses the current column (Me.Col), not the clicked one, to decide whether its
                ' editor exists before auto-editing.
                If (m_FocusAutoEdit) AndAlso (Me.Col >= 0) AndAlso (Me.m_Cols(Me.Col).Editor IsNot Nothing) Then
                    EditCell()
                End If
            End If
        End If

        RaiseEvent Click(Me, e)
    End Sub

    Private Sub C1FlexGrid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles C1FlexGrid.DoubleClick
        ' DoubleClick is forwarded only for a non-fixed cell while a valid data row is current.
        If (C1FlexGrid.MouseRow >= C1FlexGrid.Rows.Fixed) AndAlso (C1FlexGrid.MouseCol >= C1FlexGrid.Cols.Fixed) AndAlso (Me.Row >= 0) Then
            RaiseEvent DoubleClick(Me, e)
        End If
    End Sub

    Private Sub C1FlexGrid_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles C1FlexGrid.Resize
        ' Setting Dock to None and then back to Bottom forces the footer grid to re-lay itself
        ' against the new size.
        With C1FooterGrid
            .Dock = DockStyle.None
            .Dock = DockStyle.Bottom
        End With
        m_Rows.SetTailRow()

        ExtendCol(False)
    End Sub

    ''' <summary>
    ''' Skipped entirely when the grid stretches its last column itself. With ResetColWidth the
    ''' stored m_Cols widths are copied back to both grids first, so stretching starts from the
    ''' designed widths.
    ''' </summary>
    Private Sub ExtendCol(ByVal ResetColWidth As Boolean)
        If FlexGrid.ExtendLastCol Then Exit Sub

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Integer
        If ResetColWidth Then
            For i = 0 To m_Cols.Count - 1
                FlexGrid.Cols(i + 1).Width = m_Cols(i).Width
                C1FooterGrid.Cols(i + 1).Width = m_Cols(i).Width
            Next i
        End If

        ' Proportional mode scales every visible column by the ratio of the scrollable width to
        ' the visible total, rounded to 3 decimals. Example: widths 100 and 200 (sum 300) in a
        ' 450-wide area give ratio 1.5 and new widths 150 and 300. Columns only grow, because
        ' nothing happens unless the area is wider than the sum. If no column is visible the sum
        ' stays 0, but no division runs.
        If ExtendCols(False) Then
            For i = 0 To m_Cols.Count - 1
                If m_Cols(i).Visible Then j = j + m_Cols(i).Width
            Next i
            With FlexGrid.ScrollableRectangle
                If .Width > j Then
                    For i = 0 To m_Cols.Count - 1
                        If m_Cols(i).Visible Then
                            FlexGrid.Cols(i + 1).Width = m_Cols(i).Width * Math.Round(FlexGrid.ScrollableRectangle.Width / j, 3)
                            C1FooterGrid.Cols(i + 1).Width = FlexGrid.Cols(i + 1).Width
                        End If
                    Next i
                End If
            End With


        ElseIf ExtendColName(False) <> "" Then
            ' A single named column absorbs the slack only when the slack exceeds its own width.
            ' Example: area 500, visible sum 400, column width 80 gives slack 100 > 80, so the new
            ' width is 500 − 400 + 80 = 180. With a slack of 50 the column is left unchanged.
            k = m_Cols.IndexOf(ExtendColName(False), False)
            If (k >= 0) Then
                If m_Cols(k).Visible Then
                    For i = 0 To m_Cols.Count - 1
                        If m_Cols(i).Visible Then n = n + m_Cols(i).Width
                    Next i

                    If (FlexGrid.ScrollableRectangle.Width > n) Then
                        With FlexGrid.ScrollableRectangle
                            If (.Width - n) > m_Cols(k).Width Then
                                FlexGrid.Cols(k + 1).Width = FlexGrid.ScrollableRectangle.Width - n + m_Cols(k).Width
                                C1FooterGrid.Cols(k + 1).Width = FlexGrid.Cols(k + 1).Width
                            End If
                        End With
                    End If
                End If
            End If
        End If

        ' Re-docks the footer again after its column widths may have changed.
        With C1FooterGrid
            .Dock = DockStyle.None
            .Dock = DockStyle.Bottom
        End With
    End Sub

    ''' <summary>
    ''' 該行數是這個EasyGrid的資料行數
    ''' </summary>
    ''' <param name="strFind"></param>
    ''' <param name="rowStart"></param>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Public Function FindRow(ByVal strFind As String, ByVal rowStart As Integer, ByVal col As Integer, _
Optional ByVal caseSensitive As Boolean = False, Optional ByVal fullMatch As Boolean = True, _
Optional ByVal wrap As Boolean = True) As Integer
        ' Nothing is searched as an empty string. rowStart and col are data indexes, shifted to
        ' grid coordinates for C1FlexGrid.FindRow.
        If strFind Is Nothing Then strFind = ""
        Dim result As Integer = C1FlexGrid.FindRow(strFind, rowStart + C1FlexGrid.Rows.Fixed, col + 1, caseSensitive, fullMatch, wrap)
        ' In a numeric column a failed search for "0" is retried with an empty string, so empty
        ' cells count as zero.
        If ((result = -1) AndAlso (m_Cols(col).FieldType = Column.FieldTypeEnum.Numeric) AndAlso (strFind = "0")) Then
            result = C1FlexGrid.FindRow("", rowStart + C1FlexGrid.Rows.Fixed, col + 1, caseSensitive, fullMatch, wrap)
        End If
        ' Hits in the tail rows at the bottom are rejected. Example: Rows.Count 12 and TailRow 1
        ' accept grid rows 1 to 10, and with Rows.Fixed 1 grid row 10 is returned as data row 9.
        ' Every other case returns -1.
        If (result > 0) AndAlso (result < (C1FlexGrid.Rows.Count - m_Rows.TailRow)) Then
            FindRow = result - C1FlexGrid.Rows.Fixed
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Resolves the column name with m_Cols.IndexOf and then uses the index-based search above.
    ''' </summary>
    Public Function FindRow(ByVal strFind As String, ByVal rowStart As Integer, ByVal colName As String, _
Optional ByVal caseSensitive As Boolean = False, Optional ByVal fullMatch As Boolean = True, _
Optional ByVal wrap As Boolean = True) As Integer
        FindRow = FindRow(strFind, rowStart, m_Cols.IndexOf(colName, True), caseSensitive, fullMatch, wrap)
    End Function

    ''' <summary>
    ''' Same as the string overload, but the value goes through CStr, so numbers and dates are
    ''' matched by their string form.
    ''' </summary>
    Public Function FindRow(ByVal strFind As Object, ByVal rowStart As Integer, ByVal col As Integer, _
Optional ByVal caseSensitive As Boolean = False, Optional ByVal fullMatch As Boolean = True, _
Optional ByVal wrap As Boolean = True) As Integer
        If strFind Is Nothing Then strFind = ""
        Dim result As Integer = C1FlexGrid.FindRow(CStr(strFind), rowStart + C1FlexGrid.Rows.Fixed, col + 1, caseSensitive, fullMatch, wrap)
        If ((result = -1) AndAlso (m_Cols(col).FieldType = Column.FieldTypeEnum.Numeric) AndAlso (CStr(strFind) = "0")) Then
            result = C1FlexGrid.FindRow("", rowStart + C1FlexGrid.Rows.Fixed, col + 1, caseSensitive, fullMatch, wrap)
        End If
        If (result > 0) AndAlso (result < (C1FlexGrid.Rows.Count - m_Rows.TailRow)) Then
            FindRow = result - C1FlexGrid.Rows.Fixed
        Else
            Return -1
        End If
    End Function

    Public Function FindRow(ByVal strFind As Object, ByVal rowStart As Integer, ByVal colName As String, _
Optional ByVal caseSensitive As Boolean = False, Optional ByVal fullMatch As Boolean = True, _
Optional ByVal wrap As Boolean = True) As Integer
        ' CStr makes the argument a String, so this call resolves to the string/index overload
        ' rather than recursing into itself.
        FindRow = FindRow(CStr(strFind), rowStart, m_Cols.IndexOf(colName, True), caseSensitive, fullMatch, wrap)
    End Function

    ''' <summary>
    ''' Linear scan from data row rowStart to the end with no wrap. It returns the first row where
    ''' both columns match by Compare, and the second comparison is skipped when the first fails.
    ''' </summary>
    Public Function FindRow(ByVal ColName1 As String, ByVal Value1 As Object, _
ByVal ColName2 As String, ByVal Value2 As Object, _
Optional ByVal rowStart As Integer = 0, _
Optional ByVal caseSensitive As Boolean = False, _
Optional ByVal TrimStr As Boolean = False) As Integer

        Dim col1 As Integer = m_Cols.IndexOf(ColName1, True)
        Dim col2 As Integer = m_Cols.IndexOf(ColName2, True)

        For i As Int32 = rowStart To Rows.Count - 1
            If Compare(i, col1, Value1, caseSensitive, TrimStr) AndAlso _
               Compare(i, col2, Value2, caseSensitive, TrimStr) Then

                Return i

            End If
        Next i

        Return -1

    End Function

    ''' <summary>
    ''' Same scan as the two-column version with a third condition; the first matching row wins, or
    ''' -1.
    ''' </summary>
    Public Function FindRow(ByVal ColName1 As String, ByVal Value1 As Object, _
ByVal ColName2 As String, ByVal Value2 As Object, _
ByVal ColName3 As String, ByVal Value3 As Object, _
Optional ByVal rowStart As Integer = 0, _
Optional ByVal caseSensitive As Boolean = False, _
Optional ByVal TrimStr As Boolean = False) As Integer

        Dim col1 As Integer = m_Cols.IndexOf(ColName1, True)
        Dim col2 As Integer = m_Cols.IndexOf(ColName2, True)
        Dim col3 As Integer = m_Cols.IndexOf(ColName3, True)

        For i As Int32 = rowStart To Rows.Count - 1
            If Compare(i, col1, Value1, caseSensitive, TrimStr) AndAlso _
               Compare(i, col2, Value2, caseSensitive, TrimStr) AndAlso _
               Compare(i, col3, Value3, caseSensitive, TrimStr) Then

                Return i

            End If
        Next i

        Return -1

    End Function

    ''' <summary>
    ''' String columns are compared as text: both sides are trimmed only when TrimStr is set, and
    ''' LCase on both sides gives a case-insensitive match. Other column types use VB's late-bound
    ''' "=" between the stored value and Value.
    ''' </summary>
    Private Function Compare(ByVal r As Integer, ByVal c As Integer, ByVal Value As Object, _
    ByVal caseSensitive As Boolean, ByVal TrimStr As Boolean) As Boolean

        If m_Cols(c).FieldType = Column.FieldTypeEnum.String Then
            Dim tmp As String
            If TrimStr Then
                tmp = Trim(CType(Item(r, c, BufferNameEnum.PrimaryBuffer, True), String))
                Value = Trim(CType(Value, String))
            Else
                tmp = CType(Item(r, c, BufferNameEnum.PrimaryBuffer, True), String)
            End If

            If caseSensitive Then
                Return tmp = Value
            Else
                Return LCase(tmp) = LCase(Value)
            End If
        Else
            Return Item(r, c, BufferNameEnum.PrimaryBuffer, True) = Value
        End If

    End Function

    ''' <summary>
    ''' Four-column form of the same first-match scan; all four comparisons must hold.
    ''' </summary>
    Public Function FindRow(ByVal ColName1 As String, ByVal Value1 As Object, _
                               ByVal ColName2 As String, ByVal Value2 As Object, _
                               ByVal ColName3 As String, ByVal Value3 As Object, _
                               ByVal ColName4 As String, ByVal Value4 As Object, _
                               Optional ByVal rowStart As Integer = 0, _
                          Optional ByVal caseSensitive As Boolean = False, _
                          Optional ByVal TrimStr As Boolean = False) As Integer

        Dim col1 As Integer = m_Cols.IndexOf(ColName1, True)
        Dim col2 As Integer = m_Cols.IndexOf(ColName2, True)
        Dim col3 As Integer = m_Cols.IndexOf(ColName3, True)
        Dim col4 As Integer = m_Cols.IndexOf(ColName4, True)

        For i As Int32 = rowStart To Rows.Count - 1
            If Compare(i, col1, Value1, caseSensitive, TrimStr) AndAlso _
               Compare(i, col2, Value2, caseSensitive, TrimStr) AndAlso _
               Compare(i, col3, Value3, caseSensitive, TrimStr) AndAlso _
               Compare(i, col4, Value4, caseSensitive, TrimStr) Then

                Return i
            End If
        Next i

        Return -1

    End Function

    ''' <summary>
    ''' Entries in cols may be column names or numeric indexes. A name is looked up first, and a
    ''' value that is not a known name but is numeric is used as the index, e.g. {"NAME", 2}.
    ''' strFind(i) pairs with cols(i), so strFind needs at least UBound(cols) + 1 elements.
    ''' </summary>
    Public Function FindRow(ByVal strFind() As Object, ByVal rowStart As Integer, ByVal cols() As Object, _
        Optional ByVal caseSensitive As Boolean = False, Optional ByVal TrimStr As Boolean = False) As Integer
        Dim col As Integer
        Dim i As Integer
        Dim n As Integer
        Dim fldcount As Integer = UBound(cols)
        Dim bFound As Boolean
        ' The inner loop leaves at the first mismatch, so each row costs only as many comparisons
        ' as it takes to fail.
        For n = rowStart To Rows.Count - 1
            bFound = True
            For i = 0 To fldcount
                col = m_Cols.IndexOf(CType(cols(i), String), False)
                If (col = -1) AndAlso IsNumeric(cols(i)) Then col = CInt(cols(i))
                If Not Compare(n, col, strFind(i), caseSensitive, TrimStr) Then
                    bFound = False
                    Exit For
                End If
            Next i
            If bFound Then Return n
        Next n


        Return -1

    End Function

    ''' <summary>
    ''' Builds the SELECT … FROM part of the grid's source SQL by cutting off the WHERE clause and
    ''' any ORDER clause. It then hands that text to the RetrieveRow overload that takes a SQL
    ''' string, together with the key name and value.
    ''' </summary>
    Public Function RetrieveRow(ByVal Row As Integer, _
                ByVal DBKeyName As String, Optional ByVal DBKeyValue As Object = Nothing) As RowCollection.Row

        Dim sqlFrom As String
        Dim p As Integer

        ' The SQL is lowercased so that the binary searches below match "WHERE" and "ORDER" in any
        ' case; GridSourceString is preferred and m_SourceString is used when it is empty.
        sqlFrom = LCase(GridSourceString)
        If sqlFrom = "" Then sqlFrom = LCase(m_SourceString)

        p = ModGrid.FindSQLWhere(sqlFrom)
        ' Keeps only the text before the position that FindSQLWhere returns.
        If p > 0 Then sqlFrom = Microsoft.VisualBasic.Left(sqlFrom, p - 1)

        ' Searches from the end for "order" bounded by a space or line feed, trying four patterns
        ' in turn. Example: "select a from t order by a" yields p at the space before "order", and
        ' Left(p − 1) leaves "select a from t".
        p = InStrRev(sqlFrom, " order ", , CompareMethod.Binary)
        If p = 0 Then
            p = InStrRev(sqlFrom, vbLf & "order ", , CompareMethod.Binary)
            If p = 0 Then
                p = InStrRev(sqlFrom, " order" & vbLf, , CompareMethod.Binary)
                If p = 0 Then
                    p = InStrRev(sqlFrom, vbLf & "order" & vbLf, , CompareMethod.Binary)
                End If
            End If
        End If

        If p > 0 Then sqlFrom = Microsoft.VisualBasic.Left(sqlFrom, p - 1)

        Return RetrieveRow(Row, sqlFrom, DBKeyName, DBKeyValue)

    End Function

End Class
