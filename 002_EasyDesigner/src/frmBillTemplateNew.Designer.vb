<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBillTemplateNew
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtTemplateID As System.Windows.Forms.TextBox
    Friend WithEvents lblTemplateCode As System.Windows.Forms.Label
    Friend WithEvents lblTemplateName As System.Windows.Forms.Label
    Friend WithEvents txtTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbModel As Easy.Win.Input.ComboBox
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblBasicTemplateMsg As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbCommand As Easy.Win.Input.ComboBox
    Friend WithEvents chkMenuBatchVisible As System.Windows.Forms.CheckBox
    Friend WithEvents btnSelCommand As System.Windows.Forms.Button
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents cmbBasicClass As Easy.Win.Input.ComboBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBillTemplateNew))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtTemplateID = New System.Windows.Forms.TextBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.lblTemplateCode = New System.Windows.Forms.Label
        Me.lblTemplateName = New System.Windows.Forms.Label
        Me.txtTemplateName = New System.Windows.Forms.TextBox
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbModel = New Easy.Win.Input.ComboBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbBasicClass = New Easy.Win.Input.ComboBox
        Me.lblBasicTemplateMsg = New System.Windows.Forms.Label
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.cmbCommand = New Easy.Win.Input.ComboBox
        Me.chkMenuBatchVisible = New System.Windows.Forms.CheckBox
        Me.btnSelCommand = New System.Windows.Forms.Button
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.lblURL = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "标准模板："
        '
        'txtTemplateID
        '
        Me.txtTemplateID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTemplateID.Location = New System.Drawing.Point(83, 110)
        Me.txtTemplateID.Name = "txtTemplateID"
        Me.txtTemplateID.Size = New System.Drawing.Size(366, 21)
        Me.txtTemplateID.TabIndex = 1
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(85, 4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(104, 22)
        Me.RadioButton1.TabIndex = 16
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "单据模板"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(195, 4)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(138, 22)
        Me.RadioButton2.TabIndex = 17
        Me.RadioButton2.Text = "基础资料编辑模板"
        '
        'lblTemplateCode
        '
        Me.lblTemplateCode.AutoSize = True
        Me.lblTemplateCode.Location = New System.Drawing.Point(14, 112)
        Me.lblTemplateCode.Name = "lblTemplateCode"
        Me.lblTemplateCode.Size = New System.Drawing.Size(65, 12)
        Me.lblTemplateCode.TabIndex = 0
        Me.lblTemplateCode.Text = "模板代码："
        '
        'lblTemplateName
        '
        Me.lblTemplateName.AutoSize = True
        Me.lblTemplateName.Location = New System.Drawing.Point(14, 138)
        Me.lblTemplateName.Name = "lblTemplateName"
        Me.lblTemplateName.Size = New System.Drawing.Size(65, 12)
        Me.lblTemplateName.TabIndex = 2
        Me.lblTemplateName.Text = "模板名称："
        '
        'txtTemplateName
        '
        Me.txtTemplateName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTemplateName.Location = New System.Drawing.Point(83, 138)
        Me.txtTemplateName.Name = "txtTemplateName"
        Me.txtTemplateName.Size = New System.Drawing.Size(366, 21)
        Me.txtTemplateName.TabIndex = 3
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(83, 166)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(366, 21)
        Me.txtComment.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(38, 166)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "备注："
        '
        'cmbModel
        '
        Me.cmbModel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbModel.Connection = Nothing
        Me.cmbModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModel.Location = New System.Drawing.Point(83, 37)
        Me.cmbModel.Name = "cmbModel"
        Me.cmbModel.Size = New System.Drawing.Size(366, 20)
        Me.cmbModel.SourceString = Nothing
        Me.cmbModel.TabIndex = 3
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(272, 248)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(374, 248)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "放弃(&C)"
        '
        'txtParentCode
        '
        Me.txtParentCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParentCode.ColumnInfo = resources.GetString("txtParentCode.ColumnInfo")
        Me.txtParentCode.DB_AutoPostBack = False
        Me.txtParentCode.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtParentCode.LabelBackColor = System.Drawing.Color.White
        Me.txtParentCode.LabelForeColor = System.Drawing.Color.Black
        Me.txtParentCode.LabelText = "Label"
        Me.txtParentCode.Location = New System.Drawing.Point(83, 77)
        Me.txtParentCode.Name = "txtParentCode"
        Me.txtParentCode.OriginalValue = 0
        Me.txtParentCode.Size = New System.Drawing.Size(366, 21)
        Me.txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='Bill' Order by FCode"
        Me.txtParentCode.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "上级组："
        '
        'cmbBasicClass
        '
        Me.cmbBasicClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBasicClass.Connection = Nothing
        Me.cmbBasicClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBasicClass.Location = New System.Drawing.Point(83, 37)
        Me.cmbBasicClass.Name = "cmbBasicClass"
        Me.cmbBasicClass.Size = New System.Drawing.Size(366, 20)
        Me.cmbBasicClass.SourceString = Nothing
        Me.cmbBasicClass.TabIndex = 24
        '
        'lblBasicTemplateMsg
        '
        Me.lblBasicTemplateMsg.AutoSize = True
        Me.lblBasicTemplateMsg.Location = New System.Drawing.Point(83, 194)
        Me.lblBasicTemplateMsg.Name = "lblBasicTemplateMsg"
        Me.lblBasicTemplateMsg.Size = New System.Drawing.Size(233, 12)
        Me.lblBasicTemplateMsg.TabIndex = 25
        Me.lblBasicTemplateMsg.Text = "模板代码等于基础资料代码即为录入模板！"
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(332, 4)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(117, 22)
        Me.RadioButton3.TabIndex = 18
        Me.RadioButton3.Text = "菜单"
        '
        'cmbCommand
        '
        Me.cmbCommand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCommand.Connection = Nothing
        Me.cmbCommand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCommand.Location = New System.Drawing.Point(83, 37)
        Me.cmbCommand.Name = "cmbCommand"
        Me.cmbCommand.Size = New System.Drawing.Size(337, 20)
        Me.cmbCommand.SourceString = Nothing
        Me.cmbCommand.TabIndex = 13
        '
        'chkMenuBatchVisible
        '
        Me.chkMenuBatchVisible.AutoSize = True
        Me.chkMenuBatchVisible.Location = New System.Drawing.Point(83, 193)
        Me.chkMenuBatchVisible.Name = "chkMenuBatchVisible"
        Me.chkMenuBatchVisible.Size = New System.Drawing.Size(156, 16)
        Me.chkMenuBatchVisible.TabIndex = 7
        Me.chkMenuBatchVisible.Text = "查询与批处理菜单中可见"
        Me.chkMenuBatchVisible.UseVisualStyleBackColor = True
        '
        'btnSelCommand
        '
        Me.btnSelCommand.Location = New System.Drawing.Point(419, 37)
        Me.btnSelCommand.Name = "btnSelCommand"
        Me.btnSelCommand.Size = New System.Drawing.Size(30, 20)
        Me.btnSelCommand.TabIndex = 19
        Me.btnSelCommand.Text = "..."
        Me.btnSelCommand.UseVisualStyleBackColor = True
        '
        'txtURL
        '
        Me.txtURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtURL.Location = New System.Drawing.Point(83, 215)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(366, 21)
        Me.txtURL.TabIndex = 9
        Me.txtURL.Visible = False
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Location = New System.Drawing.Point(44, 218)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(35, 12)
        Me.lblURL.TabIndex = 8
        Me.lblURL.Text = "URL："
        Me.lblURL.Visible = False
        '
        'frmBillTemplateNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(471, 283)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.btnSelCommand)
        Me.Controls.Add(Me.chkMenuBatchVisible)
        Me.Controls.Add(Me.cmbCommand)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.lblBasicTemplateMsg)
        Me.Controls.Add(Me.txtParentCode)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.lblTemplateName)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.txtTemplateName)
        Me.Controls.Add(Me.lblTemplateCode)
        Me.Controls.Add(Me.txtTemplateID)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbModel)
        Me.Controls.Add(Me.cmbBasicClass)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBillTemplateNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新建模板"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
