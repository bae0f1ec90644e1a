<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportSheet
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
        Me.rdoOverWrite = New System.Windows.Forms.RadioButton
        Me.rdoAppendSheet = New System.Windows.Forms.RadioButton
        Me.txtSheetName = New System.Windows.Forms.TextBox
        Me.lblSheetName = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblFileName = New System.Windows.Forms.Label
        Me.lblExists = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'rdoOverWrite
        '
        Me.rdoOverWrite.AutoSize = True
        Me.rdoOverWrite.Location = New System.Drawing.Point(30, 64)
        Me.rdoOverWrite.Name = "rdoOverWrite"
        Me.rdoOverWrite.Size = New System.Drawing.Size(71, 16)
        Me.rdoOverWrite.TabIndex = 0
        Me.rdoOverWrite.Text = "覆盖文件"
        Me.rdoOverWrite.UseVisualStyleBackColor = True
        '
        'rdoAppendSheet
        '
        Me.rdoAppendSheet.AutoSize = True
        Me.rdoAppendSheet.Checked = True
        Me.rdoAppendSheet.Location = New System.Drawing.Point(30, 86)
        Me.rdoAppendSheet.Name = "rdoAppendSheet"
        Me.rdoAppendSheet.Size = New System.Drawing.Size(83, 16)
        Me.rdoAppendSheet.TabIndex = 1
        Me.rdoAppendSheet.TabStop = True
        Me.rdoAppendSheet.Text = "追加工作表"
        Me.rdoAppendSheet.UseVisualStyleBackColor = True
        '
        'txtSheetName
        '
        Me.txtSheetName.Location = New System.Drawing.Point(120, 112)
        Me.txtSheetName.Name = "txtSheetName"
        Me.txtSheetName.Size = New System.Drawing.Size(298, 21)
        Me.txtSheetName.TabIndex = 2
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Location = New System.Drawing.Point(28, 115)
        Me.lblSheetName.Name = "lblSheetName"
        Me.lblSheetName.Size = New System.Drawing.Size(77, 12)
        Me.lblSheetName.TabIndex = 3
        Me.lblSheetName.Text = "工作表名称："
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(166, 148)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(270, 148)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(12, 9)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(406, 17)
        Me.lblFileName.TabIndex = 6
        '
        'lblExists
        '
        Me.lblExists.AutoSize = True
        Me.lblExists.Location = New System.Drawing.Point(48, 39)
        Me.lblExists.Name = "lblExists"
        Me.lblExists.Size = New System.Drawing.Size(65, 12)
        Me.lblExists.TabIndex = 7
        Me.lblExists.Text = "已经存在！"
        '
        'frmExportSheet
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(430, 183)
        Me.Controls.Add(Me.lblExists)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblSheetName)
        Me.Controls.Add(Me.txtSheetName)
        Me.Controls.Add(Me.rdoAppendSheet)
        Me.Controls.Add(Me.rdoOverWrite)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportSheet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导出"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rdoOverWrite As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAppendSheet As System.Windows.Forms.RadioButton
    Friend WithEvents txtSheetName As System.Windows.Forms.TextBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblExists As System.Windows.Forms.Label
End Class
