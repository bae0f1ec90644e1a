<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintFormatNew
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFormatID As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFormatName As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents cmbParent As Easy.Win.Input.ComboBox
    Friend WithEvents lblParent As System.Windows.Forms.Label
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintFormatNew))
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblParent = New System.Windows.Forms.Label
        Me.txtFormatID = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtFormatName = New System.Windows.Forms.TextBox
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbParent = New Easy.Win.Input.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "模板代码："
        '
        'lblParent
        '
        Me.lblParent.Location = New System.Drawing.Point(10, 20)
        Me.lblParent.Name = "lblParent"
        Me.lblParent.Size = New System.Drawing.Size(66, 17)
        Me.lblParent.TabIndex = 5
        Me.lblParent.Text = "单据："
        Me.lblParent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFormatID
        '
        Me.txtFormatID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFormatID.Location = New System.Drawing.Point(76, 42)
        Me.txtFormatID.Name = "txtFormatID"
        Me.txtFormatID.Size = New System.Drawing.Size(368, 21)
        Me.txtFormatID.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "模板名称："
        '
        'txtFormatName
        '
        Me.txtFormatName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFormatName.Location = New System.Drawing.Point(76, 70)
        Me.txtFormatName.Name = "txtFormatName"
        Me.txtFormatName.Size = New System.Drawing.Size(368, 21)
        Me.txtFormatName.TabIndex = 6
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(76, 98)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(368, 21)
        Me.txtComment.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "备注："
        '
        'cmbParent
        '
        Me.cmbParent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbParent.Connection = Nothing
        Me.cmbParent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParent.Location = New System.Drawing.Point(76, 14)
        Me.cmbParent.Name = "cmbParent"
        Me.cmbParent.Size = New System.Drawing.Size(368, 20)
        Me.cmbParent.SourceString = Nothing
        Me.cmbParent.TabIndex = 8
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(360, 186)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "放弃(&C)"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(254, 186)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 19
        Me.btnOk.Text = "确定(&O)"
        '
        'txtParentCode
        '
        Me.txtParentCode.ColumnInfo = resources.GetString("txtParentCode.ColumnInfo")
        Me.txtParentCode.DB_AutoPostBack = False
        Me.txtParentCode.LabelBackColor = System.Drawing.Color.White
        Me.txtParentCode.LabelForeColor = System.Drawing.Color.Black
        Me.txtParentCode.LabelText = "Label"
        Me.txtParentCode.Location = New System.Drawing.Point(76, 13)
        Me.txtParentCode.Name = "txtParentCode"
        Me.txtParentCode.OriginalValue = 0
        Me.txtParentCode.Size = New System.Drawing.Size(368, 21)
        Me.txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='UDFPrintTemplate' Order by FCode"
        Me.txtParentCode.TabIndex = 25
        Me.txtParentCode.Visible = False
        '
        'frmPrintFormatNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(458, 239)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFormatID)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtFormatName)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblParent)
        Me.Controls.Add(Me.cmbParent)
        Me.Controls.Add(Me.txtParentCode)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintFormatNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新建打印模板"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
