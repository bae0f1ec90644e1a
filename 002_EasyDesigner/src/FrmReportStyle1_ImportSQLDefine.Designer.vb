<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmReportStyle1_ImportSQLDefine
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmReportStyle1_ImportSQLDefine))
        Me.Grid_BillBase = New Easy.Win.EasyGrid
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnImportBillBaseRelGrid = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Grid_BillDetail = New Easy.Win.EasyGrid
        Me.Label3 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnImportBillBase = New System.Windows.Forms.Button
        Me.btnImportBillGrid = New System.Windows.Forms.Button
        Me.btnCancel1 = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.btnImportBasic = New System.Windows.Forms.Button
        Me.btnCancel2 = New System.Windows.Forms.Button
        Me.Grid_Basic = New Easy.Win.EasyGrid
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grid_BillBase
        '
        Me.Grid_BillBase.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid_BillBase.ColumnInfo = resources.GetString("Grid_BillBase.ColumnInfo")
        Me.Grid_BillBase.DB_Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Grid_BillBase.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid_BillBase.FootStyleInfo = resources.GetString("Grid_BillBase.FootStyleInfo")
        Me.Grid_BillBase.Location = New System.Drawing.Point(4, 24)
        Me.Grid_BillBase.Name = "Grid_BillBase"
        Me.Grid_BillBase.RowNumberWidth = 75
        Me.Grid_BillBase.ShowFilterRow = True
        Me.Grid_BillBase.Size = New System.Drawing.Size(449, 274)
        Me.Grid_BillBase.SourceString = "Select FClass,FClassName=case FClass when 0 then '单据' else '基础资料' end,FTemplateID,FTemplateName from t_m_form Where (FClass=0 or FClass=1) And FModel=0 order by FTemplateID"
        Me.Grid_BillBase.StyleInfo = resources.GetString("Grid_BillBase.StyleInfo")
        Me.Grid_BillBase.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(687, 479)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnImportBillBaseRelGrid)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.btnImportBillBase)
        Me.TabPage1.Controls.Add(Me.btnImportBillGrid)
        Me.TabPage1.Controls.Add(Me.btnCancel1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(679, 453)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "单据"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnImportBillBaseRelGrid
        '
        Me.btnImportBillBaseRelGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportBillBaseRelGrid.Location = New System.Drawing.Point(461, 26)
        Me.btnImportBillBaseRelGrid.Name = "btnImportBillBaseRelGrid"
        Me.btnImportBillBaseRelGrid.Size = New System.Drawing.Size(208, 23)
        Me.btnImportBillBaseRelGrid.TabIndex = 4
        Me.btnImportBillBaseRelGrid.Text = "导入表外项与选定表格关联SQL定义"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(457, 453)
        Me.Panel1.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Grid_BillDetail)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 306)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(457, 147)
        Me.Panel3.TabIndex = 4
        '
        'Grid_BillDetail
        '
        Me.Grid_BillDetail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid_BillDetail.ColumnInfo = resources.GetString("Grid_BillDetail.ColumnInfo")
        Me.Grid_BillDetail.DB_Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Grid_BillDetail.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid_BillDetail.FootStyleInfo = resources.GetString("Grid_BillDetail.FootStyleInfo")
        Me.Grid_BillDetail.Location = New System.Drawing.Point(4, 24)
        Me.Grid_BillDetail.Name = "Grid_BillDetail"
        Me.Grid_BillDetail.RowNumberWidth = 75
        Me.Grid_BillDetail.Size = New System.Drawing.Size(449, 120)
        Me.Grid_BillDetail.SourceString = "Select FGridID,case when FName<>'' then FName else FUpdateTableName end as FGridName,FDescript from t_m_ctl_grid Where FTemplateID='@'"
        Me.Grid_BillDetail.StyleInfo = resources.GetString("Grid_BillDetail.StyleInfo")
        Me.Grid_BillDetail.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "所含表格定义："
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 302)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(457, 4)
        Me.Splitter1.TabIndex = 5
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Grid_BillBase)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(457, 302)
        Me.Panel2.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(143, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "单据/基础资料模板定义："
        '
        'btnImportBillBase
        '
        Me.btnImportBillBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportBillBase.Location = New System.Drawing.Point(461, 61)
        Me.btnImportBillBase.Name = "btnImportBillBase"
        Me.btnImportBillBase.Size = New System.Drawing.Size(208, 23)
        Me.btnImportBillBase.TabIndex = 4
        Me.btnImportBillBase.Text = "导入表外项SQL定义"
        '
        'btnImportBillGrid
        '
        Me.btnImportBillGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportBillGrid.Location = New System.Drawing.Point(461, 96)
        Me.btnImportBillGrid.Name = "btnImportBillGrid"
        Me.btnImportBillGrid.Size = New System.Drawing.Size(208, 23)
        Me.btnImportBillGrid.TabIndex = 4
        Me.btnImportBillGrid.Text = "导入选定表格SQL定义"
        '
        'btnCancel1
        '
        Me.btnCancel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel1.Location = New System.Drawing.Point(461, 154)
        Me.btnCancel1.Name = "btnCancel1"
        Me.btnCancel1.Size = New System.Drawing.Size(208, 23)
        Me.btnCancel1.TabIndex = 4
        Me.btnCancel1.Text = "放弃(&C)"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnImportBasic)
        Me.TabPage2.Controls.Add(Me.btnCancel2)
        Me.TabPage2.Controls.Add(Me.Grid_Basic)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(679, 453)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "基础资料"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnImportBasic
        '
        Me.btnImportBasic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportBasic.Location = New System.Drawing.Point(468, 9)
        Me.btnImportBasic.Name = "btnImportBasic"
        Me.btnImportBasic.Size = New System.Drawing.Size(208, 23)
        Me.btnImportBasic.TabIndex = 6
        Me.btnImportBasic.Text = "导入基础资料SQL定义"
        '
        'btnCancel2
        '
        Me.btnCancel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel2.Location = New System.Drawing.Point(468, 70)
        Me.btnCancel2.Name = "btnCancel2"
        Me.btnCancel2.Size = New System.Drawing.Size(208, 23)
        Me.btnCancel2.TabIndex = 5
        Me.btnCancel2.Text = "放弃(&C)"
        '
        'Grid_Basic
        '
        Me.Grid_Basic.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid_Basic.ColumnInfo = resources.GetString("Grid_Basic.ColumnInfo")
        Me.Grid_Basic.DB_Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Grid_Basic.ExtendLastCol = True
        Me.Grid_Basic.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid_Basic.FootStyleInfo = resources.GetString("Grid_Basic.FootStyleInfo")
        Me.Grid_Basic.Location = New System.Drawing.Point(4, 9)
        Me.Grid_Basic.Name = "Grid_Basic"
        Me.Grid_Basic.RowNumberWidth = 75
        Me.Grid_Basic.ShowFilterRow = True
        Me.Grid_Basic.Size = New System.Drawing.Size(458, 441)
        Me.Grid_Basic.SourceString = "Select FItemClassID,FName from t_ItemClass order by FIndex"
        Me.Grid_Basic.StyleInfo = resources.GetString("Grid_Basic.StyleInfo")
        Me.Grid_Basic.TabIndex = 1
        '
        'FrmReportStyle1_ImportSQLDefine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel1
        Me.ClientSize = New System.Drawing.Size(687, 479)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmReportStyle1_ImportSQLDefine"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入SQL定义"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Grid_BillBase As Easy.Win.EasyGrid
    Friend WithEvents Grid_BillDetail As Easy.Win.EasyGrid
    Friend WithEvents btnCancel1 As System.Windows.Forms.Button
    Friend WithEvents btnImportBillBaseRelGrid As System.Windows.Forms.Button
    Friend WithEvents btnImportBillBase As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Grid_Basic As Easy.Win.EasyGrid
    Friend WithEvents btnImportBasic As System.Windows.Forms.Button
    Friend WithEvents btnCancel2 As System.Windows.Forms.Button
    Friend WithEvents btnImportBillGrid As System.Windows.Forms.Button
End Class
