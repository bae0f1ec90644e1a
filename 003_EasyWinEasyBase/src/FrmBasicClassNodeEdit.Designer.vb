Partial Class FrmBasicClassNodeEdit
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents txtNodeKey As System.Windows.Forms.TextBox
    Friend WithEvents lblNodeKey As System.Windows.Forms.Label

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer


    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBasicClassNodeEdit))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtID = New System.Windows.Forms.TextBox
        Me.lblID = New System.Windows.Forms.Label
        Me.txtNodeKey = New System.Windows.Forms.TextBox
        Me.lblNodeKey = New System.Windows.Forms.Label
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(258, 161)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(184, 161)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(60, 23)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "确定(&O)"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(91, 73)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(237, 21)
        Me.txtName.TabIndex = 3
        '
        'txtCode
        '
        Me.txtCode.Location = New System.Drawing.Point(91, 45)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(237, 21)
        Me.txtCode.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(48, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "名称："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "代码："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "上级组代码："
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(91, 103)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(108, 21)
        Me.txtID.TabIndex = 9
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Location = New System.Drawing.Point(24, 105)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(65, 12)
        Me.lblID.TabIndex = 8
        Me.lblID.Text = "节点内码："
        '
        'txtNodeKey
        '
        Me.txtNodeKey.Location = New System.Drawing.Point(91, 131)
        Me.txtNodeKey.Name = "txtNodeKey"
        Me.txtNodeKey.ReadOnly = True
        Me.txtNodeKey.Size = New System.Drawing.Size(237, 21)
        Me.txtNodeKey.TabIndex = 11
        '
        'lblNodeKey
        '
        Me.lblNodeKey.AutoSize = True
        Me.lblNodeKey.Location = New System.Drawing.Point(11, 132)
        Me.lblNodeKey.Name = "lblNodeKey"
        Me.lblNodeKey.Size = New System.Drawing.Size(77, 12)
        Me.lblNodeKey.TabIndex = 10
        Me.lblNodeKey.Text = "节点查询码："
        '
        'txtParentCode
        '
        Me.txtParentCode.ColumnInfo = resources.GetString("txtParentCode.ColumnInfo")
        Me.txtParentCode.DB_AutoPostBack = False
        Me.txtParentCode.LabelText = "Label"
        Me.txtParentCode.Location = New System.Drawing.Point(91, 9)
        Me.txtParentCode.Name = "txtParentCode"
        Me.txtParentCode.OriginalValue = 0
        Me.txtParentCode.Size = New System.Drawing.Size(237, 21)
        Me.txtParentCode.TabIndex = 12
        '
        'FrmBasicClassNodeEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(344, 195)
        Me.Controls.Add(Me.txtParentCode)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.txtNodeKey)
        Me.Controls.Add(Me.lblNodeKey)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBasicClassNodeEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmBasicClassNodeEdit"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
