<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportStyle3_CellExpBuilder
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.btnOperator13 = New System.Windows.Forms.Button
        Me.btnOperator14 = New System.Windows.Forms.Button
        Me.btnOperator6 = New System.Windows.Forms.Button
        Me.btnOperator11 = New System.Windows.Forms.Button
        Me.btnOperator5 = New System.Windows.Forms.Button
        Me.btnOperator12 = New System.Windows.Forms.Button
        Me.btnOperator4 = New System.Windows.Forms.Button
        Me.btnOperator7 = New System.Windows.Forms.Button
        Me.btnOperator3 = New System.Windows.Forms.Button
        Me.btnOperator8 = New System.Windows.Forms.Button
        Me.btnOperator2 = New System.Windows.Forms.Button
        Me.btnOperator9 = New System.Windows.Forms.Button
        Me.btnOperator1 = New System.Windows.Forms.Button
        Me.btnOperator10 = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lstFunction = New System.Windows.Forms.ListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.brnEmpty = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.SplitContainer1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(528, 364)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "表达式："
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator13)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator14)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator6)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator11)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator5)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator12)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator7)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator8)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator9)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOperator10)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox4)
        Me.SplitContainer1.Size = New System.Drawing.Size(522, 344)
        Me.SplitContainer1.SplitterDistance = 48
        Me.SplitContainer1.TabIndex = 4
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.HideSelection = False
        Me.TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(522, 48)
        Me.TextBox1.TabIndex = 0
        '
        'btnOperator13
        '
        Me.btnOperator13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator13.Location = New System.Drawing.Point(448, 188)
        Me.btnOperator13.Name = "btnOperator13"
        Me.btnOperator13.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator13.TabIndex = 13
        Me.btnOperator13.Text = "And"
        '
        'btnOperator14
        '
        Me.btnOperator14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator14.Location = New System.Drawing.Point(484, 188)
        Me.btnOperator14.Name = "btnOperator14"
        Me.btnOperator14.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator14.TabIndex = 14
        Me.btnOperator14.Text = "Or"
        '
        'btnOperator6
        '
        Me.btnOperator6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator6.Location = New System.Drawing.Point(484, 64)
        Me.btnOperator6.Name = "btnOperator6"
        Me.btnOperator6.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator6.TabIndex = 6
        Me.btnOperator6.Text = "<>"
        '
        'btnOperator11
        '
        Me.btnOperator11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator11.Location = New System.Drawing.Point(448, 157)
        Me.btnOperator11.Name = "btnOperator11"
        Me.btnOperator11.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator11.TabIndex = 11
        Me.btnOperator11.Text = "("
        '
        'btnOperator5
        '
        Me.btnOperator5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator5.Location = New System.Drawing.Point(448, 64)
        Me.btnOperator5.Name = "btnOperator5"
        Me.btnOperator5.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator5.TabIndex = 5
        Me.btnOperator5.Text = "="
        '
        'btnOperator12
        '
        Me.btnOperator12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator12.Location = New System.Drawing.Point(484, 157)
        Me.btnOperator12.Name = "btnOperator12"
        Me.btnOperator12.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator12.TabIndex = 12
        Me.btnOperator12.Text = ")"
        '
        'btnOperator4
        '
        Me.btnOperator4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator4.Location = New System.Drawing.Point(484, 33)
        Me.btnOperator4.Name = "btnOperator4"
        Me.btnOperator4.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator4.TabIndex = 4
        Me.btnOperator4.Text = "/"
        '
        'btnOperator7
        '
        Me.btnOperator7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator7.Location = New System.Drawing.Point(448, 95)
        Me.btnOperator7.Name = "btnOperator7"
        Me.btnOperator7.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator7.TabIndex = 7
        Me.btnOperator7.Text = ">"
        '
        'btnOperator3
        '
        Me.btnOperator3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator3.Location = New System.Drawing.Point(448, 33)
        Me.btnOperator3.Name = "btnOperator3"
        Me.btnOperator3.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator3.TabIndex = 3
        Me.btnOperator3.Text = "*"
        '
        'btnOperator8
        '
        Me.btnOperator8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator8.Location = New System.Drawing.Point(484, 95)
        Me.btnOperator8.Name = "btnOperator8"
        Me.btnOperator8.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator8.TabIndex = 8
        Me.btnOperator8.Text = "<"
        '
        'btnOperator2
        '
        Me.btnOperator2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator2.Location = New System.Drawing.Point(484, 2)
        Me.btnOperator2.Name = "btnOperator2"
        Me.btnOperator2.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator2.TabIndex = 2
        Me.btnOperator2.Text = "-"
        '
        'btnOperator9
        '
        Me.btnOperator9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator9.Location = New System.Drawing.Point(448, 126)
        Me.btnOperator9.Name = "btnOperator9"
        Me.btnOperator9.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator9.TabIndex = 9
        Me.btnOperator9.Text = ">="
        '
        'btnOperator1
        '
        Me.btnOperator1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator1.Location = New System.Drawing.Point(448, 2)
        Me.btnOperator1.Name = "btnOperator1"
        Me.btnOperator1.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator1.TabIndex = 1
        Me.btnOperator1.Text = "+"
        '
        'btnOperator10
        '
        Me.btnOperator10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOperator10.Location = New System.Drawing.Point(484, 126)
        Me.btnOperator10.Name = "btnOperator10"
        Me.btnOperator10.Size = New System.Drawing.Size(31, 26)
        Me.btnOperator10.TabIndex = 10
        Me.btnOperator10.Text = "<="
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.lstFunction)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(436, 288)
        Me.GroupBox4.TabIndex = 16
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "函数"
        '
        'lstFunction
        '
        Me.lstFunction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFunction.ItemHeight = 12
        Me.lstFunction.Items.AddRange(New Object() {"Int() 取整", "Fix() 取整", "Cint() 四舍五入后取整", "Abs() 取绝对值", "Round() 四舍五入", "Date() 今天日期", "IIF(,,) 逻辑函数", "MOD 被除数除以除数的余数", "Sum(row1-row2) Sum(起始行号-截止行号)", "Sum(row1-row2,) Sum(起始行号-截止行号,列名)"})
        Me.lstFunction.Location = New System.Drawing.Point(3, 17)
        Me.lstFunction.Name = "lstFunction"
        Me.lstFunction.Size = New System.Drawing.Size(430, 268)
        Me.lstFunction.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(222, 377)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(104, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "确定"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(344, 377)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "放弃"
        '
        'brnEmpty
        '
        Me.brnEmpty.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.brnEmpty.Location = New System.Drawing.Point(96, 377)
        Me.brnEmpty.Name = "brnEmpty"
        Me.brnEmpty.Size = New System.Drawing.Size(104, 23)
        Me.brnEmpty.TabIndex = 5
        Me.brnEmpty.Text = "清除"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 414)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(365, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "双击函数列表获取函数表达式，点选报表单元格获取单元格表达式。"
        '
        'frmReportStyle3_CellExpBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(542, 446)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.brnEmpty)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportStyle3_CellExpBuilder"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "单元格表达式生成器"
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnOperator13 As System.Windows.Forms.Button
    Friend WithEvents btnOperator14 As System.Windows.Forms.Button
    Friend WithEvents btnOperator6 As System.Windows.Forms.Button
    Friend WithEvents btnOperator11 As System.Windows.Forms.Button
    Friend WithEvents btnOperator5 As System.Windows.Forms.Button
    Friend WithEvents btnOperator12 As System.Windows.Forms.Button
    Friend WithEvents btnOperator4 As System.Windows.Forms.Button
    Friend WithEvents btnOperator7 As System.Windows.Forms.Button
    Friend WithEvents btnOperator3 As System.Windows.Forms.Button
    Friend WithEvents btnOperator8 As System.Windows.Forms.Button
    Friend WithEvents btnOperator2 As System.Windows.Forms.Button
    Friend WithEvents btnOperator9 As System.Windows.Forms.Button
    Friend WithEvents btnOperator1 As System.Windows.Forms.Button
    Friend WithEvents btnOperator10 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lstFunction As System.Windows.Forms.ListBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents brnEmpty As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
