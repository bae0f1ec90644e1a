<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckComment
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
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnNO = New System.Windows.Forms.Button
        Me.cmbComments = New Easy.Win.EasyBase.BasicDataComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(12, 12)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Size = New System.Drawing.Size(410, 218)
        Me.txtComment.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(428, 23)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(98, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "批准(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnNO
        '
        Me.btnNO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNO.Location = New System.Drawing.Point(428, 52)
        Me.btnNO.Name = "btnNO"
        Me.btnNO.Size = New System.Drawing.Size(98, 23)
        Me.btnNO.TabIndex = 2
        Me.btnNO.Text = "不批准(&N)"
        Me.btnNO.UseVisualStyleBackColor = True
        '
        'cmbComments
        '
        Me.cmbComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbComments.ColumnInfo = "Name:FName;Alias:;Caption:;DataType:0;Alignment:1;Format:;Visible:True;Query:Fa" & _
            "lse;Filter:False;SpellSeek:True;Width:0"
        Me.cmbComments.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.[String]
        Me.cmbComments.DB_AutoPostBack = False
        Me.cmbComments.FixedAttachFilter = ""
        Me.cmbComments.Format = "FName"
        Me.cmbComments.LabelText = "常用:"
        Me.cmbComments.Location = New System.Drawing.Point(12, 238)
        Me.cmbComments.Name = "cmbComments"
        Me.cmbComments.OriginalValue = Nothing
        Me.cmbComments.ShowLabel = True
        Me.cmbComments.Size = New System.Drawing.Size(410, 21)
        Me.cmbComments.TabIndex = 3
        Me.cmbComments.TableName = ""
        Me.cmbComments.TempAttachFilter = ""
        Me.cmbComments.TextField = "FName"
        Me.cmbComments.Validation = False
        Me.cmbComments.ValueField = "FName"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(428, 81)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(98, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmCheckComment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(536, 271)
        Me.Controls.Add(Me.cmbComments)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNO)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtComment)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCheckComment"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "批注"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnNO As System.Windows.Forms.Button
    Friend WithEvents cmbComments As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
