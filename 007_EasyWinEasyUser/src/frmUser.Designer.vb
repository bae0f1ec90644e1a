Partial Class frmUser
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEdit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents mniFunctionSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFunctionSet As C1.Win.C1Command.C1Command
    Friend WithEvents mniRefresh As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents mniPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents mniPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents mniClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents mniNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniEdit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniDelete As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniHelp As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents mniAbout As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAbout As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tlbNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tlbEdit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbDelete As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbRefresh As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbFunctionSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Grid As Easy.Win.EasyGrid
    Friend WithEvents mniNew2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniEdit2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniDelete2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniFunctionSet2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdToolsMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdOperateLog As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDBExecuteLog As C1.Win.C1Command.C1Command
    Friend WithEvents cmdOperateMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdHelpMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mniOperateMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniHelpMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbClientName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbUserName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents C1ContextMenuGroup As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEditGroup As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDeleteGroup As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGroupFuncSet As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGroupSort As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdOnlyShowCurGroup As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFuctionSet2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnLockData As C1.Win.C1Command.C1Command
    '注意: 以下过程是Windows窗体设计器所必需的
    '可以使用Windows窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUser))
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdOperateMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniNew = New C1.Win.C1Command.C1CommandLink
        Me.cmdNew = New C1.Win.C1Command.C1Command
        Me.mniEdit = New C1.Win.C1Command.C1CommandLink
        Me.cmdEdit = New C1.Win.C1Command.C1Command
        Me.mniDelete = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelete = New C1.Win.C1Command.C1Command
        Me.mniFunctionSet = New C1.Win.C1Command.C1CommandLink
        Me.cmdFunctionSet = New C1.Win.C1Command.C1Command
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFuctionSet2 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdOnlyShowCurGroup = New C1.Win.C1Command.C1Command
        Me.mniRefresh = New C1.Win.C1Command.C1CommandLink
        Me.cmdRefresh = New C1.Win.C1Command.C1Command
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.cmdGridSet = New C1.Win.C1Command.C1Command
        Me.mniPreview = New C1.Win.C1Command.C1CommandLink
        Me.cmdPreview = New C1.Win.C1Command.C1Command
        Me.mniPrint = New C1.Win.C1Command.C1CommandLink
        Me.cmdPrint = New C1.Win.C1Command.C1Command
        Me.mniClose = New C1.Win.C1Command.C1CommandLink
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.cmdHelpMenu = New C1.Win.C1Command.C1CommandMenu
        Me.mniHelp = New C1.Win.C1Command.C1CommandLink
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.mniAbout = New C1.Win.C1Command.C1CommandLink
        Me.cmdAbout = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.mniNew2 = New C1.Win.C1Command.C1CommandLink
        Me.mniEdit2 = New C1.Win.C1Command.C1CommandLink
        Me.mniDelete2 = New C1.Win.C1Command.C1CommandLink
        Me.mniFunctionSet2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdToolsMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnLockData = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdOperateLog = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDBExecuteLog = New C1.Win.C1Command.C1Command
        Me.C1ContextMenuGroup = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEditGroup = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDeleteGroup = New C1.Win.C1Command.C1Command
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.cmdGroupFuncSet = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.cmdGroupSort = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.mniOperateMenu = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.mniHelpMenu = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tlbNew = New C1.Win.C1Command.C1CommandLink
        Me.tlbDelete = New C1.Win.C1Command.C1CommandLink
        Me.tlbEdit = New C1.Win.C1Command.C1CommandLink
        Me.tlbFunctionSet = New C1.Win.C1Command.C1CommandLink
        Me.tlbRefresh = New C1.Win.C1Command.C1CommandLink
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Grid = New Easy.Win.EasyGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbCount = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbUserName = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniOperateMenu, Me.C1CommandLink1, Me.mniHelpMenu})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(687, 19)
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdOperateMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNew)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEdit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFunctionSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelpMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAbout)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdToolsMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOperateLog)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDBExecuteLog)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnLockData)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenuGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGroupFuncSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGroupSort)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOnlyShowCurGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFuctionSet2)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdOperateMenu
        '
        Me.cmdOperateMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniNew, Me.mniEdit, Me.mniDelete, Me.mniFunctionSet, Me.C1CommandLink12, Me.C1CommandLink11, Me.mniRefresh, Me.C1CommandLink9, Me.mniPreview, Me.mniPrint, Me.mniClose})
        Me.cmdOperateMenu.HideNonRecentLinks = False
        Me.cmdOperateMenu.Name = "cmdOperateMenu"
        Me.cmdOperateMenu.Text = "操作(&O)"
        '
        'mniNew
        '
        Me.mniNew.Command = Me.cmdNew
        '
        'cmdNew
        '
        Me.cmdNew.ImageIndex = 0
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdNew.Text = "新建(&N)"
        '
        'mniEdit
        '
        Me.mniEdit.Command = Me.cmdEdit
        Me.mniEdit.SortOrder = 1
        '
        'cmdEdit
        '
        Me.cmdEdit.ImageIndex = 2
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.cmdEdit.Text = "修改(&E)"
        '
        'mniDelete
        '
        Me.mniDelete.Command = Me.cmdDelete
        Me.mniDelete.SortOrder = 2
        '
        'cmdDelete
        '
        Me.cmdDelete.ImageIndex = 1
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.cmdDelete.Text = "删除(&D)"
        '
        'mniFunctionSet
        '
        Me.mniFunctionSet.Command = Me.cmdFunctionSet
        Me.mniFunctionSet.Delimiter = True
        Me.mniFunctionSet.SortOrder = 3
        '
        'cmdFunctionSet
        '
        Me.cmdFunctionSet.ImageIndex = 3
        Me.cmdFunctionSet.Name = "cmdFunctionSet"
        Me.cmdFunctionSet.Text = "授权(&S)"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdFuctionSet2
        Me.C1CommandLink12.SortOrder = 4
        '
        'cmdFuctionSet2
        '
        Me.cmdFuctionSet2.Name = "cmdFuctionSet2"
        Me.cmdFuctionSet2.Text = "按功能模块授权"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdOnlyShowCurGroup
        Me.C1CommandLink11.Delimiter = True
        Me.C1CommandLink11.SortOrder = 5
        Me.C1CommandLink11.ToolTipText = "点击用户组节点时只显示属于本组的用户"
        '
        'cmdOnlyShowCurGroup
        '
        Me.cmdOnlyShowCurGroup.Name = "cmdOnlyShowCurGroup"
        Me.cmdOnlyShowCurGroup.Text = "只显示属于本组的用户"
        '
        'mniRefresh
        '
        Me.mniRefresh.Command = Me.cmdRefresh
        Me.mniRefresh.Delimiter = True
        Me.mniRefresh.SortOrder = 6
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageIndex = 5
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.cmdRefresh.Text = "刷新(&R)"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdGridSet
        Me.C1CommandLink9.Delimiter = True
        Me.C1CommandLink9.SortOrder = 7
        '
        'cmdGridSet
        '
        Me.cmdGridSet.ImageIndex = 7
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "表格设置(&G)"
        '
        'mniPreview
        '
        Me.mniPreview.Command = Me.cmdPreview
        Me.mniPreview.Delimiter = True
        Me.mniPreview.SortOrder = 8
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 8
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览(&V)"
        '
        'mniPrint
        '
        Me.mniPrint.Command = Me.cmdPrint
        Me.mniPrint.SortOrder = 9
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 9
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.cmdPrint.Text = "打印(&P)"
        '
        'mniClose
        '
        Me.mniClose.Command = Me.cmdClose
        Me.mniClose.Delimiter = True
        Me.mniClose.SortOrder = 10
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 6
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.cmdClose.Text = "关闭(&X)"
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
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniNew2, Me.mniEdit2, Me.mniDelete2, Me.mniFunctionSet2})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'mniNew2
        '
        Me.mniNew2.Command = Me.cmdNew
        '
        'mniEdit2
        '
        Me.mniEdit2.Command = Me.cmdEdit
        '
        'mniDelete2
        '
        Me.mniDelete2.Command = Me.cmdDelete
        '
        'mniFunctionSet2
        '
        Me.mniFunctionSet2.Command = Me.cmdFunctionSet
        Me.mniFunctionSet2.Delimiter = True
        '
        'cmdToolsMenu
        '
        Me.cmdToolsMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink4, Me.C1CommandLink2, Me.C1CommandLink3})
        Me.cmdToolsMenu.HideNonRecentLinks = False
        Me.cmdToolsMenu.Name = "cmdToolsMenu"
        Me.cmdToolsMenu.Text = "辅助工具(&T)"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdUnLockData
        '
        'cmdUnLockData
        '
        Me.cmdUnLockData.Name = "cmdUnLockData"
        Me.cmdUnLockData.Text = "解除锁定操作(&U)"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdOperateLog
        Me.C1CommandLink2.Delimiter = True
        Me.C1CommandLink2.SortOrder = 1
        '
        'cmdOperateLog
        '
        Me.cmdOperateLog.Name = "cmdOperateLog"
        Me.cmdOperateLog.Text = "用户操作日志查看器(&L)"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdDBExecuteLog
        Me.C1CommandLink3.Delimiter = True
        Me.C1CommandLink3.SortOrder = 2
        '
        'cmdDBExecuteLog
        '
        Me.cmdDBExecuteLog.Name = "cmdDBExecuteLog"
        Me.cmdDBExecuteLog.Text = "数据库执行日志查看器(&D)"
        '
        'C1ContextMenuGroup
        '
        Me.C1ContextMenuGroup.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink5, Me.C1CommandLink10, Me.C1CommandLink6, Me.C1CommandLink7, Me.C1CommandLink8})
        Me.C1ContextMenuGroup.Name = "C1ContextMenuGroup"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdNew
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdEditGroup
        Me.C1CommandLink10.Delimiter = True
        Me.C1CommandLink10.SortOrder = 1
        '
        'cmdEditGroup
        '
        Me.cmdEditGroup.ImageIndex = 2
        Me.cmdEditGroup.Name = "cmdEditGroup"
        Me.cmdEditGroup.Text = "修改组(&E)"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdDeleteGroup
        Me.C1CommandLink6.SortOrder = 2
        '
        'cmdDeleteGroup
        '
        Me.cmdDeleteGroup.ImageIndex = 1
        Me.cmdDeleteGroup.Name = "cmdDeleteGroup"
        Me.cmdDeleteGroup.Text = "删除组(&D)"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdGroupFuncSet
        Me.C1CommandLink7.Delimiter = True
        Me.C1CommandLink7.SortOrder = 3
        '
        'cmdGroupFuncSet
        '
        Me.cmdGroupFuncSet.ImageIndex = 3
        Me.cmdGroupFuncSet.Name = "cmdGroupFuncSet"
        Me.cmdGroupFuncSet.Text = "组授权(&S)"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdGroupSort
        Me.C1CommandLink8.Delimiter = True
        Me.C1CommandLink8.SortOrder = 4
        '
        'cmdGroupSort
        '
        Me.cmdGroupSort.Name = "cmdGroupSort"
        Me.cmdGroupSort.Text = "组排序(&T)"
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
        Me.ImageList1.Images.SetKeyName(7, "Form.ico")
        Me.ImageList1.Images.SetKeyName(8, "tFPrintPreview.ico")
        Me.ImageList1.Images.SetKeyName(9, "tFPrint.ico")
        '
        'mniOperateMenu
        '
        Me.mniOperateMenu.Command = Me.cmdOperateMenu
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdToolsMenu
        Me.C1CommandLink1.SortOrder = 1
        '
        'mniHelpMenu
        '
        Me.mniHelpMenu.Command = Me.cmdHelpMenu
        Me.mniHelpMenu.SortOrder = 2
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 19)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(687, 33)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbNew, Me.tlbDelete, Me.tlbEdit, Me.tlbFunctionSet, Me.tlbRefresh, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(10, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(363, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'tlbNew
        '
        Me.tlbNew.Command = Me.cmdNew
        Me.tlbNew.Text = "新建"
        '
        'tlbDelete
        '
        Me.tlbDelete.Command = Me.cmdDelete
        Me.tlbDelete.Text = "删除"
        '
        'tlbEdit
        '
        Me.tlbEdit.Command = Me.cmdEdit
        Me.tlbEdit.Delimiter = True
        Me.tlbEdit.Text = "修改"
        '
        'tlbFunctionSet
        '
        Me.tlbFunctionSet.Command = Me.cmdFunctionSet
        Me.tlbFunctionSet.Text = "授权"
        '
        'tlbRefresh
        '
        Me.tlbRefresh.Command = Me.cmdRefresh
        Me.tlbRefresh.Delimiter = True
        Me.tlbRefresh.Text = "刷新"
        '
        'tlbClose
        '
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.Text = "关闭"
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList2
        Me.TreeView1.Location = New System.Drawing.Point(0, 52)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(194, 385)
        Me.TreeView1.TabIndex = 6
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(194, 52)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 385)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'Grid
        '
        Me.Grid.Col = -1
        Me.Grid.ColumnInfo = Nothing
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.ExtendLastCol = True
        Me.Grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = resources.GetString("Grid.FootStyleInfo")
        Me.Grid.Location = New System.Drawing.Point(198, 52)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 75
        Me.Grid.Size = New System.Drawing.Size(489, 385)
        Me.Grid.SourceString = ""
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 8
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbCount, Me.stbClientName, Me.stbUserName})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 437)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(687, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbCount
        '
        Me.stbCount.AutoSize = False
        Me.stbCount.Name = "stbCount"
        Me.stbCount.Size = New System.Drawing.Size(100, 17)
        Me.stbCount.Text = "记录数:"
        Me.stbCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbClientName
        '
        Me.stbClientName.AutoSize = False
        Me.stbClientName.Name = "stbClientName"
        Me.stbClientName.Size = New System.Drawing.Size(422, 17)
        Me.stbClientName.Spring = True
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
        'frmUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 459)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "用户管理"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
