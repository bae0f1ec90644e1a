<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFunction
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFunction))
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdAddFolder = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdAddChildFolder = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdAddFunc = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDelete = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSortChild = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSortRoot = New C1.Win.C1Command.C1Command()
        Me.cmdAddMenu = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSave = New C1.Win.C1Command.C1Command()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.ContextMenuUnit = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRemoveDoc = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSortUnitDoc = New C1.Win.C1Command.C1Command()
        Me.cmdExport = New C1.Win.C1Command.C1Command()
        Me.cmdImport = New C1.Win.C1Command.C1Command()
        Me.cmdExportAndImport = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvwFunction = New System.Windows.Forms.TreeView()
        Me.splDocs = New System.Windows.Forms.SplitContainer()
        Me.btnRemoveDoc = New System.Windows.Forms.Button()
        Me.btnAddDoc = New System.Windows.Forms.Button()
        Me.lblDocs = New System.Windows.Forms.Label()
        Me.tvwUnit = New System.Windows.Forms.TreeView()
        Me.imgAppData = New System.Windows.Forms.ImageList(Me.components)
        Me.lblAppData = New System.Windows.Forms.Label()
        Me.tvwAppData = New System.Windows.Forms.TreeView()
        Me.pnlDocInfo = New System.Windows.Forms.Panel()
        Me.cmbShareLevel = New Easy.Win.Input.ComboBox()
        Me.chkDelable = New System.Windows.Forms.CheckBox()
        Me.chkEditable = New System.Windows.Forms.CheckBox()
        Me.chkAddable = New System.Windows.Forms.CheckBox()
        Me.chkInitOpen = New System.Windows.Forms.CheckBox()
        Me.chkMustProc = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.numMaxDocs = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numProcLimitDays = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbMustHaveDoc = New Easy.Win.Input.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDataID = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkCloseDocPack = New System.Windows.Forms.CheckBox()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.splDocs.Panel1.SuspendLayout()
        Me.splDocs.Panel2.SuspendLayout()
        Me.splDocs.SuspendLayout()
        Me.pnlDocInfo.SuspendLayout()
        CType(Me.numMaxDocs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numProcLimitDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(851, 32)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Image Or C1.Win.C1Command.ButtonLookFlags.Text), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink2, Me.C1CommandLink6, Me.C1CommandLink13, Me.C1CommandLink18, Me.C1CommandLink14})
        Me.C1ToolBar1.Location = New System.Drawing.Point(3, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(362, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddFolder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddChildFolder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddFunc)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSortChild)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSortRoot)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.ContextMenuUnit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSortUnitDoc)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRemoveDoc)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExportAndImport)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink7, Me.C1CommandLink8, Me.C1CommandLink9, Me.C1CommandLink10, Me.C1CommandLink11})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdAddFolder
        '
        'cmdAddFolder
        '
        Me.cmdAddFolder.ImageIndex = 0
        Me.cmdAddFolder.Name = "cmdAddFolder"
        Me.cmdAddFolder.Text = "增加业务组织"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdAddChildFolder
        Me.C1CommandLink7.SortOrder = 1
        '
        'cmdAddChildFolder
        '
        Me.cmdAddChildFolder.Name = "cmdAddChildFolder"
        Me.cmdAddChildFolder.Text = "增加子业务组织"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdAddFunc
        Me.C1CommandLink8.SortOrder = 2
        '
        'cmdAddFunc
        '
        Me.cmdAddFunc.ImageIndex = 1
        Me.cmdAddFunc.Name = "cmdAddFunc"
        Me.cmdAddFunc.Text = "增加业务单元"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdDelete
        Me.C1CommandLink9.Delimiter = True
        Me.C1CommandLink9.SortOrder = 3
        '
        'cmdDelete
        '
        Me.cmdDelete.ImageIndex = 4
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Text = "删除(&D)"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdSortChild
        Me.C1CommandLink10.Delimiter = True
        Me.C1CommandLink10.SortOrder = 4
        '
        'cmdSortChild
        '
        Me.cmdSortChild.Name = "cmdSortChild"
        Me.cmdSortChild.Text = "子节点排序"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdSortRoot
        Me.C1CommandLink11.SortOrder = 5
        '
        'cmdSortRoot
        '
        Me.cmdSortRoot.Name = "cmdSortRoot"
        Me.cmdSortRoot.Text = "顶层排序"
        '
        'cmdAddMenu
        '
        Me.cmdAddMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5})
        Me.cmdAddMenu.HideNonRecentLinks = False
        Me.cmdAddMenu.ImageIndex = 2
        Me.cmdAddMenu.Name = "cmdAddMenu"
        Me.cmdAddMenu.ShowToolTips = True
        Me.cmdAddMenu.Text = "增加"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdAddFolder
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdAddChildFolder
        Me.C1CommandLink4.SortOrder = 1
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdAddFunc
        Me.C1CommandLink5.SortOrder = 2
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.ImageIndex = 6
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "保存(&S)"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 5
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "退出(&C)"
        '
        'ContextMenuUnit
        '
        Me.ContextMenuUnit.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink15, Me.C1CommandLink12})
        Me.ContextMenuUnit.Name = "ContextMenuUnit"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdRemoveDoc
        '
        'cmdRemoveDoc
        '
        Me.cmdRemoveDoc.Name = "cmdRemoveDoc"
        Me.cmdRemoveDoc.Text = "移除"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdSortUnitDoc
        Me.C1CommandLink12.SortOrder = 1
        '
        'cmdSortUnitDoc
        '
        Me.cmdSortUnitDoc.Name = "cmdSortUnitDoc"
        Me.cmdSortUnitDoc.Text = "排序"
        '
        'cmdExport
        '
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "导出(&E)"
        '
        'cmdImport
        '
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Text = "导入 (&I)"
        '
        'cmdExportAndImport
        '
        Me.cmdExportAndImport.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink17, Me.C1CommandLink16})
        Me.cmdExportAndImport.HideNonRecentLinks = False
        Me.cmdExportAndImport.ImageIndex = 7
        Me.cmdExportAndImport.Name = "cmdExportAndImport"
        Me.cmdExportAndImport.ShowToolTips = True
        Me.cmdExportAndImport.Text = "导入与导出"
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdImport
        Me.C1CommandLink17.Text = "导入 "
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdExport
        Me.C1CommandLink16.SortOrder = 1
        Me.C1CommandLink16.Text = "导出"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "CLSDFOLD.ICO")
        Me.ImageList1.Images.SetKeyName(1, "NOTE12.ICO")
        Me.ImageList1.Images.SetKeyName(2, "22.ICO")
        Me.ImageList1.Images.SetKeyName(3, "12.ICO")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "export.ico")
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdAddMenu
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdDelete
        Me.C1CommandLink6.SortOrder = 1
        Me.C1CommandLink6.Text = "删除"
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdSave
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 2
        Me.C1CommandLink13.Text = "保存"
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdExportAndImport
        Me.C1CommandLink18.SortOrder = 3
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdClose
        Me.C1CommandLink14.Delimiter = True
        Me.C1CommandLink14.SortOrder = 4
        Me.C1CommandLink14.Text = "退出"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 32)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwFunction)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.splDocs)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlDocInfo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtDataID)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Size = New System.Drawing.Size(851, 500)
        Me.SplitContainer1.SplitterDistance = 258
        Me.SplitContainer1.TabIndex = 1
        '
        'tvwFunction
        '
        Me.tvwFunction.AllowDrop = True
        Me.tvwFunction.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwFunction.HideSelection = False
        Me.tvwFunction.ImageIndex = 0
        Me.tvwFunction.ImageList = Me.ImageList1
        Me.tvwFunction.LabelEdit = True
        Me.tvwFunction.Location = New System.Drawing.Point(3, 6)
        Me.tvwFunction.Name = "tvwFunction"
        Me.tvwFunction.SelectedImageIndex = 0
        Me.tvwFunction.Size = New System.Drawing.Size(252, 491)
        Me.tvwFunction.TabIndex = 0
        '
        'splDocs
        '
        Me.splDocs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splDocs.Location = New System.Drawing.Point(3, 33)
        Me.splDocs.Name = "splDocs"
        '
        'splDocs.Panel1
        '
        Me.splDocs.Panel1.Controls.Add(Me.btnRemoveDoc)
        Me.splDocs.Panel1.Controls.Add(Me.btnAddDoc)
        Me.splDocs.Panel1.Controls.Add(Me.lblDocs)
        Me.splDocs.Panel1.Controls.Add(Me.tvwUnit)
        '
        'splDocs.Panel2
        '
        Me.splDocs.Panel2.Controls.Add(Me.lblAppData)
        Me.splDocs.Panel2.Controls.Add(Me.tvwAppData)
        Me.splDocs.Size = New System.Drawing.Size(587, 385)
        Me.splDocs.SplitterDistance = 294
        Me.splDocs.TabIndex = 10
        '
        'btnRemoveDoc
        '
        Me.btnRemoveDoc.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRemoveDoc.Location = New System.Drawing.Point(259, 150)
        Me.btnRemoveDoc.Name = "btnRemoveDoc"
        Me.btnRemoveDoc.Size = New System.Drawing.Size(32, 23)
        Me.btnRemoveDoc.TabIndex = 2
        Me.btnRemoveDoc.Text = "->"
        Me.btnRemoveDoc.UseVisualStyleBackColor = True
        '
        'btnAddDoc
        '
        Me.btnAddDoc.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnAddDoc.Location = New System.Drawing.Point(260, 121)
        Me.btnAddDoc.Name = "btnAddDoc"
        Me.btnAddDoc.Size = New System.Drawing.Size(32, 23)
        Me.btnAddDoc.TabIndex = 2
        Me.btnAddDoc.Text = "<-"
        Me.btnAddDoc.UseVisualStyleBackColor = True
        '
        'lblDocs
        '
        Me.lblDocs.AutoSize = True
        Me.lblDocs.Location = New System.Drawing.Point(4, 4)
        Me.lblDocs.Name = "lblDocs"
        Me.lblDocs.Size = New System.Drawing.Size(65, 12)
        Me.lblDocs.TabIndex = 1
        Me.lblDocs.Text = "业务单元："
        '
        'tvwUnit
        '
        Me.tvwUnit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwUnit.HideSelection = False
        Me.tvwUnit.ImageIndex = 0
        Me.tvwUnit.ImageList = Me.imgAppData
        Me.tvwUnit.Location = New System.Drawing.Point(0, 24)
        Me.tvwUnit.Name = "tvwUnit"
        Me.tvwUnit.SelectedImageIndex = 0
        Me.tvwUnit.Size = New System.Drawing.Size(253, 358)
        Me.tvwUnit.TabIndex = 0
        '
        'imgAppData
        '
        Me.imgAppData.ImageStream = CType(resources.GetObject("imgAppData.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgAppData.TransparentColor = System.Drawing.Color.Transparent
        Me.imgAppData.Images.SetKeyName(0, "folder")
        Me.imgAppData.Images.SetKeyName(1, "NOTE12.ICO")
        Me.imgAppData.Images.SetKeyName(2, "form")
        Me.imgAppData.Images.SetKeyName(3, "word")
        Me.imgAppData.Images.SetKeyName(4, "report")
        Me.imgAppData.Images.SetKeyName(5, "staticpage")
        Me.imgAppData.Images.SetKeyName(6, "basic")
        Me.imgAppData.Images.SetKeyName(7, "excel")
        '
        'lblAppData
        '
        Me.lblAppData.AutoSize = True
        Me.lblAppData.Location = New System.Drawing.Point(3, 3)
        Me.lblAppData.Name = "lblAppData"
        Me.lblAppData.Size = New System.Drawing.Size(89, 12)
        Me.lblAppData.TabIndex = 1
        Me.lblAppData.Text = "业务信息组织："
        '
        'tvwAppData
        '
        Me.tvwAppData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwAppData.HideSelection = False
        Me.tvwAppData.ImageIndex = 0
        Me.tvwAppData.ImageList = Me.imgAppData
        Me.tvwAppData.Location = New System.Drawing.Point(3, 24)
        Me.tvwAppData.Name = "tvwAppData"
        Me.tvwAppData.SelectedImageIndex = 0
        Me.tvwAppData.Size = New System.Drawing.Size(285, 358)
        Me.tvwAppData.TabIndex = 0
        '
        'pnlDocInfo
        '
        Me.pnlDocInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDocInfo.Controls.Add(Me.chkCloseDocPack)
        Me.pnlDocInfo.Controls.Add(Me.cmbShareLevel)
        Me.pnlDocInfo.Controls.Add(Me.chkDelable)
        Me.pnlDocInfo.Controls.Add(Me.chkEditable)
        Me.pnlDocInfo.Controls.Add(Me.chkAddable)
        Me.pnlDocInfo.Controls.Add(Me.chkInitOpen)
        Me.pnlDocInfo.Controls.Add(Me.chkMustProc)
        Me.pnlDocInfo.Controls.Add(Me.Label7)
        Me.pnlDocInfo.Controls.Add(Me.numMaxDocs)
        Me.pnlDocInfo.Controls.Add(Me.Label4)
        Me.pnlDocInfo.Controls.Add(Me.numProcLimitDays)
        Me.pnlDocInfo.Controls.Add(Me.Label8)
        Me.pnlDocInfo.Controls.Add(Me.Label6)
        Me.pnlDocInfo.Controls.Add(Me.cmbMustHaveDoc)
        Me.pnlDocInfo.Controls.Add(Me.Label5)
        Me.pnlDocInfo.Location = New System.Drawing.Point(3, 422)
        Me.pnlDocInfo.Name = "pnlDocInfo"
        Me.pnlDocInfo.Size = New System.Drawing.Size(586, 75)
        Me.pnlDocInfo.TabIndex = 20
        '
        'cmbShareLevel
        '
        Me.cmbShareLevel.Connection = Nothing
        Me.cmbShareLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShareLevel.FormattingEnabled = True
        Me.cmbShareLevel.Location = New System.Drawing.Point(470, 0)
        Me.cmbShareLevel.Name = "cmbShareLevel"
        Me.cmbShareLevel.Size = New System.Drawing.Size(113, 20)
        Me.cmbShareLevel.SourceString = Nothing
        Me.cmbShareLevel.TabIndex = 31
        '
        'chkDelable
        '
        Me.chkDelable.AutoSize = True
        Me.chkDelable.Location = New System.Drawing.Point(470, 41)
        Me.chkDelable.Name = "chkDelable"
        Me.chkDelable.Size = New System.Drawing.Size(48, 16)
        Me.chkDelable.TabIndex = 23
        Me.chkDelable.Text = "删除"
        Me.chkDelable.UseVisualStyleBackColor = True
        '
        'chkEditable
        '
        Me.chkEditable.AutoSize = True
        Me.chkEditable.Location = New System.Drawing.Point(470, 24)
        Me.chkEditable.Name = "chkEditable"
        Me.chkEditable.Size = New System.Drawing.Size(48, 16)
        Me.chkEditable.TabIndex = 22
        Me.chkEditable.Text = "修改"
        Me.chkEditable.UseVisualStyleBackColor = True
        '
        'chkAddable
        '
        Me.chkAddable.AutoSize = True
        Me.chkAddable.Location = New System.Drawing.Point(470, 59)
        Me.chkAddable.Name = "chkAddable"
        Me.chkAddable.Size = New System.Drawing.Size(48, 16)
        Me.chkAddable.TabIndex = 21
        Me.chkAddable.Text = "新增"
        Me.chkAddable.UseVisualStyleBackColor = True
        '
        'chkInitOpen
        '
        Me.chkInitOpen.AutoSize = True
        Me.chkInitOpen.Location = New System.Drawing.Point(223, 23)
        Me.chkInitOpen.Name = "chkInitOpen"
        Me.chkInitOpen.Size = New System.Drawing.Size(96, 16)
        Me.chkInitOpen.TabIndex = 20
        Me.chkInitOpen.Text = "初始打开处理"
        Me.chkInitOpen.UseVisualStyleBackColor = True
        '
        'chkMustProc
        '
        Me.chkMustProc.AutoSize = True
        Me.chkMustProc.Location = New System.Drawing.Point(1, 2)
        Me.chkMustProc.Name = "chkMustProc"
        Me.chkMustProc.Size = New System.Drawing.Size(72, 16)
        Me.chkMustProc.TabIndex = 11
        Me.chkMustProc.Text = "必须处理"
        Me.chkMustProc.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(92, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(125, 12)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "下面文书必须有内容："
        '
        'numMaxDocs
        '
        Me.numMaxDocs.Location = New System.Drawing.Point(109, 22)
        Me.numMaxDocs.Name = "numMaxDocs"
        Me.numMaxDocs.Size = New System.Drawing.Size(51, 21)
        Me.numMaxDocs.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(2, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "最大公文篇数："
        '
        'numProcLimitDays
        '
        Me.numProcLimitDays.Location = New System.Drawing.Point(109, 49)
        Me.numProcLimitDays.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numProcLimitDays.Name = "numProcLimitDays"
        Me.numProcLimitDays.Size = New System.Drawing.Size(51, 21)
        Me.numProcLimitDays.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(375, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 12)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "公文共享级别："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(166, 51)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "天"
        '
        'cmbMustHaveDoc
        '
        Me.cmbMustHaveDoc.Connection = Nothing
        Me.cmbMustHaveDoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMustHaveDoc.FormattingEnabled = True
        Me.cmbMustHaveDoc.Location = New System.Drawing.Point(223, 0)
        Me.cmbMustHaveDoc.Name = "cmbMustHaveDoc"
        Me.cmbMustHaveDoc.Size = New System.Drawing.Size(121, 20)
        Me.cmbMustHaveDoc.SourceString = Nothing
        Me.cmbMustHaveDoc.TabIndex = 18
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 51)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 12)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "处理期限最多："
        '
        'txtDataID
        '
        Me.txtDataID.Location = New System.Drawing.Point(107, 6)
        Me.txtDataID.Name = "txtDataID"
        Me.txtDataID.ReadOnly = True
        Me.txtDataID.Size = New System.Drawing.Size(365, 21)
        Me.txtDataID.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "业务组织ID："
        '
        'chkCloseDocPack
        '
        Me.chkCloseDocPack.AutoSize = True
        Me.chkCloseDocPack.Location = New System.Drawing.Point(223, 45)
        Me.chkCloseDocPack.Name = "chkCloseDocPack"
        Me.chkCloseDocPack.Size = New System.Drawing.Size(108, 16)
        Me.chkCloseDocPack.TabIndex = 32
        Me.chkCloseDocPack.Text = "关闭时关闭卷宗"
        Me.chkCloseDocPack.UseVisualStyleBackColor = True
        '
        'frmFunction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(851, 532)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Name = "frmFunction"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "功能环节管理"
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.splDocs.Panel1.ResumeLayout(False)
        Me.splDocs.Panel1.PerformLayout()
        Me.splDocs.Panel2.ResumeLayout(False)
        Me.splDocs.Panel2.PerformLayout()
        Me.splDocs.ResumeLayout(False)
        Me.pnlDocInfo.ResumeLayout(False)
        Me.pnlDocInfo.PerformLayout()
        CType(Me.numMaxDocs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numProcLimitDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvwFunction As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddFolder As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddChildFolder As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddFunc As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSortChild As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSortRoot As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAddMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents splDocs As System.Windows.Forms.SplitContainer
    Friend WithEvents txtDataID As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDocs As System.Windows.Forms.Label
    Friend WithEvents tvwUnit As System.Windows.Forms.TreeView
    Friend WithEvents lblAppData As System.Windows.Forms.Label
    Friend WithEvents tvwAppData As System.Windows.Forms.TreeView
    Friend WithEvents cmbMustHaveDoc As Easy.Win.Input.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents numProcLimitDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numMaxDocs As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMustProc As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDocInfo As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveDoc As System.Windows.Forms.Button
    Friend WithEvents btnAddDoc As System.Windows.Forms.Button
    Friend WithEvents imgAppData As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuUnit As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRemoveDoc As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSortUnitDoc As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImport As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExportAndImport As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents chkInitOpen As System.Windows.Forms.CheckBox
    Friend WithEvents chkDelable As System.Windows.Forms.CheckBox
    Friend WithEvents chkEditable As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddable As System.Windows.Forms.CheckBox
    Friend WithEvents cmbShareLevel As Easy.Win.Input.ComboBox
    Friend WithEvents chkCloseDocPack As System.Windows.Forms.CheckBox
End Class
