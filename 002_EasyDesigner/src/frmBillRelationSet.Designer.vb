<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBillRelationSet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBillRelationSet))
        Me.cmbTemplate = New Easy.Win.Input.EasyComboBox
        Me.Grid = New Easy.Win.EasyGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1Command1 = New C1.Win.C1Command.C1Command
        Me.C1CommandMenu1 = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandMenu2 = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandMenu3 = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEdit = New C1.Win.C1Command.C1Command
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCancel = New C1.Win.C1Command.C1Command
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.C1CommandMenu4 = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddRel = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDeleteRel = New C1.Win.C1Command.C1Command
        Me.C1Command2 = New C1.Win.C1Command.C1Command
        Me.C1Command3 = New C1.Win.C1Command.C1Command
        Me.C1Command4 = New C1.Win.C1Command.C1Command
        Me.cmdHelpMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.chkShowHavRel = New System.Windows.Forms.CheckBox
        Me.StatusStrip1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbTemplate
        '
        Me.cmbTemplate.ColumnInfo = resources.GetString("cmbTemplate.ColumnInfo")
        Me.cmbTemplate.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[Date]
        Me.cmbTemplate.DB_AutoPostBack = False
        Me.cmbTemplate.LabelText = "Label"
        Me.cmbTemplate.Location = New System.Drawing.Point(184, 24)
        Me.cmbTemplate.Name = "cmbTemplate"
        Me.cmbTemplate.OriginalValue = "0"
        Me.cmbTemplate.Size = New System.Drawing.Size(200, 21)
        Me.cmbTemplate.TabIndex = 0
        Me.cmbTemplate.TextField = "FTemplateID"
        Me.cmbTemplate.ValueField = "FTemplateID"
        '
        'Grid
        '
        Me.Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.Grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.Grid.ColumnInfo = resources.GetString("Grid.ColumnInfo")
        Me.Grid.DataOrderColumn = "FOrder"
        Me.Grid.ExtendLastCol = True
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = resources.GetString("Grid.FootStyleInfo")
        Me.Grid.Location = New System.Drawing.Point(0, 48)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 40
        Me.Grid.ShowRowNumber = True
        Me.Grid.Size = New System.Drawing.Size(1024, 421)
        Me.Grid.SourceString = resources.GetString("Grid.SourceString")
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 1
        Me.Grid.UpdateTableName = "t_m_Rel_BillSet"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(141, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "项目："
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 472)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1027, 22)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(353, 17)
        Me.ToolStripStatusLabel1.Text = "当表外项关联时，可设置显示明细表内容，双击[显示表格]指定！"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(497, 17)
        Me.ToolStripStatusLabel2.Text = "过滤：@Report:ReportID @Query:QueryID @Para:Field=[Field] @Filter:表.Field=[Field]"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(4, 26)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton1.TabIndex = 7
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "单据"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(57, 26)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton2.TabIndex = 8
        Me.RadioButton2.Text = "基础资料"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandMenu2)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandMenu3)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandMenu4)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command2)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command3)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command4)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddRel)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteRel)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEdit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCancel)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelpMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'C1Command1
        '
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "New Command"
        '
        'C1CommandMenu1
        '
        Me.C1CommandMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink3})
        Me.C1CommandMenu1.HideNonRecentLinks = False
        Me.C1CommandMenu1.Name = "C1CommandMenu1"
        Me.C1CommandMenu1.Text = "New Command"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Text = "New Command"
        '
        'C1CommandMenu2
        '
        Me.C1CommandMenu2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink5})
        Me.C1CommandMenu2.HideNonRecentLinks = False
        Me.C1CommandMenu2.Name = "C1CommandMenu2"
        Me.C1CommandMenu2.Text = "New Command"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Text = "New Command"
        '
        'C1CommandMenu3
        '
        Me.C1CommandMenu3.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink9, Me.C1CommandLink16, Me.C1CommandLink18, Me.C1CommandLink17, Me.C1CommandLink10})
        Me.C1CommandMenu3.HideNonRecentLinks = False
        Me.C1CommandMenu3.Name = "C1CommandMenu3"
        Me.C1CommandMenu3.Text = "文件(&F)"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdExport
        '
        'cmdExport
        '
        Me.cmdExport.ImageIndex = 5
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "导入与导出"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdEdit
        Me.C1CommandLink16.Delimiter = True
        Me.C1CommandLink16.SortOrder = 1
        '
        'cmdEdit
        '
        Me.cmdEdit.ImageIndex = 0
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Text = "修改"
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdCancel
        Me.C1CommandLink18.SortOrder = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.ImageIndex = 3
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "取消"
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdSave
        Me.C1CommandLink17.SortOrder = 3
        '
        'cmdSave
        '
        Me.cmdSave.ImageIndex = 4
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "保存"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdClose
        Me.C1CommandLink10.Delimiter = True
        Me.C1CommandLink10.SortOrder = 4
        '
        'cmdClose
        '
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'C1CommandMenu4
        '
        Me.C1CommandMenu4.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink6, Me.C1CommandLink11})
        Me.C1CommandMenu4.HideNonRecentLinks = False
        Me.C1CommandMenu4.Name = "C1CommandMenu4"
        Me.C1CommandMenu4.Text = "编辑(&E)"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdAddRel
        '
        'cmdAddRel
        '
        Me.cmdAddRel.ImageIndex = 1
        Me.cmdAddRel.Name = "cmdAddRel"
        Me.cmdAddRel.Text = "添加关联项"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdDeleteRel
        Me.C1CommandLink11.SortOrder = 1
        '
        'cmdDeleteRel
        '
        Me.cmdDeleteRel.ImageIndex = 2
        Me.cmdDeleteRel.Name = "cmdDeleteRel"
        Me.cmdDeleteRel.Text = "删除关联项"
        '
        'C1Command2
        '
        Me.C1Command2.Name = "C1Command2"
        Me.C1Command2.Text = "更改数据连接"
        '
        'C1Command3
        '
        Me.C1Command3.ImageIndex = 6
        Me.C1Command3.Name = "C1Command3"
        Me.C1Command3.Text = "添加项目"
        '
        'C1Command4
        '
        Me.C1Command4.ImageIndex = 7
        Me.C1Command4.Name = "C1Command4"
        Me.C1Command4.Text = "删除项目"
        '
        'cmdHelpMenu
        '
        Me.cmdHelpMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink12})
        Me.cmdHelpMenu.HideNonRecentLinks = False
        Me.cmdHelpMenu.Name = "cmdHelpMenu"
        Me.cmdHelpMenu.Text = "帮助(&H)"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdHelp
        '
        'cmdHelp
        '
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelp.Text = "帮助(&H)"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "12.ICO")
        Me.ImageList1.Images.SetKeyName(1, "48.ICO")
        Me.ImageList1.Images.SetKeyName(2, "tEDelete.ico")
        Me.ImageList1.Images.SetKeyName(3, "tEUndo.ico")
        Me.ImageList1.Images.SetKeyName(4, "46.ICO")
        Me.ImageList1.Images.SetKeyName(5, "export.ico")
        Me.ImageList1.Images.SetKeyName(6, "DATACTRL.ICO")
        Me.ImageList1.Images.SetKeyName(7, "NODC.ICO")
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink4, Me.C1CommandLink13})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(1027, 19)
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.C1CommandMenu3
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.C1CommandMenu4
        Me.C1CommandLink4.SortOrder = 1
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdHelpMenu
        Me.C1CommandLink13.SortOrder = 2
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLayoutVert = C1.Win.C1Command.ButtonLayoutEnum.NoLayout
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink15, Me.C1CommandLink14, Me.C1CommandLink19, Me.C1CommandLink20, Me.C1CommandLink21, Me.C1CommandLink22})
        Me.C1ToolBar1.Location = New System.Drawing.Point(474, 24)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(434, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdEdit
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdCancel
        Me.C1CommandLink14.SortOrder = 1
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdSave
        Me.C1CommandLink19.SortOrder = 2
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Command = Me.cmdAddRel
        Me.C1CommandLink20.Delimiter = True
        Me.C1CommandLink20.SortOrder = 3
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.Command = Me.cmdDeleteRel
        Me.C1CommandLink21.SortOrder = 4
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdClose
        Me.C1CommandLink22.Delimiter = True
        Me.C1CommandLink22.SortOrder = 5
        '
        'chkShowHavRel
        '
        Me.chkShowHavRel.AutoSize = True
        Me.chkShowHavRel.Location = New System.Drawing.Point(390, 26)
        Me.chkShowHavRel.Name = "chkShowHavRel"
        Me.chkShowHavRel.Size = New System.Drawing.Size(84, 16)
        Me.chkShowHavRel.TabIndex = 9
        Me.chkShowHavRel.Text = "有关联项的"
        Me.chkShowHavRel.UseVisualStyleBackColor = True
        '
        'frmBillRelationSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1027, 494)
        Me.Controls.Add(Me.chkShowHavRel)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.cmbTemplate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBillRelationSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "项目关联项设置"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbTemplate As Easy.Win.Input.EasyComboBox
    Friend WithEvents Grid As Easy.Win.EasyGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandMenu1 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandMenu2 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandMenu3 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandMenu4 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command2 As C1.Win.C1Command.C1Command
    Friend WithEvents C1Command3 As C1.Win.C1Command.C1Command
    Friend WithEvents C1Command4 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAddRel As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDeleteRel As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEdit As C1.Win.C1Command.C1Command
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCancel As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink20 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink21 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink22 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdHelpMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents chkShowHavRel As System.Windows.Forms.CheckBox
End Class
