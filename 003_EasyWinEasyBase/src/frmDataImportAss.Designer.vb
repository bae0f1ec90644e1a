<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataImportAss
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataImportAss))
        Me.chkOverWrite = New System.Windows.Forms.CheckBox
        Me.rdoClear = New System.Windows.Forms.RadioButton
        Me.rdoAppend = New System.Windows.Forms.RadioButton
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnGetExcelFile = New System.Windows.Forms.Button
        Me.txtImportFile = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.cmbSheet = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkOverWrite
        '
        Me.chkOverWrite.AutoSize = True
        Me.chkOverWrite.Location = New System.Drawing.Point(131, 37)
        Me.chkOverWrite.Name = "chkOverWrite"
        Me.chkOverWrite.Size = New System.Drawing.Size(96, 16)
        Me.chkOverWrite.TabIndex = 19
        Me.chkOverWrite.Text = "更新已存在的"
        Me.chkOverWrite.UseVisualStyleBackColor = True
        '
        'rdoClear
        '
        Me.rdoClear.AutoSize = True
        Me.rdoClear.Location = New System.Drawing.Point(230, 36)
        Me.rdoClear.Name = "rdoClear"
        Me.rdoClear.Size = New System.Drawing.Size(95, 16)
        Me.rdoClear.TabIndex = 17
        Me.rdoClear.Text = "清除已有数据"
        Me.rdoClear.UseVisualStyleBackColor = True
        '
        'rdoAppend
        '
        Me.rdoAppend.AutoSize = True
        Me.rdoAppend.Checked = True
        Me.rdoAppend.Location = New System.Drawing.Point(83, 37)
        Me.rdoAppend.Name = "rdoAppend"
        Me.rdoAppend.Size = New System.Drawing.Size(47, 16)
        Me.rdoAppend.TabIndex = 18
        Me.rdoAppend.TabStop = True
        Me.rdoAppend.Text = "追加"
        Me.rdoAppend.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(550, 114)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 16
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(549, 66)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 15
        Me.btnImport.Text = "导入"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnGetExcelFile
        '
        Me.btnGetExcelFile.Location = New System.Drawing.Point(511, 4)
        Me.btnGetExcelFile.Name = "btnGetExcelFile"
        Me.btnGetExcelFile.Size = New System.Drawing.Size(32, 23)
        Me.btnGetExcelFile.TabIndex = 13
        Me.btnGetExcelFile.Text = "..."
        Me.btnGetExcelFile.UseVisualStyleBackColor = True
        '
        'txtImportFile
        '
        Me.txtImportFile.Location = New System.Drawing.Point(83, 6)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.ReadOnly = True
        Me.txtImportFile.Size = New System.Drawing.Size(422, 21)
        Me.txtImportFile.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "导入文件:"
        '
        'EasyGrid1
        '
        Me.EasyGrid1.AllowEditing = True
        Me.EasyGrid1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.EasyGrid1.ColumnInfo = resources.GetString("EasyGrid1.ColumnInfo")
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(12, 66)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 32
        Me.EasyGrid1.ShowRowNumber = True
        Me.EasyGrid1.Size = New System.Drawing.Size(531, 257)
        Me.EasyGrid1.SourceString = ""
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 10
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 329)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(531, 16)
        Me.ProgressBar1.TabIndex = 20
        '
        'cmbSheet
        '
        Me.cmbSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSheet.Enabled = False
        Me.cmbSheet.FormattingEnabled = True
        Me.cmbSheet.Location = New System.Drawing.Point(402, 33)
        Me.cmbSheet.Name = "cmbSheet"
        Me.cmbSheet.Size = New System.Drawing.Size(103, 20)
        Me.cmbSheet.TabIndex = 34
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(343, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "工作表："
        '
        'frmDataImportAss
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 353)
        Me.Controls.Add(Me.cmbSheet)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.chkOverWrite)
        Me.Controls.Add(Me.rdoClear)
        Me.Controls.Add(Me.rdoAppend)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnGetExcelFile)
        Me.Controls.Add(Me.txtImportFile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.EasyGrid1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataImportAss"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据导入"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkOverWrite As System.Windows.Forms.CheckBox
    Friend WithEvents rdoClear As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAppend As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnGetExcelFile As System.Windows.Forms.Button
    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents cmbSheet As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
