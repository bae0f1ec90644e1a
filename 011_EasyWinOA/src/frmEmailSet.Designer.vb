<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmEmailSet
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSMTPServer = New System.Windows.Forms.Label
        Me.txtSMTPServer = New System.Windows.Forms.TextBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblUser = New System.Windows.Forms.Label
        Me.txtPsw = New System.Windows.Forms.TextBox
        Me.lblPSW = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.txtDisplayName = New System.Windows.Forms.TextBox
        Me.lblEMailAddress = New System.Windows.Forms.Label
        Me.txtEMailAddress = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblSMTPServer
        '
        Me.lblSMTPServer.AutoSize = True
        Me.lblSMTPServer.Location = New System.Drawing.Point(12, 93)
        Me.lblSMTPServer.Name = "lblSMTPServer"
        Me.lblSMTPServer.Size = New System.Drawing.Size(131, 12)
        Me.lblSMTPServer.TabIndex = 4
        Me.lblSMTPServer.Text = "发送邮件服务器(SMTP):"
        Me.lblSMTPServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSMTPServer
        '
        Me.txtSMTPServer.Location = New System.Drawing.Point(14, 111)
        Me.txtSMTPServer.Name = "txtSMTPServer"
        Me.txtSMTPServer.Size = New System.Drawing.Size(282, 21)
        Me.txtSMTPServer.TabIndex = 5
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(14, 150)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(282, 21)
        Me.txtUserName.TabIndex = 7
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(12, 135)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(59, 12)
        Me.lblUser.TabIndex = 6
        Me.lblUser.Text = "账户名称:"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPsw
        '
        Me.txtPsw.Location = New System.Drawing.Point(14, 189)
        Me.txtPsw.Name = "txtPsw"
        Me.txtPsw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPsw.Size = New System.Drawing.Size(282, 21)
        Me.txtPsw.TabIndex = 9
        '
        'lblPSW
        '
        Me.lblPSW.AutoSize = True
        Me.lblPSW.Location = New System.Drawing.Point(12, 174)
        Me.lblPSW.Name = "lblPSW"
        Me.lblPSW.Size = New System.Drawing.Size(35, 12)
        Me.lblPSW.TabIndex = 8
        Me.lblPSW.Text = "密码:"
        Me.lblPSW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(318, 25)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(318, 61)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDisplay
        '
        Me.lblDisplay.AutoSize = True
        Me.lblDisplay.Location = New System.Drawing.Point(12, 51)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(59, 12)
        Me.lblDisplay.TabIndex = 2
        Me.lblDisplay.Text = "显示名称:"
        Me.lblDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Location = New System.Drawing.Point(14, 69)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(282, 21)
        Me.txtDisplayName.TabIndex = 3
        '
        'lblEMailAddress
        '
        Me.lblEMailAddress.AutoSize = True
        Me.lblEMailAddress.Location = New System.Drawing.Point(12, 9)
        Me.lblEMailAddress.Name = "lblEMailAddress"
        Me.lblEMailAddress.Size = New System.Drawing.Size(83, 12)
        Me.lblEMailAddress.TabIndex = 0
        Me.lblEMailAddress.Text = "电子邮件地址:"
        Me.lblEMailAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEMailAddress
        '
        Me.txtEMailAddress.Location = New System.Drawing.Point(14, 27)
        Me.txtEMailAddress.Name = "txtEMailAddress"
        Me.txtEMailAddress.Size = New System.Drawing.Size(282, 21)
        Me.txtEMailAddress.TabIndex = 1
        '
        'frmEmailSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(405, 260)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtPsw)
        Me.Controls.Add(Me.lblPSW)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.txtEMailAddress)
        Me.Controls.Add(Me.txtDisplayName)
        Me.Controls.Add(Me.lblEMailAddress)
        Me.Controls.Add(Me.txtSMTPServer)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.lblSMTPServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEmailSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "邮箱账户设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSMTPServer As System.Windows.Forms.Label
    Friend WithEvents txtSMTPServer As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtPsw As System.Windows.Forms.TextBox
    Friend WithEvents lblPSW As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents lblEMailAddress As System.Windows.Forms.Label
    Friend WithEvents txtEMailAddress As System.Windows.Forms.TextBox
End Class
