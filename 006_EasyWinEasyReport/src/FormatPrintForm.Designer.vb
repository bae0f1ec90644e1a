Partial Public Class FormatPrintForm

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

    Friend WithEvents DataWindow1 As Easy.Win.MiriBex.DataWindow

    '注意：以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DataWindow1 = New Easy.Win.MiriBex.DataWindow
        Me.SuspendLayout()
        '
        'DataWindow1
        '
        Me.DataWindow1.DataWindowTemplateID = Nothing
        Me.DataWindow1.DBPrimaryKey = "FBillID"
        Me.DataWindow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataWindow1.FixedAttachFilter = Nothing
        Me.DataWindow1.Location = New System.Drawing.Point(0, 0)
        Me.DataWindow1.Name = "DataWindow1"
        Me.DataWindow1.Size = New System.Drawing.Size(600, 449)
        Me.DataWindow1.TabIndex = 0
        Me.DataWindow1.TempAttachFilter = Nothing
        Me.DataWindow1.UserPrimaryKey = "FBillNo"
        '
        'FormatPrintForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(600, 449)
        Me.Controls.Add(Me.DataWindow1)
        Me.Name = "FormatPrintForm"
        Me.Text = "格式打印窗体"
        Me.ResumeLayout(False)

    End Sub

End Class
