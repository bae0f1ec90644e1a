Partial Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGetWhere))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("私有方案", 3, 3)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("共享方案", 4, 4)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSaveAsProj = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEditProjName = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDeleteProj = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSaveAsFilterExpand = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdFilterExpandMgr = New C1.Win.C1Command.C1Command
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tlbSave = New C1.Win.C1Command.C1CommandLink
        Me.tlbSaveAs = New C1.Win.C1Command.C1CommandLink
        Me.tlbDeleteProj = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl1 = New C1.Win.C1Command.C1DockingTab
        Me.tbpWhere = New C1.Win.C1Command.C1DockingTabPage
        Me.TabControlWhere = New C1.Win.C1Command.C1DockingTab
        Me.TabPageWhere = New C1.Win.C1Command.C1DockingTabPage
        Me.GridWhere = New EasyGrid
        Me.tbpOrderBy = New C1.Win.C1Command.C1DockingTabPage
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAddOrder = New System.Windows.Forms.Button
        Me.btnRemoveOrder = New System.Windows.Forms.Button
        Me.gridFields = New EasyGrid
        Me.gridOrderByFields = New EasyGrid
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnHelp = New System.Windows.Forms.Button
        Me.pnlEditbtn = New System.Windows.Forms.Panel
        Me.btnAddRow = New System.Windows.Forms.Button
        Me.btnInserRow = New System.Windows.Forms.Button
        Me.btnEmpty = New System.Windows.Forms.Button
        Me.btnDeleteRow = New System.Windows.Forms.Button
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tbpWhere.SuspendLayout()
        CType(Me.TabControlWhere, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlWhere.SuspendLayout()
        Me.TabPageWhere.SuspendLayout()
        Me.tbpOrderBy.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlEditbtn.SuspendLayout()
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
        Me.ImageList1.Images.SetKeyName(7, "items.ico")
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink4, Me.C1CommandLink3, Me.C1CommandLink2, Me.C1CommandLink6})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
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
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdSaveAsFilterExpand
        Me.C1CommandLink6.Delimiter = True
        Me.C1CommandLink6.SortOrder = 4
        '
        'cmdSaveAsFilterExpand
        '
        Me.cmdSaveAsFilterExpand.ImageIndex = 7
        Me.cmdSaveAsFilterExpand.Name = "cmdSaveAsFilterExpand"
        Me.cmdSaveAsFilterExpand.Text = "另存为扩展菜单"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAsProj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteProj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditProjName)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterExpandMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAsFilterExpand)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdFilterExpandMgr
        '
        Me.cmdFilterExpandMgr.ImageIndex = 7
        Me.cmdFilterExpandMgr.Name = "cmdFilterExpandMgr"
        Me.cmdFilterExpandMgr.Text = "扩展菜单管理"
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbSave, Me.tlbSaveAs, Me.tlbDeleteProj, Me.C1CommandLink5})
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
        Me.tlbSaveAs.SortOrder = 1
        '
        'tlbDeleteProj
        '
        Me.tlbDeleteProj.Command = Me.cmdDeleteProj
        Me.tlbDeleteProj.SortOrder = 2
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdFilterExpandMgr
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 3
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(471, 14)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(60, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(471, 44)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消(&C)"
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TabControl1.Controls.Add(Me.tbpWhere)
        Me.TabControl1.Controls.Add(Me.tbpOrderBy)
        Me.TabControl1.Location = New System.Drawing.Point(5, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(460, 476)
        Me.TabControl1.TabIndex = 4
        Me.TabControl1.TabsSpacing = 0
        '
        'tbpWhere
        '
        Me.tbpWhere.Controls.Add(Me.TabControlWhere)
        Me.tbpWhere.Location = New System.Drawing.Point(0, 0)
        Me.tbpWhere.Name = "tbpWhere"
        Me.tbpWhere.Size = New System.Drawing.Size(460, 451)
        Me.tbpWhere.TabIndex = 0
        Me.tbpWhere.Text = "筛选"
        '
        'TabControlWhere
        '
        Me.TabControlWhere.Controls.Add(Me.TabPageWhere)
        Me.TabControlWhere.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlWhere.Location = New System.Drawing.Point(0, 0)
        Me.TabControlWhere.Name = "TabControlWhere"
        Me.TabControlWhere.SelectedIndex = 0
        Me.TabControlWhere.Size = New System.Drawing.Size(460, 451)
        Me.TabControlWhere.TabIndex = 0
        Me.TabControlWhere.TabsSpacing = 0
        '
        'TabPageWhere
        '
        Me.TabPageWhere.Controls.Add(Me.GridWhere)
        Me.TabPageWhere.Location = New System.Drawing.Point(1, 25)
        Me.TabPageWhere.Name = "TabPageWhere"
        Me.TabPageWhere.Size = New System.Drawing.Size(458, 425)
        Me.TabPageWhere.TabIndex = 0
        Me.TabPageWhere.Text = "条件"
        '
        'GridWhere
        '
        Me.GridWhere.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridWhere.AllowEditing = True
        Me.GridWhere.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridWhere.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.GridWhere.ColumnInfo = resources.GetString("GridWhere.ColumnInfo")
        Me.GridWhere.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridWhere.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridWhere.FootStyleInfo = resources.GetString("GridWhere.FootStyleInfo")
        Me.GridWhere.Location = New System.Drawing.Point(0, 0)
        Me.GridWhere.Name = "GridWhere"
        Me.GridWhere.RowNumberWidth = 75
        Me.GridWhere.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Default
        Me.GridWhere.Size = New System.Drawing.Size(458, 425)
        Me.GridWhere.SourceString = ""
        Me.GridWhere.StyleInfo = resources.GetString("GridWhere.StyleInfo")
        Me.GridWhere.TabIndex = 0
        '
        'tbpOrderBy
        '
        Me.tbpOrderBy.Controls.Add(Me.SplitContainer1)
        Me.tbpOrderBy.Location = New System.Drawing.Point(0, 0)
        Me.tbpOrderBy.Name = "tbpOrderBy"
        Me.tbpOrderBy.Size = New System.Drawing.Size(460, 451)
        Me.tbpOrderBy.TabIndex = 1
        Me.tbpOrderBy.Text = "排序"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAddOrder)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnRemoveOrder)
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridFields)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridOrderByFields)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Size = New System.Drawing.Size(460, 451)
        Me.SplitContainer1.SplitterDistance = 242
        Me.SplitContainer1.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "列："
        '
        'btnAddOrder
        '
        Me.btnAddOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddOrder.Location = New System.Drawing.Point(205, 67)
        Me.btnAddOrder.Name = "btnAddOrder"
        Me.btnAddOrder.Size = New System.Drawing.Size(34, 23)
        Me.btnAddOrder.TabIndex = 1
        Me.btnAddOrder.Text = ">"
        '
        'btnRemoveOrder
        '
        Me.btnRemoveOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveOrder.Enabled = False
        Me.btnRemoveOrder.Location = New System.Drawing.Point(205, 103)
        Me.btnRemoveOrder.Name = "btnRemoveOrder"
        Me.btnRemoveOrder.Size = New System.Drawing.Size(34, 23)
        Me.btnRemoveOrder.TabIndex = 1
        Me.btnRemoveOrder.Text = "<"
        '
        'gridFields
        '
        Me.gridFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridFields.ColumnInfo = resources.GetString("gridFields.ColumnInfo")
        Me.gridFields.ExtendLastCol = True
        Me.gridFields.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridFields.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gridFields.FootStyleInfo = resources.GetString("gridFields.FootStyleInfo")
        Me.gridFields.Location = New System.Drawing.Point(4, 19)
        Me.gridFields.Name = "gridFields"
        Me.gridFields.RowNumberWidth = 75
        Me.gridFields.ShowCaption = False
        Me.gridFields.Size = New System.Drawing.Size(195, 429)
        Me.gridFields.SourceString = ""
        Me.gridFields.StyleInfo = resources.GetString("gridFields.StyleInfo")
        Me.gridFields.TabIndex = 4
        '
        'gridOrderByFields
        '
        Me.gridOrderByFields.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.gridOrderByFields.AllowEditing = True
        Me.gridOrderByFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridOrderByFields.ColumnInfo = resources.GetString("gridOrderByFields.ColumnInfo")
        Me.gridOrderByFields.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridOrderByFields.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gridOrderByFields.FootStyleInfo = resources.GetString("gridOrderByFields.FootStyleInfo")
        Me.gridOrderByFields.Location = New System.Drawing.Point(0, 19)
        Me.gridOrderByFields.Name = "gridOrderByFields"
        Me.gridOrderByFields.RowNumberWidth = 20
        Me.gridOrderByFields.ShowCaption = False
        Me.gridOrderByFields.ShowRowNumber = True
        Me.gridOrderByFields.Size = New System.Drawing.Size(211, 429)
        Me.gridOrderByFields.SourceString = ""
        Me.gridOrderByFields.StyleInfo = resources.GetString("gridOrderByFields.StyleInfo")
        Me.gridOrderByFields.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(230, 14)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "排序列："
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TreeView1)
        Me.Panel1.Controls.Add(Me.C1ToolBar1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(180, 485)
        Me.Panel1.TabIndex = 5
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
        Me.TreeView1.Size = New System.Drawing.Size(180, 461)
        Me.TreeView1.TabIndex = 4
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(180, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 485)
        Me.Splitter1.TabIndex = 6
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnHelp)
        Me.Panel2.Controls.Add(Me.pnlEditbtn)
        Me.Panel2.Controls.Add(Me.TabControl1)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnOk)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(184, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(541, 485)
        Me.Panel2.TabIndex = 7
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(471, 82)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(60, 23)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'pnlEditbtn
        '
        Me.pnlEditbtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEditbtn.Controls.Add(Me.btnAddRow)
        Me.pnlEditbtn.Controls.Add(Me.btnInserRow)
        Me.pnlEditbtn.Controls.Add(Me.btnEmpty)
        Me.pnlEditbtn.Controls.Add(Me.btnDeleteRow)
        Me.pnlEditbtn.Location = New System.Drawing.Point(471, 120)
        Me.pnlEditbtn.Name = "pnlEditbtn"
        Me.pnlEditbtn.Size = New System.Drawing.Size(61, 117)
        Me.pnlEditbtn.TabIndex = 6
        '
        'btnAddRow
        '
        Me.btnAddRow.Location = New System.Drawing.Point(1, 0)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(60, 23)
        Me.btnAddRow.TabIndex = 2
        Me.btnAddRow.Text = "增行(&A)"
        '
        'btnInserRow
        '
        Me.btnInserRow.Location = New System.Drawing.Point(1, 27)
        Me.btnInserRow.Name = "btnInserRow"
        Me.btnInserRow.Size = New System.Drawing.Size(60, 23)
        Me.btnInserRow.TabIndex = 3
        Me.btnInserRow.Text = "插行(&I)"
        '
        'btnEmpty
        '
        Me.btnEmpty.Location = New System.Drawing.Point(1, 88)
        Me.btnEmpty.Name = "btnEmpty"
        Me.btnEmpty.Size = New System.Drawing.Size(60, 23)
        Me.btnEmpty.TabIndex = 5
        Me.btnEmpty.Text = "清空(&E)"
        '
        'btnDeleteRow
        '
        Me.btnDeleteRow.Location = New System.Drawing.Point(1, 54)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(60, 23)
        Me.btnDeleteRow.TabIndex = 4
        Me.btnDeleteRow.Text = "删行(&D)"
        '
        'FrmGetWhere
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(725, 485)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGetWhere"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查询"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tbpWhere.ResumeLayout(False)
        CType(Me.TabControlWhere, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlWhere.ResumeLayout(False)
        Me.TabPageWhere.ResumeLayout(False)
        Me.tbpOrderBy.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlEditbtn.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
