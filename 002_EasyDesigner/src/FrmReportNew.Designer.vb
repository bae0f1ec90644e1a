<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmReportNew
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtReportID As System.Windows.Forms.TextBox
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents cmbSP As System.Windows.Forms.ComboBox
    Friend WithEvents EasyRadioButton1 As Easy.Win.Input.EasyRadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbLinkReport As Easy.Win.Input.ComboBox
    Friend WithEvents btnSelCommand As System.Windows.Forms.Button
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents cmbSystem As Easy.Win.Input.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmReportNew))
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtReportID = New System.Windows.Forms.TextBox
        Me.txtReportName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbSP = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnSelCommand = New System.Windows.Forms.Button
        Me.cmbLinkReport = New Easy.Win.Input.ComboBox
        Me.EasyRadioButton1 = New Easy.Win.Input.EasyRadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.lblURL = New System.Windows.Forms.Label
        Me.cmbSystem = New Easy.Win.Input.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(233, 287)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(327, 287)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "放弃(&C)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "代码："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 93)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "名称："
        '
        'txtReportID
        '
        Me.txtReportID.Location = New System.Drawing.Point(59, 63)
        Me.txtReportID.Name = "txtReportID"
        Me.txtReportID.Size = New System.Drawing.Size(348, 21)
        Me.txtReportID.TabIndex = 0
        '
        'txtReportName
        '
        Me.txtReportName.Location = New System.Drawing.Point(59, 90)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.Size = New System.Drawing.Size(348, 21)
        Me.txtReportName.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "类型："
        '
        'cmbSP
        '
        Me.cmbSP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSP.Enabled = False
        Me.cmbSP.Location = New System.Drawing.Point(96, 60)
        Me.cmbSP.Name = "cmbSP"
        Me.cmbSP.Size = New System.Drawing.Size(247, 20)
        Me.cmbSP.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSelCommand)
        Me.GroupBox1.Controls.Add(Me.cmbLinkReport)
        Me.GroupBox1.Controls.Add(Me.cmbSP)
        Me.GroupBox1.Controls.Add(Me.EasyRadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(59, 142)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(350, 111)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'btnSelCommand
        '
        Me.btnSelCommand.Enabled = False
        Me.btnSelCommand.Location = New System.Drawing.Point(315, 11)
        Me.btnSelCommand.Name = "btnSelCommand"
        Me.btnSelCommand.Size = New System.Drawing.Size(30, 20)
        Me.btnSelCommand.TabIndex = 32
        Me.btnSelCommand.Text = "..."
        Me.btnSelCommand.UseVisualStyleBackColor = True
        '
        'cmbLinkReport
        '
        Me.cmbLinkReport.Connection = Nothing
        Me.cmbLinkReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLinkReport.FormattingEnabled = True
        Me.cmbLinkReport.Location = New System.Drawing.Point(96, 12)
        Me.cmbLinkReport.Name = "cmbLinkReport"
        Me.cmbLinkReport.Size = New System.Drawing.Size(219, 20)
        Me.cmbLinkReport.SourceString = Nothing
        Me.cmbLinkReport.TabIndex = 3
        '
        'EasyRadioButton1
        '
        Me.EasyRadioButton1.DB_AutoPostBack = False
        Me.EasyRadioButton1.LabelBackColor = System.Drawing.Color.Empty
        Me.EasyRadioButton1.LabelFont = Nothing
        Me.EasyRadioButton1.LabelForeColor = System.Drawing.Color.Empty
        Me.EasyRadioButton1.LabelText = Nothing
        Me.EasyRadioButton1.Location = New System.Drawing.Point(9, 12)
        Me.EasyRadioButton1.Name = "EasyRadioButton1"
        Me.EasyRadioButton1.OriginalValue = 0
        Me.EasyRadioButton1.RadioButtonInfo = "Name:;Text:菜单;Value:-1" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:SQL语句;Value:0" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:存储" & _
            "过程;Value:1" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:复杂自定义;Value:2"
        Me.EasyRadioButton1.RepeatDirection = Easy.Win.Input.EasyRadioButton.RepeatDirectionEnum.Vertical
        Me.EasyRadioButton1.Size = New System.Drawing.Size(334, 93)
        Me.EasyRadioButton1.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "组："
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(59, 118)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(348, 21)
        Me.txtComment.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "备注："
        '
        'txtParentCode
        '
        Me.txtParentCode.ColumnInfo = resources.GetString("txtParentCode.ColumnInfo")
        Me.txtParentCode.DB_AutoPostBack = False
        Me.txtParentCode.LabelBackColor = System.Drawing.Color.White
        Me.txtParentCode.LabelForeColor = System.Drawing.Color.Black
        Me.txtParentCode.LabelText = "Label"
        Me.txtParentCode.Location = New System.Drawing.Point(59, 36)
        Me.txtParentCode.Name = "txtParentCode"
        Me.txtParentCode.OriginalValue = 0
        Me.txtParentCode.Size = New System.Drawing.Size(348, 21)
        Me.txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='Report' Order by FCode"
        Me.txtParentCode.TabIndex = 23
        '
        'txtURL
        '
        Me.txtURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtURL.Location = New System.Drawing.Point(59, 259)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(352, 21)
        Me.txtURL.TabIndex = 36
        Me.txtURL.Visible = False
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Location = New System.Drawing.Point(18, 262)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(35, 12)
        Me.lblURL.TabIndex = 37
        Me.lblURL.Text = "URL："
        Me.lblURL.Visible = False
        '
        'cmbSystem
        '
        Me.cmbSystem.Connection = Nothing
        Me.cmbSystem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSystem.FormattingEnabled = True
        Me.cmbSystem.Location = New System.Drawing.Point(59, 10)
        Me.cmbSystem.Name = "cmbSystem"
        Me.cmbSystem.Size = New System.Drawing.Size(348, 20)
        Me.cmbSystem.SourceString = Nothing
        Me.cmbSystem.TabIndex = 40
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "来源："
        '
        'FrmReportNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(423, 322)
        Me.Controls.Add(Me.cmbSystem)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.txtParentCode)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtReportName)
        Me.Controls.Add(Me.txtReportID)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmReportNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新建-选择报表类型"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
