Partial Class frmGridSet
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGridSet))
        Me.TabControl1 = New C1.Win.C1Command.C1DockingTab
        Me.TabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.grid = New EasyGrid
        Me.btnHideAll = New System.Windows.Forms.Button
        Me.btnShowAll = New System.Windows.Forms.Button
        Me.btnRemoveCol = New System.Windows.Forms.Button
        Me.TabPage2 = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblAlternateForeColor = New System.Windows.Forms.Label
        Me.btnResetAlternateForeColor = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.chkHighLightTransparent = New System.Windows.Forms.CheckBox
        Me.btnResetEmpyAreaBackColor = New System.Windows.Forms.Button
        Me.lblEmpyAreaBackColor = New System.Windows.Forms.Label
        Me.lblAlternateBackColor = New System.Windows.Forms.Label
        Me.btnResetAlternateBackColor = New System.Windows.Forms.Button
        Me.btnResetFixedBackColor = New System.Windows.Forms.Button
        Me.btnResetFixedForeColor = New System.Windows.Forms.Button
        Me.btnResetFooterBackColor = New System.Windows.Forms.Button
        Me.btnResetFooterForeColor = New System.Windows.Forms.Button
        Me.btnResetHighLightForeColor = New System.Windows.Forms.Button
        Me.btnResetHighLightBackColor = New System.Windows.Forms.Button
        Me.lblFixedBackColor = New System.Windows.Forms.Label
        Me.lblFixedForeColor = New System.Windows.Forms.Label
        Me.lblFooterBackColor = New System.Windows.Forms.Label
        Me.lblFooterForeColor = New System.Windows.Forms.Label
        Me.lblHighLightForeColor = New System.Windows.Forms.Label
        Me.lblHighLightBackColor = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.btnResetGridFont = New System.Windows.Forms.Button
        Me.numHeaderRowHeight = New System.Windows.Forms.NumericUpDown
        Me.txtFooter2Text = New System.Windows.Forms.TextBox
        Me.grpExtendCol = New System.Windows.Forms.GroupBox
        Me.rdoExtendCol0 = New System.Windows.Forms.RadioButton
        Me.cmbExtendCol = New Easy.Win.Input.ComboBox
        Me.rdoExtendCol1 = New System.Windows.Forms.RadioButton
        Me.rdoExtendCol3 = New System.Windows.Forms.RadioButton
        Me.rdoExtendCol2 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.numRowHeight = New System.Windows.Forms.NumericUpDown
        Me.txtFooter1Text = New System.Windows.Forms.TextBox
        Me.btnDynStyleMgr = New System.Windows.Forms.Button
        Me.chkAutoSizeRows = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.grpSubTotal = New System.Windows.Forms.GroupBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.rdoSubtotalPosition = New Easy.Win.Input.EasyRadioButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.PreviewGridSubtotal = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblGridFont = New System.Windows.Forms.Label
        Me.btnApp = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbGridStyleProj = New Easy.Win.Input.ComboBox
        Me.btnSaveAsStyle = New System.Windows.Forms.Button
        Me.btnDeleteStyle = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PreviewGrid = New EasyGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnHelp = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numHeaderRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpExtendCol.SuspendLayout()
        CType(Me.numRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSubTotal.SuspendLayout()
        CType(Me.PreviewGridSubtotal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(0, 32)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(736, 362)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabsSpacing = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel4)
        Me.TabPage1.Location = New System.Drawing.Point(1, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(734, 336)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "表格列"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.grid)
        Me.Panel4.Controls.Add(Me.btnHideAll)
        Me.Panel4.Controls.Add(Me.btnShowAll)
        Me.Panel4.Controls.Add(Me.btnRemoveCol)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(734, 336)
        Me.Panel4.TabIndex = 7
        '
        'grid
        '
        Me.grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.grid.AllowEditing = True
        Me.grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grid.ColumnInfo = resources.GetString("grid.ColumnInfo")
        Me.grid.DataOrderColumn = "FIndex"
        Me.grid.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.grid.FootStyleInfo = resources.GetString("grid.FootStyleInfo")
        Me.grid.HighLight = EasyGrid.HighLightEnum.Always
        Me.grid.Location = New System.Drawing.Point(2, 2)
        Me.grid.Name = "grid"
        Me.grid.RowNumberWidth = 32
        Me.grid.ShowRowNumber = True
        Me.grid.Size = New System.Drawing.Size(655, 333)
        Me.grid.SourceString = "Select * from t_gridstyleproj_col Where FGridID='@' And FProjName='@' And FLangu" & _
            "ageName='@' And FUserID=@ Order by FIndex"
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 3
        Me.grid.UpdateTableName = "t_gridstyleproj_col"
        '
        'btnHideAll
        '
        Me.btnHideAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHideAll.Location = New System.Drawing.Point(663, 32)
        Me.btnHideAll.Name = "btnHideAll"
        Me.btnHideAll.Size = New System.Drawing.Size(68, 23)
        Me.btnHideAll.TabIndex = 6
        Me.btnHideAll.Text = "全部隐藏"
        '
        'btnShowAll
        '
        Me.btnShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowAll.Location = New System.Drawing.Point(663, 3)
        Me.btnShowAll.Name = "btnShowAll"
        Me.btnShowAll.Size = New System.Drawing.Size(68, 23)
        Me.btnShowAll.TabIndex = 4
        Me.btnShowAll.Text = "全部显示"
        '
        'btnRemoveCol
        '
        Me.btnRemoveCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveCol.Location = New System.Drawing.Point(663, 79)
        Me.btnRemoveCol.Name = "btnRemoveCol"
        Me.btnRemoveCol.Size = New System.Drawing.Size(68, 23)
        Me.btnRemoveCol.TabIndex = 5
        Me.btnRemoveCol.Text = "删除列"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel3)
        Me.TabPage2.Location = New System.Drawing.Point(1, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(734, 336)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "表格体"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.btnResetGridFont)
        Me.Panel3.Controls.Add(Me.numHeaderRowHeight)
        Me.Panel3.Controls.Add(Me.txtFooter2Text)
        Me.Panel3.Controls.Add(Me.grpExtendCol)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.Label17)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.numRowHeight)
        Me.Panel3.Controls.Add(Me.txtFooter1Text)
        Me.Panel3.Controls.Add(Me.btnDynStyleMgr)
        Me.Panel3.Controls.Add(Me.chkAutoSizeRows)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.grpSubTotal)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.lblGridFont)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(734, 336)
        Me.Panel3.TabIndex = 21
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.lblAlternateForeColor)
        Me.GroupBox2.Controls.Add(Me.btnResetAlternateForeColor)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.chkHighLightTransparent)
        Me.GroupBox2.Controls.Add(Me.btnResetEmpyAreaBackColor)
        Me.GroupBox2.Controls.Add(Me.lblEmpyAreaBackColor)
        Me.GroupBox2.Controls.Add(Me.lblAlternateBackColor)
        Me.GroupBox2.Controls.Add(Me.btnResetAlternateBackColor)
        Me.GroupBox2.Controls.Add(Me.btnResetFixedBackColor)
        Me.GroupBox2.Controls.Add(Me.btnResetFixedForeColor)
        Me.GroupBox2.Controls.Add(Me.btnResetFooterBackColor)
        Me.GroupBox2.Controls.Add(Me.btnResetFooterForeColor)
        Me.GroupBox2.Controls.Add(Me.btnResetHighLightForeColor)
        Me.GroupBox2.Controls.Add(Me.btnResetHighLightBackColor)
        Me.GroupBox2.Controls.Add(Me.lblFixedBackColor)
        Me.GroupBox2.Controls.Add(Me.lblFixedForeColor)
        Me.GroupBox2.Controls.Add(Me.lblFooterBackColor)
        Me.GroupBox2.Controls.Add(Me.lblFooterForeColor)
        Me.GroupBox2.Controls.Add(Me.lblHighLightForeColor)
        Me.GroupBox2.Controls.Add(Me.lblHighLightBackColor)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 250)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "颜色"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(7, 157)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(114, 12)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "行交替前景色："
        '
        'lblAlternateForeColor
        '
        Me.lblAlternateForeColor.Location = New System.Drawing.Point(143, 155)
        Me.lblAlternateForeColor.Name = "lblAlternateForeColor"
        Me.lblAlternateForeColor.Size = New System.Drawing.Size(77, 17)
        Me.lblAlternateForeColor.TabIndex = 9
        '
        'btnResetAlternateForeColor
        '
        Me.btnResetAlternateForeColor.Location = New System.Drawing.Point(226, 152)
        Me.btnResetAlternateForeColor.Name = "btnResetAlternateForeColor"
        Me.btnResetAlternateForeColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetAlternateForeColor.TabIndex = 10
        Me.btnResetAlternateForeColor.Text = "默认"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(19, 110)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(114, 12)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "空白区颜色："
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(7, 134)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "行交替背景色："
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(19, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "表头背景色："
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(19, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(114, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "表头前景色："
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(19, 87)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "脚注前景色："
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(19, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "脚注背景色："
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(19, 203)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(114, 12)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "高亮前景色："
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(19, 181)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(114, 12)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "高亮背景色："
        '
        'chkHighLightTransparent
        '
        Me.chkHighLightTransparent.AutoSize = True
        Me.chkHighLightTransparent.Location = New System.Drawing.Point(20, 223)
        Me.chkHighLightTransparent.Name = "chkHighLightTransparent"
        Me.chkHighLightTransparent.Size = New System.Drawing.Size(120, 16)
        Me.chkHighLightTransparent.TabIndex = 7
        Me.chkHighLightTransparent.Text = "透明高亮背景显示"
        Me.chkHighLightTransparent.UseVisualStyleBackColor = True
        '
        'btnResetEmpyAreaBackColor
        '
        Me.btnResetEmpyAreaBackColor.Location = New System.Drawing.Point(226, 105)
        Me.btnResetEmpyAreaBackColor.Name = "btnResetEmpyAreaBackColor"
        Me.btnResetEmpyAreaBackColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetEmpyAreaBackColor.TabIndex = 4
        Me.btnResetEmpyAreaBackColor.Text = "默认"
        '
        'lblEmpyAreaBackColor
        '
        Me.lblEmpyAreaBackColor.Location = New System.Drawing.Point(143, 108)
        Me.lblEmpyAreaBackColor.Name = "lblEmpyAreaBackColor"
        Me.lblEmpyAreaBackColor.Size = New System.Drawing.Size(77, 17)
        Me.lblEmpyAreaBackColor.TabIndex = 5
        '
        'lblAlternateBackColor
        '
        Me.lblAlternateBackColor.Location = New System.Drawing.Point(143, 132)
        Me.lblAlternateBackColor.Name = "lblAlternateBackColor"
        Me.lblAlternateBackColor.Size = New System.Drawing.Size(77, 17)
        Me.lblAlternateBackColor.TabIndex = 2
        '
        'btnResetAlternateBackColor
        '
        Me.btnResetAlternateBackColor.Location = New System.Drawing.Point(226, 129)
        Me.btnResetAlternateBackColor.Name = "btnResetAlternateBackColor"
        Me.btnResetAlternateBackColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetAlternateBackColor.TabIndex = 5
        Me.btnResetAlternateBackColor.Text = "默认"
        '
        'btnResetFixedBackColor
        '
        Me.btnResetFixedBackColor.Location = New System.Drawing.Point(226, 13)
        Me.btnResetFixedBackColor.Name = "btnResetFixedBackColor"
        Me.btnResetFixedBackColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetFixedBackColor.TabIndex = 0
        Me.btnResetFixedBackColor.Text = "默认"
        '
        'btnResetFixedForeColor
        '
        Me.btnResetFixedForeColor.Location = New System.Drawing.Point(226, 36)
        Me.btnResetFixedForeColor.Name = "btnResetFixedForeColor"
        Me.btnResetFixedForeColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetFixedForeColor.TabIndex = 1
        Me.btnResetFixedForeColor.Text = "默认"
        '
        'btnResetFooterBackColor
        '
        Me.btnResetFooterBackColor.Location = New System.Drawing.Point(226, 59)
        Me.btnResetFooterBackColor.Name = "btnResetFooterBackColor"
        Me.btnResetFooterBackColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetFooterBackColor.TabIndex = 2
        Me.btnResetFooterBackColor.Text = "默认"
        '
        'btnResetFooterForeColor
        '
        Me.btnResetFooterForeColor.Location = New System.Drawing.Point(226, 82)
        Me.btnResetFooterForeColor.Name = "btnResetFooterForeColor"
        Me.btnResetFooterForeColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetFooterForeColor.TabIndex = 3
        Me.btnResetFooterForeColor.Text = "默认"
        '
        'btnResetHighLightForeColor
        '
        Me.btnResetHighLightForeColor.Location = New System.Drawing.Point(226, 200)
        Me.btnResetHighLightForeColor.Name = "btnResetHighLightForeColor"
        Me.btnResetHighLightForeColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetHighLightForeColor.TabIndex = 6
        Me.btnResetHighLightForeColor.Text = "默认"
        '
        'btnResetHighLightBackColor
        '
        Me.btnResetHighLightBackColor.Location = New System.Drawing.Point(226, 176)
        Me.btnResetHighLightBackColor.Name = "btnResetHighLightBackColor"
        Me.btnResetHighLightBackColor.Size = New System.Drawing.Size(56, 23)
        Me.btnResetHighLightBackColor.TabIndex = 6
        Me.btnResetHighLightBackColor.Text = "默认"
        '
        'lblFixedBackColor
        '
        Me.lblFixedBackColor.Location = New System.Drawing.Point(143, 16)
        Me.lblFixedBackColor.Name = "lblFixedBackColor"
        Me.lblFixedBackColor.Size = New System.Drawing.Size(77, 17)
        Me.lblFixedBackColor.TabIndex = 2
        '
        'lblFixedForeColor
        '
        Me.lblFixedForeColor.Location = New System.Drawing.Point(143, 39)
        Me.lblFixedForeColor.Name = "lblFixedForeColor"
        Me.lblFixedForeColor.Size = New System.Drawing.Size(77, 17)
        Me.lblFixedForeColor.TabIndex = 2
        '
        'lblFooterBackColor
        '
        Me.lblFooterBackColor.Location = New System.Drawing.Point(143, 62)
        Me.lblFooterBackColor.Name = "lblFooterBackColor"
        Me.lblFooterBackColor.Size = New System.Drawing.Size(77, 17)
        Me.lblFooterBackColor.TabIndex = 2
        '
        'lblFooterForeColor
        '
        Me.lblFooterForeColor.Location = New System.Drawing.Point(143, 85)
        Me.lblFooterForeColor.Name = "lblFooterForeColor"
        Me.lblFooterForeColor.Size = New System.Drawing.Size(77, 17)
        Me.lblFooterForeColor.TabIndex = 2
        '
        'lblHighLightForeColor
        '
        Me.lblHighLightForeColor.Location = New System.Drawing.Point(143, 203)
        Me.lblHighLightForeColor.Name = "lblHighLightForeColor"
        Me.lblHighLightForeColor.Size = New System.Drawing.Size(77, 17)
        Me.lblHighLightForeColor.TabIndex = 2
        '
        'lblHighLightBackColor
        '
        Me.lblHighLightBackColor.Location = New System.Drawing.Point(143, 179)
        Me.lblHighLightBackColor.Name = "lblHighLightBackColor"
        Me.lblHighLightBackColor.Size = New System.Drawing.Size(77, 17)
        Me.lblHighLightBackColor.TabIndex = 2
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(621, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(65, 12)
        Me.Label18.TabIndex = 20
        Me.Label18.Text = "表头行高："
        '
        'btnResetGridFont
        '
        Me.btnResetGridFont.Location = New System.Drawing.Point(228, 255)
        Me.btnResetGridFont.Name = "btnResetGridFont"
        Me.btnResetGridFont.Size = New System.Drawing.Size(56, 23)
        Me.btnResetGridFont.TabIndex = 3
        Me.btnResetGridFont.Text = "默认"
        '
        'numHeaderRowHeight
        '
        Me.numHeaderRowHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numHeaderRowHeight.Location = New System.Drawing.Point(690, 5)
        Me.numHeaderRowHeight.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numHeaderRowHeight.Name = "numHeaderRowHeight"
        Me.numHeaderRowHeight.Size = New System.Drawing.Size(38, 21)
        Me.numHeaderRowHeight.TabIndex = 19
        '
        'txtFooter2Text
        '
        Me.txtFooter2Text.Location = New System.Drawing.Point(84, 303)
        Me.txtFooter2Text.Name = "txtFooter2Text"
        Me.txtFooter2Text.Size = New System.Drawing.Size(120, 21)
        Me.txtFooter2Text.TabIndex = 7
        '
        'grpExtendCol
        '
        Me.grpExtendCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpExtendCol.Controls.Add(Me.rdoExtendCol0)
        Me.grpExtendCol.Controls.Add(Me.cmbExtendCol)
        Me.grpExtendCol.Controls.Add(Me.rdoExtendCol1)
        Me.grpExtendCol.Controls.Add(Me.rdoExtendCol3)
        Me.grpExtendCol.Controls.Add(Me.rdoExtendCol2)
        Me.grpExtendCol.Location = New System.Drawing.Point(310, 37)
        Me.grpExtendCol.Name = "grpExtendCol"
        Me.grpExtendCol.Size = New System.Drawing.Size(408, 48)
        Me.grpExtendCol.TabIndex = 18
        Me.grpExtendCol.TabStop = False
        Me.grpExtendCol.Text = "扩展表格列方式"
        '
        'rdoExtendCol0
        '
        Me.rdoExtendCol0.AutoSize = True
        Me.rdoExtendCol0.Checked = True
        Me.rdoExtendCol0.Location = New System.Drawing.Point(108, 0)
        Me.rdoExtendCol0.Name = "rdoExtendCol0"
        Me.rdoExtendCol0.Size = New System.Drawing.Size(59, 16)
        Me.rdoExtendCol0.TabIndex = 19
        Me.rdoExtendCol0.TabStop = True
        Me.rdoExtendCol0.Text = "不扩展"
        Me.rdoExtendCol0.UseVisualStyleBackColor = True
        '
        'cmbExtendCol
        '
        Me.cmbExtendCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbExtendCol.Connection = Nothing
        Me.cmbExtendCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExtendCol.FormattingEnabled = True
        Me.cmbExtendCol.Location = New System.Drawing.Point(316, 17)
        Me.cmbExtendCol.Name = "cmbExtendCol"
        Me.cmbExtendCol.Size = New System.Drawing.Size(86, 20)
        Me.cmbExtendCol.SourceString = Nothing
        Me.cmbExtendCol.TabIndex = 18
        '
        'rdoExtendCol1
        '
        Me.rdoExtendCol1.AutoSize = True
        Me.rdoExtendCol1.Location = New System.Drawing.Point(6, 20)
        Me.rdoExtendCol1.Name = "rdoExtendCol1"
        Me.rdoExtendCol1.Size = New System.Drawing.Size(95, 16)
        Me.rdoExtendCol1.TabIndex = 17
        Me.rdoExtendCol1.Text = "扩展最后一列"
        Me.rdoExtendCol1.UseVisualStyleBackColor = True
        '
        'rdoExtendCol3
        '
        Me.rdoExtendCol3.AutoSize = True
        Me.rdoExtendCol3.Location = New System.Drawing.Point(233, 18)
        Me.rdoExtendCol3.Name = "rdoExtendCol3"
        Me.rdoExtendCol3.Size = New System.Drawing.Size(83, 16)
        Me.rdoExtendCol3.TabIndex = 17
        Me.rdoExtendCol3.Text = "扩展指定列"
        Me.rdoExtendCol3.UseVisualStyleBackColor = True
        '
        'rdoExtendCol2
        '
        Me.rdoExtendCol2.AutoSize = True
        Me.rdoExtendCol2.Location = New System.Drawing.Point(108, 20)
        Me.rdoExtendCol2.Name = "rdoExtendCol2"
        Me.rdoExtendCol2.Size = New System.Drawing.Size(119, 16)
        Me.rdoExtendCol2.TabIndex = 17
        Me.rdoExtendCol2.Text = "按比例扩展所有列"
        Me.rdoExtendCol2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 281)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "脚注1名称："
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(455, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(41, 12)
        Me.Label17.TabIndex = 15
        Me.Label17.Text = "行高："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 305)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "脚注2名称："
        '
        'numRowHeight
        '
        Me.numRowHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numRowHeight.Location = New System.Drawing.Point(499, 5)
        Me.numRowHeight.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numRowHeight.Name = "numRowHeight"
        Me.numRowHeight.Size = New System.Drawing.Size(40, 21)
        Me.numRowHeight.TabIndex = 14
        '
        'txtFooter1Text
        '
        Me.txtFooter1Text.Location = New System.Drawing.Point(84, 279)
        Me.txtFooter1Text.Name = "txtFooter1Text"
        Me.txtFooter1Text.Size = New System.Drawing.Size(120, 21)
        Me.txtFooter1Text.TabIndex = 5
        '
        'btnDynStyleMgr
        '
        Me.btnDynStyleMgr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDynStyleMgr.Location = New System.Drawing.Point(316, 3)
        Me.btnDynStyleMgr.Name = "btnDynStyleMgr"
        Me.btnDynStyleMgr.Size = New System.Drawing.Size(134, 23)
        Me.btnDynStyleMgr.TabIndex = 13
        Me.btnDynStyleMgr.Text = "行动态样式管理"
        Me.btnDynStyleMgr.UseVisualStyleBackColor = True
        '
        'chkAutoSizeRows
        '
        Me.chkAutoSizeRows.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAutoSizeRows.AutoSize = True
        Me.chkAutoSizeRows.Location = New System.Drawing.Point(543, 7)
        Me.chkAutoSizeRows.Name = "chkAutoSizeRows"
        Me.chkAutoSizeRows.Size = New System.Drawing.Size(72, 16)
        Me.chkAutoSizeRows.TabIndex = 12
        Me.chkAutoSizeRows.Text = "自动行高"
        Me.chkAutoSizeRows.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(208, 283)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(95, 12)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "开头^居中;>靠右"
        '
        'grpSubTotal
        '
        Me.grpSubTotal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSubTotal.Controls.Add(Me.Label14)
        Me.grpSubTotal.Controls.Add(Me.rdoSubtotalPosition)
        Me.grpSubTotal.Controls.Add(Me.Label12)
        Me.grpSubTotal.Controls.Add(Me.PreviewGridSubtotal)
        Me.grpSubTotal.Location = New System.Drawing.Point(310, 91)
        Me.grpSubTotal.Name = "grpSubTotal"
        Me.grpSubTotal.Size = New System.Drawing.Size(408, 241)
        Me.grpSubTotal.TabIndex = 11
        Me.grpSubTotal.TabStop = False
        Me.grpSubTotal.Text = "分组合计行样式"
        Me.grpSubTotal.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 46)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(221, 12)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "鼠标双击下表对应合计行以设置其样式。"
        '
        'rdoSubtotalPosition
        '
        Me.rdoSubtotalPosition.DB_AutoPostBack = False
        Me.rdoSubtotalPosition.LabelText = "Label"
        Me.rdoSubtotalPosition.Location = New System.Drawing.Point(98, 20)
        Me.rdoSubtotalPosition.Name = "rdoSubtotalPosition"
        Me.rdoSubtotalPosition.OriginalValue = 0
        Me.rdoSubtotalPosition.RadioButtonInfo = "Name:;Text:在上方;Value:0" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:在下方;Value:1"
        Me.rdoSubtotalPosition.Size = New System.Drawing.Size(162, 21)
        Me.rdoSubtotalPosition.TabIndex = 14
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 12)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "合计行位置："
        '
        'PreviewGridSubtotal
        '
        Me.PreviewGridSubtotal.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.PreviewGridSubtotal.AllowEditing = False
        Me.PreviewGridSubtotal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviewGridSubtotal.ColumnInfo = "3,0,0,0,0,85,Columns:0{Width:100;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:79;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:93;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.PreviewGridSubtotal.Location = New System.Drawing.Point(6, 68)
        Me.PreviewGridSubtotal.Name = "PreviewGridSubtotal"
        Me.PreviewGridSubtotal.Rows.Count = 5
        Me.PreviewGridSubtotal.Rows.DefaultSize = 18
        Me.PreviewGridSubtotal.Rows.Fixed = 0
        Me.PreviewGridSubtotal.Size = New System.Drawing.Size(394, 167)
        Me.PreviewGridSubtotal.StyleInfo = resources.GetString("PreviewGridSubtotal.StyleInfo")
        Me.PreviewGridSubtotal.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.PreviewGridSubtotal.TabIndex = 9
        Me.PreviewGridSubtotal.Tree.Column = 0
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(2, 259)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 12)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "表格字体："
        '
        'lblGridFont
        '
        Me.lblGridFont.Location = New System.Drawing.Point(84, 256)
        Me.lblGridFont.Name = "lblGridFont"
        Me.lblGridFont.Size = New System.Drawing.Size(138, 20)
        Me.lblGridFont.TabIndex = 2
        Me.lblGridFont.Text = "字体示例"
        Me.lblGridFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnApp
        '
        Me.btnApp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApp.Location = New System.Drawing.Point(413, 105)
        Me.btnApp.Name = "btnApp"
        Me.btnApp.Size = New System.Drawing.Size(90, 23)
        Me.btnApp.TabIndex = 1
        Me.btnApp.Text = "应用(&A)"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(509, 105)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(635, 105)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "关闭(&C)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "方案："
        '
        'cmbGridStyleProj
        '
        Me.cmbGridStyleProj.Connection = Nothing
        Me.cmbGridStyleProj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGridStyleProj.Location = New System.Drawing.Point(75, 6)
        Me.cmbGridStyleProj.Name = "cmbGridStyleProj"
        Me.cmbGridStyleProj.Size = New System.Drawing.Size(242, 20)
        Me.cmbGridStyleProj.SourceString = Nothing
        Me.cmbGridStyleProj.TabIndex = 3
        '
        'btnSaveAsStyle
        '
        Me.btnSaveAsStyle.Location = New System.Drawing.Point(325, 6)
        Me.btnSaveAsStyle.Name = "btnSaveAsStyle"
        Me.btnSaveAsStyle.Size = New System.Drawing.Size(100, 23)
        Me.btnSaveAsStyle.TabIndex = 4
        Me.btnSaveAsStyle.Text = "另存为..."
        '
        'btnDeleteStyle
        '
        Me.btnDeleteStyle.Location = New System.Drawing.Point(431, 6)
        Me.btnDeleteStyle.Name = "btnDeleteStyle"
        Me.btnDeleteStyle.Size = New System.Drawing.Size(100, 23)
        Me.btnDeleteStyle.TabIndex = 5
        Me.btnDeleteStyle.Text = "删除当前方案"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.PreviewGrid)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(735, 96)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "预览"
        '
        'PreviewGrid
        '
        Me.PreviewGrid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me.PreviewGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviewGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.PreviewGrid.Col = -1
        Me.PreviewGrid.ColumnInfo = Nothing
        Me.PreviewGrid.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PreviewGrid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PreviewGrid.FootStyleInfo = resources.GetString("PreviewGrid.FootStyleInfo")
        Me.PreviewGrid.HighLight = EasyGrid.HighLightEnum.Always
        Me.PreviewGrid.Location = New System.Drawing.Point(6, 14)
        Me.PreviewGrid.Name = "PreviewGrid"
        Me.PreviewGrid.RowNumberWidth = 32
        Me.PreviewGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Column
        Me.PreviewGrid.ShowRowNumber = True
        Me.PreviewGrid.Size = New System.Drawing.Size(721, 76)
        Me.PreviewGrid.SourceString = ""
        Me.PreviewGrid.StyleInfo = resources.GetString("PreviewGrid.StyleInfo")
        Me.PreviewGrid.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Controls.Add(Me.cmbGridStyleProj)
        Me.Panel1.Controls.Add(Me.btnSaveAsStyle)
        Me.Panel1.Controls.Add(Me.btnDeleteStyle)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(737, 394)
        Me.Panel1.TabIndex = 10
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnHelp)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnApp)
        Me.Panel2.Controls.Add(Me.btnOk)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 398)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(737, 136)
        Me.Panel2.TabIndex = 11
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(242, 105)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(90, 23)
        Me.btnHelp.TabIndex = 10
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 394)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(737, 4)
        Me.Splitter1.TabIndex = 12
        Me.Splitter1.TabStop = False
        '
        'frmGridSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(737, 534)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGridSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "表格设置"
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numHeaderRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExtendCol.ResumeLayout(False)
        Me.grpExtendCol.PerformLayout()
        CType(Me.numRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSubTotal.ResumeLayout(False)
        Me.grpSubTotal.PerformLayout()
        CType(Me.PreviewGridSubtotal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
