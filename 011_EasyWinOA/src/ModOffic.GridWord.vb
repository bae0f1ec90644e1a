' Fills a Word template stored in the database with grid data and saves the result as a file the
' user chooses. ExportToWordForGrid resolves the template, reads its bytes from t_OA_Files and
' picks a target path. It then writes the bytes to a new file in a temporary EasyOA folder, opens
' that copy in Word and calls SetWordForGrid to fill it, then saves, closes and releases the COM
' objects. When no template ID is given, it looks up the query's 'wordexport' templates and asks
' the user through frmModelSel only if there are several. ExportToOfficForGrid lets the user pick
' a template of the query and routes to the Excel or Word export by the template's node type,
' always with ShowSaveAsDialog set to True.
Imports Easy.Win.EasyWhere
Imports Microsoft.Office.Interop
Imports Easy.Win.FC

Partial Module ModOffic

    ''' <summary>
    ''' 导出Word格式的文档，不显示“另存为对话框”
    ''' </summary>
    ''' <param name="QueryID">查询设计ID</param>
    ''' <param name="QueryType">查询设计类型</param>
    ''' <param name="Grid">Grid对象</param>
    ''' <param name="FilterDesc">过滤描述</param>
    ''' <param name="Paras">参数集合</param>
    ''' <param name="DocInfoID">文档ID</param>
    ''' <param name="ShowSaveAsDialog">是否显示另存为对话框</param>
    ''' <param name="FileName">文件名称</param>
    ''' <param name="OpenPrompt">是否提示打开文档</param>
    Public Sub ExportToWordForGrid(ByVal QueryID As String, ByVal QueryType As Short, ByVal Grid As EasyGrid, _
                            ByVal FilterDesc As String, ByVal Paras As ParameterCollection, ByVal DocInfoID As String, _
                            ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        Dim DocInfoName As String
        ' With no template ID, the query's templates of node type wordexport are looked up; single
        ' quotes in QueryID are doubled so the value stays inside the SQL string literal.
        If DocInfoID = "" Then
            Dim dt As DataTable = Cnn.GetDataTable("Select FDocInfoID,FDocInfoName from t_OA_DocInfo Where FSrcID='" & _
                                                   Replace(QueryID, "'", "''") & "' And FSrcType=" & QueryType & " And FNodeType='wordexport'")
            ' Exactly one template is used without asking, several open the picker, and none shows
            ' a prompt and leaves DocInfoID empty.
            If dt.Rows.Count = 1 Then
                DocInfoID = dt.Rows(0).Item("FDocInfoID")
                DocInfoName = dt.Rows(0).Item("FDocInfoName")
            ElseIf dt.Rows.Count > 1 Then
                Dim frm As New frmModelSel
                frm.SrcID = QueryID
                frm.SrcType = QueryType
                frm.ModelType = "wordexport"
                frm.DefModelVisible = True
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' The picker's selected item carries the template ID in its Tag and the
                    ' template name in its Text.
                    DocInfoID = frm.ListView1.SelectedItems(0).Tag
                    DocInfoName = frm.ListView1.SelectedItems(0).Text
                End If
                frm.Dispose()
                frm = Nothing
            Else
                MsgBox("请设置导出Word模板！", MsgBoxStyle.Information, "提示")
            End If
            dt.Dispose()
            dt = Nothing

            ' A cancelled picker or a query without templates leaves DocInfoID empty, so the
            ' export ends before any file or Word work.
            If DocInfoID = "" Then
                Exit Sub
            End If
        Else
            DocInfoName = Cnn.GetSingleValue("Select FDocInfoName from t_OA_DocInfo Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
        End If

        '判断文档（模板）是否有对应的文件
        Dim drFile As DataRow = Cnn.GetSingleRow("Select * from t_OA_Files Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
        ' A template with no file row, or with NULL content, ends the export without a message.
        If drFile Is Nothing Then
            Exit Sub
        End If

        '获取文件内容
        If IsDBNull(drFile("FFileContent")) Then
            Exit Sub
        End If

        '显示另存为对话框
        If ShowSaveAsDialog OrElse FileName = "" Then
            Dim dlg As New SaveFileDialog
            dlg.Filter = "Word 97 文档(*.doc)|*.doc|Word 2007 文档(*.docx)|*.docx"
            If drFile("FFileExtension") = ".docx" Then dlg.FilterIndex = 2
            dlg.FileName = DocInfoName
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                FileName = dlg.FileName
                ' An existing target file is deleted up front, and if that fails the export stops
                ' before Word is started.
                If IO.File.Exists(FileName) Then
                    Try
                        IO.File.Delete(FileName)
                    Catch ex As Exception
                        MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End Try
                End If
            Else
                ' Cancelling clears FileName so the check below ends the export.
                FileName = ""
            End If
            dlg.Dispose()
            dlg = Nothing
        End If
        If FileName = "" Then Exit Sub

        '删除文件目录下所有文件
        Dim TempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\EasyOA\"
        ' Every file under the temp folder, subfolders included, is deleted before each export,
        ' and one file that cannot be deleted aborts the whole export.
        If Not IO.Directory.Exists(TempPath) Then IO.Directory.CreateDirectory(TempPath)
        For Each fsname As String In My.Computer.FileSystem.GetFiles(TempPath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
            Try
                IO.File.Delete(fsname)
            Catch ex As Exception
                MsgBox("覆盖文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
        Next
        '写入文件
        Dim newFileName As String = TempPath & Guid.NewGuid.ToString & drFile("FFileExtension")
        IO.File.WriteAllBytes(newFileName, drFile("FFileContent"))
        '打开文档
        Dim WordApp As Word.Application = New Word.ApplicationClass
        ' Word works on the temp copy, so the stored template bytes are never changed and the
        ' result reaches the target only through SaveAs.
        Dim doc As Word.Document = WordApp.Documents.Open(newFileName)
        Dim DocClosed As Boolean
        Try
            SetWordForGrid(QueryID, QueryType, DocInfoID, doc, Grid, FilterDesc, Paras)

            ' The format follows the target's extension: .docx needs Word version 12 or later (Val
            ' of "12.0" gives 12), and older Word only shows a message; every other target is
            ' saved as wdFormatDocument.
            If IO.Path.GetExtension(FileName) = ".docx" Then
                If Val(WordApp.Version) < 12 Then
                    MsgBox("对不起，您的系统没有安装Offic 2007及以上版本，所以无法导出2007格式的文档！", MsgBoxStyle.Information, "提示")
                    Exit Try
                End If
                doc.SaveAs(FileName)
            ElseIf drFile("FFileExtension") = ".docx" Then
                doc.SaveAs(FileName, Word.WdSaveFormat.wdFormatDocument)
            Else
                doc.SaveAs(FileName, Word.WdSaveFormat.wdFormatDocument)
            End If
            doc.Close()
            DocClosed = True

            ' The prompt text comes from language entries, and answering Yes opens the saved file
            ' with the program associated with its extension.
            If OpenPrompt Then
                If MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt22", "已成功导出到文档") & FileName & EasyUser.GetLanguageText("Basic.ModBase.Prompt23", "，是否打开该文档？"), MsgBoxStyle.Information Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    System.Diagnostics.Process.Start(FileName)
                End If
            End If
        Catch ex As Exception
            ' Close the template copy even when filling or saving fails, unless it was closed
            ' already (opening the saved file failed).
            If Not DocClosed Then doc.Close()
            MsgBox("保存文档失败，原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        ' Both COM references are released after either path through the Try block.
        If System.Runtime.InteropServices.Marshal.IsComObject(doc) Then Runtime.InteropServices.Marshal.ReleaseComObject(doc)
        If System.Runtime.InteropServices.Marshal.IsComObject(WordApp) Then Runtime.InteropServices.Marshal.ReleaseComObject(WordApp)
    End Sub

    ''' <summary>
    ''' 导出Office格式的文档
    ''' </summary>
    ''' <param name="QueryID">查询设计ID</param>
    ''' <param name="QueryType">查询设计类型</param>
    ''' <param name="Grid">Grid对象</param>
    ''' <param name="FilterDesc">过滤描述</param>
    ''' <param name="Paras">参数集合</param>
    ''' <param name="ShowSaveAsDialog">是否显示另存为对话框</param>
    ''' <param name="FileName">文件名称</param>
    ''' <param name="OpenPrompt">是否提示打开文档</param>
    ''' <returns>导出成功/失败</returns>
    Public Function ExportToOfficForGrid(ByVal QueryID As String, ByVal QueryType As Short, ByVal Grid As EasyGrid, _
                            ByVal FilterDesc As String, ByVal Paras As ParameterCollection, _
                            ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean) As Boolean
        ' ModelType is not set here, unlike in ExportToWordForGrid, so the picker is not narrowed
        ' to wordexport templates.
        Dim frm As New frmModelSel
        frm.SrcID = QueryID
        frm.SrcType = QueryType
        frm.DefModelVisible = True
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim DocInfoID As String = frm.ListView1.SelectedItems(0).Tag
            Dim DocInfoName As String = frm.ListView1.SelectedItems(0).Text
            ' The result is True when a template ID was chosen and also on cancel; it is False
            ' only when OK returns an empty ID.
            Dim NodeType As String = Cnn.GetSingleValue("Select FNodeType from t_OA_DocInfo Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
            If DocInfoID <> "" Then
                ExportToOfficForGrid = True
            End If

            frm.Dispose()
            frm = Nothing
            If DocInfoID = "" Then
                Exit Function
            End If
            ' excelexport templates go to the Excel export and any other node type goes to the
            ' Word export, both with the save dialog forced on.
            If NodeType = "excelexport" Then
                ExportToExcelForGrid(QueryID, QueryType, Grid, FilterDesc, Paras, DocInfoID, True, FileName, OpenPrompt, -1, 1)
            Else
                ExportToWordForGrid(QueryID, QueryType, Grid, FilterDesc, Paras, DocInfoID, True, FileName, OpenPrompt)
            End If
        Else
            '返回TRUE表示已经取消，不再执行以后的代码
            ExportToOfficForGrid = True
            frm.Dispose()
            frm = Nothing
            Exit Function
        End If
    End Function

End Module
