Partial Class BaseManagerForm
    Inherits System.Windows.Forms.Form

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BaseManagerForm))
        Me.ImageList_tv = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList_tlb = New System.Windows.Forms.ImageList(Me.components)
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdFileMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniPreview = New C1.Win.C1Command.C1CommandLink
        Me.cmdPreview = New C1.Win.C1Command.C1Command
        Me.mniPrint = New C1.Win.C1Command.C1CommandLink
        Me.cmdPrint = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdImport = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.mniExit = New C1.Win.C1Command.C1CommandLink
        Me.cmdExit = New C1.Win.C1Command.C1Command
        Me.cmdEditMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniManager = New C1.Win.C1Command.C1CommandLink
        Me.cmdManager = New C1.Win.C1Command.C1Command
        Me.mniNew = New C1.Win.C1Command.C1CommandLink
        Me.cmdNew = New C1.Win.C1Command.C1Command
        Me.mniEdit = New C1.Win.C1Command.C1CommandLink
        Me.cmdEdit = New C1.Win.C1Command.C1Command
        Me.mniDelete = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelete = New C1.Win.C1Command.C1Command
        Me.mniDisable = New C1.Win.C1Command.C1CommandLink
        Me.cmdDisable = New C1.Win.C1Command.C1Command
        Me.mniUnDisable = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnDisable = New C1.Win.C1Command.C1Command
        Me.mniCheck = New C1.Win.C1Command.C1CommandLink
        Me.cmdCheck = New C1.Win.C1Command.C1Command
        Me.mniUnCheck = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnCheck = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelimiter = New C1.Win.C1Command.C1Command
        Me.cmdViewMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniFind = New C1.Win.C1Command.C1CommandLink
        Me.cmdFind = New C1.Win.C1Command.C1Command
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFilterRow = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdLocate = New C1.Win.C1Command.C1Command
        Me.mniRefresh = New C1.Win.C1Command.C1CommandLink
        Me.cmdRefresh = New C1.Win.C1Command.C1Command
        Me.mniOption = New C1.Win.C1Command.C1CommandLink
        Me.cmdOption = New C1.Win.C1Command.C1Command
        Me.mniGridSet = New C1.Win.C1Command.C1CommandLink
        Me.cmdGridSet = New C1.Win.C1Command.C1Command
        Me.cmdHelpMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniHelp = New C1.Win.C1Command.C1CommandLink
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.mniAbout = New C1.Win.C1Command.C1CommandLink
        Me.cmdAbout = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.mniManager2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdManager2 = New C1.Win.C1Command.C1Command
        Me.mniNew2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdNew2 = New C1.Win.C1Command.C1Command
        Me.mniEdit2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEdit2 = New C1.Win.C1Command.C1Command
        Me.mniDelete2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelete2 = New C1.Win.C1Command.C1Command
        Me.mniDisable2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDisable2 = New C1.Win.C1Command.C1Command
        Me.mniUnDisable2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnDisable2 = New C1.Win.C1Command.C1Command
        Me.mniCheck2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCheck2 = New C1.Win.C1Command.C1Command
        Me.mniUnCheck2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnCheck2 = New C1.Win.C1Command.C1Command
        Me.mniFilePad = New C1.Win.C1Command.C1CommandLink
        Me.mniEditPad = New C1.Win.C1Command.C1CommandLink
        Me.mniViewPad = New C1.Win.C1Command.C1CommandLink
        Me.mniHelpPad = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tlbPreview = New C1.Win.C1Command.C1CommandLink
        Me.tlbPrint = New C1.Win.C1Command.C1CommandLink
        Me.tlbFind = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.tlbRefresh = New C1.Win.C1Command.C1CommandLink
        Me.tlbManager = New C1.Win.C1Command.C1CommandLink
        Me.tlbNew = New C1.Win.C1Command.C1CommandLink
        Me.tlbEdit = New C1.Win.C1Command.C1CommandLink
        Me.tlbDelete = New C1.Win.C1Command.C1CommandLink
        Me.tlbGridSet = New C1.Win.C1Command.C1CommandLink
        Me.tlbExit = New C1.Win.C1Command.C1CommandLink
        Me.PanelLeft = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.lblLeft = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PanelRight = New System.Windows.Forms.Panel
        Me.lblRight = New System.Windows.Forms.Label
        Me.Grid = New EasyGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbUserName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbAccountName = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList_tv
        '
        Me.ImageList_tv.ImageStream = CType(resources.GetObject("ImageList_tv.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_tv.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_tv.Images.SetKeyName(0, "")
        Me.ImageList_tv.Images.SetKeyName(1, "")
        Me.ImageList_tv.Images.SetKeyName(2, "")
        Me.ImageList_tv.Images.SetKeyName(3, "")
        Me.ImageList_tv.Images.SetKeyName(4, "data.ico")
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
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniFilePad, Me.mniEditPad, Me.mniViewPad, Me.mniHelpPad})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(746, 19)
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdFileMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdViewMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelpMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdManager)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNew)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEdit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFind)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOption)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAbout)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDisable2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnDisable2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEdit2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdManager2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNew2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelimiter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterRow)
        Me.C1CommandHolder1.ImageList = Me.ImageList_tlb
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdFileMenu
        '
        Me.cmdFileMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniPreview, Me.mniPrint, Me.C1CommandLink1, Me.C1CommandLink2, Me.mniExit})
        Me.cmdFileMenu.HideNonRecentLinks = False
        Me.cmdFileMenu.Name = "cmdFileMenu"
        Me.cmdFileMenu.Text = "文件(&F)"
        '
        'mniPreview
        '
        Me.mniPreview.Command = Me.cmdPreview
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 1
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "打印预览(&V)..."
        '
        'mniPrint
        '
        Me.mniPrint.Command = Me.cmdPrint
        Me.mniPrint.SortOrder = 1
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 0
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.cmdPrint.Text = "打印(&P)"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdImport
        Me.C1CommandLink1.Delimiter = True
        Me.C1CommandLink1.SortOrder = 2
        '
        'cmdImport
        '
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Text = "数据导入(&I)"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdExport
        Me.C1CommandLink2.SortOrder = 3
        '
        'cmdExport
        '
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "数据导出(&E)"
        '
        'mniExit
        '
        Me.mniExit.Command = Me.cmdExit
        Me.mniExit.Delimiter = True
        Me.mniExit.SortOrder = 4
        '
        'cmdExit
        '
        Me.cmdExit.ImageIndex = 8
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.cmdExit.Text = "关闭(&X)"
        '
        'cmdEditMenu
        '
        Me.cmdEditMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniManager, Me.mniNew, Me.mniEdit, Me.mniDelete, Me.mniDisable, Me.mniUnDisable, Me.mniCheck, Me.mniUnCheck, Me.C1CommandLink3})
        Me.cmdEditMenu.HideNonRecentLinks = False
        Me.cmdEditMenu.Name = "cmdEditMenu"
        Me.cmdEditMenu.Text = "编辑 (&E)"
        '
        'mniManager
        '
        Me.mniManager.Command = Me.cmdManager
        '
        'cmdManager
        '
        Me.cmdManager.ImageIndex = 4
        Me.cmdManager.Name = "cmdManager"
        Me.cmdManager.Shortcut = System.Windows.Forms.Shortcut.CtrlM
        Me.cmdManager.Text = "管理(&M)..."
        '
        'mniNew
        '
        Me.mniNew.Command = Me.cmdNew
        Me.mniNew.SortOrder = 1
        '
        'cmdNew
        '
        Me.cmdNew.ImageIndex = 5
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdNew.Text = "新增(&N)..."
        '
        'mniEdit
        '
        Me.mniEdit.Command = Me.cmdEdit
        Me.mniEdit.SortOrder = 2
        '
        'cmdEdit
        '
        Me.cmdEdit.ImageIndex = 6
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.cmdEdit.Text = "修改(&E)..."
        '
        'mniDelete
        '
        Me.mniDelete.Command = Me.cmdDelete
        Me.mniDelete.SortOrder = 3
        '
        'cmdDelete
        '
        Me.cmdDelete.ImageIndex = 7
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.cmdDelete.Text = "删除(&R)"
        '
        'mniDisable
        '
        Me.mniDisable.Command = Me.cmdDisable
        Me.mniDisable.Delimiter = True
        Me.mniDisable.SortOrder = 4
        '
        'cmdDisable
        '
        Me.cmdDisable.Name = "cmdDisable"
        Me.cmdDisable.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.cmdDisable.Text = "禁用(&D)"
        '
        'mniUnDisable
        '
        Me.mniUnDisable.Command = Me.cmdUnDisable
        Me.mniUnDisable.SortOrder = 5
        '
        'cmdUnDisable
        '
        Me.cmdUnDisable.Name = "cmdUnDisable"
        Me.cmdUnDisable.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.cmdUnDisable.Text = "启用(&U)"
        '
        'mniCheck
        '
        Me.mniCheck.Command = Me.cmdCheck
        Me.mniCheck.Delimiter = True
        Me.mniCheck.SortOrder = 6
        '
        'cmdCheck
        '
        Me.cmdCheck.ImageIndex = 10
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Text = "审批(&C)"
        '
        'mniUnCheck
        '
        Me.mniUnCheck.Command = Me.cmdUnCheck
        Me.mniUnCheck.SortOrder = 7
        '
        'cmdUnCheck
        '
        Me.cmdUnCheck.ImageIndex = 11
        Me.cmdUnCheck.Name = "cmdUnCheck"
        Me.cmdUnCheck.Text = "反审批"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdDelimiter
        Me.C1CommandLink3.SortOrder = 8
        '
        'cmdDelimiter
        '
        Me.cmdDelimiter.Name = "cmdDelimiter"
        Me.cmdDelimiter.Text = "-"
        '
        'cmdViewMenu
        '
        Me.cmdViewMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniFind, Me.C1CommandLink7, Me.C1CommandLink4, Me.mniRefresh, Me.mniOption, Me.mniGridSet})
        Me.cmdViewMenu.HideNonRecentLinks = False
        Me.cmdViewMenu.Name = "cmdViewMenu"
        Me.cmdViewMenu.Text = "查看(&V)"
        '
        'mniFind
        '
        Me.mniFind.Command = Me.cmdFind
        '
        'cmdFind
        '
        Me.cmdFind.ImageIndex = 2
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.cmdFind.Text = "查询(&F)"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdFilterRow
        Me.C1CommandLink7.SortOrder = 1
        '
        'cmdFilterRow
        '
        Me.cmdFilterRow.ImageIndex = 13
        Me.cmdFilterRow.Name = "cmdFilterRow"
        Me.cmdFilterRow.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.cmdFilterRow.Text = "过滤(&T)"
        Me.cmdFilterRow.ToolTipText = "显示/隐藏表格过滤行"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdLocate
        Me.C1CommandLink4.SortOrder = 2
        '
        'cmdLocate
        '
        Me.cmdLocate.ImageIndex = 12
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.cmdLocate.Text = "定位(&L)"
        '
        'mniRefresh
        '
        Me.mniRefresh.Command = Me.cmdRefresh
        Me.mniRefresh.SortOrder = 3
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageIndex = 3
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.cmdRefresh.Text = "刷新(&R)"
        '
        'mniOption
        '
        Me.mniOption.Command = Me.cmdOption
        Me.mniOption.Delimiter = True
        Me.mniOption.SortOrder = 4
        '
        'cmdOption
        '
        Me.cmdOption.Name = "cmdOption"
        Me.cmdOption.Text = "选项(&O)"
        '
        'mniGridSet
        '
        Me.mniGridSet.Command = Me.cmdGridSet
        Me.mniGridSet.SortOrder = 5
        '
        'cmdGridSet
        '
        Me.cmdGridSet.ImageIndex = 9
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "表格设置(&S)"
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
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniManager2, Me.mniNew2, Me.mniEdit2, Me.mniDelete2, Me.mniDisable2, Me.mniUnDisable2, Me.mniCheck2, Me.mniUnCheck2})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'mniManager2
        '
        Me.mniManager2.Command = Me.cmdManager2
        '
        'cmdManager2
        '
        Me.cmdManager2.ImageIndex = 4
        Me.cmdManager2.Name = "cmdManager2"
        Me.cmdManager2.Text = "管理(&M)..."
        '
        'mniNew2
        '
        Me.mniNew2.Command = Me.cmdNew2
        Me.mniNew2.SortOrder = 1
        '
        'cmdNew2
        '
        Me.cmdNew2.ImageIndex = 5
        Me.cmdNew2.Name = "cmdNew2"
        Me.cmdNew2.Text = "新增(&N)..."
        '
        'mniEdit2
        '
        Me.mniEdit2.Command = Me.cmdEdit2
        Me.mniEdit2.SortOrder = 2
        '
        'cmdEdit2
        '
        Me.cmdEdit2.ImageIndex = 6
        Me.cmdEdit2.Name = "cmdEdit2"
        Me.cmdEdit2.Text = "修改(&E)..."
        '
        'mniDelete2
        '
        Me.mniDelete2.Command = Me.cmdDelete2
        Me.mniDelete2.SortOrder = 3
        '
        'cmdDelete2
        '
        Me.cmdDelete2.ImageIndex = 7
        Me.cmdDelete2.Name = "cmdDelete2"
        Me.cmdDelete2.Text = "删除(&R)"
        '
        'mniDisable2
        '
        Me.mniDisable2.Command = Me.cmdDisable2
        Me.mniDisable2.Delimiter = True
        Me.mniDisable2.SortOrder = 4
        '
        'cmdDisable2
        '
        Me.cmdDisable2.Name = "cmdDisable2"
        Me.cmdDisable2.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.cmdDisable2.Text = "禁用(&D)"
        '
        'mniUnDisable2
        '
        Me.mniUnDisable2.Command = Me.cmdUnDisable2
        Me.mniUnDisable2.SortOrder = 5
        '
        'cmdUnDisable2
        '
        Me.cmdUnDisable2.Name = "cmdUnDisable2"
        Me.cmdUnDisable2.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.cmdUnDisable2.Text = "启用(&U)"
        '
        'mniCheck2
        '
        Me.mniCheck2.Command = Me.cmdCheck2
        Me.mniCheck2.Delimiter = True
        Me.mniCheck2.SortOrder = 6
        '
        'cmdCheck2
        '
        Me.cmdCheck2.ImageIndex = 10
        Me.cmdCheck2.Name = "cmdCheck2"
        Me.cmdCheck2.Text = "审批(&C)"
        '
        'mniUnCheck2
        '
        Me.mniUnCheck2.Command = Me.cmdUnCheck2
        Me.mniUnCheck2.SortOrder = 7
        '
        'cmdUnCheck2
        '
        Me.cmdUnCheck2.ImageIndex = 11
        Me.cmdUnCheck2.Name = "cmdUnCheck2"
        Me.cmdUnCheck2.Text = "反审批"
        '
        'mniFilePad
        '
        Me.mniFilePad.Command = Me.cmdFileMenu
        '
        'mniEditPad
        '
        Me.mniEditPad.Command = Me.cmdEditMenu
        '
        'mniViewPad
        '
        Me.mniViewPad.Command = Me.cmdViewMenu
        '
        'mniHelpPad
        '
        Me.mniHelpPad.Command = Me.cmdHelpMenu
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 19)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(746, 29)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.ButtonLookVert = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbPreview, Me.tlbPrint, Me.tlbFind, Me.C1CommandLink6, Me.C1CommandLink5, Me.tlbRefresh, Me.tlbManager, Me.tlbNew, Me.tlbEdit, Me.tlbDelete, Me.tlbGridSet, Me.tlbExit})
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(725, 24)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'tlbPreview
        '
        Me.tlbPreview.Command = Me.cmdPreview
        Me.tlbPreview.Text = "预览"
        '
        'tlbPrint
        '
        Me.tlbPrint.Command = Me.cmdPrint
        Me.tlbPrint.SortOrder = 1
        Me.tlbPrint.Text = "打印"
        '
        'tlbFind
        '
        Me.tlbFind.Command = Me.cmdFind
        Me.tlbFind.Delimiter = True
        Me.tlbFind.SortOrder = 2
        Me.tlbFind.Text = "查询"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdFilterRow
        Me.C1CommandLink6.SortOrder = 3
        Me.C1CommandLink6.Text = "过滤"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdLocate
        Me.C1CommandLink5.SortOrder = 4
        Me.C1CommandLink5.Text = "定位"
        '
        'tlbRefresh
        '
        Me.tlbRefresh.Command = Me.cmdRefresh
        Me.tlbRefresh.SortOrder = 5
        Me.tlbRefresh.Text = "刷新"
        '
        'tlbManager
        '
        Me.tlbManager.Command = Me.cmdManager
        Me.tlbManager.Delimiter = True
        Me.tlbManager.SortOrder = 6
        Me.tlbManager.Text = "管理"
        '
        'tlbNew
        '
        Me.tlbNew.Command = Me.cmdNew
        Me.tlbNew.SortOrder = 7
        Me.tlbNew.Text = "新增"
        '
        'tlbEdit
        '
        Me.tlbEdit.Command = Me.cmdEdit
        Me.tlbEdit.SortOrder = 8
        Me.tlbEdit.Text = "修改"
        '
        'tlbDelete
        '
        Me.tlbDelete.Command = Me.cmdDelete
        Me.tlbDelete.SortOrder = 9
        Me.tlbDelete.Text = "删除"
        '
        'tlbGridSet
        '
        Me.tlbGridSet.Command = Me.cmdGridSet
        Me.tlbGridSet.Delimiter = True
        Me.tlbGridSet.SortOrder = 10
        Me.tlbGridSet.Text = "设置"
        '
        'tlbExit
        '
        Me.tlbExit.Command = Me.cmdExit
        Me.tlbExit.Delimiter = True
        Me.tlbExit.SortOrder = 11
        Me.tlbExit.Text = "关闭"
        '
        'PanelLeft
        '
        Me.PanelLeft.Controls.Add(Me.TreeView1)
        Me.PanelLeft.Controls.Add(Me.lblLeft)
        Me.PanelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelLeft.Location = New System.Drawing.Point(0, 48)
        Me.PanelLeft.Name = "PanelLeft"
        Me.PanelLeft.Size = New System.Drawing.Size(178, 449)
        Me.PanelLeft.TabIndex = 9
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList_tv
        Me.TreeView1.Location = New System.Drawing.Point(0, 19)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(178, 428)
        Me.TreeView1.TabIndex = 0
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
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(178, 48)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 449)
        Me.Splitter1.TabIndex = 10
        Me.Splitter1.TabStop = False
        '
        'PanelRight
        '
        Me.PanelRight.Controls.Add(Me.lblRight)
        Me.PanelRight.Controls.Add(Me.Grid)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRight.Location = New System.Drawing.Point(182, 48)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(564, 449)
        Me.PanelRight.TabIndex = 11
        '
        'lblRight
        '
        Me.lblRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRight.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRight.Location = New System.Drawing.Point(0, 0)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(564, 17)
        Me.lblRight.TabIndex = 6
        Me.lblRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Grid
        '
        Me.Grid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grid.Col = -1
        Me.Grid.ColumnInfo = Nothing
        Me.Grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = (resources.GetString("Grid.FootStyleInfo"))
        Me.Grid.Location = New System.Drawing.Point(0, 19)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 32
        Me.Grid.ShowRowNumber = True
        Me.Grid.Size = New System.Drawing.Size(563, 428)
        Me.Grid.SourceString = ""
        Me.Grid.StyleInfo = (resources.GetString("Grid.StyleInfo"))
        Me.Grid.TabIndex = 4
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.stbClientName, Me.stbUserName, Me.stbAccountName})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 497)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(746, 22)
        Me.StatusStrip1.TabIndex = 14
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbState
        '
        Me.stbState.Name = "stbState"
        Me.stbState.Size = New System.Drawing.Size(131, 17)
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
        'BaseManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(746, 519)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanelLeft)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BaseManagerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "基础资料"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
