<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFixedPage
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
        Me.DataWindow1 = New Easy.Win.MiriBex.DataWindow
        Me.SuspendLayout()
        '
        'DataWindow1
        '
        Me.DataWindow1.ActiveEditorBeginNew = Nothing
        Me.DataWindow1.DBPrimaryKey = "FBillID"
        Me.DataWindow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataWindow1.FixedAttachFilter = Nothing
        Me.DataWindow1.Location = New System.Drawing.Point(0, 0)
        Me.DataWindow1.Modification = Easy.Win.EasyGrid.ModificationEnum.DeleteThenInsert
        Me.DataWindow1.Name = "DataWindow1"
        Me.DataWindow1.Size = New System.Drawing.Size(619, 488)
        Me.DataWindow1.TabIndex = 0
        Me.DataWindow1.TempAttachFilter = Nothing
        Me.DataWindow1.UserPrimaryKey = "FBillNo"
        '
        'frmFixedPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(619, 488)
        Me.ControlBox = False
        Me.Controls.Add(Me.DataWindow1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmFixedPage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataWindow1 As Easy.Win.MiriBex.DataWindow
End Class
