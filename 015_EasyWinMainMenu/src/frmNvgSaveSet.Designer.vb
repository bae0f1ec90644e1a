Partial Friend Class frmNvgSaveSet
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoNvgLocal As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNvgServer As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rdoNvgLocal = New System.Windows.Forms.RadioButton
        Me.rdoNvgServer = New System.Windows.Forms.RadioButton
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(50, 126)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(141, 126)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "放弃(&C)"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.rdoNvgLocal)
        Me.GroupBox3.Controls.Add(Me.rdoNvgServer)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 104)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "导航图存储位置"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(186, 55)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "若设置为""本地""则可提高导航图装载效率，但当导航图有更新时必须人工刷新后才能使用最新的导航图。"
        '
        'rdoNvgLocal
        '
        Me.rdoNvgLocal.AutoSize = True
        Me.rdoNvgLocal.Location = New System.Drawing.Point(104, 22)
        Me.rdoNvgLocal.Name = "rdoNvgLocal"
        Me.rdoNvgLocal.Size = New System.Drawing.Size(47, 16)
        Me.rdoNvgLocal.TabIndex = 1
        Me.rdoNvgLocal.Text = "本地"
        Me.rdoNvgLocal.UseVisualStyleBackColor = True
        '
        'rdoNvgServer
        '
        Me.rdoNvgServer.AutoSize = True
        Me.rdoNvgServer.Checked = True
        Me.rdoNvgServer.Location = New System.Drawing.Point(24, 22)
        Me.rdoNvgServer.Name = "rdoNvgServer"
        Me.rdoNvgServer.Size = New System.Drawing.Size(59, 16)
        Me.rdoNvgServer.TabIndex = 0
        Me.rdoNvgServer.TabStop = True
        Me.rdoNvgServer.Text = "服务器"
        Me.rdoNvgServer.UseVisualStyleBackColor = True
        '
        'frmNvgSaveSet
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(232, 161)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNvgSaveSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导航图设置"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
