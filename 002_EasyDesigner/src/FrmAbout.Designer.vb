Partial Class FrmAbout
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

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblDesigner As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblEnvironment As System.Windows.Forms.Label
    Friend WithEvents lblProgramName As System.Windows.Forms.Label
    Friend WithEvents PicFlag As System.Windows.Forms.PictureBox
    Friend WithEvents lblDesignerWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lstDllVersion As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAbout))
        Me.lblProgramName = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblDesigner = New System.Windows.Forms.Label
        Me.lblEnvironment = New System.Windows.Forms.Label
        Me.PicFlag = New System.Windows.Forms.PictureBox
        Me.lblDesignerWebSite = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstDllVersion = New System.Windows.Forms.ListBox
        CType(Me.PicFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProgramName
        '
        Me.lblProgramName.AutoSize = True
        Me.lblProgramName.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblProgramName.Location = New System.Drawing.Point(164, 16)
        Me.lblProgramName.Name = "lblProgramName"
        Me.lblProgramName.Size = New System.Drawing.Size(209, 12)
        Me.lblProgramName.TabIndex = 0
        Me.lblProgramName.Text = "产品名称：企业信息管理系统开发平台"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(176, 48)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(113, 12)
        Me.lblVersion.TabIndex = 0
        Me.lblVersion.Text = "版本号：2.0.2007.1"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(476, 276)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "确定"
        '
        'lblDesigner
        '
        Me.lblDesigner.AutoSize = True
        Me.lblDesigner.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblDesigner.Location = New System.Drawing.Point(164, 210)
        Me.lblDesigner.Name = "lblDesigner"
        Me.lblDesigner.Size = New System.Drawing.Size(197, 12)
        Me.lblDesigner.TabIndex = 0
        Me.lblDesigner.Text = "版权所有：示例软件有限公司"
        '
        'lblEnvironment
        '
        Me.lblEnvironment.AutoSize = True
        Me.lblEnvironment.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblEnvironment.Location = New System.Drawing.Point(164, 181)
        Me.lblEnvironment.Name = "lblEnvironment"
        Me.lblEnvironment.Size = New System.Drawing.Size(209, 12)
        Me.lblEnvironment.TabIndex = 0
        Me.lblEnvironment.Text = "运行环境：Microsoft .Net Framework"
        '
        'PicFlag
        '
        Me.PicFlag.Image = CType(resources.GetObject("PicFlag.Image"), System.Drawing.Image)
        Me.PicFlag.Location = New System.Drawing.Point(0, 0)
        Me.PicFlag.Name = "PicFlag"
        Me.PicFlag.Size = New System.Drawing.Size(160, 160)
        Me.PicFlag.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PicFlag.TabIndex = 2
        Me.PicFlag.TabStop = False
        '
        'lblDesignerWebSite
        '
        Me.lblDesignerWebSite.Location = New System.Drawing.Point(224, 229)
        Me.lblDesignerWebSite.Name = "lblDesignerWebSite"
        Me.lblDesignerWebSite.Size = New System.Drawing.Size(236, 15)
        Me.lblDesignerWebSite.TabIndex = 5
        Me.lblDesignerWebSite.TabStop = True
        Me.lblDesignerWebSite.Text = "http://www.software.example"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(12, 280)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(448, 46)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "警告： 本计算机程序受版权法和国际条约的保护。如未经授权而擅自使用、复制或传播本程序(或其中任何部分)，将受到严厉的刑事及民" & _
            "事制裁，并将在法律许可的范围内受到最大可能的起诉。"
        '
        'lstDllVersion
        '
        Me.lstDllVersion.FormattingEnabled = True
        Me.lstDllVersion.ItemHeight = 12
        Me.lstDllVersion.Location = New System.Drawing.Point(166, 72)
        Me.lstDllVersion.Name = "lstDllVersion"
        Me.lstDllVersion.Size = New System.Drawing.Size(387, 100)
        Me.lstDllVersion.TabIndex = 7
        '
        'FrmAbout
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(563, 345)
        Me.Controls.Add(Me.lstDllVersion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDesignerWebSite)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblProgramName)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblDesigner)
        Me.Controls.Add(Me.lblEnvironment)
        Me.Controls.Add(Me.PicFlag)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "关于"
        CType(Me.PicFlag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
