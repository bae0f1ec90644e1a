Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop
Imports C1.Win.C1Report
Imports C1.C1Excel
Imports C1.C1PrintDocument
Imports C1.Win.C1FlexGrid
''' <summary>
''' EasyGrid打印模块
''' </summary>
''' <remarks></remarks>
Partial Module ModPrint

#Region "属性&和函数"

#End Region


    ''' <summary>
    ''' Builds the columns and header rows of a print table from an EasyGrid and returns True only
    ''' when at least one column was added, so the caller can tell whether the grid has anything to
    ''' print. Column settings are cached in ColInfoList under the key "GridID-index". The call with
    ''' CurRow = 0 fills that cache and later calls reuse it, so the first call must pass CurRow =
    ''' 0. Left is taken off the printable width when columns are scaled.
    ''' </summary>
    Function RenderTableHeaderFixed(ByVal RenderTable As RenderTable, ByVal Grid As EasyGrid, ByVal GridInfo As GridInfo, ByVal Left As Integer, ByVal CurRow As Integer) As Boolean

        Dim i As Integer
        Dim AllCount As Integer ' 定列总宽度
        Dim ColInfo As GridColInfo
        Dim Info As InfoItem
        Dim ColFactor As Single
        Dim GridID As String
        Dim PrintGrid As Boolean ' 真正能打印第二部分的时候，退出

        Dim bAutoWidth As Boolean
        Dim bPrintGrid As Boolean
        Dim strColCaption As String
        Dim FixedHeight As Integer
        Dim lColIndex As Integer
        Dim lRow As Integer
        Dim lVisibleColCount As Integer
        Dim bUseGrid As Boolean
        Dim strText As String
        Dim lRowIndex As Integer

        ' A grid with no Name falls back to UpdateTableName, so the cache key stays the same
        ' between calls for an unnamed grid.
        GridID = Grid.Name
        If GridID = "" Then
            GridID = Grid.UpdateTableName
        End If
        bAutoWidth = Grid.PrintAutoWidth

        AllCount = 0 ' 初始化不定列总宽度
        lVisibleColCount = 0
        ' A borderless grid prints without cell borders. Cover printing also clears the borders,
        ' and it blanks the header texts further down.
        bUseGrid = Grid.BorderStyle <> Global.C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Dim HeaderStyle As New C1.C1PrintDocument.C1DocStyle(doc)

        HeaderStyle.Spacing.All = 1
        HeaderStyle.Spacing.Top = PrintInfo.BodySpace
        HeaderStyle.Spacing.Bottom = PrintInfo.BodySpace
        If bUseGrid = False Or PrintInfo.CoverPrint Then
            HeaderStyle.Borders.AllEmpty = True
            HeaderStyle.BorderTableVert.Empty = True
            HeaderStyle.BorderTableHorz.Empty = True
            RenderTable.Style.Borders.AllEmpty = True
        End If
        RenderTable.StyleTableCell = HeaderStyle
        If PrintInfo.ColorPrint Then
            RenderTable.Header.StyleTableCell.BackColor = Grid.FixedBackColor
        End If

        If GridInfo.SpecifyHeaderFont Then
            FixedHeight = GridInfo.HeaderRowHeight
        Else
            ' Without a header font setting, 25 is used as the minimum header row height, applied
            ' after auto height.
            FixedHeight = 25
        End If
        With Grid.FlexGrid
            ' 列标题
            If Grid.ShowCaption Then
                ' One header row is added for each fixed row of the FlexGrid. The style is set on
                ' the whole header, so each pass repeats the same values.
                For lRow = 0 To .Rows.Fixed - 1
                    i = RenderTable.Header.Rows.Add
                    If GridInfo.SpecifyHeaderFont Then
                        RenderTable.Header.StyleTableCell.Spacing.All = 0
                    End If
                    RenderTable.Header.StyleTableCell.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Center
                    RenderTable.Header.StyleTableCell.Font = GridInfo.HeaderFont
                Next
            End If

            ' 列定义
            For lColIndex = 0 To .Cols.Count - 1
                bPrintGrid = False
                ' Grid.Cols(lColIndex - 1) is paired with FlexGrid column lColIndex. A column
                ' prints only when the FlexGrid shows it and, for columns after 0, when its
                ' DB_Visible is above zero.
                If (lColIndex = 0 AndAlso .Cols(lColIndex).Visible) Or (lColIndex > 0 AndAlso Grid.Cols(lColIndex - 1).DB_Visible > 0 AndAlso .Cols(lColIndex).Visible) Then

                    ColInfo = Nothing
                    ' A missing key raises an exception inside ColInfoList, and the empty Catch
                    ' leaves ColInfo as Nothing.
                    Try
                        Info = ColInfoList(GridID & "-" & lColIndex.ToString.Trim)
                        ColInfo = ColInfoList(GridID & "-" & lColIndex.ToString.Trim).tag
                    Catch Ex As Exception
                    End Try
                    ' Only the first call (CurRow = 0) creates cache entries. It takes the width
                    ' as WidthDisplay + 1 and copies the alignment, colors and font from the
                    ' FlexGrid column.
                    If IsNothing(ColInfo) And CurRow = 0 Then
                        Info = New InfoItem(GridID & "-" & lColIndex.ToString.Trim, .Cols(lColIndex).WidthDisplay + 1, "", Nothing)
                        ColInfo = New GridColInfo
                        ColInfo.GridID = GridID
                        ColInfo.Index = lColIndex
                        ColInfo.ColName = .Cols.Item(lColIndex).Name
                        ColInfo.ColFixedAlign = GetAlignHorz(.Cols(lColIndex).TextAlignFixed)
                        ColInfo.ColAlign = GetAlignHorz(.Cols.Item(lColIndex).TextAlign)
                        ColInfo.ColBackColor = .Cols(lColIndex).StyleDisplay.BackColor
                        ColInfo.ColFont = .Cols(lColIndex).StyleDisplay.Font
                        ColInfo.ColForeColor = .Cols(lColIndex).StyleDisplay.ForeColor
                        ColInfo.ColVisible = True
                        ColInfo.ColWidth = .Cols.Item(lColIndex).WidthDisplay + 1
                        Info.tag = ColInfo
                        ColInfoList.Add(Info)
                    End If
                    ' Value is set to 1 for each column that reaches here, whether or not
                    ' ColVisible lets it print.
                    Info.Value = 1

                    If ColInfo.ColVisible Then
                        i = RenderTable.Columns.Add
                        RenderTable.Columns(i).Width = ColInfo.ColWidth
                        If CurRow = 0 Then
                            Info = ColInfoList.Item(GridID & "-" & lColIndex.ToString.Trim)
                            ' Describe keeps, as text, the index of the render-table column this
                            ' grid column landed in. It is written only on the first call.
                            Info.Describe = i.ToString
                        End If
                        bPrintGrid = True
                        RenderTable.Columns.Item(i).StyleTableCell.TextAlignHorz = ColInfo.ColAlign
                        ' The 4-unit padding goes on the side the text is aligned to: the right
                        ' for right-aligned columns and the left for all others.
                        If ColInfo.ColAlign = C1.C1PrintDocument.AlignHorzEnum.Right Then
                            RenderTable.Columns.Item(i).StyleTableCell.Spacing.Right = 4
                        Else
                            RenderTable.Columns.Item(i).StyleTableCell.Spacing.Left = 4
                        End If
                        If lColIndex > 0 Then
                            RenderTable.Columns.Item(i).StyleTableCell.TextAngle = Grid.Cols(lColIndex - 1).DB_FilterIndex
                        End If
                    End If
                    If bPrintGrid Then
                        strColCaption = ""
                        ' 列标题
                        If Grid.ShowCaption Then
                            For lRow = 0 To .Rows.Fixed - 1
                                strText = .GetDataDisplay(lRow, lColIndex)
                                ' Cover printing blanks the printed header cells, but
                                ' strColCaption below still collects the real texts.
                                If PrintInfo.CoverPrint Then
                                    strText = ""
                                End If
                                RenderTable.Header.Cell(lRow, i).RenderText.Text = strText
                                RenderTable.Header.Cell(lRow, i).StyleTableCell.TextAlignHorz = ColInfo.ColFixedAlign
                                RenderTable.Header.Cell(lRow, i).StyleTableCell.Spacing.Top = PrintInfo.HeaderSpace
                                RenderTable.Header.Cell(lRow, i).StyleTableCell.Spacing.Bottom = PrintInfo.HeaderSpace
                                ' The texts of the fixed rows are joined with "|". For example,
                                ' fixed rows "Sales" and "Q1" give "Sales|Q1".
                                If strColCaption <> "" Then strColCaption = strColCaption + "|"
                                strColCaption = strColCaption + .GetDataDisplay(lRow, lColIndex)
                            Next
                        End If
                        ColInfo.ColCaption = strColCaption
                        ' AllCount sums the unscaled widths and is the base for ColFactor.
                        AllCount = AllCount + RenderTable.Columns(i).Width
                        lVisibleColCount = lVisibleColCount + 1
                    End If

                End If
            Next

            ' 不定列宽的处理
            If lVisibleColCount <> 0 Then
                PrintGrid = True
                ' With full width and auto width both set, columns are stretched or shrunk to the
                ' printable width minus Left. For example, AllCount 800, printable width 700 and
                ' Left 50 give 650 / 800 = 0.8125, so a 100-wide column prints 81.25 wide.
                If GridInfo.FullWidth And bAutoWidth Then
                    ColFactor = (doc.PrintableAreaSize.Width - Left) / AllCount
                Else
                    ' And binds tighter than Or, so this holds when auto width is off and either
                    ' full width is set or the grid is narrower than AllCount. Columns are then
                    ' scaled to Grid.Width - 1.
                    If Not bAutoWidth And GridInfo.FullWidth Or (Not bAutoWidth And Grid.Width < AllCount) Then
                        ColFactor = (Grid.Width - 1) / AllCount
                    Else
                        ' In all other cases columns are only shrunk, and only when they overflow
                        ' the printable width. If they fit, ColFactor stays 0.
                        If AllCount > doc.PrintableAreaSize.Width - Left Then
                            ColFactor = (doc.PrintableAreaSize.Width - Left) / AllCount
                        End If
                    End If
                End If
                ' A ColFactor of 0 means no scaling case applied, so the widths stay as cached.
                If ColFactor <> 0 Then
                    For lColIndex = 0 To RenderTable.Columns.Count - 1
                        RenderTable.Columns(lColIndex).Width = RenderTable.Columns(lColIndex).Width * ColFactor
                    Next

                End If
                ' 标题行的调整
                For lRowIndex = 0 To RenderTable.Header.Rows.Count - 1
                    If GridInfo.SpecifyHeaderFont Then
                        RenderTable.Header.Rows(lRowIndex).Height = FixedHeight
                    Else
                        ' Auto height can give a row less than FixedHeight, so the row is raised
                        ' to that minimum.
                        RenderTable.Header.Rows(lRowIndex).AutoHeight = True
                        If RenderTable.Header.Rows(lRowIndex).Height < FixedHeight Then
                            RenderTable.Header.Rows(lRowIndex).Height = FixedHeight
                        End If
                    End If
                Next
                ' 段落行的调整（每个段落第一行实现，以后不用）
                If (.Cols(0).Visible) Then
                    SpanCell(RenderTable.Header, 0, 0)
                    SpanCell(RenderTable.Header, 1, RenderTable.Columns.Count - 1)
                Else
                    SpanCell(RenderTable.Header, 0, RenderTable.Columns.Count - 1)
                End If
            End If
        End With
        ' PrintGrid is set only when lVisibleColCount is nonzero. Otherwise the function returns
        ' False.
        Return PrintGrid

    End Function


End Module
