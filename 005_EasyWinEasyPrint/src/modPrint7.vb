' Prints one page's worth of grid rows into a C1PrintDocument RenderTable, and reports through
' CurRow the row where the next page must start. RenderTableBody works out a default row height
' and the room left on the page. It then copies each visible grid cell, or the footer grid's
' summary rows, into a new table row until the page is full, the fixed line count is reached, or
' the sort-column value changes. Along the way it keeps running sum, avg and count totals for a
' page summary. Column merges are applied through SpanBody, and the page summary is drawn through
' RenderPageSummery.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports Easy.Win.DB
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex.Release_Bill
Imports Easy.Win.EasyUser
Imports C1.C1PrintDocument
Imports C1.Win.C1FlexGrid

Partial Module ModPrint
#Region "Global variate"

#End Region

#Region "Basic Print rutine"

    'Description:打印表格body
    '--------------------------------------------------------
    Public Sub RenderTableBody(ByVal RenderTable As C1.C1PrintDocument.RenderTable, _
                               ByVal Grid As EasyGrid, _
                               ByVal GridInfo As GridInfo, _
                               ByRef CurRow As Integer, _
                               ByVal rows As Integer, _
                               ByVal Top As Integer)

        Dim Info As InfoItem
        Dim i, j As Integer
        Dim k As Integer
        Dim col As Integer
        Dim Buf As String
        Dim CountString As String
        Dim ColInfo As GridColInfo
        Dim RowRemove As Boolean
        Dim RowsInThisPage As Integer
        Dim RowsInThisPartPage As Integer
        Dim RowHeight As Integer
        Dim IDbtTemp As Integer
        Dim SpanArr() As Boolean

        Dim PageHeight As Integer
        Dim PrintHeight As Integer
        Dim HeightBeforeFooter As Integer
        Dim MergeStartCol As Integer
        Dim MergeEndCol As Integer
        Dim BackImageAlign As ImageAlignDef

        'if no rows to print, return
        If rows = 0 Then Return

        ' The grid name forms the key prefix used to look up column print settings in ColInfoList.
        Dim GridName As String
        GridName = Grid.Name
        If GridName = "" Then GridName = Grid.UpdateTableName
        Dim FlexGrid As C1FlexGrid = Grid.FlexGrid
        Dim FooterGrid As C1FlexGrid = Grid.FooterGrid
        Dim SortCol As String = Grid.DB_SelActiveBy
        Dim SortColValue As String = ""
        Dim FirstRow As Integer = CurRow
        Dim Pagefooter As Integer = 0
        Dim FirstRowOfSummery As Integer = -1

        ' Summery is indexed as (flex column, footer row, slot). Slot 0 holds the shown result, 1
        ' the running sum, 2 the avg count, and 3 a flag that the footer is in use.
        Dim Summery(0, 0, 0) As Double
        Dim doCallDoneRenderNewPage As Boolean


        'Set arguments
        ReDim Summery(Grid.FlexGrid.Cols.Count - 1, _
                      Grid.FooterGrid.Rows.Count + 1, _
                      3)
        RowsInThisPage = 0
        RowHeight = 0
        ' Stays True until blank padding rows have been added once, so padding is not repeated on
        ' later passes of the loop.
        doCallDoneRenderNewPage = True
        MergeStartCol = -1
        FirstRowOfSummery = -1


        'The body printing area
        PageHeight = doc.BodyAreaSize.Height + doc.PageHeader.Height - Top
        PrintHeight = PageHeight

        With RenderTable.Body.StyleTableCell
            .WordWrap = GridInfo.BodyWrap
            .TextAlignVert = AlignVertEnum.Center
            .AlignInParentVert = AlignInParentVertEnum.Bottom

            .Font = GridInfo.BodyFont
        End With

        'Set the default row height
        i = RenderTable.Body.Rows.Add()
        RenderTable.Body.Cell(i, 0).RenderText.Text = "　"

        If GridInfo.SpecifyBodyFont Then
            RenderTable.Body.Rows(i).Height = GridInfo.BodyRowHeight
        ElseIf Grid.AutoSizeRowsHeight Then
            ' A grid row at or above the maximum size keeps its on-screen height; otherwise the
            ' printed row auto-sizes but never drops below the grid's minimum.
            If (CurRow + FlexGrid.Rows.Fixed < FlexGrid.Rows.Count) AndAlso FlexGrid.Rows(CurRow + FlexGrid.Rows.Fixed).HeightDisplay >= FlexGrid.Rows.MaxSize Then
                RenderTable.Body.Rows(i).Height = FlexGrid.Rows(CurRow + FlexGrid.Rows.Fixed).HeightDisplay
            Else
                RenderTable.Body.Rows(i).AutoHeight = True
                If RenderTable.Body.Rows(i).Height < FlexGrid.Rows.MinSize Then
                    RenderTable.Body.Rows(i).Height = FlexGrid.Rows.MinSize
                End If
            End If
        Else
            If FlexGrid.Rows.MinSize > 0 Then
                RenderTable.Body.Rows(i).Height = FlexGrid.Rows.MinSize
            Else
                RenderTable.Body.Rows(i).AutoHeight = True
            End If
        End If

        RowHeight = RenderTable.Body.Rows(i).Height
        RenderTable.Body.Rows.RemoveAt(i)

        'Calculate the number of pagefoot summery lines
        If Grid.ShowFooter Then
            ' Only footer rows with a visible height count as summary lines.
            For j = 0 To FooterGrid.Rows.Count - 1
                If FooterGrid.Rows(j).HeightDisplay > 0 Then Pagefooter += 1
            Next
            If Pagefooter > 0 Then
                ' Footer rows follow the data rows. With rows = 12 and two footer lines, CurRow 10
                ' and 11 print footer rows 0 and 1.
                FirstRowOfSummery = rows - Pagefooter
                ' Room for the per-page summary is reserved up front: a 20-unit row and two footer
                ' lines leave PageHeight 40 smaller.
                If GridInfo.PageSummary Then PageHeight = PageHeight - RowHeight * Pagefooter
            End If
        End If

        '整页模式下估算页面可显示的行数
        If GridInfo.SpecifyBodyLines Then
            RowsInThisPage = GridInfo.BodyLines
        End If

        ' Loops until a fixed-line page has all its lines while still in data rows. The Exit While
        ' statements inside end it in the other cases: rows used up, no room, group change, or
        ' overflow.
        While Not ((FirstRowOfSummery < 0 Or CurRow < FirstRowOfSummery) And (RowsInThisPage > 0 AndAlso RowsInThisPartPage = RowsInThisPage))
            ' With a fixed line count, once the data runs out the page is padded with empty rows.
            ' Padding stops as soon as the next row would overflow the page.
            If (RowsInThisPage > 0 AndAlso RowsInThisPartPage < RowsInThisPage) And CurRow >= rows And doCallDoneRenderNewPage Then
                'Blank out rows in the last page footer
                For i = 0 To RowsInThisPage - RowsInThisPartPage - 1
                    doCallDoneRenderNewPage = False
                    j = RenderTable.Body.Rows.Add
                    RenderTable.Body.Rows(j).Height = RowHeight
                    If RenderTable.ActualContentHeight > PageHeight Then
                        RenderTable.Body.Rows.RemoveAt(j)
                        Exit For
                    End If
                Next
            ElseIf FirstRowOfSummery >= 0 AndAlso CurRow = FirstRowOfSummery Then
                'The Footer render
                If RowsInThisPage > 0 Then
                    HeightBeforeFooter = PageHeight - RowHeight * Pagefooter
                Else
                    HeightBeforeFooter = PageHeight
                End If

                'Blank out rows in the last page footer
                doCallDoneRenderNewPage = False
                For i = 0 To RowsInThisPage - RowsInThisPartPage - 1
                    j = RenderTable.Body.Rows.Add
                    RenderTable.Body.Rows(j).Height = RowHeight
                    If RenderTable.ActualContentHeight > HeightBeforeFooter Then
                        RenderTable.Body.Rows.RemoveAt(j)
                        Exit For
                    End If
                Next
            End If

            ' Stops when every row is printed or the page cannot hold even one row.
            If CurRow >= rows OrElse PrintHeight < RowHeight Then Exit While

            'Render body
            k = CurRow + FlexGrid.Rows.Fixed

            ' A hidden grid row is skipped: CurRow moves on but the page line count does not.
            If k >= FlexGrid.Rows.Count OrElse (k < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(k).Visible) Then
                RowRemove = False 'Record the current table height < The render table height
                ' On a page that did not start at row 0, the page summary is drawn just before the
                ' footer rows begin.
                If FirstRow > 0 AndAlso FirstRowOfSummery > 0 AndAlso CurRow = FirstRowOfSummery AndAlso (GridInfo.PageSummary) AndAlso FirstRow <= FirstRowOfSummery Then
                    RenderPageSummery(RenderTable, Grid, GridName, Summery, GridInfo, Pagefooter, RowHeight)
                End If
                '小计单
                If SortCol <> "" AndAlso Grid.Cols.IndexOf(SortCol, True) >= 0 Then
                    If CurRow = FirstRow Then
                        'print page head
                        SortColValue = Grid.Item(FirstRow, SortCol, EasyGrid.BufferNameEnum.PrimaryBuffer, True)

                    ElseIf CurRow < Grid.Rows.Count AndAlso SortColValue <> Grid.Item(CurRow, SortCol, EasyGrid.BufferNameEnum.PrimaryBuffer, True) Then
                        For IDbtTemp = 0 To RowsInThisPage - RowsInThisPartPage - 1
                            doCallDoneRenderNewPage = False
                            i = RenderTable.Body.Rows.Add()
                            RenderTable.Body.Rows(i).Height = RowHeight
                            If RenderTable.ActualContentHeight > PageHeight Then
                                RenderTable.Body.Rows.RemoveAt(i)
                                Exit For
                            End If
                        Next
                        Exit While
                    End If
                End If

                'Render current row
                i = RenderTable.Body.Rows.Add()
                For col = 0 To FlexGrid.Cols.Count - 1
                    If FlexGrid.Cols(col).Visible Then
                        ColInfo = Nothing
                        Try
                            ' Print settings are keyed by grid name and flex column index. A
                            ' failed lookup leaves ColInfo Nothing, and the column is then
                            ' skipped.
                            Info = ColInfoList.Item(GridName & "-" & col.ToString.Trim)
                            ColInfo = CType(Info.Tag, GridColInfo)
                        Catch ex As Exception
                        End Try

                        If IsNothing(ColInfo) OrElse Not ColInfo.ColVisible Then Continue For

                        ' Info.Value = 1 marks a printed column, and Info.Describe gives its
                        ' column index j in the RenderTable.
                        If Info.Value = 1 Then
                            j = Val(Info.Describe)
                            ' SpanArr grows to cover column j and records whether that column
                            ' allows merging, for SpanBody later.
                            If SpanArr Is Nothing OrElse UBound(SpanArr) < j Then ReDim Preserve SpanArr(j)
                            SpanArr(j) = FlexGrid.Cols(col).AllowMerging

                            'write the current cell
                            If FirstRowOfSummery < 0 Or CurRow < FirstRowOfSummery Then
                                ' Grid.Cols is offset by one from FlexGrid columns, so
                                ' Grid.Cols(col - 1) describes flex column col. Image columns
                                ' print the cell image as a background instead of text.
                                If col > 0 AndAlso (Grid.Cols(col - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image OrElse Grid.Cols(col - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image OrElse Grid.Cols(col - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image) Then
                                    If FlexGrid.GetCellImage(k, col) IsNot Nothing Then
                                        RenderTable.Body.Cell(i, j).Style.BackgroundImage = FlexGrid.GetCellImage(k, col)
                                        BackImageAlign = RenderTable.Body.Cell(i, j).Style.BackgroundImageAlign

                                        Dim ImageAlign As C1.Win.C1FlexGrid.ImageAlignEnum
                                        If FlexGrid.GetCellStyle(k, col) IsNot Nothing Then
                                            ImageAlign = FlexGrid.GetCellStyle(k, col).ImageAlign
                                        Else
                                            ImageAlign = FlexGrid.Cols(col).ImageAlign
                                        End If

                                        ' Maps the grid's image alignment onto the print cell.
                                        ' Scale fixes the cell to the row and column size so the
                                        ' image fits that box.
                                        Select Case ImageAlign
                                            Case C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
                                                BackImageAlign.BestFit = True
                                                BackImageAlign.StretchHorz = False
                                                BackImageAlign.StretchVert = False
                                            Case C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
                                                BackImageAlign.BestFit = True
                                                BackImageAlign.StretchHorz = False
                                                BackImageAlign.StretchVert = False
                                                BackImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                                                BackImageAlign.AlignVert = ImageAlignVertEnum.Center
                                            Case C1.Win.C1FlexGrid.ImageAlignEnum.Scale
                                                RenderTable.Body.Cell(i, j).HeightManagement = LengthManagementRuleEnum.Fixed
                                                RenderTable.Body.Cell(i, j).WidthManagement = LengthManagementRuleEnum.Fixed
                                                RenderTable.Body.Cell(i, j).Height = RenderTable.Body.Rows(i).Height
                                                RenderTable.Body.Cell(i, j).Width = RenderTable.Columns(j).Width

                                                BackImageAlign.BestFit = True
                                                BackImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                                                BackImageAlign.AlignVert = ImageAlignVertEnum.Center
                                        End Select
                                    End If

                                    ' A cell in a merged range gets a dot drawn in a transparent
                                    ' color, so it holds text without showing any.
                                    If FlexGrid.GetMergedRange(k, col).IsSingleCell = False Then
                                        With RenderTable.Body.Cell(i, j).RenderText
                                            .Text = "·"
                                            .Style.TextColor = Color.Transparent
                                        End With
                                    End If
                                    GoTo DoneWithCell
                                End If

                                If FlexGrid.Cols(col).DataType Is GetType(Boolean) Then
                                    ' Boolean cells print a check mark when True and nothing when
                                    ' False.
                                    Buf = IIf(FlexGrid.Item(k, col), "√", "")
                                Else
                                    Buf = FlexGrid.GetDataDisplay(k, col)
                                End If

                                ' With cover printing, the first column is blanked unless the
                                ' order column is to be printed.
                                If PrintInfo.CoverPrint And col = 0 And Not PrintInfo.OrderColPrint Then
                                    Buf = ""
                                End If

                                ' Empty text is replaced by a space, so no cell is left with empty
                                ' text.
                                If Buf = "" Then
                                    Buf = " "
                                End If

                                RenderTable.Body.Cell(i, j).RenderText.Text = Buf

                            ElseIf Grid.FooterMerging.MergingStartCol >= 0 AndAlso col = Grid.FooterMerging.MergingStartCol + 1 Then
                                MergeStartCol = j
                                MergeEndCol = MergeStartCol
                                RenderTable.Body.Cell(i, j).RenderText.Text = FooterGrid.GetDataDisplay(CurRow - FirstRowOfSummery, col)
                            ElseIf Grid.FooterMerging.MergingStartCol >= 0 AndAlso col > Grid.FooterMerging.MergingStartCol + 1 AndAlso col <= Grid.FooterMerging.MergingEndCol + 1 Then
                                ' If the start column was not printed, the merge starts at the
                                ' first printed column in the range. MergeEndCol is set one short
                                ' so the increment below gives a span of 1.
                                If MergeStartCol = -1 Then
                                    MergeStartCol = j
                                    MergeEndCol = MergeStartCol - 1
                                    RenderTable.Body.Cell(i, j).RenderText.Text = FooterGrid.GetDataDisplay(CurRow - FirstRowOfSummery, col)
                                End If
                                MergeEndCol = MergeEndCol + 1
                                RenderTable.Body.Cell(i, MergeStartCol).SpanColumns = MergeEndCol - MergeStartCol + 1
                                RenderTable.Body.Cell(i, MergeStartCol).StyleTableCell.TextAlignHorz = GetAlignHorz(Grid.FooterMerging.TextAlign)
                            Else
                                Buf = FooterGrid.GetDataDisplay(CurRow - FirstRowOfSummery, col)

                                If PrintInfo.CoverPrint And col = 0 And Not PrintInfo.OrderColPrint Then
                                    Buf = ""
                                End If

                                If Buf = "" Then
                                    Buf = " "
                                End If

                                RenderTable.Body.Cell(i, j).RenderText.Text = Buf
                            End If
DoneWithCell:
                            'render the font
                            If Not IsNothing(ColInfo.ColFont) Then
                                RenderTable.Body.Cell(i, j).RenderText.Style.Font = ColInfo.ColFont
                            End If

                            If PrintInfo.ColorPrint Then
                                RenderTable.Body.Cell(i, j).RenderText.Style.TextColor = ColInfo.ColForeColor
                                RenderTable.Body.Cell(i, j).StyleTableCell.BackColor = ColInfo.ColBackColor
                            End If
                        End If
                    End If
                Next

                ' Row height follows the same rules as the measured default, except that an
                ' auto-sized row is never shorter than RowHeight.
                If GridInfo.SpecifyBodyFont Then
                    RenderTable.Body.Rows(i).Height = GridInfo.BodyRowHeight
                ElseIf Grid.AutoSizeRowsHeight AndAlso CurRow < rows Then
                    If (CurRow + FlexGrid.Rows.Fixed < FlexGrid.Rows.Count) AndAlso FlexGrid.Rows(CurRow + FlexGrid.Rows.Fixed).HeightDisplay >= FlexGrid.Rows.MaxSize Then
                        RenderTable.Body.Rows(i).Height = FlexGrid.Rows(CurRow + FlexGrid.Rows.Fixed).HeightDisplay
                    Else
                        RenderTable.Body.Rows(i).AutoHeight = True
                        If RenderTable.Body.Rows(i).Height < FlexGrid.Rows.MinSize Then
                            RenderTable.Body.Rows(i).Height = FlexGrid.Rows.MinSize
                        End If
                    End If
                Else

                    RenderTable.Body.Rows(i).AutoHeight = True
                    If RenderTable.Body.Rows(i).Height < RowHeight Then
                        RenderTable.Body.Rows(i).Height = RowHeight
                    End If
                End If

                ' On overflow, merges are applied first and the height is checked again. Only if
                ' the row still does not fit is it dropped.
                If RenderTable.ActualContentHeight > PageHeight Then
                    If FlexGrid.AllowMerging = AllowMergingEnum.RestrictRows Or FlexGrid.AllowMerging = AllowMergingEnum.Free Then
                        SpanBody(RenderTable, SpanArr, 0, 0, 0, 0)
                    ElseIf FlexGrid.AllowMerging = AllowMergingEnum.Custom Then
                        SpanBody(RenderTable, Grid, CurRow - RowsInThisPartPage, RowHeight)
                    End If

                    'If current render rows have reach this print page, then set reach this print page flag to true
                    If RenderTable.ActualContentHeight > PageHeight Then

                        ' On a first page with page summary, a footer row that still fits in the
                        ' full PrintHeight is kept, since that page's reserved summary space can
                        ' take it.
                        If FirstRow = 0 AndAlso Grid.ShowFooter AndAlso GridInfo.PageSummary Then
                            If Not (CurRow >= FirstRowOfSummery And RenderTable.ActualContentHeight < PrintHeight) Then
                                RowRemove = True
                            End If
                        Else
                            RowRemove = True
                        End If
                    End If
                End If

                ' The dropped row is not counted, so the caller's next page starts again at this
                ' CurRow.
                If RowRemove Then
                    RenderTable.Body.Rows.RemoveAt(i)
                    Exit While
                End If

                ' Data rows add to the Footer1 and Footer2 totals of each visible column. For avg,
                ' values 10 and 20 give sum 30, count 2 and result 15; Val gives 0 for text that
                ' is not a number.
                For col = 0 To FlexGrid.Cols.Count - 1
                    If col > 0 AndAlso FlexGrid.Cols(col).Visible AndAlso Trim(Grid.Cols(col - 1).Footer1) <> "" Then
                        If (FirstRowOfSummery < 0 Or CurRow < FirstRowOfSummery) Then
                            Summery(col, 0, 3) = 1
                            CountString = Trim(Grid.Cols(col - 1).Footer1).ToLower
                            If CountString = "sum" OrElse CountString = "sum()" Then
                                Summery(col, 0, 1) = Summery(col, 0, 1) + Val(FlexGrid.GetData(k, col))
                                Summery(col, 0, 0) = Summery(col, 0, 1)
                            ElseIf CountString = "avg" OrElse CountString = "avg()" Then
                                Summery(col, 0, 1) = Summery(col, 0, 1) + Val(FlexGrid.GetData(k, col))
                                Summery(col, 0, 2) = Summery(col, 0, 2) + 1

                                If Summery(col, 0, 2) = 0 Then
                                    Summery(col, 0, 0) = 0
                                Else
                                    Summery(col, 0, 0) = Summery(col, 0, 1) / Summery(col, 0, 2)
                                End If
                            ElseIf CountString = "count" OrElse CountString = "count()" Then
                                ' Count adds one per printed row, whatever the cell holds.
                                Summery(col, 0, 0) = Summery(col, 0, 0) + 1
                            End If
                        End If
                    End If
                    If col > 0 AndAlso FlexGrid.Cols(col).Visible AndAlso Trim(Grid.Cols(col - 1).Footer2) <> "" Then
                        If (FirstRowOfSummery < 0 Or CurRow < FirstRowOfSummery) Then
                            Summery(col, 1, 3) = 1
                            CountString = Trim(Grid.Cols(col - 1).Footer2).ToLower
                            If CountString = "sum" OrElse CountString = "sum()" Then
                                Summery(col, 1, 1) = Summery(col, 1, 1) + Val(FlexGrid.GetData(k, col))
                                Summery(col, 1, 0) = Summery(col, 1, 1)
                            ElseIf CountString = "avg" OrElse CountString = "avg()" Then
                                Summery(col, 1, 1) = Summery(col, 1, 1) + Val(FlexGrid.GetData(k, col))
                                Summery(col, 1, 2) = Summery(col, 1, 2) + 1
                                If Summery(col, 1, 2) = 0 Then
                                    Summery(col, 1, 0) = 0
                                Else
                                    Summery(col, 1, 0) = Summery(col, 1, 1) / Summery(col, 1, 2)
                                End If
                            ElseIf CountString = "count" OrElse CountString = "count()" Then
                                Summery(col, 1, 0) = Summery(col, 1, 0) + 1
                            End If
                        End If
                    End If
                Next col
                ' CurRow only moves on after the row has been kept and its totals added.
                CurRow = CurRow + 1
                RowsInThisPartPage = RowsInThisPartPage + 1
            Else
                CurRow = CurRow + 1
            End If

        End While

        ' After an overflow the spans were already applied before the row was removed, so they are
        ' applied here only when the loop ended another way.
        If Not RowRemove Then

            If FlexGrid.AllowMerging = AllowMergingEnum.RestrictRows Or FlexGrid.AllowMerging = AllowMergingEnum.Free Then
                SpanBody(RenderTable, SpanArr, 0, 0, 0, 0)
            ElseIf FlexGrid.AllowMerging = AllowMergingEnum.Custom Then
                SpanBody(RenderTable, Grid, CurRow - RowsInThisPartPage, RowHeight)
            End If
        End If
        SpanArr = Nothing

        'Render the pagefooter Summery
        If GridInfo.PageSummary And (FirstRowOfSummery = 0 Or CurRow < FirstRowOfSummery) Then
            If Not (FirstRow = 0 And CurRow = rows - 1) Then
                RenderPageSummery(RenderTable, Grid, GridName, Summery, GridInfo, Pagefooter, RowHeight)
            End If
        End If

    End Sub


#End Region
End Module
