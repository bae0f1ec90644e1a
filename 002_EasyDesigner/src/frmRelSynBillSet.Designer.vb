<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelSynBillSet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRelSynBillSet))
        Me.cmbSrcBillType = New Easy.Win.Input.EasyComboBox
        Me.cmdTrgBillType = New Easy.Win.Input.EasyComboBox
        Me.cmbSrcRelField = New Easy.Win.Input.EasyComboBox
        Me.cmbTagRelField = New Easy.Win.Input.EasyComboBox
        Me.cmbSrcCheckLevel = New System.Windows.Forms.ComboBox
        Me.cmbTagCheckLevel = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkActive = New System.Windows.Forms.CheckBox
        Me.chkTagAutoCheck = New System.Windows.Forms.CheckBox
        Me.chkTagAutoDisable = New System.Windows.Forms.CheckBox
        Me.chkTagAutoDele = New System.Windows.Forms.CheckBox
        Me.chkTagNoFreeDele = New System.Windows.Forms.CheckBox
        Me.chkTagNoFreeDisable = New System.Windows.Forms.CheckBox
        Me.chkTagNoFreeCheck = New System.Windows.Forms.CheckBox
        Me.chkTagNoFreeEdit = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'cmbSrcBillType
        '
        Me.cmbSrcBillType.ColumnInfo = resources.GetString("cmbSrcBillType.ColumnInfo")
        Me.cmbSrcBillType.DataType = CType(1, Easy.Win.Input.EasyComboBox.FieldTypeEnum)
        Me.cmbSrcBillType.DB_AutoPostBack = False
        Me.cmbSrcBillType.LabelText = "源单据代码：  "
        Me.cmbSrcBillType.Location = New System.Drawing.Point(12, 12)
        Me.cmbSrcBillType.Name = "cmbSrcBillType"
        Me.cmbSrcBillType.OriginalValue = Nothing
        Me.cmbSrcBillType.ShowLabel = True
        Me.cmbSrcBillType.Size = New System.Drawing.Size(303, 21)
        Me.cmbSrcBillType.SourceString = "Select FTemplateID,FTemplateName from t_m_form Where FClass=0 And FVisible=1"
        Me.cmbSrcBillType.TabIndex = 0
        Me.cmbSrcBillType.TextField = "FTemplateID"
        Me.cmbSrcBillType.ValidationMessage = "无效的单据代码！"
        Me.cmbSrcBillType.ValueField = "FTemplateID"
        '
        'cmdTrgBillType
        '
        Me.cmdTrgBillType.ColumnInfo = resources.GetString("cmdTrgBillType.ColumnInfo")
        Me.cmdTrgBillType.DataType = CType(1, Easy.Win.Input.EasyComboBox.FieldTypeEnum)
        Me.cmdTrgBillType.DB_AutoPostBack = False
        Me.cmdTrgBillType.LabelText = "控制单据代码："
        Me.cmdTrgBillType.Location = New System.Drawing.Point(321, 12)
        Me.cmdTrgBillType.Name = "cmdTrgBillType"
        Me.cmdTrgBillType.OriginalValue = "0"
        Me.cmdTrgBillType.ShowLabel = True
        Me.cmdTrgBillType.Size = New System.Drawing.Size(297, 21)
        Me.cmdTrgBillType.SourceString = "Select FTemplateID,FTemplateName,FUpdateTableName from t_m_form Where FClass=0"
        Me.cmdTrgBillType.TabIndex = 1
        Me.cmdTrgBillType.TextField = "FTemplateID"
        Me.cmdTrgBillType.ValidationMessage = "无效的单据代码！"
        Me.cmdTrgBillType.ValueField = "FTemplateID"
        '
        'cmbSrcRelField
        '
        Me.cmbSrcRelField.ColumnInfo = resources.GetString("cmbSrcRelField.ColumnInfo")
        Me.cmbSrcRelField.DataType = CType(1, Easy.Win.Input.EasyComboBox.FieldTypeEnum)
        Me.cmbSrcRelField.DB_AutoPostBack = False
        Me.cmbSrcRelField.LabelText = "关联字段：    "
        Me.cmbSrcRelField.Location = New System.Drawing.Point(12, 39)
        Me.cmbSrcRelField.Name = "cmbSrcRelField"
        Me.cmbSrcRelField.OriginalValue = Nothing
        Me.cmbSrcRelField.ShowLabel = True
        Me.cmbSrcRelField.Size = New System.Drawing.Size(303, 21)
        Me.cmbSrcRelField.TabIndex = 0
        Me.cmbSrcRelField.TextField = "FFieldName"
        Me.cmbSrcRelField.ValidationMessage = "无效的字段！"
        Me.cmbSrcRelField.ValueField = "FFieldName"
        '
        'cmbTagRelField
        '
        Me.cmbTagRelField.ColumnInfo = resources.GetString("cmbTagRelField.ColumnInfo")
        Me.cmbTagRelField.DataType = CType(1, Easy.Win.Input.EasyComboBox.FieldTypeEnum)
        Me.cmbTagRelField.DB_AutoPostBack = False
        Me.cmbTagRelField.LabelText = "关联字段：    "
        Me.cmbTagRelField.Location = New System.Drawing.Point(321, 39)
        Me.cmbTagRelField.Name = "cmbTagRelField"
        Me.cmbTagRelField.OriginalValue = "0"
        Me.cmbTagRelField.ShowLabel = True
        Me.cmbTagRelField.Size = New System.Drawing.Size(297, 21)
        Me.cmbTagRelField.TabIndex = 1
        Me.cmbTagRelField.TextField = "FFieldName"
        Me.cmbTagRelField.ValidationMessage = "无效的字段！"
        Me.cmbTagRelField.ValueField = "FFieldName"
        '
        'cmbSrcCheckLevel
        '
        Me.cmbSrcCheckLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSrcCheckLevel.FormattingEnabled = True
        Me.cmbSrcCheckLevel.Items.AddRange(New Object() {"一审/弃审后", "二审/弃审后", "三审/弃审后", "四审/弃审后", "五审/弃审后", "六审/弃审后", "七审/弃审后", "八审/弃审后"})
        Me.cmbSrcCheckLevel.Location = New System.Drawing.Point(101, 78)
        Me.cmbSrcCheckLevel.Name = "cmbSrcCheckLevel"
        Me.cmbSrcCheckLevel.Size = New System.Drawing.Size(73, 20)
        Me.cmbSrcCheckLevel.TabIndex = 5
        '
        'cmbTagCheckLevel
        '
        Me.cmbTagCheckLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTagCheckLevel.FormattingEnabled = True
        Me.cmbTagCheckLevel.Items.AddRange(New Object() {"一审/弃审", "二审/弃审", "三审/弃审", "四审/弃审", "五审/弃审", "六审/弃审", "七审/弃审", "八审/弃审"})
        Me.cmbTagCheckLevel.Location = New System.Drawing.Point(240, 76)
        Me.cmbTagCheckLevel.Name = "cmbTagCheckLevel"
        Me.cmbTagCheckLevel.Size = New System.Drawing.Size(73, 20)
        Me.cmbTagCheckLevel.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 182)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "备注："
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(101, 178)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(515, 21)
        Me.txtComment.TabIndex = 8
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(632, 10)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(632, 39)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkActive
        '
        Me.chkActive.AutoSize = True
        Me.chkActive.Checked = True
        Me.chkActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActive.Location = New System.Drawing.Point(101, 205)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(48, 16)
        Me.chkActive.TabIndex = 10
        Me.chkActive.Text = "激活"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'chkTagAutoCheck
        '
        Me.chkTagAutoCheck.AutoSize = True
        Me.chkTagAutoCheck.Checked = True
        Me.chkTagAutoCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTagAutoCheck.Location = New System.Drawing.Point(186, 80)
        Me.chkTagAutoCheck.Name = "chkTagAutoCheck"
        Me.chkTagAutoCheck.Size = New System.Drawing.Size(48, 16)
        Me.chkTagAutoCheck.TabIndex = 11
        Me.chkTagAutoCheck.Text = "自动"
        Me.chkTagAutoCheck.UseVisualStyleBackColor = True
        '
        'chkTagAutoDisable
        '
        Me.chkTagAutoDisable.AutoSize = True
        Me.chkTagAutoDisable.Checked = True
        Me.chkTagAutoDisable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTagAutoDisable.Location = New System.Drawing.Point(101, 104)
        Me.chkTagAutoDisable.Name = "chkTagAutoDisable"
        Me.chkTagAutoDisable.Size = New System.Drawing.Size(114, 16)
        Me.chkTagAutoDisable.TabIndex = 12
        Me.chkTagAutoDisable.Text = "自动作废/反作废"
        Me.chkTagAutoDisable.UseVisualStyleBackColor = True
        '
        'chkTagAutoDele
        '
        Me.chkTagAutoDele.AutoSize = True
        Me.chkTagAutoDele.Checked = True
        Me.chkTagAutoDele.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTagAutoDele.Location = New System.Drawing.Point(101, 126)
        Me.chkTagAutoDele.Name = "chkTagAutoDele"
        Me.chkTagAutoDele.Size = New System.Drawing.Size(72, 16)
        Me.chkTagAutoDele.TabIndex = 13
        Me.chkTagAutoDele.Text = "自动删除"
        Me.chkTagAutoDele.UseVisualStyleBackColor = True
        '
        'chkTagNoFreeDele
        '
        Me.chkTagNoFreeDele.AutoSize = True
        Me.chkTagNoFreeDele.Checked = True
        Me.chkTagNoFreeDele.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTagNoFreeDele.Location = New System.Drawing.Point(415, 122)
        Me.chkTagNoFreeDele.Name = "chkTagNoFreeDele"
        Me.chkTagNoFreeDele.Size = New System.Drawing.Size(96, 16)
        Me.chkTagNoFreeDele.TabIndex = 15
        Me.chkTagNoFreeDele.Text = "禁止自由删除"
        Me.chkTagNoFreeDele.UseVisualStyleBackColor = True
        '
        'chkTagNoFreeDisable
        '
        Me.chkTagNoFreeDisable.AutoSize = True
        Me.chkTagNoFreeDisable.Checked = True
        Me.chkTagNoFreeDisable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTagNoFreeDisable.Location = New System.Drawing.Point(415, 100)
        Me.chkTagNoFreeDisable.Name = "chkTagNoFreeDisable"
        Me.chkTagNoFreeDisable.Size = New System.Drawing.Size(138, 16)
        Me.chkTagNoFreeDisable.TabIndex = 14
        Me.chkTagNoFreeDisable.Text = "禁止自由作废/反作废"
        Me.chkTagNoFreeDisable.UseVisualStyleBackColor = True
        '
        'chkTagNoFreeCheck
        '
        Me.chkTagNoFreeCheck.AutoSize = True
        Me.chkTagNoFreeCheck.Checked = True
        Me.chkTagNoFreeCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTagNoFreeCheck.Location = New System.Drawing.Point(415, 78)
        Me.chkTagNoFreeCheck.Name = "chkTagNoFreeCheck"
        Me.chkTagNoFreeCheck.Size = New System.Drawing.Size(126, 16)
        Me.chkTagNoFreeCheck.TabIndex = 16
        Me.chkTagNoFreeCheck.Text = "禁止自由审核/弃审"
        Me.chkTagNoFreeCheck.UseVisualStyleBackColor = True
        '
        'chkTagNoFreeEdit
        '
        Me.chkTagNoFreeEdit.AutoSize = True
        Me.chkTagNoFreeEdit.Checked = True
        Me.chkTagNoFreeEdit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTagNoFreeEdit.Location = New System.Drawing.Point(415, 144)
        Me.chkTagNoFreeEdit.Name = "chkTagNoFreeEdit"
        Me.chkTagNoFreeEdit.Size = New System.Drawing.Size(96, 16)
        Me.chkTagNoFreeEdit.TabIndex = 15
        Me.chkTagNoFreeEdit.Text = "禁止自由修改"
        Me.chkTagNoFreeEdit.UseVisualStyleBackColor = True
        '
        'frmRelSynBillSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(719, 245)
        Me.Controls.Add(Me.chkTagNoFreeCheck)
        Me.Controls.Add(Me.chkTagNoFreeEdit)
        Me.Controls.Add(Me.chkTagNoFreeDele)
        Me.Controls.Add(Me.chkTagNoFreeDisable)
        Me.Controls.Add(Me.chkTagAutoDele)
        Me.Controls.Add(Me.chkTagAutoDisable)
        Me.Controls.Add(Me.chkTagAutoCheck)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbTagCheckLevel)
        Me.Controls.Add(Me.cmbSrcCheckLevel)
        Me.Controls.Add(Me.cmbTagRelField)
        Me.Controls.Add(Me.cmdTrgBillType)
        Me.Controls.Add(Me.cmbSrcRelField)
        Me.Controls.Add(Me.cmbSrcBillType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRelaCtlBillSet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "单据关联同步设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbSrcBillType As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmdTrgBillType As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmbSrcRelField As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmbTagRelField As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmbSrcCheckLevel As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTagCheckLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagAutoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagAutoDisable As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagAutoDele As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagNoFreeDele As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagNoFreeDisable As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagNoFreeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagNoFreeEdit As System.Windows.Forms.CheckBox
End Class
