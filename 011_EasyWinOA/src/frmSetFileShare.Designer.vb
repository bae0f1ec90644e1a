<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetFileShare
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetFileShare))
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkDelable = New System.Windows.Forms.CheckBox
        Me.chkEditable = New System.Windows.Forms.CheckBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.chkSetDelable = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkSetViewable = New System.Windows.Forms.CheckBox
        Me.chkSetEditable = New System.Windows.Forms.CheckBox
        Me.EasyGrid1 = New EasyGrid
        Me.btnClear = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.cmbShareLevel = New Easy.Win.Input.ComboBox
        Me.TreeView1 = New OrgnizeTreeView
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "公文共享级别："
        '
        'chkDelable
        '
        Me.chkDelable.AutoSize = True
        Me.chkDelable.Location = New System.Drawing.Point(117, 40)
        Me.chkDelable.Name = "chkDelable"
        Me.chkDelable.Size = New System.Drawing.Size(48, 16)
        Me.chkDelable.TabIndex = 27
        Me.chkDelable.Text = "删除"
        Me.chkDelable.UseVisualStyleBackColor = True
        '
        'chkEditable
        '
        Me.chkEditable.AutoSize = True
        Me.chkEditable.Location = New System.Drawing.Point(117, 62)
        Me.chkEditable.Name = "chkEditable"
        Me.chkEditable.Size = New System.Drawing.Size(48, 16)
        Me.chkEditable.TabIndex = 26
        Me.chkEditable.Text = "修改"
        Me.chkEditable.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 85)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkSetDelable)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkSetViewable)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkSetEditable)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.EasyGrid1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnClear)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Size = New System.Drawing.Size(591, 368)
        Me.SplitContainer1.SplitterDistance = 301
        Me.SplitContainer1.TabIndex = 28
        '
        'chkSetDelable
        '
        Me.chkSetDelable.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.chkSetDelable.AutoSize = True
        Me.chkSetDelable.Enabled = False
        Me.chkSetDelable.Location = New System.Drawing.Point(250, 92)
        Me.chkSetDelable.Name = "chkSetDelable"
        Me.chkSetDelable.Size = New System.Drawing.Size(48, 16)
        Me.chkSetDelable.TabIndex = 27
        Me.chkSetDelable.Text = "删除"
        Me.chkSetDelable.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "人员组织："
        '
        'chkSetViewable
        '
        Me.chkSetViewable.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.chkSetViewable.AutoSize = True
        Me.chkSetViewable.Location = New System.Drawing.Point(250, 70)
        Me.chkSetViewable.Name = "chkSetViewable"
        Me.chkSetViewable.Size = New System.Drawing.Size(48, 16)
        Me.chkSetViewable.TabIndex = 26
        Me.chkSetViewable.Text = "阅读"
        Me.chkSetViewable.UseVisualStyleBackColor = True
        '
        'chkSetEditable
        '
        Me.chkSetEditable.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.chkSetEditable.AutoSize = True
        Me.chkSetEditable.Enabled = False
        Me.chkSetEditable.Location = New System.Drawing.Point(250, 114)
        Me.chkSetEditable.Name = "chkSetEditable"
        Me.chkSetEditable.Size = New System.Drawing.Size(48, 16)
        Me.chkSetEditable.TabIndex = 26
        Me.chkSetEditable.Text = "修改"
        Me.chkSetEditable.UseVisualStyleBackColor = True
        '
        'EasyGrid1
        '
        Me.EasyGrid1.AllowEditing = True
        Me.EasyGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EasyGrid1.ColumnInfo = resources.GetString("EasyGrid1.ColumnInfo")
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(3, 29)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 75
        Me.EasyGrid1.Size = New System.Drawing.Size(280, 335)
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 32
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(204, 4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 31
        Me.btnClear.Text = "清空(&E)"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 12)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "自定义附加权限人员："
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(514, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 29
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(514, 46)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 29
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmbShareLevel
        '
        Me.cmbShareLevel.Connection = Nothing
        Me.cmbShareLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShareLevel.FormattingEnabled = True
        Me.cmbShareLevel.Location = New System.Drawing.Point(117, 14)
        Me.cmbShareLevel.Name = "cmbShareLevel"
        Me.cmbShareLevel.Size = New System.Drawing.Size(121, 20)
        Me.cmbShareLevel.SourceString = Nothing
        Me.cmbShareLevel.TabIndex = 30
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.Location = New System.Drawing.Point(0, 29)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(244, 336)
        Me.TreeView1.TabIndex = 31
        Me.TreeView1.TopGroupIDFilter = Nothing
        '
        'frmSetFileShare
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(601, 465)
        Me.Controls.Add(Me.cmbShareLevel)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.chkDelable)
        Me.Controls.Add(Me.chkEditable)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetFileShare"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "文书权限"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkDelable As System.Windows.Forms.CheckBox
    Friend WithEvents chkEditable As System.Windows.Forms.CheckBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TreeView1 As OrgnizeTreeView
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents EasyGrid1 As EasyGrid
    Friend WithEvents chkSetDelable As System.Windows.Forms.CheckBox
    Friend WithEvents chkSetViewable As System.Windows.Forms.CheckBox
    Friend WithEvents chkSetEditable As System.Windows.Forms.CheckBox
    Friend WithEvents cmbShareLevel As Easy.Win.Input.ComboBox
End Class
