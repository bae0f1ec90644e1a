<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLoginSQLCenter
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLoginSQLCenter))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblProgramName = New System.Windows.Forms.Label
        Me.lblDesignerWebSite = New System.Windows.Forms.LinkLabel
        Me.lblDesigner = New System.Windows.Forms.Label
        Me.lblDesigner2 = New System.Windows.Forms.Label
        Me.lblClientName = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.picFlag = New System.Windows.Forms.PictureBox
        Me.btnChgPWD = New System.Windows.Forms.Button
        Me.TxtLoginPWD = New System.Windows.Forms.TextBox
        Me.CmbLoginUser = New System.Windows.Forms.ComboBox
        Me.CmbDB = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblDB = New System.Windows.Forms.Label
        Me.btnLogin = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSrvSet = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.rdoCnnectType1 = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnTestDB = New System.Windows.Forms.Button
        Me.rdoCnnectType2 = New System.Windows.Forms.RadioButton
        Me.TxtDBServer = New System.Windows.Forms.TextBox
        Me.TxtDBUser = New System.Windows.Forms.TextBox
        Me.TxtDBPWD = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        CType(Me.picFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.lblProgramName)
        Me.GroupBox1.Controls.Add(Me.lblDesignerWebSite)
        Me.GroupBox1.Controls.Add(Me.lblDesigner)
        Me.GroupBox1.Controls.Add(Me.lblDesigner2)
        Me.GroupBox1.Controls.Add(Me.lblClientName)
        Me.GroupBox1.Controls.Add(Me.lblDate)
        Me.GroupBox1.Controls.Add(Me.picFlag)
        Me.GroupBox1.Controls.Add(Me.btnChgPWD)
        Me.GroupBox1.Controls.Add(Me.TxtLoginPWD)
        Me.GroupBox1.Controls.Add(Me.CmbLoginUser)
        Me.GroupBox1.Controls.Add(Me.CmbDB)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblDB)
        Me.GroupBox1.Controls.Add(Me.btnLogin)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.btnSrvSet)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(518, 322)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'lblProgramName
        '
        Me.lblProgramName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblProgramName.ForeColor = System.Drawing.Color.Indigo
        Me.lblProgramName.Location = New System.Drawing.Point(240, 16)
        Me.lblProgramName.Name = "lblProgramName"
        Me.lblProgramName.Size = New System.Drawing.Size(256, 64)
        Me.lblProgramName.TabIndex = 23
        Me.lblProgramName.Text = "信息管理系统"
        Me.lblProgramName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDesignerWebSite
        '
        Me.lblDesignerWebSite.Location = New System.Drawing.Point(69, 300)
        Me.lblDesignerWebSite.Name = "lblDesignerWebSite"
        Me.lblDesignerWebSite.Size = New System.Drawing.Size(433, 15)
        Me.lblDesignerWebSite.TabIndex = 16
        Me.lblDesignerWebSite.TabStop = True
        Me.lblDesignerWebSite.Text = "http://www.bluepeak.example"
        '
        'lblDesigner
        '
        Me.lblDesigner.Location = New System.Drawing.Point(8, 271)
        Me.lblDesigner.Name = "lblDesigner"
        Me.lblDesigner.Size = New System.Drawing.Size(495, 17)
        Me.lblDesigner.TabIndex = 15
        Me.lblDesigner.Text = "开发单位：Bluepeak Labs"
        '
        'lblDesigner2
        '
        Me.lblDesigner2.Location = New System.Drawing.Point(69, 286)
        Me.lblDesigner2.Name = "lblDesigner2"
        Me.lblDesigner2.Size = New System.Drawing.Size(433, 17)
        Me.lblDesigner2.TabIndex = 13
        Me.lblDesigner2.Text = "Bluepeak Labs"
        '
        'lblClientName
        '
        Me.lblClientName.Location = New System.Drawing.Point(8, 254)
        Me.lblClientName.Name = "lblClientName"
        Me.lblClientName.Size = New System.Drawing.Size(495, 17)
        Me.lblClientName.TabIndex = 14
        Me.lblClientName.Text = "使用单位："
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(240, 93)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(240, 16)
        Me.lblDate.TabIndex = 11
        Me.lblDate.Text = "今天是："
        '
        'picFlag
        '
        Me.picFlag.Image = CType(resources.GetObject("picFlag.Image"), System.Drawing.Image)
        Me.picFlag.Location = New System.Drawing.Point(9, 9)
        Me.picFlag.Name = "picFlag"
        Me.picFlag.Size = New System.Drawing.Size(160, 160)
        Me.picFlag.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picFlag.TabIndex = 9
        Me.picFlag.TabStop = False
        '
        'btnChgPWD
        '
        Me.btnChgPWD.Image = CType(resources.GetObject("btnChgPWD.Image"), System.Drawing.Image)
        Me.btnChgPWD.Location = New System.Drawing.Point(490, 191)
        Me.btnChgPWD.Name = "btnChgPWD"
        Me.btnChgPWD.Size = New System.Drawing.Size(20, 18)
        Me.btnChgPWD.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.btnChgPWD, "修改密码")
        '
        'TxtLoginPWD
        '
        Me.TxtLoginPWD.Location = New System.Drawing.Point(312, 190)
        Me.TxtLoginPWD.Name = "TxtLoginPWD"
        Me.TxtLoginPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtLoginPWD.Size = New System.Drawing.Size(176, 21)
        Me.TxtLoginPWD.TabIndex = 7
        '
        'CmbLoginUser
        '
        Me.CmbLoginUser.Location = New System.Drawing.Point(312, 166)
        Me.CmbLoginUser.Name = "CmbLoginUser"
        Me.CmbLoginUser.Size = New System.Drawing.Size(176, 20)
        Me.CmbLoginUser.TabIndex = 6
        '
        'CmbDB
        '
        Me.CmbDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDB.Location = New System.Drawing.Point(312, 134)
        Me.CmbDB.Name = "CmbDB"
        Me.CmbDB.Size = New System.Drawing.Size(176, 20)
        Me.CmbDB.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(237, 194)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "操作员密码："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(237, 170)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "操作员名称："
        '
        'lblDB
        '
        Me.lblDB.AutoSize = True
        Me.lblDB.Location = New System.Drawing.Point(262, 138)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(53, 12)
        Me.lblDB.TabIndex = 1
        Me.lblDB.Text = "数据库："
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(266, 222)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(96, 26)
        Me.btnLogin.TabIndex = 1
        Me.btnLogin.Text = "确定(&L)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(394, 222)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 26)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnSrvSet
        '
        Me.btnSrvSet.Location = New System.Drawing.Point(25, 222)
        Me.btnSrvSet.Name = "btnSrvSet"
        Me.btnSrvSet.Size = New System.Drawing.Size(128, 26)
        Me.btnSrvSet.TabIndex = 3
        Me.btnSrvSet.Text = "数据源配置(&A) >>"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "登录密码："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "登录名称："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(21, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "连接方式："
        '
        'rdoCnnectType1
        '
        Me.rdoCnnectType1.Location = New System.Drawing.Point(89, 40)
        Me.rdoCnnectType1.Name = "rdoCnnectType1"
        Me.rdoCnnectType1.Size = New System.Drawing.Size(108, 18)
        Me.rdoCnnectType1.TabIndex = 3
        Me.rdoCnnectType1.Text = "Windows 身份"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "服务器名称："
        '
        'btnTestDB
        '
        Me.btnTestDB.Location = New System.Drawing.Point(8, 112)
        Me.btnTestDB.Name = "btnTestDB"
        Me.btnTestDB.Size = New System.Drawing.Size(96, 26)
        Me.btnTestDB.TabIndex = 9
        Me.btnTestDB.Text = "测试连接(&T)"
        '
        'rdoCnnectType2
        '
        Me.rdoCnnectType2.Location = New System.Drawing.Point(217, 40)
        Me.rdoCnnectType2.Name = "rdoCnnectType2"
        Me.rdoCnnectType2.Size = New System.Drawing.Size(120, 18)
        Me.rdoCnnectType2.TabIndex = 4
        Me.rdoCnnectType2.Text = "SQL Server 身份"
        '
        'TxtDBServer
        '
        Me.TxtDBServer.Location = New System.Drawing.Point(90, 16)
        Me.TxtDBServer.Name = "TxtDBServer"
        Me.TxtDBServer.Size = New System.Drawing.Size(414, 21)
        Me.TxtDBServer.TabIndex = 1
        Me.TxtDBServer.Text = "."
        '
        'TxtDBUser
        '
        Me.TxtDBUser.Location = New System.Drawing.Point(90, 60)
        Me.TxtDBUser.Name = "TxtDBUser"
        Me.TxtDBUser.Size = New System.Drawing.Size(414, 21)
        Me.TxtDBUser.TabIndex = 6
        Me.TxtDBUser.Text = "sa"
        '
        'TxtDBPWD
        '
        Me.TxtDBPWD.Location = New System.Drawing.Point(90, 84)
        Me.TxtDBPWD.Name = "TxtDBPWD"
        Me.TxtDBPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtDBPWD.Size = New System.Drawing.Size(414, 21)
        Me.TxtDBPWD.TabIndex = 8
        '
        'ToolTip1
        '
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.TxtDBPWD)
        Me.GroupBox2.Controls.Add(Me.TxtDBUser)
        Me.GroupBox2.Controls.Add(Me.TxtDBServer)
        Me.GroupBox2.Controls.Add(Me.rdoCnnectType2)
        Me.GroupBox2.Controls.Add(Me.rdoCnnectType1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.btnTestDB)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Location = New System.Drawing.Point(10, 334)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(518, 148)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "数据源配置-指定下列设置以连接到 SQL Server 数据库："
        '
        'FrmLoginSQLCenter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(538, 485)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLoginSQLCenter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "登录"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picFlag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblProgramName As System.Windows.Forms.Label
    Friend WithEvents lblDesignerWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDesigner As System.Windows.Forms.Label
    Friend WithEvents lblDesigner2 As System.Windows.Forms.Label
    Friend WithEvents lblClientName As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents picFlag As System.Windows.Forms.PictureBox
    Friend WithEvents btnChgPWD As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TxtLoginPWD As System.Windows.Forms.TextBox
    Friend WithEvents CmbLoginUser As System.Windows.Forms.ComboBox
    Friend WithEvents CmbDB As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSrvSet As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents rdoCnnectType1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnTestDB As System.Windows.Forms.Button
    Friend WithEvents rdoCnnectType2 As System.Windows.Forms.RadioButton
    Friend WithEvents TxtDBServer As System.Windows.Forms.TextBox
    Friend WithEvents TxtDBUser As System.Windows.Forms.TextBox
    Friend WithEvents TxtDBPWD As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
