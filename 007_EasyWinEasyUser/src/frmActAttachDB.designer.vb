Partial Class frmActAttachDB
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDBName = New System.Windows.Forms.TextBox
        Me.txtMDFFile = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnGetMdfFile = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TxtDBPWD = New System.Windows.Forms.TextBox
        Me.TxtDBUser = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.rdoCnnectType2 = New System.Windows.Forms.RadioButton
        Me.rdoCnnectType1 = New System.Windows.Forms.RadioButton
        Me.cmbDBServerName = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 203)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "数据库名称："
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(118, 203)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(294, 21)
        Me.txtDBName.TabIndex = 1
        '
        'txtMDFFile
        '
        Me.txtMDFFile.Location = New System.Drawing.Point(118, 176)
        Me.txtMDFFile.Name = "txtMDFFile"
        Me.txtMDFFile.Size = New System.Drawing.Size(294, 21)
        Me.txtMDFFile.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 178)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "数据库文件："
        '
        'btnGetMdfFile
        '
        Me.btnGetMdfFile.Location = New System.Drawing.Point(414, 176)
        Me.btnGetMdfFile.Name = "btnGetMdfFile"
        Me.btnGetMdfFile.Size = New System.Drawing.Size(16, 23)
        Me.btnGetMdfFile.TabIndex = 18
        Me.btnGetMdfFile.Text = ">"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(267, 361)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "附加(&A)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(355, 361)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "放弃(&C)"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtCode)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtName)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtComment)
        Me.GroupBox2.Location = New System.Drawing.Point(18, 230)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(406, 114)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "帐套信息"
        '
        'txtCode
        '
        Me.txtCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCode.Location = New System.Drawing.Point(100, 20)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(294, 21)
        Me.txtCode.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "注册代码："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(100, 48)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(294, 21)
        Me.txtName.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "注册名称："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 77)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(91, 17)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "备注："
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(100, 75)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(294, 21)
        Me.txtComment.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TxtDBPWD)
        Me.GroupBox1.Controls.Add(Me.TxtDBUser)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.rdoCnnectType2)
        Me.GroupBox1.Controls.Add(Me.rdoCnnectType1)
        Me.GroupBox1.Controls.Add(Me.cmbDBServerName)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(406, 158)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "服务器设置"
        '
        'TxtDBPWD
        '
        Me.TxtDBPWD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDBPWD.Location = New System.Drawing.Point(100, 122)
        Me.TxtDBPWD.Name = "TxtDBPWD"
        Me.TxtDBPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtDBPWD.Size = New System.Drawing.Size(294, 21)
        Me.TxtDBPWD.TabIndex = 12
        '
        'TxtDBUser
        '
        Me.TxtDBUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDBUser.Location = New System.Drawing.Point(100, 95)
        Me.TxtDBUser.Name = "TxtDBUser"
        Me.TxtDBUser.Size = New System.Drawing.Size(294, 21)
        Me.TxtDBUser.TabIndex = 10
        Me.TxtDBUser.Text = "sa"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 124)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 12)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "登录密码："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(10, 97)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(86, 12)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "登录名称："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rdoCnnectType2
        '
        Me.rdoCnnectType2.AutoSize = True
        Me.rdoCnnectType2.Checked = True
        Me.rdoCnnectType2.Location = New System.Drawing.Point(31, 70)
        Me.rdoCnnectType2.Name = "rdoCnnectType2"
        Me.rdoCnnectType2.Size = New System.Drawing.Size(113, 16)
        Me.rdoCnnectType2.TabIndex = 6
        Me.rdoCnnectType2.TabStop = True
        Me.rdoCnnectType2.Text = "SQL Server 身份"
        '
        'rdoCnnectType1
        '
        Me.rdoCnnectType1.AutoSize = True
        Me.rdoCnnectType1.Location = New System.Drawing.Point(31, 48)
        Me.rdoCnnectType1.Name = "rdoCnnectType1"
        Me.rdoCnnectType1.Size = New System.Drawing.Size(95, 16)
        Me.rdoCnnectType1.TabIndex = 5
        Me.rdoCnnectType1.Text = "Windows 身份"
        '
        'cmbDBServerName
        '
        Me.cmbDBServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDBServerName.Location = New System.Drawing.Point(100, 20)
        Me.cmbDBServerName.Name = "cmbDBServerName"
        Me.cmbDBServerName.Size = New System.Drawing.Size(294, 20)
        Me.cmbDBServerName.TabIndex = 1
        Me.cmbDBServerName.Text = "."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "数据库服务器："
        '
        'frmActAttachDB
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(447, 399)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnGetMdfFile)
        Me.Controls.Add(Me.txtMDFFile)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDBName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActAttachDB"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "附加数据库"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents txtMDFFile As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnGetMdfFile As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtDBPWD As System.Windows.Forms.TextBox
    Friend WithEvents TxtDBUser As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents rdoCnnectType2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCnnectType1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbDBServerName As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
