Partial Class FrmBasicClassEdit
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBasicClassEdit))
        Me.GridFields = New Easy.Win.EasyGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtNumFormat = New System.Windows.Forms.TextBox
        Me.lblNodeLevels = New System.Windows.Forms.Label
        Me.txtGroupCodeRule = New System.Windows.Forms.TextBox
        Me.lblGroupCodeRule = New System.Windows.Forms.Label
        Me.NumNodeLevels = New System.Windows.Forms.NumericUpDown
        Me.lblCodeRule = New System.Windows.Forms.Label
        Me.chkNumFormatWithNodeCode = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbGroupNodeFormat = New System.Windows.Forms.ComboBox
        Me.lblGroupNodeFormat = New System.Windows.Forms.Label
        Me.lblGroupTableName = New System.Windows.Forms.Label
        Me.chkRecordViewProtect_Team = New System.Windows.Forms.CheckBox
        Me.chkaloneProtect = New System.Windows.Forms.CheckBox
        Me.chkDataMustAtLeaf = New System.Windows.Forms.CheckBox
        Me.chkAllowGroup = New System.Windows.Forms.CheckBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.rdoDataStyle1 = New System.Windows.Forms.RadioButton
        Me.rdoDataStyle2 = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkProtect = New System.Windows.Forms.CheckBox
        Me.chkRetrieveAtOpen = New System.Windows.Forms.CheckBox
        Me.chkRecordViewProtect = New System.Windows.Forms.CheckBox
        Me.lblAfterCheck = New System.Windows.Forms.Label
        Me.chkCheckActive = New System.Windows.Forms.CheckBox
        Me.chkVisible = New System.Windows.Forms.CheckBox
        Me.chkUseFreeEditForm = New System.Windows.Forms.CheckBox
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkDelableAfterCheck = New System.Windows.Forms.CheckBox
        Me.chkEditableAfterCheck = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbGroupTableName = New System.Windows.Forms.ComboBox
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnExport = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lblCommandName1 = New System.Windows.Forms.Label
        Me.btnDeleteCommand = New System.Windows.Forms.Button
        Me.btnEditCommand = New System.Windows.Forms.Button
        Me.btnAddCommand = New System.Windows.Forms.Button
        Me.GridCommand = New Easy.Win.EasyGrid
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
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
        Me.cmdGridSetMenu = New C1.Win.C1Command.C1ContextMenu
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.mniSelect = New C1.Win.C1Command.C1CommandLink
        Me.mniSelAll = New C1.Win.C1Command.C1CommandLink
        Me.mniNew = New C1.Win.C1Command.C1CommandLink
        Me.mniEdit = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdBatchModi = New C1.Win.C1Command.C1Command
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
        Me.cmdImport = New C1.Win.C1Command.C1Command
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.cmdImportExportMenu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDownloadAllDoc = New C1.Win.C1Command.C1Command
        Me.cmdLocate = New C1.Win.C1Command.C1Command
        Me.cmdFilterRow = New C1.Win.C1Command.C1Command
        Me.cmdMore = New C1.Win.C1Command.C1Command
        Me.cmdFilterExpandMenu = New C1.Win.C1Command.C1ContextMenu
        Me.cmdAdd = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink
        Me.cmdNewCopy = New C1.Win.C1Command.C1Command
        Me.cmdPrintMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.cmdBatchPrint = New C1.Win.C1Command.C1Command
        Me.C1CommandLink23 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.cmdMoveTop = New C1.Win.C1Command.C1Command
        Me.cmdMovePrior = New C1.Win.C1Command.C1Command
        Me.cmdMoveNext = New C1.Win.C1Command.C1Command
        Me.cmdEnd = New C1.Win.C1Command.C1Command
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.ImageList_tlb = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbPreview = New C1.Win.C1Command.C1CommandLink
        Me.tlbPrint = New C1.Win.C1Command.C1CommandLink
        Me.lnkImportExportMenu = New C1.Win.C1Command.C1CommandLink
        Me.tlbSearch = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.tlbRefresh = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.tlbNew = New C1.Win.C1Command.C1CommandLink
        Me.tlbEdit = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.tlbDelete = New C1.Win.C1Command.C1CommandLink
        Me.tlbGridSet = New C1.Win.C1Command.C1CommandLink
        Me.tlbOption = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.tlbSelect = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink24 = New C1.Win.C1Command.C1CommandLink
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lblCommandName2 = New System.Windows.Forms.Label
        Me.btnDeleteEditorCommand = New System.Windows.Forms.Button
        Me.btnEditEditorCommand = New System.Windows.Forms.Button
        Me.btnAddEditorCommand = New System.Windows.Forms.Button
        Me.GridCommand2 = New Easy.Win.EasyGrid
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar2 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.tlbSave = New C1.Win.C1Command.C1CommandLink
        Me.tlbTop = New C1.Win.C1Command.C1CommandLink
        Me.tlbPrior = New C1.Win.C1Command.C1CommandLink
        Me.tlbNext = New C1.Win.C1Command.C1CommandLink
        Me.tlbEnd = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.btnHelp = New System.Windows.Forms.Button
        CType(Me.NumNodeLevels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridFields
        '
        Me.GridFields.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.GridFields.AllowEditing = True
        Me.GridFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridFields.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridFields.ColumnInfo = resources.GetString("GridFields.ColumnInfo")
        Me.GridFields.DataOrderColumn = "FIndex"
        Me.GridFields.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridFields.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridFields.FootStyleInfo = resources.GetString("GridFields.FootStyleInfo")
        Me.GridFields.HideZero = True
        Me.GridFields.Location = New System.Drawing.Point(0, 3)
        Me.GridFields.Modification = Easy.Win.EasyGrid.ModificationEnum.DeleteThenInsert
        Me.GridFields.Name = "GridFields"
        Me.GridFields.RowNumberWidth = 32
        Me.GridFields.ShowRowNumber = True
        Me.GridFields.Size = New System.Drawing.Size(753, 314)
        Me.GridFields.SourceString = "Select * from t_itempropdesc where FItemClassID='@' Order by FIndex"
        Me.GridFields.StyleInfo = resources.GetString("GridFields.StyleInfo")
        Me.GridFields.TabIndex = 0
        Me.GridFields.UpdateTableName = "t_ItemPropDesc"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "代码："
        '
        'txtCode
        '
        Me.txtCode.Location = New System.Drawing.Point(64, 23)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(130, 21)
        Me.txtCode.TabIndex = 3
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(64, 49)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(370, 21)
        Me.txtName.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "名称："
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(64, 103)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(259, 21)
        Me.txtTableName.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 105)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "存储表："
        '
        'txtNumFormat
        '
        Me.txtNumFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNumFormat.Location = New System.Drawing.Point(466, 103)
        Me.txtNumFormat.Name = "txtNumFormat"
        Me.txtNumFormat.Size = New System.Drawing.Size(279, 21)
        Me.txtNumFormat.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.txtNumFormat, "缺省为5位递增数字字符（00001－99999）")
        '
        'lblNodeLevels
        '
        Me.lblNodeLevels.AutoSize = True
        Me.lblNodeLevels.Location = New System.Drawing.Point(10, 27)
        Me.lblNodeLevels.Name = "lblNodeLevels"
        Me.lblNodeLevels.Size = New System.Drawing.Size(113, 12)
        Me.lblNodeLevels.TabIndex = 0
        Me.lblNodeLevels.Text = "组级数(0-不限制)："
        '
        'txtGroupCodeRule
        '
        Me.txtGroupCodeRule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGroupCodeRule.Location = New System.Drawing.Point(130, 51)
        Me.txtGroupCodeRule.Name = "txtGroupCodeRule"
        Me.txtGroupCodeRule.Size = New System.Drawing.Size(403, 21)
        Me.txtGroupCodeRule.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtGroupCodeRule, "缺省为2位递增数字字符（01－99），各级以>相连，如@>##。")
        '
        'lblGroupCodeRule
        '
        Me.lblGroupCodeRule.AutoSize = True
        Me.lblGroupCodeRule.Location = New System.Drawing.Point(23, 53)
        Me.lblGroupCodeRule.Name = "lblGroupCodeRule"
        Me.lblGroupCodeRule.Size = New System.Drawing.Size(101, 12)
        Me.lblGroupCodeRule.TabIndex = 4
        Me.lblGroupCodeRule.Text = "各级组编码规则："
        '
        'NumNodeLevels
        '
        Me.NumNodeLevels.Location = New System.Drawing.Point(130, 25)
        Me.NumNodeLevels.Name = "NumNodeLevels"
        Me.NumNodeLevels.Size = New System.Drawing.Size(38, 21)
        Me.NumNodeLevels.TabIndex = 1
        '
        'lblCodeRule
        '
        Me.lblCodeRule.AutoSize = True
        Me.lblCodeRule.Location = New System.Drawing.Point(328, 105)
        Me.lblCodeRule.Name = "lblCodeRule"
        Me.lblCodeRule.Size = New System.Drawing.Size(65, 12)
        Me.lblCodeRule.TabIndex = 16
        Me.lblCodeRule.Text = "编码规则："
        '
        'chkNumFormatWithNodeCode
        '
        Me.chkNumFormatWithNodeCode.Location = New System.Drawing.Point(394, 103)
        Me.chkNumFormatWithNodeCode.Name = "chkNumFormatWithNodeCode"
        Me.chkNumFormatWithNodeCode.Size = New System.Drawing.Size(74, 20)
        Me.chkNumFormatWithNodeCode.TabIndex = 17
        Me.chkNumFormatWithNodeCode.Text = "组编码 +"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmbGroupNodeFormat)
        Me.GroupBox1.Controls.Add(Me.lblGroupNodeFormat)
        Me.GroupBox1.Controls.Add(Me.lblGroupTableName)
        Me.GroupBox1.Controls.Add(Me.chkRecordViewProtect_Team)
        Me.GroupBox1.Controls.Add(Me.chkaloneProtect)
        Me.GroupBox1.Controls.Add(Me.chkDataMustAtLeaf)
        Me.GroupBox1.Controls.Add(Me.chkAllowGroup)
        Me.GroupBox1.Controls.Add(Me.txtGroupCodeRule)
        Me.GroupBox1.Controls.Add(Me.lblGroupCodeRule)
        Me.GroupBox1.Controls.Add(Me.lblNodeLevels)
        Me.GroupBox1.Controls.Add(Me.NumNodeLevels)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 170)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(755, 80)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "组"
        '
        'cmbGroupNodeFormat
        '
        Me.cmbGroupNodeFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbGroupNodeFormat.FormattingEnabled = True
        Me.cmbGroupNodeFormat.Items.AddRange(New Object() {"FName", "[+FCode+]+FName"})
        Me.cmbGroupNodeFormat.Location = New System.Drawing.Point(634, 51)
        Me.cmbGroupNodeFormat.Name = "cmbGroupNodeFormat"
        Me.cmbGroupNodeFormat.Size = New System.Drawing.Size(111, 20)
        Me.cmbGroupNodeFormat.TabIndex = 9
        '
        'lblGroupNodeFormat
        '
        Me.lblGroupNodeFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGroupNodeFormat.AutoSize = True
        Me.lblGroupNodeFormat.Location = New System.Drawing.Point(536, 54)
        Me.lblGroupNodeFormat.Name = "lblGroupNodeFormat"
        Me.lblGroupNodeFormat.Size = New System.Drawing.Size(89, 12)
        Me.lblGroupNodeFormat.TabIndex = 8
        Me.lblGroupNodeFormat.Text = "节点显示格式："
        '
        'lblGroupTableName
        '
        Me.lblGroupTableName.Location = New System.Drawing.Point(58, 1)
        Me.lblGroupTableName.Name = "lblGroupTableName"
        Me.lblGroupTableName.Size = New System.Drawing.Size(82, 12)
        Me.lblGroupTableName.TabIndex = 7
        Me.lblGroupTableName.Text = "组存储表："
        '
        'chkRecordViewProtect_Team
        '
        Me.chkRecordViewProtect_Team.Location = New System.Drawing.Point(484, 23)
        Me.chkRecordViewProtect_Team.Name = "chkRecordViewProtect_Team"
        Me.chkRecordViewProtect_Team.Size = New System.Drawing.Size(150, 24)
        Me.chkRecordViewProtect_Team.TabIndex = 6
        Me.chkRecordViewProtect_Team.Text = "组附属数据可见性保护"
        '
        'chkaloneProtect
        '
        Me.chkaloneProtect.Location = New System.Drawing.Point(338, 26)
        Me.chkaloneProtect.Name = "chkaloneProtect"
        Me.chkaloneProtect.Size = New System.Drawing.Size(104, 18)
        Me.chkaloneProtect.TabIndex = 3
        Me.chkaloneProtect.Text = "独立权限保护"
        '
        'chkDataMustAtLeaf
        '
        Me.chkDataMustAtLeaf.Location = New System.Drawing.Point(176, 23)
        Me.chkDataMustAtLeaf.Name = "chkDataMustAtLeaf"
        Me.chkDataMustAtLeaf.Size = New System.Drawing.Size(160, 24)
        Me.chkDataMustAtLeaf.TabIndex = 2
        Me.chkDataMustAtLeaf.Text = "数据必须设置到子节点上"
        '
        'chkAllowGroup
        '
        Me.chkAllowGroup.Checked = True
        Me.chkAllowGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowGroup.Location = New System.Drawing.Point(10, -2)
        Me.chkAllowGroup.Name = "chkAllowGroup"
        Me.chkAllowGroup.Size = New System.Drawing.Size(54, 18)
        Me.chkAllowGroup.TabIndex = 5
        Me.chkAllowGroup.Text = "组"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(759, 12)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "新增(&A)..."
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(759, 44)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 2
        Me.btnEdit.Text = "修改(&M)..."
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(759, 102)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "删除(&D)"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(768, 12)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(768, 52)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消(&C)"
        '
        'rdoDataStyle1
        '
        Me.rdoDataStyle1.Checked = True
        Me.rdoDataStyle1.Location = New System.Drawing.Point(22, -2)
        Me.rdoDataStyle1.Name = "rdoDataStyle1"
        Me.rdoDataStyle1.Size = New System.Drawing.Size(94, 21)
        Me.rdoDataStyle1.TabIndex = 0
        Me.rdoDataStyle1.TabStop = True
        Me.rdoDataStyle1.Text = "普通数据"
        '
        'rdoDataStyle2
        '
        Me.rdoDataStyle2.Location = New System.Drawing.Point(106, -2)
        Me.rdoDataStyle2.Name = "rdoDataStyle2"
        Me.rdoDataStyle2.Size = New System.Drawing.Size(74, 21)
        Me.rdoDataStyle2.TabIndex = 1
        Me.rdoDataStyle2.Text = "树型数据"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.chkProtect)
        Me.GroupBox3.Controls.Add(Me.chkRetrieveAtOpen)
        Me.GroupBox3.Controls.Add(Me.chkRecordViewProtect)
        Me.GroupBox3.Controls.Add(Me.lblAfterCheck)
        Me.GroupBox3.Controls.Add(Me.chkCheckActive)
        Me.GroupBox3.Controls.Add(Me.txtNumFormat)
        Me.GroupBox3.Controls.Add(Me.chkVisible)
        Me.GroupBox3.Controls.Add(Me.chkUseFreeEditForm)
        Me.GroupBox3.Controls.Add(Me.txtName)
        Me.GroupBox3.Controls.Add(Me.lblCodeRule)
        Me.GroupBox3.Controls.Add(Me.txtCode)
        Me.GroupBox3.Controls.Add(Me.chkNumFormatWithNodeCode)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txtTableName)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.rdoDataStyle2)
        Me.GroupBox3.Controls.Add(Me.rdoDataStyle1)
        Me.GroupBox3.Controls.Add(Me.txtComment)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.chkDelableAfterCheck)
        Me.GroupBox3.Controls.Add(Me.chkEditableAfterCheck)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 30)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(755, 131)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'chkProtect
        '
        Me.chkProtect.Checked = True
        Me.chkProtect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkProtect.Location = New System.Drawing.Point(256, 24)
        Me.chkProtect.Name = "chkProtect"
        Me.chkProtect.Size = New System.Drawing.Size(50, 18)
        Me.chkProtect.TabIndex = 20
        Me.chkProtect.Text = "保护"
        '
        'chkRetrieveAtOpen
        '
        Me.chkRetrieveAtOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRetrieveAtOpen.AutoSize = True
        Me.chkRetrieveAtOpen.Checked = True
        Me.chkRetrieveAtOpen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRetrieveAtOpen.Location = New System.Drawing.Point(613, 50)
        Me.chkRetrieveAtOpen.Name = "chkRetrieveAtOpen"
        Me.chkRetrieveAtOpen.Size = New System.Drawing.Size(132, 16)
        Me.chkRetrieveAtOpen.TabIndex = 19
        Me.chkRetrieveAtOpen.Text = "打开时立即加载数据"
        Me.chkRetrieveAtOpen.UseVisualStyleBackColor = True
        '
        'chkRecordViewProtect
        '
        Me.chkRecordViewProtect.Location = New System.Drawing.Point(559, 24)
        Me.chkRecordViewProtect.Name = "chkRecordViewProtect"
        Me.chkRecordViewProtect.Size = New System.Drawing.Size(110, 18)
        Me.chkRecordViewProtect.TabIndex = 8
        Me.chkRecordViewProtect.Text = "数据可见性保护"
        '
        'lblAfterCheck
        '
        Me.lblAfterCheck.AutoSize = True
        Me.lblAfterCheck.Enabled = False
        Me.lblAfterCheck.Location = New System.Drawing.Point(367, 27)
        Me.lblAfterCheck.Name = "lblAfterCheck"
        Me.lblAfterCheck.Size = New System.Drawing.Size(17, 12)
        Me.lblAfterCheck.TabIndex = 18
        Me.lblAfterCheck.Text = "后"
        '
        'chkCheckActive
        '
        Me.chkCheckActive.Location = New System.Drawing.Point(325, 24)
        Me.chkCheckActive.Name = "chkCheckActive"
        Me.chkCheckActive.Size = New System.Drawing.Size(48, 18)
        Me.chkCheckActive.TabIndex = 5
        Me.chkCheckActive.Text = "审批"
        '
        'chkVisible
        '
        Me.chkVisible.Checked = True
        Me.chkVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVisible.Location = New System.Drawing.Point(200, 24)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.Size = New System.Drawing.Size(50, 18)
        Me.chkVisible.TabIndex = 4
        Me.chkVisible.Text = "可见"
        '
        'chkUseFreeEditForm
        '
        Me.chkUseFreeEditForm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseFreeEditForm.AutoSize = True
        Me.chkUseFreeEditForm.Location = New System.Drawing.Point(448, 51)
        Me.chkUseFreeEditForm.Name = "chkUseFreeEditForm"
        Me.chkUseFreeEditForm.Size = New System.Drawing.Size(132, 16)
        Me.chkUseFreeEditForm.TabIndex = 11
        Me.chkUseFreeEditForm.Text = "自定义格式编辑界面"
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(64, 76)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(681, 21)
        Me.txtComment.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 76)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "备注："
        '
        'chkDelableAfterCheck
        '
        Me.chkDelableAfterCheck.Enabled = False
        Me.chkDelableAfterCheck.Location = New System.Drawing.Point(448, 24)
        Me.chkDelableAfterCheck.Name = "chkDelableAfterCheck"
        Me.chkDelableAfterCheck.Size = New System.Drawing.Size(98, 18)
        Me.chkDelableAfterCheck.TabIndex = 7
        Me.chkDelableAfterCheck.Text = "能删除禁用"
        '
        'chkEditableAfterCheck
        '
        Me.chkEditableAfterCheck.Enabled = False
        Me.chkEditableAfterCheck.Location = New System.Drawing.Point(387, 24)
        Me.chkEditableAfterCheck.Name = "chkEditableAfterCheck"
        Me.chkEditableAfterCheck.Size = New System.Drawing.Size(78, 18)
        Me.chkEditableAfterCheck.TabIndex = 6
        Me.chkEditableAfterCheck.Text = "能修改"
        '
        'cmbGroupTableName
        '
        Me.cmbGroupTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGroupTableName.Location = New System.Drawing.Point(136, 171)
        Me.cmbGroupTableName.Name = "cmbGroupTableName"
        Me.cmbGroupTableName.Size = New System.Drawing.Size(194, 20)
        Me.cmbGroupTableName.TabIndex = 6
        '
        'txtParentCode
        '
        Me.txtParentCode.ColumnInfo = resources.GetString("txtParentCode.ColumnInfo")
        Me.txtParentCode.DB_AutoPostBack = False
        Me.txtParentCode.LabelBackColor = System.Drawing.Color.White
        Me.txtParentCode.LabelForeColor = System.Drawing.Color.Black
        Me.txtParentCode.LabelText = "Label"
        Me.txtParentCode.Location = New System.Drawing.Point(62, 5)
        Me.txtParentCode.Name = "txtParentCode"
        Me.txtParentCode.OriginalValue = CType(0, Object)
        Me.txtParentCode.Size = New System.Drawing.Size(229, 21)
        Me.txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='Basic' Order by FCode"
        Me.txtParentCode.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "上级组："
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(768, 94)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 25
        Me.btnExport.Text = "导出(&E)"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(6, 256)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(846, 348)
        Me.TabControl1.TabIndex = 26
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnAdd)
        Me.TabPage1.Controls.Add(Me.GridFields)
        Me.TabPage1.Controls.Add(Me.btnEdit)
        Me.TabPage1.Controls.Add(Me.btnDelete)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(838, 322)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "属性"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblCommandName1)
        Me.TabPage2.Controls.Add(Me.btnDeleteCommand)
        Me.TabPage2.Controls.Add(Me.btnEditCommand)
        Me.TabPage2.Controls.Add(Me.btnAddCommand)
        Me.TabPage2.Controls.Add(Me.GridCommand)
        Me.TabPage2.Controls.Add(Me.C1ToolBar1)
        Me.TabPage2.Controls.Add(Me.C1MainMenu1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(838, 322)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "管理窗口自定义命令"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblCommandName1
        '
        Me.lblCommandName1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCommandName1.Location = New System.Drawing.Point(284, 301)
        Me.lblCommandName1.Name = "lblCommandName1"
        Me.lblCommandName1.Size = New System.Drawing.Size(337, 14)
        Me.lblCommandName1.TabIndex = 22
        '
        'btnDeleteCommand
        '
        Me.btnDeleteCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteCommand.Location = New System.Drawing.Point(188, 296)
        Me.btnDeleteCommand.Name = "btnDeleteCommand"
        Me.btnDeleteCommand.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteCommand.TabIndex = 15
        Me.btnDeleteCommand.Text = "删除命令"
        '
        'btnEditCommand
        '
        Me.btnEditCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditCommand.Location = New System.Drawing.Point(98, 296)
        Me.btnEditCommand.Name = "btnEditCommand"
        Me.btnEditCommand.Size = New System.Drawing.Size(75, 23)
        Me.btnEditCommand.TabIndex = 14
        Me.btnEditCommand.Text = "修改命令"
        '
        'btnAddCommand
        '
        Me.btnAddCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddCommand.Location = New System.Drawing.Point(5, 296)
        Me.btnAddCommand.Name = "btnAddCommand"
        Me.btnAddCommand.Size = New System.Drawing.Size(75, 23)
        Me.btnAddCommand.TabIndex = 13
        Me.btnAddCommand.Text = "新增命令"
        '
        'GridCommand
        '
        Me.GridCommand.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.GridCommand.AllowEditing = True
        Me.GridCommand.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridCommand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridCommand.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridCommand.ColumnInfo = resources.GetString("GridCommand.ColumnInfo")
        Me.GridCommand.DataOrderColumn = "FIndex"
        Me.GridCommand.DB_Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GridCommand.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridCommand.FootStyleInfo = resources.GetString("GridCommand.FootStyleInfo")
        Me.GridCommand.Location = New System.Drawing.Point(0, 69)
        Me.GridCommand.Modification = Easy.Win.EasyGrid.ModificationEnum.DeleteThenInsert
        Me.GridCommand.Name = "GridCommand"
        Me.GridCommand.RowNumberCaption = "序号|"
        Me.GridCommand.RowNumberWidth = 32
        Me.GridCommand.ShowRowNumber = True
        Me.GridCommand.Size = New System.Drawing.Size(838, 221)
        Me.GridCommand.SourceString = ""
        Me.GridCommand.StyleInfo = resources.GetString("GridCommand.StyleInfo")
        Me.GridCommand.TabIndex = 6
        Me.GridCommand.UpdateTableName = "t_ItemCommand"
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLayoutHorz = C1.Win.C1Command.ButtonLayoutEnum.TextBelow
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.ButtonLookVert = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbPreview, Me.tlbPrint, Me.lnkImportExportMenu, Me.tlbSearch, Me.C1CommandLink6, Me.C1CommandLink1, Me.C1CommandLink7, Me.tlbRefresh, Me.C1CommandLink10, Me.tlbNew, Me.tlbEdit, Me.C1CommandLink3, Me.tlbDelete, Me.tlbGridSet, Me.tlbOption, Me.C1CommandLink9, Me.tlbSelect, Me.C1CommandLink24, Me.tlbClose})
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1.Location = New System.Drawing.Point(3, 22)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(832, 41)
        Me.C1ToolBar1.Text = "工具栏"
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
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSetMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBatchModi)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnDisable)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOption)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImportExportMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDownloadAllDoc)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMore)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterExpandMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAdd)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNewCopy)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBatchPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMoveTop)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMovePrior)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMoveNext)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEnd)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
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
        Me.cmdNew.Text = "新增(&N)..."
        '
        'cmdEdit
        '
        Me.cmdEdit.ImageIndex = 5
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.cmdEdit.Text = "修改(&E)..."
        '
        'cmdDelete
        '
        Me.cmdDelete.ImageIndex = 6
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.cmdDelete.Text = "删除(&R)"
        '
        'cmdSelAll
        '
        Me.cmdSelAll.ImageIndex = 18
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
        Me.cmdGridSet.C1ContextMenu = Me.cmdGridSetMenu
        Me.cmdGridSet.ImageIndex = 10
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "设置"
        Me.cmdGridSet.ToolTipText = "设置表格"
        '
        'cmdGridSetMenu
        '
        Me.cmdGridSetMenu.Name = "cmdGridSetMenu"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 11
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.mniSelect, Me.mniSelAll, Me.mniNew, Me.mniEdit, Me.C1CommandLink5, Me.mniDelete, Me.mniDisable, Me.mniUnDisable, Me.mniCheck, Me.mniUnCheck})
        Me.C1ContextMenu1.HideNonRecentLinks = False
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        Me.C1ContextMenu1.Text = "右键菜单"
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
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdBatchModi
        Me.C1CommandLink5.SortOrder = 4
        '
        'cmdBatchModi
        '
        Me.cmdBatchModi.ImageIndex = 14
        Me.cmdBatchModi.Name = "cmdBatchModi"
        Me.cmdBatchModi.Text = "成批修改(&M)"
        '
        'mniDelete
        '
        Me.mniDelete.Command = Me.cmdDelete
        Me.mniDelete.SortOrder = 5
        '
        'mniDisable
        '
        Me.mniDisable.Command = Me.cmdDisable
        Me.mniDisable.Delimiter = True
        Me.mniDisable.SortOrder = 6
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
        Me.mniUnDisable.SortOrder = 7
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
        Me.mniCheck.SortOrder = 8
        '
        'cmdCheck
        '
        Me.cmdCheck.ImageIndex = 7
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Text = "审批"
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
        'cmdImport
        '
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Text = "数据导入"
        '
        'cmdExport
        '
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "数据导出"
        '
        'cmdImportExportMenu
        '
        Me.cmdImportExportMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink2, Me.C1CommandLink4, Me.C1CommandLink8})
        Me.cmdImportExportMenu.HideNonRecentLinks = False
        Me.cmdImportExportMenu.ImageIndex = 13
        Me.cmdImportExportMenu.Name = "cmdImportExportMenu"
        Me.cmdImportExportMenu.ShowToolTips = True
        Me.cmdImportExportMenu.Text = "导入与导出"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdImport
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdExport
        Me.C1CommandLink4.SortOrder = 1
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdDownloadAllDoc
        Me.C1CommandLink8.Delimiter = True
        Me.C1CommandLink8.SortOrder = 2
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
        'cmdFilterRow
        '
        Me.cmdFilterRow.ImageIndex = 16
        Me.cmdFilterRow.Name = "cmdFilterRow"
        Me.cmdFilterRow.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.cmdFilterRow.Text = "过滤"
        '
        'cmdMore
        '
        Me.cmdMore.ImageIndex = 17
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.Text = "更多"
        '
        'cmdFilterExpandMenu
        '
        Me.cmdFilterExpandMenu.HideNonRecentLinks = False
        Me.cmdFilterExpandMenu.ImageIndex = 19
        Me.cmdFilterExpandMenu.Name = "cmdFilterExpandMenu"
        Me.cmdFilterExpandMenu.ShowToolTips = True
        Me.cmdFilterExpandMenu.Text = "查询方案"
        Me.cmdFilterExpandMenu.Visible = False
        '
        'cmdAdd
        '
        Me.cmdAdd.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink19, Me.C1CommandLink20})
        Me.cmdAdd.HideNonRecentLinks = False
        Me.cmdAdd.ImageIndex = 4
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.ShowToolTips = True
        Me.cmdAdd.Text = "新增"
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdNew
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Command = Me.cmdNewCopy
        Me.C1CommandLink20.SortOrder = 1
        '
        'cmdNewCopy
        '
        Me.cmdNewCopy.ImageIndex = 20
        Me.cmdNewCopy.Name = "cmdNewCopy"
        Me.cmdNewCopy.Text = "复制新增"
        '
        'cmdPrintMenu
        '
        Me.cmdPrintMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink21, Me.C1CommandLink22, Me.C1CommandLink23})
        Me.cmdPrintMenu.HideNonRecentLinks = False
        Me.cmdPrintMenu.ImageIndex = 0
        Me.cmdPrintMenu.Name = "cmdPrintMenu"
        Me.cmdPrintMenu.ShowToolTips = True
        Me.cmdPrintMenu.Text = "打印"
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.Command = Me.cmdPrint
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdBatchPrint
        Me.C1CommandLink22.SortOrder = 1
        '
        'cmdBatchPrint
        '
        Me.cmdBatchPrint.Name = "cmdBatchPrint"
        Me.cmdBatchPrint.Text = "成批打印"
        '
        'C1CommandLink23
        '
        Me.C1CommandLink23.Command = Me.cmdDownloadAllDoc
        Me.C1CommandLink23.Delimiter = True
        Me.C1CommandLink23.SortOrder = 2
        '
        'cmdSave
        '
        Me.cmdSave.ImageIndex = 21
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "保存"
        '
        'cmdMoveTop
        '
        Me.cmdMoveTop.ImageIndex = 22
        Me.cmdMoveTop.Name = "cmdMoveTop"
        Me.cmdMoveTop.Text = "到首"
        '
        'cmdMovePrior
        '
        Me.cmdMovePrior.ImageIndex = 23
        Me.cmdMovePrior.Name = "cmdMovePrior"
        Me.cmdMovePrior.Text = "向前"
        '
        'cmdMoveNext
        '
        Me.cmdMoveNext.ImageIndex = 24
        Me.cmdMoveNext.Name = "cmdMoveNext"
        Me.cmdMoveNext.Text = "向后"
        '
        'cmdEnd
        '
        Me.cmdEnd.ImageIndex = 25
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.Text = "到尾"
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageIndex = 26
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Text = "帮助"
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
        Me.ImageList_tlb.Images.SetKeyName(18, "")
        Me.ImageList_tlb.Images.SetKeyName(19, "f.ICO")
        Me.ImageList_tlb.Images.SetKeyName(20, "")
        Me.ImageList_tlb.Images.SetKeyName(21, "tFSave.ico")
        Me.ImageList_tlb.Images.SetKeyName(22, "8.ICO")
        Me.ImageList_tlb.Images.SetKeyName(23, "9.ICO")
        Me.ImageList_tlb.Images.SetKeyName(24, "10.ICO")
        Me.ImageList_tlb.Images.SetKeyName(25, "11.ICO")
        Me.ImageList_tlb.Images.SetKeyName(26, "HELP.ICO")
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
        Me.lnkImportExportMenu.Command = Me.cmdImportExportMenu
        Me.lnkImportExportMenu.Delimiter = True
        Me.lnkImportExportMenu.SortOrder = 2
        '
        'tlbSearch
        '
        Me.tlbSearch.Command = Me.cmdSearch
        Me.tlbSearch.Delimiter = True
        Me.tlbSearch.SortOrder = 3
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdFilterRow
        Me.C1CommandLink6.SortOrder = 4
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdLocate
        Me.C1CommandLink1.SortOrder = 5
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdMore
        Me.C1CommandLink7.SortOrder = 6
        '
        'tlbRefresh
        '
        Me.tlbRefresh.Command = Me.cmdRefresh
        Me.tlbRefresh.SortOrder = 7
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdFilterExpandMenu
        Me.C1CommandLink10.SortOrder = 8
        '
        'tlbNew
        '
        Me.tlbNew.Command = Me.cmdNew
        Me.tlbNew.Delimiter = True
        Me.tlbNew.SortOrder = 9
        Me.tlbNew.Text = "新增"
        '
        'tlbEdit
        '
        Me.tlbEdit.Command = Me.cmdEdit
        Me.tlbEdit.SortOrder = 10
        Me.tlbEdit.Text = "修改"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdBatchModi
        Me.C1CommandLink3.SortOrder = 11
        Me.C1CommandLink3.Text = "成批修改"
        '
        'tlbDelete
        '
        Me.tlbDelete.Command = Me.cmdDelete
        Me.tlbDelete.SortOrder = 12
        Me.tlbDelete.Text = "删除"
        '
        'tlbGridSet
        '
        Me.tlbGridSet.Command = Me.cmdGridSet
        Me.tlbGridSet.Delimiter = True
        Me.tlbGridSet.SortOrder = 13
        '
        'tlbOption
        '
        Me.tlbOption.Command = Me.cmdOption
        Me.tlbOption.SortOrder = 14
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdSelAll
        Me.C1CommandLink9.Delimiter = True
        Me.C1CommandLink9.SortOrder = 15
        '
        'tlbSelect
        '
        Me.tlbSelect.Command = Me.cmdSelect
        Me.tlbSelect.SortOrder = 16
        Me.tlbSelect.Text = "选定"
        '
        'C1CommandLink24
        '
        Me.C1CommandLink24.Command = Me.cmdHelp
        Me.C1CommandLink24.Delimiter = True
        Me.C1CommandLink24.SortOrder = 17
        '
        'tlbClose
        '
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.Delimiter = True
        Me.tlbClose.SortOrder = 18
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink11})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(3, 3)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(832, 19)
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.C1ContextMenu1
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblCommandName2)
        Me.TabPage3.Controls.Add(Me.btnDeleteEditorCommand)
        Me.TabPage3.Controls.Add(Me.btnEditEditorCommand)
        Me.TabPage3.Controls.Add(Me.btnAddEditorCommand)
        Me.TabPage3.Controls.Add(Me.GridCommand2)
        Me.TabPage3.Controls.Add(Me.C1CommandDock1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(838, 322)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "编辑窗口自定义命令"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lblCommandName2
        '
        Me.lblCommandName2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCommandName2.Location = New System.Drawing.Point(284, 301)
        Me.lblCommandName2.Name = "lblCommandName2"
        Me.lblCommandName2.Size = New System.Drawing.Size(337, 14)
        Me.lblCommandName2.TabIndex = 22
        '
        'btnDeleteEditorCommand
        '
        Me.btnDeleteEditorCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteEditorCommand.Location = New System.Drawing.Point(186, 296)
        Me.btnDeleteEditorCommand.Name = "btnDeleteEditorCommand"
        Me.btnDeleteEditorCommand.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteEditorCommand.TabIndex = 18
        Me.btnDeleteEditorCommand.Text = "删除命令"
        '
        'btnEditEditorCommand
        '
        Me.btnEditEditorCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditEditorCommand.Location = New System.Drawing.Point(96, 296)
        Me.btnEditEditorCommand.Name = "btnEditEditorCommand"
        Me.btnEditEditorCommand.Size = New System.Drawing.Size(75, 23)
        Me.btnEditEditorCommand.TabIndex = 17
        Me.btnEditEditorCommand.Text = "修改命令"
        '
        'btnAddEditorCommand
        '
        Me.btnAddEditorCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddEditorCommand.Location = New System.Drawing.Point(3, 296)
        Me.btnAddEditorCommand.Name = "btnAddEditorCommand"
        Me.btnAddEditorCommand.Size = New System.Drawing.Size(75, 23)
        Me.btnAddEditorCommand.TabIndex = 16
        Me.btnAddEditorCommand.Text = "新增命令"
        '
        'GridCommand2
        '
        Me.GridCommand2.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.GridCommand2.AllowEditing = True
        Me.GridCommand2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridCommand2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridCommand2.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridCommand2.ColumnInfo = resources.GetString("GridCommand2.ColumnInfo")
        Me.GridCommand2.DataOrderColumn = "FIndex"
        Me.GridCommand2.DB_Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GridCommand2.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridCommand2.FootStyleInfo = resources.GetString("GridCommand2.FootStyleInfo")
        Me.GridCommand2.Location = New System.Drawing.Point(0, 47)
        Me.GridCommand2.Modification = Easy.Win.EasyGrid.ModificationEnum.DeleteThenInsert
        Me.GridCommand2.Name = "GridCommand2"
        Me.GridCommand2.RowNumberCaption = "序号|"
        Me.GridCommand2.RowNumberWidth = 32
        Me.GridCommand2.ShowRowNumber = True
        Me.GridCommand2.Size = New System.Drawing.Size(838, 243)
        Me.GridCommand2.SourceString = ""
        Me.GridCommand2.StyleInfo = resources.GetString("GridCommand2.StyleInfo")
        Me.GridCommand2.TabIndex = 7
        Me.GridCommand2.UpdateTableName = "t_ItemCommand"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar2)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(838, 41)
        '
        'C1ToolBar2
        '
        Me.C1ToolBar2.AccessibleName = "Tool Bar"
        Me.C1ToolBar2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1ToolBar2.ButtonLayoutHorz = C1.Win.C1Command.ButtonLayoutEnum.TextBelow
        Me.C1ToolBar2.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar2.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink12, Me.tlbSave, Me.tlbTop, Me.tlbPrior, Me.tlbNext, Me.tlbEnd, Me.C1CommandLink13, Me.C1CommandLink14, Me.C1CommandLink15, Me.C1CommandLink16, Me.C1CommandLink17, Me.C1CommandLink18})
        Me.C1ToolBar2.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar2.Movable = False
        Me.C1ToolBar2.Name = "C1ToolBar2"
        Me.C1ToolBar2.Size = New System.Drawing.Size(471, 41)
        Me.C1ToolBar2.Text = "工具栏"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1CommandLink12.Command = Me.cmdAdd
        '
        'tlbSave
        '
        Me.tlbSave.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tlbSave.Command = Me.cmdSave
        Me.tlbSave.SortOrder = 1
        '
        'tlbTop
        '
        Me.tlbTop.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tlbTop.Command = Me.cmdMoveTop
        Me.tlbTop.Delimiter = True
        Me.tlbTop.SortOrder = 2
        '
        'tlbPrior
        '
        Me.tlbPrior.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tlbPrior.Command = Me.cmdMovePrior
        Me.tlbPrior.SortOrder = 3
        '
        'tlbNext
        '
        Me.tlbNext.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tlbNext.Command = Me.cmdMoveNext
        Me.tlbNext.SortOrder = 4
        '
        'tlbEnd
        '
        Me.tlbEnd.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tlbEnd.Command = Me.cmdEnd
        Me.tlbEnd.SortOrder = 5
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdLocate
        Me.C1CommandLink13.SortOrder = 6
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdCheck
        Me.C1CommandLink14.Delimiter = True
        Me.C1CommandLink14.SortOrder = 7
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdUnCheck
        Me.C1CommandLink15.Delimiter = True
        Me.C1CommandLink15.SortOrder = 8
        Me.C1CommandLink15.ToolTipText = "反审批"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdPreview
        Me.C1CommandLink16.Delimiter = True
        Me.C1CommandLink16.SortOrder = 9
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdPrintMenu
        Me.C1CommandLink17.SortOrder = 10
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1CommandLink18.Command = Me.cmdClose
        Me.C1CommandLink18.Delimiter = True
        Me.C1CommandLink18.SortOrder = 11
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(768, 137)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 27
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'FrmBasicClassEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(857, 605)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.txtParentCode)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbGroupTableName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "FrmBasicClassEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmBasicClassEdit"
        CType(Me.NumNodeLevels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
