<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Partial Class frmActRestore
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDBBackFile = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtDBName = New System.Windows.Forms.TextBox
        Me.btnGetBackFile = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TxtDBPWD = New System.Windows.Forms.TextBox
        Me.TxtDBUser = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.rdoCnnectType2 = New System.Windows.Forms.RadioButton
        Me.rdoCnnectType1 = New System.Windows.Forms.RadioButton
        Me.cmbDBServerName = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkNewReg = New System.Windows.Forms.CheckBox
        Me.chkCoverExists = New System.Windows.Forms.CheckBox
        Me.txtDBPath = New System.Windows.Forms.TextBox
        Me.btnGetDBPath = New System.Windows.Forms.Button
        Me.lblDBPath = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "注册代码："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCode
        '
        Me.txtCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCode.Location = New System.Drawing.Point(100, 36)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(294, 21)
        Me.txtCode.TabIndex = 1
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(100, 64)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(294, 21)
        Me.txtName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "注册名称："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDBBackFile
        '
        Me.txtDBBackFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBBackFile.Location = New System.Drawing.Point(100, 91)
        Me.txtDBBackFile.Name = "txtDBBackFile"
        Me.txtDBBackFile.Size = New System.Drawing.Size(282, 21)
        Me.txtDBBackFile.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 93)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "备份文件："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "数据库实体："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDBName
        '
        Me.txtDBName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBName.Location = New System.Drawing.Point(100, 118)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(294, 21)
        Me.txtDBName.TabIndex = 1
        '
        'btnGetBackFile
        '
        Me.btnGetBackFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetBackFile.Location = New System.Drawing.Point(382, 91)
        Me.btnGetBackFile.Name = "btnGetBackFile"
        Me.btnGetBackFile.Size = New System.Drawing.Size(14, 21)
        Me.btnGetBackFile.TabIndex = 2
        Me.btnGetBackFile.Text = ">"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(246, 381)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(342, 381)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "取消(&C)"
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
        Me.GroupBox1.Location = New System.Drawing.Point(14, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(406, 158)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "服务器设置"
        '
        'TxtDBPWD
        '
        Me.TxtDBPWD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDBPWD.Location = New System.Drawing.Point(100, 122)
        Me.TxtDBPWD.Name = "TxtDBPWD"
        Me.TxtDBPWD.PasswordChar = "*"c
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
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkNewReg)
        Me.GroupBox2.Controls.Add(Me.txtCode)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtName)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtDBName)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtDBBackFile)
        Me.GroupBox2.Controls.Add(Me.btnGetBackFile)
        Me.GroupBox2.Controls.Add(Me.chkCoverExists)
        Me.GroupBox2.Controls.Add(Me.txtDBPath)
        Me.GroupBox2.Controls.Add(Me.btnGetDBPath)
        Me.GroupBox2.Controls.Add(Me.lblDBPath)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(406, 195)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "数据信息"
        '
        'chkNewReg
        '
        Me.chkNewReg.AutoSize = True
        Me.chkNewReg.Checked = True
        Me.chkNewReg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNewReg.Location = New System.Drawing.Point(100, 14)
        Me.chkNewReg.Name = "chkNewReg"
        Me.chkNewReg.Size = New System.Drawing.Size(72, 16)
        Me.chkNewReg.TabIndex = 3
        Me.chkNewReg.Text = "新建注册"
        '
        'chkCoverExists
        '
        Me.chkCoverExists.AutoSize = True
        Me.chkCoverExists.Location = New System.Drawing.Point(100, 173)
        Me.chkCoverExists.Name = "chkCoverExists"
        Me.chkCoverExists.Size = New System.Drawing.Size(204, 16)
        Me.chkCoverExists.TabIndex = 3
        Me.chkCoverExists.Text = "如果数据库实体已存在，则覆盖它"
        '
        'txtDBPath
        '
        Me.txtDBPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBPath.Location = New System.Drawing.Point(100, 146)
        Me.txtDBPath.Name = "txtDBPath"
        Me.txtDBPath.Size = New System.Drawing.Size(282, 21)
        Me.txtDBPath.TabIndex = 1
        '
        'btnGetDBPath
        '
        Me.btnGetDBPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetDBPath.Location = New System.Drawing.Point(382, 146)
        Me.btnGetDBPath.Name = "btnGetDBPath"
        Me.btnGetDBPath.Size = New System.Drawing.Size(14, 21)
        Me.btnGetDBPath.TabIndex = 2
        Me.btnGetDBPath.Text = ">"
        '
        'lblDBPath
        '
        Me.lblDBPath.Location = New System.Drawing.Point(8, 148)
        Me.lblDBPath.Name = "lblDBPath"
        Me.lblDBPath.Size = New System.Drawing.Size(88, 12)
        Me.lblDBPath.TabIndex = 0
        Me.lblDBPath.Text = "数据库路径："
        Me.lblDBPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmActRestore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(436, 415)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActRestore"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "还原帐套"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rdoCnnectType2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCnnectType1 As System.Windows.Forms.RadioButton
    Friend WithEvents TxtDBPWD As System.Windows.Forms.TextBox
    Friend WithEvents TxtDBUser As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDBServerName As System.Windows.Forms.ComboBox
    Friend WithEvents chkNewReg As System.Windows.Forms.CheckBox
    Friend WithEvents chkCoverExists As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetBackFile As System.Windows.Forms.Button
    Friend WithEvents txtDBPath As System.Windows.Forms.TextBox
    Friend WithEvents lblDBPath As System.Windows.Forms.Label
    Friend WithEvents btnGetDBPath As System.Windows.Forms.Button
    Friend WithEvents txtDBBackFile As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
End Class
