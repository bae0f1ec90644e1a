<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomDBFieldEdit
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
        Me.txtSize = New System.Windows.Forms.NumericUpDown
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.txtSQLColumnName = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtDefault = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblLength = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.CmbRelData = New Easy.Win.Input.ComboBox
        Me.CmbDataType = New System.Windows.Forms.ComboBox
        Me.chkAllowNull = New System.Windows.Forms.CheckBox
        Me.txtPointN = New System.Windows.Forms.NumericUpDown
        Me.lblPointN = New System.Windows.Forms.Label
        Me.chkDBKey = New System.Windows.Forms.CheckBox
        Me.btnSetItemSrcFilter = New System.Windows.Forms.Button
        Me.pnlImgStoreType = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.rdoImgStoreType1 = New System.Windows.Forms.RadioButton
        Me.rdoImgStoreType2 = New System.Windows.Forms.RadioButton
        CType(Me.txtSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPointN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImgStoreType.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSize
        '
        Me.txtSize.Location = New System.Drawing.Point(206, 86)
        Me.txtSize.Maximum = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.txtSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(76, 21)
        Me.txtSize.TabIndex = 29
        Me.txtSize.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(354, 48)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 37
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(354, 8)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 35
        Me.btnOk.Text = "确定(&O)"
        '
        'txtSQLColumnName
        '
        Me.txtSQLColumnName.Location = New System.Drawing.Point(74, 112)
        Me.txtSQLColumnName.Name = "txtSQLColumnName"
        Me.txtSQLColumnName.Size = New System.Drawing.Size(263, 21)
        Me.txtSQLColumnName.TabIndex = 31
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "存储字段："
        '
        'txtDefault
        '
        Me.txtDefault.Location = New System.Drawing.Point(74, 139)
        Me.txtDefault.Name = "txtDefault"
        Me.txtDefault.Size = New System.Drawing.Size(263, 21)
        Me.txtDefault.TabIndex = 32
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 141)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "默认值："
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.Location = New System.Drawing.Point(164, 88)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(41, 12)
        Me.lblLength.TabIndex = 33
        Me.lblLength.Text = "长度："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "类型："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "关联："
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(74, 6)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(263, 21)
        Me.txtName.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "名称："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "备注："
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(74, 32)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(263, 21)
        Me.txtComment.TabIndex = 25
        '
        'CmbRelData
        '
        Me.CmbRelData.Connection = Nothing
        Me.CmbRelData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbRelData.Location = New System.Drawing.Point(74, 60)
        Me.CmbRelData.Name = "CmbRelData"
        Me.CmbRelData.Size = New System.Drawing.Size(263, 20)
        Me.CmbRelData.SourceString = Nothing
        Me.CmbRelData.TabIndex = 26
        '
        'CmbDataType
        '
        Me.CmbDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDataType.Items.AddRange(New Object() {"文本", "整数", "实数", "货币", "日期", "逻辑", "备注", "图像", "文档"})
        Me.CmbDataType.Location = New System.Drawing.Point(74, 86)
        Me.CmbDataType.Name = "CmbDataType"
        Me.CmbDataType.Size = New System.Drawing.Size(62, 20)
        Me.CmbDataType.TabIndex = 28
        '
        'chkAllowNull
        '
        Me.chkAllowNull.Checked = True
        Me.chkAllowNull.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowNull.Location = New System.Drawing.Point(74, 184)
        Me.chkAllowNull.Name = "chkAllowNull"
        Me.chkAllowNull.Size = New System.Drawing.Size(49, 19)
        Me.chkAllowNull.TabIndex = 40
        Me.chkAllowNull.Text = "Null"
        '
        'txtPointN
        '
        Me.txtPointN.Location = New System.Drawing.Point(299, 86)
        Me.txtPointN.Maximum = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.txtPointN.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtPointN.Name = "txtPointN"
        Me.txtPointN.Size = New System.Drawing.Size(38, 21)
        Me.txtPointN.TabIndex = 41
        Me.txtPointN.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtPointN.Visible = False
        '
        'lblPointN
        '
        Me.lblPointN.AutoSize = True
        Me.lblPointN.Location = New System.Drawing.Point(284, 88)
        Me.lblPointN.Name = "lblPointN"
        Me.lblPointN.Size = New System.Drawing.Size(17, 12)
        Me.lblPointN.TabIndex = 33
        Me.lblPointN.Text = "，"
        Me.lblPointN.Visible = False
        '
        'chkDBKey
        '
        Me.chkDBKey.Location = New System.Drawing.Point(74, 165)
        Me.chkDBKey.Name = "chkDBKey"
        Me.chkDBKey.Size = New System.Drawing.Size(49, 19)
        Me.chkDBKey.TabIndex = 42
        Me.chkDBKey.Text = "主键"
        '
        'btnSetItemSrcFilter
        '
        Me.btnSetItemSrcFilter.Location = New System.Drawing.Point(314, 60)
        Me.btnSetItemSrcFilter.Name = "btnSetItemSrcFilter"
        Me.btnSetItemSrcFilter.Size = New System.Drawing.Size(23, 20)
        Me.btnSetItemSrcFilter.TabIndex = 46
        Me.btnSetItemSrcFilter.Text = ">"
        Me.btnSetItemSrcFilter.UseVisualStyleBackColor = True
        '
        'pnlImgStoreType
        '
        Me.pnlImgStoreType.Controls.Add(Me.Label7)
        Me.pnlImgStoreType.Controls.Add(Me.rdoImgStoreType1)
        Me.pnlImgStoreType.Controls.Add(Me.rdoImgStoreType2)
        Me.pnlImgStoreType.Location = New System.Drawing.Point(137, 83)
        Me.pnlImgStoreType.Name = "pnlImgStoreType"
        Me.pnlImgStoreType.Size = New System.Drawing.Size(200, 26)
        Me.pnlImgStoreType.TabIndex = 50
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "存储方式："
        '
        'rdoImgStoreType1
        '
        Me.rdoImgStoreType1.AutoSize = True
        Me.rdoImgStoreType1.Checked = True
        Me.rdoImgStoreType1.Location = New System.Drawing.Point(75, 5)
        Me.rdoImgStoreType1.Name = "rdoImgStoreType1"
        Me.rdoImgStoreType1.Size = New System.Drawing.Size(59, 16)
        Me.rdoImgStoreType1.TabIndex = 47
        Me.rdoImgStoreType1.TabStop = True
        Me.rdoImgStoreType1.Text = "二进制"
        Me.rdoImgStoreType1.UseVisualStyleBackColor = True
        '
        'rdoImgStoreType2
        '
        Me.rdoImgStoreType2.AutoSize = True
        Me.rdoImgStoreType2.Location = New System.Drawing.Point(140, 5)
        Me.rdoImgStoreType2.Name = "rdoImgStoreType2"
        Me.rdoImgStoreType2.Size = New System.Drawing.Size(59, 16)
        Me.rdoImgStoreType2.TabIndex = 48
        Me.rdoImgStoreType2.Text = "文件名"
        Me.rdoImgStoreType2.UseVisualStyleBackColor = True
        '
        'frmCustomDBFieldEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(441, 223)
        Me.Controls.Add(Me.pnlImgStoreType)
        Me.Controls.Add(Me.btnSetItemSrcFilter)
        Me.Controls.Add(Me.chkDBKey)
        Me.Controls.Add(Me.txtPointN)
        Me.Controls.Add(Me.chkAllowNull)
        Me.Controls.Add(Me.txtSize)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtSQLColumnName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtDefault)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblLength)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.lblPointN)
        Me.Controls.Add(Me.CmbRelData)
        Me.Controls.Add(Me.CmbDataType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomDBFieldEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "字段属性"
        CType(Me.txtSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPointN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImgStoreType.ResumeLayout(False)
        Me.pnlImgStoreType.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtSQLColumnName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtDefault As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents CmbRelData As Win.Input.ComboBox
    Friend WithEvents CmbDataType As System.Windows.Forms.ComboBox
    Friend WithEvents chkAllowNull As System.Windows.Forms.CheckBox
    Friend WithEvents txtPointN As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPointN As System.Windows.Forms.Label
    Friend WithEvents btnSetItemSrcFilter As System.Windows.Forms.Button
    Friend WithEvents pnlImgStoreType As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rdoImgStoreType1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoImgStoreType2 As System.Windows.Forms.RadioButton
    Friend WithEvents chkDBKey As System.Windows.Forms.CheckBox
End Class
