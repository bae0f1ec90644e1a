Partial Friend Class frmOption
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

    Friend WithEvents rdoMouseClick As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMouseDblClick As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblChangFont As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoNvgLocal As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNvgServer As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTvwFontSet As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbMyReportLayer As Easy.Win.Input.ComboBox
    Friend WithEvents cmbMyWorkLayer As Easy.Win.Input.ComboBox
    Friend WithEvents grpIcon As System.Windows.Forms.GroupBox
    Friend WithEvents rdoLargeIcon As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSmallIcon As System.Windows.Forms.RadioButton
    Friend WithEvents grpFormLayoutStyle As System.Windows.Forms.GroupBox
    Friend WithEvents rdoTaskStyle As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTabStyle As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rdoMouseClick = New System.Windows.Forms.RadioButton
        Me.rdoMouseDblClick = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblChangFont = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rdoNvgLocal = New System.Windows.Forms.RadioButton
        Me.rdoNvgServer = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnTvwFontSet = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cmbMyReportLayer = New Easy.Win.Input.ComboBox
        Me.cmbMyWorkLayer = New Easy.Win.Input.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpIcon = New System.Windows.Forms.GroupBox
        Me.rdoLargeIcon = New System.Windows.Forms.RadioButton
        Me.rdoSmallIcon = New System.Windows.Forms.RadioButton
        Me.grpFormLayoutStyle = New System.Windows.Forms.GroupBox
        Me.rdoTaskStyle = New System.Windows.Forms.RadioButton
        Me.rdoTabStyle = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grpIcon.SuspendLayout()
        Me.grpFormLayoutStyle.SuspendLayout()
        Me.SuspendLayout()
        '
        'rdoMouseClick
        '
        Me.rdoMouseClick.Location = New System.Drawing.Point(24, 20)
        Me.rdoMouseClick.Name = "rdoMouseClick"
        Me.rdoMouseClick.Size = New System.Drawing.Size(72, 24)
        Me.rdoMouseClick.TabIndex = 1
        Me.rdoMouseClick.Text = "单击(&C)"
        '
        'rdoMouseDblClick
        '
        Me.rdoMouseDblClick.Checked = True
        Me.rdoMouseDblClick.Location = New System.Drawing.Point(104, 20)
        Me.rdoMouseDblClick.Name = "rdoMouseDblClick"
        Me.rdoMouseDblClick.Size = New System.Drawing.Size(72, 24)
        Me.rdoMouseDblClick.TabIndex = 2
        Me.rdoMouseDblClick.TabStop = True
        Me.rdoMouseDblClick.Text = "双击(&D)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoMouseClick)
        Me.GroupBox1.Controls.Add(Me.rdoMouseDblClick)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 72)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "鼠标激活方式："
        '
        'lblChangFont
        '
        Me.lblChangFont.Location = New System.Drawing.Point(74, 17)
        Me.lblChangFont.Name = "lblChangFont"
        Me.lblChangFont.Size = New System.Drawing.Size(128, 48)
        Me.lblChangFont.TabIndex = 6
        Me.lblChangFont.Text = "演示"
        Me.lblChangFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(141, 284)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(245, 284)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "放弃(&C)"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.rdoNvgLocal)
        Me.GroupBox3.Controls.Add(Me.rdoNvgServer)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 94)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 104)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "导航图存储位置"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(186, 55)
        Me.Label2.TabIndex = 3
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
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnTvwFontSet)
        Me.GroupBox4.Controls.Add(Me.lblChangFont)
        Me.GroupBox4.Location = New System.Drawing.Point(222, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(214, 72)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "字体"
        '
        'btnTvwFontSet
        '
        Me.btnTvwFontSet.Location = New System.Drawing.Point(6, 30)
        Me.btnTvwFontSet.Name = "btnTvwFontSet"
        Me.btnTvwFontSet.Size = New System.Drawing.Size(62, 23)
        Me.btnTvwFontSet.TabIndex = 7
        Me.btnTvwFontSet.Text = "设置"
        Me.btnTvwFontSet.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmbMyReportLayer)
        Me.GroupBox5.Controls.Add(Me.cmbMyWorkLayer)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Location = New System.Drawing.Point(222, 94)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(214, 104)
        Me.GroupBox5.TabIndex = 11
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "私有导航图"
        '
        'cmbMyReportLayer
        '
        Me.cmbMyReportLayer.Connection = Nothing
        Me.cmbMyReportLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMyReportLayer.FormattingEnabled = True
        Me.cmbMyReportLayer.Location = New System.Drawing.Point(92, 47)
        Me.cmbMyReportLayer.Name = "cmbMyReportLayer"
        Me.cmbMyReportLayer.Size = New System.Drawing.Size(116, 20)
        Me.cmbMyReportLayer.SourceString = Nothing
        Me.cmbMyReportLayer.TabIndex = 1
        '
        'cmbMyWorkLayer
        '
        Me.cmbMyWorkLayer.Connection = Nothing
        Me.cmbMyWorkLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMyWorkLayer.FormattingEnabled = True
        Me.cmbMyWorkLayer.Location = New System.Drawing.Point(92, 21)
        Me.cmbMyWorkLayer.Name = "cmbMyWorkLayer"
        Me.cmbMyWorkLayer.Size = New System.Drawing.Size(116, 20)
        Me.cmbMyWorkLayer.SourceString = Nothing
        Me.cmbMyWorkLayer.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "我的报表:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "我的工作:"
        '
        'grpIcon
        '
        Me.grpIcon.Controls.Add(Me.rdoLargeIcon)
        Me.grpIcon.Controls.Add(Me.rdoSmallIcon)
        Me.grpIcon.Location = New System.Drawing.Point(16, 204)
        Me.grpIcon.Name = "grpIcon"
        Me.grpIcon.Size = New System.Drawing.Size(200, 58)
        Me.grpIcon.TabIndex = 12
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
        'grpFormLayoutStyle
        '
        Me.grpFormLayoutStyle.Controls.Add(Me.rdoTaskStyle)
        Me.grpFormLayoutStyle.Controls.Add(Me.rdoTabStyle)
        Me.grpFormLayoutStyle.Location = New System.Drawing.Point(222, 204)
        Me.grpFormLayoutStyle.Name = "grpFormLayoutStyle"
        Me.grpFormLayoutStyle.Size = New System.Drawing.Size(214, 58)
        Me.grpFormLayoutStyle.TabIndex = 13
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
        'frmOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(448, 328)
        Me.Controls.Add(Me.grpFormLayoutStyle)
        Me.Controls.Add(Me.grpIcon)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "菜单(导航图)设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.grpIcon.ResumeLayout(False)
        Me.grpIcon.PerformLayout()
        Me.grpFormLayoutStyle.ResumeLayout(False)
        Me.grpFormLayoutStyle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
