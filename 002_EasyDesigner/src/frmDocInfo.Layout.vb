Partial Public Class frmDocInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDocInfo))
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddFolder = New C1.Win.C1Command.C1Command
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddChildFolder = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddDoc = New C1.Win.C1Command.C1Command
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelete = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSortChild = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSortRoot = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdAddMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.cmdExportAndImportMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.cmdImport = New C1.Win.C1Command.C1Command
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.tvwDocInfo = New System.Windows.Forms.TreeView
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.grpExamineStep = New System.Windows.Forms.GroupBox
        Me.SplitContainerStep = New System.Windows.Forms.SplitContainer
        Me.cmbFinalCheckerIDInto = New Easy.Win.Input.EasyComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbFinalCheckDateInto = New Easy.Win.Input.EasyComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.cmbFinalCheckerInto = New Easy.Win.Input.EasyComboBox
        Me.lblFinalStateInto = New System.Windows.Forms.Label
        Me.cmbFinalStateInto = New Easy.Win.Input.EasyComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tvwStep = New System.Windows.Forms.TreeView
        Me.btnAddStep = New System.Windows.Forms.Button
        Me.chkFinalIntoDoc = New System.Windows.Forms.CheckBox
        Me.btnRemoveStep = New System.Windows.Forms.Button
        Me.chkOptional = New System.Windows.Forms.CheckBox
        Me.btnSetMustProcCondition = New System.Windows.Forms.Button
        Me.lblMustProcConditionDesc = New System.Windows.Forms.Label
        Me.chkDirectlyLeader = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkMultiIntoSameField = New System.Windows.Forms.CheckBox
        Me.cmbCheckerIDInto = New Easy.Win.Input.EasyComboBox
        Me.tvwOperator = New System.Windows.Forms.TreeView
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnOperator = New System.Windows.Forms.Button
        Me.cmbCheckdateInto = New Easy.Win.Input.EasyComboBox
        Me.chkCheckIntoDoc = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkMustProc = New System.Windows.Forms.CheckBox
        Me.cmbCheckCommentInto = New Easy.Win.Input.EasyComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbCheckStateInto = New Easy.Win.Input.EasyComboBox
        Me.cmbCheckerInto = New Easy.Win.Input.EasyComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.pnlDocFilter = New System.Windows.Forms.Panel
        Me.cmbFilterFieldName = New Easy.Win.Input.EasyComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtAttachFilter = New System.Windows.Forms.TextBox
        Me.cmbFilterFieldType = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmbBasic = New Easy.Win.Input.EasyComboBox
        Me.cmbDocType = New Easy.Win.Input.ComboBox
        Me.btnSetDocModel = New System.Windows.Forms.Button
        Me.txtDocInfoID = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbReport = New Easy.Win.Input.EasyComboBox
        Me.rdoSrcType = New Easy.Win.Input.EasyRadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbBillTemplate = New Easy.Win.Input.EasyComboBox
        Me.cmbQuery = New Easy.Win.Input.EasyComboBox
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.grpExamineStep.SuspendLayout()
        Me.SplitContainerStep.Panel1.SuspendLayout()
        Me.SplitContainerStep.Panel2.SuspendLayout()
        Me.SplitContainerStep.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlDocFilter.SuspendLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.cmdAddFolder.Text = "增加目录"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdAddChildFolder
        Me.C1CommandLink7.SortOrder = 1
        '
        'cmdAddChildFolder
        '
        Me.cmdAddChildFolder.Name = "cmdAddChildFolder"
        Me.cmdAddChildFolder.Text = "增加子目录"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdAddDoc
        Me.C1CommandLink8.SortOrder = 2
        '
        'cmdAddDoc
        '
        Me.cmdAddDoc.ImageIndex = 1
        Me.cmdAddDoc.Name = "cmdAddDoc"
        Me.cmdAddDoc.Text = "增加公文"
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
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddFolder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddChildFolder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddDoc)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSortChild)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSortRoot)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExportAndImportMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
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
        Me.C1CommandLink5.Command = Me.cmdAddDoc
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
        'cmdExportAndImportMenu
        '
        Me.cmdExportAndImportMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink15, Me.C1CommandLink16})
        Me.cmdExportAndImportMenu.HideNonRecentLinks = False
        Me.cmdExportAndImportMenu.ImageIndex = 10
        Me.cmdExportAndImportMenu.Name = "cmdExportAndImportMenu"
        Me.cmdExportAndImportMenu.ShowToolTips = True
        Me.cmdExportAndImportMenu.Text = "导入与导出"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdImport
        '
        'cmdImport
        '
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Text = "导入"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdExport
        Me.C1CommandLink16.SortOrder = 1
        '
        'cmdExport
        '
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "导出"
        '
        'cmdHelp
        '
        Me.cmdHelp.Icon = CType(resources.GetObject("cmdHelp.Icon"), System.Drawing.Icon)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Text = "帮助"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "folder")
        Me.ImageList1.Images.SetKeyName(1, "NOTE12.ICO")
        Me.ImageList1.Images.SetKeyName(2, "22.ICO")
        Me.ImageList1.Images.SetKeyName(3, "12.ICO")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "form")
        Me.ImageList1.Images.SetKeyName(8, "word")
        Me.ImageList1.Images.SetKeyName(9, "report")
        Me.ImageList1.Images.SetKeyName(10, "export.ico")
        Me.ImageList1.Images.SetKeyName(11, "basic")
        Me.ImageList1.Images.SetKeyName(12, "staticpage")
        Me.ImageList1.Images.SetKeyName(13, "excel")
        Me.ImageList1.Images.SetKeyName(14, "excelexport")
        Me.ImageList1.Images.SetKeyName(15, "wordexport")
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink2, Me.C1CommandLink6, Me.C1CommandLink13, Me.C1CommandLink12, Me.C1CommandLink17, Me.C1CommandLink14})
        Me.C1ToolBar1.Location = New System.Drawing.Point(3, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(421, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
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
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdExportAndImportMenu
        Me.C1CommandLink12.SortOrder = 3
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdHelp
        Me.C1CommandLink17.SortOrder = 4
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdClose
        Me.C1CommandLink14.Delimiter = True
        Me.C1CommandLink14.SortOrder = 5
        Me.C1CommandLink14.Text = "退出"
        '
        'tvwDocInfo
        '
        Me.tvwDocInfo.AllowDrop = True
        Me.tvwDocInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwDocInfo.FullRowSelect = True
        Me.tvwDocInfo.HideSelection = False
        Me.tvwDocInfo.ImageIndex = 0
        Me.tvwDocInfo.ImageList = Me.ImageList1
        Me.tvwDocInfo.LabelEdit = True
        Me.tvwDocInfo.Location = New System.Drawing.Point(3, 36)
        Me.tvwDocInfo.Name = "tvwDocInfo"
        Me.tvwDocInfo.SelectedImageIndex = 0
        Me.tvwDocInfo.Size = New System.Drawing.Size(323, 567)
        Me.tvwDocInfo.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwDocInfo)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grpExamineStep)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(991, 606)
        Me.SplitContainer1.SplitterDistance = 329
        Me.SplitContainer1.TabIndex = 2
        '
        'grpExamineStep
        '
        Me.grpExamineStep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpExamineStep.Controls.Add(Me.SplitContainerStep)
        Me.grpExamineStep.Enabled = False
        Me.grpExamineStep.Location = New System.Drawing.Point(3, 179)
        Me.grpExamineStep.Name = "grpExamineStep"
        Me.grpExamineStep.Size = New System.Drawing.Size(652, 427)
        Me.grpExamineStep.TabIndex = 2
        Me.grpExamineStep.TabStop = False
        Me.grpExamineStep.Text = "审批流程"
        '
        'SplitContainerStep
        '
        Me.SplitContainerStep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerStep.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainerStep.Name = "SplitContainerStep"
        '
        'SplitContainerStep.Panel1
        '
        Me.SplitContainerStep.Panel1.Controls.Add(Me.cmbFinalCheckerIDInto)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.Label13)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.cmbFinalCheckDateInto)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.Label15)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.cmbFinalCheckerInto)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.lblFinalStateInto)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.cmbFinalStateInto)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.tvwStep)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.btnAddStep)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.chkFinalIntoDoc)
        Me.SplitContainerStep.Panel1.Controls.Add(Me.btnRemoveStep)
        '
        'SplitContainerStep.Panel2
        '
        Me.SplitContainerStep.Panel2.Controls.Add(Me.chkOptional)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.btnSetMustProcCondition)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.lblMustProcConditionDesc)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.chkDirectlyLeader)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.Label4)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.chkMultiIntoSameField)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.cmbCheckerIDInto)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.tvwOperator)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.Label8)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.btnOperator)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.cmbCheckdateInto)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.chkCheckIntoDoc)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.Label7)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.chkMustProc)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.cmbCheckCommentInto)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.Label9)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.Label6)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.cmbCheckStateInto)
        Me.SplitContainerStep.Panel2.Controls.Add(Me.cmbCheckerInto)
        Me.SplitContainerStep.Size = New System.Drawing.Size(646, 407)
        Me.SplitContainerStep.SplitterDistance = 248
        Me.SplitContainerStep.TabIndex = 9
        '
        'cmbFinalCheckerIDInto
        '
        Me.cmbFinalCheckerIDInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFinalCheckerIDInto.ColumnInfo = resources.GetString("cmbFinalCheckerIDInto.ColumnInfo")
        Me.cmbFinalCheckerIDInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbFinalCheckerIDInto.DB_AutoPostBack = False
        Me.cmbFinalCheckerIDInto.Format = "FFieldName+ +FCaption"
        Me.cmbFinalCheckerIDInto.LabelText = "Label"
        Me.cmbFinalCheckerIDInto.Location = New System.Drawing.Point(73, 383)
        Me.cmbFinalCheckerIDInto.Name = "cmbFinalCheckerIDInto"
        Me.cmbFinalCheckerIDInto.OriginalValue = Nothing
        Me.cmbFinalCheckerIDInto.Size = New System.Drawing.Size(172, 21)
        Me.cmbFinalCheckerIDInto.TabIndex = 18
        Me.cmbFinalCheckerIDInto.TextField = "FFieldName"
        Me.cmbFinalCheckerIDInto.ValidationMessage = "无效的字段属性！"
        Me.cmbFinalCheckerIDInto.ValueField = "FFieldName"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 386)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 12)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "终审人ID："
        '
        'cmbFinalCheckDateInto
        '
        Me.cmbFinalCheckDateInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFinalCheckDateInto.ColumnInfo = resources.GetString("cmbFinalCheckDateInto.ColumnInfo")
        Me.cmbFinalCheckDateInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbFinalCheckDateInto.DB_AutoPostBack = False
        Me.cmbFinalCheckDateInto.Format = "FFieldName+ +FCaption"
        Me.cmbFinalCheckDateInto.LabelText = "Label"
        Me.cmbFinalCheckDateInto.Location = New System.Drawing.Point(73, 360)
        Me.cmbFinalCheckDateInto.Name = "cmbFinalCheckDateInto"
        Me.cmbFinalCheckDateInto.OriginalValue = Nothing
        Me.cmbFinalCheckDateInto.Size = New System.Drawing.Size(172, 21)
        Me.cmbFinalCheckDateInto.TabIndex = 19
        Me.cmbFinalCheckDateInto.TextField = "FFieldName"
        Me.cmbFinalCheckDateInto.ValidationMessage = "无效的字段属性！"
        Me.cmbFinalCheckDateInto.ValueField = "FFieldName"
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 363)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 12)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "终审时间："
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 337)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 12)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "终审人："
        '
        'cmbFinalCheckerInto
        '
        Me.cmbFinalCheckerInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFinalCheckerInto.ColumnInfo = resources.GetString("cmbFinalCheckerInto.ColumnInfo")
        Me.cmbFinalCheckerInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbFinalCheckerInto.DB_AutoPostBack = False
        Me.cmbFinalCheckerInto.Format = "FFieldName+ +FCaption"
        Me.cmbFinalCheckerInto.LabelText = "Label"
        Me.cmbFinalCheckerInto.Location = New System.Drawing.Point(73, 334)
        Me.cmbFinalCheckerInto.Name = "cmbFinalCheckerInto"
        Me.cmbFinalCheckerInto.OriginalValue = Nothing
        Me.cmbFinalCheckerInto.Size = New System.Drawing.Size(172, 21)
        Me.cmbFinalCheckerInto.TabIndex = 17
        Me.cmbFinalCheckerInto.TextField = "FFieldName"
        Me.cmbFinalCheckerInto.ValidationMessage = "无效的字段属性！"
        Me.cmbFinalCheckerInto.ValueField = "FFieldName"
        '
        'lblFinalStateInto
        '
        Me.lblFinalStateInto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFinalStateInto.AutoSize = True
        Me.lblFinalStateInto.Location = New System.Drawing.Point(3, 311)
        Me.lblFinalStateInto.Name = "lblFinalStateInto"
        Me.lblFinalStateInto.Size = New System.Drawing.Size(65, 12)
        Me.lblFinalStateInto.TabIndex = 12
        Me.lblFinalStateInto.Text = "终审标记："
        '
        'cmbFinalStateInto
        '
        Me.cmbFinalStateInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFinalStateInto.ColumnInfo = resources.GetString("cmbFinalStateInto.ColumnInfo")
        Me.cmbFinalStateInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbFinalStateInto.DB_AutoPostBack = False
        Me.cmbFinalStateInto.Format = "FFieldName+ +FCaption"
        Me.cmbFinalStateInto.LabelText = "Label"
        Me.cmbFinalStateInto.Location = New System.Drawing.Point(73, 308)
        Me.cmbFinalStateInto.Name = "cmbFinalStateInto"
        Me.cmbFinalStateInto.OriginalValue = Nothing
        Me.cmbFinalStateInto.Size = New System.Drawing.Size(172, 21)
        Me.cmbFinalStateInto.TabIndex = 13
        Me.cmbFinalStateInto.TextField = "FFieldName"
        Me.cmbFinalStateInto.ValidationMessage = "无效的字段属性！"
        Me.cmbFinalStateInto.ValueField = "FFieldName"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "审批步骤："
        '
        'tvwStep
        '
        Me.tvwStep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwStep.FullRowSelect = True
        Me.tvwStep.HideSelection = False
        Me.tvwStep.LabelEdit = True
        Me.tvwStep.Location = New System.Drawing.Point(3, 53)
        Me.tvwStep.Name = "tvwStep"
        Me.tvwStep.Size = New System.Drawing.Size(242, 227)
        Me.tvwStep.TabIndex = 0
        '
        'btnAddStep
        '
        Me.btnAddStep.Location = New System.Drawing.Point(5, 24)
        Me.btnAddStep.Name = "btnAddStep"
        Me.btnAddStep.Size = New System.Drawing.Size(75, 23)
        Me.btnAddStep.TabIndex = 3
        Me.btnAddStep.Text = "增加步骤"
        Me.btnAddStep.UseVisualStyleBackColor = True
        '
        'chkFinalIntoDoc
        '
        Me.chkFinalIntoDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFinalIntoDoc.AutoSize = True
        Me.chkFinalIntoDoc.Location = New System.Drawing.Point(5, 286)
        Me.chkFinalIntoDoc.Name = "chkFinalIntoDoc"
        Me.chkFinalIntoDoc.Size = New System.Drawing.Size(144, 16)
        Me.chkFinalIntoDoc.TabIndex = 6
        Me.chkFinalIntoDoc.Text = "终审情况直接传入文书"
        Me.chkFinalIntoDoc.UseVisualStyleBackColor = True
        '
        'btnRemoveStep
        '
        Me.btnRemoveStep.Location = New System.Drawing.Point(86, 24)
        Me.btnRemoveStep.Name = "btnRemoveStep"
        Me.btnRemoveStep.Size = New System.Drawing.Size(75, 23)
        Me.btnRemoveStep.TabIndex = 3
        Me.btnRemoveStep.Text = "减少步骤"
        Me.btnRemoveStep.UseVisualStyleBackColor = True
        '
        'chkOptional
        '
        Me.chkOptional.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkOptional.AutoSize = True
        Me.chkOptional.Location = New System.Drawing.Point(322, 387)
        Me.chkOptional.Name = "chkOptional"
        Me.chkOptional.Size = New System.Drawing.Size(72, 16)
        Me.chkOptional.TabIndex = 12
        Me.chkOptional.Text = "可选步骤"
        Me.chkOptional.UseVisualStyleBackColor = True
        '
        'btnSetMustProcCondition
        '
        Me.btnSetMustProcCondition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSetMustProcCondition.Location = New System.Drawing.Point(78, 383)
        Me.btnSetMustProcCondition.Name = "btnSetMustProcCondition"
        Me.btnSetMustProcCondition.Size = New System.Drawing.Size(66, 23)
        Me.btnSetMustProcCondition.TabIndex = 11
        Me.btnSetMustProcCondition.Text = "处理条件"
        Me.btnSetMustProcCondition.UseVisualStyleBackColor = True
        '
        'lblMustProcConditionDesc
        '
        Me.lblMustProcConditionDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMustProcConditionDesc.Location = New System.Drawing.Point(146, 388)
        Me.lblMustProcConditionDesc.Name = "lblMustProcConditionDesc"
        Me.lblMustProcConditionDesc.Size = New System.Drawing.Size(173, 15)
        Me.lblMustProcConditionDesc.TabIndex = 10
        Me.lblMustProcConditionDesc.Text = "lblMustProcConditionDesc"
        '
        'chkDirectlyLeader
        '
        Me.chkDirectlyLeader.AutoSize = True
        Me.chkDirectlyLeader.Location = New System.Drawing.Point(100, 28)
        Me.chkDirectlyLeader.Name = "chkDirectlyLeader"
        Me.chkDirectlyLeader.Size = New System.Drawing.Size(72, 16)
        Me.chkDirectlyLeader.TabIndex = 9
        Me.chkDirectlyLeader.Text = "直属上级"
        Me.chkDirectlyLeader.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "操作对象："
        '
        'chkMultiIntoSameField
        '
        Me.chkMultiIntoSameField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMultiIntoSameField.AutoSize = True
        Me.chkMultiIntoSameField.Location = New System.Drawing.Point(155, 245)
        Me.chkMultiIntoSameField.Name = "chkMultiIntoSameField"
        Me.chkMultiIntoSameField.Size = New System.Drawing.Size(204, 16)
        Me.chkMultiIntoSameField.TabIndex = 6
        Me.chkMultiIntoSameField.Text = "多人审批时审批意见存入同一字段"
        Me.chkMultiIntoSameField.UseVisualStyleBackColor = True
        Me.chkMultiIntoSameField.Visible = False
        '
        'cmbCheckerIDInto
        '
        Me.cmbCheckerIDInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCheckerIDInto.ColumnInfo = resources.GetString("cmbCheckerIDInto.ColumnInfo")
        Me.cmbCheckerIDInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbCheckerIDInto.DB_AutoPostBack = False
        Me.cmbCheckerIDInto.Format = "FFieldName+ +FCaption"
        Me.cmbCheckerIDInto.LabelText = "Label"
        Me.cmbCheckerIDInto.Location = New System.Drawing.Point(71, 361)
        Me.cmbCheckerIDInto.Name = "cmbCheckerIDInto"
        Me.cmbCheckerIDInto.OriginalValue = Nothing
        Me.cmbCheckerIDInto.Size = New System.Drawing.Size(318, 21)
        Me.cmbCheckerIDInto.TabIndex = 8
        Me.cmbCheckerIDInto.TextField = "FFieldName"
        Me.cmbCheckerIDInto.ValidationMessage = "无效的字段属性！"
        Me.cmbCheckerIDInto.ValueField = "FFieldName"
        '
        'tvwOperator
        '
        Me.tvwOperator.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwOperator.FullRowSelect = True
        Me.tvwOperator.HideSelection = False
        Me.tvwOperator.ImageIndex = 0
        Me.tvwOperator.ImageList = Me.ImageList2
        Me.tvwOperator.Location = New System.Drawing.Point(5, 53)
        Me.tvwOperator.Name = "tvwOperator"
        Me.tvwOperator.SelectedImageIndex = 0
        Me.tvwOperator.Size = New System.Drawing.Size(386, 186)
        Me.tvwOperator.TabIndex = 2
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(1, 364)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "审批人ID："
        '
        'btnOperator
        '
        Me.btnOperator.Location = New System.Drawing.Point(5, 24)
        Me.btnOperator.Name = "btnOperator"
        Me.btnOperator.Size = New System.Drawing.Size(75, 23)
        Me.btnOperator.TabIndex = 3
        Me.btnOperator.Text = "操作对象"
        Me.btnOperator.UseVisualStyleBackColor = True
        '
        'cmbCheckdateInto
        '
        Me.cmbCheckdateInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCheckdateInto.ColumnInfo = resources.GetString("cmbCheckdateInto.ColumnInfo")
        Me.cmbCheckdateInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbCheckdateInto.DB_AutoPostBack = False
        Me.cmbCheckdateInto.Format = "FFieldName+ +FCaption"
        Me.cmbCheckdateInto.LabelText = "Label"
        Me.cmbCheckdateInto.Location = New System.Drawing.Point(71, 338)
        Me.cmbCheckdateInto.Name = "cmbCheckdateInto"
        Me.cmbCheckdateInto.OriginalValue = Nothing
        Me.cmbCheckdateInto.Size = New System.Drawing.Size(318, 21)
        Me.cmbCheckdateInto.TabIndex = 8
        Me.cmbCheckdateInto.TextField = "FFieldName"
        Me.cmbCheckdateInto.ValidationMessage = "无效的字段属性！"
        Me.cmbCheckdateInto.ValueField = "FFieldName"
        '
        'chkCheckIntoDoc
        '
        Me.chkCheckIntoDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkCheckIntoDoc.AutoSize = True
        Me.chkCheckIntoDoc.Location = New System.Drawing.Point(3, 245)
        Me.chkCheckIntoDoc.Name = "chkCheckIntoDoc"
        Me.chkCheckIntoDoc.Size = New System.Drawing.Size(144, 16)
        Me.chkCheckIntoDoc.TabIndex = 6
        Me.chkCheckIntoDoc.Text = "审批情况直接传入文书"
        Me.chkCheckIntoDoc.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(1, 341)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "审批时间："
        '
        'chkMustProc
        '
        Me.chkMustProc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMustProc.AutoSize = True
        Me.chkMustProc.Location = New System.Drawing.Point(3, 387)
        Me.chkMustProc.Name = "chkMustProc"
        Me.chkMustProc.Size = New System.Drawing.Size(72, 16)
        Me.chkMustProc.TabIndex = 4
        Me.chkMustProc.Text = "必须处理"
        Me.chkMustProc.UseVisualStyleBackColor = True
        '
        'cmbCheckCommentInto
        '
        Me.cmbCheckCommentInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCheckCommentInto.ColumnInfo = resources.GetString("cmbCheckCommentInto.ColumnInfo")
        Me.cmbCheckCommentInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbCheckCommentInto.DB_AutoPostBack = False
        Me.cmbCheckCommentInto.Format = "FFieldName+ +FCaption"
        Me.cmbCheckCommentInto.LabelText = "Label"
        Me.cmbCheckCommentInto.Location = New System.Drawing.Point(71, 315)
        Me.cmbCheckCommentInto.Name = "cmbCheckCommentInto"
        Me.cmbCheckCommentInto.OriginalValue = Nothing
        Me.cmbCheckCommentInto.Size = New System.Drawing.Size(318, 21)
        Me.cmbCheckCommentInto.TabIndex = 8
        Me.cmbCheckCommentInto.TextField = "FFieldName"
        Me.cmbCheckCommentInto.ValidationMessage = "无效的字段属性！"
        Me.cmbCheckCommentInto.ValueField = "FFieldName"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(1, 270)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "审批标记："
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1, 294)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "审批人："
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(1, 318)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "审批意见："
        '
        'cmbCheckStateInto
        '
        Me.cmbCheckStateInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCheckStateInto.ColumnInfo = resources.GetString("cmbCheckStateInto.ColumnInfo")
        Me.cmbCheckStateInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbCheckStateInto.DB_AutoPostBack = False
        Me.cmbCheckStateInto.Format = "FFieldName+ +FCaption"
        Me.cmbCheckStateInto.LabelText = "Label"
        Me.cmbCheckStateInto.Location = New System.Drawing.Point(71, 267)
        Me.cmbCheckStateInto.Name = "cmbCheckStateInto"
        Me.cmbCheckStateInto.OriginalValue = Nothing
        Me.cmbCheckStateInto.Size = New System.Drawing.Size(318, 21)
        Me.cmbCheckStateInto.TabIndex = 8
        Me.cmbCheckStateInto.TextField = "FFieldName"
        Me.cmbCheckStateInto.ValidationMessage = "无效的字段属性！"
        Me.cmbCheckStateInto.ValueField = "FFieldName"
        '
        'cmbCheckerInto
        '
        Me.cmbCheckerInto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCheckerInto.ColumnInfo = resources.GetString("cmbCheckerInto.ColumnInfo")
        Me.cmbCheckerInto.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbCheckerInto.DB_AutoPostBack = False
        Me.cmbCheckerInto.Format = "FFieldName+ +FCaption"
        Me.cmbCheckerInto.LabelText = "Label"
        Me.cmbCheckerInto.Location = New System.Drawing.Point(71, 291)
        Me.cmbCheckerInto.Name = "cmbCheckerInto"
        Me.cmbCheckerInto.OriginalValue = Nothing
        Me.cmbCheckerInto.Size = New System.Drawing.Size(318, 21)
        Me.cmbCheckerInto.TabIndex = 8
        Me.cmbCheckerInto.TextField = "FFieldName"
        Me.cmbCheckerInto.ValidationMessage = "无效的字段属性！"
        Me.cmbCheckerInto.ValueField = "FFieldName"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.pnlDocFilter)
        Me.GroupBox1.Controls.Add(Me.cmbBasic)
        Me.GroupBox1.Controls.Add(Me.cmbDocType)
        Me.GroupBox1.Controls.Add(Me.btnSetDocModel)
        Me.GroupBox1.Controls.Add(Me.txtDocInfoID)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbReport)
        Me.GroupBox1.Controls.Add(Me.rdoSrcType)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmbBillTemplate)
        Me.GroupBox1.Controls.Add(Me.cmbQuery)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(3, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(652, 137)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "业务属性"
        '
        'pnlDocFilter
        '
        Me.pnlDocFilter.Controls.Add(Me.cmbFilterFieldName)
        Me.pnlDocFilter.Controls.Add(Me.Label10)
        Me.pnlDocFilter.Controls.Add(Me.txtAttachFilter)
        Me.pnlDocFilter.Controls.Add(Me.cmbFilterFieldType)
        Me.pnlDocFilter.Controls.Add(Me.Label12)
        Me.pnlDocFilter.Controls.Add(Me.Label11)
        Me.pnlDocFilter.Location = New System.Drawing.Point(8, 77)
        Me.pnlDocFilter.Name = "pnlDocFilter"
        Me.pnlDocFilter.Size = New System.Drawing.Size(578, 28)
        Me.pnlDocFilter.TabIndex = 16
        '
        'cmbFilterFieldName
        '
        Me.cmbFilterFieldName.ColumnInfo = "Name:FFieldName;Alias:;Caption:;DataType:0;Alignment:1;Format:;Visible:True;Quer" & _
            "y:True;Filter:True;SpellSeek:False;Width:0"
        Me.cmbFilterFieldName.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbFilterFieldName.DB_AutoPostBack = False
        Me.cmbFilterFieldName.LabelText = "Label"
        Me.cmbFilterFieldName.Location = New System.Drawing.Point(91, 0)
        Me.cmbFilterFieldName.Name = "cmbFilterFieldName"
        Me.cmbFilterFieldName.OriginalValue = "0"
        Me.cmbFilterFieldName.Size = New System.Drawing.Size(121, 21)
        Me.cmbFilterFieldName.TabIndex = 10
        Me.cmbFilterFieldName.TextField = "FFieldName"
        Me.cmbFilterFieldName.Validation = False
        Me.cmbFilterFieldName.ValueField = "FFieldName"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 1)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 24)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "卷宗过滤" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "字段名称："
        '
        'txtAttachFilter
        '
        Me.txtAttachFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAttachFilter.Location = New System.Drawing.Point(415, 0)
        Me.txtAttachFilter.Name = "txtAttachFilter"
        Me.txtAttachFilter.Size = New System.Drawing.Size(140, 21)
        Me.txtAttachFilter.TabIndex = 14
        '
        'cmbFilterFieldType
        '
        Me.cmbFilterFieldType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterFieldType.FormattingEnabled = True
        Me.cmbFilterFieldType.Items.AddRange(New Object() {"字符", "数值"})
        Me.cmbFilterFieldType.Location = New System.Drawing.Point(286, 0)
        Me.cmbFilterFieldType.Name = "cmbFilterFieldType"
        Me.cmbFilterFieldType.Size = New System.Drawing.Size(58, 20)
        Me.cmbFilterFieldType.TabIndex = 12
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(350, 1)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 24)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "过滤SQL：" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "含@参数名"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(215, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 12)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "字段类型："
        '
        'cmbBasic
        '
        Me.cmbBasic.ColumnInfo = resources.GetString("cmbBasic.ColumnInfo")
        Me.cmbBasic.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbBasic.DB_AutoPostBack = False
        Me.cmbBasic.LabelText = "基础资料："
        Me.cmbBasic.Location = New System.Drawing.Point(32, 50)
        Me.cmbBasic.Name = "cmbBasic"
        Me.cmbBasic.OriginalValue = "0"
        Me.cmbBasic.ShowLabel = True
        Me.cmbBasic.Size = New System.Drawing.Size(458, 21)
        Me.cmbBasic.SourceString = "Select FItemClassID,FName from t_ItemClass Where FVisible=1"
        Me.cmbBasic.TabIndex = 15
        Me.cmbBasic.TextField = "FName"
        Me.cmbBasic.ValueField = "FItemClassID"
        '
        'cmbDocType
        '
        Me.cmbDocType.Connection = Nothing
        Me.cmbDocType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDocType.FormattingEnabled = True
        Me.cmbDocType.Location = New System.Drawing.Point(99, 24)
        Me.cmbDocType.Name = "cmbDocType"
        Me.cmbDocType.Size = New System.Drawing.Size(121, 20)
        Me.cmbDocType.SourceString = Nothing
        Me.cmbDocType.TabIndex = 9
        '
        'btnSetDocModel
        '
        Me.btnSetDocModel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSetDocModel.Location = New System.Drawing.Point(585, 18)
        Me.btnSetDocModel.Name = "btnSetDocModel"
        Me.btnSetDocModel.Size = New System.Drawing.Size(64, 23)
        Me.btnSetDocModel.TabIndex = 8
        Me.btnSetDocModel.Text = "设计公文"
        Me.btnSetDocModel.UseVisualStyleBackColor = True
        '
        'txtDocInfoID
        '
        Me.txtDocInfoID.Location = New System.Drawing.Point(99, 106)
        Me.txtDocInfoID.Name = "txtDocInfoID"
        Me.txtDocInfoID.ReadOnly = True
        Me.txtDocInfoID.Size = New System.Drawing.Size(235, 21)
        Me.txtDocInfoID.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "业务信息ID："
        '
        'cmbReport
        '
        Me.cmbReport.ColumnInfo = resources.GetString("cmbReport.ColumnInfo")
        Me.cmbReport.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbReport.DB_AutoPostBack = False
        Me.cmbReport.LabelText = "报表："
        Me.cmbReport.Location = New System.Drawing.Point(56, 50)
        Me.cmbReport.Name = "cmbReport"
        Me.cmbReport.OriginalValue = "0"
        Me.cmbReport.ShowLabel = True
        Me.cmbReport.Size = New System.Drawing.Size(434, 21)
        Me.cmbReport.SourceString = "Select FReportID,FReportName from t_r_main Where FReportStyle>=0"
        Me.cmbReport.TabIndex = 4
        Me.cmbReport.TextField = "FReportName"
        Me.cmbReport.ValueField = "FReportID"
        '
        'rdoSrcType
        '
        Me.rdoSrcType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdoSrcType.DB_AutoPostBack = False
        Me.rdoSrcType.LabelText = "数据源类型："
        Me.rdoSrcType.Location = New System.Drawing.Point(227, 23)
        Me.rdoSrcType.Name = "rdoSrcType"
        Me.rdoSrcType.OriginalValue = CType(0, Object)
        Me.rdoSrcType.RadioButtonInfo = "Name:;Text:表单;Value:4" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:报表;Value:0" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:查询;Value:1" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:基础资料(编辑);Value:3" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:基础资料(管理);Value:13"
        Me.rdoSrcType.ShowLabel = True
        Me.rdoSrcType.Size = New System.Drawing.Size(359, 21)
        Me.rdoSrcType.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "公文类型："
        '
        'cmbBillTemplate
        '
        Me.cmbBillTemplate.ColumnInfo = resources.GetString("cmbBillTemplate.ColumnInfo")
        Me.cmbBillTemplate.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbBillTemplate.DB_AutoPostBack = False
        Me.cmbBillTemplate.LabelText = "对应表单模板："
        Me.cmbBillTemplate.Location = New System.Drawing.Point(8, 50)
        Me.cmbBillTemplate.Name = "cmbBillTemplate"
        Me.cmbBillTemplate.OriginalValue = "0"
        Me.cmbBillTemplate.ShowLabel = True
        Me.cmbBillTemplate.Size = New System.Drawing.Size(482, 21)
        Me.cmbBillTemplate.SourceString = "Select a.FTemplateID,a.FTemplateName from t_m_form a "
        Me.cmbBillTemplate.TabIndex = 3
        Me.cmbBillTemplate.TextField = "FTemplateName"
        Me.cmbBillTemplate.ValueField = "FTemplateID"
        '
        'cmbQuery
        '
        Me.cmbQuery.ColumnInfo = resources.GetString("cmbQuery.ColumnInfo")
        Me.cmbQuery.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbQuery.DB_AutoPostBack = False
        Me.cmbQuery.LabelText = "查询："
        Me.cmbQuery.Location = New System.Drawing.Point(56, 50)
        Me.cmbQuery.Name = "cmbQuery"
        Me.cmbQuery.OriginalValue = "0"
        Me.cmbQuery.ShowLabel = True
        Me.cmbQuery.Size = New System.Drawing.Size(434, 21)
        Me.cmbQuery.SourceString = "Select FQueryID,FQueryName from t_r_sql_query Where FQueryType=1 Order By FQueryI" & _
            "D"
        Me.cmbQuery.TabIndex = 5
        Me.cmbQuery.TextField = "FQueryName"
        Me.cmbQuery.ValueField = "FQueryID"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(991, 30)
        '
        'frmDocInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(991, 606)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDocInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "业务信息组织"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.grpExamineStep.ResumeLayout(False)
        Me.SplitContainerStep.Panel1.ResumeLayout(False)
        Me.SplitContainerStep.Panel1.PerformLayout()
        Me.SplitContainerStep.Panel2.ResumeLayout(False)
        Me.SplitContainerStep.Panel2.PerformLayout()
        Me.SplitContainerStep.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlDocFilter.ResumeLayout(False)
        Me.pnlDocFilter.PerformLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
