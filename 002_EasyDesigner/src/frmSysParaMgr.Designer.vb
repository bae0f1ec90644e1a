<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSysParaMgr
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

    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSysParaMgr))
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.btnAdd = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'EasyGrid1
        '
        Me.EasyGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.EasyGrid1.ColumnInfo = "Name:FKey;FieldName:FKey;Caption:代码;FieldType:1;Update:True;DBKey:True;Unique:False;" & _
            "MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;" & _
            "AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;" & _
            "HeaderAlign:4;TextAlign:1;Visible:True;Width:100;Format:;EditMask:;ComboList:;" & _
            "Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;" & _
            "ForeColor:-16777216;DB_Print:True;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;" & _
            "DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:True;DB_FilterIndex:0;" & _
            "DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;" & _
            "DB_ColumnInfo:;DB_Visible:1;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:" & vbTab & _
            "Name:FName;FieldName:FName;Caption:名称;FieldType:1;Update:True;DBKey:False;Unique:False;" & _
            "MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;" & _
            "AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;" & _
            "HeaderAlign:4;TextAlign:1;Visible:True;Width:150;Format:;EditMask:;ComboList:;" & _
            "Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;" & _
            "ForeColor:-16777216;DB_Print:True;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;" & _
            "DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:True;DB_FilterIndex:0;" & _
            "DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;" & _
            "DB_ColumnInfo:;DB_Visible:1;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:" & vbTab & _
            "Name:FValue;FieldName:FValue;Caption:值;FieldType:1;Update:True;DBKey:False;Unique:False;" & _
            "MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;" & _
            "AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;" & _
            "HeaderAlign:4;TextAlign:1;Visible:True;Width:150;Format:;EditMask:;ComboList:;" & _
            "Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;" & _
            "ForeColor:-16777216;DB_Print:True;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;" & _
            "DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:True;DB_FilterIndex:0;" & _
            "DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;" & _
            "DB_ColumnInfo:;DB_Visible:1;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:"
        Me.EasyGrid1.Connection = Nothing
        Me.EasyGrid1.DB_ActiveColBeginNew = Nothing
        Me.EasyGrid1.DB_AllowEditing = False
        Me.EasyGrid1.DB_AllowEmpty = False
        Me.EasyGrid1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EasyGrid1.DB_Descript = Nothing
        Me.EasyGrid1.DB_EditableExpress = Nothing
        Me.EasyGrid1.DB_FilterField = Nothing
        Me.EasyGrid1.DB_RelField = Nothing
        Me.EasyGrid1.DB_SelActiveBy = Nothing
        Me.EasyGrid1.DB_SelSourceString = Nothing
        Me.EasyGrid1.DB_SelSrcAttachFilter = Nothing
        Me.EasyGrid1.DB_SelSrcTempAttachFilter = Nothing
        Me.EasyGrid1.DB_SourceFilter = Nothing
        Me.EasyGrid1.DB_SourceString = Nothing
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.Location = New System.Drawing.Point(2, 2)
        Me.EasyGrid1.Modification = Easy.Win.EasyGrid.ModificationEnum.Update
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 75
        Me.EasyGrid1.Size = New System.Drawing.Size(420, 424)
        Me.EasyGrid1.SourceString = "Select * from t_r_syspara Where FVisible=1"
        Me.EasyGrid1.TabIndex = 0
        Me.EasyGrid1.UpdateTableName = "t_r_syspara"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(432, 12)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "添加参数"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(4, 436)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(440, 23)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "说明：在此设置的参数供系统使用，参数代码须唯一，在设置时应谨慎！"
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(432, 50)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "修改参数"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(432, 92)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "删除参数"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(432, 144)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "关闭"
        '
        'frmSysParaMgr
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(518, 459)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.EasyGrid1)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnDelete)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportSysParaMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "系统参数管理"
        Me.ResumeLayout(False)

    End Sub

End Class
