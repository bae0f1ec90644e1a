<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUrgeSend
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
    '可以使用窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUrgeSend))
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdSend = New C1.Win.C1Command.C1Command
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.cmdDelete = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblSendTime = New System.Windows.Forms.Label
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.lblReceiver = New System.Windows.Forms.Label
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(618, 32)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink5, Me.C1CommandLink4})
        Me.C1ToolBar1.Location = New System.Drawing.Point(3, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(301, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdSend)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdSend
        '
        Me.cmdSend.ImageIndex = 0
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.Text = "发送"
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.ImageIndex = 1
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "保存"
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.ImageIndex = 2
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Text = "删除"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 3
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "返回"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdSend
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdSave
        Me.C1CommandLink2.SortOrder = 1
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdDelete
        Me.C1CommandLink3.SortOrder = 2
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdClose
        Me.C1CommandLink4.Delimiter = True
        Me.C1CommandLink4.SortOrder = 4
        '
        'txtMessage
        '
        Me.txtMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMessage.Location = New System.Drawing.Point(0, 84)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMessage.Size = New System.Drawing.Size(618, 336)
        Me.txtMessage.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(330, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "催办发送时间："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "催办任务："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "催办接收者："
        '
        'lblSendTime
        '
        Me.lblSendTime.AutoSize = True
        Me.lblSendTime.Location = New System.Drawing.Point(425, 35)
        Me.lblSendTime.Name = "lblSendTime"
        Me.lblSendTime.Size = New System.Drawing.Size(0, 12)
        Me.lblSendTime.TabIndex = 6
        '
        'lblTaskName
        '
        Me.lblTaskName.AutoSize = True
        Me.lblTaskName.Location = New System.Drawing.Point(89, 58)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(0, 12)
        Me.lblTaskName.TabIndex = 7
        '
        'lblReceiver
        '
        Me.lblReceiver.AutoSize = True
        Me.lblReceiver.Location = New System.Drawing.Point(89, 35)
        Me.lblReceiver.Name = "lblReceiver"
        Me.lblReceiver.Size = New System.Drawing.Size(0, 12)
        Me.lblReceiver.TabIndex = 8
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdHelp
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 3
        '
        'cmdHelp
        '
        Me.cmdHelp.Image = My.Resources.Resources.HELP
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelp.Text = "帮助"
        '
        'frmUrgeSend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(618, 421)
        Me.Controls.Add(Me.lblReceiver)
        Me.Controls.Add(Me.lblTaskName)
        Me.Controls.Add(Me.lblSendTime)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUrgeSend"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "催办意见录入"
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents cmdSend As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblReceiver As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents lblSendTime As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
End Class
