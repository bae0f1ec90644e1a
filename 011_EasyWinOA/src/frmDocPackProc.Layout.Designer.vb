Partial Class frmDocPackProc
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDocPackProc))
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.tvwFuncDoc = New System.Windows.Forms.TreeView
        Me.imglstDoc = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlLegend = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.tvwFiles = New System.Windows.Forms.TreeView
        Me.Label1 = New System.Windows.Forms.Label
        Me.GridFiles = New Easy.Win.EasyGrid
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar2 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdSystem = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowLegend = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.cmdSetIntoPack = New C1.Win.C1Command.C1Command
        Me.cmdDelete = New C1.Win.C1Command.C1Command
        Me.cmdRefer = New C1.Win.C1Command.C1Command
        Me.C1ContextMenuFile = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRename = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddRootFolder = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdNewChildFolder = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelEmptyFolder = New C1.Win.C1Command.C1Command
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRemoveFile = New C1.Win.C1Command.C1Command
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSaveAs = New C1.Win.C1Command.C1Command
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPowerSet = New C1.Win.C1Command.C1Command
        Me.cmdAddPicFile = New C1.Win.C1Command.C1Command
        Me.cmdAddOLEFile = New C1.Win.C1Command.C1Command
        Me.cmdAddFileMenu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.imglsttlb = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PnlWorkArea = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.DocCheckPnl1 = New Easy.Win.OA.DocCheckPnl
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.pnlLegend.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage2)
        Me.C1DockingTab1.Dock = System.Windows.Forms.DockStyle.Left
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 19)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(240, 652)
        Me.C1DockingTab1.TabIndex = 0
        Me.C1DockingTab1.TabsSpacing = 0
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.tvwFuncDoc)
        Me.C1DockingTabPage1.Controls.Add(Me.pnlLegend)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 1)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(238, 626)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "功能列表"
        '
        'tvwFuncDoc
        '
        Me.tvwFuncDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFuncDoc.HideSelection = False
        Me.tvwFuncDoc.ImageIndex = 0
        Me.tvwFuncDoc.ImageList = Me.imglstDoc
        Me.tvwFuncDoc.Location = New System.Drawing.Point(0, 0)
        Me.tvwFuncDoc.Name = "tvwFuncDoc"
        Me.tvwFuncDoc.SelectedImageIndex = 0
        Me.tvwFuncDoc.Size = New System.Drawing.Size(238, 569)
        Me.tvwFuncDoc.TabIndex = 1
        '
        'imglstDoc
        '
        Me.imglstDoc.ImageStream = CType(resources.GetObject("imglstDoc.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstDoc.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstDoc.Images.SetKeyName(0, "folder")
        Me.imglstDoc.Images.SetKeyName(1, "form")
        Me.imglstDoc.Images.SetKeyName(2, "word")
        Me.imglstDoc.Images.SetKeyName(3, "file")
        Me.imglstDoc.Images.SetKeyName(4, "report")
        Me.imglstDoc.Images.SetKeyName(5, "basic")
        Me.imglstDoc.Images.SetKeyName(6, "staticpage")
        Me.imglstDoc.Images.SetKeyName(7, "form2")
        Me.imglstDoc.Images.SetKeyName(8, "word2")
        '
        'pnlLegend
        '
        Me.pnlLegend.Controls.Add(Me.Label4)
        Me.pnlLegend.Controls.Add(Me.Label5)
        Me.pnlLegend.Controls.Add(Me.Label3)
        Me.pnlLegend.Controls.Add(Me.Label2)
        Me.pnlLegend.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLegend.Location = New System.Drawing.Point(0, 569)
        Me.pnlLegend.Name = "pnlLegend"
        Me.pnlLegend.Size = New System.Drawing.Size(238, 57)
        Me.pnlLegend.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.ImageKey = "word2"
        Me.Label4.Location = New System.Drawing.Point(38, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = " 已处理"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.ImageKey = "form2"
        Me.Label5.Location = New System.Drawing.Point(11, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 23)
        Me.Label5.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.ImageKey = "word"
        Me.Label3.Location = New System.Drawing.Point(38, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 23)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = " 未处理"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.ImageKey = "form"
        Me.Label2.Location = New System.Drawing.Point(11, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(21, 23)
        Me.Label2.TabIndex = 0
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.SplitContainer1)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 1)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(238, 626)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.Text = "文书管理中心"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwFiles)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GridFiles)
        Me.SplitContainer1.Panel2.Controls.Add(Me.C1CommandDock1)
        Me.SplitContainer1.Size = New System.Drawing.Size(238, 626)
        Me.SplitContainer1.SplitterDistance = 282
        Me.SplitContainer1.TabIndex = 0
        '
        'tvwFiles
        '
        Me.tvwFiles.AllowDrop = True
        Me.tvwFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFiles.HideSelection = False
        Me.tvwFiles.Location = New System.Drawing.Point(0, 24)
        Me.tvwFiles.Name = "tvwFiles"
        Me.tvwFiles.Size = New System.Drawing.Size(238, 258)
        Me.tvwFiles.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(238, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "卷宗目录"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GridFiles
        '
        Me.GridFiles.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.GridFiles.AllowEditing = True
        Me.GridFiles.AllowUpdate = False
        Me.GridFiles.ColumnInfo = resources.GetString("GridFiles.ColumnInfo")
        Me.GridFiles.DataOrderColumn = "FIndex"
        Me.GridFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridFiles.ExtendLastCol = True
        Me.GridFiles.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridFiles.FootStyleInfo = resources.GetString("GridFiles.FootStyleInfo")
        Me.GridFiles.Location = New System.Drawing.Point(0, 48)
        Me.GridFiles.Name = "GridFiles"
        Me.GridFiles.RowNumberWidth = 32
        Me.GridFiles.ShowRowNumber = True
        Me.GridFiles.Size = New System.Drawing.Size(238, 292)
        Me.GridFiles.SourceString = resources.GetString("GridFiles.SourceString")
        Me.GridFiles.StyleInfo = resources.GetString("GridFiles.StyleInfo")
        Me.GridFiles.TabIndex = 0
        Me.GridFiles.UpdateTableName = "t_OA_Files"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar2)
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(238, 48)
        '
        'C1ToolBar2
        '
        Me.C1ToolBar2.AccessibleName = "Tool Bar"
        Me.C1ToolBar2.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar2.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink6, Me.C1CommandLink5})
        Me.C1ToolBar2.Location = New System.Drawing.Point(4, 24)
        Me.C1ToolBar2.Movable = False
        Me.C1ToolBar2.Name = "C1ToolBar2"
        Me.C1ToolBar2.Size = New System.Drawing.Size(154, 24)
        Me.C1ToolBar2.Text = "C1ToolBar2"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdSystem)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowLegend)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetIntoPack)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefer)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenuFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRename)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNewChildFolder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelEmptyFolder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRemoveFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAs)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddPicFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddOLEFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddRootFolder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddFileMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPowerSet)
        Me.C1CommandHolder1.ImageList = Me.imglsttlb
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdSystem
        '
        Me.cmdSystem.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink2, Me.C1CommandLink3})
        Me.cmdSystem.HideNonRecentLinks = False
        Me.cmdSystem.Name = "cmdSystem"
        Me.cmdSystem.Text = "系统"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdShowLegend
        '
        'cmdShowLegend
        '
        Me.cmdShowLegend.Checked = True
        Me.cmdShowLegend.Name = "cmdShowLegend"
        Me.cmdShowLegend.Text = "显示图例"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdClose
        Me.C1CommandLink3.SortOrder = 1
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭(&C)"
        '
        'cmdSetIntoPack
        '
        Me.cmdSetIntoPack.Enabled = False
        Me.cmdSetIntoPack.ImageIndex = 0
        Me.cmdSetIntoPack.Name = "cmdSetIntoPack"
        Me.cmdSetIntoPack.Text = "入卷"
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.ImageIndex = 1
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Text = "删除"
        '
        'cmdRefer
        '
        Me.cmdRefer.Enabled = False
        Me.cmdRefer.ImageIndex = 3
        Me.cmdRefer.Name = "cmdRefer"
        Me.cmdRefer.Text = "提交审批"
        '
        'C1ContextMenuFile
        '
        Me.C1ContextMenuFile.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink9, Me.C1CommandLink8, Me.C1CommandLink10, Me.C1CommandLink11, Me.C1CommandLink12, Me.C1CommandLink13, Me.C1CommandLink16})
        Me.C1ContextMenuFile.Name = "C1ContextMenuFile"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdRename
        '
        'cmdRename
        '
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.Text = "重命名(&R)"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdAddRootFolder
        Me.C1CommandLink8.SortOrder = 1
        '
        'cmdAddRootFolder
        '
        Me.cmdAddRootFolder.ImageIndex = 4
        Me.cmdAddRootFolder.Name = "cmdAddRootFolder"
        Me.cmdAddRootFolder.Text = "创建根文件夹(&F)"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdNewChildFolder
        Me.C1CommandLink10.SortOrder = 2
        '
        'cmdNewChildFolder
        '
        Me.cmdNewChildFolder.Name = "cmdNewChildFolder"
        Me.cmdNewChildFolder.Text = "新建子文件夹(&C)"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdDelEmptyFolder
        Me.C1CommandLink11.SortOrder = 3
        '
        'cmdDelEmptyFolder
        '
        Me.cmdDelEmptyFolder.ImageIndex = 1
        Me.cmdDelEmptyFolder.Name = "cmdDelEmptyFolder"
        Me.cmdDelEmptyFolder.Text = "删除空文件夹(&D)"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdRemoveFile
        Me.C1CommandLink12.Delimiter = True
        Me.C1CommandLink12.SortOrder = 4
        '
        'cmdRemoveFile
        '
        Me.cmdRemoveFile.Name = "cmdRemoveFile"
        Me.cmdRemoveFile.Text = "撤回该文书(&E)"
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdSaveAs
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 5
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Text = "另存为外部文件(&S)"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdPowerSet
        Me.C1CommandLink16.Delimiter = True
        Me.C1CommandLink16.SortOrder = 6
        '
        'cmdPowerSet
        '
        Me.cmdPowerSet.Name = "cmdPowerSet"
        Me.cmdPowerSet.Text = "权限设置(&W)"
        '
        'cmdAddPicFile
        '
        Me.cmdAddPicFile.Name = "cmdAddPicFile"
        Me.cmdAddPicFile.Text = "图像型公文（如：证据扫描件）"
        '
        'cmdAddOLEFile
        '
        Me.cmdAddOLEFile.Name = "cmdAddOLEFile"
        Me.cmdAddOLEFile.Text = "文件型文书（如：音频、视频文件）"
        '
        'cmdAddFileMenu
        '
        Me.cmdAddFileMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink15, Me.C1CommandLink14})
        Me.cmdAddFileMenu.HideNonRecentLinks = False
        Me.cmdAddFileMenu.ImageIndex = 2
        Me.cmdAddFileMenu.Name = "cmdAddFileMenu"
        Me.cmdAddFileMenu.ShowToolTips = True
        Me.cmdAddFileMenu.Text = "添加文件"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdAddPicFile
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdAddOLEFile
        Me.C1CommandLink14.SortOrder = 1
        '
        'imglsttlb
        '
        Me.imglsttlb.ImageStream = CType(resources.GetObject("imglsttlb.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglsttlb.TransparentColor = System.Drawing.Color.Transparent
        Me.imglsttlb.Images.SetKeyName(0, "")
        Me.imglsttlb.Images.SetKeyName(1, "")
        Me.imglsttlb.Images.SetKeyName(2, "")
        Me.imglsttlb.Images.SetKeyName(3, "")
        Me.imglsttlb.Images.SetKeyName(4, "Folder")
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdAddFileMenu
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdDelete
        Me.C1CommandLink5.SortOrder = 1
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink7, Me.C1CommandLink4})
        Me.C1ToolBar1.Location = New System.Drawing.Point(4, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(142, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdRefer
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdSetIntoPack
        Me.C1CommandLink4.SortOrder = 1
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink17})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(893, 19)
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdSystem
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdClose
        Me.C1CommandLink17.SortOrder = 1
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(240, 19)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 652)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'PnlWorkArea
        '
        Me.PnlWorkArea.BackColor = System.Drawing.Color.Gray
        Me.PnlWorkArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlWorkArea.Location = New System.Drawing.Point(0, 0)
        Me.PnlWorkArea.Name = "PnlWorkArea"
        Me.PnlWorkArea.Size = New System.Drawing.Size(650, 432)
        Me.PnlWorkArea.TabIndex = 9
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.PnlWorkArea)
        Me.pnlRight.Controls.Add(Me.Splitter2)
        Me.pnlRight.Controls.Add(Me.DocCheckPnl1)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(243, 19)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(650, 652)
        Me.pnlRight.TabIndex = 11
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 432)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(650, 3)
        Me.Splitter2.TabIndex = 1
        Me.Splitter2.TabStop = False
        '
        'DocCheckPnl1
        '
        Me.DocCheckPnl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DocCheckPnl1.FileID = Nothing
        Me.DocCheckPnl1.Location = New System.Drawing.Point(0, 435)
        Me.DocCheckPnl1.Name = "DocCheckPnl1"
        Me.DocCheckPnl1.Size = New System.Drawing.Size(650, 217)
        Me.DocCheckPnl1.TabIndex = 0
        Me.DocCheckPnl1.Visible = False
        '
        'frmDocPackProc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(893, 671)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDocPackProc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "卷宗："
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.pnlLegend.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
