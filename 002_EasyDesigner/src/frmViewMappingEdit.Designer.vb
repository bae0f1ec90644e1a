<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewMappingEdit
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbView = New System.Windows.Forms.ComboBox
        Me.btnSetItemSrcFilter = New System.Windows.Forms.Button
        Me.CmbRelData = New Easy.Win.Input.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "视图名称："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "映射对象："
        '
        'cmbView
        '
        Me.cmbView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbView.FormattingEnabled = True
        Me.cmbView.Location = New System.Drawing.Point(83, 6)
        Me.cmbView.Name = "cmbView"
        Me.cmbView.Size = New System.Drawing.Size(249, 20)
        Me.cmbView.TabIndex = 2
        '
        'btnSetItemSrcFilter
        '
        Me.btnSetItemSrcFilter.Location = New System.Drawing.Point(309, 32)
        Me.btnSetItemSrcFilter.Name = "btnSetItemSrcFilter"
        Me.btnSetItemSrcFilter.Size = New System.Drawing.Size(23, 20)
        Me.btnSetItemSrcFilter.TabIndex = 48
        Me.btnSetItemSrcFilter.Text = ">"
        Me.btnSetItemSrcFilter.UseVisualStyleBackColor = True
        '
        'CmbRelData
        '
        Me.CmbRelData.Connection = Nothing
        Me.CmbRelData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbRelData.Location = New System.Drawing.Point(83, 32)
        Me.CmbRelData.Name = "CmbRelData"
        Me.CmbRelData.Size = New System.Drawing.Size(249, 20)
        Me.CmbRelData.SourceString = Nothing
        Me.CmbRelData.TabIndex = 47
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(157, 78)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 49
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(257, 78)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 50
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmViewMappingEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(344, 122)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnSetItemSrcFilter)
        Me.Controls.Add(Me.CmbRelData)
        Me.Controls.Add(Me.cmbView)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmViewMappingEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "视图映射"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbView As System.Windows.Forms.ComboBox
    Friend WithEvents btnSetItemSrcFilter As System.Windows.Forms.Button
    Friend WithEvents CmbRelData As Easy.Win.Input.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
