Partial Class FrmGetParameter
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend QueryID As String
    Friend QueryType As ParameterTypeEnum
    Friend FilterParaDescFormat As String
    Friend Parameters As ParameterCollection

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Windows 窗体设计器生成的代码 "

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGetParameter))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("私有方案", 3, 3)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("共享方案", 4, 4)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEditProjName = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDeleteProj = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSaveAsProj = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSaveAsFilterExpand = New C1.Win.C1Command.C1Command
        Me.cmdFilterExpandMgr = New C1.Win.C1Command.C1Command
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tlbSave = New C1.Win.C1Command.C1CommandLink
        Me.tlbSaveAs = New C1.Win.C1Command.C1CommandLink
        Me.tlbDeleteProj = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.TabControlWhere = New C1.Win.C1Command.C1DockingTab
        Me.TabPageWhere = New C1.Win.C1Command.C1DockingTabPage
        Me.EasyDatePicker1 = New Easy.Win.Input.EasyDatePicker
        Me.EasyComboBox1 = New Easy.Win.Input.EasyComboBox
        Me.Grid = New EasyGrid
        Me.ParasFilter1 = New Easy.Win.EasyWhere.ParasFilter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.MultiSelector1 = New Easy.Win.EasyWhere.MultiSelector
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.TabControlWhere, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlWhere.SuspendLayout()
        Me.TabPageWhere.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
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
        Me.ImageList1.Images.SetKeyName(7, "")
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAsProj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteProj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditProjName)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAsFilterExpand)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterExpandMgr)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink3, Me.C1CommandLink2, Me.C1CommandLink1, Me.C1CommandLink4, Me.C1CommandLink5})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdEditProjName
        '
        'cmdEditProjName
        '
        Me.cmdEditProjName.ImageIndex = 6
        Me.cmdEditProjName.Name = "cmdEditProjName"
        Me.cmdEditProjName.Text = "修改方案名称"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdDeleteProj
        '
        'cmdDeleteProj
        '
        Me.cmdDeleteProj.ImageIndex = 2
        Me.cmdDeleteProj.Name = "cmdDeleteProj"
        Me.cmdDeleteProj.Text = "删除方案"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdSaveAsProj
        '
        'cmdSaveAsProj
        '
        Me.cmdSaveAsProj.ImageIndex = 1
        Me.cmdSaveAsProj.Name = "cmdSaveAsProj"
        Me.cmdSaveAsProj.Text = "另存为方案"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdSave
        '
        'cmdSave
        '
        Me.cmdSave.ImageIndex = 0
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "保存方案"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdSaveAsFilterExpand
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 4
        '
        'cmdSaveAsFilterExpand
        '
        Me.cmdSaveAsFilterExpand.ImageIndex = 7
        Me.cmdSaveAsFilterExpand.Name = "cmdSaveAsFilterExpand"
        Me.cmdSaveAsFilterExpand.Text = "另存为扩展菜单"
        '
        'cmdFilterExpandMgr
        '
        Me.cmdFilterExpandMgr.ImageIndex = 7
        Me.cmdFilterExpandMgr.Name = "cmdFilterExpandMgr"
        Me.cmdFilterExpandMgr.Text = "扩展菜单管理"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TreeView1)
        Me.Panel1.Controls.Add(Me.C1ToolBar1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(180, 486)
        Me.Panel1.TabIndex = 6
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(0, 24)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.ImageIndex = 3
        TreeNode1.Name = ""
        TreeNode1.SelectedImageIndex = 3
        TreeNode1.Text = "私有方案"
        TreeNode2.ImageIndex = 4
        TreeNode2.Name = ""
        TreeNode2.SelectedImageIndex = 4
        TreeNode2.Text = "共享方案"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(180, 462)
        Me.TreeView1.TabIndex = 4
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbSave, Me.tlbSaveAs, Me.tlbDeleteProj, Me.C1CommandLink6})
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(180, 24)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'tlbSave
        '
        Me.tlbSave.Command = Me.cmdSave
        '
        'tlbSaveAs
        '
        Me.tlbSaveAs.Command = Me.cmdSaveAsProj
        '
        'tlbDeleteProj
        '
        Me.tlbDeleteProj.Command = Me.cmdDeleteProj
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdFilterExpandMgr
        Me.C1CommandLink6.Delimiter = True
        Me.C1CommandLink6.SortOrder = 3
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(180, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 486)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'TabControlWhere
        '
        Me.TabControlWhere.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControlWhere.Controls.Add(Me.TabPageWhere)
        Me.TabControlWhere.Location = New System.Drawing.Point(1, 1)
        Me.TabControlWhere.Name = "TabControlWhere"
        Me.TabControlWhere.SelectedIndex = 0
        Me.TabControlWhere.Size = New System.Drawing.Size(464, 485)
        Me.TabControlWhere.TabIndex = 8
        Me.TabControlWhere.TabsSpacing = 0
        '
        'TabPageWhere
        '
        Me.TabPageWhere.Controls.Add(Me.MultiSelector1)
        Me.TabPageWhere.Controls.Add(Me.EasyDatePicker1)
        Me.TabPageWhere.Controls.Add(Me.EasyComboBox1)
        Me.TabPageWhere.Controls.Add(Me.Grid)
        Me.TabPageWhere.Controls.Add(Me.ParasFilter1)
        Me.TabPageWhere.Location = New System.Drawing.Point(1, 25)
        Me.TabPageWhere.Name = "TabPageWhere"
        Me.TabPageWhere.Size = New System.Drawing.Size(462, 459)
        Me.TabPageWhere.TabIndex = 0
        Me.TabPageWhere.Text = "参数"
        '
        'EasyDatePicker1
        '
        Me.EasyDatePicker1.DB_AutoPostBack = False
        Me.EasyDatePicker1.LabelBackColor = System.Drawing.Color.White
        Me.EasyDatePicker1.LabelForeColor = System.Drawing.Color.Black
        Me.EasyDatePicker1.LabelText = "Label"
        Me.EasyDatePicker1.Location = New System.Drawing.Point(146, 206)
        Me.EasyDatePicker1.Margin = New System.Windows.Forms.Padding(4)
        Me.EasyDatePicker1.Name = "EasyDatePicker1"
        Me.EasyDatePicker1.OriginalValue = Nothing
        Me.EasyDatePicker1.Size = New System.Drawing.Size(136, 21)
        Me.EasyDatePicker1.TabIndex = 2
        Me.EasyDatePicker1.Visible = False
        '
        'EasyComboBox1
        '
        Me.EasyComboBox1.ColumnInfo = resources.GetString("EasyComboBox1.ColumnInfo")
        Me.EasyComboBox1.DB_AutoPostBack = False
        Me.EasyComboBox1.LabelBackColor = System.Drawing.Color.White
        Me.EasyComboBox1.LabelForeColor = System.Drawing.Color.Black
        Me.EasyComboBox1.LabelText = "Label"
        Me.EasyComboBox1.Location = New System.Drawing.Point(162, 126)
        Me.EasyComboBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.EasyComboBox1.Name = "EasyComboBox1"
        Me.EasyComboBox1.OriginalValue = 0
        Me.EasyComboBox1.Size = New System.Drawing.Size(160, 21)
        Me.EasyComboBox1.TabIndex = 1
        Me.EasyComboBox1.Visible = False
        '
        'Grid
        '
        Me.Grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.Grid.AllowEditing = True
        Me.Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.Grid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.Grid.ColumnInfo = resources.GetString("Grid.ColumnInfo")
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.FocusAutoEdit = True
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = resources.GetString("Grid.FootStyleInfo")
        Me.Grid.Location = New System.Drawing.Point(0, 0)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 75
        Me.Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Default
        Me.Grid.Size = New System.Drawing.Size(462, 459)
        Me.Grid.SourceString = ""
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 0
        '
        'ParasFilter1
        '
        Me.ParasFilter1.AutoScroll = True
        Me.ParasFilter1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParasFilter1.FilterParaDescFormat = Nothing
        Me.ParasFilter1.Location = New System.Drawing.Point(0, 0)
        Me.ParasFilter1.Name = "ParasFilter1"
        Me.ParasFilter1.Parameters = Nothing
        Me.ParasFilter1.QueryID = Nothing
        Me.ParasFilter1.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Report
        Me.ParasFilter1.Size = New System.Drawing.Size(462, 459)
        Me.ParasFilter1.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnHelp)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnOk)
        Me.Panel2.Controls.Add(Me.TabControlWhere)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(184, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(541, 486)
        Me.Panel2.TabIndex = 9
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(473, 451)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(60, 23)
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(473, 51)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(473, 22)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(60, 23)
        Me.btnOk.TabIndex = 9
        Me.btnOk.Text = "确定(&O)"
        '
        'MultiSelector1
        '
        Me.MultiSelector1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MultiSelector1.Location = New System.Drawing.Point(99, 250)
        Me.MultiSelector1.Name = "MultiSelector1"
        Me.MultiSelector1.Size = New System.Drawing.Size(183, 20)
        Me.MultiSelector1.TabIndex = 4
        Me.MultiSelector1.Value = Nothing
        Me.MultiSelector1.Visible = False
        '
        'FrmGetParameter
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(725, 486)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGetParameter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查询"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.TabControlWhere, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlWhere.ResumeLayout(False)
        Me.TabPageWhere.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSaveAsProj As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEditProjName As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDeleteProj As C1.Win.C1Command.C1Command
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tlbSave As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbSaveAs As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbDeleteProj As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TabControlWhere As C1.Win.C1Command.C1DockingTab
    Friend WithEvents TabPageWhere As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents EasyDatePicker1 As Easy.Win.Input.EasyDatePicker
    Friend WithEvents EasyComboBox1 As Easy.Win.Input.EasyComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSaveAsFilterExpand As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFilterExpandMgr As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents ParasFilter1 As Easy.Win.EasyWhere.ParasFilter
    Friend WithEvents MultiSelector1 As Easy.Win.EasyWhere.MultiSelector
    Friend WithEvents Grid As EasyGrid
End Class
