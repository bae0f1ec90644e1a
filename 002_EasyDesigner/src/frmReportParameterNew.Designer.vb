<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportParameterNew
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

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents EasyComboBox1 As Easy.Win.Input.EasyComboBox
    Friend WithEvents EasyComboBox2 As Easy.Win.Input.EasyComboBox
    Friend WithEvents rdoBasic As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBillBase As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCustom As System.Windows.Forms.RadioButton
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents txtQueryName As System.Windows.Forms.TextBox
    Friend WithEvents txtQueryID As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportParameterNew))
        Me.rdoBasic = New System.Windows.Forms.RadioButton
        Me.rdoBillBase = New System.Windows.Forms.RadioButton
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.EasyComboBox1 = New Easy.Win.Input.EasyComboBox
        Me.EasyComboBox2 = New Easy.Win.Input.EasyComboBox
        Me.rdoCustom = New System.Windows.Forms.RadioButton
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.txtQueryName = New System.Windows.Forms.TextBox
        Me.txtQueryID = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rdoBasic
        '
        Me.rdoBasic.Location = New System.Drawing.Point(24, 42)
        Me.rdoBasic.Name = "rdoBasic"
        Me.rdoBasic.Size = New System.Drawing.Size(352, 24)
        Me.rdoBasic.TabIndex = 1
        Me.rdoBasic.Text = "基础资料"
        '
        'rdoBillBase
        '
        Me.rdoBillBase.Location = New System.Drawing.Point(24, 70)
        Me.rdoBillBase.Name = "rdoBillBase"
        Me.rdoBillBase.Size = New System.Drawing.Size(352, 24)
        Me.rdoBillBase.TabIndex = 3
        Me.rdoBillBase.Text = "单据主表"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(300, 244)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "放弃(&C)"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(200, 244)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确定(&O)"
        '
        'EasyComboBox1
        '
        Me.EasyComboBox1.ColumnInfo = resources.GetString("EasyComboBox1.ColumnInfo")
        Me.EasyComboBox1.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
        Me.EasyComboBox1.DB_AutoPostBack = False
        Me.EasyComboBox1.Enabled = False
        Me.EasyComboBox1.Format = "FName"
        Me.EasyComboBox1.LabelText = "Label"
        Me.EasyComboBox1.Location = New System.Drawing.Point(102, 44)
        Me.EasyComboBox1.Name = "EasyComboBox1"
        Me.EasyComboBox1.OriginalValue = "0"
        Me.EasyComboBox1.Size = New System.Drawing.Size(274, 21)
        Me.EasyComboBox1.SourceString = "select FItemClassID,FName from t_ItemClass Where FVisible=1 Order by FItemClassID" & _
            ""
        Me.EasyComboBox1.TabIndex = 2
        Me.EasyComboBox1.TextField = "FItemClassID"
        Me.EasyComboBox1.ValueField = "FItemClassID"
        '
        'EasyComboBox2
        '
        Me.EasyComboBox2.ColumnInfo = resources.GetString("EasyComboBox2.ColumnInfo")
        Me.EasyComboBox2.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
        Me.EasyComboBox2.DB_AutoPostBack = False
        Me.EasyComboBox2.Enabled = False
        Me.EasyComboBox2.Format = "FTemplateName"
        Me.EasyComboBox2.LabelText = "Label"
        Me.EasyComboBox2.Location = New System.Drawing.Point(102, 72)
        Me.EasyComboBox2.Name = "EasyComboBox2"
        Me.EasyComboBox2.OriginalValue = "0"
        Me.EasyComboBox2.Size = New System.Drawing.Size(274, 21)
        Me.EasyComboBox2.SourceString = "select FTemplateID,FTemplateName from t_m_form Where FClass=0 Order by FTemplateI" & _
            "D"
        Me.EasyComboBox2.TabIndex = 4
        Me.EasyComboBox2.TextField = "FTemplateID"
        Me.EasyComboBox2.ValueField = "FTemplateID"
        '
        'rdoCustom
        '
        Me.rdoCustom.Checked = True
        Me.rdoCustom.Location = New System.Drawing.Point(24, 18)
        Me.rdoCustom.Name = "rdoCustom"
        Me.rdoCustom.Size = New System.Drawing.Size(352, 24)
        Me.rdoCustom.TabIndex = 0
        Me.rdoCustom.TabStop = True
        Me.rdoCustom.Text = "自定义"
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(60, 208)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(348, 21)
        Me.txtComment.TabIndex = 2
        '
        'txtQueryName
        '
        Me.txtQueryName.Location = New System.Drawing.Point(60, 178)
        Me.txtQueryName.Name = "txtQueryName"
        Me.txtQueryName.Size = New System.Drawing.Size(348, 21)
        Me.txtQueryName.TabIndex = 1
        '
        'txtQueryID
        '
        Me.txtQueryID.Location = New System.Drawing.Point(60, 150)
        Me.txtQueryID.Name = "txtQueryID"
        Me.txtQueryID.Size = New System.Drawing.Size(348, 21)
        Me.txtQueryID.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 211)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "备注："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 181)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "名称："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "代码："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.EasyComboBox1)
        Me.GroupBox1.Controls.Add(Me.EasyComboBox2)
        Me.GroupBox1.Controls.Add(Me.rdoCustom)
        Me.GroupBox1.Controls.Add(Me.rdoBasic)
        Me.GroupBox1.Controls.Add(Me.rdoBillBase)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(394, 108)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "类型"
        '
        'txtParentCode
        '
        Me.txtParentCode.ColumnInfo = resources.GetString("txtParentCode.ColumnInfo")
        Me.txtParentCode.DB_AutoPostBack = False
        Me.txtParentCode.LabelBackColor = System.Drawing.Color.White
        Me.txtParentCode.LabelForeColor = System.Drawing.Color.Black
        Me.txtParentCode.LabelText = "Label"
        Me.txtParentCode.Location = New System.Drawing.Point(60, 9)
        Me.txtParentCode.Name = "txtParentCode"
        Me.txtParentCode.OriginalValue = CType(0, Object)
        Me.txtParentCode.Size = New System.Drawing.Size(348, 21)
        Me.txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='Para' Order by FCode"
        Me.txtParentCode.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(1, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "上级组："
        '
        'frmReportParameterNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 289)
        Me.Controls.Add(Me.txtParentCode)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.txtQueryName)
        Me.Controls.Add(Me.txtQueryID)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportParameterNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新建查询参数表"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
