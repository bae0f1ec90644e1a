<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSkinsSet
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbSkinProj = New System.Windows.Forms.ComboBox
        Me.chkProjIsDefault = New System.Windows.Forms.CheckBox
        Me.chkProjVisible = New System.Windows.Forms.CheckBox
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1CommandMenu1 = New C1.Win.C1Command.C1CommandMenu
        Me.C1Command1 = New C1.Win.C1Command.C1Command
        Me.C1Command2 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.MainFormTopImage = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New Easy.Win.MainMenu.MainMenu
        Me.NavigationPanel1 = New Easy.Win.MainMenu.NavigationPanel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbToolLookAndFeel = New System.Windows.Forms.ComboBox
        Me.btnGetMenuBackColor = New System.Windows.Forms.Button
        Me.btnGetPanelBackColor = New System.Windows.Forms.Button
        Me.btnGetMainImage1 = New System.Windows.Forms.Button
        Me.btnGetMainImage2 = New System.Windows.Forms.Button
        Me.btnGetMainImage3 = New System.Windows.Forms.Button
        Me.btnClearImage = New System.Windows.Forms.Button
        Me.清除横幅图片ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.清除树型菜单按钮图片ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.清除树型菜单右侧图片ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tp_MainWin = New C1.Win.C1Command.C1DockingTabPage
        Me.PreviewGrid = New Easy.Win.EasyGrid
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblGridFixedBackColor = New System.Windows.Forms.Label
        Me.btnGridResetFixedBackColor = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblGridFixedForeColor = New System.Windows.Forms.Label
        Me.btnGridResetFixedForeColor = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblGridFooterBackColor = New System.Windows.Forms.Label
        Me.btnGridResetFooterBackColor = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblGridFooterForeColor = New System.Windows.Forms.Label
        Me.btnGridResetFooterForeColor = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblGridHighLightBackColor = New System.Windows.Forms.Label
        Me.btnGridResetHighLightBackColor = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblGridHighLightForeColor = New System.Windows.Forms.Label
        Me.btnGridResetHighLightForeColor = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblGridEmpyAreaBackColor = New System.Windows.Forms.Label
        Me.btnGridResetEmpyAreaBackColor = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblGridAlternateBackColor = New System.Windows.Forms.Label
        Me.btnGridResetAlternateBackColor = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblGridAlternateForeColor = New System.Windows.Forms.Label
        Me.btnGridResetAlternateForeColor = New System.Windows.Forms.Button
        Me.tp_Grid = New C1.Win.C1Command.C1DockingTabPage
        Me.lblFormBackColor = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnSetFormBackColor = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbButtonFlatStyle = New System.Windows.Forms.ComboBox
        Me.btnButtonStyleSample = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnBorderColor = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnMouseDownBackColor = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.btnMouseOverBackColor = New System.Windows.Forms.Button
        Me.grpFlatAppearance = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.cmbTabControlStyle = New System.Windows.Forms.ComboBox
        Me.chkTabHotTrack = New System.Windows.Forms.CheckBox
        Me.chkSelectedTabBold = New System.Windows.Forms.CheckBox
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage
        Me.C1DockingTabSample = New C1.Win.C1Command.C1DockingTab
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.cmbBorderStyle = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.lblEditorFocusBackColor = New System.Windows.Forms.Label
        Me.btnSetEditorFocusBackColor = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.cmbIrisSkin2 = New Easy.Win.Input.ComboBox
        Me.tp_Other = New C1.Win.C1Command.C1DockingTabPage
        Me.picFlag = New System.Windows.Forms.PictureBox
        Me.lblProgramName = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.groupLogin = New System.Windows.Forms.GroupBox
        Me.lblGroupBox1Back = New System.Windows.Forms.Label
        Me.pnlLoginForm = New System.Windows.Forms.Panel
        Me.btnChgLoginFormBackImg = New System.Windows.Forms.Button
        Me.btnClearLoginFormBackImg = New System.Windows.Forms.Button
        Me.btnSetProgramNameForeColor = New System.Windows.Forms.Button
        Me.chkCancelLogoImage = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.numProgramName_Left = New System.Windows.Forms.NumericUpDown
        Me.tp_Login = New C1.Win.C1Command.C1DockingTabPage
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnSaveAs = New System.Windows.Forms.Button
        Me.btnEditName = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainFormTopImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTabSample, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numProgramName_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.tp_MainWin.SuspendLayout()
        Me.tp_Grid.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpFlatAppearance.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.C1DockingTabSample.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tp_Other.SuspendLayout()
        Me.groupLogin.SuspendLayout()
        Me.pnlLoginForm.SuspendLayout()
        Me.tp_Login.SuspendLayout()
        Me.C1DockingTab1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 12)
        Me.Label1.Text = "皮肤方案："
        '
        'cmbSkinProj
        '
        Me.cmbSkinProj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSkinProj.FormattingEnabled = True
        Me.cmbSkinProj.Location = New System.Drawing.Point(77, 12)
        Me.cmbSkinProj.Name = "cmbSkinProj"
        Me.cmbSkinProj.Size = New System.Drawing.Size(180, 20)
        Me.cmbSkinProj.TabIndex = 0
        '
        'chkProjIsDefault
        '
        Me.chkProjIsDefault.AutoSize = True
        Me.chkProjIsDefault.Location = New System.Drawing.Point(275, 14)
        Me.chkProjIsDefault.Name = "chkProjIsDefault"
        Me.chkProjIsDefault.Size = New System.Drawing.Size(72, 16)
        Me.chkProjIsDefault.Text = "默认皮肤"
        Me.chkProjIsDefault.UseVisualStyleBackColor = True
        Me.chkProjIsDefault.TabIndex = 1
        '
        'chkProjVisible
        '
        Me.chkProjVisible.AutoSize = True
        Me.chkProjVisible.Location = New System.Drawing.Point(365, 14)
        Me.chkProjVisible.Name = "chkProjVisible"
        Me.chkProjVisible.Size = New System.Drawing.Size(72, 16)
        Me.chkProjVisible.Text = "用户可选"
        Me.chkProjVisible.UseVisualStyleBackColor = True
        Me.chkProjVisible.TabIndex = 2
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command2)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1CommandMenu1
        '
        Me.C1CommandMenu1.Name = "C1CommandMenu1"
        Me.C1CommandMenu1.Text = "文件(&F)"
        '
        'C1Command1
        '
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "新建"
        '
        'C1Command2
        '
        Me.C1Command2.Name = "C1Command2"
        Me.C1Command2.Text = "保存"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.C1CommandMenu1
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1CommandLink4.Command = Me.C1Command1
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1CommandLink5.Command = Me.C1Command2
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.Add(Me.C1CommandLink1)
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(378, 24)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink4)
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink5)
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(378, 25)
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 74)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(378, 25)
        '
        'MainFormTopImage
        '
        Me.MainFormTopImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MainFormTopImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainFormTopImage.Location = New System.Drawing.Point(0, 24)
        Me.MainFormTopImage.Name = "MainFormTopImage"
        Me.MainFormTopImage.Size = New System.Drawing.Size(378, 50)
        Me.MainFormTopImage.TabStop = False
        Me.MainFormTopImage.TabIndex = 3
        '
        'MainMenu1
        '
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(150, 229)
        '
        'NavigationPanel1
        '
        Me.NavigationPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavigationPanel1.Location = New System.Drawing.Point(150, 0)
        Me.NavigationPanel1.Name = "NavigationPanel1"
        Me.NavigationPanel1.Size = New System.Drawing.Size(228, 229)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.NavigationPanel1)
        Me.Panel2.Controls.Add(Me.MainMenu1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 99)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(378, 229)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.C1CommandDock1)
        Me.Panel1.Controls.Add(Me.MainFormTopImage)
        Me.Panel1.Controls.Add(Me.C1MainMenu1)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(380, 330)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(400, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 12)
        Me.Label3.Text = "菜单样式："
        '
        'cmbToolLookAndFeel
        '
        Me.cmbToolLookAndFeel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToolLookAndFeel.FormattingEnabled = True
        Me.cmbToolLookAndFeel.Items.AddRange(New Object() {"Default", "Classic"})
        Me.cmbToolLookAndFeel.Location = New System.Drawing.Point(400, 30)
        Me.cmbToolLookAndFeel.Name = "cmbToolLookAndFeel"
        Me.cmbToolLookAndFeel.Size = New System.Drawing.Size(190, 20)
        Me.cmbToolLookAndFeel.TabIndex = 4
        '
        'btnGetMenuBackColor
        '
        Me.btnGetMenuBackColor.Location = New System.Drawing.Point(400, 66)
        Me.btnGetMenuBackColor.Name = "btnGetMenuBackColor"
        Me.btnGetMenuBackColor.Size = New System.Drawing.Size(190, 23)
        Me.btnGetMenuBackColor.Text = "菜单及工具栏颜色..."
        Me.btnGetMenuBackColor.UseVisualStyleBackColor = True
        Me.btnGetMenuBackColor.TabIndex = 5
        '
        'btnGetPanelBackColor
        '
        Me.btnGetPanelBackColor.Location = New System.Drawing.Point(400, 96)
        Me.btnGetPanelBackColor.Name = "btnGetPanelBackColor"
        Me.btnGetPanelBackColor.Size = New System.Drawing.Size(190, 23)
        Me.btnGetPanelBackColor.Text = "导航面板颜色..."
        Me.btnGetPanelBackColor.UseVisualStyleBackColor = True
        Me.btnGetPanelBackColor.TabIndex = 6
        '
        'btnGetMainImage1
        '
        Me.btnGetMainImage1.Location = New System.Drawing.Point(400, 136)
        Me.btnGetMainImage1.Name = "btnGetMainImage1"
        Me.btnGetMainImage1.Size = New System.Drawing.Size(190, 23)
        Me.btnGetMainImage1.Text = "横幅图片..."
        Me.btnGetMainImage1.UseVisualStyleBackColor = True
        Me.btnGetMainImage1.TabIndex = 7
        '
        'btnGetMainImage2
        '
        Me.btnGetMainImage2.Location = New System.Drawing.Point(400, 166)
        Me.btnGetMainImage2.Name = "btnGetMainImage2"
        Me.btnGetMainImage2.Size = New System.Drawing.Size(190, 23)
        Me.btnGetMainImage2.Text = "树型菜单按钮图片..."
        Me.btnGetMainImage2.UseVisualStyleBackColor = True
        Me.btnGetMainImage2.TabIndex = 8
        '
        'btnGetMainImage3
        '
        Me.btnGetMainImage3.Location = New System.Drawing.Point(400, 196)
        Me.btnGetMainImage3.Name = "btnGetMainImage3"
        Me.btnGetMainImage3.Size = New System.Drawing.Size(190, 23)
        Me.btnGetMainImage3.Text = "树型菜单右侧图片..."
        Me.btnGetMainImage3.UseVisualStyleBackColor = True
        Me.btnGetMainImage3.TabIndex = 9
        '
        'btnClearImage
        '
        Me.btnClearImage.Location = New System.Drawing.Point(400, 226)
        Me.btnClearImage.Name = "btnClearImage"
        Me.btnClearImage.Size = New System.Drawing.Size(190, 23)
        Me.btnClearImage.Text = "清除图片"
        Me.btnClearImage.UseVisualStyleBackColor = True
        Me.btnClearImage.TabIndex = 10
        '
        '清除横幅图片ToolStripMenuItem
        '
        Me.清除横幅图片ToolStripMenuItem.Name = "清除横幅图片ToolStripMenuItem"
        Me.清除横幅图片ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.清除横幅图片ToolStripMenuItem.Text = "清除横幅图片"
        '
        '清除树型菜单按钮图片ToolStripMenuItem
        '
        Me.清除树型菜单按钮图片ToolStripMenuItem.Name = "清除树型菜单按钮图片ToolStripMenuItem"
        Me.清除树型菜单按钮图片ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.清除树型菜单按钮图片ToolStripMenuItem.Text = "清除树型菜单按钮图片"
        '
        '清除树型菜单右侧图片ToolStripMenuItem
        '
        Me.清除树型菜单右侧图片ToolStripMenuItem.Name = "清除树型菜单右侧图片ToolStripMenuItem"
        Me.清除树型菜单右侧图片ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.清除树型菜单右侧图片ToolStripMenuItem.Text = "清除树型菜单右侧图片"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.清除横幅图片ToolStripMenuItem, Me.清除树型菜单按钮图片ToolStripMenuItem, Me.清除树型菜单右侧图片ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(197, 70)
        '
        'tp_MainWin
        '
        Me.tp_MainWin.Controls.Add(Me.Panel1)
        Me.tp_MainWin.Controls.Add(Me.Label3)
        Me.tp_MainWin.Controls.Add(Me.cmbToolLookAndFeel)
        Me.tp_MainWin.Controls.Add(Me.btnGetMenuBackColor)
        Me.tp_MainWin.Controls.Add(Me.btnGetPanelBackColor)
        Me.tp_MainWin.Controls.Add(Me.btnGetMainImage1)
        Me.tp_MainWin.Controls.Add(Me.btnGetMainImage2)
        Me.tp_MainWin.Controls.Add(Me.btnGetMainImage3)
        Me.tp_MainWin.Controls.Add(Me.btnClearImage)
        Me.tp_MainWin.Location = New System.Drawing.Point(4, 22)
        Me.tp_MainWin.Name = "tp_MainWin"
        Me.tp_MainWin.Size = New System.Drawing.Size(608, 342)
        Me.tp_MainWin.Text = "主窗口"
        '
        'PreviewGrid
        '
        Me.PreviewGrid.ColumnInfo = "Name:Col1;FieldName:Col1;Caption:名称;FieldType:1;BackColor:-1;ForeColor:-16777216;Width:100;Visible:True;AllowResizing:True;AllowSorting:True;AllowEditing:False;HeaderAlign:4;TextAlign:1;Update:False;DBKey:False" & vbTab & "Name:Col2;FieldName:Col2;Caption:数量;FieldType:2;BackColor:-1;ForeColor:-16777216;Width:80;Visible:True;AllowResizing:True;AllowSorting:True;AllowEditing:False;HeaderAlign:4;TextAlign:7;Update:False;DBKey:False"
        Me.PreviewGrid.Location = New System.Drawing.Point(6, 6)
        Me.PreviewGrid.Name = "PreviewGrid"
        Me.PreviewGrid.ShowFooter = True
        Me.PreviewGrid.ShowRowNumber = True
        Me.PreviewGrid.Size = New System.Drawing.Size(300, 330)
        Me.PreviewGrid.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(320, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 12)
        Me.Label4.Text = "固定行列背景色："
        '
        'lblGridFixedBackColor
        '
        Me.lblGridFixedBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridFixedBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridFixedBackColor.Location = New System.Drawing.Point(430, 12)
        Me.lblGridFixedBackColor.Name = "lblGridFixedBackColor"
        Me.lblGridFixedBackColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetFixedBackColor
        '
        Me.btnGridResetFixedBackColor.Location = New System.Drawing.Point(480, 11)
        Me.btnGridResetFixedBackColor.Name = "btnGridResetFixedBackColor"
        Me.btnGridResetFixedBackColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetFixedBackColor.Text = "默认"
        Me.btnGridResetFixedBackColor.UseVisualStyleBackColor = True
        Me.btnGridResetFixedBackColor.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(320, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 12)
        Me.Label5.Text = "固定行列前景色："
        '
        'lblGridFixedForeColor
        '
        Me.lblGridFixedForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridFixedForeColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridFixedForeColor.Location = New System.Drawing.Point(430, 46)
        Me.lblGridFixedForeColor.Name = "lblGridFixedForeColor"
        Me.lblGridFixedForeColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetFixedForeColor
        '
        Me.btnGridResetFixedForeColor.Location = New System.Drawing.Point(480, 45)
        Me.btnGridResetFixedForeColor.Name = "btnGridResetFixedForeColor"
        Me.btnGridResetFixedForeColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetFixedForeColor.Text = "默认"
        Me.btnGridResetFixedForeColor.UseVisualStyleBackColor = True
        Me.btnGridResetFixedForeColor.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(320, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 12)
        Me.Label6.Text = "合计行背景色："
        '
        'lblGridFooterBackColor
        '
        Me.lblGridFooterBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridFooterBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridFooterBackColor.Location = New System.Drawing.Point(430, 80)
        Me.lblGridFooterBackColor.Name = "lblGridFooterBackColor"
        Me.lblGridFooterBackColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetFooterBackColor
        '
        Me.btnGridResetFooterBackColor.Location = New System.Drawing.Point(480, 79)
        Me.btnGridResetFooterBackColor.Name = "btnGridResetFooterBackColor"
        Me.btnGridResetFooterBackColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetFooterBackColor.Text = "默认"
        Me.btnGridResetFooterBackColor.UseVisualStyleBackColor = True
        Me.btnGridResetFooterBackColor.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(320, 118)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 12)
        Me.Label7.Text = "合计行前景色："
        '
        'lblGridFooterForeColor
        '
        Me.lblGridFooterForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridFooterForeColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridFooterForeColor.Location = New System.Drawing.Point(430, 114)
        Me.lblGridFooterForeColor.Name = "lblGridFooterForeColor"
        Me.lblGridFooterForeColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetFooterForeColor
        '
        Me.btnGridResetFooterForeColor.Location = New System.Drawing.Point(480, 113)
        Me.btnGridResetFooterForeColor.Name = "btnGridResetFooterForeColor"
        Me.btnGridResetFooterForeColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetFooterForeColor.Text = "默认"
        Me.btnGridResetFooterForeColor.UseVisualStyleBackColor = True
        Me.btnGridResetFooterForeColor.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(320, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 12)
        Me.Label8.Text = "选定行背景色："
        '
        'lblGridHighLightBackColor
        '
        Me.lblGridHighLightBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridHighLightBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridHighLightBackColor.Location = New System.Drawing.Point(430, 148)
        Me.lblGridHighLightBackColor.Name = "lblGridHighLightBackColor"
        Me.lblGridHighLightBackColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetHighLightBackColor
        '
        Me.btnGridResetHighLightBackColor.Location = New System.Drawing.Point(480, 147)
        Me.btnGridResetHighLightBackColor.Name = "btnGridResetHighLightBackColor"
        Me.btnGridResetHighLightBackColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetHighLightBackColor.Text = "默认"
        Me.btnGridResetHighLightBackColor.UseVisualStyleBackColor = True
        Me.btnGridResetHighLightBackColor.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(320, 186)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 12)
        Me.Label9.Text = "选定行前景色："
        '
        'lblGridHighLightForeColor
        '
        Me.lblGridHighLightForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridHighLightForeColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridHighLightForeColor.Location = New System.Drawing.Point(430, 182)
        Me.lblGridHighLightForeColor.Name = "lblGridHighLightForeColor"
        Me.lblGridHighLightForeColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetHighLightForeColor
        '
        Me.btnGridResetHighLightForeColor.Location = New System.Drawing.Point(480, 181)
        Me.btnGridResetHighLightForeColor.Name = "btnGridResetHighLightForeColor"
        Me.btnGridResetHighLightForeColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetHighLightForeColor.Text = "默认"
        Me.btnGridResetHighLightForeColor.UseVisualStyleBackColor = True
        Me.btnGridResetHighLightForeColor.TabIndex = 17
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(320, 220)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 12)
        Me.Label14.Text = "空白区背景色："
        '
        'lblGridEmpyAreaBackColor
        '
        Me.lblGridEmpyAreaBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridEmpyAreaBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridEmpyAreaBackColor.Location = New System.Drawing.Point(430, 216)
        Me.lblGridEmpyAreaBackColor.Name = "lblGridEmpyAreaBackColor"
        Me.lblGridEmpyAreaBackColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetEmpyAreaBackColor
        '
        Me.btnGridResetEmpyAreaBackColor.Location = New System.Drawing.Point(480, 215)
        Me.btnGridResetEmpyAreaBackColor.Name = "btnGridResetEmpyAreaBackColor"
        Me.btnGridResetEmpyAreaBackColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetEmpyAreaBackColor.Text = "默认"
        Me.btnGridResetEmpyAreaBackColor.UseVisualStyleBackColor = True
        Me.btnGridResetEmpyAreaBackColor.TabIndex = 18
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(320, 254)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 12)
        Me.Label15.Text = "交替行背景色："
        '
        'lblGridAlternateBackColor
        '
        Me.lblGridAlternateBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridAlternateBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridAlternateBackColor.Location = New System.Drawing.Point(430, 250)
        Me.lblGridAlternateBackColor.Name = "lblGridAlternateBackColor"
        Me.lblGridAlternateBackColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetAlternateBackColor
        '
        Me.btnGridResetAlternateBackColor.Location = New System.Drawing.Point(480, 249)
        Me.btnGridResetAlternateBackColor.Name = "btnGridResetAlternateBackColor"
        Me.btnGridResetAlternateBackColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetAlternateBackColor.Text = "默认"
        Me.btnGridResetAlternateBackColor.UseVisualStyleBackColor = True
        Me.btnGridResetAlternateBackColor.TabIndex = 19
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(320, 288)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 12)
        Me.Label16.Text = "交替行前景色："
        '
        'lblGridAlternateForeColor
        '
        Me.lblGridAlternateForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridAlternateForeColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGridAlternateForeColor.Location = New System.Drawing.Point(430, 284)
        Me.lblGridAlternateForeColor.Name = "lblGridAlternateForeColor"
        Me.lblGridAlternateForeColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnGridResetAlternateForeColor
        '
        Me.btnGridResetAlternateForeColor.Location = New System.Drawing.Point(480, 283)
        Me.btnGridResetAlternateForeColor.Name = "btnGridResetAlternateForeColor"
        Me.btnGridResetAlternateForeColor.Size = New System.Drawing.Size(60, 23)
        Me.btnGridResetAlternateForeColor.Text = "默认"
        Me.btnGridResetAlternateForeColor.UseVisualStyleBackColor = True
        Me.btnGridResetAlternateForeColor.TabIndex = 20
        '
        'tp_Grid
        '
        Me.tp_Grid.Controls.Add(Me.PreviewGrid)
        Me.tp_Grid.Controls.Add(Me.Label4)
        Me.tp_Grid.Controls.Add(Me.lblGridFixedBackColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetFixedBackColor)
        Me.tp_Grid.Controls.Add(Me.Label5)
        Me.tp_Grid.Controls.Add(Me.lblGridFixedForeColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetFixedForeColor)
        Me.tp_Grid.Controls.Add(Me.Label6)
        Me.tp_Grid.Controls.Add(Me.lblGridFooterBackColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetFooterBackColor)
        Me.tp_Grid.Controls.Add(Me.Label7)
        Me.tp_Grid.Controls.Add(Me.lblGridFooterForeColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetFooterForeColor)
        Me.tp_Grid.Controls.Add(Me.Label8)
        Me.tp_Grid.Controls.Add(Me.lblGridHighLightBackColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetHighLightBackColor)
        Me.tp_Grid.Controls.Add(Me.Label9)
        Me.tp_Grid.Controls.Add(Me.lblGridHighLightForeColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetHighLightForeColor)
        Me.tp_Grid.Controls.Add(Me.Label14)
        Me.tp_Grid.Controls.Add(Me.lblGridEmpyAreaBackColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetEmpyAreaBackColor)
        Me.tp_Grid.Controls.Add(Me.Label15)
        Me.tp_Grid.Controls.Add(Me.lblGridAlternateBackColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetAlternateBackColor)
        Me.tp_Grid.Controls.Add(Me.Label16)
        Me.tp_Grid.Controls.Add(Me.lblGridAlternateForeColor)
        Me.tp_Grid.Controls.Add(Me.btnGridResetAlternateForeColor)
        Me.tp_Grid.Location = New System.Drawing.Point(4, 22)
        Me.tp_Grid.Name = "tp_Grid"
        Me.tp_Grid.Size = New System.Drawing.Size(608, 342)
        Me.tp_Grid.Text = "表格"
        '
        'lblFormBackColor
        '
        Me.lblFormBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFormBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFormBackColor.Location = New System.Drawing.Point(72, 20)
        Me.lblFormBackColor.Name = "lblFormBackColor"
        Me.lblFormBackColor.Size = New System.Drawing.Size(40, 21)
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 12)
        Me.Label11.Text = "背景色："
        '
        'btnSetFormBackColor
        '
        Me.btnSetFormBackColor.Location = New System.Drawing.Point(118, 19)
        Me.btnSetFormBackColor.Name = "btnSetFormBackColor"
        Me.btnSetFormBackColor.Size = New System.Drawing.Size(30, 23)
        Me.btnSetFormBackColor.Text = "..."
        Me.btnSetFormBackColor.UseVisualStyleBackColor = True
        Me.btnSetFormBackColor.TabIndex = 21
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.lblFormBackColor)
        Me.GroupBox1.Controls.Add(Me.btnSetFormBackColor)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 56)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "窗体"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 12)
        Me.Label2.Text = "样式："
        '
        'cmbButtonFlatStyle
        '
        Me.cmbButtonFlatStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbButtonFlatStyle.FormattingEnabled = True
        Me.cmbButtonFlatStyle.Items.AddRange(New Object() {"Flat", "Popup", "Standard", "System"})
        Me.cmbButtonFlatStyle.Location = New System.Drawing.Point(60, 20)
        Me.cmbButtonFlatStyle.Name = "cmbButtonFlatStyle"
        Me.cmbButtonFlatStyle.Size = New System.Drawing.Size(110, 20)
        Me.cmbButtonFlatStyle.TabIndex = 22
        '
        'btnButtonStyleSample
        '
        Me.btnButtonStyleSample.Location = New System.Drawing.Point(60, 50)
        Me.btnButtonStyleSample.Name = "btnButtonStyleSample"
        Me.btnButtonStyleSample.Size = New System.Drawing.Size(110, 23)
        Me.btnButtonStyleSample.Text = "示例按钮"
        Me.btnButtonStyleSample.UseVisualStyleBackColor = True
        Me.btnButtonStyleSample.TabIndex = 23
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(36, 12)
        Me.Label10.Text = "边框："
        '
        'btnBorderColor
        '
        Me.btnBorderColor.Location = New System.Drawing.Point(60, 19)
        Me.btnBorderColor.Name = "btnBorderColor"
        Me.btnBorderColor.Size = New System.Drawing.Size(80, 23)
        Me.btnBorderColor.Text = "颜色..."
        Me.btnBorderColor.UseVisualStyleBackColor = True
        Me.btnBorderColor.TabIndex = 24
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 54)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 12)
        Me.Label12.Text = "按下时："
        '
        'btnMouseDownBackColor
        '
        Me.btnMouseDownBackColor.Location = New System.Drawing.Point(60, 49)
        Me.btnMouseDownBackColor.Name = "btnMouseDownBackColor"
        Me.btnMouseDownBackColor.Size = New System.Drawing.Size(80, 23)
        Me.btnMouseDownBackColor.Text = "颜色..."
        Me.btnMouseDownBackColor.UseVisualStyleBackColor = True
        Me.btnMouseDownBackColor.TabIndex = 25
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 84)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 12)
        Me.Label13.Text = "悬停时："
        '
        'btnMouseOverBackColor
        '
        Me.btnMouseOverBackColor.Location = New System.Drawing.Point(60, 79)
        Me.btnMouseOverBackColor.Name = "btnMouseOverBackColor"
        Me.btnMouseOverBackColor.Size = New System.Drawing.Size(80, 23)
        Me.btnMouseOverBackColor.Text = "颜色..."
        Me.btnMouseOverBackColor.UseVisualStyleBackColor = True
        Me.btnMouseOverBackColor.TabIndex = 26
        '
        'grpFlatAppearance
        '
        Me.grpFlatAppearance.Controls.Add(Me.Label10)
        Me.grpFlatAppearance.Controls.Add(Me.btnBorderColor)
        Me.grpFlatAppearance.Controls.Add(Me.Label12)
        Me.grpFlatAppearance.Controls.Add(Me.btnMouseDownBackColor)
        Me.grpFlatAppearance.Controls.Add(Me.Label13)
        Me.grpFlatAppearance.Controls.Add(Me.btnMouseOverBackColor)
        Me.grpFlatAppearance.Location = New System.Drawing.Point(12, 82)
        Me.grpFlatAppearance.Name = "grpFlatAppearance"
        Me.grpFlatAppearance.Size = New System.Drawing.Size(158, 112)
        Me.grpFlatAppearance.TabStop = False
        Me.grpFlatAppearance.Text = "平面外观"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmbButtonFlatStyle)
        Me.GroupBox2.Controls.Add(Me.btnButtonStyleSample)
        Me.GroupBox2.Controls.Add(Me.grpFlatAppearance)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(180, 204)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "按钮"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(36, 12)
        Me.Label17.Text = "样式："
        '
        'cmbTabControlStyle
        '
        Me.cmbTabControlStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTabControlStyle.FormattingEnabled = True
        Me.cmbTabControlStyle.Items.AddRange(New Object() {"Default", "Classic"})
        Me.cmbTabControlStyle.Location = New System.Drawing.Point(60, 20)
        Me.cmbTabControlStyle.Name = "cmbTabControlStyle"
        Me.cmbTabControlStyle.Size = New System.Drawing.Size(110, 20)
        Me.cmbTabControlStyle.TabIndex = 27
        '
        'chkTabHotTrack
        '
        Me.chkTabHotTrack.AutoSize = True
        Me.chkTabHotTrack.Location = New System.Drawing.Point(190, 22)
        Me.chkTabHotTrack.Name = "chkTabHotTrack"
        Me.chkTabHotTrack.Size = New System.Drawing.Size(96, 16)
        Me.chkTabHotTrack.Text = "鼠标悬停高亮"
        Me.chkTabHotTrack.UseVisualStyleBackColor = True
        Me.chkTabHotTrack.TabIndex = 28
        '
        'chkSelectedTabBold
        '
        Me.chkSelectedTabBold.AutoSize = True
        Me.chkSelectedTabBold.Location = New System.Drawing.Point(300, 22)
        Me.chkSelectedTabBold.Name = "chkSelectedTabBold"
        Me.chkSelectedTabBold.Size = New System.Drawing.Size(96, 16)
        Me.chkSelectedTabBold.Text = "选定标签加粗"
        Me.chkSelectedTabBold.UseVisualStyleBackColor = True
        Me.chkSelectedTabBold.TabIndex = 29
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(4, 22)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(384, 54)
        Me.C1DockingTabPage1.Text = "标签一"
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(4, 22)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(384, 54)
        Me.C1DockingTabPage2.Text = "标签二"
        '
        'C1DockingTabSample
        '
        Me.C1DockingTabSample.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTabSample.Controls.Add(Me.C1DockingTabPage2)
        Me.C1DockingTabSample.Location = New System.Drawing.Point(12, 48)
        Me.C1DockingTabSample.Name = "C1DockingTabSample"
        Me.C1DockingTabSample.Size = New System.Drawing.Size(392, 80)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.cmbTabControlStyle)
        Me.GroupBox3.Controls.Add(Me.chkTabHotTrack)
        Me.GroupBox3.Controls.Add(Me.chkSelectedTabBold)
        Me.GroupBox3.Controls.Add(Me.C1DockingTabSample)
        Me.GroupBox3.Location = New System.Drawing.Point(196, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(410, 136)
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "标签栏"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 24)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(60, 12)
        Me.Label18.Text = "边框样式："
        '
        'cmbBorderStyle
        '
        Me.cmbBorderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderStyle.FormattingEnabled = True
        Me.cmbBorderStyle.Items.AddRange(New Object() {"None", "FixedSingle", "Fixed3D"})
        Me.cmbBorderStyle.Location = New System.Drawing.Point(84, 20)
        Me.cmbBorderStyle.Name = "cmbBorderStyle"
        Me.cmbBorderStyle.Size = New System.Drawing.Size(110, 20)
        Me.cmbBorderStyle.TabIndex = 30
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(210, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(108, 12)
        Me.Label19.Text = "当前编辑区背景色："
        '
        'lblEditorFocusBackColor
        '
        Me.lblEditorFocusBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEditorFocusBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEditorFocusBackColor.Location = New System.Drawing.Point(324, 20)
        Me.lblEditorFocusBackColor.Name = "lblEditorFocusBackColor"
        Me.lblEditorFocusBackColor.Size = New System.Drawing.Size(40, 21)
        '
        'btnSetEditorFocusBackColor
        '
        Me.btnSetEditorFocusBackColor.Location = New System.Drawing.Point(370, 19)
        Me.btnSetEditorFocusBackColor.Name = "btnSetEditorFocusBackColor"
        Me.btnSetEditorFocusBackColor.Size = New System.Drawing.Size(30, 23)
        Me.btnSetEditorFocusBackColor.Text = "..."
        Me.btnSetEditorFocusBackColor.UseVisualStyleBackColor = True
        Me.btnSetEditorFocusBackColor.TabIndex = 31
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.cmbBorderStyle)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.lblEditorFocusBackColor)
        Me.GroupBox4.Controls.Add(Me.btnSetEditorFocusBackColor)
        Me.GroupBox4.Location = New System.Drawing.Point(196, 148)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(410, 56)
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "编辑控件"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(208, 226)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(60, 12)
        Me.Label20.Text = "边缘皮肤："
        '
        'cmbIrisSkin2
        '
        Me.cmbIrisSkin2.Location = New System.Drawing.Point(280, 222)
        Me.cmbIrisSkin2.Name = "cmbIrisSkin2"
        Me.cmbIrisSkin2.Size = New System.Drawing.Size(180, 20)
        Me.cmbIrisSkin2.TabIndex = 32
        '
        'tp_Other
        '
        Me.tp_Other.Controls.Add(Me.GroupBox1)
        Me.tp_Other.Controls.Add(Me.GroupBox2)
        Me.tp_Other.Controls.Add(Me.GroupBox3)
        Me.tp_Other.Controls.Add(Me.GroupBox4)
        Me.tp_Other.Controls.Add(Me.Label20)
        Me.tp_Other.Controls.Add(Me.cmbIrisSkin2)
        Me.tp_Other.Location = New System.Drawing.Point(4, 22)
        Me.tp_Other.Name = "tp_Other"
        Me.tp_Other.Size = New System.Drawing.Size(608, 342)
        Me.tp_Other.Text = "其它"
        '
        'picFlag
        '
        Me.picFlag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFlag.Location = New System.Drawing.Point(12, 12)
        Me.picFlag.Name = "picFlag"
        Me.picFlag.Size = New System.Drawing.Size(48, 48)
        Me.picFlag.TabStop = False
        Me.picFlag.TabIndex = 33
        '
        'lblProgramName
        '
        Me.lblProgramName.AutoSize = True
        Me.lblProgramName.BackColor = System.Drawing.Color.Transparent
        Me.lblProgramName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblProgramName.ForeColor = System.Drawing.Color.Indigo
        Me.lblProgramName.Location = New System.Drawing.Point(232, 24)
        Me.lblProgramName.Name = "lblProgramName"
        Me.lblProgramName.Size = New System.Drawing.Size(80, 16)
        Me.lblProgramName.Text = "程序名称"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(16, 28)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(60, 12)
        Me.Label21.Text = "用户名称："
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(16, 58)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 12)
        Me.Label22.Text = "用户密码："
        '
        'groupLogin
        '
        Me.groupLogin.Controls.Add(Me.Label21)
        Me.groupLogin.Controls.Add(Me.Label22)
        Me.groupLogin.Location = New System.Drawing.Point(40, 96)
        Me.groupLogin.Name = "groupLogin"
        Me.groupLogin.Size = New System.Drawing.Size(300, 100)
        Me.groupLogin.TabStop = False
        Me.groupLogin.Text = "登录"
        '
        'lblGroupBox1Back
        '
        Me.lblGroupBox1Back.Location = New System.Drawing.Point(30, 86)
        Me.lblGroupBox1Back.Name = "lblGroupBox1Back"
        Me.lblGroupBox1Back.Size = New System.Drawing.Size(320, 120)
        '
        'pnlLoginForm
        '
        Me.pnlLoginForm.Controls.Add(Me.groupLogin)
        Me.pnlLoginForm.Controls.Add(Me.lblGroupBox1Back)
        Me.pnlLoginForm.Controls.Add(Me.lblProgramName)
        Me.pnlLoginForm.Controls.Add(Me.picFlag)
        Me.pnlLoginForm.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlLoginForm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLoginForm.Location = New System.Drawing.Point(6, 6)
        Me.pnlLoginForm.Name = "pnlLoginForm"
        Me.pnlLoginForm.Size = New System.Drawing.Size(380, 230)
        '
        'btnChgLoginFormBackImg
        '
        Me.btnChgLoginFormBackImg.Location = New System.Drawing.Point(400, 6)
        Me.btnChgLoginFormBackImg.Name = "btnChgLoginFormBackImg"
        Me.btnChgLoginFormBackImg.Size = New System.Drawing.Size(190, 23)
        Me.btnChgLoginFormBackImg.Text = "背景图片..."
        Me.btnChgLoginFormBackImg.UseVisualStyleBackColor = True
        Me.btnChgLoginFormBackImg.TabIndex = 34
        '
        'btnClearLoginFormBackImg
        '
        Me.btnClearLoginFormBackImg.Location = New System.Drawing.Point(400, 36)
        Me.btnClearLoginFormBackImg.Name = "btnClearLoginFormBackImg"
        Me.btnClearLoginFormBackImg.Size = New System.Drawing.Size(190, 23)
        Me.btnClearLoginFormBackImg.Text = "清除背景图片"
        Me.btnClearLoginFormBackImg.UseVisualStyleBackColor = True
        Me.btnClearLoginFormBackImg.TabIndex = 35
        '
        'btnSetProgramNameForeColor
        '
        Me.btnSetProgramNameForeColor.Location = New System.Drawing.Point(400, 66)
        Me.btnSetProgramNameForeColor.Name = "btnSetProgramNameForeColor"
        Me.btnSetProgramNameForeColor.Size = New System.Drawing.Size(190, 23)
        Me.btnSetProgramNameForeColor.Text = "程序名颜色..."
        Me.btnSetProgramNameForeColor.UseVisualStyleBackColor = True
        Me.btnSetProgramNameForeColor.TabIndex = 36
        '
        'chkCancelLogoImage
        '
        Me.chkCancelLogoImage.AutoSize = True
        Me.chkCancelLogoImage.Location = New System.Drawing.Point(400, 102)
        Me.chkCancelLogoImage.Name = "chkCancelLogoImage"
        Me.chkCancelLogoImage.Size = New System.Drawing.Size(96, 16)
        Me.chkCancelLogoImage.Text = "取消LOGO图片"
        Me.chkCancelLogoImage.UseVisualStyleBackColor = True
        Me.chkCancelLogoImage.TabIndex = 37
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(400, 132)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(72, 12)
        Me.Label23.Text = "程序名位置："
        '
        'numProgramName_Left
        '
        Me.numProgramName_Left.Location = New System.Drawing.Point(480, 128)
        Me.numProgramName_Left.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numProgramName_Left.Name = "numProgramName_Left"
        Me.numProgramName_Left.Size = New System.Drawing.Size(110, 21)
        Me.numProgramName_Left.TabIndex = 38
        '
        'tp_Login
        '
        Me.tp_Login.Controls.Add(Me.pnlLoginForm)
        Me.tp_Login.Controls.Add(Me.btnChgLoginFormBackImg)
        Me.tp_Login.Controls.Add(Me.btnClearLoginFormBackImg)
        Me.tp_Login.Controls.Add(Me.btnSetProgramNameForeColor)
        Me.tp_Login.Controls.Add(Me.chkCancelLogoImage)
        Me.tp_Login.Controls.Add(Me.Label23)
        Me.tp_Login.Controls.Add(Me.numProgramName_Left)
        Me.tp_Login.Location = New System.Drawing.Point(4, 22)
        Me.tp_Login.Name = "tp_Login"
        Me.tp_Login.Size = New System.Drawing.Size(608, 342)
        Me.tp_Login.Text = "登录窗口"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.tp_MainWin)
        Me.C1DockingTab1.Controls.Add(Me.tp_Grid)
        Me.C1DockingTab1.Controls.Add(Me.tp_Other)
        Me.C1DockingTab1.Controls.Add(Me.tp_Login)
        Me.C1DockingTab1.Location = New System.Drawing.Point(12, 40)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(616, 368)
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 418)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(72, 23)
        Me.btnSave.Text = "保存(&S)"
        Me.btnSave.UseVisualStyleBackColor = True
        Me.btnSave.TabIndex = 39
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(89, 418)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(72, 23)
        Me.btnSaveAs.Text = "另存为(&A)..."
        Me.btnSaveAs.UseVisualStyleBackColor = True
        Me.btnSaveAs.TabIndex = 40
        '
        'btnEditName
        '
        Me.btnEditName.Location = New System.Drawing.Point(166, 418)
        Me.btnEditName.Name = "btnEditName"
        Me.btnEditName.Size = New System.Drawing.Size(72, 23)
        Me.btnEditName.Text = "改名(&R)..."
        Me.btnEditName.UseVisualStyleBackColor = True
        Me.btnEditName.TabIndex = 41
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(243, 418)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(72, 23)
        Me.btnDelete.Text = "删除(&D)"
        Me.btnDelete.UseVisualStyleBackColor = True
        Me.btnDelete.TabIndex = 42
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(320, 418)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(72, 23)
        Me.btnImport.Text = "导入(&I)..."
        Me.btnImport.UseVisualStyleBackColor = True
        Me.btnImport.TabIndex = 43
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(397, 418)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(72, 23)
        Me.btnExport.Text = "导出(&E)..."
        Me.btnExport.UseVisualStyleBackColor = True
        Me.btnExport.TabIndex = 44
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(474, 418)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(72, 23)
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        Me.btnHelp.TabIndex = 45
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(551, 418)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(72, 23)
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.TabIndex = 46
        '
        'frmSkinsSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(640, 452)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnEditName)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.chkProjVisible)
        Me.Controls.Add(Me.chkProjIsDefault)
        Me.Controls.Add(Me.cmbSkinProj)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSkinsSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "皮肤设置"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainFormTopImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTabSample, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFlag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numProgramName_Left, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.tp_Login.ResumeLayout(False)
        Me.tp_Login.PerformLayout()
        Me.pnlLoginForm.ResumeLayout(False)
        Me.pnlLoginForm.PerformLayout()
        Me.groupLogin.ResumeLayout(False)
        Me.groupLogin.PerformLayout()
        Me.tp_Other.ResumeLayout(False)
        Me.tp_Other.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.C1DockingTabSample.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpFlatAppearance.ResumeLayout(False)
        Me.grpFlatAppearance.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tp_Grid.ResumeLayout(False)
        Me.tp_Grid.PerformLayout()
        Me.tp_MainWin.ResumeLayout(False)
        Me.tp_MainWin.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnGridResetEmpyAreaBackColor As System.Windows.Forms.Button
    Friend WithEvents lblGridEmpyAreaBackColor As System.Windows.Forms.Label
    Friend WithEvents lblGridAlternateBackColor As System.Windows.Forms.Label
    Friend WithEvents btnGridResetAlternateBackColor As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnGridResetFixedBackColor As System.Windows.Forms.Button
    Friend WithEvents btnGridResetFixedForeColor As System.Windows.Forms.Button
    Friend WithEvents btnGridResetFooterBackColor As System.Windows.Forms.Button
    Friend WithEvents btnGridResetFooterForeColor As System.Windows.Forms.Button
    Friend WithEvents btnGridResetHighLightBackColor As System.Windows.Forms.Button
    Friend WithEvents lblGridFixedBackColor As System.Windows.Forms.Label
    Friend WithEvents lblGridFixedForeColor As System.Windows.Forms.Label
    Friend WithEvents lblGridFooterBackColor As System.Windows.Forms.Label
    Friend WithEvents lblGridFooterForeColor As System.Windows.Forms.Label
    Friend WithEvents lblGridHighLightBackColor As System.Windows.Forms.Label
    Friend WithEvents PreviewGrid As Easy.Win.EasyGrid
    Friend WithEvents tp_MainWin As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents NavigationPanel1 As Easy.Win.MainMenu.NavigationPanel
    Friend WithEvents MainMenu1 As Easy.Win.MainMenu.MainMenu
    Friend WithEvents MainFormTopImage As System.Windows.Forms.PictureBox
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnGetMenuBackColor As System.Windows.Forms.Button
    Friend WithEvents cmbToolLookAndFeel As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnGetMainImage1 As System.Windows.Forms.Button
    Friend WithEvents btnGetMainImage2 As System.Windows.Forms.Button
    Friend WithEvents btnGetMainImage3 As System.Windows.Forms.Button
    Friend WithEvents btnGetPanelBackColor As System.Windows.Forms.Button
    Friend WithEvents tp_Other As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents lblFormBackColor As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnButtonStyleSample As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbButtonFlatStyle As System.Windows.Forms.ComboBox
    Friend WithEvents grpFlatAppearance As System.Windows.Forms.GroupBox
    Friend WithEvents btnMouseOverBackColor As System.Windows.Forms.Button
    Friend WithEvents btnMouseDownBackColor As System.Windows.Forms.Button
    Friend WithEvents btnBorderColor As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents C1CommandMenu1 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1Command2 As C1.Win.C1Command.C1Command
    Friend WithEvents btnClearImage As System.Windows.Forms.Button
    Friend WithEvents 清除横幅图片ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清除树型菜单按钮图片ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清除树型菜单右侧图片ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGridResetHighLightForeColor As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnGridResetAlternateForeColor As System.Windows.Forms.Button
    Friend WithEvents tp_Grid As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnSetFormBackColor As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnSetEditorFocusBackColor As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents btnChgLoginFormBackImg As System.Windows.Forms.Button
    Friend WithEvents btnClearLoginFormBackImg As System.Windows.Forms.Button
    Friend WithEvents btnSetProgramNameForeColor As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents tp_Login As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents btnEditName As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
