' Builds a printable table from an EasyGrid, one page chunk per call. GenerateTable keeps the
' table name and starting row between calls in Static variables. It then asks RenderTableHeader to
' lay out the columns and caption rows, and fills the body with RenderTableBody_SingleRow or
' RenderTableBody. RenderTableHeader reads per-column settings from ColInfoList, keyed
' "TableName-ColIndex", and adds an entry there when one is missing on the first page. CurRow is
' passed ByRef so the caller learns where printing stopped; setting it to rows signals that
' nothing more can be printed.
Imports C1.C1PrintDocument
Imports Easy.Win.FC
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid.ModuleA
Imports C1.Win.C1FlexGrid.Util
Partial Module ModPrint


    ' doc is declared once, WithEvents, in ModPrint.vb

    Public Function GenerateTable(ByVal Grid As EasyGrid, ByRef CurRow As Integer, ByVal rows As Integer, ByVal GridInfo As GridInfo, ByVal Left As Integer, ByVal Top As Integer) As C1.C1PrintDocument.RenderTable
        ' Static state survives between calls: the table printed last time and the row that call
        ' started from.
        Static GenerateTableName As String = ""
        Static RowCount As Integer = 0
        Dim TableName As String
        TableName = Grid.Name
        If TableName = "" Then TableName = Grid.UpdateTableName


        ' A call for the same table that starts at the same row as the previous call would make no
        ' progress, so the else branch ends printing by pushing CurRow to rows and returning
        ' Nothing. For example, if the last call started at row 40 and this one does too, printing
        ' stops.
        If TableName <> GenerateTableName Or CurRow <> RowCount Then
            RowCount = 0
            GenerateTableName = TableName
        Else
            CurRow = rows
            GenerateTableName = ""
            RowCount = 0
            Exit Function
        End If


        ' The table belongs to the shared doc, so every early exit below disposes it before
        ' returning Nothing.
        Dim RenderTable As New C1.C1PrintDocument.RenderTable(doc)

        '设置边框宽度
        If Grid.BorderStyle <> C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None And PrintInfo.CoverPrint = False Then
            RenderTable.Style.Borders.Top.WidthPt = GridInfo.GridLineWidth
            RenderTable.Style.Borders.Left.WidthPt = GridInfo.GridLineWidth
            RenderTable.Style.Borders.Right.WidthPt = GridInfo.GridLineWidth
            RenderTable.Style.Borders.Bottom.WidthPt = GridInfo.GridLineWidth

            RenderTable.Body.StyleTableCell.BorderTableHorz.WidthPt = GridInfo.GridLineWidth
            RenderTable.Body.StyleTableCell.BorderTableVert.WidthPt = GridInfo.GridLineWidth
        End If

        ' Records the starting row for the repeat-call check at the top of the next call.
        RowCount = CurRow

        '生成标题
        If RenderTableHeader(RenderTable, Grid, GridInfo, Left, CurRow) = False Then
            RenderTable.Dispose()
            RenderTable = Nothing
            Return Nothing
        End If


        ' If the header plus a 30-point margin already exceeds the printable height, no body row
        ' could ever fit. CurRow jumps to rows to stop the print loop.
        If doc.PrintableAreaSize.Height < RenderTable.ActualContentHeight + 30 Then
            CurRow = rows
            RenderTable.Dispose()
            RenderTable = Nothing
            Return Nothing
        End If

        '此为按行打印时的生成代码
        If SingleRow = True Then
            ' A False result means the rows did not fit. The table is only reported as unprintable
            ' when its content is taller than a whole body area. Otherwise the call ends quietly
            ' so a later call can retry.
            If RenderTableBody_SingleRow(RenderTable, Grid, GridInfo, CurRow, rows, Top) = False Then
                If RenderTable.ActualContentHeight > doc.BodyAreaSize.Height Then
                    ' The message says row CurRow+1 cannot be printed on one page, so printing is
                    ' stopped.
                    MsgBox("第" & CurRow + 1 & "行的内容无法在一页上打印完毕，故打印终止！", MsgBoxStyle.Exclamation, "提示")
                    CurRow = rows
                End If
                ' Lowering RowCount by one keeps the next call from matching the repeat check when
                ' it restarts at the same CurRow.
                RowCount = RowCount - 1
                RenderTable.Dispose()
                RenderTable = Nothing
            End If

        Else
            '生成表体
            RenderTableBody(RenderTable, Grid, GridInfo, CurRow, rows, Top)
        End If

        ' Once all rows are consumed, or the grid has DB_Protect set, the Static state is cleared
        ' so the next table starts fresh.
        If rows <= CurRow Or Grid.DB_Protect = True Then
            GenerateTableName = ""
            RowCount = 0
        End If

        Return RenderTable
    End Function

    '生成标题
    Public Function RenderTableHeader(ByVal RenderTable As C1.C1PrintDocument.RenderTable, ByVal Grid As EasyGrid, ByVal GridInfo As GridInfo, ByVal Left As Integer, ByVal CurRow As Integer) As Boolean
        Dim ColInfo As GridColInfo
        Dim ColItemInfo As InfoItem
        Dim TableName As String

        Dim AutoScaleRatio As Single
        Dim AutoWidth As Boolean

        Dim ColBooleanResult As Boolean

        Dim col As Integer

        Dim ColIndex As Integer

        Dim RowIndex As Integer
        Dim HeaderRowIndex As Integer

        Dim CurColIndex As Integer

        Dim HeaderRowHeight As Integer
        Dim GridLinePrintable As Boolean
        Dim CellText As String
        Dim HeaderText As String

        Dim DefColWidths As Integer = 0
        Dim FoundColCount As Integer = 0

        TableName = Grid.Name
        If TableName = "" Then TableName = Grid.UpdateTableName

        AutoWidth = Grid.PrintAutoWidth

        GridLinePrintable = Grid.BorderStyle <> C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        ' The shared cell style uses 1 point of spacing on every side, with PrintInfo.BodySpace at
        ' the top and bottom.
        Dim CellStyle As New C1.C1PrintDocument.C1DocStyle(doc)
        CellStyle.Spacing.All = 1
        CellStyle.Spacing.Top = PrintInfo.BodySpace
        CellStyle.Spacing.Bottom = PrintInfo.BodySpace

        CellStyle.BorderTableHorz.WidthPt = GridInfo.GridLineWidth
        CellStyle.BorderTableVert.WidthPt = GridInfo.GridLineWidth

        CellStyle.AlignInParentHorz = C1.C1PrintDocument.AlignInParentHorzEnum.Center

        ' With no grid border, or when CoverPrint is set, all cell and table borders are cleared
        ' so no lines are drawn.
        If GridLinePrintable = False Or PrintInfo.CoverPrint = True Then
            CellStyle.Borders.AllEmpty = True
            CellStyle.BorderTableVert.Empty = True
            CellStyle.BorderTableHorz.Empty = True

            RenderTable.Style.Borders.AllEmpty = True
        End If

        RenderTable.StyleTableCell = CellStyle

        If GridLinePrintable = False Or PrintInfo.CoverPrint = True Then
            CellStyle.Borders.AllEmpty = True
            CellStyle.BorderTableVert.Empty = True
            CellStyle.BorderTableHorz.Empty = True

            RenderTable.Style.Borders.AllEmpty = True
        End If

        RenderTable.Header.StyleTableCell = CellStyle


        If PrintInfo.ColorPrint Then RenderTable.Header.StyleTableCell.BackColor = Grid.FixedBackColor

        CellStyle.Dispose()
        CellStyle = Nothing


        If GridInfo.SpecifyHeaderFont Then
            HeaderRowHeight = GridInfo.HeaderRowHeight
        Else
            ' The header row height defaults to 25 unless GridInfo supplies its own height.
            HeaderRowHeight = 25
        End If

        With Grid.FlexGrid
            '计算标题格式
            If Grid.ShowCaption Then
                ' Each visible fixed row of the FlexGrid becomes one header row, so the header row
                ' count equals the visible fixed row count.
                For RowIndex = 0 To .Rows.Fixed - 1
                    If .Rows(RowIndex).Visible Then
                        col = RenderTable.Header.Rows.Add()

                        If GridInfo.SpecifyHeaderFont Then

                            RenderTable.Header.StyleTableCell.Spacing.All = 0

                        End If

                        RenderTable.Header.StyleTableCell.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Center

                        RenderTable.Header.StyleTableCell.Font = GridInfo.HeaderFont

                    End If

                Next
            End If

            '计算表格的宽度
            For ColIndex = 0 To .Cols.Count - 1
                '是否定位列

                ColBooleanResult = False

                ' FlexGrid column 0 is checked only for visibility. Every later FlexGrid column
                ' ColIndex also needs Grid.Cols(ColIndex - 1).DB_Visible above zero, because
                ' Grid.Cols is offset by one from the FlexGrid columns.
                If ColIndex = 0 Then
                    If Not .Cols(ColIndex).Visible Then
                        Continue For
                    End If
                Else
                    If Grid.Cols(ColIndex - 1).DB_Visible <= 0 OrElse Not .Cols(ColIndex).Visible Then
                        Continue For
                    End If
                End If

                '是，检查是否有有定位信息
                ColInfo = Nothing

                ' A failed lookup is swallowed and leaves ColInfo as Nothing, which marks a column
                ' with no stored settings.
                Try
                    ColItemInfo = ColInfoList.Item(TableName & "-" & Trim(ColIndex.ToString))
                    ColInfo = ColItemInfo.tag
                Catch ex As Exception

                End Try


                ' New settings are created only while building the first page (CurRow = 0). They
                ' copy the FlexGrid column's alignment, colours and font, and set the width to
                ' WidthDisplay divided by rt, plus 1.
                If IsNothing(ColInfo) = True AndAlso CurRow = 0 Then

                    ColItemInfo = New InfoItem(TableName & "-" & Trim(ColIndex.ToString), CType(.Cols(ColIndex).WidthDisplay + 1, String), "", Nothing)
                    ColInfo = New GridColInfo

                    ColInfo.GridID = TableName

                    ColInfo.Index = ColIndex

                    ColInfo.ColName = .Cols(ColIndex).Name


                    ColInfo.ColFixedAlign = GetAlignHorz(.Cols(ColIndex).TextAlignFixed)
                    ColInfo.ColAlign = GetAlignHorz(.Cols(ColIndex).TextAlign)

                    ColInfo.ColBackColor = .Cols(ColIndex).StyleDisplay.BackColor
                    ColInfo.ColForeColor = .Cols(ColIndex).StyleDisplay.ForeColor
                    ColInfo.ColFont = .Cols(ColIndex).StyleDisplay.Font
                    ColInfo.ColVisible = True
                    ColInfo.ColWidth = CInt((.Cols(ColIndex).WidthDisplay / rt) + 1)

                    ColItemInfo.tag = ColInfo
                    ColInfoList.Add(ColItemInfo)
                End If

                ColItemInfo.Value = 1

                If ColInfo.ColVisible Then
                    '计算表头
                    CurColIndex = RenderTable.Columns.Add()

                    RenderTable.Columns(CurColIndex).Width = ColInfo.ColWidth

                    ' On the first page, Describe records which render-table column this grid
                    ' column became.
                    If CurRow = 0 Then

                        ColItemInfo = ColInfoList.Item(TableName & "-" & Trim(ColIndex.ToString))
                        ColItemInfo.Describe = CurColIndex.ToString

                    End If

                    ColBooleanResult = True

                    RenderTable.Columns(CurColIndex).StyleTableCell.TextAlignHorz = ColInfo.ColAlign

                    ' Right-aligned columns get 4 points of padding on the right; all other
                    ' columns get 4 points on the left.
                    If ColInfo.ColAlign = C1.C1PrintDocument.AlignHorzEnum.Right Then
                        RenderTable.Columns(CurColIndex).StyleTableCell.Spacing.Right = 4
                    Else
                        RenderTable.Columns(CurColIndex).StyleTableCell.Spacing.Left = 4
                    End If

                    If ColIndex > 0 Then
                        ' The column's text angle is taken from DB_FilterIndex of the matching
                        ' Grid column.
                        RenderTable.Columns(CurColIndex).StyleTableCell.TextAngle = Grid.Cols(ColIndex - 1).DB_FilterIndex

                    End If
                End If

                If ColBooleanResult Then

                    CellText = ""

                    If Grid.ShowCaption Then

                        HeaderRowIndex = 0
                        For RowIndex = 0 To .Rows.Fixed - 1
                            If .Rows(RowIndex).Visible Then
                                HeaderText = .GetDataDisplay(RowIndex, ColIndex)

                                ' CoverPrint blanks the printed header text, but CellText below
                                ' still gathers the grid text.
                                If PrintInfo.CoverPrint = True Then HeaderText = ""
                                RenderTable.Header.Cell(HeaderRowIndex, CurColIndex).RenderText.Text = HeaderText

                                RenderTable.Header.Cell(HeaderRowIndex, CurColIndex).StyleTableCell.TextAlignHorz = ColInfo.ColFixedAlign

                                RenderTable.Header.Cell(HeaderRowIndex, CurColIndex).StyleTableCell.Spacing.Top = PrintInfo.HeaderSpace
                                RenderTable.Header.Cell(HeaderRowIndex, CurColIndex).StyleTableCell.Spacing.Bottom = PrintInfo.HeaderSpace

                                If CellText <> "" Then CellText = CellText & "|"

                                ' ColCaption joins the visible fixed-row texts with "|". For
                                ' example, rows "Qty" and "kg" give "Qty|kg".
                                CellText = CellText & .GetDataDisplay(RowIndex, ColIndex)
                                HeaderRowIndex = HeaderRowIndex + 1
                            End If
                        Next

                    End If
                    ColInfo.ColCaption = CellText
                    '计算数据
                    DefColWidths = DefColWidths + RenderTable.Columns(CurColIndex).Width
                    FoundColCount = FoundColCount + 1
                End If
            Next


            ' With no columns placed, the function returns its default value, False.
            If FoundColCount = 0 Then Exit Function

            RenderTableHeader = True

            ' AutoScaleRatio starts at 0, and 0 means no branch picked a scale. A full-width grid
            ' is stretched or shrunk to the printable width less Left. Otherwise the columns are
            ' shrunk only when their total is wider than that space.
            If Grid.PrintAutoWidth Then

                If GridInfo.FullWidth And AutoWidth Then

                    AutoScaleRatio = (doc.PrintableAreaSize.Width - Left) / DefColWidths
                Else
                    If AutoWidth = False And GridInfo.FullWidth = True Or AutoWidth = False And (Grid.Width / rt) < DefColWidths Then
                        AutoScaleRatio = ((Grid.Width / rt) - 1) / DefColWidths
                    ElseIf DefColWidths > doc.PrintableAreaSize.Width - Left Then

                        AutoScaleRatio = (doc.PrintableAreaSize.Width - Left) / DefColWidths

                    End If
                End If
            Else
                ' Without PrintAutoWidth, the columns are scaled to the grid's on-screen width
                ' divided by rt, minus 1. For example, a width of 600 with rt 1.5 gives 399, and a
                ' column total of 420 gives a ratio of 0.95.
                AutoScaleRatio = ((Grid.Width / rt) - 1) / DefColWidths
            End If

            ' A nonzero Single converts to True, so a ratio of 0 leaves the widths unchanged.
            If AutoScaleRatio Then
                For ColIndex = 0 To RenderTable.Columns.Count - 1

                    RenderTable.Columns(ColIndex).Width = RenderTable.Columns(ColIndex).Width * AutoScaleRatio

                Next

            End If


            For RowIndex = 0 To RenderTable.Header.Rows.Count - 1
                ' A header font from GridInfo uses a fixed row height. Otherwise the row sizes to
                ' its content but never below HeaderRowHeight.
                If GridInfo.SpecifyHeaderFont Then
                    RenderTable.Header.Rows(RowIndex).Height = HeaderRowHeight
                Else
                    RenderTable.Header.Rows(RowIndex).AutoHeight = True
                    If RenderTable.Header.Rows(RowIndex).Height < HeaderRowHeight Then RenderTable.Header.Rows(RowIndex).Height = HeaderRowHeight
                End If
            Next

            ' When FlexGrid column 0 is printed, it gets its own SpanCell call and the remaining
            ' columns 1 to last get a second call. Otherwise one call covers all the columns.
            If .Cols(0).Visible Then

                SpanCell(RenderTable.Header, 0, 0)

                SpanCell(RenderTable.Header, 1, RenderTable.Columns.Count - 1)
            Else

                SpanCell(RenderTable.Header, 0, RenderTable.Columns.Count - 1)
            End If
        End With


    End Function
End Module
