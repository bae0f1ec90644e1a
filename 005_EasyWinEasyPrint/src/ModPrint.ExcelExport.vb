' Exports the rows of an EasyGrid to an Excel workbook through Office COM automation, after the
' user picks a file and, for an existing file, chooses between overwriting it and adding a new
' sheet. Row and column positions are tracked by two offsets that grow as the title, filter text
' and stacked header captions are written. Data, image, merge and footer passes then use those
' offsets. Temporary JPEG files carry image cells into the sheet. The COM objects are released
' once the save succeeds, fails or is skipped.
Imports System.Drawing.Imaging
Imports Microsoft.Office.Interop

Partial Module ModPrint
    ''' <summary>
    ''' Writes the title, filter text, captions, cell values or pictures, merges and footers, then
    ''' saves in the format picked by the file extension. FilterIndex preselects the dialog's file
    ''' type, where 1 is .xls and 2 is .xlsx.
    ''' </summary>
    Private Sub ExportExcelData(ByVal Title As String, _
                                    ByVal FilterText As String, _
                                    ByVal Grid As EasyGrid, _
                                    Optional ByVal ExportFooter As Boolean = True, _
                                    Optional ByVal ExportRowNumber As Boolean = True, _
                                    Optional ByVal DefaultFileName As String = Nothing, _
                                    Optional ByVal ExportDisplayText As Boolean = False, _
                                    Optional ByVal FilterIndex As Integer = 1)
        Dim dlg As New SaveFileDialog
        Dim i As Integer
        Dim j As Integer
        Dim ColNum As Integer
        Dim xlApp As Excel.Application
        Dim xlWorkSheet As Excel.Worksheet
        Dim mRowOffset As Integer
        Dim mColOffset As Integer
        Dim cptions() As String
        Dim cpt As Integer
        Dim r As Excel.Range
        Dim tmpPath As String
        Dim img As Image
        Dim f As String
        Dim imgFile As String
        dlg.FileName = DefaultFileName
        ' No overwrite prompt here, because an existing file is handled below by frmExportSheet,
        ' which offers overwrite or append-a-sheet.
        dlg.OverwritePrompt = False
        dlg.Filter = "Excel 97 文档(*.xls)|*.xls|Excel 2007 文档(*.xlsx)|*.xlsx|所有文件(*.*)|*.*"
        dlg.FilterIndex = FilterIndex
        Dim rs As DialogResult
        Try
            rs = dlg.ShowDialog
        Catch ex As Exception
            dlg.FileName = ""
            rs = dlg.ShowDialog
        End Try

        If rs <> DialogResult.OK Then
            dlg.Dispose()
            dlg = Nothing
            Exit Sub
        End If
        ' For an existing file, the form's default sheet name is DefaultFileName. Cancel on that
        ' form ends the export before Excel is started.
        If IO.File.Exists(dlg.FileName) Then
            Dim frm As New frmExportSheet
            frm.lblFileName.Text = dlg.FileName
            frm.txtSheetName.Text = DefaultFileName
            If frm.ShowDialog = DialogResult.Cancel Then
                frm.Dispose()
                frm = Nothing
                dlg.Dispose()
                dlg = Nothing
                Exit Sub
            End If
            xlApp = New Excel.ApplicationClass
            Try
                If frm.rdoOverWrite.Checked = True Then
                    ' Overwrite deletes the file and starts a fresh workbook, so the data goes
                    ' into its first sheet.
                    System.IO.File.Delete(dlg.FileName)
                    xlApp.Workbooks.Add()
                    xlWorkSheet = xlApp.Sheets(1)
                Else
                    xlApp.Workbooks.Open(dlg.FileName)
                    ' Appending opens the workbook and writes into a newly added sheet.
                    xlWorkSheet = xlApp.Sheets.Add
                    If frm.txtSheetName.Text <> "" Then
                        Try
                            ' A sheet lookup by a missing name throws, so the Catch is where a
                            ' free name gets applied. When a sheet with that name already exists,
                            ' the new sheet keeps Excel's default name.
                            If xlApp.Sheets(frm.txtSheetName.Text) Is Nothing Then
                                xlWorkSheet.Name = frm.txtSheetName.Text
                            End If
                        Catch ex As Exception
                            xlWorkSheet.Name = frm.txtSheetName.Text
                        End Try
                    End If
                End If
            Catch ex As Exception
                ' Any failure while opening or overwriting closes Excel and releases it before
                ' leaving. The Finally still disposes the form on this path.
                xlApp.Workbooks.Close()
                xlApp.Quit()
                If System.Runtime.InteropServices.Marshal.IsComObject(xlApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
                xlApp = Nothing
                MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "提示")
                dlg.Dispose()
                dlg = Nothing
                Exit Sub
            Finally
                frm.Dispose()
                frm = Nothing
            End Try
        Else
            xlApp = New Excel.ApplicationClass
            xlApp.Workbooks.Add()
            xlWorkSheet = xlApp.Sheets(1)
        End If

        ' Excel cells are 1-based. mRowOffset is the next free row and mColOffset is the first
        ' grid column, which becomes 2 when a row-number column is added.
        mRowOffset = 1 '表格都 Merg 了
        mColOffset = 1
        'header
        If Title <> "" Then
            xlWorkSheet.Cells(1, 1).Value = Title
            xlWorkSheet.Cells(1, 1).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            mRowOffset = 2
        End If
        If FilterText <> "" Then
            xlWorkSheet.Cells(mRowOffset, 1).Value = FilterText
            mRowOffset = mRowOffset + 1
        End If
        '设置行号和表头
        cpt = 0
        ' A caption split on "|" fills one header row per segment. For example, "Qty|Total" uses
        ' two rows. cpt keeps the deepest caption so every column's header block has the same
        ' height.
        If ExportRowNumber And Grid.ShowRowNumber Then
            cptions = Split(Grid.RowNumberCaption, "|")
            For i = 0 To cptions.Length - 1
                xlWorkSheet.Cells(mRowOffset + i, 1).Value = cptions(i)
            Next
            If cptions.Length > cpt Then cpt = cptions.Length
            mColOffset = 2
        End If
        ' ColNum counts only visible columns, so hidden grid columns leave no gap. Grid column i
        ' is FlexGrid column i+1 because the FlexGrid has one column ahead of the data columns.
        For i = 0 To Grid.Cols.Count - 1
            If Grid.Cols(i).Visible Then
                cptions = Split(Grid.Cols(i).Caption, "|")
                For j = 0 To cptions.Length - 1
                    xlWorkSheet.Cells(mRowOffset + j, ColNum + mColOffset).Value = cptions(j)
                Next
                If cptions.Length > cpt Then cpt = cptions.Length
                ' The display width is scaled by 7. A column 70 wide on screen becomes ColumnWidth
                ' 10.
                xlWorkSheet.Columns(ColNum + mColOffset).ColumnWidth = Grid.FlexGrid.Cols(i + 1).WidthDisplay / 7

                ' String columns copy the grid's word-wrap setting, and numeric columns take the
                ' grid column's Format as the Excel number format.
                Select Case Grid.Cols(i).FieldType
                    Case EasyGrid.Column.FieldTypeEnum.String, EasyGrid.Column.FieldTypeEnum.String
                        CType(xlWorkSheet.Columns(ColNum + mColOffset), Excel.Range).WrapText = Grid.FlexGrid.Cols(i + 1).Style.WordWrap
                    Case EasyGrid.Column.FieldTypeEnum.Numeric
                        CType(xlWorkSheet.Columns(ColNum + mColOffset), Excel.Range).NumberFormat = Grid.Cols(i).Format
                End Select
                ColNum = ColNum + 1
            End If
        Next
        For i = mRowOffset To mRowOffset + cpt - 1
            With CType(xlWorkSheet.Rows(i), Excel.Range)
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .WrapText = True
            End With
        Next
        ' Passes MergCells the header block, from the first caption row to the last caption row,
        ' across the exported columns.
        MergCells(xlWorkSheet, mRowOffset, 1, mRowOffset + cpt - 1, ColNum + 2)
        ' From here on, mRowOffset is the sheet row of the first data row.
        mRowOffset = mRowOffset + cpt
        If Title <> "" Then
            xlWorkSheet.Range(xlWorkSheet.Cells(1, 1), xlWorkSheet.Cells(1, ColNum + 1)).Merge()
        End If

        '导出内容...
        '处理临时目录
        tmpPath = Global.Easy.Win.EasyUser.My.Computer.FileSystem.SpecialDirectories.Temp & "\EasyOA\"
        If Not IO.Directory.Exists(tmpPath) Then
            IO.Directory.CreateDirectory(tmpPath)
        End If
        '先清除临时下的文件
        For Each f In Global.Easy.Win.EasyUser.My.Computer.FileSystem.GetFiles(tmpPath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
            Try
                IO.File.Delete(f)
            Catch ex As Exception
            End Try
        Next
        ' Grid row i is FlexGrid row i + Rows.Fixed. Its displayed height is divided by 1.3, so a
        ' row 26 high becomes RowHeight 20.
        For i = 0 To Grid.Rows.Count - 1
            xlWorkSheet.Rows(i + mRowOffset).RowHeight = Grid.FlexGrid.Rows(i + Grid.FlexGrid.Rows.Fixed).HeightDisplay / 1.3
            If ExportRowNumber And Grid.ShowRowNumber Then
                xlWorkSheet.Cells(i + mRowOffset, 1).Value = i + 1
            End If
            ColNum = 0
            For j = 0 To Grid.Cols.Count - 1
                If Grid.Cols(j).Visible Then
                    ' r is the target cell; image columns also use its position and size to place
                    ' the picture.
                    r = xlWorkSheet.Cells(i + mRowOffset, ColNum + mColOffset)
                    Select Case Grid.Cols(j).FieldType
                        Case EasyGrid.Column.FieldTypeEnum.Image            '图片
                            imgFile = ""
                            img = Grid.FlexGrid.GetCellImage(i + Grid.FlexGrid.Rows.Fixed, j + 1)
                            ' Without synchronous image loading, or with a standard editor, only
                            ' an image already shown in the cell is exported. An empty cell
                            ' exports nothing.
                            If Not Grid.SynLoadImage OrElse Grid.Cols(j).DB_EditorType = EasyGrid.Column.EditorTypeEnum.Standard Then
                                If Not img Is Nothing Then
                                    imgFile = tmpPath & System.Guid.NewGuid.ToString & ".jpg"
                                    img.Save(imgFile, ImageFormat.Jpeg)
                                End If
                            Else
                                ' Otherwise a non-empty cell value names a server file. If no
                                ' image is loaded, the file is downloaded to a temp path built
                                ' from the first "|" segment of DB_TempAttachFilter, a "/" and the
                                ' cell value.
                                If Grid.Item(i, j, EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "" Then
                                    If Not img Is Nothing Then
                                        imgFile = tmpPath & System.Guid.NewGuid.ToString & ".jpg"
                                        img.Save(imgFile, ImageFormat.Jpeg)
                                    Else
                                        f = GetSubString(Grid.Cols(j).DB_TempAttachFilter, "|", 1) & "/" & Grid.Item(i, j, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                        imgFile = tmpPath & System.Guid.NewGuid.ToString & ".jpg"
                                        DownloadServerFile(CnnMain, f, imgFile)
                                    End If
                                End If
                            End If
                            If imgFile <> "" Then
                                ' The picture sits 1 unit inside each cell edge, sized to the cell
                                ' rather than the image, and the temp file is deleted once it is
                                ' embedded.
                                xlWorkSheet.Shapes.AddPicture(imgFile, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, r.Left + 1, r.Top + 1, r.Width - 2, r.Height - 2)
                                System.IO.File.Delete(imgFile)
                            End If
                        Case Else
                            ' ExportDisplayText picks the formatted text shown in the grid instead
                            ' of the stored buffer value.
                            If ExportDisplayText Then
                                r.Value = Grid.ItemDisplay(i, j)
                            Else
                                r.Value = Grid.Item(i, j, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                            End If
                    End Select
                    ColNum = ColNum + 1
                End If
            Next
        Next
        '处理合并
        If Grid.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictRows Then
            ColNum = 0
            For j = 0 To Grid.Cols.Count - 1
                If Grid.Cols(j).Visible Then
                    If Grid.FlexGrid.Cols(j + 1).AllowMerging Then
                        MergCells(xlWorkSheet, mRowOffset, mColOffset + ColNum, mRowOffset + Grid.Rows.Count - 1, mColOffset + ColNum)
                    End If
                    ColNum = ColNum + 1
                End If
            Next
        End If
        '导出 Footer
        If ExportFooter And Grid.ShowFooter Then
            ' j is the data row count, so Footer1 lands on the first row after the data and
            ' Footer2 on the row after that.
            j = Grid.Rows.Count
            If ExportRowNumber And Grid.ShowRowNumber Then
                ' Each "|" segment of FooterText goes into the row-number column, one row per
                ' segment, starting at the Footer1 row. Empty segments leave their cell blank.
                For ColNum = 1 To GetSubStringN(Grid.FooterText, "|")
                    If GetSubString(Grid.FooterText, "|", ColNum) <> "" Then
                        xlWorkSheet.Cells(j + mRowOffset + ColNum - 1, 1).Value = GetSubString(Grid.FooterText, "|", ColNum)
                    End If
                Next
            End If
            ColNum = 0
            For i = 0 To Grid.Cols.Count - 1
                If Grid.Cols(i).Visible Then
                    If Grid.Cols(i).Footer1 <> "" Then
                        If ExportDisplayText Then
                            xlWorkSheet.Cells(j + mRowOffset, ColNum + mColOffset).Value = Grid.Cols(i).Footer1DisplayValue
                        Else
                            xlWorkSheet.Cells(j + mRowOffset, ColNum + mColOffset).Value = Grid.Cols(i).Footer1Value
                        End If
                    End If
                    If Grid.Cols(i).Footer2 <> "" Then
                        If ExportDisplayText Then
                            xlWorkSheet.Cells(j + 1 + mRowOffset, ColNum + mColOffset).Value = Grid.Cols(i).Footer2DisplayValue
                        Else
                            xlWorkSheet.Cells(j + 1 + mRowOffset, ColNum + mColOffset).Value = Grid.Cols(i).Footer2Value
                        End If

                    End If
                    ColNum = ColNum + 1
                End If
            Next
        End If
        Try
            ' The extension check is case-sensitive, so ".XLS" takes the .xlsx branch. On Excel
            ' version 12 or later the .xls path passes format code 56; older versions save with
            ' their default format.
            If IO.Path.GetExtension(dlg.FileName) = ".xls" Then
                If Val(xlApp.Version) >= 12 Then
                    xlWorkSheet.SaveAs(dlg.FileName, 56)
                Else
                    xlWorkSheet.SaveAs(dlg.FileName)
                End If
            Else
                ' Before version 12 a .xlsx cannot be written. Excel is closed without prompting,
                ' and the jump skips the save and the open-file question.
                If Val(xlApp.Version) < 12 Then
                    MsgBox("对不起，您的系统没有安装Offic 2007及以上版本，所以无法导出2007格式的文档！", MsgBoxStyle.Information, "提示")
                    xlApp.DisplayAlerts = False
                    xlApp.Workbooks.Close()
                    xlApp.Quit()
                    GoTo DoNext
                End If
                xlWorkSheet.SaveAs(dlg.FileName, 51)
            End If
            ' The workbook is closed before the file is offered for opening, so the opened copy is
            ' not the one held by this automation instance.
            xlApp.Workbooks.Close()
            If MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt22", "已成功导出到文档") & dlg.FileName & EasyUser.GetLanguageText("Basic.ModBase.Prompt23", "，是否打开该文档？"), MsgBoxStyle.YesNo Or MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                Process.Start(dlg.FileName)
            End If
        Catch ex As Exception
            MsgBox("保存文档失败，原因：" & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "提示")
        End Try
DoNext:
        ' Both the sheet and the application COM references are released on every path that
        ' reaches here, including the skipped-save jump.
        If System.Runtime.InteropServices.Marshal.IsComObject(xlWorkSheet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlWorkSheet)
        If System.Runtime.InteropServices.Marshal.IsComObject(xlApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
        xlApp = Nothing
        dlg.Dispose()
        dlg = Nothing
    End Sub


End Module
