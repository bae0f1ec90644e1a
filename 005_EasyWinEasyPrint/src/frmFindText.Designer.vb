Partial Class frmFindText
    Inherits C1.Win.C1PrintPreview.C1FindTextForm

    'Form 重写 Dispose，以清理组件列表。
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
        Me.m_grpDirection.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_lblFind
        '
        Me.m_lblFind.Text = "查找内容(&N):"
        '
        'm_chkWholeWord
        '
        Me.m_chkWholeWord.Text = "全字匹配(&W)"
        '
        'm_chkMatchCase
        '
        Me.m_chkMatchCase.Text = "大小写匹配(&C)"
        '
        'm_grpDirection
        '
        Me.m_grpDirection.Text = "方向"
        '
        'm_rbtnSearchUp
        '
        Me.m_rbtnSearchUp.Text = "向上(&U)"
        '
        'm_rbtnSearchDown
        '
        Me.m_rbtnSearchDown.Text = "向下(&D)"
        '
        'm_cmbFindWhat
        '
        Me.m_cmbFindWhat.ItemHeight = 12
        '
        'm_btnFindNext
        '
        Me.m_btnFindNext.Text = "查找下一个(&F)"
        '
        'm_btnCancel
        '
        Me.m_btnCancel.Text = "关闭"
        '
        'frmFindText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(418, 87)
        Me.Name = "frmFindText"
        Me.Text = "查找"
        Me.m_grpDirection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
