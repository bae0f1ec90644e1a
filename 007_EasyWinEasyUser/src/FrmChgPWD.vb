''' <summary>
''' 修改密码：登录窗口中为用户 UserName(已按 SQLEncode 转义)在连接 Cnn 的数据库中修改密码，须先输入原密码。
''' </summary>
Friend Class FrmChgPWD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection btnOK_Click verifies and updates the password on; nothing in this form
    ''' assigns it, so it has to be set before the dialog is used.
    ''' </summary>
    Friend Cnn As EasyDBConnection
    ''' <summary>
    ''' Both the caption and the queries turn each "''" back into "'", so a name held as a''b is
    ''' shown and looked up as a'b.
    ''' </summary>
    Friend UserName As String = ""
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOldPWD As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPWD As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPWD2 As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label : Me.Label3 = New System.Windows.Forms.Label
        Me.txtOldPWD = New System.Windows.Forms.TextBox : Me.txtNewPWD = New System.Windows.Forms.TextBox : Me.txtNewPWD2 = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 15, 80, 20) : Me.Label1.Text = "原密码："
        Me.txtOldPWD.SetBounds(95, 12, 180, 21) : Me.txtOldPWD.UseSystemPasswordChar = True : Me.txtOldPWD.Name = "txtOldPWD"
        Me.Label2.SetBounds(12, 45, 80, 20) : Me.Label2.Text = "新密码："
        Me.txtNewPWD.SetBounds(95, 42, 180, 21) : Me.txtNewPWD.UseSystemPasswordChar = True : Me.txtNewPWD.Name = "txtNewPWD"
        Me.Label3.SetBounds(12, 75, 80, 20) : Me.Label3.Text = "确认新密码："
        Me.txtNewPWD2.SetBounds(95, 72, 180, 21) : Me.txtNewPWD2.UseSystemPasswordChar = True : Me.txtNewPWD2.Name = "txtNewPWD2"
        Me.btnOK.SetBounds(119, 108, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(200, 108, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(290, 145)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtOldPWD, Me.Label2, Me.txtNewPWD, Me.Label3, Me.txtNewPWD2, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "FrmChgPWD"
        Me.Text = "修改密码"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FrmChgPWD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GetLanguageText("User.FrmChgPWD", "修改密码") & "－" & Replace(UserName, "''", "'")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Name As String = Replace(UserName, "''", "'")
        ' The old password is checked by finding an enabled user with this name whose FPwd, with
        ' null read as empty, equals Cryptogram of the typed text; a UserID of 0 is taken as no
        ' match.
        Dim UserID As Integer = Val(IsNullValue(GetValue(Cnn, "Select FID from t_User Where FUserName=@p0 And IsNull(FPwd,'')=@p1 And FDisabled=0", Name, Cryptogram(txtOldPWD.Text))))
        If UserID = 0 Then
            MsgBox(GetLanguageText("User.FrmChgPWD.Prompt1", "用户名称或原密码错误，请重试！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            txtOldPWD.SelectAll() : txtOldPWD.Focus()
            Exit Sub
        End If
        If txtNewPWD.Text <> txtNewPWD2.Text Then
            MsgBox(GetLanguageText("User.FrmChgPWD.Prompt2", "两次输入的新密码不一致！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            txtNewPWD2.SelectAll() : txtNewPWD2.Focus()
            Exit Sub
        End If
        Dim Paras As New EasyDBConnection.ParameterCollection
        ' Stored through the same Cryptogram transform that the check above uses, so the new
        ' password matches the next time it is verified.
        Paras.Add("@Pwd", Cryptogram(txtNewPWD.Text), System.Data.SqlDbType.NVarChar)
        Paras.Add("@ID", UserID, System.Data.SqlDbType.Int)
        Cnn.Execute("Update t_User Set FPwd=@Pwd Where FID=@ID", Paras)
        WriteOperateLog("修改密码", UserID, Cnn)
        MsgBox(GetLanguageText("User.FrmChgPWD.Prompt3", "密码已修改！"), MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
        ' Only the success path sets DialogResult, which closes the dialog; the failed checks
        ' return early and leave it open for another try.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
