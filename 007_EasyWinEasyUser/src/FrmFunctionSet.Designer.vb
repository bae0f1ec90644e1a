Partial Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFunctionSet))
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("权限", 0, 0)
        Me.TabControl1 = New C1.Win.C1Command.C1DockingTab
        Me.tbpBase = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.flxgrdBase = New Easy.Win.EasyGrid
        Me.chkBaseAllCheckable = New System.Windows.Forms.CheckBox
        Me.chkBaseAllable = New System.Windows.Forms.CheckBox
        Me.chkBaseAllViewable = New System.Windows.Forms.CheckBox
        Me.chkGroupAllAddable = New System.Windows.Forms.CheckBox
        Me.chkBaseAllAddable = New System.Windows.Forms.CheckBox
        Me.chkBaseAllUnCheckable = New System.Windows.Forms.CheckBox
        Me.chkBaseAllEditable = New System.Windows.Forms.CheckBox
        Me.chkBasePropAllEditable = New System.Windows.Forms.CheckBox
        Me.chkBaseAllDelable = New System.Windows.Forms.CheckBox
        Me.chkBasePropAllViewable = New System.Windows.Forms.CheckBox
        Me.chkBaseAllLogicDelable = New System.Windows.Forms.CheckBox
        Me.chkGroupAllDelable = New System.Windows.Forms.CheckBox
        Me.chkGroupAllEditable = New System.Windows.Forms.CheckBox
        Me.tbpBill = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.flxgrdBill = New Easy.Win.EasyGrid
        Me.chkBillAllViewable = New System.Windows.Forms.CheckBox
        Me.chkBillAllDoable = New System.Windows.Forms.CheckBox
        Me.chkBillAllable = New System.Windows.Forms.CheckBox
        Me.chkBillAllFieldViewable = New System.Windows.Forms.CheckBox
        Me.chkBillAllFieldEditable = New System.Windows.Forms.CheckBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tvwBillGroup = New System.Windows.Forms.TreeView
        Me.ImageListBill = New System.Windows.Forms.ImageList(Me.components)
        Me.tbpReport = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.flxgrdReport = New Easy.Win.EasyGrid
        Me.chkReportAllViewable = New System.Windows.Forms.CheckBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.tvwReportGroup = New System.Windows.Forms.TreeView
        Me.ImageListReport = New System.Windows.Forms.ImageList(Me.components)
        Me.tbpCustom = New C1.Win.C1Command.C1DockingTabPage
        Me.btnCollapseAll = New System.Windows.Forms.Button
        Me.btnExpandAll = New System.Windows.Forms.Button
        Me.tvwExtendPower = New System.Windows.Forms.TreeView
        Me.ImageListFuntion = New System.Windows.Forms.ImageList(Me.components)
        Me.btnCopyFunctionID = New System.Windows.Forms.Button
        Me.btnCustomPowerExport = New System.Windows.Forms.Button
        Me.btnCustomPowerImport = New System.Windows.Forms.Button
        Me.ImageListBasicNode = New System.Windows.Forms.ImageList(Me.components)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFunctionMgr = New C1.Win.C1Command.C1Command
        Me.mniAddGroupNode = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddGroupNode = New C1.Win.C1Command.C1Command
        Me.mniAddFunction = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddFunction = New C1.Win.C1Command.C1Command
        Me.mniModiNode = New C1.Win.C1Command.C1CommandLink
        Me.cmdModiNode = New C1.Win.C1Command.C1Command
        Me.mniDeleteNode = New C1.Win.C1Command.C1CommandLink
        Me.cmdDeleteNode = New C1.Win.C1Command.C1Command
        Me.mniExpand = New C1.Win.C1Command.C1CommandLink
        Me.cmdExpand = New C1.Win.C1Command.C1Command
        Me.mniCollapse = New C1.Win.C1Command.C1CommandLink
        Me.cmdCollapse = New C1.Win.C1Command.C1Command
        Me.mniCopyFunctionID = New C1.Win.C1Command.C1CommandLink
        Me.cmdCopyFunctionID = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.btnHelp = New System.Windows.Forms.Button
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tbpBase.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tbpBill.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tbpReport.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tbpCustom.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpBase)
        Me.TabControl1.Controls.Add(Me.tbpBill)
        Me.TabControl1.Controls.Add(Me.tbpReport)
        Me.TabControl1.Controls.Add(Me.tbpCustom)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(834, 556)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabsSpacing = 0
        '
        'tbpBase
        '
        Me.tbpBase.Controls.Add(Me.Panel3)
        Me.tbpBase.Location = New System.Drawing.Point(1, 25)
        Me.tbpBase.Name = "tbpBase"
        Me.tbpBase.Size = New System.Drawing.Size(832, 530)
        Me.tbpBase.TabIndex = 1
        Me.tbpBase.Text = "基础资料操作权限"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.flxgrdBase)
        Me.Panel3.Controls.Add(Me.chkBaseAllCheckable)
        Me.Panel3.Controls.Add(Me.chkBaseAllable)
        Me.Panel3.Controls.Add(Me.chkBaseAllViewable)
        Me.Panel3.Controls.Add(Me.chkGroupAllAddable)
        Me.Panel3.Controls.Add(Me.chkBaseAllAddable)
        Me.Panel3.Controls.Add(Me.chkBaseAllUnCheckable)
        Me.Panel3.Controls.Add(Me.chkBaseAllEditable)
        Me.Panel3.Controls.Add(Me.chkBasePropAllEditable)
        Me.Panel3.Controls.Add(Me.chkBaseAllDelable)
        Me.Panel3.Controls.Add(Me.chkBasePropAllViewable)
        Me.Panel3.Controls.Add(Me.chkBaseAllLogicDelable)
        Me.Panel3.Controls.Add(Me.chkGroupAllDelable)
        Me.Panel3.Controls.Add(Me.chkGroupAllEditable)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(832, 530)
        Me.Panel3.TabIndex = 14
        '
        'flxgrdBase
        '
        Me.flxgrdBase.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flxgrdBase.AllowEditing = True
        Me.flxgrdBase.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flxgrdBase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flxgrdBase.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flxgrdBase.ColumnInfo = resources.GetString("flxgrdBase.ColumnInfo")
        Me.flxgrdBase.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flxgrdBase.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.flxgrdBase.FootStyleInfo = resources.GetString("flxgrdBase.FootStyleInfo")
        Me.flxgrdBase.Location = New System.Drawing.Point(0, 0)
        Me.flxgrdBase.Name = "flxgrdBase"
        Me.flxgrdBase.RowNumberCaption = "序号|"
        Me.flxgrdBase.RowNumberWidth = 75
        Me.flxgrdBase.Size = New System.Drawing.Size(751, 529)
        Me.flxgrdBase.SourceString = ""
        Me.flxgrdBase.StyleInfo = resources.GetString("flxgrdBase.StyleInfo")
        Me.flxgrdBase.TabIndex = 0
        '
        'chkBaseAllCheckable
        '
        Me.chkBaseAllCheckable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllCheckable.AutoSize = True
        Me.chkBaseAllCheckable.Location = New System.Drawing.Point(757, 135)
        Me.chkBaseAllCheckable.Name = "chkBaseAllCheckable"
        Me.chkBaseAllCheckable.Size = New System.Drawing.Size(48, 16)
        Me.chkBaseAllCheckable.TabIndex = 7
        Me.chkBaseAllCheckable.Text = "审批"
        '
        'chkBaseAllable
        '
        Me.chkBaseAllable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllable.AutoSize = True
        Me.chkBaseAllable.Location = New System.Drawing.Point(757, 3)
        Me.chkBaseAllable.Name = "chkBaseAllable"
        Me.chkBaseAllable.Size = New System.Drawing.Size(48, 16)
        Me.chkBaseAllable.TabIndex = 1
        Me.chkBaseAllable.Text = "全部"
        '
        'chkBaseAllViewable
        '
        Me.chkBaseAllViewable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllViewable.AutoSize = True
        Me.chkBaseAllViewable.Location = New System.Drawing.Point(757, 25)
        Me.chkBaseAllViewable.Name = "chkBaseAllViewable"
        Me.chkBaseAllViewable.Size = New System.Drawing.Size(48, 16)
        Me.chkBaseAllViewable.TabIndex = 2
        Me.chkBaseAllViewable.Text = "查看"
        '
        'chkGroupAllAddable
        '
        Me.chkGroupAllAddable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkGroupAllAddable.AutoSize = True
        Me.chkGroupAllAddable.Location = New System.Drawing.Point(757, 180)
        Me.chkGroupAllAddable.Name = "chkGroupAllAddable"
        Me.chkGroupAllAddable.Size = New System.Drawing.Size(60, 16)
        Me.chkGroupAllAddable.TabIndex = 9
        Me.chkGroupAllAddable.Text = "组新增"
        '
        'chkBaseAllAddable
        '
        Me.chkBaseAllAddable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllAddable.AutoSize = True
        Me.chkBaseAllAddable.Location = New System.Drawing.Point(757, 47)
        Me.chkBaseAllAddable.Name = "chkBaseAllAddable"
        Me.chkBaseAllAddable.Size = New System.Drawing.Size(48, 16)
        Me.chkBaseAllAddable.TabIndex = 3
        Me.chkBaseAllAddable.Text = "新增"
        '
        'chkBaseAllUnCheckable
        '
        Me.chkBaseAllUnCheckable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllUnCheckable.AutoSize = True
        Me.chkBaseAllUnCheckable.Location = New System.Drawing.Point(757, 157)
        Me.chkBaseAllUnCheckable.Name = "chkBaseAllUnCheckable"
        Me.chkBaseAllUnCheckable.Size = New System.Drawing.Size(48, 16)
        Me.chkBaseAllUnCheckable.TabIndex = 8
        Me.chkBaseAllUnCheckable.Text = "弃审"
        '
        'chkBaseAllEditable
        '
        Me.chkBaseAllEditable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllEditable.AutoSize = True
        Me.chkBaseAllEditable.Location = New System.Drawing.Point(757, 69)
        Me.chkBaseAllEditable.Name = "chkBaseAllEditable"
        Me.chkBaseAllEditable.Size = New System.Drawing.Size(48, 16)
        Me.chkBaseAllEditable.TabIndex = 4
        Me.chkBaseAllEditable.Text = "修改"
        '
        'chkBasePropAllEditable
        '
        Me.chkBasePropAllEditable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBasePropAllEditable.AutoSize = True
        Me.chkBasePropAllEditable.Location = New System.Drawing.Point(757, 276)
        Me.chkBasePropAllEditable.Name = "chkBasePropAllEditable"
        Me.chkBasePropAllEditable.Size = New System.Drawing.Size(72, 16)
        Me.chkBasePropAllEditable.TabIndex = 13
        Me.chkBasePropAllEditable.Text = "属性编辑"
        '
        'chkBaseAllDelable
        '
        Me.chkBaseAllDelable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllDelable.AutoSize = True
        Me.chkBaseAllDelable.Location = New System.Drawing.Point(757, 91)
        Me.chkBaseAllDelable.Name = "chkBaseAllDelable"
        Me.chkBaseAllDelable.Size = New System.Drawing.Size(48, 16)
        Me.chkBaseAllDelable.TabIndex = 5
        Me.chkBaseAllDelable.Text = "删除"
        '
        'chkBasePropAllViewable
        '
        Me.chkBasePropAllViewable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBasePropAllViewable.AutoSize = True
        Me.chkBasePropAllViewable.Location = New System.Drawing.Point(757, 254)
        Me.chkBasePropAllViewable.Name = "chkBasePropAllViewable"
        Me.chkBasePropAllViewable.Size = New System.Drawing.Size(72, 16)
        Me.chkBasePropAllViewable.TabIndex = 12
        Me.chkBasePropAllViewable.Text = "属性查看"
        '
        'chkBaseAllLogicDelable
        '
        Me.chkBaseAllLogicDelable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBaseAllLogicDelable.AutoSize = True
        Me.chkBaseAllLogicDelable.Location = New System.Drawing.Point(757, 113)
        Me.chkBaseAllLogicDelable.Name = "chkBaseAllLogicDelable"
        Me.chkBaseAllLogicDelable.Size = New System.Drawing.Size(72, 16)
        Me.chkBaseAllLogicDelable.TabIndex = 6
        Me.chkBaseAllLogicDelable.Text = "禁用启用"
        '
        'chkGroupAllDelable
        '
        Me.chkGroupAllDelable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkGroupAllDelable.AutoSize = True
        Me.chkGroupAllDelable.Location = New System.Drawing.Point(757, 224)
        Me.chkGroupAllDelable.Name = "chkGroupAllDelable"
        Me.chkGroupAllDelable.Size = New System.Drawing.Size(60, 16)
        Me.chkGroupAllDelable.TabIndex = 11
        Me.chkGroupAllDelable.Text = "组删除"
        '
        'chkGroupAllEditable
        '
        Me.chkGroupAllEditable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkGroupAllEditable.AutoSize = True
        Me.chkGroupAllEditable.Location = New System.Drawing.Point(757, 202)
        Me.chkGroupAllEditable.Name = "chkGroupAllEditable"
        Me.chkGroupAllEditable.Size = New System.Drawing.Size(60, 16)
        Me.chkGroupAllEditable.TabIndex = 10
        Me.chkGroupAllEditable.Text = "组修改"
        '
        'tbpBill
        '
        Me.tbpBill.Controls.Add(Me.Panel2)
        Me.tbpBill.Controls.Add(Me.Splitter1)
        Me.tbpBill.Controls.Add(Me.tvwBillGroup)
        Me.tbpBill.Location = New System.Drawing.Point(1, 25)
        Me.tbpBill.Name = "tbpBill"
        Me.tbpBill.Size = New System.Drawing.Size(832, 530)
        Me.tbpBill.TabIndex = 2
        Me.tbpBill.Text = "单据操作权限"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.flxgrdBill)
        Me.Panel2.Controls.Add(Me.chkBillAllViewable)
        Me.Panel2.Controls.Add(Me.chkBillAllDoable)
        Me.Panel2.Controls.Add(Me.chkBillAllable)
        Me.Panel2.Controls.Add(Me.chkBillAllFieldViewable)
        Me.Panel2.Controls.Add(Me.chkBillAllFieldEditable)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(176, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(656, 530)
        Me.Panel2.TabIndex = 12
        '
        'flxgrdBill
        '
        Me.flxgrdBill.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flxgrdBill.AllowEditing = True
        Me.flxgrdBill.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flxgrdBill.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flxgrdBill.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flxgrdBill.ColumnInfo = resources.GetString("flxgrdBill.ColumnInfo")
        Me.flxgrdBill.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flxgrdBill.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.flxgrdBill.FootStyleInfo = resources.GetString("flxgrdBill.FootStyleInfo")
        Me.flxgrdBill.Location = New System.Drawing.Point(0, 2)
        Me.flxgrdBill.Name = "flxgrdBill"
        Me.flxgrdBill.RowNumberCaption = "序号|"
        Me.flxgrdBill.RowNumberWidth = 75
        Me.flxgrdBill.Size = New System.Drawing.Size(585, 527)
        Me.flxgrdBill.SourceString = ""
        Me.flxgrdBill.StyleInfo = resources.GetString("flxgrdBill.StyleInfo")
        Me.flxgrdBill.TabIndex = 2
        '
        'chkBillAllViewable
        '
        Me.chkBillAllViewable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBillAllViewable.AutoSize = True
        Me.chkBillAllViewable.Location = New System.Drawing.Point(594, 32)
        Me.chkBillAllViewable.Name = "chkBillAllViewable"
        Me.chkBillAllViewable.Size = New System.Drawing.Size(48, 16)
        Me.chkBillAllViewable.TabIndex = 12
        Me.chkBillAllViewable.Text = "查看"
        '
        'chkBillAllDoable
        '
        Me.chkBillAllDoable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBillAllDoable.AutoSize = True
        Me.chkBillAllDoable.Location = New System.Drawing.Point(594, 56)
        Me.chkBillAllDoable.Name = "chkBillAllDoable"
        Me.chkBillAllDoable.Size = New System.Drawing.Size(60, 16)
        Me.chkBillAllDoable.TabIndex = 12
        Me.chkBillAllDoable.Text = "可操作"
        '
        'chkBillAllable
        '
        Me.chkBillAllable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBillAllable.AutoSize = True
        Me.chkBillAllable.Location = New System.Drawing.Point(594, 8)
        Me.chkBillAllable.Name = "chkBillAllable"
        Me.chkBillAllable.Size = New System.Drawing.Size(48, 16)
        Me.chkBillAllable.TabIndex = 12
        Me.chkBillAllable.Text = "全部"
        '
        'chkBillAllFieldViewable
        '
        Me.chkBillAllFieldViewable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBillAllFieldViewable.AutoSize = True
        Me.chkBillAllFieldViewable.Location = New System.Drawing.Point(594, 80)
        Me.chkBillAllFieldViewable.Name = "chkBillAllFieldViewable"
        Me.chkBillAllFieldViewable.Size = New System.Drawing.Size(60, 16)
        Me.chkBillAllFieldViewable.TabIndex = 12
        Me.chkBillAllFieldViewable.Text = "项查看"
        '
        'chkBillAllFieldEditable
        '
        Me.chkBillAllFieldEditable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBillAllFieldEditable.AutoSize = True
        Me.chkBillAllFieldEditable.Location = New System.Drawing.Point(594, 104)
        Me.chkBillAllFieldEditable.Name = "chkBillAllFieldEditable"
        Me.chkBillAllFieldEditable.Size = New System.Drawing.Size(60, 16)
        Me.chkBillAllFieldEditable.TabIndex = 12
        Me.chkBillAllFieldEditable.Text = "项编辑"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(172, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 530)
        Me.Splitter1.TabIndex = 15
        Me.Splitter1.TabStop = False
        '
        'tvwBillGroup
        '
        Me.tvwBillGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwBillGroup.HideSelection = False
        Me.tvwBillGroup.ImageIndex = 0
        Me.tvwBillGroup.ImageList = Me.ImageListBill
        Me.tvwBillGroup.Location = New System.Drawing.Point(0, 0)
        Me.tvwBillGroup.Name = "tvwBillGroup"
        Me.tvwBillGroup.SelectedImageIndex = 0
        Me.tvwBillGroup.Size = New System.Drawing.Size(172, 530)
        Me.tvwBillGroup.TabIndex = 14
        '
        'ImageListBill
        '
        Me.ImageListBill.ImageStream = CType(resources.GetObject("ImageListBill.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBill.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBill.Images.SetKeyName(0, "")
        Me.ImageListBill.Images.SetKeyName(1, "")
        Me.ImageListBill.Images.SetKeyName(2, "")
        Me.ImageListBill.Images.SetKeyName(3, "BESHEX~1.ICO")
        Me.ImageListBill.Images.SetKeyName(4, "FONT02.ICO")
        '
        'tbpReport
        '
        Me.tbpReport.Controls.Add(Me.Panel1)
        Me.tbpReport.Controls.Add(Me.Splitter2)
        Me.tbpReport.Controls.Add(Me.tvwReportGroup)
        Me.tbpReport.Location = New System.Drawing.Point(1, 25)
        Me.tbpReport.Name = "tbpReport"
        Me.tbpReport.Size = New System.Drawing.Size(832, 530)
        Me.tbpReport.TabIndex = 3
        Me.tbpReport.Text = "报表操作权限"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.flxgrdReport)
        Me.Panel1.Controls.Add(Me.chkReportAllViewable)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(176, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(656, 530)
        Me.Panel1.TabIndex = 17
        '
        'flxgrdReport
        '
        Me.flxgrdReport.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flxgrdReport.AllowEditing = True
        Me.flxgrdReport.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.flxgrdReport.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flxgrdReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flxgrdReport.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flxgrdReport.ColumnInfo = resources.GetString("flxgrdReport.ColumnInfo")
        Me.flxgrdReport.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flxgrdReport.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.flxgrdReport.FootStyleInfo = resources.GetString("flxgrdReport.FootStyleInfo")
        Me.flxgrdReport.Location = New System.Drawing.Point(0, 2)
        Me.flxgrdReport.Name = "flxgrdReport"
        Me.flxgrdReport.RowNumberCaption = "序号|"
        Me.flxgrdReport.RowNumberWidth = 75
        Me.flxgrdReport.Size = New System.Drawing.Size(585, 527)
        Me.flxgrdReport.SourceString = ""
        Me.flxgrdReport.StyleInfo = resources.GetString("flxgrdReport.StyleInfo")
        Me.flxgrdReport.TabIndex = 2
        '
        'chkReportAllViewable
        '
        Me.chkReportAllViewable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkReportAllViewable.AutoSize = True
        Me.chkReportAllViewable.Location = New System.Drawing.Point(591, 10)
        Me.chkReportAllViewable.Name = "chkReportAllViewable"
        Me.chkReportAllViewable.Size = New System.Drawing.Size(48, 16)
        Me.chkReportAllViewable.TabIndex = 12
        Me.chkReportAllViewable.Text = "全部"
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(172, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(4, 530)
        Me.Splitter2.TabIndex = 16
        Me.Splitter2.TabStop = False
        '
        'tvwReportGroup
        '
        Me.tvwReportGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwReportGroup.HideSelection = False
        Me.tvwReportGroup.ImageIndex = 0
        Me.tvwReportGroup.ImageList = Me.ImageListReport
        Me.tvwReportGroup.Location = New System.Drawing.Point(0, 0)
        Me.tvwReportGroup.Name = "tvwReportGroup"
        Me.tvwReportGroup.SelectedImageIndex = 0
        Me.tvwReportGroup.Size = New System.Drawing.Size(172, 530)
        Me.tvwReportGroup.TabIndex = 15
        '
        'ImageListReport
        '
        Me.ImageListReport.ImageStream = CType(resources.GetObject("ImageListReport.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListReport.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListReport.Images.SetKeyName(0, "")
        Me.ImageListReport.Images.SetKeyName(1, "")
        Me.ImageListReport.Images.SetKeyName(2, "")
        '
        'tbpCustom
        '
        Me.tbpCustom.Controls.Add(Me.btnCollapseAll)
        Me.tbpCustom.Controls.Add(Me.btnExpandAll)
        Me.tbpCustom.Controls.Add(Me.tvwExtendPower)
        Me.tbpCustom.Controls.Add(Me.btnCopyFunctionID)
        Me.tbpCustom.Controls.Add(Me.btnCustomPowerExport)
        Me.tbpCustom.Controls.Add(Me.btnCustomPowerImport)
        Me.tbpCustom.Location = New System.Drawing.Point(1, 25)
        Me.tbpCustom.Name = "tbpCustom"
        Me.tbpCustom.Size = New System.Drawing.Size(832, 530)
        Me.tbpCustom.TabIndex = 0
        Me.tbpCustom.Text = "其它权限"
        '
        'btnCollapseAll
        '
        Me.btnCollapseAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollapseAll.Location = New System.Drawing.Point(546, 42)
        Me.btnCollapseAll.Name = "btnCollapseAll"
        Me.btnCollapseAll.Size = New System.Drawing.Size(112, 23)
        Me.btnCollapseAll.TabIndex = 2
        Me.btnCollapseAll.Text = "全部折叠(&C)"
        '
        'btnExpandAll
        '
        Me.btnExpandAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpandAll.Location = New System.Drawing.Point(546, 8)
        Me.btnExpandAll.Name = "btnExpandAll"
        Me.btnExpandAll.Size = New System.Drawing.Size(112, 23)
        Me.btnExpandAll.TabIndex = 1
        Me.btnExpandAll.Text = "全部展开(&E)"
        '
        'tvwExtendPower
        '
        Me.tvwExtendPower.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvwExtendPower.CheckBoxes = True
        Me.tvwExtendPower.HideSelection = False
        Me.tvwExtendPower.ImageIndex = 0
        Me.tvwExtendPower.ImageList = Me.ImageListFuntion
        Me.tvwExtendPower.Location = New System.Drawing.Point(2, 2)
        Me.tvwExtendPower.Name = "tvwExtendPower"
        TreeNode3.ImageIndex = 0
        TreeNode3.Name = ""
        TreeNode3.SelectedImageIndex = 0
        TreeNode3.Text = "权限"
        Me.tvwExtendPower.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode3})
        Me.tvwExtendPower.SelectedImageIndex = 0
        Me.tvwExtendPower.Size = New System.Drawing.Size(538, 527)
        Me.tvwExtendPower.TabIndex = 0
        '
        'ImageListFuntion
        '
        Me.ImageListFuntion.ImageStream = CType(resources.GetObject("ImageListFuntion.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListFuntion.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListFuntion.Images.SetKeyName(0, "")
        Me.ImageListFuntion.Images.SetKeyName(1, "")
        Me.ImageListFuntion.Images.SetKeyName(2, "")
        Me.ImageListFuntion.Images.SetKeyName(3, "")
        Me.ImageListFuntion.Images.SetKeyName(4, "")
        Me.ImageListFuntion.Images.SetKeyName(5, "")
        '
        'btnCopyFunctionID
        '
        Me.btnCopyFunctionID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyFunctionID.Location = New System.Drawing.Point(546, 86)
        Me.btnCopyFunctionID.Name = "btnCopyFunctionID"
        Me.btnCopyFunctionID.Size = New System.Drawing.Size(112, 23)
        Me.btnCopyFunctionID.TabIndex = 3
        Me.btnCopyFunctionID.Text = "复制权限代码"
        '
        'btnCustomPowerExport
        '
        Me.btnCustomPowerExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCustomPowerExport.Location = New System.Drawing.Point(546, 158)
        Me.btnCustomPowerExport.Name = "btnCustomPowerExport"
        Me.btnCustomPowerExport.Size = New System.Drawing.Size(112, 23)
        Me.btnCustomPowerExport.TabIndex = 5
        Me.btnCustomPowerExport.Text = "导出权限描述"
        '
        'btnCustomPowerImport
        '
        Me.btnCustomPowerImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCustomPowerImport.Location = New System.Drawing.Point(546, 124)
        Me.btnCustomPowerImport.Name = "btnCustomPowerImport"
        Me.btnCustomPowerImport.Size = New System.Drawing.Size(112, 23)
        Me.btnCustomPowerImport.TabIndex = 4
        Me.btnCustomPowerImport.Text = "导入权限描述"
        '
        'ImageListBasicNode
        '
        Me.ImageListBasicNode.ImageStream = CType(resources.GetObject("ImageListBasicNode.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBasicNode.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBasicNode.Images.SetKeyName(0, "")
        Me.ImageListBasicNode.Images.SetKeyName(1, "")
        Me.ImageListBasicNode.Images.SetKeyName(2, "")
        Me.ImageListBasicNode.Images.SetKeyName(3, "")
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(845, 26)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(66, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(845, 77)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "放弃(&C)"
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.mniAddGroupNode, Me.mniAddFunction, Me.mniModiNode, Me.mniDeleteNode, Me.mniExpand, Me.mniCollapse, Me.mniCopyFunctionID})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdFunctionMgr
        '
        'cmdFunctionMgr
        '
        Me.cmdFunctionMgr.Name = "cmdFunctionMgr"
        Me.cmdFunctionMgr.Text = "管理(&G)..."
        '
        'mniAddGroupNode
        '
        Me.mniAddGroupNode.Command = Me.cmdAddGroupNode
        Me.mniAddGroupNode.SortOrder = 1
        '
        'cmdAddGroupNode
        '
        Me.cmdAddGroupNode.ImageIndex = 1
        Me.cmdAddGroupNode.Name = "cmdAddGroupNode"
        Me.cmdAddGroupNode.Text = "添加类别(&N)..."
        '
        'mniAddFunction
        '
        Me.mniAddFunction.Command = Me.cmdAddFunction
        Me.mniAddFunction.SortOrder = 2
        '
        'cmdAddFunction
        '
        Me.cmdAddFunction.ImageIndex = 2
        Me.cmdAddFunction.Name = "cmdAddFunction"
        Me.cmdAddFunction.Text = "添加权限(&P)..."
        '
        'mniModiNode
        '
        Me.mniModiNode.Command = Me.cmdModiNode
        Me.mniModiNode.SortOrder = 3
        '
        'cmdModiNode
        '
        Me.cmdModiNode.ImageIndex = 3
        Me.cmdModiNode.Name = "cmdModiNode"
        Me.cmdModiNode.Text = "修改(&M)"
        '
        'mniDeleteNode
        '
        Me.mniDeleteNode.Command = Me.cmdDeleteNode
        Me.mniDeleteNode.Delimiter = True
        Me.mniDeleteNode.SortOrder = 4
        '
        'cmdDeleteNode
        '
        Me.cmdDeleteNode.ImageIndex = 4
        Me.cmdDeleteNode.Name = "cmdDeleteNode"
        Me.cmdDeleteNode.Text = "删除(&D)"
        '
        'mniExpand
        '
        Me.mniExpand.Command = Me.cmdExpand
        Me.mniExpand.Delimiter = True
        Me.mniExpand.SortOrder = 5
        '
        'cmdExpand
        '
        Me.cmdExpand.Name = "cmdExpand"
        Me.cmdExpand.Text = "转开(&E)"
        '
        'mniCollapse
        '
        Me.mniCollapse.Command = Me.cmdCollapse
        Me.mniCollapse.SortOrder = 6
        '
        'cmdCollapse
        '
        Me.cmdCollapse.Name = "cmdCollapse"
        Me.cmdCollapse.Text = "折叠(&C)"
        '
        'mniCopyFunctionID
        '
        Me.mniCopyFunctionID.Command = Me.cmdCopyFunctionID
        Me.mniCopyFunctionID.Delimiter = True
        Me.mniCopyFunctionID.SortOrder = 7
        '
        'cmdCopyFunctionID
        '
        Me.cmdCopyFunctionID.Name = "cmdCopyFunctionID"
        Me.cmdCopyFunctionID.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.cmdCopyFunctionID.Text = "复制权限代码"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddGroupNode)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddFunction)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteNode)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExpand)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCollapse)
        Me.C1CommandHolder1.Commands.Add(Me.cmdModiNode)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCopyFunctionID)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFunctionMgr)
        Me.C1CommandHolder1.ImageList = Me.ImageListFuntion
        Me.C1CommandHolder1.Owner = Me
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(845, 149)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(66, 23)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'FrmFunctionSet
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(916, 563)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmFunctionSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "授权-用户[]"
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tbpBase.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.tbpBill.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tbpReport.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tbpCustom.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
