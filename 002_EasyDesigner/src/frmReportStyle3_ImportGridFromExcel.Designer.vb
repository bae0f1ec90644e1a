<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportStyle3_ImportGridFromExcel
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
        Me.btnGetExcelFile = New System.Windows.Forms.Button
        Me.txtImportFile = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkClearCols = New System.Windows.Forms.CheckBox
        Me.chkClearRows = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkFirstRowAsCaption = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnGetExcelFile
        '
        Me.btnGetExcelFile.Location = New System.Drawing.Point(460, 12)
        Me.btnGetExcelFile.Name = "btnGetExcelFile"
        Me.btnGetExcelFile.Size = New System.Drawing.Size(32, 23)
        Me.btnGetExcelFile.TabIndex = 9
        Me.btnGetExcelFile.Text = "..."
        Me.btnGetExcelFile.UseVisualStyleBackColor = True
        '
        'txtImportFile
        '
        Me.txtImportFile.Location = New System.Drawing.Point(77, 12)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.ReadOnly = True
        Me.txtImportFile.Size = New System.Drawing.Size(377, 21)
        Me.txtImportFile.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "导入文件:"
        '
        'chkClearCols
        '
        Me.chkClearCols.AutoSize = True
        Me.chkClearCols.Location = New System.Drawing.Point(77, 73)
        Me.chkClearCols.Name = "chkClearCols"
        Me.chkClearCols.Size = New System.Drawing.Size(96, 16)
        Me.chkClearCols.TabIndex = 10
        Me.chkClearCols.Text = "清除原表格列"
        Me.chkClearCols.UseVisualStyleBackColor = True
        '
        'chkClearRows
        '
        Me.chkClearRows.AutoSize = True
        Me.chkClearRows.Checked = True
        Me.chkClearRows.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClearRows.Location = New System.Drawing.Point(225, 73)
        Me.chkClearRows.Name = "chkClearRows"
        Me.chkClearRows.Size = New System.Drawing.Size(96, 16)
        Me.chkClearRows.TabIndex = 11
        Me.chkClearRows.Text = "清除原表格行"
        Me.chkClearRows.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(75, 101)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(379, 31)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "注：清除原表格列将丢失原表格列设置信息，清除原表格行将丢失原表格行设置信息。"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(152, 165)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(266, 165)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkFirstRowAsCaption
        '
        Me.chkFirstRowAsCaption.AutoSize = True
        Me.chkFirstRowAsCaption.Location = New System.Drawing.Point(77, 51)
        Me.chkFirstRowAsCaption.Name = "chkFirstRowAsCaption"
        Me.chkFirstRowAsCaption.Size = New System.Drawing.Size(108, 16)
        Me.chkFirstRowAsCaption.TabIndex = 15
        Me.chkFirstRowAsCaption.Text = "第一行为标题行"
        Me.chkFirstRowAsCaption.UseVisualStyleBackColor = True
        '
        'frmReportStyle3_ImportGridFromExcel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(508, 211)
        Me.Controls.Add(Me.chkFirstRowAsCaption)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkClearRows)
        Me.Controls.Add(Me.chkClearCols)
        Me.Controls.Add(Me.btnGetExcelFile)
        Me.Controls.Add(Me.txtImportFile)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportStyle3_ImportGridFromExcel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "从Excel导入表格体"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnGetExcelFile As System.Windows.Forms.Button
    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkClearCols As System.Windows.Forms.CheckBox
    Friend WithEvents chkClearRows As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkFirstRowAsCaption As System.Windows.Forms.CheckBox
End Class
