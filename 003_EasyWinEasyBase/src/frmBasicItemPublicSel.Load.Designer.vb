Partial Class frmBasicItemPublicSel
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasicItemPublicSel))
        Me.ImageList_tlb = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdPrint = New C1.Win.C1Command.C1Command
        Me.cmdPreview = New C1.Win.C1Command.C1Command
        Me.cmdSearch = New C1.Win.C1Command.C1Command
        Me.cmdRefresh = New C1.Win.C1Command.C1Command
        Me.cmdNew = New C1.Win.C1Command.C1Command
        Me.cmdEdit = New C1.Win.C1Command.C1Command
        Me.cmdDelete = New C1.Win.C1Command.C1Command
        Me.cmdSelAll = New C1.Win.C1Command.C1Command
        Me.cmdSelect = New C1.Win.C1Command.C1Command
        Me.cmdGridSet = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.mniSelect = New C1.Win.C1Command.C1CommandLink
        Me.mniSelAll = New C1.Win.C1Command.C1CommandLink
        Me.mniNew = New C1.Win.C1Command.C1CommandLink
        Me.mniEdit = New C1.Win.C1Command.C1CommandLink
        Me.mniDelete = New C1.Win.C1Command.C1CommandLink
        Me.mniDisable = New C1.Win.C1Command.C1CommandLink
        Me.cmdDisable = New C1.Win.C1Command.C1Command
        Me.mniUnDisable = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnDisable = New C1.Win.C1Command.C1Command
        Me.mniCheck = New C1.Win.C1Command.C1CommandLink
        Me.cmdCheck = New C1.Win.C1Command.C1Command
        Me.mniUnCheck = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnCheck = New C1.Win.C1Command.C1Command
        Me.cmdOption = New C1.Win.C1Command.C1Command
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.cmdLocate = New C1.Win.C1Command.C1Command
        Me.cmdFilterRow = New C1.Win.C1Command.C1Command
        Me.cmdMore = New C1.Win.C1Command.C1Command
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tlbPreview = New C1.Win.C1Command.C1CommandLink
        Me.tlbPrint = New C1.Win.C1Command.C1CommandLink
        Me.lnkImportExportMenu = New C1.Win.C1Command.C1CommandLink
        Me.tlbSearch = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.tlbRefresh = New C1.Win.C1Command.C1CommandLink
        Me.tlbNew = New C1.Win.C1Command.C1CommandLink
        Me.tlbEdit = New C1.Win.C1Command.C1CommandLink
        Me.tlbDelete = New C1.Win.C1Command.C1CommandLink
        Me.tlbGridSet = New C1.Win.C1Command.C1CommandLink
        Me.tlbOption = New C1.Win.C1Command.C1CommandLink
        Me.tlbSelect = New C1.Win.C1Command.C1CommandLink
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbUserName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbAccountName = New System.Windows.Forms.ToolStripStatusLabel
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.PanelRight = New System.Windows.Forms.Panel
        Me.lblRight = New System.Windows.Forms.Label
        Me.Grid = New EasyGrid
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink
        Me.lblLeft = New System.Windows.Forms.Label
        Me.PanelLeft = New System.Windows.Forms.Panel
        Me.TreeView1 = New BasicNodeTreeView
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink23 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink24 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink25 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink26 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink27 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink28 = New C1.Win.C1Command.C1CommandLink
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.C1CommandLink29 = New C1.Win.C1Command.C1CommandLink
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList_tlb
        '
        Me.ImageList_tlb.ImageStream = CType(resources.GetObject("ImageList_tlb.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_tlb.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_tlb.Images.SetKeyName(0, "")
        Me.ImageList_tlb.Images.SetKeyName(1, "")
        Me.ImageList_tlb.Images.SetKeyName(2, "")
        Me.ImageList_tlb.Images.SetKeyName(3, "")
        Me.ImageList_tlb.Images.SetKeyName(4, "")
        Me.ImageList_tlb.Images.SetKeyName(5, "")
        Me.ImageList_tlb.Images.SetKeyName(6, "")
        Me.ImageList_tlb.Images.SetKeyName(7, "")
        Me.ImageList_tlb.Images.SetKeyName(8, "")
        Me.ImageList_tlb.Images.SetKeyName(9, "")
        Me.ImageList_tlb.Images.SetKeyName(10, "")
        Me.ImageList_tlb.Images.SetKeyName(11, "")
        Me.ImageList_tlb.Images.SetKeyName(12, "")
        Me.ImageList_tlb.Images.SetKeyName(13, "")
        Me.ImageList_tlb.Images.SetKeyName(14, "")
        Me.ImageList_tlb.Images.SetKeyName(15, "")
        Me.ImageList_tlb.Images.SetKeyName(16, "")
        Me.ImageList_tlb.Images.SetKeyName(17, "")
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSearch)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNew)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEdit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSelAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSelect)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOption)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMore)
        Me.C1CommandHolder1.ImageList = Me.ImageList_tlb
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 0
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.cmdPrint.Text = "打印"
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 1
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览"
        '
        'cmdSearch
        '
        Me.cmdSearch.Enabled = False
        Me.cmdSearch.ImageIndex = 2
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.cmdSearch.Text = "查询"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageIndex = 3
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.cmdRefresh.Text = "刷新"
        '
        'cmdNew
        '
        Me.cmdNew.Enabled = False
        Me.cmdNew.ImageIndex = 4
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdNew.Text = "新增(&N)..."
        '
        'cmdEdit
        '
        Me.cmdEdit.Enabled = False
        Me.cmdEdit.ImageIndex = 5
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Text = "修改(&E)..."
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.ImageIndex = 6
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Text = "删除(&R)"
        '
        'cmdSelAll
        '
        Me.cmdSelAll.ImageIndex = 17
        Me.cmdSelAll.Name = "cmdSelAll"
        Me.cmdSelAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.cmdSelAll.Text = "全选"
        '
        'cmdSelect
        '
        Me.cmdSelect.Enabled = False
        Me.cmdSelect.ImageIndex = 9
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Text = "选定(&S)"
        Me.cmdSelect.ToolTipText = "返回选定的记录"
        '
        'cmdGridSet
        '
        Me.cmdGridSet.ImageIndex = 10
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "设置"
        Me.cmdGridSet.ToolTipText = "设置表格"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 11
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniSelect, Me.mniSelAll, Me.mniNew, Me.mniEdit, Me.mniDelete, Me.mniDisable, Me.mniUnDisable, Me.mniCheck, Me.mniUnCheck})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'mniSelect
        '
        Me.mniSelect.Command = Me.cmdSelect
        Me.mniSelect.DefaultItem = True
        '
        'mniSelAll
        '
        Me.mniSelAll.Command = Me.cmdSelAll
        Me.mniSelAll.SortOrder = 1
        '
        'mniNew
        '
        Me.mniNew.Command = Me.cmdNew
        Me.mniNew.Delimiter = True
        Me.mniNew.SortOrder = 2
        '
        'mniEdit
        '
        Me.mniEdit.Command = Me.cmdEdit
        Me.mniEdit.SortOrder = 3
        '
        'mniDelete
        '
        Me.mniDelete.Command = Me.cmdDelete
        Me.mniDelete.SortOrder = 4
        '
        'mniDisable
        '
        Me.mniDisable.Command = Me.cmdDisable
        Me.mniDisable.Delimiter = True
        Me.mniDisable.SortOrder = 5
        '
        'cmdDisable
        '
        Me.cmdDisable.Enabled = False
        Me.cmdDisable.Name = "cmdDisable"
        Me.cmdDisable.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.cmdDisable.Text = "禁用(&D)"
        '
        'mniUnDisable
        '
        Me.mniUnDisable.Command = Me.cmdUnDisable
        Me.mniUnDisable.SortOrder = 6
        '
        'cmdUnDisable
        '
        Me.cmdUnDisable.Enabled = False
        Me.cmdUnDisable.Name = "cmdUnDisable"
        Me.cmdUnDisable.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.cmdUnDisable.Text = "启用(&U)"
        '
        'mniCheck
        '
        Me.mniCheck.Command = Me.cmdCheck
        Me.mniCheck.Delimiter = True
        Me.mniCheck.SortOrder = 7
        '
        'cmdCheck
        '
        Me.cmdCheck.Enabled = False
        Me.cmdCheck.ImageIndex = 7
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Text = "审批(&C)"
        '
        'mniUnCheck
        '
        Me.mniUnCheck.Command = Me.cmdUnCheck
        Me.mniUnCheck.SortOrder = 8
        '
        'cmdUnCheck
        '
        Me.cmdUnCheck.Enabled = False
        Me.cmdUnCheck.ImageIndex = 8
        Me.cmdUnCheck.Name = "cmdUnCheck"
        Me.cmdUnCheck.Text = "反审批"
        '
        'cmdOption
        '
        Me.cmdOption.ImageIndex = 12
        Me.cmdOption.Name = "cmdOption"
        Me.cmdOption.Text = "选项"
        '
        'cmdExport
        '
        Me.cmdExport.ImageIndex = 13
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "数据导出"
        '
        'cmdLocate
        '
        Me.cmdLocate.ImageIndex = 14
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Text = "定位"
        '
        'cmdFilterRow
        '
        Me.cmdFilterRow.ImageIndex = 15
        Me.cmdFilterRow.Name = "cmdFilterRow"
        Me.cmdFilterRow.Text = "过滤"
        '
        'cmdMore
        '
        Me.cmdMore.ImageIndex = 16
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.Text = "更多"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(757, 41)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLayoutHorz = C1.Win.C1Command.ButtonLayoutEnum.TextBeside
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.ButtonLookVert = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbPreview, Me.tlbPrint, Me.lnkImportExportMenu, Me.tlbSearch, Me.C1CommandLink2, Me.C1CommandLink1, Me.C1CommandLink4, Me.tlbRefresh, Me.tlbNew, Me.tlbEdit, Me.tlbDelete, Me.tlbGridSet, Me.tlbOption, Me.C1CommandLink29, Me.tlbSelect, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(607, 41)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'tlbPreview
        '
        Me.tlbPreview.Command = Me.cmdPreview
        '
        'tlbPrint
        '
        Me.tlbPrint.Command = Me.cmdPrint
        Me.tlbPrint.SortOrder = 1
        '
        'lnkImportExportMenu
        '
        Me.lnkImportExportMenu.Command = Me.cmdExport
        Me.lnkImportExportMenu.Delimiter = True
        Me.lnkImportExportMenu.SortOrder = 2
        '
        'tlbSearch
        '
        Me.tlbSearch.Command = Me.cmdSearch
        Me.tlbSearch.Delimiter = True
        Me.tlbSearch.SortOrder = 3
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdFilterRow
        Me.C1CommandLink2.SortOrder = 4
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdLocate
        Me.C1CommandLink1.SortOrder = 5
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdMore
        Me.C1CommandLink4.SortOrder = 6
        '
        'tlbRefresh
        '
        Me.tlbRefresh.Command = Me.cmdRefresh
        Me.tlbRefresh.SortOrder = 7
        '
        'tlbNew
        '
        Me.tlbNew.Command = Me.cmdNew
        Me.tlbNew.Delimiter = True
        Me.tlbNew.SortOrder = 8
        Me.tlbNew.Text = "新增"
        '
        'tlbEdit
        '
        Me.tlbEdit.Command = Me.cmdEdit
        Me.tlbEdit.SortOrder = 9
        Me.tlbEdit.Text = "修改"
        '
        'tlbDelete
        '
        Me.tlbDelete.Command = Me.cmdDelete
        Me.tlbDelete.SortOrder = 10
        Me.tlbDelete.Text = "删除"
        '
        'tlbGridSet
        '
        Me.tlbGridSet.Command = Me.cmdGridSet
        Me.tlbGridSet.Delimiter = True
        Me.tlbGridSet.SortOrder = 11
        '
        'tlbOption
        '
        Me.tlbOption.Command = Me.cmdOption
        Me.tlbOption.SortOrder = 12
        '
        'tlbSelect
        '
        Me.tlbSelect.Command = Me.cmdSelect
        Me.tlbSelect.SortOrder = 14
        Me.tlbSelect.Text = "选定"
        '
        'tlbClose
        '
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.SortOrder = 15
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.stbClientName, Me.stbUserName, Me.stbAccountName})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 468)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(757, 22)
        Me.StatusStrip1.TabIndex = 17
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbState
        '
        Me.stbState.Name = "stbState"
        Me.stbState.Size = New System.Drawing.Size(142, 17)
        Me.stbState.Spring = True
        Me.stbState.Text = "就绪"
        Me.stbState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbClientName
        '
        Me.stbClientName.AutoSize = False
        Me.stbClientName.Name = "stbClientName"
        Me.stbClientName.Size = New System.Drawing.Size(350, 17)
        Me.stbClientName.Text = "使用单位:"
        Me.stbClientName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbUserName
        '
        Me.stbUserName.AutoSize = False
        Me.stbUserName.Name = "stbUserName"
        Me.stbUserName.Size = New System.Drawing.Size(150, 17)
        Me.stbUserName.Text = "操作员:"
        Me.stbUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbAccountName
        '
        Me.stbAccountName.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.stbAccountName.AutoSize = False
        Me.stbAccountName.Name = "stbAccountName"
        Me.stbAccountName.Size = New System.Drawing.Size(100, 17)
        Me.stbAccountName.Text = "帐套:"
        Me.stbAccountName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C1CommandLink3
        '
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.SortOrder = 1
        '
        'C1CommandLink6
        '
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.SortOrder = 1
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.SortOrder = 8
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Delimiter = True
        Me.C1CommandLink9.SortOrder = 7
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.SortOrder = 10
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Delimiter = True
        Me.C1CommandLink11.SortOrder = 9
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Delimiter = True
        Me.C1CommandLink12.SortOrder = 2
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 11
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.lblRight)
        Me.PanelRight.Controls.Add(Me.Grid)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRight.Location = New System.Drawing.Point(182, 41)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(575, 427)
        Me.PanelRight.TabIndex = 19
        '
        'lblRight
        '
        Me.lblRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRight.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRight.Location = New System.Drawing.Point(0, 0)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(575, 17)
        Me.lblRight.TabIndex = 6
        Me.lblRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Grid
        '
        Me.Grid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid.Col = -1
        Me.Grid.ColumnInfo = Nothing
        Me.Grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = resources.GetString("Grid.FootStyleInfo")
        Me.Grid.Location = New System.Drawing.Point(0, 19)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 32
        Me.Grid.ShowRowNumber = True
        Me.Grid.Size = New System.Drawing.Size(574, 406)
        Me.Grid.SourceString = ""
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 4
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Delimiter = True
        Me.C1CommandLink14.SortOrder = 10
        Me.C1CommandLink14.Text = "选定"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Delimiter = True
        Me.C1CommandLink15.SortOrder = 5
        Me.C1CommandLink15.Text = "新增"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.SortOrder = 4
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Delimiter = True
        Me.C1CommandLink17.SortOrder = 3
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.SortOrder = 6
        Me.C1CommandLink18.Text = "修改"
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.SortOrder = 9
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Delimiter = True
        Me.C1CommandLink20.SortOrder = 8
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.SortOrder = 7
        Me.C1CommandLink21.Text = "删除"
        '
        'lblLeft
        '
        Me.lblLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeft.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLeft.Location = New System.Drawing.Point(0, 0)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(178, 17)
        Me.lblLeft.TabIndex = 5
        Me.lblLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelLeft
        '
        Me.PanelLeft.Controls.Add(Me.TreeView1)
        Me.PanelLeft.Controls.Add(Me.lblLeft)
        Me.PanelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelLeft.Location = New System.Drawing.Point(0, 41)
        Me.PanelLeft.Name = "PanelLeft"
        Me.PanelLeft.Size = New System.Drawing.Size(178, 427)
        Me.PanelLeft.TabIndex = 18
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.AttachFilter = Nothing
        Me.TreeView1.BasicTableName = ""
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.Location = New System.Drawing.Point(0, 19)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(178, 406)
        Me.TreeView1.TabIndex = 0
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.SortOrder = 4
        '
        'C1CommandLink23
        '
        Me.C1CommandLink23.SortOrder = 5
        '
        'C1CommandLink24
        '
        Me.C1CommandLink24.SortOrder = 6
        '
        'C1CommandLink25
        '
        '
        'C1CommandLink26
        '
        Me.C1CommandLink26.SortOrder = 1
        '
        'C1CommandLink27
        '
        Me.C1CommandLink27.SortOrder = 3
        '
        'C1CommandLink28
        '
        Me.C1CommandLink28.SortOrder = 2
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(178, 41)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 427)
        Me.Splitter1.TabIndex = 20
        Me.Splitter1.TabStop = False
        '
        'C1CommandLink29
        '
        Me.C1CommandLink29.Command = Me.cmdSelAll
        Me.C1CommandLink29.Delimiter = True
        Me.C1CommandLink29.SortOrder = 13
        '
        'frmBasicItemPublicSel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(757, 490)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanelLeft)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBasicItemPublicSel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "基础资料"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PanelRight.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
