' Fills the body of a C1 print RenderTable with the rows of an EasyGrid that fit in the space left
' on the page, reading cell text, check marks and images from its FlexGrid and footer rows from
' its FooterGrid. The caller passes the first grid row to print in CurRow and gets back, through
' the same ByRef argument, the row to continue from. Each printed column's target index, font and
' colours come from ColInfoList entries keyed by table name and FlexGrid column index. Merging is
' handed to SpanBody after each row and once more at the end. When PrintAutoHeight is off, the
' table is padded with invisible rows and then scaled so it fills a fixed height.
Imports Easy.Util
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports System.Drawing.Printing
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Partial Module ModPrint

#Region "Print"
    ''' <summary>
    ''' 打印表格(包括本地库，和中央库)
    ''' </summary>
    Public Sub RenderTableBodyFixed(ByVal RenderTable As RenderTable, ByVal Grid As EasyGrid, ByVal GridInfo As GridInfo, ByRef CurRow As Integer, ByVal rows As Integer, ByVal Top As Integer)
        Dim i As Integer, j As Integer, k As Integer
        Dim TableName As String = Grid.Name
        Dim info As InfoItem = Nothing
        Dim Ginfo As GridColInfo = Nothing
        Dim rowheight, ColCount, Ri As Integer
        Dim maxheight, EndTable As Integer
        Dim needcol As Boolean
        Dim Tmp As String
        Dim FooterRow As Integer
        Dim div As Single
        Dim isfirstrow As Boolean
        Dim FooterRowCount As Integer
        Dim Dstar() As Boolean
        Dim drowHeight As Integer
        Dim strRows As Integer
        Dim starItemRow As Integer
        Dim spanBeg, spanend As Integer
        ' The table name is the prefix of the ColInfoList keys, so a grid without a Name is looked
        ' up under its update table name.
        If TableName = "" Then
            TableName = Grid.UpdateTableName
        End If
        ' The starting row is kept because a start of zero is the only case in which overflowing
        ' data rows are dropped while footer rows are still added on this page.
        starItemRow = CurRow
        strRows = 0
        rowheight = 0
        isfirstrow = True
        spanBeg = -1
        FooterRow = -1
        ' Usable height is the smaller of the grid height and the body area plus page header minus
        ' Top; for example, a body of 900, a header of 60 and Top 200 give 760, so a grid height
        ' of 500 wins.
        maxheight = Grid.Height
        If doc.BodyAreaSize.Height + doc.PageHeader.Height - Top < maxheight Then
            maxheight = doc.BodyAreaSize.Height + doc.PageHeader.Height - Top
        End If
        ' EndTable keeps the full usable height for the one-row check and the final scaling, while
        ' maxheight is later reduced to reserve room for footer rows.
        EndTable = maxheight
        ' 设置RenderTable的表头和表体的默认风格
        With RenderTable.Body.StyleTableCell
            .WordWrap = GridInfo.BodyWrap
            .TextAlignVert = AlignVertEnum.Center
            .AlignInParentVert = AlignInParentVertEnum.Center
            .Font = GridInfo.BodyFont
        End With
        ' 增加一行，用以计算renderTable的单元格上下的默认边距frarmentPadding
        i = RenderTable.Body.Rows.Add()
        RenderTable.Body.Cell(i, 0).RenderText.Text = "　"
        If GridInfo.SpecifyBodyFont Then
            RenderTable.Body.Rows(i).Height = GridInfo.BodyRowHeight
        Else
            ' 计算renderTable的单元格上下的默认边距frarmentPadding
            If Grid.AutoSizeRowsHeight Then
                ' The grid row index is offset by the fixed header rows; the displayed height is
                ' copied only when it has reached MaxSize, otherwise the row sizes itself with
                ' MinSize as a floor.
                If CurRow + Grid.FlexGrid.Rows.Fixed < Grid.FlexGrid.Rows.Count AndAlso Grid.FlexGrid.Rows(CurRow + Grid.FlexGrid.Rows.Fixed).HeightDisplay >= Grid.FlexGrid.Rows.MaxSize Then
                    RenderTable.Body.Rows(i).Height = Grid.FlexGrid.Rows(CurRow + Grid.FlexGrid.Rows.Fixed).HeightDisplay
                Else
                    RenderTable.Body.Rows(i).AutoHeight = True
                    If RenderTable.Body.Rows(i).Height < Grid.FlexGrid.Rows.MinSize Then
                        RenderTable.Body.Rows(i).Height = Grid.FlexGrid.Rows.MinSize
                    End If
                End If
            Else
                If Grid.FlexGrid.Rows.MinSize > 0 Then
                    RenderTable.Body.Rows(i).Height = Grid.FlexGrid.Rows.MinSize
                Else
                    RenderTable.Body.Cell(i, 0).RenderText.Text = "　"
                    RenderTable.Body.Rows(i).AutoHeight = True
                End If
            End If
        End If
        rowheight = RenderTable.Body.Rows(i).Height
        RenderTable.Body.Rows.RemoveAt(i)
        '合计行
        FooterRowCount = 0
        If Grid.ShowFooter Then
            For Foori As Integer = 0 To Grid.FooterGrid.Rows.Count - 1 Step 1
                ' Footer rows with zero displayed height are hidden and are not counted.
                If Grid.FooterGrid.Rows(Foori).HeightDisplay > 0 Then
                    FooterRowCount = FooterRowCount + 1
                End If
            Next
            If FooterRowCount > 0 Then
                ' Footer rows are the last rows of the range, so with rows = 20 and two visible
                ' footer rows they start at CurRow 18, and with rowheight 18 the data limit drops
                ' by 36.
                FooterRow = rows - FooterRowCount
                maxheight = maxheight - rowheight * FooterRowCount
            End If
        End If
        Do
            ' Once all rows are consumed on a short table, blank rows of rowheight are added until
            ' the height limit is reached; isfirstrow ensures this padding happens once.
            If CurRow >= rows And RenderTable.ActualContentHeight < maxheight And isfirstrow = True Then
                If Grid.PrintAutoHeight = False Then
                    Do While RenderTable.ActualContentHeight < maxheight
                        isfirstrow = False
                        k = RenderTable.Body.Rows.Add()
                        ' Padding rows are made invisible by giving their text the cell's back
                        ' colour.
                        RenderTable.Body.Cell(k, 0).RenderText.Style.TextColor = RenderTable.Body.Cell(k, 0).RenderText.Style.BackColor
                        RenderTable.Body.Rows(k).Height = rowheight
                        ' The row that pushes the table past the limit is taken out again, so
                        ' padding never overflows.
                        If RenderTable.ActualContentHeight > maxheight Then
                            RenderTable.Body.Rows.RemoveAt(k)
                            Exit Do
                        End If
                    Loop
                End If
            ElseIf FooterRow >= 0 AndAlso CurRow = FooterRow AndAlso Grid.PrintAutoHeight = False Then
                Do While RenderTable.ActualContentHeight < maxheight
                    isfirstrow = False
                    k = RenderTable.Body.Rows.Add()
                    RenderTable.Body.Cell(k, 0).RenderText.Style.TextColor = RenderTable.Body.Cell(k, 0).RenderText.Style.BackColor
                    RenderTable.Body.Rows(k).Height = rowheight
                    If RenderTable.ActualContentHeight > maxheight Then
                        RenderTable.Body.Rows.RemoveAt(k)
                        Exit Do
                    End If
                Loop
            End If
            ' The loop ends when every row is placed or when the usable height cannot hold even
            ' one default row.
            If Not (CurRow < rows And EndTable >= rowheight) Then
                Exit Do
            End If
            needcol = False
            '取得行坐标
            Ri = CurRow + Grid.FlexGrid.Rows.Fixed
            '向client添加一行
            k = RenderTable.Body.Rows.Add()
            '向数据行添加数据 
            For j = 0 To Grid.FlexGrid.Cols.Count - 1
                If Grid.FlexGrid.Cols(j).Visible Then
                    Ginfo = Nothing
                    Try
                        ' A missing key throws, and the empty Catch leaves Ginfo as Nothing so
                        ' that column is skipped for this row.
                        info = ColInfoList.Item(TableName & "-" & j.ToString.Trim)
                        Ginfo = info.Tag
                    Catch ex As Exception

                    End Try
                    If Not IsNothing(Ginfo) Then
                        '取得客户端的列号
                        If Ginfo.ColVisible = True AndAlso info.Value = 1 Then
                            ColCount = Val(info.Describe)
                            ' Dstar grows to the highest target column seen and records each
                            ' column's AllowMerging flag for SpanBody.
                            If Dstar Is Nothing OrElse UBound(Dstar) < ColCount Then ReDim Preserve Dstar(ColCount)
                            Dstar(ColCount) = Grid.FlexGrid.Cols(j).AllowMerging
                            ' A missing footer (FooterRow = -1) or a row before FooterRow is a
                            ' data row; the rest are footer rows.
                            If FooterRow < 0 Or CurRow < FooterRow Then
                                If j > 0 Then
                                    ' The field type tested is the one of Grid.Cols at j - 1, so
                                    ' the first FlexGrid column is never treated as an image.
                                    If Grid.Cols(j - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image OrElse _
                                        Grid.Cols(j - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image OrElse _
                                        Grid.Cols(j - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image Then
                                        If Grid.FlexGrid.GetCellImage(Ri, j) IsNot Nothing Then
                                            RenderTable.Body.Cell(k, ColCount).Style.BackgroundImage = Grid.FlexGrid.GetCellImage(Ri, j)
                                            With RenderTable.Body.Cell(k, ColCount).Style.BackgroundImageAlign
                                                Select Case Grid.FlexGrid.Cols(j).ImageAlign
                                                    Case ImageAlignEnum.LeftTop
                                                        .BestFit = True
                                                        .StretchHorz = False '是否横向拉伸
                                                        .StretchVert = False '是否纵向拉伸
                                                    Case ImageAlignEnum.CenterCenter
                                                        .BestFit = True
                                                        .StretchHorz = False '是否横向拉伸
                                                        .StretchVert = False '是否纵向拉伸
                                                        .AlignHorz = ImageAlignHorzEnum.Center '水平居中
                                                        .AlignVert = ImageAlignVertEnum.Center '垂直居中
                                                    Case ImageAlignEnum.Scale
                                                        ' For scaling, the cell is fixed to the row height
                                                        ' and column width so the best-fit image fills that
                                                        ' box.
                                                        RenderTable.Body.Cell(k, ColCount).HeightManagement = LengthManagementRuleEnum.Manual
                                                        RenderTable.Body.Cell(k, ColCount).WidthManagement = LengthManagementRuleEnum.Manual
                                                        RenderTable.Body.Cell(k, ColCount).Height = RenderTable.Body.Rows(k).Height
                                                        RenderTable.Body.Cell(k, ColCount).Width = RenderTable.Columns(ColCount).Width
                                                        .BestFit = True
                                                        .AlignHorz = ImageAlignHorzEnum.Center '水平居中
                                                        .AlignVert = ImageAlignVertEnum.Center '垂直居中
                                                    Case Else
                                                End Select
                                            End With
                                        End If
                                        ' Image cells inside a merged range get the same invisible
                                        ' dot as text, so cells of the range carry equal content.
                                        If Grid.FlexGrid.GetMergedRange(Ri, j).IsSingleCell = False Then
                                            With RenderTable.Body.Cell(k, ColCount).RenderText
                                                .Text = "·"
                                                .Style.TextColor = Color.Transparent
                                            End With
                                        End If
                                        '[GunSpan]
                                        GoTo PassGunSpan
                                    End If
                                End If
                                '添加文本
                                If Grid.FlexGrid.Cols(j).DataType Is GetType(Boolean) Then
                                    ' Boolean columns print a check mark for True and nothing for
                                    ' False instead of the display text.
                                    Tmp = CStr(IIf(Grid.FlexGrid(Ri, j), "√", ""))
                                Else
                                    Tmp = Grid.FlexGrid.GetDataDisplay(Ri, j)
                                End If
                                ' With cover printing and without order-column printing, the first
                                ' column is blanked.
                                If PrintInfo.CoverPrint And j = 0 And PrintInfo.OrderColPrint = False Then
                                    Tmp = ""
                                End If
                                ' An empty value is written as a single space, as in the measuring
                                ' row, so no cell is left without text.
                                RenderTable.Body.Cell(k, ColCount).RenderText.Text = CStr(IIf(Tmp = "", " ", Tmp))
                            Else
                                ' Footer merging uses FlexGrid column MergingStartCol + 1 as its
                                ' start; that cell opens the span with spanBeg = spanend = its
                                ' target column.
                                If Grid.FooterMerging.MergingStartCol >= 0 AndAlso j = Grid.FooterMerging.MergingStartCol + 1 Then
                                    spanBeg = ColCount
                                    spanend = spanBeg
                                    RenderTable.Body.Cell(k, ColCount).RenderText.Text = Grid.FooterGrid.GetDataDisplay(CurRow - FooterRow, j)
                                ElseIf Grid.FooterMerging.MergingStartCol >= 0 AndAlso j > Grid.FooterMerging.MergingStartCol + 1 AndAlso j <= Grid.FooterMerging.MergingEndCol + 1 Then
                                    ' If the start column was not printed, the first column inside
                                    ' the merge range opens the span; spanend starts one below so
                                    ' the increment leaves a span of one.
                                    If spanBeg = -1 Then
                                        spanBeg = ColCount
                                        spanend = spanBeg - 1
                                        RenderTable.Body.Cell(k, ColCount).RenderText.Text = Grid.FooterGrid.GetDataDisplay(CurRow - FooterRow, j)
                                    End If
                                    ' Each further column extends the span by one, so a start at
                                    ' target column 3 followed by two columns gives SpanColumns 3.
                                    spanend = spanend + 1
                                    RenderTable.Body.Cell(k, spanBeg).SpanColumns = spanend - spanBeg + 1
                                    RenderTable.Body.Cell(k, spanBeg).StyleTableCell.TextAlignHorz = GetAlignHorz(Grid.FooterMerging.TextAlign)
                                Else
                                    ' Footer cells outside the merge range take the FooterGrid
                                    ' value of row CurRow - FooterRow; for example, CurRow 19 with
                                    ' FooterRow 18 reads footer row 1.
                                    Tmp = Grid.FooterGrid.GetDataDisplay(CurRow - FooterRow, j)
                                    If PrintInfo.CoverPrint And j = 0 And PrintInfo.OrderColPrint = False Then
                                        Tmp = ""
                                    End If
                                    RenderTable.Body.Cell(k, ColCount).RenderText.Text = CStr(IIf(Tmp = "", " ", Tmp))
                                End If
                            End If
                            '[GunSpan]
PassGunSpan:
                            '样式
                            If Not IsNothing(Ginfo.ColFont) Then
                                ' Image cells reach this point too through the jump, so they also
                                ' take the column font and colours.
                                RenderTable.Body.Cell(k, ColCount).RenderText.Style.Font = Ginfo.ColFont
                            End If
                            '如果指定的彩色打印，则换成彩色的颜色
                            If PrintInfo.ColorPrint = True Then
                                ' Column colours apply only for colour printing; otherwise the
                                ' table's default cell style stays.
                                RenderTable.Body.Cell(k, ColCount).RenderText.Style.TextColor = Ginfo.ColForeColor
                                RenderTable.Body.Cell(k, ColCount).StyleTableCell.BackColor = Ginfo.ColBackColor
                            End If
                        End If
                    End If
                End If
            Next
            ' Real rows use the same height rules as the measuring row, except that plain
            ' auto-height rows are floored at rowheight instead of left as measured.
            If GridInfo.SpecifyBodyFont Then
                RenderTable.Body.Rows(k).Height = GridInfo.BodyRowHeight
            Else
                If Grid.AutoSizeRowsHeight = True AndAlso CurRow < rows Then
                    If CurRow + Grid.FlexGrid.Rows.Fixed < Grid.FlexGrid.Rows.Count AndAlso Grid.FlexGrid.Rows(CurRow + Grid.FlexGrid.Rows.Fixed).HeightDisplay >= Grid.FlexGrid.Rows.MaxSize Then
                        RenderTable.Body.Rows(k).Height = Grid.FlexGrid.Rows(CurRow + Grid.FlexGrid.Rows.Fixed).HeightDisplay
                    Else
                        RenderTable.Body.Rows(k).AutoHeight = True
                        If RenderTable.Body.Rows(k).Height < Grid.FlexGrid.Rows.MinSize Then
                            RenderTable.Body.Rows(k).Height = Grid.FlexGrid.Rows.MinSize
                        End If
                    End If
                Else
                    RenderTable.Body.Rows(k).AutoHeight = True
                    If RenderTable.Body.Rows(k).Height < rowheight Then
                        RenderTable.Body.Rows(k).Height = rowheight
                    End If
                End If
            End If
            '合并单元格处理
            If Grid.FlexGrid.AllowMerging = AllowMergingEnum.RestrictRows Or Grid.FlexGrid.AllowMerging = AllowMergingEnum.Free Then
                ' Spans are rebuilt after every added row so the overflow check below measures the
                ' merged layout.
                SpanBody(RenderTable, Dstar, 0, 0, 0, 0)
            ElseIf Grid.FlexGrid.AllowMerging = AllowMergingEnum.Custom Then
                SpanBody(RenderTable, Grid, 0, rowheight)
            End If
            ' A row that overflows the data limit is removed.
            If RenderTable.ActualContentHeight > maxheight Then
                ' On the first page with a footer, overflowing data rows are dropped one by one
                ' and counted in drowHeight while the loop goes on, so the footer rows are still
                ' added.
                If starItemRow = 0 AndAlso Grid.ShowFooter = True Then
                    If CurRow < FooterRow Then
                        RenderTable.Body.Rows.RemoveAt(k)
                        drowHeight = drowHeight + 1
                    End If
                Else
                    ' Otherwise the overflowing row is dropped and the loop stops, leaving CurRow
                    ' on that row for the next call.
                    RenderTable.Body.Rows.RemoveAt(k)
                    Exit Do
                End If
            End If
            CurRow += 1
        Loop

        If Grid.PrintAutoHeight = False Then
            ' Stretches or shrinks every header and body row by the same factor to fill the usable
            ' height minus one. For example, a usable height of 301 and content of 250 give a factor
            ' of 1.2.
            div = (EndTable - 1) / RenderTable.ActualContentHeight
            With RenderTable
                ' 表头的行定高
                For i = 0 To .Header.Rows.Count - 1
                    .Header.Rows(i).Height = .Header.Rows(i).Height * div
                Next
                ' 表体的行定高
                For j = 0 To .Body.Rows.Count - 1
                    .Body.Rows(j).Height = .Body.Rows(j).Height * div
                Next
            End With
        End If
        If needcol = False Then
            ' A final merge pass covers the padding rows added after the last per-row pass.
            If Grid.FlexGrid.AllowMerging = AllowMergingEnum.RestrictRows Or Grid.FlexGrid.AllowMerging = AllowMergingEnum.Free Then
                SpanBody(RenderTable, Dstar, 0, 0, 0, 0)
            ElseIf Grid.FlexGrid.AllowMerging = AllowMergingEnum.Custom Then
                SpanBody(RenderTable, Grid, 0, rowheight)
            End If
        End If
        ' CurRow is lowered by the number of data rows dropped on the first page, so the value
        ' passed back does not count them as printed.
        CurRow = CurRow - drowHeight
    End Sub

#End Region
End Module
