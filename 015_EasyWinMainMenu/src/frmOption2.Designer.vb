<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption2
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.grpFormLayoutStyle = New System.Windows.Forms.GroupBox
        Me.rdoTaskStyle = New System.Windows.Forms.RadioButton
        Me.rdoTabStyle = New System.Windows.Forms.RadioButton
        Me.grpIcon = New System.Windows.Forms.GroupBox
        Me.rdoLargeIcon = New System.Windows.Forms.RadioButton
        Me.rdoSmallIcon = New System.Windows.Forms.RadioButton
        Me.grpFormLayoutStyle.SuspendLayout()
        Me.grpIcon.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(222, 47)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "放弃(&C)"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(222, 12)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 20
        Me.btnOk.Text = "确定(&O)"
        '
        'grpFormLayoutStyle
        '
        Me.grpFormLayoutStyle.Controls.Add(Me.rdoTaskStyle)
        Me.grpFormLayoutStyle.Controls.Add(Me.rdoTabStyle)
        Me.grpFormLayoutStyle.Location = New System.Drawing.Point(12, 76)
        Me.grpFormLayoutStyle.Name = "grpFormLayoutStyle"
        Me.grpFormLayoutStyle.Size = New System.Drawing.Size(200, 58)
        Me.grpFormLayoutStyle.TabIndex = 19
        Me.grpFormLayoutStyle.TabStop = False
        Me.grpFormLayoutStyle.Text = "窗体布局方式"
        '
        'rdoTaskStyle
        '
        Me.rdoTaskStyle.AutoSize = True
        Me.rdoTaskStyle.Location = New System.Drawing.Point(8, 20)
        Me.rdoTaskStyle.Name = "rdoTaskStyle"
        Me.rdoTaskStyle.Size = New System.Drawing.Size(71, 16)
        Me.rdoTaskStyle.TabIndex = 0
        Me.rdoTaskStyle.Text = "任务栏式"
        Me.rdoTaskStyle.UseVisualStyleBackColor = True
        '
        'rdoTabStyle
        '
        Me.rdoTabStyle.AutoSize = True
        Me.rdoTabStyle.Checked = True
        Me.rdoTabStyle.Location = New System.Drawing.Point(92, 20)
        Me.rdoTabStyle.Name = "rdoTabStyle"
        Me.rdoTabStyle.Size = New System.Drawing.Size(71, 16)
        Me.rdoTabStyle.TabIndex = 0
        Me.rdoTabStyle.TabStop = True
        Me.rdoTabStyle.Text = "选项卡式"
        Me.rdoTabStyle.UseVisualStyleBackColor = True
        '
        'grpIcon
        '
        Me.grpIcon.Controls.Add(Me.rdoLargeIcon)
        Me.grpIcon.Controls.Add(Me.rdoSmallIcon)
        Me.grpIcon.Location = New System.Drawing.Point(12, 12)
        Me.grpIcon.Name = "grpIcon"
        Me.grpIcon.Size = New System.Drawing.Size(200, 58)
        Me.grpIcon.TabIndex = 18
        Me.grpIcon.TabStop = False
        Me.grpIcon.Text = "相关性列表图标"
        '
        'rdoLargeIcon
        '
        Me.rdoLargeIcon.AutoSize = True
        Me.rdoLargeIcon.Location = New System.Drawing.Point(70, 20)
        Me.rdoLargeIcon.Name = "rdoLargeIcon"
        Me.rdoLargeIcon.Size = New System.Drawing.Size(59, 16)
        Me.rdoLargeIcon.TabIndex = 5
        Me.rdoLargeIcon.Text = "大图标"
        Me.rdoLargeIcon.UseVisualStyleBackColor = True
        '
        'rdoSmallIcon
        '
        Me.rdoSmallIcon.AutoSize = True
        Me.rdoSmallIcon.Checked = True
        Me.rdoSmallIcon.Location = New System.Drawing.Point(10, 20)
        Me.rdoSmallIcon.Name = "rdoSmallIcon"
        Me.rdoSmallIcon.Size = New System.Drawing.Size(59, 16)
        Me.rdoSmallIcon.TabIndex = 4
        Me.rdoSmallIcon.TabStop = True
        Me.rdoSmallIcon.Text = "小图标"
        Me.rdoSmallIcon.UseVisualStyleBackColor = True
        '
        'frmOption2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 161)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpFormLayoutStyle)
        Me.Controls.Add(Me.grpIcon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导航图设置"
        Me.grpFormLayoutStyle.ResumeLayout(False)
        Me.grpFormLayoutStyle.PerformLayout()
        Me.grpIcon.ResumeLayout(False)
        Me.grpIcon.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents grpFormLayoutStyle As System.Windows.Forms.GroupBox
    Friend WithEvents rdoTaskStyle As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTabStyle As System.Windows.Forms.RadioButton
    Friend WithEvents grpIcon As System.Windows.Forms.GroupBox
    Friend WithEvents rdoLargeIcon As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSmallIcon As System.Windows.Forms.RadioButton
End Class
