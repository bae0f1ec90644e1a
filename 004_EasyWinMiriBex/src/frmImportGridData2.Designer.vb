<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportGridData2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportGridData2))
        Me.chkClear = New System.Windows.Forms.CheckBox
        Me.chkAppend = New System.Windows.Forms.CheckBox
        Me.cmbSheet = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GridDetail = New Easy.Win.EasyGrid
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnDelProj = New System.Windows.Forms.Button
        Me.btnSaveProj = New System.Windows.Forms.Button
        Me.btnNewProj = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbProj = New System.Windows.Forms.ComboBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnGetExcelFile = New System.Windows.Forms.Button
        Me.txtImportFile = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkClear
        '
        Me.chkClear.AutoSize = True
        Me.chkClear.Checked = True
        Me.chkClear.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClear.Location = New System.Drawing.Point(134, 36)
        Me.chkClear.Name = "chkClear"
        Me.chkClear.Size = New System.Drawing.Size(132, 16)
        Me.chkClear.TabIndex = 51
        Me.chkClear.Text = "追加前清除表格数据"
        Me.chkClear.UseVisualStyleBackColor = True
        '
        'chkAppend
        '
        Me.chkAppend.AutoSize = True
        Me.chkAppend.Checked = True
        Me.chkAppend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppend.Location = New System.Drawing.Point(80, 36)
        Me.chkAppend.Name = "chkAppend"
        Me.chkAppend.Size = New System.Drawing.Size(48, 16)
        Me.chkAppend.TabIndex = 50
        Me.chkAppend.Text = "追加"
        Me.chkAppend.UseVisualStyleBackColor = True
        '
        'cmbSheet
        '
        Me.cmbSheet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSheet.Enabled = False
        Me.cmbSheet.FormattingEnabled = True
        Me.cmbSheet.Location = New System.Drawing.Point(395, 34)
        Me.cmbSheet.Name = "cmbSheet"
        Me.cmbSheet.Size = New System.Drawing.Size(103, 20)
        Me.cmbSheet.TabIndex = 48
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(336, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "工作表："
        '
        'GridDetail
        '
        Me.GridDetail.AllowEditing = True
        Me.GridDetail.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GridDetail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridDetail.ColumnInfo = resources.GetString("GridDetail.ColumnInfo")
        Me.GridDetail.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridDetail.FootStyleInfo = resources.GetString("GridDetail.FootStyleInfo")
        Me.GridDetail.Location = New System.Drawing.Point(9, 87)
        Me.GridDetail.Name = "GridDetail"
        Me.GridDetail.RowNumberWidth = 32
        Me.GridDetail.ShowRowNumber = True
        Me.GridDetail.Size = New System.Drawing.Size(536, 306)
        Me.GridDetail.SourceString = ""
        Me.GridDetail.StyleInfo = resources.GetString("GridDetail.StyleInfo")
        Me.GridDetail.TabIndex = 46
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(11, 399)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(536, 19)
        Me.ProgressBar1.TabIndex = 45
        '
        'btnDelProj
        '
        Me.btnDelProj.Enabled = False
        Me.btnDelProj.Location = New System.Drawing.Point(341, 58)
        Me.btnDelProj.Name = "btnDelProj"
        Me.btnDelProj.Size = New System.Drawing.Size(51, 23)
        Me.btnDelProj.TabIndex = 43
        Me.btnDelProj.Text = "删除"
        Me.btnDelProj.UseVisualStyleBackColor = True
        '
        'btnSaveProj
        '
        Me.btnSaveProj.Enabled = False
        Me.btnSaveProj.Location = New System.Drawing.Point(284, 58)
        Me.btnSaveProj.Name = "btnSaveProj"
        Me.btnSaveProj.Size = New System.Drawing.Size(51, 23)
        Me.btnSaveProj.TabIndex = 44
        Me.btnSaveProj.Text = "保存"
        Me.btnSaveProj.UseVisualStyleBackColor = True
        '
        'btnNewProj
        '
        Me.btnNewProj.Enabled = False
        Me.btnNewProj.Location = New System.Drawing.Point(227, 58)
        Me.btnNewProj.Name = "btnNewProj"
        Me.btnNewProj.Size = New System.Drawing.Size(51, 23)
        Me.btnNewProj.TabIndex = 42
        Me.btnNewProj.Text = "新建"
        Me.btnNewProj.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "对照方案："
        '
        'cmbProj
        '
        Me.cmbProj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProj.Enabled = False
        Me.cmbProj.FormattingEnabled = True
        Me.cmbProj.Location = New System.Drawing.Point(80, 58)
        Me.cmbProj.Name = "cmbProj"
        Me.cmbProj.Size = New System.Drawing.Size(144, 20)
        Me.cmbProj.TabIndex = 40
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(555, 134)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 39
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(555, 63)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 37
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(555, 34)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 38
        Me.btnImport.Text = "导入(&I)"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnGetExcelFile
        '
        Me.btnGetExcelFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetExcelFile.Location = New System.Drawing.Point(504, 5)
        Me.btnGetExcelFile.Name = "btnGetExcelFile"
        Me.btnGetExcelFile.Size = New System.Drawing.Size(45, 23)
        Me.btnGetExcelFile.TabIndex = 36
        Me.btnGetExcelFile.Text = "..."
        Me.btnGetExcelFile.UseVisualStyleBackColor = True
        '
        'txtImportFile
        '
        Me.txtImportFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImportFile.Location = New System.Drawing.Point(80, 7)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.ReadOnly = True
        Me.txtImportFile.Size = New System.Drawing.Size(418, 21)
        Me.txtImportFile.TabIndex = 35
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "导入文件："
        '
        'frmImportGridData2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 422)
        Me.Controls.Add(Me.chkClear)
        Me.Controls.Add(Me.chkAppend)
        Me.Controls.Add(Me.cmbSheet)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GridDetail)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnDelProj)
        Me.Controls.Add(Me.btnSaveProj)
        Me.Controls.Add(Me.btnNewProj)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbProj)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnGetExcelFile)
        Me.Controls.Add(Me.txtImportFile)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportGridData2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入表格数据"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkClear As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppend As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSheet As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GridDetail As Easy.Win.EasyGrid
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnDelProj As System.Windows.Forms.Button
    Friend WithEvents btnSaveProj As System.Windows.Forms.Button
    Friend WithEvents btnNewProj As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbProj As System.Windows.Forms.ComboBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnGetExcelFile As System.Windows.Forms.Button
    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
