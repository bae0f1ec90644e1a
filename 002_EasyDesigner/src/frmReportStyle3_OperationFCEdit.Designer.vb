<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportStyle3_OperationFCEdit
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
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnNewFN = New System.Windows.Forms.Button
        Me.btnRemoveFN = New System.Windows.Forms.Button
        Me.btnModiFN = New System.Windows.Forms.Button
        Me.cmbFN = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtParas = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtDescript = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "函数名称："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "函数参数："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "SQL对象名："
        '
        'btnNewFN
        '
        Me.btnNewFN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewFN.Location = New System.Drawing.Point(219, 100)
        Me.btnNewFN.Name = "btnNewFN"
        Me.btnNewFN.Size = New System.Drawing.Size(52, 23)
        Me.btnNewFN.TabIndex = 8
        Me.btnNewFN.Text = "新建"
        Me.btnNewFN.UseVisualStyleBackColor = True
        '
        'btnRemoveFN
        '
        Me.btnRemoveFN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveFN.Location = New System.Drawing.Point(277, 100)
        Me.btnRemoveFN.Name = "btnRemoveFN"
        Me.btnRemoveFN.Size = New System.Drawing.Size(52, 23)
        Me.btnRemoveFN.TabIndex = 9
        Me.btnRemoveFN.Text = "删除"
        Me.btnRemoveFN.UseVisualStyleBackColor = True
        '
        'btnModiFN
        '
        Me.btnModiFN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnModiFN.Location = New System.Drawing.Point(335, 100)
        Me.btnModiFN.Name = "btnModiFN"
        Me.btnModiFN.Size = New System.Drawing.Size(52, 23)
        Me.btnModiFN.TabIndex = 10
        Me.btnModiFN.Text = "编辑"
        Me.btnModiFN.UseVisualStyleBackColor = True
        '
        'cmbFN
        '
        Me.cmbFN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFN.FormattingEnabled = True
        Me.cmbFN.Location = New System.Drawing.Point(83, 74)
        Me.cmbFN.Name = "cmbFN"
        Me.cmbFN.Size = New System.Drawing.Size(304, 20)
        Me.cmbFN.TabIndex = 5
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(83, 20)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(304, 21)
        Me.txtName.TabIndex = 1
        '
        'txtParas
        '
        Me.txtParas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParas.Location = New System.Drawing.Point(83, 47)
        Me.txtParas.Name = "txtParas"
        Me.txtParas.Size = New System.Drawing.Size(304, 21)
        Me.txtParas.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(219, 176)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(312, 176)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 132)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "描述："
        '
        'txtDescript
        '
        Me.txtDescript.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescript.Location = New System.Drawing.Point(83, 129)
        Me.txtDescript.Name = "txtDescript"
        Me.txtDescript.Size = New System.Drawing.Size(304, 21)
        Me.txtDescript.TabIndex = 1
        '
        'frmReportStyle3_OperationFCEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(407, 222)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtParas)
        Me.Controls.Add(Me.txtDescript)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmbFN)
        Me.Controls.Add(Me.btnModiFN)
        Me.Controls.Add(Me.btnRemoveFN)
        Me.Controls.Add(Me.btnNewFN)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportStyle3_OperationFCEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnNewFN As System.Windows.Forms.Button
    Friend WithEvents btnRemoveFN As System.Windows.Forms.Button
    Friend WithEvents btnModiFN As System.Windows.Forms.Button
    Friend WithEvents cmbFN As System.Windows.Forms.ComboBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtParas As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDescript As System.Windows.Forms.TextBox
End Class
