<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportStyle3_GridSrc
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

    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbSpList As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmbQueryID As Easy.Win.Input.EasyComboBox
    Friend WithEvents btnTestSQL As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents EasyRadioButton1 As Easy.Win.Input.EasyRadioButton

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportStyle3_GridSrc))
        Me.txtSQL = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cmbSpList = New Easy.Win.Input.EasyComboBox
        Me.cmbQueryID = New Easy.Win.Input.EasyComboBox
        Me.btnTestSQL = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.EasyRadioButton1 = New Easy.Win.Input.EasyRadioButton
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSQL
        '
        Me.txtSQL.AcceptsReturn = True
        Me.txtSQL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQL.Location = New System.Drawing.Point(2, 38)
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSQL.Size = New System.Drawing.Size(409, 281)
        Me.txtSQL.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(214, 360)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(324, 360)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "放弃(&C)"
        '
        'cmbSpList
        '
        Me.cmbSpList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSpList.ColumnInfo = "Name:name;Alias:;Caption:;DataType:0;Alignment:1;Format:;Visible:True;Query:False;" & _
            "Filter:False;SpellSeek:False;Width:0"
        Me.cmbSpList.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
        Me.cmbSpList.DB_AutoPostBack = False
        Me.cmbSpList.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbSpList.LabelBackColor = System.Drawing.Color.Empty
        Me.cmbSpList.LabelFont = Nothing
        Me.cmbSpList.LabelForeColor = System.Drawing.Color.Empty
        Me.cmbSpList.LabelText = Nothing
        Me.cmbSpList.Location = New System.Drawing.Point(2, 38)
        Me.cmbSpList.Name = "cmbSpList"
        Me.cmbSpList.OriginalValue = Nothing
        Me.cmbSpList.Size = New System.Drawing.Size(409, 21)
        Me.cmbSpList.SourceString = "select name from sysobjects where xtype='P' and category=0 order by name"
        Me.cmbSpList.TabIndex = 26
        Me.cmbSpList.TextField = "name"
        Me.cmbSpList.ValidationMessage = "不存在的存储过程名称！"
        Me.cmbSpList.ValueField = "name"
        Me.cmbSpList.Visible = False
        '
        'cmbQueryID
        '
        Me.cmbQueryID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbQueryID.ColumnInfo = resources.GetString("cmbQueryID.ColumnInfo")
        Me.cmbQueryID.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
        Me.cmbQueryID.DB_AutoPostBack = False
        Me.cmbQueryID.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbQueryID.LabelBackColor = System.Drawing.Color.Empty
        Me.cmbQueryID.LabelFont = Nothing
        Me.cmbQueryID.LabelForeColor = System.Drawing.Color.Empty
        Me.cmbQueryID.LabelText = Nothing
        Me.cmbQueryID.Location = New System.Drawing.Point(2, 38)
        Me.cmbQueryID.Name = "cmbQueryID"
        Me.cmbQueryID.OriginalValue = Nothing
        Me.cmbQueryID.Size = New System.Drawing.Size(409, 21)
        Me.cmbQueryID.SourceString = "select FQueryID,FQueryName from t_r_sql_query Where FQueryType=1 order by FQueryID" & _
            ""
        Me.cmbQueryID.TabIndex = 26
        Me.cmbQueryID.TextField = "FQueryID"
        Me.cmbQueryID.ValidationMessage = "不存在的查询代码！"
        Me.cmbQueryID.ValueField = "FQueryID"
        Me.cmbQueryID.Visible = False
        '
        'btnTestSQL
        '
        Me.btnTestSQL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTestSQL.Location = New System.Drawing.Point(336, 12)
        Me.btnTestSQL.Name = "btnTestSQL"
        Me.btnTestSQL.Size = New System.Drawing.Size(75, 23)
        Me.btnTestSQL.TabIndex = 27
        Me.btnTestSQL.Text = "测试(&T)"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(422, 346)
        Me.TabControl1.TabIndex = 28
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.EasyRadioButton1)
        Me.TabPage1.Controls.Add(Me.cmbQueryID)
        Me.TabPage1.Controls.Add(Me.cmbSpList)
        Me.TabPage1.Controls.Add(Me.txtSQL)
        Me.TabPage1.Controls.Add(Me.btnTestSQL)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(414, 320)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "数据源"
        '
        'EasyRadioButton1
        '
        Me.EasyRadioButton1.DB_AutoPostBack = False
        Me.EasyRadioButton1.LabelBackColor = System.Drawing.Color.Empty
        Me.EasyRadioButton1.LabelFont = Nothing
        Me.EasyRadioButton1.LabelForeColor = System.Drawing.Color.Empty
        Me.EasyRadioButton1.LabelText = Nothing
        Me.EasyRadioButton1.Location = New System.Drawing.Point(10, 8)
        Me.EasyRadioButton1.Name = "EasyRadioButton1"
        Me.EasyRadioButton1.OriginalValue = 0
        Me.EasyRadioButton1.RadioButtonInfo = "Name:;Text:SQL语句;Value:0" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:存储过程;Value:1" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:查询代码;Value:2"
        Me.EasyRadioButton1.Size = New System.Drawing.Size(234, 21)
        Me.EasyRadioButton1.TabIndex = 28
        '
        'frmReportStyle3_GridSrc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(428, 393)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportStyle3_GridSrc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "表格属性"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
