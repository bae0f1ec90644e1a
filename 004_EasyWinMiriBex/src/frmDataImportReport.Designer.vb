<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataImportReport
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
        Me.lblMsg = New System.Windows.Forms.Label
        Me.btnViewInsertedData = New System.Windows.Forms.Button
        Me.btnViewUpdatedData = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.txtFailExcelRows = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(12, 9)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(295, 69)
        Me.lblMsg.TabIndex = 0
        Me.lblMsg.Text = "Label1"
        '
        'btnViewInsertedData
        '
        Me.btnViewInsertedData.Location = New System.Drawing.Point(313, 55)
        Me.btnViewInsertedData.Name = "btnViewInsertedData"
        Me.btnViewInsertedData.Size = New System.Drawing.Size(128, 23)
        Me.btnViewInsertedData.TabIndex = 2
        Me.btnViewInsertedData.Text = "查看新增的数据(&N)"
        Me.btnViewInsertedData.UseVisualStyleBackColor = True
        '
        'btnViewUpdatedData
        '
        Me.btnViewUpdatedData.Location = New System.Drawing.Point(313, 84)
        Me.btnViewUpdatedData.Name = "btnViewUpdatedData"
        Me.btnViewUpdatedData.Size = New System.Drawing.Size(128, 23)
        Me.btnViewUpdatedData.TabIndex = 3
        Me.btnViewUpdatedData.Text = "查看更新的数据(&U)"
        Me.btnViewUpdatedData.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(313, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(128, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtFailExcelRows
        '
        Me.txtFailExcelRows.Location = New System.Drawing.Point(12, 81)
        Me.txtFailExcelRows.Multiline = True
        Me.txtFailExcelRows.Name = "txtFailExcelRows"
        Me.txtFailExcelRows.ReadOnly = True
        Me.txtFailExcelRows.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFailExcelRows.Size = New System.Drawing.Size(295, 75)
        Me.txtFailExcelRows.TabIndex = 4
        Me.txtFailExcelRows.Visible = False
        '
        'frmDataImportReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(451, 168)
        Me.Controls.Add(Me.txtFailExcelRows)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnViewUpdatedData)
        Me.Controls.Add(Me.btnViewInsertedData)
        Me.Controls.Add(Me.lblMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataImportReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据导入报告"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents btnViewInsertedData As System.Windows.Forms.Button
    Friend WithEvents btnViewUpdatedData As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtFailExcelRows As System.Windows.Forms.TextBox
End Class
