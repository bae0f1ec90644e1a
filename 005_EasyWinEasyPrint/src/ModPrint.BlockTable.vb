' Turns an EasyGrid (its C1FlexGrid plus an optional footer grid) into a C1PrintDocument
' RenderTable for block-style printing, then merges repeated header text into spanned cells.
' GenerateTable_Block creates every header, body and footer row first, then adds and fills
' columns, and finally calls SpanCell, which uses GetSameDataRows and GetSameDataCols and must set
' row spans before column spans. The two SpanBody overloads merge body cells afterwards: one joins
' equal neighbouring text in flagged columns, the other widens and bolds the label of grid node
' rows. The shared doc and C1Report objects decide what the GenerateDocument handler regenerates
' and what SaveDefaultProj stores.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Exception
Imports C1.C1Report
Imports System.Drawing.Printing

Imports Easy.Win.EasyExcel
Imports C1.C1Excel

Imports Easy.Win.EasyGrid
Imports Easy.Win.Input
Imports C1.Win.C1FlexGrid
Partial Module ModPrint
    ''' <summary>
    ''' Row structure is built before any column exists, so the later Cell(row, c) calls address
    ''' rows that already exist; render column c is the count of grid columns kept so far, while col
    ''' stays the grid index used to read text.
    ''' </summary>
    Public Function GenerateTable_Block(ByVal Grid As EasyGrid) As C1.C1PrintDocument.RenderTable
        Dim RenderTable As New C1.C1PrintDocument.RenderTable(doc)
        Dim r, c As Integer, AlignHorz As C1.C1PrintDocument.AlignHorzEnum
        Dim Grid_FlexGrid As C1FlexGrid = Grid.FlexGrid
        With Grid_FlexGrid
            '生成表头(生成表头行)
            For r = 0 To .Rows.Fixed - 1
                c = RenderTable.Header.Rows.Add
                ' Each printed row takes the grid's displayed height plus one unit and may still
                ' grow, because AutoHeight lets long text wrap taller.
                RenderTable.Header.Rows(c).Height = (.Rows(r).HeightDisplay) + 1
                RenderTable.Header.Rows(c).AutoHeight = True
            Next

            '修改，打印栈号为2个GRID，表头内容出错。
            RenderTable.StyleTableCell.Font = .Styles.Fixed.Font

            '生成数据行
            For r = .Rows.Fixed To .Rows.Count - 1 - Grid.Rows.TailRow
                ' Body rows run from the first non-fixed row up to Count - 1 - TailRow, so the
                ' last TailRow grid rows are left out; with 1 fixed row, 10 rows and TailRow 2
                ' that is grid rows 1 to 7.
                c = RenderTable.Body.Rows.Add
                RenderTable.Body.Rows(c).Height = (.Rows(r).HeightDisplay) + 1
                RenderTable.Body.Rows(c).AutoHeight = True
            Next
            RenderTable.Body.StyleTableCell.Font = .Styles.Normal.Font
            If Grid.ShowFooter Then '生成表格Footer
                For r = 0 To Grid.FooterGrid.Rows.Count - 1
                    If Grid.FooterGrid.Rows(r).Visible Then
                        ' Only visible footer rows get a render row, so render footer indexes can
                        ' be smaller than footer grid indexes.
                        c = RenderTable.Footer.Rows.Add
                        RenderTable.Footer.Rows(c).Height = (Grid.FooterGrid.Rows(r).HeightDisplay) + 1
                        RenderTable.Footer.Rows(c).AutoHeight = True
                    End If
                Next
                RenderTable.Footer.StyleTableCell.Font = Grid.FooterGrid.Styles.Normal.Font
            End If
            '生成表格列
            For col As Integer = 0 To .Cols.Count - 1
                ' '生成表头(表头单元格)

                If (col = 0 AndAlso .Cols(col).Visible) Or (col > 0 AndAlso Grid.Cols(col - 1).DB_Visible > 0) Then
                    ' Column 0 is kept by its own Visible flag, while every later grid column col
                    ' is kept by DB_Visible of Grid.Cols(col - 1); the index offset of one is how
                    ' the code maps the two collections.
                    c = RenderTable.Columns.Add
                    RenderTable.Columns(c).Width = (.Cols(col).WidthDisplay)
                    ' AlignHorz is not reset per column, so a fixed alignment outside these three
                    ' values keeps the previous kept column's header alignment.
                    Select Case .Cols(col).TextAlignFixed
                        Case TextAlignEnum.LeftCenter
                            AlignHorz = C1.C1PrintDocument.AlignHorzEnum.Left
                        Case TextAlignEnum.RightCenter
                            AlignHorz = C1.C1PrintDocument.AlignHorzEnum.Right
                        Case TextAlignEnum.CenterCenter
                            AlignHorz = C1.C1PrintDocument.AlignHorzEnum.Center
                    End Select
                    '填充表头
                    For row As Integer = 0 To .Rows.Fixed - 1
                        RenderTable.Header.Cell(row, c).RenderText.Text = .GetDataDisplay(row, col)
                        RenderTable.Header.Cell(row, c).StyleTableCell.TextAlignHorz = AlignHorz
                    Next
                    '水平对齐方式
                    Select Case .Cols(col).TextAlign
                        Case TextAlignEnum.LeftCenter
                            RenderTable.Columns(c).StyleTableCell.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Left
                        Case TextAlignEnum.RightCenter
                            RenderTable.Columns(c).StyleTableCell.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Right
                        Case TextAlignEnum.CenterCenter
                            RenderTable.Columns(c).StyleTableCell.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Center
                    End Select

                    'Fill Body
                    For row As Integer = .Rows.Fixed To .Rows.Count - 1 - Grid.Rows.TailRow
                        ' Body render row is the grid row minus Rows.Fixed, e.g. grid row 3 with 1
                        ' fixed row goes to body row 2.
                        RenderTable.Body.Cell(row - .Rows.Fixed, c).RenderText.Text = .GetDataDisplay(row, col)
                    Next
                    '填充 Footer
                    If Grid.ShowFooter Then
                        '填充表格Footer
                        Dim footerRow As Integer = 0
                        ' footerRow advances only on visible rows, matching the render rows
                        ' created earlier when the footer rows were added.
                        For row As Integer = 0 To Grid.FooterGrid.Rows.Count - 1
                            If Grid.FooterGrid.Rows(row).Visible Then
                                RenderTable.Footer.Cell(footerRow, c).RenderText.Text = Grid.FooterGrid.GetDataDisplay(row, col)
                                footerRow += 1
                            End If
                        Next
                    End If
                End If
            Next
            ' When column 0 is shown it is merged on its own, so its header text is never joined
            ' horizontally with the columns after it.
            If .Cols(0).Visible Then
                SpanCell(RenderTable.Header, 0, 0)  'merge the first col for header
                SpanCell(RenderTable.Header, 1, RenderTable.Columns.Count - 1) 'Merge from second col to the last col
            Else
                SpanCell(RenderTable.Header, 0, RenderTable.Columns.Count - 1)
            End If

            '填充 Header
            RenderTable.Header.Reprint = True
            ' Reprint makes the header repeat on each printed page.
            RenderTable.Header.StyleTableCell.BackColor = .Styles.Fixed.BackColor
        End With
        Return RenderTable
    End Function
    ''' <summary>
    ''' Takes the area as Object, so Rows and Cell are late-bound and any header, body or footer
    ''' area works. Row spans must be set first: GetSameDataCols stops at any cell whose SpanRows is
    ''' not 1, which keeps a vertically merged cell from also being joined sideways.
    ''' </summary>
    Private Sub SpanCell(ByVal RenderTableArea As Object, ByVal StartCol As Integer, ByVal EndCol As Integer)
        Dim j, i As Integer
        For j = StartCol To EndCol
            For i = 0 To RenderTableArea.Rows.Count - 1
                ' Span counts downward from row i, so a cell inside a run also gets a span; e.g.
                ' "Name" in rows 0 and 1 gives row 0 SpanRows 2 and row 1 SpanRows 1.
                RenderTableArea.Cell(i, j).SpanRows = GetSameDataRows(RenderTableArea, i, j)
            Next
        Next
        For i = 0 To RenderTableArea.Rows.Count - 1
            For j = StartCol To EndCol
                ' E.g. row 0 holding "Qty","Qty","Qty" in columns 1 to 3 with SpanRows 1 gives
                ' column 1 SpanColumns 3, column 2 gets 2 and column 3 gets 1.
                RenderTableArea.Cell(i, j).SpanColumns = GetSameDataCols(RenderTableArea, i, j, EndCol)
            Next
        Next
    End Sub


    ''' <summary>
    ''' Merges body cells with equal text, first across each row and then down each column, only in
    ''' columns whose RenderTableColMerging flag is True. A zero r2 or c2 means the last body row or
    ''' column, so a range ending at index 0 cannot be asked for.
    ''' </summary>
    Private Sub SpanBody(ByVal RenderTable As C1.C1PrintDocument.RenderTable, ByVal RenderTableColMerging As Boolean(), Optional ByVal r1 As Integer = 0, Optional ByVal c1 As Integer = 0, Optional ByVal r2 As Integer = 0, Optional ByVal c2 As Integer = 0)
        Dim r, a, b As Integer, s As String, start_a, count_a As Integer
        With RenderTable
            If (r1 = 0) Or (IsNothing(r1)) Then
                r1 = 0
            End If
            If (c1 = 0) Or (IsNothing(c1)) Then
                c1 = 0
            End If
            If (r2 = 0) Or (IsNothing(r2)) Then
                r2 = .Body.Rows.Count - 1
            End If
            If (c2 = 0) Or (IsNothing(c2)) Then
                c2 = .Columns.Count - 1
            End If
            '水平
            For a = r1 To r2
                For b = c1 To c2
                    If RenderTableColMerging(b) Then
                        s = .Body.Cell(a, b).RenderText.Text
                        start_a = -1
                        count_a = 1
                        For r = b + 1 To c2  'let the first col
                            ' A run grows only while the next flagged cell is non-blank, equals s,
                            ' and s is neither empty nor "."; start_a is the cell before the first
                            ' match.
                            If RenderTableColMerging(r) AndAlso (Trim(.Body.Cell(a, r).RenderText.Text)) <> "" AndAlso (.Body.Cell(a, r).RenderText.Text = s) AndAlso s <> "" AndAlso s <> "." Then
                                If start_a = -1 Then
                                    start_a = r - 1
                                End If
                                count_a += 1
                            Else
                                If count_a > 1 Then
                                    ' On a break the finished run is written to its first cell and
                                    ' s restarts from the breaking cell, so "A","A","B","B" gives
                                    ' spans of 2 at both the first and third positions.
                                    .Body.Cell(a, start_a).SpanColumns = count_a
                                    count_a = 1
                                    start_a = -1
                                End If
                                s = .Body.Cell(a, r).RenderText.Text
                            End If
                        Next
                        ' Closes a run that reaches c2, since no breaking cell followed it.
                        If (count_a > 1) Then
                            .Body.Cell(a, start_a).SpanColumns = count_a
                            count_a = 1
                            start_a = -1
                        End If
                    End If
                Next
            Next
            '同列单元格上下相邻且相同内容合并
            For b = c1 To c2
                If (RenderTableColMerging(b)) Then
                    s = .Body.Cell(r1, b).RenderText.Text
                    start_a = -1
                    count_a = 1
                    For a = r1 + 1 To r2  'let the first col
                        ' Same rule vertically: e.g. rows "X","X","Y" match at r1+1 (start_a = r1,
                        ' count 2), then "Y" breaks and row r1 gets SpanRows 2.
                        If (Trim(.Body.Cell(a, b).RenderText.Text) <> "") AndAlso (.Body.Cell(a, b).RenderText.Text = s) AndAlso s <> "" AndAlso s <> "." Then
                            If start_a = -1 Then
                                start_a = a - 1
                            End If
                            count_a += 1
                        Else
                            If (count_a > 1) Then
                                .Body.Cell(start_a, b).SpanRows = count_a
                                count_a = 1
                                start_a = -1
                            End If
                            s = .Body.Cell(a, b).RenderText.Text
                        End If
                    Next
                    If (count_a > 1) Then
                        .Body.Cell(start_a, b).SpanRows = count_a
                        count_a = 1
                        start_a = -1
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Body row r maps to grid row StartRow + r + Rows.Fixed, e.g. StartRow 40 with 1 fixed row
    ''' puts body row 0 at grid row 41; the loop stops once that index passes the grid's last row.
    ''' </summary>
    Private Sub SpanBody(ByVal RenderTable As C1.C1PrintDocument.RenderTable, ByVal Grid As EasyGrid, ByVal StartRow As Integer, ByVal RowHeight As Single)
        Dim c As Integer
        Dim Grid_FlexGrid As C1FlexGrid = Grid.FlexGrid
        With Grid_FlexGrid
            Dim StartRow_Render As Integer, EndCol_Render As Integer '渲染的起始行,尾列
            StartRow_Render = RenderTable.Body.Rows.Count - 1
            EndCol_Render = RenderTable.Columns.Count - 1
            Dim _count As Integer, StartCol As Integer, StartValue As String
            With RenderTable
                For r As Integer = 0 To StartRow_Render
                    If (StartRow + r + Grid_FlexGrid.Rows.Fixed > Grid_FlexGrid.Rows.Count - 1) Then
                        Return
                    End If
                    '节点行
                    If Grid_FlexGrid.Rows(StartRow + r + Grid_FlexGrid.Rows.Fixed).IsNode Then
                        StartValue = ""
                        '取出起始值
                        For c = 0 To EndCol_Render
                            ' The label is the first non-blank cell whose right neighbour is
                            ' blank; _count starts at 2 to cover that cell and the blank one.
                            If Trim(RenderTable.Body.Cell(r, c).RenderText.Text) <> "" AndAlso Trim(.Body.Cell(r, c + 1).RenderText.Text) = "" Then
                                StartValue = Trim(.Body.Cell(r, c).RenderText.Text)
                                StartCol = c
                                _count = 2
                                Exit For
                            End If
                        Next c
                        If StartValue <> "" Then
                            '计算合并列
                            For c = StartCol + 2 To EndCol_Render
                                ' The span extends over following blank cells and stops at the
                                ' next non-blank one, e.g. label in column 1 with columns 2 to 4
                                ' blank and 5 filled gives SpanColumns 4.
                                If Trim(.Body.Cell(r, c).RenderText.Text) <> "" Then
                                    Exit For
                                Else
                                    _count += 1
                                End If
                            Next c
                            .Body.Cell(r, StartCol).SpanColumns = _count
                            'left + bold
                            .Body.Cell(r, StartCol).StyleTableCell.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Left
                            .Body.Cell(r, StartCol).RenderText.Style.Font = New Font(.Body.StyleTableCell.Font, FontStyle.Bold)
                        End If
                        ' Node rows are raised to at least RowHeight but never shrunk.
                        If .Body.Rows(r).Height < RowHeight Then
                            .Body.Rows(r).Height = RowHeight
                        End If
                    End If
                Next
            End With
        End With
    End Sub
    ''' <summary>
    ''' Counts cells from StartCol rightward up to EndCol with the same text and SpanRows 1,
    ''' stopping at the first mismatch; blank text or a first cell already spanning rows yields 1.
    ''' </summary>
    Private Function GetSameDataCols(ByVal RenderTableArea As Object, ByVal Row As Integer, ByVal StartCol As Integer, ByVal EndCol As Integer) As Integer
        Dim compareText As String = RenderTableArea.Cell(Row, StartCol).RenderText.Text
        Dim counter As Integer
        If compareText = "" Then
            Return 1
        End If
        Dim j As Integer
        For j = StartCol To EndCol
            If RenderTableArea.Cell(Row, j).SpanRows = 1 Then
                If RenderTableArea.Cell(Row, j).RenderText.Text = compareText Then
                    counter += 1
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next
        Return Math.Max(counter, 1)
    End Function

    ''' <summary>
    ''' Counts consecutive cells downward from Row with identical text, including the cell itself,
    ''' so any non-blank cell gives at least 1; blank text returns 1 so empty cells are never
    ''' merged.
    ''' </summary>
    Private Function GetSameDataRows(ByVal RenderTableArea As Object, ByVal Row As Integer, ByVal Col As Integer) As Integer
        Dim compareText As String = RenderTableArea.Cell(Row, Col).RenderText.Text
        Dim i As Integer
        Dim counter As Integer
        If compareText = "" Then
            Return 1
        End If
        For i = Row To RenderTableArea.Rows.Count - 1
            If RenderTableArea.Cell(i, Col).RenderText.Text = compareText Then
                counter += 1
            Else
                Exit For
            End If
        Next
        Return counter
    End Function

    ''' <summary>
    ''' Regenerates content from PrintObject when the document asks for it, but only while a
    ''' C1Report is set.
    ''' </summary>
    Public Sub Doc_GenerateDocument(ByVal sender As C1.C1PrintDocument.C1PrintDocument, ByVal e As C1.C1PrintDocument.GenerateEventArgs) Handles doc.GenerateDocument
        If Not IsNothing(C1Report) Then
            Call GenerateDocument(PrintObject, 0, 0, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Stores the current layout under the scheme name "默认方案" in the local SQLite configuration
    ''' store, preferring C1Report when one exists and using doc otherwise; nothing is saved if the
    ''' connection cannot be obtained.
    ''' </summary>
    Public Function SaveDefaultProj()
        Dim dbsort As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(dbsort) Then
            If IsNothing(C1Report) Then
                SaveProj(doc, dbsort, "默认方案")
            Else
                SaveProj(C1Report, dbsort, "默认方案")
            End If
        End If
        ' The connection is disposed whether or not the save ran.
        dbsort.Dispose()
        dbsort = Nothing
    End Function
End Module
