<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckCommentTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataWindow1 = New Easy.Win.MiriBex.DataWindow
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnNO = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'DataWindow1
        '
        Me.DataWindow1.ActiveEditorBeginNew = Nothing
        Me.DataWindow1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataWindow1.DBPrimaryKey = "FBillID"
        Me.DataWindow1.FixedAttachFilter = Nothing
        Me.DataWindow1.Location = New System.Drawing.Point(8, 8)
        Me.DataWindow1.Modification = Easy.Win.EasyGrid.ModificationEnum.Update
        Me.DataWindow1.Name = "DataWindow1"
        Me.DataWindow1.Size = New System.Drawing.Size(375, 300)
        Me.DataWindow1.TabIndex = 1
        Me.DataWindow1.TempAttachFilter = Nothing
        Me.DataWindow1.UserPrimaryKey = "FBillNo"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(389, 70)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(98, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnNO
        '
        Me.btnNO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNO.Location = New System.Drawing.Point(389, 41)
        Me.btnNO.Name = "btnNO"
        Me.btnNO.Size = New System.Drawing.Size(98, 23)
        Me.btnNO.TabIndex = 4
        Me.btnNO.Text = "不批准(&N)"
        Me.btnNO.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(389, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(98, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "批准(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmCheckCommentTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 320)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNO)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.DataWindow1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCheckCommentTemplate"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCheckCommentTemplate"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataWindow1 As Easy.Win.MiriBex.DataWindow
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNO As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
