<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasicItemShow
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasicItemShow))
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdPreview = New C1.Win.C1Command.C1Command()
        Me.cmdPrint = New C1.Win.C1Command.C1Command()
        Me.cmdPrintMenu = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdUseFormatPrint = New C1.Win.C1Command.C1Command()
        Me.cmdDetail = New C1.Win.C1Command.C1Command()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.cmdHelp = New C1.Win.C1Command.C1Command()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink()
        Me.DataWindow1 = New Easy.Win.EasyBase.BasicDataWindow()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUseFormatPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDetail)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 1
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览"
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 2
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Text = "打印"
        '
        'cmdPrintMenu
        '
        Me.cmdPrintMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink11, Me.C1CommandLink13})
        Me.cmdPrintMenu.HideNonRecentLinks = False
        Me.cmdPrintMenu.ImageIndex = 2
        Me.cmdPrintMenu.Name = "cmdPrintMenu"
        Me.cmdPrintMenu.ShowToolTips = True
        Me.cmdPrintMenu.Text = "打印"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdPrint
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdUseFormatPrint
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 1
        '
        'cmdUseFormatPrint
        '
        Me.cmdUseFormatPrint.Checked = True
        Me.cmdUseFormatPrint.Name = "cmdUseFormatPrint"
        Me.cmdUseFormatPrint.Text = "使用套打"
        '
        'cmdDetail
        '
        Me.cmdDetail.ImageIndex = 3
        Me.cmdDetail.Name = "cmdDetail"
        Me.cmdDetail.Text = "详细"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 0
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.cmdClose.Text = "关闭"
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageIndex = 4
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelp.Text = "帮助"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "PROPS.ICO")
        Me.ImageList1.Images.SetKeyName(4, "HELP.ICO")
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(604, 24)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.ButtonLookVert = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink3, Me.C1CommandLink10, Me.C1CommandLink1, Me.C1CommandLink2, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(321, 24)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdPreview
        Me.C1CommandLink3.MergeOrder = 10
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdPrintMenu
        Me.C1CommandLink10.MergeOrder = 11
        Me.C1CommandLink10.SortOrder = 1
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdDetail
        Me.C1CommandLink1.Delimiter = True
        Me.C1CommandLink1.SortOrder = 2
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdHelp
        Me.C1CommandLink2.Delimiter = True
        Me.C1CommandLink2.SortOrder = 3
        '
        'tlbClose
        '
        Me.tlbClose.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.MergeOrder = 12
        Me.tlbClose.SortOrder = 4
        '
        'DataWindow1
        '
        Me.DataWindow1.ActiveEditorBeginNew = Nothing
        Me.DataWindow1.BackColor = System.Drawing.SystemColors.Control
        Me.DataWindow1.DBPrimaryKey = "FID"
        Me.DataWindow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataWindow1.FixedAttachFilter = Nothing
        Me.DataWindow1.Location = New System.Drawing.Point(0, 24)
        Me.DataWindow1.Modification = Easy.Win.EasyGrid.ModificationEnum.Update
        Me.DataWindow1.Name = "DataWindow1"
        Me.DataWindow1.Size = New System.Drawing.Size(604, 361)
        Me.DataWindow1.TabIndex = 2
        Me.DataWindow1.TabStop = False
        Me.DataWindow1.TempAttachFilter = Nothing
        Me.DataWindow1.UserPrimaryKey = "FCode"
        '
        'frmBasicItemShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 385)
        Me.Controls.Add(Me.DataWindow1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmBasicItemShow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBasicItemShow"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrintMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUseFormatPrint As C1.Win.C1Command.C1Command
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents DataWindow1 As Easy.Win.EasyBase.BasicDataWindow
    Friend WithEvents cmdDetail As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
End Class
