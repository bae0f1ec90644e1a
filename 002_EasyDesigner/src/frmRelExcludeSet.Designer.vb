<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelExcludeSet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRelExcludeSet))
        Me.chkActive = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbSrcCheckLevel = New System.Windows.Forms.ComboBox
        Me.cmbSrcBillType = New Easy.Win.Input.EasyComboBox
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAddBillType = New System.Windows.Forms.Button
        Me.btnRemoveBillType = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkActive
        '
        Me.chkActive.AutoSize = True
        Me.chkActive.Checked = True
        Me.chkActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActive.Location = New System.Drawing.Point(101, 261)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(48, 16)
        Me.chkActive.TabIndex = 17
        Me.chkActive.Text = "激活"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(429, 313)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(266, 313)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(101, 234)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(443, 21)
        Me.txtComment.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 238)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "备注："
        '
        'cmbSrcCheckLevel
        '
        Me.cmbSrcCheckLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSrcCheckLevel.FormattingEnabled = True
        Me.cmbSrcCheckLevel.Items.AddRange(New Object() {"删除", "一审弃审", "二审弃审", "三审弃审", "四审弃审", "五审弃审", "六审弃审", "七审弃审", "八审弃审"})
        Me.cmbSrcCheckLevel.Location = New System.Drawing.Point(101, 43)
        Me.cmbSrcCheckLevel.Name = "cmbSrcCheckLevel"
        Me.cmbSrcCheckLevel.Size = New System.Drawing.Size(179, 20)
        Me.cmbSrcCheckLevel.TabIndex = 12
        '
        'cmbSrcBillType
        '
        Me.cmbSrcBillType.ColumnInfo = resources.GetString("cmbSrcBillType.ColumnInfo")
        Me.cmbSrcBillType.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
        Me.cmbSrcBillType.DB_AutoPostBack = False
        Me.cmbSrcBillType.LabelText = "单据代码：  "
        Me.cmbSrcBillType.Location = New System.Drawing.Point(22, 13)
        Me.cmbSrcBillType.Name = "cmbSrcBillType"
        Me.cmbSrcBillType.OriginalValue = Nothing
        Me.cmbSrcBillType.ShowLabel = True
        Me.cmbSrcBillType.Size = New System.Drawing.Size(522, 21)
        Me.cmbSrcBillType.SourceString = "Select FTemplateID,FTemplateName from t_m_form Where FClass=0 And FVisible=1"
        Me.cmbSrcBillType.TabIndex = 11
        Me.cmbSrcBillType.TextField = "FTemplateID"
        Me.cmbSrcBillType.ValidationMessage = "无效的单据代码！"
        Me.cmbSrcBillType.ValueField = "FTemplateID"
        '
        'EasyGrid1
        '
        Me.EasyGrid1.ColumnInfo = resources.GetString("EasyGrid1.ColumnInfo")
        Me.EasyGrid1.ExtendLastCol = True
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(101, 68)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 75
        Me.EasyGrid1.Size = New System.Drawing.Size(443, 160)
        Me.EasyGrid1.SourceString = resources.GetString("EasyGrid1.SourceString")
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "时机："
        '
        'btnAddBillType
        '
        Me.btnAddBillType.Location = New System.Drawing.Point(12, 123)
        Me.btnAddBillType.Name = "btnAddBillType"
        Me.btnAddBillType.Size = New System.Drawing.Size(75, 23)
        Me.btnAddBillType.TabIndex = 23
        Me.btnAddBillType.Text = "添加单据->"
        Me.btnAddBillType.UseVisualStyleBackColor = True
        '
        'btnRemoveBillType
        '
        Me.btnRemoveBillType.Location = New System.Drawing.Point(12, 152)
        Me.btnRemoveBillType.Name = "btnRemoveBillType"
        Me.btnRemoveBillType.Size = New System.Drawing.Size(75, 23)
        Me.btnRemoveBillType.TabIndex = 23
        Me.btnRemoveBillType.Text = "移出单据->"
        Me.btnRemoveBillType.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "排除单据："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "空表示全部->"
        '
        'frmRelExcludeSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(563, 348)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnRemoveBillType)
        Me.Controls.Add(Me.btnAddBillType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.EasyGrid1)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbSrcCheckLevel)
        Me.Controls.Add(Me.cmbSrcBillType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRelExcludeSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "关联检测排除设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbSrcCheckLevel As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSrcBillType As Easy.Win.Input.EasyComboBox
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAddBillType As System.Windows.Forms.Button
    Friend WithEvents btnRemoveBillType As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
