<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNvgLayerSaveAs
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNvgLayerSaveAs))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtID = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(324, 135)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "放弃(&C)"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(218, 135)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 17
        Me.btnOk.Text = "确定(&O)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(35, 99)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "备注："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "模板名称："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "模板代码："
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(81, 45)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(320, 21)
        Me.txtID.TabIndex = 12
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(81, 71)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(320, 21)
        Me.txtName.TabIndex = 14
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(81, 97)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(320, 21)
        Me.txtComment.TabIndex = 16
        '
        'txtParentCode
        '
        Me.txtParentCode.ColumnInfo = resources.GetString("txtParentCode.ColumnInfo")
        Me.txtParentCode.DB_AutoPostBack = False
        Me.txtParentCode.LabelBackColor = System.Drawing.Color.White
        Me.txtParentCode.LabelForeColor = System.Drawing.Color.Black
        Me.txtParentCode.LabelText = "Label"
        Me.txtParentCode.Location = New System.Drawing.Point(81, 12)
        Me.txtParentCode.Name = "txtParentCode"
        Me.txtParentCode.OriginalValue = CType(0, Object)
        Me.txtParentCode.Size = New System.Drawing.Size(320, 21)
        Me.txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='Nvg' Order by FCode"
        Me.txtParentCode.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "上级组："
        '
        'frmNvgLayerSaveAs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(418, 180)
        Me.Controls.Add(Me.txtParentCode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.txtComment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNvgLayerSaveAs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "另存为"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
