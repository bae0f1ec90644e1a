Partial Public Class BasicItemEditorFreeForm
    Inherits Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BasicItemEditorFreeForm))
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdAdd = New C1.Win.C1Command.C1ContextMenu()
        Me.mniNew = New C1.Win.C1Command.C1CommandLink()
        Me.cmdNew = New C1.Win.C1Command.C1Command()
        Me.mniNewCopy = New C1.Win.C1Command.C1CommandLink()
        Me.cmdNewCopy = New C1.Win.C1Command.C1Command()
        Me.cmdSave = New C1.Win.C1Command.C1Command()
        Me.cmdMoveTop = New C1.Win.C1Command.C1Command()
        Me.cmdMovePrior = New C1.Win.C1Command.C1Command()
        Me.cmdMoveNext = New C1.Win.C1Command.C1Command()
        Me.cmdMoveEnd = New C1.Win.C1Command.C1Command()
        Me.cmdCheck = New C1.Win.C1Command.C1Command()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.cmdUnCheck = New C1.Win.C1Command.C1Command()
        Me.cmdPreview = New C1.Win.C1Command.C1Command()
        Me.cmdPrint = New C1.Win.C1Command.C1Command()
        Me.cmdBatchPrint = New C1.Win.C1Command.C1Command()
        Me.cmdAddRow = New C1.Win.C1Command.C1Command()
        Me.cmdDeleteRow = New C1.Win.C1Command.C1Command()
        Me.cmdPrintMenu = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdUseFormatPrint = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDownloadAllDoc = New C1.Win.C1Command.C1Command()
        Me.cmdLocate = New C1.Win.C1Command.C1Command()
        Me.cmdInsertRow = New C1.Win.C1Command.C1Command()
        Me.cmdCopyRow = New C1.Win.C1Command.C1Command()
        Me.cmdPasteRow = New C1.Win.C1Command.C1Command()
        Me.cmdGridSet = New C1.Win.C1Command.C1Command()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.tlbNew = New C1.Win.C1Command.C1CommandLink()
        Me.tlbSave = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink()
        Me.tlbTop = New C1.Win.C1Command.C1CommandLink()
        Me.tlbPrior = New C1.Win.C1Command.C1CommandLink()
        Me.tlbNext = New C1.Win.C1Command.C1CommandLink()
        Me.tlbEnd = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.tlbPreview = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink()
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stbHelp = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DataWindow1 = New BasicDataWindow()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdAdd)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNew)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNewCopy)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMoveTop)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMovePrior)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMoveNext)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMoveEnd)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBatchPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUseFormatPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInsertRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCopyRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPasteRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDownloadAllDoc)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdAdd
        '
        Me.cmdAdd.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniNew, Me.mniNewCopy})
        Me.cmdAdd.DropDown = True
        Me.cmdAdd.HideNonRecentLinks = False
        Me.cmdAdd.ImageIndex = 0
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.ShowToolTips = True
        Me.cmdAdd.Text = "新增"
        Me.cmdAdd.ToolTipText = "新增"
        '
        'mniNew
        '
        Me.mniNew.Command = Me.cmdNew
        '
        'cmdNew
        '
        Me.cmdNew.DropDown = True
        Me.cmdNew.ImageIndex = 0
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.cmdNew.Text = "新增"
        Me.cmdNew.ToolTipText = "新增(Ctrl+A)"
        '
        'mniNewCopy
        '
        Me.mniNewCopy.Command = Me.cmdNewCopy
        '
        'cmdNewCopy
        '
        Me.cmdNewCopy.ImageIndex = 1
        Me.cmdNewCopy.Name = "cmdNewCopy"
        Me.cmdNewCopy.Text = "复制新增"
        Me.cmdNewCopy.ToolTipText = "复制新增"
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.ImageIndex = 2
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.cmdSave.Text = "保存"
        Me.cmdSave.ToolTipText = "保存当前数据(Ctrl+S)"
        '
        'cmdMoveTop
        '
        Me.cmdMoveTop.ImageIndex = 3
        Me.cmdMoveTop.Name = "cmdMoveTop"
        Me.cmdMoveTop.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.cmdMoveTop.Text = "到首"
        Me.cmdMoveTop.ToolTipText = "第一条记录(Ctrl+T)"
        '
        'cmdMovePrior
        '
        Me.cmdMovePrior.ImageIndex = 4
        Me.cmdMovePrior.Name = "cmdMovePrior"
        Me.cmdMovePrior.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.cmdMovePrior.Text = "向前"
        Me.cmdMovePrior.ToolTipText = "前一条记录(Ctrl+P)"
        '
        'cmdMoveNext
        '
        Me.cmdMoveNext.ImageIndex = 5
        Me.cmdMoveNext.Name = "cmdMoveNext"
        Me.cmdMoveNext.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdMoveNext.Text = "向后"
        Me.cmdMoveNext.ToolTipText = "后一条记录(Ctrl+N)"
        '
        'cmdMoveEnd
        '
        Me.cmdMoveEnd.ImageIndex = 6
        Me.cmdMoveEnd.Name = "cmdMoveEnd"
        Me.cmdMoveEnd.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.cmdMoveEnd.Text = "到尾"
        Me.cmdMoveEnd.ToolTipText = "最后一条记录(Ctrl+E)"
        '
        'cmdCheck
        '
        Me.cmdCheck.ImageIndex = 8
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Text = "审批"
        Me.cmdCheck.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 7
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.ToolTipText = "关闭"
        '
        'cmdUnCheck
        '
        Me.cmdUnCheck.ImageIndex = 9
        Me.cmdUnCheck.Name = "cmdUnCheck"
        Me.cmdUnCheck.Text = "弃审"
        Me.cmdUnCheck.Visible = False
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 10
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览"
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 11
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Text = "打印"
        '
        'cmdBatchPrint
        '
        Me.cmdBatchPrint.Name = "cmdBatchPrint"
        Me.cmdBatchPrint.Text = "成批打印"
        '
        'cmdAddRow
        '
        Me.cmdAddRow.ImageIndex = 13
        Me.cmdAddRow.Name = "cmdAddRow"
        Me.cmdAddRow.Text = "增行"
        Me.cmdAddRow.Visible = False
        '
        'cmdDeleteRow
        '
        Me.cmdDeleteRow.ImageIndex = 14
        Me.cmdDeleteRow.Name = "cmdDeleteRow"
        Me.cmdDeleteRow.Text = "删行"
        Me.cmdDeleteRow.Visible = False
        '
        'cmdPrintMenu
        '
        Me.cmdPrintMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink11, Me.C1CommandLink12, Me.C1CommandLink13, Me.C1CommandLink14})
        Me.cmdPrintMenu.HideNonRecentLinks = False
        Me.cmdPrintMenu.ImageIndex = 11
        Me.cmdPrintMenu.Name = "cmdPrintMenu"
        Me.cmdPrintMenu.ShowToolTips = True
        Me.cmdPrintMenu.Text = "打印"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdPrint
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdBatchPrint
        Me.C1CommandLink12.SortOrder = 1
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdUseFormatPrint
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 2
        '
        'cmdUseFormatPrint
        '
        Me.cmdUseFormatPrint.Checked = True
        Me.cmdUseFormatPrint.Name = "cmdUseFormatPrint"
        Me.cmdUseFormatPrint.Text = "使用套打"
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdDownloadAllDoc
        Me.C1CommandLink14.Delimiter = True
        Me.C1CommandLink14.SortOrder = 3
        '
        'cmdDownloadAllDoc
        '
        Me.cmdDownloadAllDoc.Name = "cmdDownloadAllDoc"
        Me.cmdDownloadAllDoc.Text = "批量下载附件文档"
        '
        'cmdLocate
        '
        Me.cmdLocate.ImageIndex = 15
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.cmdLocate.Text = "定位"
        '
        'cmdInsertRow
        '
        Me.cmdInsertRow.ImageIndex = 16
        Me.cmdInsertRow.Name = "cmdInsertRow"
        Me.cmdInsertRow.Text = "插行"
        Me.cmdInsertRow.Visible = False
        '
        'cmdCopyRow
        '
        Me.cmdCopyRow.ImageIndex = 17
        Me.cmdCopyRow.Name = "cmdCopyRow"
        Me.cmdCopyRow.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmdCopyRow.Text = "复制行"
        Me.cmdCopyRow.Visible = False
        '
        'cmdPasteRow
        '
        Me.cmdPasteRow.ImageIndex = 18
        Me.cmdPasteRow.Name = "cmdPasteRow"
        Me.cmdPasteRow.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftV
        Me.cmdPasteRow.Text = "粘贴行"
        Me.cmdPasteRow.Visible = False
        '
        'cmdGridSet
        '
        Me.cmdGridSet.ImageIndex = 19
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "表格设置"
        Me.cmdGridSet.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        Me.ImageList1.Images.SetKeyName(15, "POINT05.ICO")
        Me.ImageList1.Images.SetKeyName(16, "insertrow.ico")
        Me.ImageList1.Images.SetKeyName(17, "tECopyRow.ico")
        Me.ImageList1.Images.SetKeyName(18, "tEPasteRow.ico")
        Me.ImageList1.Images.SetKeyName(19, "Form.ico")
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(918, 41)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLayoutHorz = CType(2, C1.Win.C1Command.ButtonLayoutEnum)
        Me.C1ToolBar1.ButtonLookHorz = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.ButtonLookVert = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbNew, Me.tlbSave, Me.C1CommandLink8, Me.C1CommandLink4, Me.C1CommandLink9, Me.C1CommandLink6, Me.C1CommandLink7, Me.tlbTop, Me.tlbPrior, Me.tlbNext, Me.tlbEnd, Me.C1CommandLink3, Me.C1CommandLink1, Me.C1CommandLink2, Me.tlbPreview, Me.C1CommandLink10, Me.C1CommandLink15, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(728, 41)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'tlbNew
        '
        Me.tlbNew.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.tlbNew.Command = Me.cmdAdd
        '
        'tlbSave
        '
        Me.tlbSave.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.tlbSave.Command = Me.cmdSave
        Me.tlbSave.SortOrder = 1
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdAddRow
        Me.C1CommandLink8.Delimiter = True
        Me.C1CommandLink8.SortOrder = 2
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdInsertRow
        Me.C1CommandLink4.SortOrder = 3
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdDeleteRow
        Me.C1CommandLink9.SortOrder = 4
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdCopyRow
        Me.C1CommandLink6.SortOrder = 5
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdPasteRow
        Me.C1CommandLink7.SortOrder = 6
        '
        'tlbTop
        '
        Me.tlbTop.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.tlbTop.Command = Me.cmdMoveTop
        Me.tlbTop.Delimiter = True
        Me.tlbTop.SortOrder = 7
        '
        'tlbPrior
        '
        Me.tlbPrior.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.tlbPrior.Command = Me.cmdMovePrior
        Me.tlbPrior.SortOrder = 8
        '
        'tlbNext
        '
        Me.tlbNext.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.tlbNext.Command = Me.cmdMoveNext
        Me.tlbNext.SortOrder = 9
        '
        'tlbEnd
        '
        Me.tlbEnd.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.tlbEnd.Command = Me.cmdMoveEnd
        Me.tlbEnd.SortOrder = 10
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdLocate
        Me.C1CommandLink3.SortOrder = 11
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.C1CommandLink1.Command = Me.cmdCheck
        Me.C1CommandLink1.Delimiter = True
        Me.C1CommandLink1.SortOrder = 12
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdUnCheck
        Me.C1CommandLink2.Delimiter = True
        Me.C1CommandLink2.SortOrder = 13
        '
        'tlbPreview
        '
        Me.tlbPreview.Command = Me.cmdPreview
        Me.tlbPreview.Delimiter = True
        Me.tlbPreview.SortOrder = 14
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdPrintMenu
        Me.C1CommandLink10.SortOrder = 15
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdGridSet
        Me.C1CommandLink15.Delimiter = True
        Me.C1CommandLink15.SortOrder = 16
        '
        'tlbClose
        '
        Me.tlbClose.ButtonLook = CType(3, C1.Win.C1Command.ButtonLookFlags)
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.SortOrder = 17
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.stbHelp})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 569)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(918, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbState
        '
        Me.stbState.AutoSize = False
        Me.stbState.Name = "stbState"
        Me.stbState.Size = New System.Drawing.Size(350, 17)
        Me.stbState.Text = "就绪"
        Me.stbState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbHelp
        '
        Me.stbHelp.Name = "stbHelp"
        Me.stbHelp.Size = New System.Drawing.Size(553, 17)
        Me.stbHelp.Spring = True
        Me.stbHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataWindow1
        '
        Me.DataWindow1.ActiveEditorBeginNew = Nothing
        Me.DataWindow1.BackColor = System.Drawing.SystemColors.Control
        Me.DataWindow1.DBPrimaryKey = "FID"
        Me.DataWindow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataWindow1.FixedAttachFilter = Nothing
        Me.DataWindow1.Location = New System.Drawing.Point(0, 41)
        Me.DataWindow1.Modification = CType(0, Easy.Win.EasyGrid.ModificationEnum)
        Me.DataWindow1.Name = "DataWindow1"
        Me.DataWindow1.Size = New System.Drawing.Size(918, 528)
        Me.DataWindow1.TabIndex = 0
        Me.DataWindow1.TabStop = False
        Me.DataWindow1.TempAttachFilter = Nothing
        Me.DataWindow1.UserPrimaryKey = "FCode"
        '
        'BasicItemEditorFreeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(918, 591)
        Me.Controls.Add(Me.DataWindow1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BasicItemEditorFreeForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBasicFreeFormEdit"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdAdd As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents mniNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
    Friend WithEvents mniNewCopy As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdNewCopy As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents DataWindow1 As BasicDataWindow
    Friend WithEvents cmdMoveTop As C1.Win.C1Command.C1Command
    Friend WithEvents cmdMovePrior As C1.Win.C1Command.C1Command
    Friend WithEvents cmdMoveNext As C1.Win.C1Command.C1Command
    Friend WithEvents cmdMoveEnd As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCheck As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnCheck As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tlbNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbSave As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbTop As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbPrior As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbNext As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbEnd As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdBatchPrint As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDeleteRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPrintMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbHelp As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdLocate As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdInsertRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCopyRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPasteRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDownloadAllDoc As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUseFormatPrint As C1.Win.C1Command.C1Command
End Class
