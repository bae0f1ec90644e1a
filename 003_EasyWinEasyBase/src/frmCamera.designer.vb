<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCamera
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCamera))
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cmbSize = New System.Windows.Forms.ComboBox()
        Me.cmbCam = New System.Windows.Forms.ComboBox()
        Me.picView = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.C1Command1 = New C1.Win.C1Command.C1CommandControl()
        Me.C1CommandControl1 = New C1.Win.C1Command.C1CommandControl()
        Me.C1CommandControl2 = New C1.Win.C1Command.C1CommandControl()
        Me.C1CommandControl3 = New C1.Win.C1Command.C1CommandControl()
        Me.C1CommandControl4 = New C1.Win.C1Command.C1CommandControl()
        Me.cmdZoomIn = New C1.Win.C1Command.C1Command()
        Me.cmdZoomOut = New C1.Win.C1Command.C1Command()
        Me.cmdZoomNone = New C1.Win.C1Command.C1Command()
        Me.cmdReturn = New C1.Win.C1Command.C1Command()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        CType(Me.picView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.C1ToolBar1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.SuspendLayout()
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.BackColor = System.Drawing.SystemColors.Control
        Me.label2.Location = New System.Drawing.Point(174, 6)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(53, 12)
        Me.label2.TabIndex = 5
        Me.label2.Text = "分辨率："
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.BackColor = System.Drawing.SystemColors.Control
        Me.label1.Location = New System.Drawing.Point(6, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(53, 12)
        Me.label1.TabIndex = 6
        Me.label1.Text = "摄像头："
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbSize
        '
        Me.cmbSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSize.FormattingEnabled = True
        Me.cmbSize.Location = New System.Drawing.Point(229, 2)
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Size = New System.Drawing.Size(111, 20)
        Me.cmbSize.TabIndex = 3
        Me.cmbSize.TabStop = False
        '
        'cmbCam
        '
        Me.cmbCam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCam.FormattingEnabled = True
        Me.cmbCam.Location = New System.Drawing.Point(61, 2)
        Me.cmbCam.Name = "cmbCam"
        Me.cmbCam.Size = New System.Drawing.Size(111, 20)
        Me.cmbCam.TabIndex = 4
        Me.cmbCam.TabStop = False
        '
        'picView
        '
        Me.picView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picView.Location = New System.Drawing.Point(0, 0)
        Me.picView.Name = "picView"
        Me.picView.Size = New System.Drawing.Size(664, 439)
        Me.picView.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picView.TabIndex = 7
        Me.picView.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.picView)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(663, 438)
        Me.Panel1.TabIndex = 8
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5, Me.C1CommandLink6, Me.C1CommandLink9, Me.C1CommandLink10, Me.C1CommandLink11})
        Me.C1ToolBar1.Controls.Add(Me.label1)
        Me.C1ToolBar1.Controls.Add(Me.cmbCam)
        Me.C1ToolBar1.Controls.Add(Me.label2)
        Me.C1ToolBar1.Controls.Add(Me.cmbSize)
        Me.C1ToolBar1.Location = New System.Drawing.Point(10, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(464, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl1)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl2)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl3)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl4)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomIn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomOut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomNone)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReturn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'C1Command1
        '
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "New Command"
        '
        'C1CommandControl1
        '
        Me.C1CommandControl1.Control = Me.label1
        Me.C1CommandControl1.Name = "C1CommandControl1"
        '
        'C1CommandControl2
        '
        Me.C1CommandControl2.Control = Me.cmbCam
        Me.C1CommandControl2.Name = "C1CommandControl2"
        '
        'C1CommandControl3
        '
        Me.C1CommandControl3.Control = Me.label2
        Me.C1CommandControl3.Name = "C1CommandControl3"
        '
        'C1CommandControl4
        '
        Me.C1CommandControl4.Control = Me.cmbSize
        Me.C1CommandControl4.Name = "C1CommandControl4"
        '
        'cmdZoomIn
        '
        Me.cmdZoomIn.ImageIndex = 0
        Me.cmdZoomIn.Name = "cmdZoomIn"
        Me.cmdZoomIn.Text = "放大"
        '
        'cmdZoomOut
        '
        Me.cmdZoomOut.ImageIndex = 1
        Me.cmdZoomOut.Name = "cmdZoomOut"
        Me.cmdZoomOut.Text = "缩小"
        '
        'cmdZoomNone
        '
        Me.cmdZoomNone.ImageIndex = 2
        Me.cmdZoomNone.Name = "cmdZoomNone"
        Me.cmdZoomNone.Text = "原始大小"
        '
        'cmdReturn
        '
        Me.cmdReturn.ImageIndex = 3
        Me.cmdReturn.Name = "cmdReturn"
        Me.cmdReturn.Text = "拍照返回"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 4
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "tvuZoomIn.ico")
        Me.ImageList1.Images.SetKeyName(1, "tvuZoomOut.ico")
        Me.ImageList1.Images.SetKeyName(2, "AutoSize")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "CLOSE.ICO")
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.C1CommandControl1
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.C1CommandControl2
        Me.C1CommandLink2.SortOrder = 1
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.C1CommandControl3
        Me.C1CommandLink3.SortOrder = 2
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.C1CommandControl4
        Me.C1CommandLink4.SortOrder = 3
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdZoomIn
        Me.C1CommandLink5.SortOrder = 4
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdZoomOut
        Me.C1CommandLink6.SortOrder = 5
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdZoomNone
        Me.C1CommandLink9.SortOrder = 6
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdReturn
        Me.C1CommandLink10.Delimiter = True
        Me.C1CommandLink10.SortOrder = 7
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdClose
        Me.C1CommandLink11.SortOrder = 8
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(663, 25)
        '
        'frmCamera
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 463)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCamera"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "拍照"
        CType(Me.picView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.C1ToolBar1.ResumeLayout(False)
        Me.C1ToolBar1.PerformLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents cmbSize As System.Windows.Forms.ComboBox
    Private WithEvents cmbCam As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picView As System.Windows.Forms.PictureBox
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandControl1 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandControl2 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandControl3 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandControl4 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomIn As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomOut As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomNone As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReturn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink

End Class
