' Exports a data window to Excel by filling a stored template, and replaces [field] placeholders
' in text with values from a basic editor or system variables. The export resolves a template for
' the query, writes its bytes to a cleared temp folder, and opens that copy through Excel interop.
' It then picks the destination and, if that file exists, either overwrites it or adds a sheet to
' it. Next it fills the sheet with SetExcelForDataWindow and saves in the format matching the
' destination extension. Excel objects live in module-level state (ExcelApp, Sheet,
' SheetUsedRange, UsedBottomRange, RestoreOldFile) shared across ModOffic rather than in locals.
Option Explicit On
Option Strict Off

Imports Easy.Win.EasyBase
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Office.Interop

Partial Module ModOffic

#Region "导出数据到Excel"

    Public Sub ExportToExcelForDataWindow(ByVal QueryID As String, ByVal QueryType As Short, ByVal dw As MiriBex.DataWindow, ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        Dim DocInfoName As String
        Dim drFile As DataRow
        Dim NewFileName, FilePath As String
        Dim tmpDt As DataTable
        Dim frmSel As frmModelSel
        Dim File As String
        Dim ex As Exception
        Dim dlg As SaveFileDialog
        Dim tmpfrm As frmExportSheet
        Dim tmpSheetName As String
        Dim v As Integer

        If DocInfoID = "" Then
            ' When no template ID is given, templates of type excelexport for this query are
            ' looked up; single quotes in QueryID are doubled so the value stays inside the SQL
            ' literal.
            tmpDt = Cnn.GetDataTable("Select FDocInfoID,FDocInfoName from t_OA_DocInfo Where FSrcID='" & Replace(QueryID, "'", "''") & "' And FSrcType=" & QueryType & " And FNodeType='excelexport'")
            ' One match is used directly, several open a picker, none only shows a message. A
            ' cancelled picker leaves DocInfoID empty, so the check below ends the export.
            If tmpDt.Rows.Count = 1 Then
                DocInfoID = tmpDt.Rows(0)("FDocInfoID")
                DocInfoName = tmpDt.Rows(0)("FDocInfoName")
            ElseIf tmpDt.Rows.Count > 1 Then
                frmSel = New frmModelSel
                frmSel.SrcID = QueryID
                frmSel.SrcType = QueryType
                frmSel.ModelType = "excelexport"
                If frmSel.ShowDialog = Windows.Forms.DialogResult.OK Then
                    DocInfoID = frmSel.ListView1.SelectedItems(0).Tag
                    DocInfoName = frmSel.ListView1.SelectedItems(0).Text
                End If
                frmSel.Dispose()
                frmSel = Nothing
            Else
                MsgBox("请设置导出Excel模板！", MsgBoxStyle.Information, "提示")
            End If
            tmpDt.Dispose()
            tmpDt = Nothing
            If DocInfoID = "" Then
                Exit Sub
            End If
        Else
            ' With an explicit ID only the display name is fetched; it later seeds the save
            ' dialog's file name.
            DocInfoName = Cnn.GetSingleValue("Select FDocInfoName from t_OA_DocInfo Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
        End If

        ' The template bytes come from t_OA_Files; a missing row or null content ends the export
        ' silently.
        drFile = Cnn.GetSingleRow("Select * from t_OA_Files Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
        If drFile Is Nothing Then
            Exit Sub
        End If
        If IsDBNull(drFile("FFileContent")) Then
            Exit Sub
        End If
        FilePath = My.Computer.FileSystem.SpecialDirectories.Temp & "\EasyOA\"
        If Not Directory.Exists(FilePath) Then
            Directory.CreateDirectory(FilePath)
        End If
        ' Every file under the temp folder, subfolders included, is deleted first; the first file
        ' that cannot be deleted aborts the export with a message.
        For Each File In My.Computer.FileSystem.GetFiles(FilePath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
            Try
                System.IO.File.Delete(File)
            Catch ex
                MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
        Next
        ' A GUID name keeps the working copy distinct; Excel opens this copy, never the stored
        ' bytes directly.
        NewFileName = FilePath & Guid.NewGuid.ToString & "." & drFile("FFileExtension")
        System.IO.File.WriteAllBytes(NewFileName, drFile("FFileContent"))

        ' The dialog appears when requested or when no target name was passed. OverwritePrompt is
        ' off because an existing target is handled by frmExportSheet instead.
        If ShowSaveAsDialog OrElse FileName = "" Then
            dlg = New SaveFileDialog
            dlg.OverwritePrompt = False
            dlg.Filter = "Excel 97 文档(*.xls)|*.xls|Excel 2007 文档(*.xlsx)|*.xlsx"
            ' FilterIndex 2 preselects the xlsx filter when the template itself is xlsx.
            If drFile("FFileExtension") = ".xlsx" Then
                dlg.FilterIndex = 2
            End If
            dlg.FileName = DocInfoName
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                FileName = dlg.FileName
                If IO.File.Exists(FileName) Then
                    tmpfrm = New frmExportSheet
                    tmpfrm.lblFileName.Text = dlg.FileName
                    If tmpfrm.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                        tmpfrm.Dispose()
                        tmpfrm = Nothing
                        dlg.Dispose()
                        dlg = Nothing
                        Exit Sub
                    End If
                    Try
                        ' Overwrite mode deletes the target, opens the template, copies its used
                        ' range to the clipboard and keeps that range's last row in
                        ' UsedBottomRange.
                        If tmpfrm.rdoOverWrite.Checked Then
                            IO.File.Delete(dlg.FileName)
                            ExcelApp = New Microsoft.Office.Interop.Excel.ApplicationClass
                            ExcelApp.Workbooks.Open(NewFileName)
                            Sheet = ExcelApp.Sheets(1)
                            SheetUsedRange = Sheet.UsedRange
                            SheetUsedRange.Copy()
                            ' Rows(Rows.Count) selects the bottom row of the used range, e.g. row
                            ' 12 of a range spanning 12 rows.
                            UsedBottomRange = SheetUsedRange.Rows(SheetUsedRange.Rows.Count, )
                        Else
                            ExcelApp = New Microsoft.Office.Interop.Excel.ApplicationClass
                            ExcelApp.Workbooks.Open(NewFileName)
                            ' Append mode renames the template's first sheet to easytemp and
                            ' copies its used range. Sheets.Add with a file path as the type
                            ' argument then inserts the existing target's sheets, and the last
                            ' sheet becomes the one to fill.
                            ExcelApp.Sheets(1).Name = "easytemp"
                            ExcelApp.Sheets(1).UsedRange.Copy()
                            ExcelApp.Sheets.Add(, , , dlg.FileName)
                            Sheet = ExcelApp.Sheets(ExcelApp.Sheets.Count)
                            tmpSheetName = Trim(tmpfrm.txtSheetName.Text)
                            ' A blank or already used name falls back to "Sheet" plus a counter
                            ' starting at the sheet count. With 3 sheets where Sheet3 exists,
                            ' Sheet4 is tried next.
                            If tmpSheetName <> "" AndAlso Not SheetExists(ExcelApp, tmpSheetName) Then
                                Sheet.Name = tmpSheetName
                            Else
                                v = ExcelApp.Sheets.Count
                                While True
                                    tmpSheetName = "Sheet" & v
                                    If Not SheetExists(ExcelApp, tmpSheetName) Then
                                        Sheet.Name = tmpSheetName
                                        Exit While
                                    End If
                                    v = v + 1
                                End While
                            End If
                            ' The existing target is copied into the temp area under the working
                            ' copy's path plus its own file name, then deleted so SaveAs can write
                            ' a fresh file there.
                            RestoreOldFile = True
                            System.IO.File.Copy(dlg.FileName, NewFileName & System.IO.Path.GetFileName(dlg.FileName))
                            System.IO.File.Delete(dlg.FileName)
                        End If
                    Catch ex
                        ' On failure ExcelApp is cleared and the export stops before any filling
                        ' or saving.
                        ExcelApp = Nothing
                        MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    Finally
                        tmpfrm.Dispose()
                        tmpfrm = Nothing
                    End Try
                Else
                    ' A target that does not exist yet simply receives the filled first sheet of
                    ' the template.
                    ExcelApp = New Microsoft.Office.Interop.Excel.ApplicationClass
                    ExcelApp.Workbooks.Open(NewFileName)
                    Sheet = ExcelApp.Sheets(1)
                End If
            Else
                ' Cancelling clears FileName, so the check after the dialog block exits; no Excel
                ' instance was started on this path.
                FileName = ""
            End If
            dlg.Dispose()
            dlg = Nothing
        Else
            ' A caller-supplied name without the dialog skips all existence handling and opens the
            ' template directly.
            ExcelApp = New Microsoft.Office.Interop.Excel.ApplicationClass
            ExcelApp.Workbooks.Open(NewFileName)
            Sheet = ExcelApp.Sheets(1)
        End If
        If FileName = "" Then
            Exit Sub
        End If
        Try
            ' The sheet must be open and selected before filling, because the fill writes straight
            ' into Sheet.
            SetExcelForDataWindow(QueryID, QueryType, DocInfoID, Sheet, dw)
            If System.IO.Path.GetExtension(FileName) = ".xlsx" Then
                ' Val reads the leading number of Excel's version string, e.g. "11.0" gives 11.
                ' Versions below 12, which the message ties to Office 2007, cannot write xlsx, so
                ' Exit Try skips saving.
                If Val(ExcelApp.Version) < 12 Then
                    MsgBox("对不起，您的系统没有安装Offic 2007及以上版本，所以无法导出2007格式的文档！", MsgBoxStyle.Information, "提示")
                    Exit Try
                End If
                Sheet.SaveAs(FileName, Excel.XlFileFormat.xlOpenXMLWorkbook)
            Else
                ' An xlsx template saved under a non-xlsx name is forced to the Excel 97-2003
                ' format. Otherwise SaveAs uses Excel's default format.
                If drFile("FFileExtension") = ".xlsx" Then
                    Sheet.SaveAs(FileName, Excel.XlFileFormat.xlExcel8)
                Else
                    Sheet.SaveAs(FileName)
                End If
            End If
            ExcelApp.Workbooks.Close()
            ' The open prompt appears only when OpenPrompt is set, and the file opens only on a
            ' Yes answer.
            If OpenPrompt AndAlso MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt22", "已成功导出到文档") & FileName & EasyUser.GetLanguageText("Basic.ModBase.Prompt23", "，是否打开该文档？"), MsgBoxStyle.Information Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                Process.Start(FileName)
            End If
        Catch ex
            ExcelApp.Workbooks.Close()
            MsgBox("保存文档失败，原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        ' Sheet and application COM references are released whether saving succeeded or failed.
        If System.Runtime.InteropServices.Marshal.IsComObject(Sheet) Then Marshal.ReleaseComObject(Sheet)
        If System.Runtime.InteropServices.Marshal.IsComObject(ExcelApp) Then Marshal.ReleaseComObject(ExcelApp)
    End Sub

#End Region

#Region "设置表格单元格内容(基本信息)"

    ''' <summary>
    ''' Scans Text for [name] placeholders left to right and splices in each value. The value is
    ''' formatted with the row's FFillExpress and FDataType only when the name matches the row's
    ''' FSrcField.
    ''' </summary>
    Private Function SetCellTextForBasicEditor(ByVal Text As String, ByVal dr As DataRow, ByVal BasicEditor As BasicDataEditor) As String
        Dim TextLeftField As String
        Dim st, ed As Integer
        Dim FieldText As String
        Dim p As Integer
        st = InStr(Text, "[")
        While st > 0
            ' Without a closing bracket the placeholder is left as is, and the search moves past
            ' this "[".
            ed = InStr(st + 1, Text, "]")
            If ed > 0 Then
                FieldText = ""
                TextLeftField = Mid(Text, st + 1, ed - st - 1)
                If TextLeftField = "" Then
                    If BasicEditor.ItemExist(TextLeftField) Then
                        FieldText = GetFormatedText(BasicEditor.ItemValue(TextLeftField), dr("FFillExpress"), dr("FDataType"))
                    Else
                        FieldText = GetFormatedText(EasyWhere.GetSysVariableValue(TextLeftField, True, EasyFC.FieldType.String), dr("FFillExpress"), dr("FDataType"))
                    End If
                Else
                    Dim isSrcField As Boolean
                    ' A prefix up to the first dot is dropped, so "T.Name" becomes "Name" and
                    ' "a.b.c" becomes "b.c".
                    p = InStr(TextLeftField, ".")
                    If p > 0 Then
                        TextLeftField = Mid(TextLeftField, p + 1)
                    End If
                    ' The match against FSrcField ignores case. Other names are inserted raw: the
                    ' editor item value if the editor has that item, else the system variable of
                    ' that name.
                    isSrcField = LCase(dr("FSrcField")) = LCase(TextLeftField)
                    If BasicEditor.ItemExist(TextLeftField) Then
                        If isSrcField Then
                            FieldText = GetFormatedText(BasicEditor.ItemValue(TextLeftField), dr("FFillExpress"), dr("FDataType"))
                        Else
                            FieldText = BasicEditor.ItemValue(TextLeftField)
                        End If
                    Else
                        If isSrcField Then
                            FieldText = GetFormatedText(EasyWhere.GetSysVariableValue(TextLeftField, True, EasyFC.FieldType.String), dr("FFillExpress"), dr("FDataType"))
                        Else
                            FieldText = EasyWhere.GetSysVariableValue(TextLeftField, True, EasyFC.FieldType.String)
                        End If
                    End If
                End If
                ' Brackets and name are replaced in place, and the search resumes one character
                ' after where the value starts.
                Text = Left(Text, st - 1) & FieldText & Mid(Text, ed + 1)
                ' An empty value leaves the next character at st, so the search starts there.
                If FieldText = "" Then st = st - 1
            End If
            st = InStr(st + 1, Text, "[")
        End While
        Return Text
    End Function

#End Region

End Module
