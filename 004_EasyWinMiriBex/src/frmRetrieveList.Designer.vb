<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRetrieveList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Grid1 As Easy.Win.EasyGrid
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents tlbPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSearch As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents tlbPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbSearch As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tblRefresh As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbGridSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbRow As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbFilterMsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdLocate As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFilterRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGridSetMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents cmdFilterExpandMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbClose As C1.Win.C1Command.C1CommandLink
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRetrieveList))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Grid1 = New Easy.Win.EasyGrid()
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdPreview = New C1.Win.C1Command.C1Command()
        Me.cmdPrint = New C1.Win.C1Command.C1Command()
        Me.cmdSearch = New C1.Win.C1Command.C1Command()
        Me.cmdRefresh = New C1.Win.C1Command.C1Command()
        Me.cmdGridSet = New C1.Win.C1Command.C1Command()
        Me.cmdGridSetMenu = New C1.Win.C1Command.C1ContextMenu()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.cmdLocate = New C1.Win.C1Command.C1Command()
        Me.cmdFilterRow = New C1.Win.C1Command.C1Command()
        Me.cmdFilterExpandMenu = New C1.Win.C1Command.C1ContextMenu()
        Me.tlbPreview = New C1.Win.C1Command.C1CommandLink()
        Me.tlbPrint = New C1.Win.C1Command.C1CommandLink()
        Me.tlbSearch = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.tblRefresh = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.tlbGridSet = New C1.Win.C1Command.C1CommandLink()
        Me.tlbClose = New C1.Win.C1Command.C1CommandLink()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.stbRow = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stbFilterMsg = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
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
        Me.ImageList1.Images.SetKeyName(8, "")
        '
        'Grid1
        '
        Me.Grid1.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me.Grid1.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.Grid1.Col = -1
        Me.Grid1.ColumnInfo = Nothing
        Me.Grid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid1.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.Grid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid1.FootStyleInfo = resources.GetString("Grid1.FootStyleInfo")
        Me.Grid1.Location = New System.Drawing.Point(0, 41)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowNumberWidth = 32
        Me.Grid1.ShowRowNumber = True
        Me.Grid1.Size = New System.Drawing.Size(372, 462)
        Me.Grid1.SourceString = ""
        Me.Grid1.StyleInfo = resources.GetString("Grid1.StyleInfo")
        Me.Grid1.TabIndex = 2
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(372, 41)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLayoutHorz = CType(2, C1.Win.C1Command.ButtonLayoutEnum)
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.tlbPreview, Me.tlbPrint, Me.tlbSearch, Me.C1CommandLink2, Me.C1CommandLink1, Me.tblRefresh, Me.C1CommandLink3, Me.tlbGridSet, Me.tlbClose})
        Me.C1ToolBar1.Location = New System.Drawing.Point(2, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(351, 41)
        Me.C1ToolBar1.Text = "工具栏"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSearch)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSetMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilterExpandMenu)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 0
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览"
        Me.cmdPreview.ToolTipText = "打印预览列表"
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 1
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Text = "打印"
        Me.cmdPrint.ToolTipText = "打印列表"
        '
        'cmdSearch
        '
        Me.cmdSearch.ImageIndex = 2
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.cmdSearch.ShowShortcut = False
        Me.cmdSearch.ShowTextAsToolTip = False
        Me.cmdSearch.Text = "重取"
        Me.cmdSearch.ToolTipText = "重新提取记录"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageIndex = 3
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.cmdRefresh.ShowShortcut = False
        Me.cmdRefresh.Text = "刷新"
        Me.cmdRefresh.ToolTipText = "刷新列表"
        '
        'cmdGridSet
        '
        Me.cmdGridSet.C1ContextMenu = Me.cmdGridSetMenu
        Me.cmdGridSet.ImageIndex = 4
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
        Me.cmdClose.ImageIndex = 5
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.ToolTipText = "关闭列表窗口"
        '
        'cmdLocate
        '
        Me.cmdLocate.ImageIndex = 6
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.cmdLocate.Text = "定位"
        '
        'cmdFilterRow
        '
        Me.cmdFilterRow.ImageIndex = 7
        Me.cmdFilterRow.Name = "cmdFilterRow"
        Me.cmdFilterRow.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.cmdFilterRow.Text = "过滤"
        Me.cmdFilterRow.ToolTipText = "显示/隐藏表格过滤行"
        '
        'cmdFilterExpandMenu
        '
        Me.cmdFilterExpandMenu.HideNonRecentLinks = False
        Me.cmdFilterExpandMenu.ImageIndex = 8
        Me.cmdFilterExpandMenu.Name = "cmdFilterExpandMenu"
        Me.cmdFilterExpandMenu.ShowToolTips = True
        Me.cmdFilterExpandMenu.Text = "查询方案"
        Me.cmdFilterExpandMenu.Visible = False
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
        Me.tlbSearch.SortOrder = 2
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdFilterRow
        Me.C1CommandLink2.SortOrder = 3
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdLocate
        Me.C1CommandLink1.SortOrder = 4
        '
        'tblRefresh
        '
        Me.tblRefresh.Command = Me.cmdRefresh
        Me.tblRefresh.SortOrder = 5
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdFilterExpandMenu
        Me.C1CommandLink3.SortOrder = 6
        '
        'tlbGridSet
        '
        Me.tlbGridSet.Command = Me.cmdGridSet
        Me.tlbGridSet.SortOrder = 7
        '
        'tlbClose
        '
        Me.tlbClose.Command = Me.cmdClose
        Me.tlbClose.SortOrder = 8
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbRow, Me.stbFilterMsg})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 503)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(372, 22)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbRow
        '
        Me.stbRow.AutoSize = False
        Me.stbRow.Name = "stbRow"
        Me.stbRow.Size = New System.Drawing.Size(100, 17)
        Me.stbRow.Text = "记录:"
        Me.stbRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbFilterMsg
        '
        Me.stbFilterMsg.Name = "stbFilterMsg"
        Me.stbFilterMsg.Size = New System.Drawing.Size(257, 17)
        Me.stbFilterMsg.Spring = True
        Me.stbFilterMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmRetrieveList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(372, 525)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRetrieveList"
        Me.ShowInTaskbar = False
        Me.Text = "查询列表"
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
