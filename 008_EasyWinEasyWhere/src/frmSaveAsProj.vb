''' <summary>
''' Asks the name of a filter scheme and where to keep it: RadioButton1 is the private scheme in
''' the local settings, RadioButton2 the shared scheme in the main database.
''' </summary>
Friend Class frmSaveAsProj
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtProjName As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Private Label1 As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtProjName = New System.Windows.Forms.TextBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "方案名称："
        Me.txtProjName.Location = New System.Drawing.Point(84, 12)
        Me.txtProjName.Name = "txtProjName"
        Me.txtProjName.Size = New System.Drawing.Size(200, 21)
        Me.txtProjName.TabIndex = 0
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(84, 44)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.Text = "私有方案"
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(184, 44)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.Text = "共享方案"
        Me.btnOk.Location = New System.Drawing.Point(128, 78)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确定(&O)"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(209, 78)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "取消(&C)"
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(298, 113)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtProjName, Me.RadioButton1, Me.RadioButton2, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveAsProj"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "方案另存为"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub frmSaveAsProj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not EasyUser.Skin Is Nothing Then EasyUser.SetSkin(Me)
        If Not EasyUser.IsDefaultLanguage Then EasyUser.SetFormLanguage("Report.FilterDialog.SaveAsProj", Me)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' A name that is blank or only spaces keeps the dialog open and returns the focus to the
        ' box. The text itself is left as typed, untrimmed.
        If Trim(txtProjName.Text) = "" Then
            MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt18", "请输入方案名称！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            txtProjName.Focus()
            Exit Sub
        End If
        ' OK is reached only with a non-blank name.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
