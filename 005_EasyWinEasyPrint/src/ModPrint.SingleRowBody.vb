' Converts an EasyGrid into C1PrintDocument RenderTable rows for printing, using the module's
' shared doc, ColInfoList and PrintInfo settings. GenerateTableFixed creates a table on doc and
' lets RenderTableHeaderFixed lay out the header. It gives up when the header alone nearly fills
' the printable area, and otherwise hands the body to RenderTableBodyFixed.
' RenderTableBody_SingleRow appends grid rows one at a time from the ByRef CurRow, switching to
' footer grid rows once CurRow passes the data rows, and stops on the page height, the row count
' or the module's SingleRows limit. RenderPageSummery appends per-page subtotal rows built from a
' ColSum array and the footer grid labels.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ControlChars
Partial Module ModPrint

#Region "变量定义 "
    ' doc is declared once, WithEvents, in ModPrint.vb
#End Region

#Region "一行一行的打印grid内容 "
    '使一个grid能够占用多行,单独设置height,会影响父table和行中其他cell的高度,
    'watch out the height!
    Public Function RenderTableBody_SingleRow(ByVal RenderTable As C1.C1PrintDocument.RenderTable, ByVal Grid As EasyGrid, ByVal GridInfo As GridInfo, ByRef CurRow As Integer, ByVal rows As Integer, ByVal Top As Integer) As Boolean
        ' Height budget for the table's content on this page, measured down from Top.
        Dim lTextHeight As Integer
        Dim lNewRowIndex As Integer
        Dim lCol As Integer
        Dim S As Integer
        Dim LastDataValue As String
        Dim FirstCellIndex As Integer
        ' Counter whose value minus FirstCellIndex plus 1 gives the column span of the merged
        ' footer cell.
        Dim SpanCols As Integer
        ' Height of one measured sample row; it is the floor for row heights and the unit reserved
        ' per footer row.
        Dim lTextHeight1 As Integer
        ' Indexed by destination column S, it records each column's AllowMerging flag for
        ' SpanBody.
        Dim MergingMarkCol As Boolean()
        Dim lGridColInfo As GridColInfo                     '定义取出的grid的每个cell的信息
        Dim lColInfo As InfoItem                            '定义取出的grid的cell信息
        ' Holds the CurRow value at which footer rows begin; -1 means there are no footer rows, so
        ' every row reads the data grid.
        Dim FootMergingStartCol As Integer = -1
        ' Rows added in this call; used to rewind CurRow on overflow and compared with SingleRows.
        Dim printedrows As Integer


        With Grid
            '当该Grid设置为不显示添加行时，过滤
            If rows = 0 Then
                ' A zero row count adds nothing and reports False, the same result as an overflow.
                Return False
            End If
            Dim gridName As String = Grid.Name
            ' ColInfoList keys start with this name, so a grid without a Name is looked up by its
            ' UpdateTableName.
            If gridName = "" Then gridName = Grid.UpdateTableName 'Easyui功能
            '该Grid的名字
            Dim DstRow As Integer
            '目的行号
            Dim lAllowPrint As Boolean
            '是否输出的标志
            Dim TmpHeight As Integer
            '用于测试是否超出高度
            Dim lCurRow As Integer
            '开始打印的行号
            lCurRow = CurRow
            '该表格行的起始行号
            printedrows = 0
            '已打印的行数
            lAllowPrint = True
            '初始化为允许打印
            '返回此区域测量单位(0.01英寸)的大小。
            FirstCellIndex = -1
            FootMergingStartCol = -1

            ' Available height is the body area plus the page header height minus the Top offset;
            ' e.g. body 900, header 50 and Top 200 give 750. PageSummary may later reduce it.
            lTextHeight = doc.BodyAreaSize.Height + doc.PageHeader.Height - Top
            ' TmpHeight keeps the budget before any footer reservation and is not changed in the
            ' loop, so the loop's height test only checks that one sample row fits that budget.
            TmpHeight = lTextHeight
            '用于测试高度是否超过
            With RenderTable.Body.StyleTableCell
                ' Body cell style is set before the sample row is added, so the measured height
                ' reflects the body font and wrap setting.
                .WordWrap = GridInfo.BodyWrap
                .TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Middle
                .Font = GridInfo.BodyFont
            End With
            '预先设置好格式，下同
            DstRow = RenderTable.Body.Rows.Add
            '新增一行
            RenderTable.Body.Cell(DstRow, 0).RenderText.Text = "　"
            '在第一列设置一个空格
            If GridInfo.SpecifyBodyFont Then
                ' 指定行高
                RenderTable.Body.Rows(DstRow).Height = GridInfo.BodyRowHeight
            ' The sample row height follows the same rules used for real rows below: a fixed
            ' BodyRowHeight, the grid's displayed height of the current row once it reaches
            ' Rows.MaxSize, or auto height with Rows.MinSize as a floor.
            ElseIf .AutoSizeRowsHeight Then
                ' Auto-size rows to fit text
                If CurRow + .FlexGrid.Rows.Fixed < .FlexGrid.Rows.Count AndAlso (.FlexGrid.Rows.Item(CurRow + .FlexGrid.Rows.Fixed).HeightDisplay >= .FlexGrid.Rows.MaxSize) Then
                    ' The index check avoids reading a FlexGrid row when CurRow plus the fixed
                    ' rows is past the grid's last row.
                    RenderTable.Body.Rows(DstRow).Height = .FlexGrid.Rows.Item(CurRow + .FlexGrid.Rows.Fixed).HeightDisplay
                Else
                    RenderTable.Body.Rows(DstRow).AutoHeight = True
                    If RenderTable.Body.Rows(DstRow).Height < .FlexGrid.Rows.MinSize Then
                        RenderTable.Body.Rows(DstRow).Height = .FlexGrid.Rows.MinSize
                    End If
                End If
            Else
                ' Use current row height
                If .FlexGrid.Rows.MinSize > 0 Then
                    ' Without auto-sizing, a positive MinSize is the sample height; otherwise the
                    ' ideographic space in column 0 lets auto height measure one line of body
                    ' text.
                    RenderTable.Body.Rows(DstRow).Height = .FlexGrid.Rows.MinSize
                Else
                    RenderTable.Body.Cell(DstRow, 0).RenderText.Text = "　"
                    RenderTable.Body.Rows(DstRow).AutoHeight = True
                End If
            End If
            '设置行高
            lTextHeight1 = RenderTable.Body.Rows(DstRow).Height
            ' The sample row is removed right after measuring, so only its height is kept and the
            ' body is left as it was.
            RenderTable.Body.Rows.RemoveAt(DstRow)
            '删除这行
            'Check how many footer rows to be printed
            Dim FooterRows As Integer = 0
            ' Only footer rows with a displayed height count; e.g. three footer rows with one
            ' hidden give FooterRows = 2.
            If Grid.ShowFooter Then
                Dim i As Integer
                For i = 0 To Grid.FooterGrid.Rows.Count - 1
                    If Grid.FooterGrid.Rows.Item(i).HeightDisplay > 0 Then
                        FooterRows += 1
                    End If
                Next

                If FooterRows > 0 Then
                    ' The last FooterRows of the rows count are footer rows: with rows = 12 and
                    ' FooterRows = 2 they start at CurRow 10, and CurRow 11 reads footer grid row
                    ' 1.
                    FootMergingStartCol = rows - FooterRows
                    If GridInfo.PageSummary Then
                        ' With page summaries on, room for FooterRows sample-height rows is taken
                        ' from the budget; e.g. 750 - 2 × 25 = 700.
                        lTextHeight = lTextHeight - lTextHeight1 * FooterRows
                    End If
                End If
            End If
            '把Grid中的行全部放入RenderTable
            'grid输出的行数
            Dim printRows As Integer = 0
            If GridInfo.SpecifyBodyLines Then
                printRows = GridInfo.BodyLines
            End If
            With Grid.FlexGrid
                '检测是否高度不够,如果不够则停止
                While CurRow < rows And TmpHeight >= lTextHeight1

                    ' FlexGrid rows include the fixed header rows, so data row CurRow is read at
                    ' CurRow + Rows.Fixed; each pass appends one body row, and FirstCellIndex is
                    ' reset so a footer merge starts fresh on every row.
                    lNewRowIndex = CurRow + .Rows.Fixed
                    ' 下一行
                    DstRow = RenderTable.Body.Rows.Add
                    '新增加一行
                    FirstCellIndex = -1
                    ' Hidden FlexGrid columns and columns without a ColInfoList entry are skipped;
                    ' a failed lookup is swallowed and leaves lGridColInfo Nothing.
                    For lCol = 0 To .Cols.Count - 1

                        If .Cols.Item(lCol).Visible Then
                            '如果可见则显示
                            lGridColInfo = Nothing
                            'on error遇到无法取出的grid的cell信息
                            Try
                                '获得cell信息
                                lColInfo = ColInfoList.Item(gridName & "-" & lCol.ToString.Trim)

                                '将信息中的grid的信息取出
                                lGridColInfo = lColInfo.tag
                            Catch ex As Exception
                            End Try
                            '如果取出信息
                            If Not IsNothing(lGridColInfo) Then
                                ' Only visible columns whose info Value is 1 are written;
                                ' Describe, read with Val, gives the destination column S in the
                                ' RenderTable.
                                If lGridColInfo.ColVisible AndAlso lColInfo.Value = 1 Then
                                    S = Val(lColInfo.Describe)
                                    ' MergingMarkCol grows to fit S while keeping the flags
                                    ' already stored, so columns may arrive in any order.
                                    If MergingMarkCol Is Nothing OrElse UBound(MergingMarkCol) < S Then ReDim Preserve MergingMarkCol(S)
                                    MergingMarkCol(S) = .Cols.Item(lCol).AllowMerging
                                    ' Data rows are those before the footer start, or every row
                                    ' when there is no footer.
                                    If FootMergingStartCol < 0 Or CurRow < FootMergingStartCol Then
                                        If lCol > 0 Then
                                            ' The EasyGrid column lCol - 1 is checked against
                                            ' FlexGrid column lCol, so FlexGrid column 0 never
                                            ' takes the image path.
                                            If Grid.Cols(lCol - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image OrElse Grid.Cols(lCol - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image OrElse Grid.Cols(lCol - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Image Then

                                                ' A missing image jumps to L0, leaving the cell
                                                ' without text but still applying the column font
                                                ' and colours.
                                                If .GetCellImage(lNewRowIndex, lCol) Is Nothing Then
                                                    GoTo L0
                                                Else
                                                    '获取图片内容,填入cell
                                                    RenderTable.Body.Cell(DstRow, S).Style.BackgroundImage = .GetCellImage(lNewRowIndex, lCol)

                                                    ' Image cells get the picture as cell background and
                                                    ' skip the text path through L0; the alignment
                                                    ' object is taken from the cell style and adjusted
                                                    ' by the column's ImageAlign.
                                                    Dim ImageAlign As C1.C1PrintDocument.ImageAlignDef
                                                    ImageAlign = RenderTable.Body.Cell(DstRow, S).Style.BackgroundImageAlign

                                                    Select Case Grid.FlexGrid.Cols(lCol).ImageAlign

                                                        ' LeftTop and CenterCenter both best-fit the image
                                                        ' without stretching; CenterCenter also centres it,
                                                        ' and other ImageAlign values leave the style's
                                                        ' alignment as it was.
                                                        Case C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop '自动 
                                                            ImageAlign.BestFit = True
                                                            ImageAlign.StretchHorz = False
                                                            ImageAlign.StretchVert = False

                                                        Case C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
                                                            ImageAlign.BestFit = True
                                                            ImageAlign.StretchHorz = False
                                                            ImageAlign.StretchVert = False
                                                            ImageAlign.AlignHorz = C1.C1PrintDocument.ImageAlignHorzEnum.Center
                                                            ImageAlign.AlignVert = C1.C1PrintDocument.ImageAlignVertEnum.Middle
                                                        Case C1.Win.C1FlexGrid.ImageAlignEnum.Scale '拉伸填充 
                                                            ' Scale lets the cell float and sizes it to its row
                                                            ' height and the RenderTable column width before
                                                            ' centring the best-fit image.
                                                            RenderTable.Body.Cell(DstRow, S).HeightManagement = C1.C1PrintDocument.LengthManagementRuleEnum.Float
                                                            RenderTable.Body.Cell(DstRow, S).WidthManagement = C1.C1PrintDocument.LengthManagementRuleEnum.Float
                                                            RenderTable.Body.Cell(DstRow, S).Height = RenderTable.Body.Rows(DstRow).Height
                                                            RenderTable.Body.Cell(DstRow, S).Width = RenderTable.Columns(S).Width
                                                            ImageAlign.BestFit = True
                                                            ImageAlign.AlignHorz = C1.C1PrintDocument.ImageAlignHorzEnum.Center
                                                            ImageAlign.AlignVert = C1.C1PrintDocument.ImageAlignVertEnum.Middle
                                                    End Select
                                                    GoTo L0
                                                End If
                                            End If
                                        End If

                                        ' Boolean columns print a check mark for True and nothing
                                        ' for False; other types use the grid's display text.
                                        If .Cols.Item(lCol).DataType Is GetType(Boolean) Then
                                            LastDataValue = IIf(CType(.Item(lNewRowIndex, lCol), Boolean), "√", "")
                                        Else
                                            LastDataValue = .GetDataDisplay(lNewRowIndex, lCol)
                                        End If
                                        ' With cover printing and no order column output, column 0
                                        ' is blanked to a space.
                                        If PrintInfo.CoverPrint And lCol = 0 And Not PrintInfo.OrderColPrint Then LastDataValue = " "
                                        ' Empty text becomes a single space, so each data cell
                                        ' written here carries a text run.
                                        If LastDataValue = "" Then
                                            LastDataValue = " "
                                        End If
                                        RenderTable.Body.Cell(DstRow, S).RenderText.Text = LastDataValue

                                    ElseIf Grid.FooterMerging.MergingStartCol >= 0 AndAlso lCol = Grid.FooterMerging.MergingStartCol + 1 Then
                                        ' In footer rows, the column just after
                                        ' FooterMerging.MergingStartCol opens the merged cell: its
                                        ' S becomes both FirstCellIndex and SpanCols, and the
                                        ' footer grid text for this row is written there.
                                        FirstCellIndex = S
                                        SpanCols = FirstCellIndex
                                        RenderTable.Body.Cell(DstRow, S).RenderText.Text = Grid.FooterGrid.GetDataDisplay(CurRow - FootMergingStartCol, lCol)
                                    ElseIf Grid.FooterMerging.MergingStartCol >= 0 AndAlso (lCol > Grid.FooterMerging.MergingStartCol + 1) AndAlso (lCol <= Grid.FooterMerging.MergingEndCol + 1) Then
                                        ' Columns up to MergingEndCol + 1 widen the span by one
                                        ' each; if no cell was opened yet, the first of them opens
                                        ' it with SpanCols = S - 1, so the increment gives a span
                                        ' of 1. E.g. opened at S = 2, the next two columns give
                                        ' SpanCols 3 then 4 and spans of 2 then 3.
                                        If FirstCellIndex = -1 Then
                                            FirstCellIndex = S
                                            SpanCols = FirstCellIndex - 1
                                            RenderTable.Body.Cell(DstRow, S).RenderText.Text = Grid.FooterGrid.GetDataDisplay(CurRow - FootMergingStartCol, lCol)
                                        End If
                                        SpanCols += 1
                                        RenderTable.Body.Cell(DstRow, FirstCellIndex).SpanColumns = SpanCols - FirstCellIndex + 1
                                        ' The merged cell's alignment comes from
                                        ' FooterMerging.TextAlign and is reapplied each time the
                                        ' span widens.
                                        RenderTable.Body.Cell(DstRow, FirstCellIndex).StyleTableCell.TextAlignHorz = GetAlignHorz(Grid.FooterMerging.TextAlign)
                                    Else
                                        ' Other footer cells take the footer grid text; here cover
                                        ' printing blanks column 0 without checking OrderColPrint.
                                        LastDataValue = Grid.FooterGrid.GetDataDisplay(CurRow - FootMergingStartCol, lCol)
                                        If PrintInfo.CoverPrint And lCol = 0 And Not PrintInfo.OrderColPrint Then LastDataValue = ""
                                        If LastDataValue = "" Then LastDataValue = " "
                                        RenderTable.Body.Cell(DstRow, S).RenderText.Text = LastDataValue
                                    End If
' Every written column reaches L0, image cells included, so the column font and, in colour
' printing, the column fore and back colours are applied to each.
L0:                                     If Not IsNothing(lGridColInfo.ColFont) Then
                                        RenderTable.Body.Cell(DstRow, S).RenderText.Style.Font = lGridColInfo.ColFont
                                    End If

                                    If PrintInfo.ColorPrint Then
                                        RenderTable.Body.Cell(DstRow, S).RenderText.Style.TextColor = lGridColInfo.ColForeColor
                                        RenderTable.Body.Cell(DstRow, S).StyleTableCell.BackColor = lGridColInfo.ColBackColor
                                    End If
                                End If
                            End If
                        End If
                    Next
                    '预先设置行高
                    If GridInfo.SpecifyBodyFont Then
                        ' 指定行高
                        RenderTable.Body.Rows(DstRow).Height = GridInfo.BodyRowHeight
                    ElseIf Grid.AutoSizeRowsHeight AndAlso CurRow < rows Then
                        ' Auto-size rows to fit text
                        If CurRow + Grid.FlexGrid.Rows.Fixed < Grid.FlexGrid.Rows.Count AndAlso (Grid.FlexGrid.Rows.Item(CurRow + Grid.FlexGrid.Rows.Fixed).HeightDisplay >= Grid.FlexGrid.Rows.MaxSize) Then
                            ' A grid row already at MaxSize prints at its displayed height instead
                            ' of being auto-sized.
                            RenderTable.Body.Rows(DstRow).Height = Grid.FlexGrid.Rows.Item(CurRow + Grid.FlexGrid.Rows.Fixed).HeightDisplay
                        Else
                            RenderTable.Body.Rows(DstRow).AutoHeight = True
                            If RenderTable.Body.Rows(DstRow).Height < Grid.FlexGrid.Rows.MinSize Then
                                RenderTable.Body.Rows(DstRow).Height = Grid.FlexGrid.Rows.MinSize
                            End If
                        End If
                    Else
                        ' Use current row height
                        RenderTable.Body.Rows(DstRow).AutoHeight = True
                        ' Without a fixed or auto-sized height, rows auto-size but never print
                        ' shorter than the sample row.
                        If RenderTable.Body.Rows(DstRow).Height < lTextHeight1 Then
                            RenderTable.Body.Rows(DstRow).Height = lTextHeight1
                        End If
                    End If

                    '检测是否达到纸张最大长度
                    '测试这行已进入到RenderTable,是否已超过定义的高度
                    '返回总的视图高度，考虑单元格宽度，字体大小等因素。
                    If RenderTable.ActualContentHeight > lTextHeight Then

                        ' The overflowing row stays in the table, and CurRow is rewound to the row
                        ' this call started at; e.g. starting at 10, with rows 10 and 11 placed
                        ' and row 12 overflowing, CurRow = 12 - 2 = 10.
                        CurRow = CurRow - printedrows
                        Return False
                    End If
                    ' CurRow advances only after the row has fit, so it always names the next row
                    ' to print.
                    CurRow = CurRow + 1
                    '检测已打印的行数
                    printedrows = printedrows + 1
                    '判断是否已达到指定的行数,如果是则停止
                    If printedrows = SingleRows Then
                        ' Reaching the module's SingleRows limit ends the batch; SpanBody merges
                        ' cells by MergingMarkCol only when that limit is above 2.
                        If SingleRows > 2 Then
                            SpanBody(RenderTable, MergingMarkCol, 0, 0, 0, 0)
                        End If
                        Return True
                    End If
                End While
                ' The loop ends with True when all rows are placed or when the sample row is
                ' taller than the whole budget.
                Return True
            End With
        End With
    End Function

    ''' <summary>
    ''' Appends FooterRows summary rows after the current body rows; LineHeight is their minimum
    ''' height when no fixed body row height is set. ColSum is indexed by grid column and footer
    ''' row, where index 3 equal to 1 marks a summed cell whose value is at index 0.
    ''' </summary>
    Private Sub RenderPageSummery(ByVal RenderTable As C1.C1PrintDocument.RenderTable, ByVal Grid As EasyGrid, ByVal GridID As String, ByVal ColSum(,,) As Double, ByVal GridInfo As GridInfo, ByVal FooterRows As Integer, ByVal LineHeight As Integer)
        Dim lCol As Integer, DstCol As Integer
        Dim lRowIndex As Integer, lGridColInfo As GridColInfo, lColInfo As InfoItem
        Dim LastDataValue As String
        With Grid.FlexGrid
            ' The row count before AddSome is the index of the first summary row.
            lRowIndex = RenderTable.Body.Rows.Count
            '加入合计行
            RenderTable.Body.Rows.AddSome(FooterRows)
            For lRow As Integer = 0 To FooterRows - 1
                If GridInfo.SpecifyBodyFont Then
                    ' 指定行高
                    RenderTable.Body.Rows(lRowIndex + lRow).Height = GridInfo.BodyRowHeight
                Else
                    RenderTable.Body.Rows(lRowIndex + lRow).AutoHeight = True
                    If RenderTable.Body.Rows(lRowIndex + lRow).Height < LineHeight Then
                        RenderTable.Body.Rows(lRowIndex + lRow).Height = LineHeight
                    End If
                End If
            Next
            ''''''''''''''''''''''''''''''''''''
            '写入数据
            '(注：合计行用只输出可显示的列的数据）
            ''''''''''''''''''''''''''''''''''''
            For lCol = 0 To .Cols.Count - 1
                '把cell信息加入
                lGridColInfo = Nothing
                ' A missing ColInfoList entry is swallowed and the column skipped, as in the body
                ' code.
                Try
                    lColInfo = ColInfoList.Item(GridID & "-" & lCol.ToString.Trim)
                    lGridColInfo = CType(lColInfo.tag, GridColInfo)
                Catch ex As Exception
                End Try
                If Not IsNothing(lGridColInfo) Then
                    If lGridColInfo.ColVisible Then
                        '该列的行数
                        For lRow As Integer = 0 To FooterRows - 1
                            ' Describe gives the destination column, the same mapping used for
                            ' body rows.
                            DstCol = Val(lColInfo.Describe)
                            If ColSum(lCol, lRow, 3) = 1 Then
                                '数据格式转换
                                Try
                                    ' The sum is formatted with the FlexGrid column's Format
                                    ' string, falling back to plain ToString if formatting throws.
                                    LastDataValue = Format(ColSum(lCol, lRow, 0), .Cols.Item(lCol).Format)
                                Catch ex As Exception
                                    LastDataValue = ColSum(lCol, lRow, 0).ToString
                                End Try
                                RenderTable.Body.Cell(lRowIndex + lRow, DstCol).RenderText.Text = LastDataValue
                            ElseIf lCol < 2 Then
                                ' The first two grid columns carry the label: the footer grid text
                                ' has 合计 replaced by 小计 and 本页 prefixed, so 合计 becomes 本页小计; empty
                                ' labels write nothing.
                                LastDataValue = Grid.FooterGrid.GetDataDisplay(lRow, lCol).Trim
                                If LastDataValue <> "" Then
                                    LastDataValue = Replace(LastDataValue, "合计", "小计")
                                    LastDataValue = "本页" & LastDataValue
                                    ' Cover printing blanks the label, but the cell still gets the
                                    ' body font and a two-column span.
                                    If PrintInfo.CoverPrint Then LastDataValue = ""
                                    RenderTable.Body.Cell(lRowIndex + lRow, DstCol).RenderText.Text = LastDataValue
                                    RenderTable.Body.Cell(lRowIndex + lRow, DstCol).RenderText.Style.Font = GridInfo.BodyFont
                                    Try
                                        ' Any error from setting the span or alignment is ignored.
                                        RenderTable.Body.Cell(lRowIndex + lRow, DstCol).SpanColumns = 2
                                        RenderTable.Body.Cell(lRowIndex + lRow, DstCol).StyleTableCell.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.General
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End With
    End Sub
#End Region

#Region "画一个表格"
    '画一个表格
    Public Function GenerateTableFixed(ByVal Grid As EasyGrid, ByRef CurRow As Integer, ByVal rows As Integer, ByVal GridInfo As GridInfo, ByVal Left As Integer, ByVal Top As Integer) As C1.C1PrintDocument.RenderTable

        Dim GridID As String
        GridID = Grid.Name
        If GridID = "" Then GridID = Grid.UpdateTableName 'Easyui功能
        '将grid转化为text票输出
        'Grid指对本PrintGrid的引用
        '初始化RenderTable
        Dim RenderTable As New C1.C1PrintDocument.RenderTable(doc)
        ' A failed header layout disposes the table and returns Nothing, leaving CurRow unchanged.
        If Not RenderTableHeaderFixed(RenderTable, Grid, GridInfo, Left, CurRow) Then
            RenderTable.Dispose()
            RenderTable = Nothing
            Return Nothing
        End If

        ' If the header plus a 30-unit margin does not fit the printable height, CurRow is moved
        ' to Grid.Rows.Count, the end of the grid, and Nothing is returned.
        If doc.PrintableAreaSize.Height < RenderTable.ActualContentHeight + 30 Then
            CurRow = Grid.Rows.Count
            RenderTable.Dispose()
            RenderTable = Nothing
            Return Nothing
        End If
        ' RenderTableBodyFixed fills the body and moves CurRow through its ByRef argument; the
        ' table is returned whatever that call reports.
        RenderTableBodyFixed(RenderTable, Grid, GridInfo, CurRow, rows, Top)
        Return RenderTable
    End Function
#End Region
End Module
