<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelSQLTable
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelSQLTable))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.EasyComboBox1 = New Easy.Win.Input.EasyComboBox
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(162, 83)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(261, 83)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'EasyComboBox1
        '
        Me.EasyComboBox1.ColumnInfo = "Name:name;Alias:;Caption:;DataType:0;Alignment:1;Format:;Visible:True;Query:True;" & _
            "Filter:True;SpellSeek:False"
        Me.EasyComboBox1.Connection = Nothing
        Me.EasyComboBox1.ContextMenuTextBox = Nothing
        Me.EasyComboBox1.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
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
        Me.EasyComboBox1.DB_Visible = CType(1, Short)
        Me.EasyComboBox1.DB_VisibleExpress = Nothing
        Me.EasyComboBox1.Format = Nothing
        Me.EasyComboBox1.LabelText = "表："
        Me.EasyComboBox1.Location = New System.Drawing.Point(12, 28)
        Me.EasyComboBox1.Name = "EasyComboBox1"
        Me.EasyComboBox1.OriginalValue = Nothing
        Me.EasyComboBox1.ShowLabel = True
        Me.EasyComboBox1.Size = New System.Drawing.Size(324, 21)
        Me.EasyComboBox1.SourceString = resources.GetString("EasyComboBox1.SourceString")
        Me.EasyComboBox1.TabIndex = 2
        Me.EasyComboBox1.TextField = "name"
        Me.EasyComboBox1.ValidationString = Nothing
        Me.EasyComboBox1.ValueField = "name"
        '
        'frmSelSQLTable
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(362, 128)
        Me.Controls.Add(Me.EasyComboBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelSQLTable"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "表"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents EasyComboBox1 As Easy.Win.Input.EasyComboBox
End Class
