Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyBase
Imports Microsoft.Office.Interop

Partial Module ModOffic

#Region "Word 模板"

    ''' <summary>
    ''' Merges the cells from (Row1, Col1) to (Row2, Col2) of an Excel sheet.
    ''' </summary>
    Private Sub MergCells(ByVal Sheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal Row1 As Integer, ByVal Col1 As Integer, ByVal Row2 As Integer, ByVal Col2 As Integer)
        Sheet.Range(Sheet.Cells(Row1, Col1), Sheet.Cells(Row2, Col2)).Merge()
    End Sub

    ''' <summary>
    ''' Fills the form fields (text input fields) of a Word document from the fill rules of template
    ''' DocInfoID (t_OA_Files_Fields, matched by FFieldName). GetText gives a rule's text.
    ''' </summary>
    Private Sub SetWordFormFields(ByVal DocInfoID As String, ByVal doc As Object, ByVal GetText As Func(Of DataRow, String))
        ' A file that is no Word document has no document object.
        If doc Is Nothing Then Exit Sub
        Dim dt As DataTable = GetTable(Cnn, "Select * from t_OA_Files_Fields Where FFileID=@p0", DocInfoID)
        Dim i As Integer, n As Integer, ff As Object, rows() As DataRow
        n = doc.Fields.Count
        For i = 1 To n
            ' 70 is a text input form field, as in DocCheckPnl.
            If doc.Fields.Item(i).Type = 70 Then
                ff = doc.Fields.Item(i).FormField
                rows = dt.Select("FFieldName='" & Replace(ff.Name, "'", "''") & "'")
                If rows.Length > 0 Then ff.Result = GetText(rows(0))
            End If
        Next
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Fills a Word template from a query grid: a single-line rule takes the current row, a
    ''' multi-line rule (FMultiLine) every row, one line each.
    ''' </summary>
    Public Sub SetWordForGrid(ByVal QueryID As String, ByVal QueryType As Short, ByVal DocInfoID As String, ByVal doc As Object, ByVal Grid As EasyGrid, ByVal FilterDesc As String, ByVal Paras As ParameterCollection)
        SetWordFormFields(DocInfoID, doc, Function(dr As DataRow) As String
                                                  If CBool(IIf(IsDBNull(dr("FMultiLine")), False, dr("FMultiLine"))) Then
                                                      Dim Lines As New List(Of String)
                                                      For r As Integer = 0 To Grid.Rows.Count - 1
                                                          Lines.Add(SetCellTextForGrid("[]", dr, Paras, FilterDesc, Grid, r))
                                                      Next
                                                      Return String.Join(vbCr, Lines.ToArray)
                                                  End If
                                                  Return SetCellTextForGrid("[]", dr, Paras, FilterDesc, Grid, Math.Max(Grid.Row, 0))
                                              End Function)
    End Sub

    ''' <summary>
    ''' Fills a Word template from the record shown in dw (QueryType 3 keys it by FID, others by
    ''' FBillID, as SetExcelForDataWindow does).
    ''' </summary>
    Public Sub SetWordForDataWindow(ByVal QueryID As String, ByVal QueryType As Short, ByVal DocInfoID As String, ByVal doc As Object, ByVal dw As MiriBex.DataWindow)
        Dim sSql As String = ModMain.MiriBex.GetBillBaseSQL(QueryID, True)
        sSql &= IIf(ModMain.EasyWhere.FindSQLWhere(sSql) > 0, " And ", " Where ") & dw.UpdateTableName & "." & IIf(QueryType = QueryTypeEnum.Basic, "FID", "FBillID") & "=@p0"
        Dim dt As DataTable = GetTable(Cnn, sSql, CInt(Val(dw.CurDataID & "")))
        If dt.Rows.Count = 0 Then dt.Dispose() : Exit Sub
        Dim drBill As DataRow = dt.Rows(0)
        SetWordFormFields(DocInfoID, doc, Function(dr As DataRow) SetCellTextForDataWindow("[]", dr, drBill, dw))
        dt.Dispose()
    End Sub

    ''' <summary>Fills a Word template from the fields of a basic-data editor.</summary>
    Private Sub SetWordForBasicEditor(ByVal DocInfoID As String, ByVal doc As Object, ByVal DataEditor As BasicDataEditor)
        SetWordFormFields(DocInfoID, doc, Function(dr As DataRow) SetCellTextForBasicEditor("[" & dr("FSrcField") & "]", dr, DataEditor))
    End Sub

    ''' <summary>
    ''' Exports the record shown in dw into a Word template (wordexport) of the query, as
    ''' ExportToWordForGrid does for a grid.
    ''' </summary>
    Public Sub ExportToWordForDataWindow(ByVal QueryID As String, ByVal QueryType As Short, ByVal dw As MiriBex.DataWindow, ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        ExportToWord(QueryID, QueryType, DocInfoID, ShowSaveAsDialog, FileName, OpenPrompt, Sub(doc As Object, TemplateID As String) SetWordForDataWindow(QueryID, QueryType, TemplateID, doc, dw))
    End Sub

    ''' <summary>
    ''' Exports a basic-data item into a Word template of its class; an editor with a grid window
    ''' goes through the data window, as ExportToExcelForBasicEditor does.
    ''' </summary>
    Public Sub ExportToWordForBasicEditor(ByVal ItemClassID As String, ByVal DataEditor As BasicDataEditor, ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        If DataEditor.BasicDataWindow IsNot Nothing Then
            ExportToWordForDataWindow(ItemClassID, QueryTypeEnum.Basic, DataEditor.BasicDataWindow, DocInfoID, ShowSaveAsDialog, FileName, OpenPrompt)
            Exit Sub
        End If
        ExportToWord(ItemClassID, QueryTypeEnum.Basic, DocInfoID, ShowSaveAsDialog, FileName, OpenPrompt, Sub(doc As Object, TemplateID As String) SetWordForBasicEditor(TemplateID, doc, DataEditor))
    End Sub

    ''' <summary>
    ''' Picks the Word template (the only one of the query, or the one chosen in frmModelSel), fills
    ''' a temporary copy with Fill and saves it to FileName (asked for with the Save As dialog).
    ''' </summary>
    Private Sub ExportToWord(ByVal QueryID As String, ByVal QueryType As Short, ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean, ByVal Fill As Action(Of Object, String))
        Dim DocInfoName As String = ""
        If DocInfoID = "" Then
            Dim dt As DataTable = GetTable(Cnn, "Select FDocInfoID,FDocInfoName from t_OA_DocInfo Where FSrcID=@p0 And FSrcType=@p1 And FNodeType='wordexport'", QueryID, CInt(QueryType))
            If dt.Rows.Count = 1 Then
                DocInfoID = dt.Rows(0)("FDocInfoID")
                DocInfoName = dt.Rows(0)("FDocInfoName")
            ElseIf dt.Rows.Count > 1 Then
                Dim frm As New frmModelSel
                frm.SrcID = QueryID
                frm.SrcType = QueryType
                frm.ModelType = "wordexport"
                If frm.ShowDialog() = DialogResult.OK Then
                    DocInfoID = frm.ListView1.SelectedItems(0).Tag
                    DocInfoName = frm.ListView1.SelectedItems(0).Text
                End If
                frm.Dispose()
            Else
                MsgBox("请设置导出Word模板！", MsgBoxStyle.Information, "提示")
            End If
            dt.Dispose()
            If DocInfoID = "" Then Exit Sub
        Else
            DocInfoName = GetValue(Cnn, "Select FDocInfoName from t_OA_DocInfo Where FDocInfoID=@p0", DocInfoID) & ""
        End If

        Dim dtFile As DataTable = GetTable(Cnn, "Select FFileContent,FFileExtension from t_OA_Files Where FDocInfoID=@p0", DocInfoID)
        If dtFile.Rows.Count = 0 OrElse IsDBNull(dtFile.Rows(0)("FFileContent")) Then dtFile.Dispose() : Exit Sub
        Dim drFile As DataRow = dtFile.Rows(0)

        If ShowSaveAsDialog OrElse FileName = "" Then
            Dim dlg As New SaveFileDialog
            dlg.Filter = "Word 97 文档(*.doc)|*.doc|Word 2007 文档(*.docx)|*.docx"
            If drFile("FFileExtension") = ".docx" Then dlg.FilterIndex = 2
            dlg.FileName = DocInfoName
            If dlg.ShowDialog() = DialogResult.OK Then
                FileName = dlg.FileName
                If IO.File.Exists(FileName) Then
                    Try
                        IO.File.Delete(FileName)
                    Catch ex As Exception
                        MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        FileName = ""
                    End Try
                End If
            Else
                FileName = ""
            End If
            dlg.Dispose()
        End If
        If FileName = "" Then Exit Sub

        Dim TempPath As String = IO.Path.Combine(IO.Path.GetTempPath, "EasyOA")
        If Not IO.Directory.Exists(TempPath) Then IO.Directory.CreateDirectory(TempPath)
        Dim TempFile As String = IO.Path.Combine(TempPath, Guid.NewGuid.ToString & drFile("FFileExtension"))
        IO.File.WriteAllBytes(TempFile, drFile("FFileContent"))
        Dim WordApp As Word.Application = New Word.ApplicationClass
        Dim doc As Word.Document = WordApp.Documents.Open(TempFile)
        Dim DocClosed As Boolean
        Try
            Fill(doc, DocInfoID)
            If IO.Path.GetExtension(FileName) = ".docx" Then
                doc.SaveAs(FileName)
            Else
                doc.SaveAs(FileName, Word.WdSaveFormat.wdFormatDocument)
            End If
            doc.Close()
            DocClosed = True
            If OpenPrompt AndAlso MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt22", "已成功导出到文档") & FileName & EasyUser.GetLanguageText("Basic.ModBase.Prompt23", "，是否打开该文档？"), MsgBoxStyle.Information Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                System.Diagnostics.Process.Start(FileName)
            End If
        Catch ex As Exception
            If Not DocClosed Then doc.Close()
            MsgBox("保存文档失败，原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        If System.Runtime.InteropServices.Marshal.IsComObject(doc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(doc)
        If System.Runtime.InteropServices.Marshal.IsComObject(WordApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(WordApp)
        dtFile.Dispose()
        Try
            IO.File.Delete(TempFile)
        Catch
        End Try
    End Sub

#End Region

End Module
