<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnSel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(233, 21)
        Me.TextBox1.TabIndex = 0
        '
        'btnClear
        '
        Me.btnClear.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClear.Image = My.Resources.Resources.Clear
        Me.btnClear.Location = New System.Drawing.Point(253, 0)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(20, 21)
        Me.btnClear.TabIndex = 1
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnSel
        '
        Me.btnSel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSel.Image = My.Resources.Resources.SelectAll
        Me.btnSel.Location = New System.Drawing.Point(233, 0)
        Me.btnSel.Name = "btnSel"
        Me.btnSel.Size = New System.Drawing.Size(20, 21)
        Me.btnSel.TabIndex = 2
        Me.btnSel.Text = "..."
        Me.btnSel.UseVisualStyleBackColor = True
        '
        'MultiSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnSel)
        Me.Controls.Add(Me.btnClear)
        Me.Name = "MultiSelector"
        Me.Size = New System.Drawing.Size(273, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
