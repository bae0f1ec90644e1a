''' <summary>
''' 备份文件：数据库服务器(ServerName)上备份文件的路径(txtPath，以 \ 结尾)和文件名(txtFile)。
''' </summary>
Friend Class frmActBackFile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects a backup folder and file name on the database server. The caller sets CnnMaster and
    ''' ServerName before showing the dialog. On load, an empty folder box is filled with the folder
    ''' of the master database's primary file. OK is accepted only when both boxes are non-blank;
    ''' the folder is trimmed and given a trailing separator, so txtPath followed by txtFile forms a
    ''' full server path.
    ''' </summary>
    Friend CnnMaster As EasyDBConnection
    Friend ServerName As String = ""
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblServer = New System.Windows.Forms.Label : Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label
        Me.txtPath = New System.Windows.Forms.TextBox : Me.txtFile = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblServer.SetBounds(12, 12, 390, 20)
        Me.Label1.SetBounds(12, 42, 90, 20) : Me.Label1.Text = "备份路径："
        Me.txtPath.SetBounds(105, 39, 300, 21) : Me.txtPath.Name = "txtPath"
        Me.Label2.SetBounds(12, 72, 90, 20) : Me.Label2.Text = "备份文件："
        Me.txtFile.SetBounds(105, 69, 300, 21) : Me.txtFile.Name = "txtFile"
        Me.btnOK.SetBounds(244, 105, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(330, 105, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(420, 142)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblServer, Me.Label1, Me.txtPath, Me.Label2, Me.txtFile, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmActBackFile"
        Me.Text = "备份文件"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmActBackFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmActBackFile", LanguageName, Me)
        lblServer.Text = "数据库服务器：" & ServerName
        If txtPath.Text = "" AndAlso CnnMaster IsNot Nothing Then
            '服务器的默认备份目录：master 数据文件所在的文件夹（服务器的路径可用 \ 或 /）
            Try
                ' In master..sysfiles, fileid 1 is master's primary data file, and this reads its
                ' full path on the server.
                Dim FileName As String = IsNullValue(CnnMaster.GetSingleValue("Select filename from master..sysfiles Where fileid=1"))
                ' Slashes are turned into backslashes only for the search, so the cut keeps the
                ' original characters. For example, in 'C:/Data/master.mdf' the last separator is
                ' at position 8, so Left returns 'C:/Data/'. If the path has no separator,
                ' InStrRev gives 0 and the box stays empty.
                txtPath.Text = Microsoft.VisualBasic.Left(FileName, InStrRev(Replace(FileName, "/", "\"), "\"))
            Catch
            End Try
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtPath.Text) = "" OrElse Trim(txtFile.Text) = "" Then
            MsgBox(GetLanguageText("User.frmActBackFile.Prompt1", "请指定备份路径和文件！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        txtPath.Text = Trim(txtPath.Text)
        ' Either separator counts as a trailing one, matching the Load step that accepts '/'. For
        ' example, 'D:\Bak' becomes 'D:\Bak\'.
        If Not txtPath.Text.EndsWith("\") AndAlso Not txtPath.Text.EndsWith("/") Then txtPath.Text &= "\"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
