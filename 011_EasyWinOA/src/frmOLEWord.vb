' Hosts a document in an embedded DSOFramer control. The caller sets FileID, FileExtension,
' FileDesc, the two storage flags and FileContent before the form loads. Load writes those bytes
' to a uniquely named file under the Internet cache folder, disables the control's own close, open
' and new commands, and opens the file. SaveFile runs from the control's Save command or from the
' closing prompt. It refuses changes while the record is filed, under approval or approved, then
' writes the edited file back either to the table row or to the server store path. The temporary
' file is deleted when the form closes.
Imports System.IO
Imports DSOFramer
Imports Easy.Win.FC

Class frmOLEWord
    Friend FileID As String
    Friend FileExtension As String
    Friend FileDesc As String
    ''' <summary>
    ''' SaveFile gzips the bytes when DB_Compress is set, then encrypts them when DB_Encrypt is set,
    ''' in that order.
    ''' </summary>
    Friend DB_Compress As Boolean
    Friend DB_Encrypt As Boolean
    ''' <summary>
    ''' Must be filled before Load, which reads its Length to write the temporary copy.
    ''' </summary>
    Friend FileContent() As Byte

    ''' <summary>
    ''' Per-form temporary copy of the document, shared by Load, SaveFile and FormClosed.
    ''' </summary>
    Private localTempFileName As String

    Private Sub frmOLEWord_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs only after FormClosing has let the close go ahead, so any save has already been
        ' written back from this file.
        IO.File.Delete(localTempFileName) '删除客户端的临时文件
    End Sub

    Private Sub frmOLEWord_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The prompt appears only when the control reports unsaved edits; otherwise the form
        ' closes without saving.
        If dso.IsDirty Then
            Select Case MsgBox("文档内容已改变，是否保存？", vbOKCancel + vbQuestion + vbAbortRetryIgnore, "提示")
                Case vbYes
                    '=====================================================================================
                    '保存文件
                    '=====================================================================================
                    SaveFile()
                Case vbCancel
                    ' Cancelling keeps the form open, so the edits stay in the control.
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub frmOLEWord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim localTempFileStream As FileStream

        EasyUser.SetSkin(Me)

        '=====================================================================================
        '获取文件内容，生成本地虚拟文件
        '在服务端生成临时文件，客户端DOC控件打开服务端的临时文件有安全警告，而打开本地文件则没有警告。
        '客户端生成过渡文件
        '=====================================================================================
        localTempFileName = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) & "\" & Guid.NewGuid.ToString & FileExtension

        '生成缓存文件
        localTempFileStream = New FileStream(localTempFileName, FileMode.Create)
        ' The whole of FileContent is written, so the temporary copy starts identical to the
        ' stored bytes.
        localTempFileStream.Write(FileContent, 0, FileContent.Length)
        localTempFileStream.Close()
        localTempFileStream.Dispose()
        localTempFileStream = Nothing '不关闭不释放，文件一直被占用

        Me.Text = FileDesc

        '=====================================================================================
        '禁用关闭、打开和新建
        '=====================================================================================
        dso.EnableFileCommand(dsoFileCommandType.dsoFileClose) = False
        ' With close, open and new disabled, the control only ever holds the temporary file whose
        ' path SaveFile writes back.
        dso.EnableFileCommand(dsoFileCommandType.dsoFileOpen) = False
        dso.EnableFileCommand(dsoFileCommandType.dsoFileNew) = False


        dso.Open(localTempFileName) '打开文件
    End Sub
    ''' <summary>
    ''' For Save, SaveFile runs only when there are edits, and the built-in save is always
    ''' cancelled, so saving goes only through SaveFile.
    ''' </summary>
    Private Sub dso_OnFileCommand(ByVal sender As System.Object, ByVal e As AxDSOFramer._DFramerCtlEvents_OnFileCommandEvent) Handles dso.OnFileCommand
        Select Case e.item
            Case dsoFileCommandType.dsoFileSave
                If dso.IsDirty Then
                    SaveFile()
                End If
                e.cancel = True
        End Select

    End Sub
    ''' <summary>
    ''' sysSave skips the filed and approval checks. With an empty FileID the document is saved to
    ''' the temporary file only and nothing is stored.
    ''' </summary>
    Friend Sub SaveFile(Optional ByVal sysSave As Boolean = False)
        Dim localTempFileContent() As Byte
        Dim pmFileContent As Object

        ' Each lookup doubles single quotes in FileID before placing it in the SQL text; a filed
        ' flag or an approval state stops the save before anything is written.
        If FileID <> "" AndAlso Not sysSave Then
            '=====================================================================================
            '客户可能直接打开附件文件
            '=====================================================================================
            If Cnn.GetSingleValue("Select FIntoFolder from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'") Then
                MsgBox("文件已入卷，不能修改！", vbInformation, "提示")
                Exit Sub
            End If

            Dim pmCheckState As Object
            pmCheckState = Cnn.GetSingleValue("Select FCheckState from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'")
            '=====================================================================================
            '处于审批状态都不能修改
            '=====================================================================================
            If pmCheckState = "Examing" OrElse pmCheckState = "StepPassing" Then
                MsgBox("文件正在审批，不能修改！", vbInformation, "提示")
                Exit Sub
            End If
            '=====================================================================================
            '审批通过都不能修改
            '=====================================================================================
            If pmCheckState = "Passing" Then
                MsgBox("文件审批已通过，不能修改！", vbInformation, "提示")
                Exit Sub
            End If
        End If

        '=====================================================================================
        '文件发生改变，保存，客户端修改为标准保存，不再依赖SetSaveLocation等服务端实现
        '=====================================================================================
        dso.Save(localTempFileName, True, "", "")

        ' The control is closed so its saved file can be read in full, then reopened so editing
        ' can continue before the bytes are processed.
        If FileID <> "" Then
            '=====================================================================================
            '附件文件保存数据库
            '=====================================================================================
            dso.Close()
            localTempFileContent = IO.File.ReadAllBytes(localTempFileName) '读取本地文件的数据到数组

            dso.Open(localTempFileName) '重新打开
            ' Compression comes before encryption, so a reader must decrypt first and then
            ' decompress.
            If DB_Compress Then
                localTempFileContent = Compress(localTempFileContent)
            End If
            If DB_Encrypt Then
                localTempFileContent = EncryptFile(localTempFileContent)
            End If

            ' Binary storage updates FFileContent through a parameter; any other store type
            ' deletes and re-uploads StorePath/FileID plus the extension on the server.
            If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then

                '=====================================================================================
                '压缩加密后，再更新到数据库。
                '=====================================================================================
                pmFileContent = Cnn.NewParameter("@FileContent", SqlDbType.Image)
                pmFileContent.Value = localTempFileContent

                Cnn.Command.Parameters.Add(pmFileContent)

                ' FFileLength gets the length of the processed bytes, not the document's size: a
                ' 40,000-byte file that compresses to 12,000 bytes records 12,000.
                Cnn.Execute("Update t_OA_Files" & _
                            " set FFileContent=@FileContent,FFileLength=" & pmFileContent.Value.Length & _
                            " Where FFileID='" & Replace(FileID, "'", "''") & "'")
                pmFileContent = Nothing

                ' Clearing the parameters stops @FileContent from being carried into the next
                ' statement run through Cnn.Command.
                Cnn.Command.Parameters.Clear()


            Else

                '=====================================================================================
                '删除服务端文件
                '=====================================================================================
                DeleteServerFile(Cnn, OA_DocPack_File_StorePath & "/" & FileID & FileExtension)
                '=====================================================================================
                '上传文件内容到服务端
                '=====================================================================================
                UploadServerFile(Cnn, localTempFileContent, OA_DocPack_File_StorePath & "/" & FileID & FileExtension)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Compresses the document for storage (gzip, the format Easy.Win.Input.EasyDocument reads back
    ''' with DecompressFileBytes).
    ''' </summary>
    Private Function Compress(ByVal FileBytes() As Byte) As Byte()
        Using ms As New MemoryStream
            Using gz As New Compression.GZipStream(ms, Compression.CompressionMode.Compress)
                gz.Write(FileBytes, 0, FileBytes.Length)
            End Using
            ' ToArray is read only after the GZipStream is disposed, because disposal writes the
            ' final block and footer; it still works on the MemoryStream that disposal has closed.
            Return ms.ToArray
        End Using
    End Function
End Class
