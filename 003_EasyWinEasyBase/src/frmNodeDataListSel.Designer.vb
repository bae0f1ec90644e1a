<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNodeDataListSel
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNodeDataListSel))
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
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSeparator = New C1.Win.C1Command.C1Command
        Me.mniNew = New C1.Win.C1Command.C1CommandLink
        Me.mniEdit = New C1.Win.C1Command.C1CommandLink
        Me.cmdEdit2 = New C1.Win.C1Command.C1Command
        Me.mniDelete = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelete2 = New C1.Win.C1Command.C1Command
        Me.mniDisable = New C1.Win.C1Command.C1CommandLink
        Me.cmdDisable = New C1.Win.C1Command.C1Command
        Me.mniUnDisable = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnDisable = New C1.Win.C1Command.C1Command
        Me.mniCheck = New C1.Win.C1Command.C1CommandLink
        Me.cmdCheck = New C1.Win.C1Command.C1Command
        Me.mniUnCheck = New C1.Win.C1Command.C1CommandLink
        Me.cmdUnCheck = New C1.Win.C1Command.C1Command
        Me.cmdOption = New C1.Win.C1Command.C1Command
        Me.cmdFilterRow = New C1.Win.C1Command.C1Command
        Me.cmdLocate = New C1.Win.C1Command.C1Command
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbUserName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbAccountName = New System.Windows.Forms.ToolStripStatusLabel
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tlbPreview = New C1.Win.C1Command.C1CommandLink
        Me.tlbPrint = New C1.Win.C1Command.C1CommandLink
        Me.tlbSearch = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.tlbRefresh = New C1.Win.C1Command.C1CommandLink
        Me.tlbNew = New C1.Win.C1Command.C1CommandLink
        Me.tlbEdit = New C1.Win.C1Command.C1CommandLink
        Me.tlbDelete = New C1.Win.C1Command.C1CommandLink
        Me.tlbGridSet = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.tlbSelect = New C1.Win.C1Command.C1CommandLink
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ImageList_tv = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Grid = New Easy.Win.EasyGrid
        Me.FastFilter1 = New Easy.Win.EasyWhere.FastFilter
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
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
        Me.ImageList_tlb.Images.SetKeyName(15, "POINT05.ICO")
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
        Me.C1CommandHolder1.Commands.Add(Me.cmdSeparator)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOption)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEdit2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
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
        Me.cmdNew.ImageIndex = 4
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdNew.Text = "新增基础资料(&N)..."
        Me.cmdNew.UserData = "新增基础资料"
        '
        'cmdEdit
        '
        Me.cmdEdit.ImageIndex = 5
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Text = "修改基础资料(&E)..."
        Me.cmdEdit.UserData = "修改基础资料"
        '
        'cmdDelete
        '
        Me.cmdDelete.ImageIndex = 6
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Text = "删除基础资料(&R)"
        Me.cmdDelete.UserData = "删除基础资料"
        '
        'cmdSelAll
        '
        Me.cmdSelAll.Name = "cmdSelAll"
        Me.cmdSelAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.cmdSelAll.Text = "全选"
        '
        'cmdSelect
        '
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
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniSelect, Me.mniSelAll, Me.C1CommandLink1, Me.mniNew, Me.mniEdit, Me.mniDelete, Me.mniDisable, Me.mniUnDisable, Me.mniCheck, Me.mniUnCheck})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'mniSelect
        '
        Me.mniSelect.Command = Me.cmdSelect
        '
        'mniSelAll
        '
        Me.mniSelAll.Command = Me.cmdSelAll
        Me.mniSelAll.SortOrder = 1
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdSeparator
        Me.C1CommandLink1.SortOrder = 2
        '
        'cmdSeparator
        '
        Me.cmdSeparator.Name = "cmdSeparator"
        Me.cmdSeparator.Text = "-"
        '
        'mniNew
        '
        Me.mniNew.Command = Me.cmdNew
        Me.mniNew.SortOrder = 3
        '
        'mniEdit
        '
        Me.mniEdit.Command = Me.cmdEdit2
        Me.mniEdit.SortOrder = 4
        '
        'cmdEdit2
        '
        Me.cmdEdit2.Image = CType(resources.GetObject("cmdEdit2.Image"), System.Drawing.Image)
        Me.cmdEdit2.Name = "cmdEdit2"
        Me.cmdEdit2.Text = "修改基础资料(&E)..."
        '
        'mniDelete
        '
        Me.mniDelete.Command = Me.cmdDelete2
        Me.mniDelete.SortOrder = 5
        '
        'cmdDelete2
        '
        Me.cmdDelete2.Image = CType(resources.GetObject("cmdDelete2.Image"), System.Drawing.Image)
        Me.cmdDelete2.Name = "cmdDelete2"
        Me.cmdDelete2.Text = "删除基础资料(&R)"
        '
        'mniDisable
        '
        Me.mniDisable.Command = Me.cmdDisable
        Me.mniDisable.Delimiter = True
        Me.mniDisable.SortOrder = 6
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
        Me.mniUnDisable.SortOrder = 7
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
        Me.mniCheck.SortOrder = 8
        '
        'cmdCheck
        '
        Me.cmdCheck.ImageIndex = 7
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Text = "审批(&C)"
        '
        'mniUnCheck
        '
        Me.mniUnCheck.Command = Me.cmdUnCheck
        Me.mniUnCheck.SortOrder = 9
        '
        'cmdUnCheck
        '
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
        'cmdFilterRow
        '
        Me.cmdFilterRow.ImageIndex = 14
        Me.cmdFilterRow.Name = "cmdFilterRow"
        Me.cmdFilterRow.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.cmdFilterRow.Text = "过滤"
        '
        'cmdLocate
        '
        Me.cmdLocate.ImageIndex = 15
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.cmdLocate.Text = "定位"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.stbClientName, Me.stbUserName, Me.stbAccountName})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 402)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(668, 22)
        Me.StatusStrip1.TabIndex = 16
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbState
        '
        Me.stbState.Name = "stbState"
        Me.stbState.Size = New System.Drawing.Size(53, 17)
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
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(668, 41)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLayoutHorz = C1.Win.C1Command.ButtonLayoutEnum.TextBelow
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbPreview, Me.tlbPrint, Me.tlbSearch, Me.C1CommandLink3, Me.C1CommandLink4, Me.tlbRefresh, Me.tlbNew, Me.tlbEdit, Me.tlbDelete, Me.tlbGridSet, Me.C1CommandLink2, Me.tlbSelect, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(6, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(470, 41)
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
        'tlbSearch
        '
        Me.tlbSearch.Command = Me.cmdSearch
        Me.tlbSearch.Delimiter = True
        Me.tlbSearch.SortOrder = 2
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdFilterRow
        Me.C1CommandLink3.SortOrder = 3
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdLocate
        Me.C1CommandLink4.SortOrder = 4
        '
        'tlbRefresh
        '
        Me.tlbRefresh.Command = Me.cmdRefresh
        Me.tlbRefresh.SortOrder = 5
        '
        'tlbNew
        '
        Me.tlbNew.Command = Me.cmdNew
        Me.tlbNew.Delimiter = True
        Me.tlbNew.SortOrder = 6
        Me.tlbNew.Text = "新增"
        '
        'tlbEdit
        '
        Me.tlbEdit.Command = Me.cmdEdit
        Me.tlbEdit.SortOrder = 7
        Me.tlbEdit.Text = "修改"
        '
        'tlbDelete
        '
        Me.tlbDelete.Command = Me.cmdDelete
        Me.tlbDelete.SortOrder = 8
        Me.tlbDelete.Text = "删除"
        '
        'tlbGridSet
        '
        Me.tlbGridSet.Command = Me.cmdGridSet
        Me.tlbGridSet.Delimiter = True
        Me.tlbGridSet.SortOrder = 9
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdOption
        Me.C1CommandLink2.SortOrder = 10
        '
        'tlbSelect
        '
        Me.tlbSelect.Command = Me.cmdSelect
        Me.tlbSelect.Delimiter = True
        Me.tlbSelect.SortOrder = 11
        Me.tlbSelect.Text = "选定"
        '
        'tlbClose
        '
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.SortOrder = 12
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList_tv
        Me.TreeView1.Location = New System.Drawing.Point(0, 62)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(182, 340)
        Me.TreeView1.TabIndex = 21
        '
        'ImageList_tv
        '
        Me.ImageList_tv.ImageStream = CType(resources.GetObject("ImageList_tv.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_tv.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_tv.Images.SetKeyName(0, "")
        Me.ImageList_tv.Images.SetKeyName(1, "")
        Me.ImageList_tv.Images.SetKeyName(2, "")
        Me.ImageList_tv.Images.SetKeyName(3, "")
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(182, 62)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 340)
        Me.Splitter1.TabIndex = 22
        Me.Splitter1.TabStop = False
        '
        'Grid
        '
        Me.Grid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid.Col = -1
        Me.Grid.ColumnInfo = Nothing
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = resources.GetString("Grid.FootStyleInfo")
        Me.Grid.Location = New System.Drawing.Point(186, 62)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 32
        Me.Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.Grid.ShowRowNumber = True
        Me.Grid.Size = New System.Drawing.Size(482, 340)
        Me.Grid.SourceString = ""
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 19
        '
        'FastFilter1
        '
        Me.FastFilter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FastFilter1.FilterParaDescFormat = Nothing
        Me.FastFilter1.Location = New System.Drawing.Point(0, 41)
        Me.FastFilter1.Name = "FastFilter1"
        Me.FastFilter1.Parameters = Nothing
        Me.FastFilter1.QueryID = Nothing
        Me.FastFilter1.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Basic
        Me.FastFilter1.Size = New System.Drawing.Size(668, 21)
        Me.FastFilter1.TabIndex = 24
        '
        'frmNodeDataListSel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(668, 424)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.FastFilter1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNodeDataListSel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmNodeDataListSel"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList_tlb As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSearch As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEdit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelect As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents mniSelect As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniSelAll As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSeparator As C1.Win.C1Command.C1Command
    Friend WithEvents mniNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniEdit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniDelete As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniDisable As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniUnDisable As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUnDisable As C1.Win.C1Command.C1Command
    Friend WithEvents mniCheck As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCheck As C1.Win.C1Command.C1Command
    Friend WithEvents mniUnCheck As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUnCheck As C1.Win.C1Command.C1Command
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbClientName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbUserName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbAccountName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tlbPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbSearch As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbRefresh As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbEdit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbDelete As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbGridSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbSelect As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Grid As Easy.Win.EasyGrid
    Friend WithEvents cmdDisable As C1.Win.C1Command.C1Command
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ImageList_tv As System.Windows.Forms.ImageList
    Friend WithEvents cmdOption As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEdit2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelete2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFilterRow As C1.Win.C1Command.C1Command
    Friend WithEvents cmdLocate As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents FastFilter1 As Easy.Win.EasyWhere.FastFilter

End Class
