<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Partial Class frmBasicSelectSingle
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasicSelectSingle))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.BasicDataComboBox1 = New Easy.Win.EasyBase.BasicDataComboBox
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(104, 66)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(199, 66)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'BasicDataComboBox1
        '
        Me.BasicDataComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BasicDataComboBox1.ColumnInfo = resources.GetString("BasicDataComboBox1.ColumnInfo")
        Me.BasicDataComboBox1.Connection = Nothing
        Me.BasicDataComboBox1.ContextMenuTextBox = Nothing
        Me.BasicDataComboBox1.DB_AbleUsers = Nothing
        Me.BasicDataComboBox1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BasicDataComboBox1.DB_AttachFilter = Nothing
        Me.BasicDataComboBox1.DB_DBKey = False
        Me.BasicDataComboBox1.DB_DefaultValue = Nothing
        Me.BasicDataComboBox1.DB_Descript = Nothing
        Me.BasicDataComboBox1.DB_DisplayField = Nothing
        Me.BasicDataComboBox1.DB_DynFixedAttachFilter = Nothing
        Me.BasicDataComboBox1.DB_DynTempAttachFilter = Nothing
        Me.BasicDataComboBox1.DB_Editable = False
        Me.BasicDataComboBox1.DB_EditableExpress = Nothing
        Me.BasicDataComboBox1.DB_Expression = Nothing
        Me.BasicDataComboBox1.DB_FieldName = Nothing
        Me.BasicDataComboBox1.DB_Filter = True
        Me.BasicDataComboBox1.DB_FilterAttachFilter = Nothing
        Me.BasicDataComboBox1.DB_FilterIndex = 0
        Me.BasicDataComboBox1.DB_FilterTempAttachFilter = Nothing
        Me.BasicDataComboBox1.DB_MustInput = False
        Me.BasicDataComboBox1.DB_Print = True
        Me.BasicDataComboBox1.DB_Protect = False
        Me.BasicDataComboBox1.DB_RelationField = Nothing
        Me.BasicDataComboBox1.DB_SelActiveByField = Nothing
        Me.BasicDataComboBox1.DB_SourceString = Nothing
        Me.BasicDataComboBox1.DB_SrcField = Nothing
        Me.BasicDataComboBox1.DB_SrcTable = Nothing
        Me.BasicDataComboBox1.DB_TempAttachFilter = Nothing
        Me.BasicDataComboBox1.DB_Update = False
        Me.BasicDataComboBox1.DB_ValidationString = Nothing
        Me.BasicDataComboBox1.DB_Visible = CType(1, Short)
        Me.BasicDataComboBox1.DB_VisibleExpress = Nothing
        Me.BasicDataComboBox1.FixedAttachFilter = ""
        Me.BasicDataComboBox1.Format = "FName"
        Me.BasicDataComboBox1.LabelText = "Label"
        Me.BasicDataComboBox1.Location = New System.Drawing.Point(12, 12)
        Me.BasicDataComboBox1.ManageEnable = True
        Me.BasicDataComboBox1.Name = "BasicDataComboBox1"
        Me.BasicDataComboBox1.OrderByFields = Nothing
        Me.BasicDataComboBox1.OriginalValue = CType(0, Object)
        Me.BasicDataComboBox1.ShowLabel = True
        Me.BasicDataComboBox1.Size = New System.Drawing.Size(262, 21)
        Me.BasicDataComboBox1.SourceString = Nothing
        Me.BasicDataComboBox1.TabIndex = 0
        Me.BasicDataComboBox1.TableName = ""
        Me.BasicDataComboBox1.TempAttachFilter = ""
        Me.BasicDataComboBox1.TextField = "FCode"
        Me.BasicDataComboBox1.ValidationString = Nothing
        Me.BasicDataComboBox1.ValueField = "FID"
        '
        'frmBasicSelectSingle
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(286, 114)
        Me.Controls.Add(Me.BasicDataComboBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBasicSelectSingle"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBasicSelectSingle"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents BasicDataComboBox1 As Easy.Win.EasyBase.BasicDataComboBox
End Class
