<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddReport))
        Me.GridReport = New Easy.Win.EasyGrid
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GridBill = New Easy.Win.EasyGrid
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GridBasic = New Easy.Win.EasyGrid
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GridQuery = New Easy.Win.EasyGrid
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridReport
        '
        Me.GridReport.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridReport.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridReport.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.[Single]
        Me.GridReport.ColumnInfo = resources.GetString("GridReport.ColumnInfo")
        Me.GridReport.DataOrderColumn = "FOrder"
        Me.GridReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridReport.ExtendLastCol = True
        Me.GridReport.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridReport.FootStyleInfo = resources.GetString("GridReport.FootStyleInfo")
        Me.GridReport.Location = New System.Drawing.Point(3, 3)
        Me.GridReport.Name = "GridReport"
        Me.GridReport.RowNumberWidth = 40
        Me.GridReport.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.GridReport.ShowFilterRow = True
        Me.GridReport.ShowRowNumber = True
        Me.GridReport.Size = New System.Drawing.Size(630, 358)
        Me.GridReport.SourceString = "SELECT FReportName as FRelTemplateName, FReportID as FRelTemplateID,FClass='报表'" & _
            " FROM t_r_main WHERE FReportStyle in(0,1) Order by FReportID"
        Me.GridReport.StyleInfo = resources.GetString("GridReport.StyleInfo")
        Me.GridReport.TabIndex = 8
        Me.GridReport.UpdateTableName = ""
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(662, 33)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(73, 23)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(662, 4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(73, 23)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "添加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(644, 390)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GridBill)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(636, 364)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "单据"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GridBill
        '
        Me.GridBill.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.[Single]
        Me.GridBill.ColumnInfo = resources.GetString("GridBill.ColumnInfo")
        Me.GridBill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridBill.ExtendLastCol = True
        Me.GridBill.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridBill.FootStyleInfo = resources.GetString("GridBill.FootStyleInfo")
        Me.GridBill.Location = New System.Drawing.Point(3, 3)
        Me.GridBill.Name = "GridBill"
        Me.GridBill.RowNumberWidth = 40
        Me.GridBill.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.GridBill.ShowFilterRow = True
        Me.GridBill.ShowRowNumber = True
        Me.GridBill.Size = New System.Drawing.Size(630, 358)
        Me.GridBill.SourceString = ""
        Me.GridBill.StyleInfo = resources.GetString("GridBill.StyleInfo")
        Me.GridBill.TabIndex = 2
        Me.GridBill.UpdateTableName = ""
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GridBasic)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(636, 364)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "基础资料"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GridBasic
        '
        Me.GridBasic.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.[Single]
        Me.GridBasic.ColumnInfo = resources.GetString("GridBasic.ColumnInfo")
        Me.GridBasic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridBasic.ExtendLastCol = True
        Me.GridBasic.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridBasic.FootStyleInfo = resources.GetString("GridBasic.FootStyleInfo")
        Me.GridBasic.Location = New System.Drawing.Point(3, 3)
        Me.GridBasic.Name = "GridBasic"
        Me.GridBasic.RowNumberWidth = 40
        Me.GridBasic.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.GridBasic.ShowFilterRow = True
        Me.GridBasic.ShowRowNumber = True
        Me.GridBasic.Size = New System.Drawing.Size(630, 358)
        Me.GridBasic.SourceString = ""
        Me.GridBasic.StyleInfo = resources.GetString("GridBasic.StyleInfo")
        Me.GridBasic.TabIndex = 3
        Me.GridBasic.UpdateTableName = ""
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GridReport)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(636, 364)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "报表"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GridQuery)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(636, 364)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "查询"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GridQuery
        '
        Me.GridQuery.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridQuery.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridQuery.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.[Single]
        Me.GridQuery.ColumnInfo = resources.GetString("GridQuery.ColumnInfo")
        Me.GridQuery.DataOrderColumn = "FOrder"
        Me.GridQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridQuery.ExtendLastCol = True
        Me.GridQuery.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridQuery.FootStyleInfo = resources.GetString("GridQuery.FootStyleInfo")
        Me.GridQuery.Location = New System.Drawing.Point(3, 3)
        Me.GridQuery.Name = "GridQuery"
        Me.GridQuery.RowNumberWidth = 40
        Me.GridQuery.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.GridQuery.ShowFilterRow = True
        Me.GridQuery.ShowRowNumber = True
        Me.GridQuery.Size = New System.Drawing.Size(630, 358)
        Me.GridQuery.SourceString = "SELECT FQueryID as FRelTemplateID, FQueryName as FRelTemplateName,FClass='查询' F" & _
            "ROM t_r_sql_query WHERE FQueryType = 1 Order By FQueryID"
        Me.GridQuery.StyleInfo = resources.GetString("GridQuery.StyleInfo")
        Me.GridQuery.TabIndex = 9
        Me.GridQuery.UpdateTableName = "t_m_Rel_BillSet"
        '
        'frmAddReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(739, 406)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAdd)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddReport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "关联数据表选取"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridReport As Easy.Win.EasyGrid
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GridQuery As Easy.Win.EasyGrid
    Friend WithEvents GridBill As Easy.Win.EasyGrid
    Friend WithEvents GridBasic As Easy.Win.EasyGrid
End Class
