' Fills an Excel or Word template stored in the database with data from a basic-data editor or a
' data window, and saves the result as a document the user picks. Templates are rows of
' t_OA_DocInfo matched by source ID, source type and node type; when several match, frmModelSel
' lets the user choose one. ExportToExcelForBasicEditor loads the template bytes from t_OA_Files
' into a temp folder and opens them through Excel automation. It places each mapped field value or
' image into its cell or area, then saves in the format the target extension calls for.
' ExportToOfficForDataWindow only resolves a template and passes it to the Excel or Word
' data-window export by its node type. ExcelApp and Sheet are not declared here, so they hold
' Excel state at module level.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyReport
Imports EasyFC
Imports System.IO
Imports Easy.Win.Input

Partial Module ModOffic

    ''' <summary>
    ''' Empty DocInfoID means the template is found from ItemClassID, and an empty FileName forces
    ''' the save dialog. The method returns silently when the template, its file content or the
    ''' target name is missing.
    ''' </summary>
    Public Sub ExportToExcelForBasicEditor(ByVal ItemClassID As String, ByVal DataEditor As BasicDataEditor, ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        If DataEditor.BasicDataWindow IsNot Nothing Then
            ' With a data window the export is delegated using fixed arguments: query type Basic,
            ' no DocInfoID, save dialog shown, no file name, open prompt on. The caller's
            ' DocInfoID, ShowSaveAsDialog, FileName and OpenPrompt are not passed on.
            ExportToExcelForDataWindow(ItemClassID, Easy.Win.EasyWhere.QueryTypeEnum.Basic, DataEditor.BasicDataWindow, "", True, "", True)
            Exit Sub
        End If

        Dim DocInfoName As String
        If DocInfoID = "" Then
            ' Source type 3 with node type excelexport selects the Excel templates of this item
            ' class; quotes are doubled so the ID stays inside the SQL literal.
            Dim DocTable As DataTable = Cnn.GetDataTable("Select FDocInfoID,FDocInfoName from t_OA_DocInfo Where FSrcID='" & Replace(ItemClassID, "'", "''") & "' And FSrcType=3 And FNodeType='excelexport'")
            If DocTable.Rows.Count = 1 Then
                DocInfoID = CType(DocTable.Rows(0).Item("FDocInfoID"), String)
                DocInfoName = CType(DocTable.Rows(0).Item("FDocInfoName"), String)
            ElseIf DocTable.Rows.Count > 1 Then
                ' With two or more templates the user picks one; the list item's Tag holds the ID
                ' and its Text the name. On cancel DocInfoID stays empty and the check below ends
                ' the method.
                Dim ModelSelDlg As New frmModelSel
                ModelSelDlg.SrcID = ItemClassID
                ModelSelDlg.SrcType = 3
                ModelSelDlg.ModelType = "excelexport"
                If ModelSelDlg.ShowDialog = DialogResult.OK Then
                    DocInfoID = CType(ModelSelDlg.ListView1.SelectedItems(0).Tag, String)
                    DocInfoName = ModelSelDlg.ListView1.SelectedItems(0).Text
                End If
                ModelSelDlg.Dispose()
                ModelSelDlg = Nothing
            Else
                MsgBox("请设置导出Excel模板！", MsgBoxStyle.Information, "提示")
            End If
            DocTable.Dispose()
            DocTable = Nothing
            If DocInfoID = "" Then
                Exit Sub
            End If
        Else
            DocInfoName = CType(Cnn.GetSingleValue("Select FDocInfoName from t_OA_DocInfo Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'"), String)
        End If


        ' The template is the FFileContent blob of t_OA_Files; a missing row or a null blob ends
        ' the export without a message.
        Dim FilesRow As DataRow = Cnn.GetSingleRow("Select * from t_OA_Files Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
        If FilesRow Is Nothing Then
            Exit Sub
        Else
            If IsDBNull(FilesRow("FFileContent")) Then
                Exit Sub
            End If
        End If
        Dim TempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\EasyOA\"
        If Not Directory.Exists(TempPath) Then
            Directory.CreateDirectory(TempPath)
        End If
        ' Files left in the temp folder and its subfolders by earlier exports are deleted; one
        ' that cannot be deleted is skipped, since the GUID names below do not collide with it.
        For Each OldFile As String In My.Computer.FileSystem.GetFiles(TempPath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
            Try
                IO.File.Delete(OldFile)
            Catch
            End Try
        Next
        ' A GUID name gives each export its own copy of the template; the extension comes from
        ' FFileExtension.
        Dim TempFileName As String = TempPath & Guid.NewGuid.ToString & "." & FilesRow("FFileExtension")

        IO.File.WriteAllBytes(TempFileName, CType(FilesRow("FFileContent"), Byte()))
        If ShowSaveAsDialog OrElse FileName = "" Then
            Dim DialogSaveAs As New SaveFileDialog()
            ' Excel's overwrite prompt is off because an existing target is handled by
            ' frmExportSheet below, which offers overwriting it or adding a sheet to it.
            DialogSaveAs.OverwritePrompt = False
            DialogSaveAs.Filter = "Excel 97 文档(*.xls)|*.xls|Excel 2007 文档(*.xlsx)|*.xlsx"
            ' A 2007-format template preselects the .xlsx filter; the suggested file name is the
            ' template name.
            If FilesRow("FFileExtension") = ".xlsx" Then
                DialogSaveAs.FilterIndex = 2
            End If
            DialogSaveAs.FileName = DocInfoName
            If DialogSaveAs.ShowDialog = DialogResult.OK Then
                FileName = DialogSaveAs.FileName
                If IO.File.Exists(FileName) Then
                    Dim SaveDlg As New frmExportSheet
                    SaveDlg.lblFileName.Text = DialogSaveAs.FileName
                    If SaveDlg.ShowDialog = DialogResult.Cancel Then
                        SaveDlg.Dispose()
                        SaveDlg = Nothing
                        DialogSaveAs.Dispose()
                        DialogSaveAs = Nothing
                        Exit Sub
                    End If
                    Try
                        ' When overwriting, the target is deleted first so the later SaveAs
                        ' creates it anew; SheetUsedRange and UsedBottomRange keep the template's
                        ' used area and its last row.
                        If SaveDlg.rdoOverWrite.Checked Then
                            IO.File.Delete(DialogSaveAs.FileName)
                            ExcelApp = New Excel.ApplicationClass
                            ExcelApp.Workbooks.Open(TempFileName)
                            Sheet = CType(ExcelApp.Sheets(1), Excel.Worksheet)
                            SheetUsedRange = Sheet.UsedRange
                            SheetUsedRange.Copy()
                            UsedBottomRange = SheetUsedRange.Rows(SheetUsedRange.Rows.Count)
                        Else
                            ExcelApp = New Excel.ApplicationClass
                            ExcelApp.Workbooks.Open(TempFileName)

                            ' When adding a sheet, the template sheet is renamed "easytemp" and
                            ' its used range is copied to the clipboard before the target file is
                            ' brought in.
                            ExcelApp.Sheets(1).Name = "easytemp"
                            ExcelApp.Sheets(1).UsedRange.Copy()
                            ' A file path as the fourth argument of Sheets.Add inserts the sheets
                            ' of that file; the last sheet of the workbook then becomes the sheet
                            ' to fill.
                            ExcelApp.Sheets.Add(Type.Missing, Type.Missing, Type.Missing, DialogSaveAs.FileName)
                            Sheet = CType(ExcelApp.Sheets(ExcelApp.Sheets.Count), Excel.Worksheet)
                            Dim ShName As String = Trim(SaveDlg.txtSheetName.Text)
                            ' The user's trimmed name is used if it is not empty and not taken;
                            ' otherwise "Sheet" plus a number counting up from the sheet count.
                            ' For example, with 3 sheets and Sheet3 taken, Sheet4 is used.
                            If ShName <> "" AndAlso Not SheetExists(ExcelApp, ShName) Then
                                Sheet.Name = ShName
                            Else
                                Dim i As Integer = ExcelApp.Sheets.Count
                                Do
                                    ShName = "Sheet" & i
                                    If Not SheetExists(ExcelApp, ShName) Then
                                        Sheet.Name = ShName
                                        Exit Do
                                    End If
                                    i = i + 1
                                Loop While True
                            End If
                            ' The existing file is copied to TempFileName plus its own file name
                            ' and then deleted so SaveAs can write to that path; RestoreOldFile
                            ' marks that this copy exists.
                            RestoreOldFile = True
                            IO.File.Copy(DialogSaveAs.FileName, TempFileName & Path.GetFileName(DialogSaveAs.FileName))
                            IO.File.Delete(DialogSaveAs.FileName)
                        End If
                    Catch ex As Exception
                        ' Any failure here drops the Excel reference and ends the export; the
                        ' Finally block still disposes the dialog.
                        ExcelApp = Nothing
                        MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    Finally
                        SaveDlg.Dispose()
                        SaveDlg = Nothing
                    End Try
                    ' Excel is already open on the template, so the plain open below is skipped.
                    GoTo A
                End If
                ExcelApp = New Excel.ApplicationClass
                ExcelApp.Workbooks.Open(TempFileName)
                Sheet = CType(ExcelApp.Sheets(1), Excel.Worksheet)
            Else
                ' An empty FileName after a cancelled dialog ends the method at the check below,
                ' before Excel is started.
                FileName = ""
            End If
A:
            DialogSaveAs.Dispose()
            DialogSaveAs = Nothing
        Else
            ' A target name given without the dialog opens the template directly and fills its
            ' first sheet.
            ExcelApp = New Excel.ApplicationClass
            ExcelApp.Workbooks.Open(TempFileName)
            Sheet = CType(ExcelApp.Sheets(1), Excel.Worksheet)
        End If

        If FileName = "" Then
            Exit Sub
        End If

        Try
            ' Only single-line mappings (FMultiLine=0) are read; each row maps a source field of
            ' the editor to a cell or area named in FFieldName.
            Dim FieldsTable As DataTable = Cnn.GetDataTable("Select * from t_OA_Files_Fields Where FFileID='" & FilesRow("FFileID") & "' And FMultiLine=0")
            Dim FieldsRow As DataRow
            For Each FieldsRow In FieldsTable.Rows
                ' FFieldName holds one cell such as "B3" or an area such as "B3:D5", split at the
                ' colon.
                Dim PositionArr() As String = Split(CType(FieldsRow("FFieldName"), String), ":")
                Dim SrcRange As Excel.Range
                If PositionArr.Length = 1 Then
                    ' The position from GetRowAndColLocate splits the reference: Mid from it gives
                    ' the row and Left before it gives the column letters, which Cells accepts.
                    ' For "B3", a result of 2 gives row "3" and column "B".
                    Dim ColumnIndex As Integer = GetRowAndColLocate(CType(FieldsRow("FFieldName"), String))
                    SrcRange = CType(Sheet.Cells(Mid(CType(FieldsRow("FFieldName"), String), ColumnIndex), Left(CType(FieldsRow("FFieldName"), String), ColumnIndex - 1)), Excel.Range)
                Else
                    Dim ColumnIndex As Integer = GetRowAndColLocate(PositionArr(0))
                    Dim StartRange As Excel.Range
                    StartRange = CType(Sheet.Cells(Mid(PositionArr(0), ColumnIndex), Left(PositionArr(0), ColumnIndex - 1)), Excel.Range)
                    ColumnIndex = GetRowAndColLocate(PositionArr(1))
                    Dim EndRange As Excel.Range
                    EndRange = CType(Sheet.Cells(Mid(PositionArr(1), ColumnIndex), Left(PositionArr(1), ColumnIndex - 1)), Excel.Range)
                    SrcRange = Sheet.Range(StartRange, EndRange)
                End If
                Select Case FieldsRow("FDataType")
                    Case EasyGrid.Column.FieldTypeEnum.Image
                        ' TempFileName is reused for the picture file, since the template copy is
                        ' already open in Excel.
                        TempFileName = ""
                        Dim ImageCtrl As EasyImage = CType(DataEditor.ItemValue(CType(FieldsRow("FSrcField"), String)), EasyImage)
                        Dim Iamge As Image = ImageCtrl.Image
                        ' A SingleField image is taken from the control as it is. Otherwise it is
                        ' loaded from ImageLocation when the control holds none or only its
                        ' InitialImage, and either way it is saved as JPEG.
                        If ImageCtrl.DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                            If Iamge IsNot Nothing Then
                                TempFileName = TempPath & Guid.NewGuid.ToString & ".jpg"
                                Iamge.Save(TempFileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                            End If
                        Else
                            If ImageCtrl.ImageLocation <> "" Then
                                If Iamge Is Nothing OrElse Iamge Is ImageCtrl.InitialImage Then
                                    ImageCtrl.Load()
                                    Iamge = ImageCtrl.Image
                                End If
                                TempFileName = TempPath & Guid.NewGuid.ToString & ".jpg"
                                Iamge.Save(TempFileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                            End If
                        End If
                        If TempFileName <> "" Then
                            ' The picture is placed inside the range with a 1-point inset on each
                            ' side and embedded (LinkToFile false, SaveWithDocument true), so its
                            ' temp JPEG can be deleted right away.
                            Sheet.Shapes.AddPicture(TempFileName, MsoTriState.msoFalse, MsoTriState.msoTrue, CType(SrcRange.Left + 1, Single), CType(SrcRange.Top + 1, Single), CType(SrcRange.Width - 2, Single), CType(SrcRange.Height - 2, Single))
                            IO.File.Delete(TempFileName)
                        End If
                    Case Else
                        ' An empty cell receives the formatted field value, while a cell with text
                        ' is treated as a pattern that SetCellTextForBasicEditor fills. Of an area
                        ' the top-left cell is read, as the value of an area is an array.
                        If SrcRange.Item(1, 1).Value Is Nothing Then
                            SrcRange.Value = GetFormatedText(DataEditor.ItemValue(CType(FieldsRow("FSrcField"), String)), CType(FieldsRow("FFillExpress"), String), CType(FieldsRow("FDataType"), Integer))
                        Else
                            SrcRange.Value = SetCellTextForBasicEditor(CType(SrcRange.Item(1, 1).Value, String), FieldsRow, DataEditor)
                        End If
                End Select
            Next
            FieldsTable.Dispose()

            If System.IO.Path.GetExtension(FileName) = ".xlsx" Then
                ' Val reads the leading number of the version, so "11.0" gives 11; below 12 no
                ' xlsx can be written. Exit Try then skips the save and Workbooks.Close and goes
                ' straight to the COM release.
                If Val(ExcelApp.Version) < 12 Then
                    MsgBox("对不起，您的系统没有安装Offic 2007及以上版本，所以无法导出2007格式的文档！", MsgBoxStyle.Information, "提示")
                    Exit Try
                End If
                Sheet.SaveAs(FileName, Excel.XlFileFormat.xlOpenXMLWorkbook)
            ElseIf FilesRow("FFileExtension") = ".xlsx" Then
                Sheet.SaveAs(FileName, Excel.XlFileFormat.xlExcel8)
            Else
                Sheet.SaveAs(FileName)
            End If

            ' Workbooks are closed so Excel no longer holds the saved file when the user opens it.
            ExcelApp.Workbooks.Close()

            If OpenPrompt Then
                If MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt22", "已成功导出到文档") & FileName & EasyUser.GetLanguageText("Basic.ModBase.Prompt23", "，是否打开该文档？"), MsgBoxStyle.YesNo Or MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    ' Process.Start opens the saved file with the application registered for its
                    ' extension.
                    System.Diagnostics.Process.Start(FileName)
                End If
            End If
        Catch exp As Exception
            ' On failure the workbooks are closed without saving before the error is shown.
            ExcelApp.Workbooks.Close()
            MsgBox("保存文档失败，原因：" & exp.Message, MsgBoxStyle.Exclamation, "提示")
        End Try

        ' The COM references to the sheet and the Excel application are released here, after both
        ' the success and the failure paths.
        If System.Runtime.InteropServices.Marshal.IsComObject(Sheet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Sheet)
        If System.Runtime.InteropServices.Marshal.IsComObject(ExcelApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ExcelApp)

    End Sub

    ''' <summary>
    ''' Finds the export template for a query, Excel or Word, and hands it to the matching
    ''' data-window export.
    ''' </summary>
    Public Sub ExportToOfficForDataWindow(ByVal QueryID As String, ByVal QueryType As Short, ByVal dw As MiriBex.DataWindow, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        Dim DocInfoID As String
        Dim DocInfoName As String
        Dim DocNodeType As String
        ' Both excelexport and wordexport templates match, with QueryType used as the source type.
        Dim TempTable As DataTable = Cnn.GetDataTable("Select FDocInfoID,FDocInfoName,FNodeType from t_OA_DocInfo Where FSrcID='" & Replace(QueryID, "'", "''") & "' And FSrcType=" & QueryType & " And FNodeType In ('excelexport','wordexport')")
        If TempTable.Rows.Count = 1 Then
            DocInfoID = CType(TempTable.Rows(0).Item("FDocInfoID"), String)
            DocInfoName = CType(TempTable.Rows(0).Item("FDocInfoName"), String)
            DocNodeType = CType(TempTable.Rows(0).Item("FNodeType"), String)
        ElseIf TempTable.Rows.Count > 1 Then
            ' No ModelType is set on the picker here; the node type of the chosen template is read
            ' back by its ID.
            Dim ModelSelDlg As New frmModelSel
            ModelSelDlg.SrcID = QueryID
            ModelSelDlg.SrcType = QueryType
            If ModelSelDlg.ShowDialog = DialogResult.OK Then
                DocInfoID = CType(ModelSelDlg.ListView1.SelectedItems(0).Tag, String)
                DocInfoName = ModelSelDlg.ListView1.SelectedItems(0).Text
                DocNodeType = CType(Cnn.GetSingleValue("Select FNodeType from t_OA_DocInfo Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'"), String)
            End If
            ModelSelDlg.Dispose()
            ModelSelDlg = Nothing
        Else
            MsgBox("请设置导出Offic模板！", MsgBoxStyle.Information, "提示")
        End If
        TempTable.Dispose()
        TempTable = Nothing
        ' When no template is chosen, DocInfoID is never assigned. An unassigned String is
        ' Nothing, which equals "" in Visual Basic, so the method returns.
        If DocInfoID = "" Then
            Exit Sub
        End If
        ' Any node type other than excelexport goes to the Word export.
        If DocNodeType = "excelexport" Then
            ExportToExcelForDataWindow(QueryID, QueryType, dw, DocInfoID, ShowSaveAsDialog, FileName, OpenPrompt)
        Else
            ExportToWordForDataWindow(QueryID, QueryType, dw, DocInfoID, ShowSaveAsDialog, FileName, OpenPrompt)
        End If
    End Sub

End Module
