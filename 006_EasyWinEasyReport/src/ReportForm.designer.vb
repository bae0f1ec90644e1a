Partial Class ReportForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportForm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdPreview = New C1.Win.C1Command.C1Command
        Me.cmdPrint = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.CmdSearch = New C1.Win.C1Command.C1Command
        Me.cmdRefresh = New C1.Win.C1Command.C1Command
        Me.cmdShowTree = New C1.Win.C1Command.C1Command
        Me.cmdViewMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniLevelGroup = New C1.Win.C1Command.C1CommandLink
        Me.cmdLevelGroup = New C1.Win.C1Command.C1Command
        Me.mniView_Sep1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSepView_1 = New C1.Win.C1Command.C1Command
        Me.mniSearch = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFilterRow = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdLocate = New C1.Win.C1Command.C1Command
        Me.mniRefresh = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFilterExpandMenu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdOpenData = New C1.Win.C1Command.C1Command
        Me.SepRelReportMenu = New C1.Win.C1Command.C1CommandLink
        Me.cmdSepRelReportMenu = New C1.Win.C1Command.C1Command
        Me.mniShowTree = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowChart = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowGridDynDescViewer = New C1.Win.C1Command.C1Command
        Me.mniShowToolbar = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowToolbar = New C1.Win.C1Command.C1Command
        Me.mniShowStatusBar = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowStatusBar = New C1.Win.C1Command.C1Command
        Me.cmdFileMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniPreview = New C1.Win.C1Command.C1CommandLink
        Me.mniPrint = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdExportGrid = New C1.Win.C1Command.C1Command
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSaveChart = New C1.Win.C1Command.C1Command
        Me.mniClose = New C1.Win.C1Command.C1CommandLink
        Me.cmdOptionMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniGridSet = New C1.Win.C1Command.C1CommandLink
        Me.cmdGridSet = New C1.Win.C1Command.C1Command
        Me.cmdGridSetMenu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdChartSet = New C1.Win.C1Command.C1Command
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSubtotalFieldSet = New C1.Win.C1Command.C1Command
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSumSelectionNum = New C1.Win.C1Command.C1Command
        Me.cmdHelpMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniHelp = New C1.Win.C1Command.C1CommandLink
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.mniAbout = New C1.Win.C1Command.C1CommandLink
        Me.cmdAbout = New C1.Win.C1Command.C1Command
        Me.cmdSepView_2 = New C1.Win.C1Command.C1Command
        Me.cmdSepRelReportTool = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.mniFileMenu = New C1.Win.C1Command.C1CommandLink
        Me.mniViewMenu = New C1.Win.C1Command.C1CommandLink
        Me.mniOptionMenu = New C1.Win.C1Command.C1CommandLink
        Me.mniHelpMenu = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tlbLevelGroup = New C1.Win.C1Command.C1CommandLink
        Me.tlbShowTree = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.tlbRefresh = New C1.Win.C1Command.C1CommandLink
        Me.tlbSearch = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.SepRelReportTool = New C1.Win.C1Command.C1CommandLink
        Me.tlbPreview = New C1.Win.C1Command.C1CommandLink
        Me.tlbPrint = New C1.Win.C1Command.C1CommandLink
        Me.tlbGridSet = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.FastFilter1 = New Easy.Win.EasyWhere.FastFilter
        Me.PanelBasic = New System.Windows.Forms.Panel
        Me.TreeView1 = New Easy.Win.EasyBase.BasicTreeView
        Me.lblNodeText = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsSum = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbLoginUser = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbAccountName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbReportID = New System.Windows.Forms.ToolStripStatusLabel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PanelData = New System.Windows.Forms.Panel
        Me.Grid = New EasyGrid
        Me.lblFilterDesc = New System.Windows.Forms.Label
        Me.PanelHeader = New System.Windows.Forms.Panel
        Me.lblHeaderMessage = New System.Windows.Forms.Label
        Me.lblReportTitle = New System.Windows.Forms.Label
        Me.GridDynStyleDescViewer1 = New Easy.Win.EasyUser.GridDynStyleDescViewer
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSelAll = New C1.Win.C1Command.C1Command
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.PanelBasic.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelData.SuspendLayout()
        Me.PanelHeader.SuspendLayout()
        Me.SuspendLayout()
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
        Me.ImageList1.Images.SetKeyName(13, "sum.ico")
        Me.ImageList1.Images.SetKeyName(14, "")
        Me.ImageList1.Images.SetKeyName(15, "SelectAll.ico")
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.CmdSearch)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowTree)
        Me.C1CommandHolder1.Commands.Add(Me.cmdViewMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLevelGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSepView_1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterExpandMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOpenData)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSepRelReportMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowChart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowToolbar)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowStatusBar)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFileMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExportGrid)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveChart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOptionMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSetMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdChartSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSubtotalFieldSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSumSelectionNum)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelpMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAbout)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSepView_2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSepRelReportTool)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowGridDynDescViewer)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSelAll)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 3
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览(&V)"
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 4
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.cmdPrint.Text = "打印(&P)"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 5
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.cmdClose.Text = "关闭(&C)"
        '
        'CmdSearch
        '
        Me.CmdSearch.ImageIndex = 1
        Me.CmdSearch.Name = "CmdSearch"
        Me.CmdSearch.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.CmdSearch.Text = "查询(&F)"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageIndex = 0
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.cmdRefresh.Text = "刷新(&R)"
        '
        'cmdShowTree
        '
        Me.cmdShowTree.ImageIndex = 7
        Me.cmdShowTree.Name = "cmdShowTree"
        Me.cmdShowTree.Pressed = True
        Me.cmdShowTree.Text = "显示树型资料"
        '
        'cmdViewMenu
        '
        Me.cmdViewMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniLevelGroup, Me.mniView_Sep1, Me.mniSearch, Me.C1CommandLink12, Me.C1CommandLink10, Me.mniRefresh, Me.C1CommandLink17, Me.C1CommandLink19, Me.C1CommandLink5, Me.SepRelReportMenu, Me.mniShowTree, Me.C1CommandLink2, Me.C1CommandLink8, Me.mniShowToolbar, Me.mniShowStatusBar})
        Me.cmdViewMenu.HideNonRecentLinks = False
        Me.cmdViewMenu.Name = "cmdViewMenu"
        Me.cmdViewMenu.Text = "查看(&V)"
        '
        'mniLevelGroup
        '
        Me.mniLevelGroup.Command = Me.cmdLevelGroup
        '
        'cmdLevelGroup
        '
        Me.cmdLevelGroup.ImageIndex = 2
        Me.cmdLevelGroup.Name = "cmdLevelGroup"
        Me.cmdLevelGroup.Text = "分级汇总"
        '
        'mniView_Sep1
        '
        Me.mniView_Sep1.Command = Me.cmdSepView_1
        Me.mniView_Sep1.SortOrder = 1
        '
        'cmdSepView_1
        '
        Me.cmdSepView_1.Name = "cmdSepView_1"
        Me.cmdSepView_1.Text = "-"
        '
        'mniSearch
        '
        Me.mniSearch.Command = Me.CmdSearch
        Me.mniSearch.SortOrder = 2
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdFilterRow
        Me.C1CommandLink12.SortOrder = 3
        '
        'cmdFilterRow
        '
        Me.cmdFilterRow.ImageIndex = 12
        Me.cmdFilterRow.Name = "cmdFilterRow"
        Me.cmdFilterRow.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.cmdFilterRow.Text = "过滤(&T)"
        Me.cmdFilterRow.ToolTipText = "显示/隐藏表格过滤行"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdLocate
        Me.C1CommandLink10.SortOrder = 4
        '
        'cmdLocate
        '
        Me.cmdLocate.ImageIndex = 11
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.cmdLocate.Text = "定位(&L)"
        '
        'mniRefresh
        '
        Me.mniRefresh.Command = Me.cmdRefresh
        Me.mniRefresh.SortOrder = 5
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdFilterExpandMenu
        Me.C1CommandLink17.SortOrder = 6
        '
        'cmdFilterExpandMenu
        '
        Me.cmdFilterExpandMenu.HideNonRecentLinks = False
        Me.cmdFilterExpandMenu.ImageIndex = 14
        Me.cmdFilterExpandMenu.Name = "cmdFilterExpandMenu"
        Me.cmdFilterExpandMenu.Text = "查询方案"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdOpenData
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 8
        '
        'cmdOpenData
        '
        Me.cmdOpenData.ImageIndex = 10
        Me.cmdOpenData.Name = "cmdOpenData"
        Me.cmdOpenData.Text = "查看单据"
        Me.cmdOpenData.Visible = False
        '
        'SepRelReportMenu
        '
        Me.SepRelReportMenu.Command = Me.cmdSepRelReportMenu
        Me.SepRelReportMenu.SortOrder = 9
        '
        'cmdSepRelReportMenu
        '
        Me.cmdSepRelReportMenu.Name = "cmdSepRelReportMenu"
        Me.cmdSepRelReportMenu.Text = "-"
        Me.cmdSepRelReportMenu.Visible = False
        '
        'mniShowTree
        '
        Me.mniShowTree.Command = Me.cmdShowTree
        Me.mniShowTree.Delimiter = True
        Me.mniShowTree.SortOrder = 10
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdShowChart
        Me.C1CommandLink2.SortOrder = 11
        '
        'cmdShowChart
        '
        Me.cmdShowChart.ImageIndex = 9
        Me.cmdShowChart.Name = "cmdShowChart"
        Me.cmdShowChart.Text = "显示图表"
        Me.cmdShowChart.Visible = False
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdShowGridDynDescViewer
        Me.C1CommandLink8.Delimiter = True
        Me.C1CommandLink8.SortOrder = 12
        '
        'cmdShowGridDynDescViewer
        '
        Me.cmdShowGridDynDescViewer.Checked = True
        Me.cmdShowGridDynDescViewer.Name = "cmdShowGridDynDescViewer"
        Me.cmdShowGridDynDescViewer.Text = "显示动态样式说明文字"
        '
        'mniShowToolbar
        '
        Me.mniShowToolbar.Command = Me.cmdShowToolbar
        Me.mniShowToolbar.Delimiter = True
        Me.mniShowToolbar.SortOrder = 13
        '
        'cmdShowToolbar
        '
        Me.cmdShowToolbar.Checked = True
        Me.cmdShowToolbar.Name = "cmdShowToolbar"
        Me.cmdShowToolbar.Text = "工具条"
        '
        'mniShowStatusBar
        '
        Me.mniShowStatusBar.Command = Me.cmdShowStatusBar
        Me.mniShowStatusBar.SortOrder = 14
        '
        'cmdShowStatusBar
        '
        Me.cmdShowStatusBar.Checked = True
        Me.cmdShowStatusBar.Name = "cmdShowStatusBar"
        Me.cmdShowStatusBar.Text = "状态栏"
        '
        'cmdFileMenu
        '
        Me.cmdFileMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniPreview, Me.mniPrint, Me.C1CommandLink1, Me.C1CommandLink15, Me.mniClose})
        Me.cmdFileMenu.HideNonRecentLinks = False
        Me.cmdFileMenu.Name = "cmdFileMenu"
        Me.cmdFileMenu.Text = "文件(&F)"
        '
        'mniPreview
        '
        Me.mniPreview.Command = Me.cmdPreview
        Me.mniPreview.MergeOrder = 1
        '
        'mniPrint
        '
        Me.mniPrint.Command = Me.cmdPrint
        Me.mniPrint.MergeOrder = 2
        Me.mniPrint.SortOrder = 1
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdExportGrid
        Me.C1CommandLink1.Delimiter = True
        Me.C1CommandLink1.MergeOrder = 3
        Me.C1CommandLink1.SortOrder = 2
        '
        'cmdExportGrid
        '
        Me.cmdExportGrid.Name = "cmdExportGrid"
        Me.cmdExportGrid.Text = "导出(&E)..."
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdSaveChart
        Me.C1CommandLink15.SortOrder = 3
        '
        'cmdSaveChart
        '
        Me.cmdSaveChart.Name = "cmdSaveChart"
        Me.cmdSaveChart.Text = "图表另存为..."
        Me.cmdSaveChart.Visible = False
        '
        'mniClose
        '
        Me.mniClose.Command = Me.cmdClose
        Me.mniClose.Delimiter = True
        Me.mniClose.MergeOrder = 5
        Me.mniClose.SortOrder = 4
        '
        'cmdOptionMenu
        '
        Me.cmdOptionMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniGridSet, Me.C1CommandLink4, Me.C1CommandLink13, Me.C1CommandLink18})
        Me.cmdOptionMenu.HideNonRecentLinks = False
        Me.cmdOptionMenu.Name = "cmdOptionMenu"
        Me.cmdOptionMenu.Text = "选项(&O)"
        '
        'mniGridSet
        '
        Me.mniGridSet.Command = Me.cmdGridSet
        '
        'cmdGridSet
        '
        Me.cmdGridSet.C1ContextMenu = Me.cmdGridSetMenu
        Me.cmdGridSet.ImageIndex = 6
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "表格设置(&G)"
        '
        'cmdGridSetMenu
        '
        Me.cmdGridSetMenu.Name = "cmdGridSetMenu"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdChartSet
        Me.C1CommandLink4.SortOrder = 1
        '
        'cmdChartSet
        '
        Me.cmdChartSet.Name = "cmdChartSet"
        Me.cmdChartSet.Text = "图表设置(&C)"
        Me.cmdChartSet.Visible = False
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdSubtotalFieldSet
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 2
        '
        'cmdSubtotalFieldSet
        '
        Me.cmdSubtotalFieldSet.ImageIndex = 13
        Me.cmdSubtotalFieldSet.Name = "cmdSubtotalFieldSet"
        Me.cmdSubtotalFieldSet.Text = "分组小计设置(&S)"
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdSumSelectionNum
        Me.C1CommandLink18.SortOrder = 3
        '
        'cmdSumSelectionNum
        '
        Me.cmdSumSelectionNum.Name = "cmdSumSelectionNum"
        Me.cmdSumSelectionNum.Text = "统计选中的数值列"
        '
        'cmdHelpMenu
        '
        Me.cmdHelpMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniHelp, Me.mniAbout})
        Me.cmdHelpMenu.HideNonRecentLinks = False
        Me.cmdHelpMenu.Name = "cmdHelpMenu"
        Me.cmdHelpMenu.Text = "帮助(&H)"
        '
        'mniHelp
        '
        Me.mniHelp.Command = Me.cmdHelp
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageIndex = 8
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelp.Text = "帮助(&H)"
        '
        'mniAbout
        '
        Me.mniAbout.Command = Me.cmdAbout
        '
        'cmdAbout
        '
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Text = "关于(&A)"
        '
        'cmdSepView_2
        '
        Me.cmdSepView_2.Name = "cmdSepView_2"
        Me.cmdSepView_2.Text = "-"
        '
        'cmdSepRelReportTool
        '
        Me.cmdSepRelReportTool.Name = "cmdSepRelReportTool"
        Me.cmdSepRelReportTool.Text = "-"
        Me.cmdSepRelReportTool.Visible = False
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.HideNonRecentLinks = False
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniFileMenu, Me.mniViewMenu, Me.mniOptionMenu, Me.mniHelpMenu})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(1089, 19)
        '
        'mniFileMenu
        '
        Me.mniFileMenu.Command = Me.cmdFileMenu
        Me.mniFileMenu.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        '
        'mniViewMenu
        '
        Me.mniViewMenu.Command = Me.cmdViewMenu
        Me.mniViewMenu.MergeOrder = 1
        '
        'mniOptionMenu
        '
        Me.mniOptionMenu.Command = Me.cmdOptionMenu
        Me.mniOptionMenu.MergeOrder = 2
        '
        'mniHelpMenu
        '
        Me.mniHelpMenu.Command = Me.cmdHelpMenu
        Me.mniHelpMenu.MergeType = System.Windows.Forms.MenuMerge.Remove
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbLevelGroup, Me.tlbShowTree, Me.C1CommandLink3, Me.tlbRefresh, Me.tlbSearch, Me.C1CommandLink11, Me.C1CommandLink9, Me.C1CommandLink16, Me.C1CommandLink6, Me.SepRelReportTool, Me.tlbPreview, Me.tlbPrint, Me.tlbGridSet, Me.C1CommandLink14, Me.C1CommandLink7, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(1014, 24)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'tlbLevelGroup
        '
        Me.tlbLevelGroup.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbLevelGroup.Command = Me.cmdLevelGroup
        '
        'tlbShowTree
        '
        Me.tlbShowTree.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbShowTree.Command = Me.cmdShowTree
        Me.tlbShowTree.Delimiter = True
        Me.tlbShowTree.SortOrder = 1
        Me.tlbShowTree.Text = "资料"
        Me.tlbShowTree.ToolTipText = "显示基础资料树"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdShowChart
        Me.C1CommandLink3.SortOrder = 2
        '
        'tlbRefresh
        '
        Me.tlbRefresh.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbRefresh.Command = Me.cmdRefresh
        Me.tlbRefresh.SortOrder = 3
        Me.tlbRefresh.Text = "刷新"
        Me.tlbRefresh.ToolTipText = "刷新报表数据"
        '
        'tlbSearch
        '
        Me.tlbSearch.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbSearch.Command = Me.CmdSearch
        Me.tlbSearch.SortOrder = 4
        Me.tlbSearch.Text = "查询"
        Me.tlbSearch.ToolTipText = "查询"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdFilterRow
        Me.C1CommandLink11.SortOrder = 5
        Me.C1CommandLink11.Text = "过滤"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdLocate
        Me.C1CommandLink9.SortOrder = 6
        Me.C1CommandLink9.Text = "定位"
        Me.C1CommandLink9.ToolTipText = "定位"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdFilterExpandMenu
        Me.C1CommandLink16.SortOrder = 7
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdOpenData
        Me.C1CommandLink6.Delimiter = True
        Me.C1CommandLink6.SortOrder = 8
        '
        'SepRelReportTool
        '
        Me.SepRelReportTool.Command = Me.cmdSepRelReportTool
        Me.SepRelReportTool.SortOrder = 9
        '
        'tlbPreview
        '
        Me.tlbPreview.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbPreview.Command = Me.cmdPreview
        Me.tlbPreview.Delimiter = True
        Me.tlbPreview.SortOrder = 10
        Me.tlbPreview.Text = "预览"
        Me.tlbPreview.ToolTipText = "预览"
        '
        'tlbPrint
        '
        Me.tlbPrint.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbPrint.Command = Me.cmdPrint
        Me.tlbPrint.SortOrder = 11
        Me.tlbPrint.Text = "打印"
        Me.tlbPrint.ToolTipText = "打印"
        '
        'tlbGridSet
        '
        Me.tlbGridSet.Command = Me.cmdGridSet
        Me.tlbGridSet.Delimiter = True
        Me.tlbGridSet.SortOrder = 12
        Me.tlbGridSet.Text = "设置"
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdSubtotalFieldSet
        Me.C1CommandLink14.SortOrder = 13
        Me.C1CommandLink14.Text = "小计"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdHelp
        Me.C1CommandLink7.Delimiter = True
        Me.C1CommandLink7.SortOrder = 14
        Me.C1CommandLink7.Text = "帮助"
        '
        'tlbClose
        '
        Me.tlbClose.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.SortOrder = 15
        Me.tlbClose.Text = "关闭"
        Me.tlbClose.ToolTipText = "关闭"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 19)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(1089, 24)
        '
        'FastFilter1
        '
        Me.FastFilter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FastFilter1.FilterParaDescFormat = Nothing
        Me.FastFilter1.Location = New System.Drawing.Point(0, 90)
        Me.FastFilter1.Name = "FastFilter1"
        Me.FastFilter1.Parameters = Nothing
        Me.FastFilter1.QueryID = Nothing
        Me.FastFilter1.QueryID2 = Nothing
        Me.FastFilter1.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Report
        Me.FastFilter1.QueryType2 = Easy.Win.EasyWhere.QueryTypeEnum.Report
        Me.FastFilter1.Size = New System.Drawing.Size(1089, 21)
        Me.FastFilter1.TabIndex = 15
        '
        'PanelBasic
        '
        Me.PanelBasic.Controls.Add(Me.TreeView1)
        Me.PanelBasic.Controls.Add(Me.lblNodeText)
        Me.PanelBasic.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelBasic.Location = New System.Drawing.Point(0, 111)
        Me.PanelBasic.Name = "PanelBasic"
        Me.PanelBasic.Size = New System.Drawing.Size(214, 390)
        Me.PanelBasic.TabIndex = 16
        '
        'TreeView1
        '
        Me.TreeView1.AttachFilter = Nothing
        Me.TreeView1.AutoSetChecked = True
        Me.TreeView1.BasicTableName = ""
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.Location = New System.Drawing.Point(0, 17)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.OrderByFields = Nothing
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.SelectedItemID = 0
        Me.TreeView1.Size = New System.Drawing.Size(214, 373)
        Me.TreeView1.TabIndex = 14
        Me.TreeView1.Tag = "Open"
        '
        'lblNodeText
        '
        Me.lblNodeText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNodeText.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNodeText.Location = New System.Drawing.Point(0, 0)
        Me.lblNodeText.Name = "lblNodeText"
        Me.lblNodeText.Size = New System.Drawing.Size(214, 17)
        Me.lblNodeText.TabIndex = 4
        Me.lblNodeText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(214, 111)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 390)
        Me.Splitter1.TabIndex = 17
        Me.Splitter1.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.tsSum, Me.stbClientName, Me.stbLoginUser, Me.stbAccountName, Me.stbReportID})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 501)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1089, 22)
        Me.StatusStrip1.TabIndex = 18
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbState
        '
        Me.stbState.Name = "stbState"
        Me.stbState.Size = New System.Drawing.Size(404, 17)
        Me.stbState.Spring = True
        Me.stbState.Text = "就绪"
        Me.stbState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsSum
        '
        Me.tsSum.Name = "tsSum"
        Me.tsSum.Size = New System.Drawing.Size(0, 17)
        '
        'stbClientName
        '
        Me.stbClientName.AutoSize = False
        Me.stbClientName.Name = "stbClientName"
        Me.stbClientName.Size = New System.Drawing.Size(300, 17)
        Me.stbClientName.Text = "使用单位:"
        Me.stbClientName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbLoginUser
        '
        Me.stbLoginUser.AutoSize = False
        Me.stbLoginUser.Name = "stbLoginUser"
        Me.stbLoginUser.Size = New System.Drawing.Size(120, 17)
        Me.stbLoginUser.Text = "操作员:"
        Me.stbLoginUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbAccountName
        '
        Me.stbAccountName.AutoSize = False
        Me.stbAccountName.Name = "stbAccountName"
        Me.stbAccountName.Size = New System.Drawing.Size(100, 17)
        Me.stbAccountName.Text = "帐套:"
        Me.stbAccountName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbReportID
        '
        Me.stbReportID.AutoSize = False
        Me.stbReportID.Name = "stbReportID"
        Me.stbReportID.Size = New System.Drawing.Size(150, 17)
        Me.stbReportID.Text = "报表:"
        Me.stbReportID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PanelData)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(218, 111)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(871, 390)
        Me.Panel2.TabIndex = 19
        '
        'PanelData
        '
        Me.PanelData.Controls.Add(Me.Grid)
        Me.PanelData.Controls.Add(Me.lblFilterDesc)
        Me.PanelData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelData.Location = New System.Drawing.Point(0, 0)
        Me.PanelData.Name = "PanelData"
        Me.PanelData.Size = New System.Drawing.Size(871, 390)
        Me.PanelData.TabIndex = 2
        '
        'Grid
        '
        Me.Grid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
        Me.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid.Col = -1
        Me.Grid.ColumnInfo = Nothing
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = resources.GetString("Grid.FootStyleInfo")
        Me.Grid.Location = New System.Drawing.Point(0, 17)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 40
        Me.Grid.Size = New System.Drawing.Size(871, 373)
        Me.Grid.SourceString = ""
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 1
        '
        'lblFilterDesc
        '
        Me.lblFilterDesc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFilterDesc.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFilterDesc.Location = New System.Drawing.Point(0, 0)
        Me.lblFilterDesc.Name = "lblFilterDesc"
        Me.lblFilterDesc.Size = New System.Drawing.Size(871, 17)
        Me.lblFilterDesc.TabIndex = 0
        Me.lblFilterDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelHeader
        '
        Me.PanelHeader.Controls.Add(Me.lblHeaderMessage)
        Me.PanelHeader.Controls.Add(Me.lblReportTitle)
        Me.PanelHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelHeader.Location = New System.Drawing.Point(0, 43)
        Me.PanelHeader.Name = "PanelHeader"
        Me.PanelHeader.Size = New System.Drawing.Size(1089, 30)
        Me.PanelHeader.TabIndex = 22
        '
        'lblHeaderMessage
        '
        Me.lblHeaderMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeaderMessage.Location = New System.Drawing.Point(0, 28)
        Me.lblHeaderMessage.Name = "lblHeaderMessage"
        Me.lblHeaderMessage.Size = New System.Drawing.Size(1089, 2)
        Me.lblHeaderMessage.TabIndex = 4
        Me.lblHeaderMessage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblReportTitle
        '
        Me.lblReportTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblReportTitle.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblReportTitle.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblReportTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblReportTitle.Name = "lblReportTitle"
        Me.lblReportTitle.Size = New System.Drawing.Size(1089, 28)
        Me.lblReportTitle.TabIndex = 3
        Me.lblReportTitle.Text = "报表标题"
        Me.lblReportTitle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'GridDynStyleDescViewer1
        '
        Me.GridDynStyleDescViewer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridDynStyleDescViewer1.Location = New System.Drawing.Point(0, 73)
        Me.GridDynStyleDescViewer1.Name = "GridDynStyleDescViewer1"
        Me.GridDynStyleDescViewer1.Show = False
        Me.GridDynStyleDescViewer1.Size = New System.Drawing.Size(1089, 17)
        Me.GridDynStyleDescViewer1.TabIndex = 25
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdSelAll
        Me.C1CommandLink19.Delimiter = True
        Me.C1CommandLink19.SortOrder = 7
        '
        'cmdSelAll
        '
        Me.cmdSelAll.ImageIndex = 15
        Me.cmdSelAll.Name = "cmdSelAll"
        Me.cmdSelAll.Text = "全选"
        '
        'ReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1089, 523)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanelBasic)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.FastFilter1)
        Me.Controls.Add(Me.GridDynStyleDescViewer1)
        Me.Controls.Add(Me.PanelHeader)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ReportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.PanelBasic.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.PanelData.ResumeLayout(False)
        Me.PanelHeader.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
