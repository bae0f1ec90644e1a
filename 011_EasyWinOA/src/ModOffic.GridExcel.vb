' Fills an Excel template stored in the database with values from a grid and from query
' parameters, then saves the result as a workbook the user picks. ExportToExcelForGrid runs in
' steps chosen by ExportStep. A value of zero or less sets up: it loads the template, opens it in
' Excel, picks the target file and reads the field definitions, and the default -1 also fills and
' saves in the same call. Step 1 pastes the copied template range again below the previous output
' and fills that block. Step 2 only saves and releases Excel. ExcelApp, Sheet, drFile, dtOut1,
' dtOut2, Offset_Row, tmpPath, RestoreOldFile and the static tmpFile are kept outside a single
' call, so steps 1 and 2 rely on an earlier call with ExportStep 0 in the same run.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop


Partial Module ModOffic
#Region "导出信息表格到Excel"
    ''' <summary>
    ''' Single-value fields are written once at their template address, shifted by Offset_Row.
    ''' Multi-line fields get one sheet row per grid row. Space_row is the number of blank rows step
    ''' 1 leaves between blocks.
    ''' </summary>
    Public Sub ExportToExcelForGrid(ByVal QueryID As String, ByVal QueryType As Short, ByVal Grid As EasyGrid, ByVal FilterDesc As String, ByVal Paras As Easy.Win.EasyWhere.ParameterCollection, _
                                     ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean, _
                                     Optional ByVal ExportStep As Short = -1, Optional ByVal Space_row As Integer = 1)
        ' Static, so a step 2 call still knows the temporary template path, and also the backup
        ' path built from it at the restore points.
        Static tmpFile As String
        Dim DocInfoName As String

        ' Setup runs only for ExportStep 0 or -1. Steps 1 and 2 reuse the opened workbook, sheet
        ' and field tables.
        If ExportStep <= 0 Then
            ' Without a template id, the user picks one in frmModelSel. If the dialog is
            ' cancelled, DocInfoID stays empty and the method returns before Excel is started.
            If DocInfoID = "" Then
                Dim frmModelSel As New frmModelSel
                frmModelSel.SrcID = QueryID
                frmModelSel.SrcType = QueryType
                frmModelSel.ModelType = "excelexport"
                frmModelSel.DefModelVisible = True
                If frmModelSel.ShowDialog = DialogResult.OK Then
                    ' The template id travels in the Tag of the first selected list item. Its text
                    ' becomes the default save name.
                    DocInfoID = frmModelSel.ListView1.SelectedItems(0).Tag
                    DocInfoName = frmModelSel.ListView1.SelectedItems(0).Text
                End If
                frmModelSel.Dispose()
                frmModelSel = Nothing
                If DocInfoID = "" Then Exit Sub
            Else
                ' The quote doubling keeps the id inside the SQL string literal. The same is done
                ' for every query below.
                DocInfoName = Cnn.GetSingleValue("Select FDocInfoName from t_OA_DocInfo Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
            End If
            ' Stops silently when the template has no file row or no stored content.
            drFile = Cnn.GetSingleRow("Select * from t_OA_Files Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
            If drFile Is Nothing Then Exit Sub
            If IsDBNull(drFile.Item("FFileContent")) Then
                Exit Sub
            End If
            '临时目录
            tmpPath = My.Computer.FileSystem.SpecialDirectories.Temp + "\EasyOA\"
            '如果取不到，则创建目录
            If Not Directory.Exists(tmpPath) Then
                Directory.CreateDirectory(tmpPath)
            End If
            '删除临时目录下的所有文件
            For Each oldFile As String In My.Computer.FileSystem.GetFiles(tmpPath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                Try
                    IO.File.Delete(oldFile)
                Catch ex As Exception
                    MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End Try
            Next

            ' A new GUID name per export, so the template copy never collides with an earlier one.
            tmpFile = tmpPath & Guid.NewGuid.ToString & "." & drFile("FFileExtension")
            IO.File.WriteAllBytes(tmpFile, drFile.Item("FFileContent"))    '将文档内容写入临时文件

            ' OverwritePrompt is off because an existing target is handled by frmExportSheet
            ' below.
            If ShowSaveAsDialog OrElse FileName = "" Then
                Dim saveFileDialog1 As New SaveFileDialog
                saveFileDialog1.OverwritePrompt = False
                saveFileDialog1.Filter = "Excel 97 文档(*.xls)|*.xls|Excel 2007 文档(*.xlsx)|*.xlsx"
                ' Preselects the 2007 filter when the stored template is .xlsx, so the default
                ' save format follows the template.
                If drFile.Item("FFileExtension") = ".xlsx" Then
                    saveFileDialog1.FilterIndex = 2
                End If
                saveFileDialog1.FileName = DocInfoName
                If saveFileDialog1.ShowDialog = DialogResult.OK Then
                    FileName = saveFileDialog1.FileName
                    ' An existing target file gives the user a choice between replacing it and
                    ' adding a sheet to it. Cancel ends the export.
                    If IO.File.Exists(FileName) Then
                        Dim Dialog As New frmExportSheet
                        Dialog.lblFileName.Text = saveFileDialog1.FileName
                        If Dialog.ShowDialog = DialogResult.Cancel Then
                            Dialog.Dispose()
                            Dialog = Nothing
                            saveFileDialog1.Dispose()
                            saveFileDialog1 = Nothing
                            Exit Sub
                        End If
                        Try
                            ' In the overwrite branch, the template's used range is put on the
                            ' clipboard here, and step 1 later pastes that copy for each further
                            ' block.
                            If Dialog.rdoOverWrite.Checked Then
                                IO.File.Delete(saveFileDialog1.FileName)
                                ExcelApp = New Excel.Application
                                ExcelApp.Workbooks.Open(tmpFile)
                                Sheet = ExcelApp.Sheets(1)
                                SheetUsedRange = Sheet.UsedRange
                                SheetUsedRange.Copy()
                                UsedBottomRange = SheetUsedRange.Rows(SheetUsedRange.Rows.Count)
                            Else
                                ' The add-sheet branch renames the template sheet "easytemp" and
                                ' copies its used range. Sheets.Add with the existing file's path
                                ' as Type brings that file's sheets into this workbook, and the
                                ' last sheet becomes the target.
                                ExcelApp = New Excel.Application
                                ExcelApp.Workbooks.Open(tmpFile)
                                ExcelApp.Sheets(1).Name = "easytemp"
                                ExcelApp.Sheets(1).UsedRange.Copy()
                                ExcelApp.Sheets.Add(Type:=saveFileDialog1.FileName)
                                Sheet = ExcelApp.Sheets(ExcelApp.Sheets.Count)

                                Dim NewSheetName As String = Trim(Dialog.txtSheetName.Text)
                                ' Uses the typed sheet name when it is non-empty and free.
                                ' Otherwise it tries "Sheet" plus the sheet count and counts up,
                                ' so with 3 sheets and a "Sheet3" already present it ends at
                                ' "Sheet4".
                                If NewSheetName <> "" AndAlso Not SheetExists(ExcelApp, NewSheetName) Then
                                    Sheet.Name = NewSheetName
                                Else
                                    Dim k As Integer
                                    k = ExcelApp.Sheets.Count
                                    Do
                                        NewSheetName = "Sheet" & k
                                        If Not SheetExists(ExcelApp, NewSheetName) Then
                                            Sheet.Name = NewSheetName
                                            Exit Do
                                        End If
                                        k = k + 1
                                    Loop
                                End If

                                ' The old file is backed up as tmpFile followed by its file name,
                                ' for example "…\<guid>.xlsReport.xls", then deleted so SaveAs can
                                ' write. The backup is moved back if saving fails or the .xlsx
                                ' format is unsupported.
                                RestoreOldFile = True
                                IO.File.Copy(saveFileDialog1.FileName, tmpFile & IO.Path.GetFileName(saveFileDialog1.FileName))
                                IO.File.Delete(saveFileDialog1.FileName)
                            End If
                        Catch ex As Exception
                            ExcelApp = Nothing
                            MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                            Exit Sub
                        Finally
                            Dialog.Dispose()
                            Dialog = Nothing
                        End Try
                    Else
                        ' A new target file: the template's first sheet is filled directly, with
                        ' no clipboard copy made.
                        ExcelApp = New Excel.Application
                        ExcelApp.Workbooks.Open(tmpFile)
                        Sheet = ExcelApp.Sheets(1)
                    End If
                Else
                    ' A cancelled save dialog clears FileName, so the check below ends the call.
                    FileName = ""
                End If
                saveFileDialog1.Dispose()
                saveFileDialog1 = Nothing
            Else
                ExcelApp = New Excel.Application
                ExcelApp.Workbooks.Open(tmpFile)
                Sheet = ExcelApp.Sheets(1)
            End If

            If FileName = "" Then Exit Sub
            ' The first block uses the template addresses unchanged.
            Offset_Row = 0
        End If
        Try
            ' Step 2 skips filling and only saves.
            If ExportStep <> 2 Then

                '复制粘贴数据
                If ExportStep = 1 Then
                    ' Offset_Row points at the last used row of the previous block, so the paste
                    ' starts Space_row rows below it. Example: Offset_Row 20 and Space_row 1 give
                    ' 21, the paste starts at A22, and a template address B3 maps to row 3+21=24.
                    Offset_Row = Offset_Row + Space_row
                    Sheet.Paste(Sheet.Cells(Offset_Row + 1, 1))
                End If
                '导出单值区域
                If ExportStep <= 0 Then
                    ' Single-value field definitions are read only at setup and kept in dtOut1 for
                    ' later steps.
                    dtOut1 = Cnn.GetDataTable("Select * from t_OA_Files_Fields Where FFileID='" & Replace(drFile("FFileID").ToString(), "'", "''") & "' And FMultiLine=0")
                End If

                Dim Fields() As String
                Dim theRange As Excel.Range, tRange, bRange As Excel.Range
                Dim StartRowNum As Integer
                Dim StartColName As Object
                '填充单值区域数据
                For Each drField As DataRow In dtOut1.Rows
                    ' FFieldName is a cell address such as "B3" or a range such as "B3:D4".
                    ' GetRowAndColLocate gives the position where the row digits start, so for
                    ' "B3" it gives 2, Mid yields row "3" and Left yields column "B". The row
                    ' string plus Offset_Row is added numerically.
                    Fields = Split(drField("FFieldName"), ":")
                    If Fields.Length = 1 Then
                        StartRowNum = GetRowAndColLocate(drField("FFieldName"))
                        theRange = Sheet.Cells(Mid(drField("FFieldName"), StartRowNum) + Offset_Row, Left(drField("FFieldName"), StartRowNum - 1))
                    Else
                        StartRowNum = GetRowAndColLocate(Fields(0))
                        tRange = Sheet.Cells(Mid(Fields(0), StartRowNum) + Offset_Row, Left(Fields(0), StartRowNum - 1))
                        StartRowNum = GetRowAndColLocate(Fields(1))
                        bRange = Sheet.Cells(Mid(Fields(1), StartRowNum) + Offset_Row, Left(Fields(1), StartRowNum - 1))
                        theRange = Sheet.Range(tRange, bRange)
                    End If
                    '检查数据来源表达式
                    Select Case True
                        Case LCase(drField("FSrcField")) = "@filterdesc"
                            theRange.Value = FilterDesc
                        Case Left(drField("FSrcField"), 1) = "@"
                            '由于行可能会发生插入，所以如果单元格已经填入数据，先返回单元格的值，再进行数据设置
                            If theRange.Item(1, 1).Value = Nothing Then
                                ' A matching query parameter's description wins over a system
                                ' variable of the same name.
                                If Not Paras Is Nothing AndAlso Paras.IndexOf(drField("FSrcField")) >= 0 Then
                                    theRange.Value = Paras.Item((drField("FSrcField"))).Descript
                                Else
                                    theRange.Value = EasyWhere.GetSysVariableValue(drField("FSrcField"), True, EasyFC.FieldType.String)
                                End If
                            Else
                                ' A cell that already holds template text is rewritten by
                                ' SetCellTextForGrid from its existing value, not overwritten.
                                theRange.Value = SetCellTextForGrid(theRange.Item(1, 1).Value, drField, Paras, FilterDesc, Grid, Grid.Row)
                            End If
                        Case Left(drField("FSrcField"), 1) = "["     '根据参数之前的描述来设置值
                            If theRange.Item(1, 1).Value = Nothing Then
                                Dim ParaName As String
                                ' Strips the first and last characters, so "[Dept]" looks up
                                ' parameter "Dept". Nothing is written when the parameter is
                                ' absent.
                                ParaName = Mid(drField("FSrcField"), 2, Len(drField("FSrcField")) - 2)
                                If Not Paras Is Nothing AndAlso Paras.IndexOf(ParaName) >= 0 Then
                                    theRange.Value = Paras(ParaName).Descript
                                End If
                            Else
                                theRange.Value = SetCellTextForGrid(theRange.Item(1, 1).Value, drField, Paras, FilterDesc, Grid, Grid.Row)
                            End If
                        Case Else
                            Select Case drField("FDataType")
                                ' Fields of data type 6 are placed as pictures over the target
                                ' range instead of being written as cell values.
                                Case 6
                                    Dim tempFile As String
                                    Dim Image1 As Image
                                    Dim oRow As Integer
                                    tempFile = ""
                                    oRow = -1
                                    ' "row:N" takes the 1-based grid row N, so "row:3" reads index
                                    ' 2. Any other expression uses the grid's current row.
                                    If Left(LCase(drField("FExpression")), 4) = "row:" Then
                                        oRow = Val(Mid(drField("FExpression"), 5)) - 1
                                    Else
                                        oRow = Grid.Row
                                    End If
                                    If oRow >= 0 AndAlso oRow < Grid.Rows.Count Then
                                        ' FlexGrid indexes count the fixed header rows, and its
                                        ' columns are one higher than the index the grid's own
                                        ' IndexOf returns.
                                        Image1 = Grid.FlexGrid.GetCellImage(oRow + Grid.FlexGrid.Rows.Fixed, Grid.Cols.IndexOf(drField("FSrcField"), True) + 1)
                                        ' With SynLoadImage and a non-standard editor, the cell
                                        ' value is a stored file name. The displayed image is
                                        ' saved if it is loaded. If it is not, the file is
                                        ' downloaded from a path built from a piece of the
                                        ' column's DB_TempAttachFilter, a "/", and that name.
                                        If Grid.SynLoadImage AndAlso Grid.Cols.Item(drField("FSrcField")).DB_EditorType <> EasyGrid.Column.EditorTypeEnum.Standard Then
                                            If Grid.Item(oRow, drField("FSrcField"), 0, True) <> "" Then
                                                If Not Image1 Is Nothing Then
                                                    tempFile = tmpPath & Guid.NewGuid.ToString & ".jpg"
                                                    Image1.Save(tempFile, Imaging.ImageFormat.Jpeg)
                                                Else
                                                    Dim filename1 As String = EasyFC.GetSubString(Grid.Cols.Item(drField("FSrcField")).DB_TempAttachFilter, "|", 1) & "/" & Grid.Item(oRow, drField("FSrcField"), 0, True)
                                                    tempFile = tmpPath & Guid.NewGuid.ToString & ".jpg"
                                                    EasyFC.DownloadServerFile(Cnn, filename1, tempFile)
                                                End If
                                            End If
                                        ElseIf Not Image1 Is Nothing Then
                                            tempFile = tmpPath & Guid.NewGuid.ToString & ".jpg"
                                            Image1.Save(tempFile, Imaging.ImageFormat.Jpeg)
                                        End If
                                    End If

                                    If tempFile <> "" Then
                                        ' The picture is inset one point on each side of the
                                        ' range, embedded rather than linked. Its temp file is
                                        ' deleted right after.
                                        Sheet.Shapes.AddPicture(tempFile, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, theRange.Left + 1, theRange.Top + 1, theRange.Width - 2, theRange.Height - 2)
                                        IO.File.Delete(tempFile)
                                    End If
                                Case Else
                                    ' Without a current grid row, these fields are left unwritten.
                                    If Grid.Row >= 0 Then
                                        If theRange.Item(1, 1).Value = Nothing Then
                                            Select Case True
                                                ' An empty expression copies the grid column of that
                                                ' name when it exists. Otherwise it falls back to a
                                                ' system variable.
                                                Case drField("FExpression") = ""
                                                    If Grid.Cols.IndexOf(drField("FSrcField"), False) >= 0 Then
                                                        theRange.Value = GetFormatedText(Grid.Item(Nothing, drField("FSrcField"), 0, True), drField("FFillExpress"), drField("FDataType"))
                                                    Else
                                                        theRange.Value = GetFormatedText(EasyWhere.GetSysVariableValue(drField("FSrcField"), True, EasyFC.FieldType.String), drField("FFillExpress"), drField("FDataType"))
                                                    End If
                                                Case LCase(drField("FExpression")) = "footer1()"
                                                    theRange.Value = GetFormatedText(Grid.Cols.Item(drField("FSrcField")).Footer1Value, drField("FFillExpress"), drField("FDataType"))
                                                Case LCase(drField("FExpression")) = "footer2()"
                                                    theRange.Value = GetFormatedText(Grid.Cols.Item(drField("FSrcField")).Footer2Value, drField("FFillExpress"), drField("FDataType"))
                                                Case Left(LCase(drField("FExpression")), 4) = "row:"
                                                    Dim ERow As String
                                                    ERow = Mid(drField("FExpression"), 5)
                                                    ' "row:N" with no dash fills one cell from grid row
                                                    ' N. A grid row outside the grid's range writes
                                                    ' nothing.
                                                    If ERow.IndexOf("-") = -1 Then
                                                        Dim rowNo As Integer
                                                        rowNo = Val(ERow) - 1
                                                        If rowNo >= 0 AndAlso rowNo < Grid.Rows.Count Then
                                                            theRange.Value = GetFormatedText(Grid.Item(rowNo, drField("FSrcField"), 0, True), drField("FFillExpress"), drField("FDataType"))
                                                        End If
                                                    Else
                                                        ' "row:N-M" fills M-N+1 cells down from the range's
                                                        ' first cell, taking grid rows from index 0 onward.
                                                        ' Val stops at the dash, so "row:2-4" fills three
                                                        ' cells from grid rows 0, 1 and 2. Cells that
                                                        ' already hold a formula or value are skipped, and
                                                        ' grid rows past the end are skipped.
                                                        Dim startRow, endRow, EMRowCount As Integer
                                                        startRow = Val(ERow)
                                                        endRow = Val(ERow.Substring(ERow.IndexOf("-") + 1))
                                                        EMRowCount = 0
                                                        Do While startRow <= endRow
                                                            If EMRowCount < Grid.Rows.Count Then
                                                                With Sheet.Cells(theRange.Row + EMRowCount, theRange.Column)
                                                                    If .Formula = "" Then
                                                                        .Value = GetFormatedText(Grid.Item(EMRowCount, drField("FSrcField"), 0, True), drField("FFillExpress"), drField("FDataType"))
                                                                    End If
                                                                End With
                                                            End If
                                                            EMRowCount = EMRowCount + 1
                                                            startRow = startRow + 1
                                                        Loop
                                                    End If
                                                Case Else
                                                    ' Any other expression has its parameters filled in
                                                    ' by SetPara, then is evaluated by the grid against
                                                    ' the current row.
                                                    theRange.Value = GetFormatedText(Grid.GetExpressionValue(SetPara(drField("FExpression"), Paras), Grid.Row), drField("FFillExpress"), drField("FDataType"))
                                            End Select
                                        Else
                                            theRange.Value = SetCellTextForGrid(theRange.Item(1, 1).Value, drField, Paras, FilterDesc, Grid, Grid.Row)
                                        End If
                                    End If
                            End Select
                    End Select
                Next

                If ExportStep <= 0 Then
                    ' Multi-line field definitions are likewise read once at setup, into dtOut2.
                    dtOut2 = Cnn.GetDataTable("Select * from t_OA_Files_Fields Where FFileID='" & Replace(drFile("FFileID").ToString(), "'", "''") & "' And FMultiLine=1")
                End If
                '数据区导出处理
                Dim FirstRow As Boolean = True

                Dim fRange As Excel.Range
                Dim RowNum, RangeOffset_Row As Integer
                For Each drField As DataRow In dtOut2.Rows
                    Fields = Split(drField("FFieldName"), ":")
                    If Fields.Length = 1 Then
                        StartRowNum = GetRowAndColLocate(Fields(0))
                        RangeOffset_Row = Mid(Fields(0), StartRowNum) + Offset_Row
                        StartColName = Left(Fields(0), StartRowNum - 1)
                        fRange = Sheet.Cells(RangeOffset_Row, StartColName)
                    Else
                        StartRowNum = GetRowAndColLocate(Fields(0))
                        RangeOffset_Row = Mid(Fields(0), StartRowNum) + Offset_Row
                        StartColName = Left(Fields(0), StartRowNum - 1)
                        tRange = Sheet.Cells(Mid(Fields(0), StartRowNum) + Offset_Row, Left(Fields(0), StartRowNum - 1))
                        StartRowNum = GetRowAndColLocate(Fields(1))
                        bRange = Sheet.Cells(Mid(Fields(1), StartRowNum) + Offset_Row, Left(Fields(1), StartRowNum - 1))
                        fRange = Sheet.Range(tRange, bRange)
                    End If


                    If FirstRow Then
                        '插入多行
                        Sheet.Rows(RangeOffset_Row).Copy()
                        For RowNum = 1 To Grid.Rows.Count - 1
                            Sheet.Rows(RangeOffset_Row + RowNum).Insert()
                            Sheet.Rows(RangeOffset_Row + RowNum).Copy()
                        Next
                    End If

                    ' An empty grid writes nothing for this field.
                    For RowNum = 0 To Grid.Rows.Count - 1
                        If RowNum > 0 Then
                            ' From the second row on, only the start column's cell of the next row
                            ' is addressed, even when the field names a range.
                            fRange = Sheet.Cells(RangeOffset_Row + RowNum, StartColName)
                        End If
                        '检查数据来源表达式
                        Select Case True
                            Case LCase(drField("FSrcField")) = "@filterdesc"
                                fRange.Value = FilterDesc
                            ' Writes the 1-based row number.
                            Case LCase(drField("FSrcField")) = "@rowno"
                                fRange.Value = RowNum + 1
                            Case Left(drField("FSrcField"), 1) = "@"
                                If Not Paras Is Nothing AndAlso Paras.IndexOf(drField("FSrcField")) >= 0 Then
                                    fRange.Value = Paras.Item((drField("FSrcField"))).Descript
                                Else
                                    fRange.Value = EasyWhere.GetSysVariableValue(drField("FSrcField"), True, EasyFC.FieldType.String)
                                End If
                            Case Else
                                Select Case drField("FDataType")
                                    Case 6
                                        Dim tempFile As String
                                        Dim Image1 As Image
                                        tempFile = ""
                                        Image1 = Grid.FlexGrid.GetCellImage(RowNum + Grid.FlexGrid.Rows.Fixed, Grid.Cols.IndexOf(drField("FSrcField"), True) + 1)
                                        If Grid.SynLoadImage AndAlso Grid.Cols.Item(drField("FSrcField")).DB_EditorType <> EasyGrid.Column.EditorTypeEnum.Standard Then
                                            If Grid.Item(RowNum, drField("FSrcField"), 0, True) <> "" Then
                                                If Not Image1 Is Nothing Then
                                                    tempFile = tmpPath & Guid.NewGuid.ToString & ".jpg"
                                                    Image1.Save(tempFile, Imaging.ImageFormat.Jpeg)
                                                Else
                                                    Dim filename1 As String = EasyFC.GetSubString(Grid.Cols.Item(drField("FSrcField")).DB_TempAttachFilter, "|", 1) & "/" & Grid.Item(RowNum, drField("FSrcField"), 0, True)
                                                    tempFile = tmpPath & Guid.NewGuid.ToString & ".jpg"
                                                    EasyFC.DownloadServerFile(Cnn, filename1, tempFile)
                                                End If
                                            End If
                                        ElseIf Not Image1 Is Nothing Then
                                            tempFile = tmpPath & Guid.NewGuid.ToString & ".jpg"
                                            Image1.Save(tempFile, Imaging.ImageFormat.Jpeg)
                                        End If

                                        If tempFile <> "" Then
                                            Sheet.Shapes.AddPicture(tempFile, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, fRange.Left + 1, fRange.Top + 1, fRange.Width - 2, fRange.Height - 2)
                                            IO.File.Delete(tempFile)
                                        End If
                                    Case Else
                                        ' Existing cell text is kept and passed through
                                        ' SetCellTextForGrid with this row's index, as in the
                                        ' single-value area.
                                        If fRange.Item(1, 1).Value Is Nothing Then
                                            Select Case LCase(drField("FExpression"))
                                                Case "footer1()"
                                                    fRange.Value = GetFormatedText(Grid.Cols.Item(drField("FSrcField")).Footer1Value, drField("FFillExpress"), drField("FDataType"))
                                                Case "footer2()"
                                                    fRange.Value = GetFormatedText(Grid.Cols.Item(drField("FSrcField")).Footer2Value, drField("FFillExpress"), drField("FDataType"))
                                                Case ""
                                                    If Grid.Cols.IndexOf(drField("FSrcField"), False) >= 0 Then
                                                        fRange.Value = GetFormatedText(Grid.Item(RowNum, drField("FSrcField"), 0, True), drField("FFillExpress"), drField("FDataType"))
                                                    Else
                                                        fRange.Value = GetFormatedText(EasyWhere.GetSysVariableValue(drField("FSrcField"), True, EasyFC.FieldType.String), drField("FFillExpress"), drField("FDataType"))
                                                    End If
                                                Case Else
                                                    fRange.Value = GetFormatedText(Grid.GetExpressionValue(SetPara(drField("FExpression"), Paras), RowNum), drField("FFillExpress"), drField("FDataType"))
                                            End Select
                                        Else
                                            fRange.Value = SetCellTextForGrid(fRange.Item(1, 1).Value, drField, Paras, FilterDesc, Grid, RowNum)
                                        End If
                                End Select
                        End Select
                    Next

                    FirstRow = False
                    ' When the grid's AllowMerging is 2 and this column allows merging, the
                    ' column's block of grid rows is merged via MergCells.
                    If Grid.FlexGrid.AllowMerging = 2 AndAlso Grid.FlexGrid.Cols.Item(drField("FSrcField")).AllowMerging Then
                        MergCells(Sheet, RangeOffset_Row, fRange.Column, RangeOffset_Row + Grid.Rows.Count - 1, fRange.Column)
                    End If
                Next
                ' Moves the template addresses for the next step to the last used row, past this
                ' block and the rows this grid added.
                Offset_Row = Sheet.UsedRange.Row + Sheet.UsedRange.Rows.Count - 1
            End If

            ' Saving happens only for the one-call export (-1) or the final step (2). Step 0 and
            ' step 1 leave the workbook open for the next call.
            If ExportStep = -1 OrElse ExportStep = 2 Then
                dtOut1.Dispose()
                dtOut1 = Nothing
                dtOut2.Dispose()
                dtOut2 = Nothing
                Sheet.Application.ActiveWindow.Zoom = 100
                If Path.GetExtension(FileName) = ".xlsx" Then
                    ' Saving as .xlsx needs an Excel version of 12 or later. Otherwise the backup
                    ' is restored and Exit Try skips saving, jumping to the COM release below.
                    If Val(ExcelApp.Version) < 12 Then
                        MsgBox("对不起，您的系统没有安装Offic 2007及以上版本，所以无法导出2007格式的文档！", MsgBoxStyle.Information, "提示")
                        If RestoreOldFile AndAlso IO.File.Exists(tmpFile & IO.Path.GetFileName(FileName)) Then
                            IO.File.Move(tmpFile & IO.Path.GetFileName(FileName), FileName)
                        End If
                        Exit Try
                    End If
                    Sheet.SaveAs(FileName, Excel.XlFileFormat.xlOpenXMLWorkbook)
                ElseIf drFile("FFileExtension") = ".xlsx" Then
                    Sheet.SaveAs(FileName, Excel.XlFileFormat.xlExcel8)
                Else
                    Sheet.SaveAs(FileName)
                End If

                ExcelApp.Workbooks.Close()
                If OpenPrompt Then
                    If MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt22", "已成功导出到文档") & FileName & EasyUser.GetLanguageText("Basic.ModBase.Prompt23", "，是否打开该文档？"), MsgBoxStyle.Information Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                        ' Opens the saved file with its associated program.
                        Process.Start(FileName)
                    End If
                End If
            End If
        Catch ex As Exception
            ' On any failure, the backed-up target file is moved back. Excel is closed and
            ' released, and the error is shown.
            If RestoreOldFile AndAlso IO.File.Exists(tmpFile & IO.Path.GetFileName(FileName)) Then
                IO.File.Move(tmpFile & IO.Path.GetFileName(FileName), FileName)
            End If
            ExcelApp.Workbooks.Close()
            If System.Runtime.InteropServices.Marshal.IsComObject(Sheet) Then Marshal.ReleaseComObject(Sheet)
            If System.Runtime.InteropServices.Marshal.IsComObject(ExcelApp) Then Marshal.ReleaseComObject(ExcelApp)
            MsgBox("保存文档失败，原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try

        ' COM objects are released only after the final step, since earlier steps leave Sheet and
        ' ExcelApp for the next call.
        If ExportStep = -1 OrElse ExportStep = 2 Then
            If System.Runtime.InteropServices.Marshal.IsComObject(Sheet) Then Marshal.ReleaseComObject(Sheet)
            If System.Runtime.InteropServices.Marshal.IsComObject(ExcelApp) Then Marshal.ReleaseComObject(ExcelApp)
        End If
    End Sub
#End Region

End Module
