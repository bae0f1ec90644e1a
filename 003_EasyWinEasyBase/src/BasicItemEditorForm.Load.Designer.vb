Partial Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BasicItemEditorForm))
        Me.TabControl1 = New C1.Win.C1Command.C1DockingTab()
        Me.TabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1ToolBarImage = New C1.Win.C1Command.C1ToolBar()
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
        Me.cmdEnd = New C1.Win.C1Command.C1Command()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.cmdImageGetFile = New C1.Win.C1Command.C1Command()
        Me.cmdImageClear = New C1.Win.C1Command.C1Command()
        Me.cmdImageSizeMode = New C1.Win.C1Command.C1Command()
        Me.cmdImageMgr = New C1.Win.C1Command.C1Command()
        Me.C1ContextMenuImage = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdImageSizeMode_Normal = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdImageSizeMode_Center = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdImageSizeMode_Zoom = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdImageSizeMode_Stretch = New C1.Win.C1Command.C1Command()
        Me.cmdCheck = New C1.Win.C1Command.C1Command()
        Me.cmdUnCheck = New C1.Win.C1Command.C1Command()
        Me.cmdPreview = New C1.Win.C1Command.C1Command()
        Me.cmdPrint = New C1.Win.C1Command.C1Command()
        Me.cmdBatchPrint = New C1.Win.C1Command.C1Command()
        Me.cmdPrintMenu = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDownloadAllDoc = New C1.Win.C1Command.C1Command()
        Me.cmdLocate = New C1.Win.C1Command.C1Command()
        Me.cmdGetImageMenu = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPaste = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCamera = New C1.Win.C1Command.C1Command()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink()
        Me.PropPage = New C1.Win.C1Command.C1DockingTab()
        Me.PropPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.tpgPara = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkAutoDropDownAtFocus = New System.Windows.Forms.CheckBox()
        Me.chkShowDropDownArrow = New System.Windows.Forms.CheckBox()
        Me.numRowHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSetDefMustInputColor = New System.Windows.Forms.Button()
        Me.lblMustInputColor = New System.Windows.Forms.Label()
        Me.btnSetColor = New System.Windows.Forms.Button()
        Me.chkAutoAddNew = New System.Windows.Forms.CheckBox()
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.tlbNew = New C1.Win.C1Command.C1CommandLink()
        Me.tlbSave = New C1.Win.C1Command.C1CommandLink()
        Me.tlbTop = New C1.Win.C1Command.C1CommandLink()
        Me.tlbPrior = New C1.Win.C1Command.C1CommandLink()
        Me.tlbNext = New C1.Win.C1Command.C1CommandLink()
        Me.tlbEnd = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink()
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.stbHelp = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PropPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PropPage.SuspendLayout()
        Me.tpgPara.SuspendLayout()
        CType(Me.numRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.tpgPara)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 41)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(493, 447)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabsSpacing = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.C1ToolBarImage)
        Me.TabPage1.Controls.Add(Me.PropPage)
        Me.TabPage1.Location = New System.Drawing.Point(1, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(491, 421)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "XXX属性"
        '
        'C1ToolBarImage
        '
        Me.C1ToolBarImage.AccessibleName = "Tool Bar"
        Me.C1ToolBarImage.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBarImage.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink17, Me.C1CommandLink6, Me.C1CommandLink8, Me.C1CommandLink7})
        Me.C1ToolBarImage.Location = New System.Drawing.Point(8, 32)
        Me.C1ToolBarImage.Movable = False
        Me.C1ToolBarImage.Name = "C1ToolBarImage"
        Me.C1ToolBarImage.Size = New System.Drawing.Size(155, 24)
        Me.C1ToolBarImage.Text = "C1ToolBar2"
        Me.C1ToolBarImage.Visible = False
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
        Me.C1CommandHolder1.Commands.Add(Me.cmdEnd)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageGetFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageClear)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageMgr)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenuImage)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Normal)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Center)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Stretch)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBatchPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Zoom)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDownloadAllDoc)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGetImageMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPaste)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCamera)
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
        'cmdEnd
        '
        Me.cmdEnd.ImageIndex = 6
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.cmdEnd.Text = "到尾"
        Me.cmdEnd.ToolTipText = "最后一条记录(Ctrl+E)"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 7
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.ToolTipText = "关闭"
        '
        'cmdImageGetFile
        '
        Me.cmdImageGetFile.ImageIndex = 8
        Me.cmdImageGetFile.Name = "cmdImageGetFile"
        Me.cmdImageGetFile.Text = "更改图像..."
        '
        'cmdImageClear
        '
        Me.cmdImageClear.ImageIndex = 9
        Me.cmdImageClear.Name = "cmdImageClear"
        Me.cmdImageClear.Text = "清除图像(&C)"
        '
        'cmdImageSizeMode
        '
        Me.cmdImageSizeMode.DropDown = True
        Me.cmdImageSizeMode.Name = "cmdImageSizeMode"
        Me.cmdImageSizeMode.Text = "显示模式"
        '
        'cmdImageMgr
        '
        Me.cmdImageMgr.ImageIndex = 10
        Me.cmdImageMgr.Name = "cmdImageMgr"
        Me.cmdImageMgr.Text = "图像管理(&M)..."
        '
        'C1ContextMenuImage
        '
        Me.C1ContextMenuImage.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink12, Me.C1CommandLink3})
        Me.C1ContextMenuImage.Name = "C1ContextMenuImage"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdImageSizeMode_Normal
        '
        'cmdImageSizeMode_Normal
        '
        Me.cmdImageSizeMode_Normal.Name = "cmdImageSizeMode_Normal"
        Me.cmdImageSizeMode_Normal.Text = "普通"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdImageSizeMode_Center
        Me.C1CommandLink2.SortOrder = 1
        '
        'cmdImageSizeMode_Center
        '
        Me.cmdImageSizeMode_Center.Name = "cmdImageSizeMode_Center"
        Me.cmdImageSizeMode_Center.Text = "居中"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdImageSizeMode_Zoom
        Me.C1CommandLink12.SortOrder = 2
        '
        'cmdImageSizeMode_Zoom
        '
        Me.cmdImageSizeMode_Zoom.Name = "cmdImageSizeMode_Zoom"
        Me.cmdImageSizeMode_Zoom.Text = "缩放"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdImageSizeMode_Stretch
        Me.C1CommandLink3.SortOrder = 3
        '
        'cmdImageSizeMode_Stretch
        '
        Me.cmdImageSizeMode_Stretch.Name = "cmdImageSizeMode_Stretch"
        Me.cmdImageSizeMode_Stretch.Text = "填充"
        '
        'cmdCheck
        '
        Me.cmdCheck.ImageIndex = 11
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Text = "审批"
        Me.cmdCheck.Visible = False
        '
        'cmdUnCheck
        '
        Me.cmdUnCheck.ImageIndex = 12
        Me.cmdUnCheck.Name = "cmdUnCheck"
        Me.cmdUnCheck.Text = "弃审"
        Me.cmdUnCheck.Visible = False
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 13
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览"
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 14
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Text = "打印"
        '
        'cmdBatchPrint
        '
        Me.cmdBatchPrint.Name = "cmdBatchPrint"
        Me.cmdBatchPrint.Text = "成批打印"
        '
        'cmdPrintMenu
        '
        Me.cmdPrintMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink14, Me.C1CommandLink15, Me.C1CommandLink16})
        Me.cmdPrintMenu.HideNonRecentLinks = False
        Me.cmdPrintMenu.ImageIndex = 14
        Me.cmdPrintMenu.Name = "cmdPrintMenu"
        Me.cmdPrintMenu.ShowToolTips = True
        Me.cmdPrintMenu.Text = "打印"
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdPrint
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdBatchPrint
        Me.C1CommandLink15.SortOrder = 1
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdDownloadAllDoc
        Me.C1CommandLink16.Delimiter = True
        Me.C1CommandLink16.SortOrder = 2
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
        'cmdGetImageMenu
        '
        Me.cmdGetImageMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink18, Me.C1CommandLink5, Me.C1CommandLink19})
        Me.cmdGetImageMenu.HideNonRecentLinks = False
        Me.cmdGetImageMenu.ImageIndex = 8
        Me.cmdGetImageMenu.Name = "cmdGetImageMenu"
        Me.cmdGetImageMenu.ShowToolTips = True
        Me.cmdGetImageMenu.Text = "更改图像..."
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdImageGetFile
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdPaste
        Me.C1CommandLink5.SortOrder = 1
        '
        'cmdPaste
        '
        Me.cmdPaste.ImageIndex = 16
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Text = "粘贴"
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdCamera
        Me.C1CommandLink19.SortOrder = 2
        '
        'cmdCamera
        '
        Me.cmdCamera.ImageIndex = 17
        Me.cmdCamera.Name = "cmdCamera"
        Me.cmdCamera.Text = "拍照..."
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
        Me.ImageList1.Images.SetKeyName(16, "")
        Me.ImageList1.Images.SetKeyName(17, "")
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdGetImageMenu
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdImageClear
        Me.C1CommandLink6.SortOrder = 1
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1CommandLink8.Command = Me.cmdImageSizeMode
        Me.C1CommandLink8.SortOrder = 2
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdImageMgr
        Me.C1CommandLink7.SortOrder = 3
        '
        'PropPage
        '
        Me.PropPage.Controls.Add(Me.PropPage1)
        Me.PropPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropPage.Location = New System.Drawing.Point(0, 0)
        Me.PropPage.Name = "PropPage"
        Me.PropPage.SelectedIndex = 0
        Me.PropPage.Size = New System.Drawing.Size(491, 421)
        Me.PropPage.TabIndex = 0
        Me.PropPage.TabsSpacing = 0
        '
        'PropPage1
        '
        Me.PropPage1.Location = New System.Drawing.Point(1, 23)
        Me.PropPage1.Name = "PropPage1"
        Me.PropPage1.Size = New System.Drawing.Size(489, 397)
        Me.PropPage1.TabIndex = 0
        Me.PropPage1.Text = "PropPage1"
        '
        'tpgPara
        '
        Me.tpgPara.Controls.Add(Me.chkAutoDropDownAtFocus)
        Me.tpgPara.Controls.Add(Me.chkShowDropDownArrow)
        Me.tpgPara.Controls.Add(Me.numRowHeight)
        Me.tpgPara.Controls.Add(Me.Label1)
        Me.tpgPara.Controls.Add(Me.btnSetDefMustInputColor)
        Me.tpgPara.Controls.Add(Me.lblMustInputColor)
        Me.tpgPara.Controls.Add(Me.btnSetColor)
        Me.tpgPara.Controls.Add(Me.chkAutoAddNew)
        Me.tpgPara.Location = New System.Drawing.Point(1, 25)
        Me.tpgPara.Name = "tpgPara"
        Me.tpgPara.Size = New System.Drawing.Size(491, 421)
        Me.tpgPara.TabIndex = 1
        Me.tpgPara.Text = "参数设置"
        '
        'chkAutoDropDownAtFocus
        '
        Me.chkAutoDropDownAtFocus.AutoSize = True
        Me.chkAutoDropDownAtFocus.Checked = True
        Me.chkAutoDropDownAtFocus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoDropDownAtFocus.Enabled = False
        Me.chkAutoDropDownAtFocus.Location = New System.Drawing.Point(11, 145)
        Me.chkAutoDropDownAtFocus.Name = "chkAutoDropDownAtFocus"
        Me.chkAutoDropDownAtFocus.Size = New System.Drawing.Size(180, 16)
        Me.chkAutoDropDownAtFocus.TabIndex = 5
        Me.chkAutoDropDownAtFocus.Text = "得到焦点时自动打开下拉列表"
        Me.chkAutoDropDownAtFocus.UseVisualStyleBackColor = True
        '
        'chkShowDropDownArrow
        '
        Me.chkShowDropDownArrow.AutoSize = True
        Me.chkShowDropDownArrow.Location = New System.Drawing.Point(11, 123)
        Me.chkShowDropDownArrow.Name = "chkShowDropDownArrow"
        Me.chkShowDropDownArrow.Size = New System.Drawing.Size(120, 16)
        Me.chkShowDropDownArrow.TabIndex = 4
        Me.chkShowDropDownArrow.Text = "显示下拉列表箭头"
        Me.chkShowDropDownArrow.UseVisualStyleBackColor = True
        '
        'numRowHeight
        '
        Me.numRowHeight.Location = New System.Drawing.Point(100, 90)
        Me.numRowHeight.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.numRowHeight.Minimum = New Decimal(New Integer() {18, 0, 0, 0})
        Me.numRowHeight.Name = "numRowHeight"
        Me.numRowHeight.Size = New System.Drawing.Size(43, 21)
        Me.numRowHeight.TabIndex = 3
        Me.numRowHeight.Value = New Decimal(New Integer() {18, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "行高(18-30)："
        '
        'btnSetDefMustInputColor
        '
        Me.btnSetDefMustInputColor.Location = New System.Drawing.Point(174, 56)
        Me.btnSetDefMustInputColor.Name = "btnSetDefMustInputColor"
        Me.btnSetDefMustInputColor.Size = New System.Drawing.Size(46, 23)
        Me.btnSetDefMustInputColor.TabIndex = 1
        Me.btnSetDefMustInputColor.Text = "默认"
        '
        'lblMustInputColor
        '
        Me.lblMustInputColor.BackColor = System.Drawing.SystemColors.Info
        Me.lblMustInputColor.Location = New System.Drawing.Point(227, 62)
        Me.lblMustInputColor.Name = "lblMustInputColor"
        Me.lblMustInputColor.Size = New System.Drawing.Size(102, 14)
        Me.lblMustInputColor.TabIndex = 1
        '
        'btnSetColor
        '
        Me.btnSetColor.Location = New System.Drawing.Point(12, 56)
        Me.btnSetColor.Name = "btnSetColor"
        Me.btnSetColor.Size = New System.Drawing.Size(156, 23)
        Me.btnSetColor.TabIndex = 0
        Me.btnSetColor.Text = "必入项目颜色..."
        '
        'chkAutoAddNew
        '
        Me.chkAutoAddNew.AutoSize = True
        Me.chkAutoAddNew.Location = New System.Drawing.Point(12, 176)
        Me.chkAutoAddNew.Name = "chkAutoAddNew"
        Me.chkAutoAddNew.Size = New System.Drawing.Size(72, 16)
        Me.chkAutoAddNew.TabIndex = 6
        Me.chkAutoAddNew.Text = "连续新增"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(493, 41)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.C1ToolBar1.ButtonLayoutHorz = CType(2, C1.Win.C1Command.ButtonLayoutEnum)
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbNew, Me.tlbSave, Me.tlbTop, Me.tlbPrior, Me.tlbNext, Me.tlbEnd, Me.C1CommandLink11, Me.C1CommandLink4, Me.C1CommandLink9, Me.C1CommandLink10, Me.C1CommandLink13, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(459, 41)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'tlbNew
        '
        Me.tlbNew.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbNew.Command = Me.cmdAdd
        '
        'tlbSave
        '
        Me.tlbSave.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbSave.Command = Me.cmdSave
        Me.tlbSave.SortOrder = 1
        '
        'tlbTop
        '
        Me.tlbTop.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbTop.Command = Me.cmdMoveTop
        Me.tlbTop.Delimiter = True
        Me.tlbTop.SortOrder = 2
        '
        'tlbPrior
        '
        Me.tlbPrior.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbPrior.Command = Me.cmdMovePrior
        Me.tlbPrior.SortOrder = 3
        '
        'tlbNext
        '
        Me.tlbNext.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbNext.Command = Me.cmdMoveNext
        Me.tlbNext.SortOrder = 4
        '
        'tlbEnd
        '
        Me.tlbEnd.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbEnd.Command = Me.cmdEnd
        Me.tlbEnd.SortOrder = 5
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdLocate
        Me.C1CommandLink11.SortOrder = 6
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdCheck
        Me.C1CommandLink4.Delimiter = True
        Me.C1CommandLink4.SortOrder = 7
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdUnCheck
        Me.C1CommandLink9.Delimiter = True
        Me.C1CommandLink9.SortOrder = 8
        Me.C1CommandLink9.ToolTipText = "反审批"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdPreview
        Me.C1CommandLink10.Delimiter = True
        Me.C1CommandLink10.SortOrder = 9
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdPrintMenu
        Me.C1CommandLink13.SortOrder = 10
        '
        'tlbClose
        '
        Me.tlbClose.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.SortOrder = 11
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbHelp})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 488)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(493, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbHelp
        '
        Me.stbHelp.Name = "stbHelp"
        Me.stbHelp.Size = New System.Drawing.Size(478, 17)
        Me.stbHelp.Spring = True
        Me.stbHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BasicItemEditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 510)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BasicItemEditorForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BasicItemEditorForm"
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PropPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PropPage.ResumeLayout(False)
        Me.tpgPara.ResumeLayout(False)
        Me.tpgPara.PerformLayout()
        CType(Me.numRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
