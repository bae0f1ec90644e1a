<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatchEditGridItem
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatchEditGridItem))
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.EasyDatePicker1 = New Easy.Win.Input.EasyDatePicker
        Me.EasyComboBox1 = New Easy.Win.Input.EasyComboBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbField = New Easy.Win.Input.ComboBox
        Me.lblState = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(226, 19)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox1.TabIndex = 20
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(59, 42)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(237, 50)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "应用范围"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(123, 20)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(107, 16)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "表格内所有记录"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(107, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "表格内选中记录"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'EasyDatePicker1
        '
        Me.EasyDatePicker1.ContextMenuTextBox = Nothing
        Me.EasyDatePicker1.DB_AbleUsers = Nothing
        Me.EasyDatePicker1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EasyDatePicker1.DB_DBKey = False
        Me.EasyDatePicker1.DB_DefaultValue = Nothing
        Me.EasyDatePicker1.DB_Descript = Nothing
        Me.EasyDatePicker1.DB_Editable = False
        Me.EasyDatePicker1.DB_EditableExpress = Nothing
        Me.EasyDatePicker1.DB_Expression = Nothing
        Me.EasyDatePicker1.DB_FieldName = Nothing
        Me.EasyDatePicker1.DB_Filter = True
        Me.EasyDatePicker1.DB_FilterIndex = 0
        Me.EasyDatePicker1.DB_MustInput = False
        Me.EasyDatePicker1.DB_Print = True
        Me.EasyDatePicker1.DB_Protect = False
        Me.EasyDatePicker1.DB_RelationField = Nothing
        Me.EasyDatePicker1.DB_SelActiveByField = Nothing
        Me.EasyDatePicker1.DB_SrcField = Nothing
        Me.EasyDatePicker1.DB_SrcTable = Nothing
        Me.EasyDatePicker1.DB_Update = False
        Me.EasyDatePicker1.DB_ValidationMessage = Nothing
        Me.EasyDatePicker1.DB_ValidationString = Nothing
        Me.EasyDatePicker1.DB_Visible = 1
        Me.EasyDatePicker1.DB_VisibleExpress = Nothing
        Me.EasyDatePicker1.LabelText = "Label"
        Me.EasyDatePicker1.Location = New System.Drawing.Point(187, 15)
        Me.EasyDatePicker1.Name = "EasyDatePicker1"
        Me.EasyDatePicker1.OriginalValue = Nothing
        Me.EasyDatePicker1.Size = New System.Drawing.Size(109, 21)
        Me.EasyDatePicker1.TabIndex = 18
        '
        'EasyComboBox1
        '
        Me.EasyComboBox1.ColumnInfo = resources.GetString("EasyComboBox1.ColumnInfo")
        Me.EasyComboBox1.Connection = Nothing
        Me.EasyComboBox1.ContextMenuTextBox = Nothing
        Me.EasyComboBox1.DB_AbleUsers = Nothing
        Me.EasyComboBox1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EasyComboBox1.DB_AttachFilter = Nothing
        Me.EasyComboBox1.DB_DBKey = False
        Me.EasyComboBox1.DB_DefaultValue = Nothing
        Me.EasyComboBox1.DB_Descript = Nothing
        Me.EasyComboBox1.DB_DisplayField = Nothing
        Me.EasyComboBox1.DB_DynFixedAttachFilter = Nothing
        Me.EasyComboBox1.DB_DynTempAttachFilter = Nothing
        Me.EasyComboBox1.DB_Editable = False
        Me.EasyComboBox1.DB_EditableExpress = Nothing
        Me.EasyComboBox1.DB_Expression = Nothing
        Me.EasyComboBox1.DB_FieldName = Nothing
        Me.EasyComboBox1.DB_Filter = True
        Me.EasyComboBox1.DB_FilterAttachFilter = Nothing
        Me.EasyComboBox1.DB_FilterIndex = 0
        Me.EasyComboBox1.DB_FilterTempAttachFilter = Nothing
        Me.EasyComboBox1.DB_MustInput = False
        Me.EasyComboBox1.DB_Print = True
        Me.EasyComboBox1.DB_Protect = False
        Me.EasyComboBox1.DB_RelationField = Nothing
        Me.EasyComboBox1.DB_SelActiveByField = Nothing
        Me.EasyComboBox1.DB_SourceString = Nothing
        Me.EasyComboBox1.DB_SrcField = Nothing
        Me.EasyComboBox1.DB_SrcTable = Nothing
        Me.EasyComboBox1.DB_TempAttachFilter = Nothing
        Me.EasyComboBox1.DB_Update = False
        Me.EasyComboBox1.DB_ValidationString = Nothing
        Me.EasyComboBox1.DB_Visible = 1
        Me.EasyComboBox1.DB_VisibleExpress = Nothing
        Me.EasyComboBox1.Format = Nothing
        Me.EasyComboBox1.LabelText = "Label"
        Me.EasyComboBox1.Location = New System.Drawing.Point(187, 15)
        Me.EasyComboBox1.Name = "EasyComboBox1"
        Me.EasyComboBox1.OriginalValue = 0
        Me.EasyComboBox1.Size = New System.Drawing.Size(109, 21)
        Me.EasyComboBox1.SourceString = Nothing
        Me.EasyComboBox1.TabIndex = 17
        Me.EasyComboBox1.TextField = "FCode"
        Me.EasyComboBox1.ValidationString = Nothing
        Me.EasyComboBox1.ValueField = "FID"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(187, 15)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(109, 21)
        Me.TextBox1.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(170, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "="
        '
        'cmbField
        '
        Me.cmbField.Connection = Nothing
        Me.cmbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbField.FormattingEnabled = True
        Me.cmbField.Location = New System.Drawing.Point(59, 16)
        Me.cmbField.Name = "cmbField"
        Me.cmbField.Size = New System.Drawing.Size(105, 20)
        Me.cmbField.SourceString = Nothing
        Me.cmbField.TabIndex = 14
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(12, 109)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(71, 12)
        Me.lblState.TabIndex = 12
        Me.lblState.Text = "正在修改..."
        Me.lblState.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "项目："
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(219, 107)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(127, 107)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmBatchEditGridItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(314, 152)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.EasyDatePicker1)
        Me.Controls.Add(Me.EasyComboBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbField)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatchEditGridItem"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "成批修改"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents EasyDatePicker1 As Easy.Win.Input.EasyDatePicker
    Friend WithEvents EasyComboBox1 As Easy.Win.Input.EasyComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbField As Easy.Win.Input.ComboBox
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
