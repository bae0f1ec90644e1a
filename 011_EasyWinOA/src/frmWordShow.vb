' Shows stored document bytes in the embedded dso viewer: Load writes FileContent to a GUID-named
' file in the internet cache folder and opens it, and FormClosed deletes that file. Callers set
' FileContent, FileExtension and FileDesc before showing the form.
Imports System.IO
Friend Class frmWordShow

    Friend FileID As String             '文件ID
    Friend FileExtension As String      '文件扩展名
    Friend FileDesc As String           '文件描述
    Friend DB_Compress As Boolean       '是否存储时压缩
    Friend DB_Encrypt As Boolean        '是否字段加密
    Friend FileContent() As Byte        '文件内容
    Dim localTempFileName As String     '本地临时文件名(全)

    Private Sub frmWordShow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        IO.File.Delete(localTempFileName)
    End Sub

    '窗体加载
    Private Sub frmWordShow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' FileExtension is appended as-is, so it needs its leading dot; ".doc" gives
        ' "<cache>\<guid>.doc".
        localTempFileName = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) & "\" & Guid.NewGuid.ToString & FileExtension
        Dim objFS As New FileStream(localTempFileName, FileMode.Create)
        objFS.Write(FileContent, 0, FileContent.Length)
        objFS.Close()
        objFS.Dispose()
        objFS = Nothing
        Me.Text = FileDesc
        ' With close, open, new and save disabled, the user only views the temporary copy.
        dso.EnableFileCommand(DSOFramer.dsoFileCommandType.dsoFileClose) = False
        dso.EnableFileCommand(DSOFramer.dsoFileCommandType.dsoFileOpen) = False
        dso.EnableFileCommand(DSOFramer.dsoFileCommandType.dsoFileNew) = False
        dso.EnableFileCommand(DSOFramer.dsoFileCommandType.dsoFileSave) = False
        dso.Open(localTempFileName)
    End Sub

End Class
