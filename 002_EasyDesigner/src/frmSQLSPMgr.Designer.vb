<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLSPMgr
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GridSP As Easy.Win.EasyGrid
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents GridFN As Easy.Win.EasyGrid
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GridTrigger As Easy.Win.EasyGrid
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GridView As Easy.Win.EasyGrid

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSQLSPMgr))
        Me.GridSP = New Easy.Win.EasyGrid
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GridFN = New Easy.Win.EasyGrid
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GridTrigger = New Easy.Win.EasyGrid
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GridView = New Easy.Win.EasyGrid
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnDel = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridSP
        '
        Me.GridSP.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridSP.ColumnInfo = "Name:name;FieldName:name;Caption:名称;FieldType:1;Update:False;DBKey:False;Unique:False;MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAlign:1;Visible:True;Width:75;Format:;EditMask:;ComboList:;Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Print:False;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:False;DB_FilterIndex:0;DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Visible:0;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:"
        Me.GridSP.Connection = Nothing
        Me.GridSP.DB_AllowEditing = False
        Me.GridSP.DB_AllowEmpty = False
        Me.GridSP.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridSP.DB_Descript = Nothing
        Me.GridSP.DB_EditableExpress = Nothing
        Me.GridSP.DB_FilterField = Nothing
        Me.GridSP.DB_RelField = Nothing
        Me.GridSP.DB_SelActiveBy = Nothing
        Me.GridSP.DB_SelSourceString = Nothing
        Me.GridSP.DB_SelSrcAttachFilter = Nothing
        Me.GridSP.DB_SelSrcTempAttachFilter = Nothing
        Me.GridSP.DB_SourceFilter = Nothing
        Me.GridSP.DB_SourceString = Nothing
        Me.GridSP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridSP.ExtendLastCol = True
        Me.GridSP.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridSP.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridSP.Location = New System.Drawing.Point(0, 0)
        Me.GridSP.Name = "GridSP"
        Me.GridSP.RowNumberWidth = 32
        Me.GridSP.ShowRowNumber = True
        Me.GridSP.Size = New System.Drawing.Size(470, 507)
        Me.GridSP.SourceString = "select name from sysobjects where xtype='P' and category=0 order by name"
        Me.GridSP.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(2, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(478, 532)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GridSP)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(470, 507)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "存储过程"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GridFN)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(470, 507)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "函数"
        '
        'GridFN
        '
        Me.GridFN.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridFN.ColumnInfo = "Name:name;FieldName:name;Caption:名称;FieldType:1;Update:False;DBKey:False;Unique:False;MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAlign:1;Visible:True;Width:75;Format:;EditMask:;ComboList:;Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Print:False;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:False;DB_FilterIndex:0;DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Visible:0;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:"
        Me.GridFN.Connection = Nothing
        Me.GridFN.DB_AllowEditing = False
        Me.GridFN.DB_AllowEmpty = False
        Me.GridFN.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridFN.DB_Descript = Nothing
        Me.GridFN.DB_EditableExpress = Nothing
        Me.GridFN.DB_FilterField = Nothing
        Me.GridFN.DB_RelField = Nothing
        Me.GridFN.DB_SelActiveBy = Nothing
        Me.GridFN.DB_SelSourceString = Nothing
        Me.GridFN.DB_SelSrcAttachFilter = Nothing
        Me.GridFN.DB_SelSrcTempAttachFilter = Nothing
        Me.GridFN.DB_SourceFilter = Nothing
        Me.GridFN.DB_SourceString = Nothing
        Me.GridFN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridFN.ExtendLastCol = True
        Me.GridFN.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridFN.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridFN.Location = New System.Drawing.Point(0, 0)
        Me.GridFN.Name = "GridFN"
        Me.GridFN.RowNumberWidth = 32
        Me.GridFN.ShowRowNumber = True
        Me.GridFN.Size = New System.Drawing.Size(470, 507)
        Me.GridFN.SourceString = "Select name from sysobjects Where xtype='FN' or xtype='TF' order by name"
        Me.GridFN.TabIndex = 2
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GridTrigger)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(470, 507)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "触发器"
        '
        'GridTrigger
        '
        Me.GridTrigger.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridTrigger.ColumnInfo = "Name:name;FieldName:name;Caption:名称;FieldType:1;Update:False;DBKey:False;Unique:False;MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAlign:1;Visible:True;Width:200;Format:;EditMask:;ComboList:;Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Print:False;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:False;DB_FilterIndex:0;DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Visible:0;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:" & vbTab & "Name:owner;FieldName:owner;Caption:所属表;FieldType:1;Update:False;DBKey:False;Unique:False;MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAlign:1;Visible:True;Width:75;Format:;EditMask:;ComboList:;Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Print:True;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:True;DB_FilterIndex:0;DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Visible:1;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:"
        Me.GridTrigger.Connection = Nothing
        Me.GridTrigger.DB_AllowEditing = False
        Me.GridTrigger.DB_AllowEmpty = False
        Me.GridTrigger.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridTrigger.DB_Descript = Nothing
        Me.GridTrigger.DB_EditableExpress = Nothing
        Me.GridTrigger.DB_FilterField = Nothing
        Me.GridTrigger.DB_RelField = Nothing
        Me.GridTrigger.DB_SelActiveBy = Nothing
        Me.GridTrigger.DB_SelSourceString = Nothing
        Me.GridTrigger.DB_SelSrcAttachFilter = Nothing
        Me.GridTrigger.DB_SelSrcTempAttachFilter = Nothing
        Me.GridTrigger.DB_SourceFilter = Nothing
        Me.GridTrigger.DB_SourceString = Nothing
        Me.GridTrigger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridTrigger.ExtendLastCol = True
        Me.GridTrigger.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridTrigger.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridTrigger.Location = New System.Drawing.Point(0, 0)
        Me.GridTrigger.Name = "GridTrigger"
        Me.GridTrigger.RowNumberWidth = 32
        Me.GridTrigger.ShowRowNumber = True
        Me.GridTrigger.Size = New System.Drawing.Size(470, 507)
        Me.GridTrigger.SourceString = "Select a.name,b.name as owner from sysobjects a inner join sysobjects b on a.parent_obj=b.id Where a.xtype='TR' order by b.name,a.name"
        Me.GridTrigger.TabIndex = 3
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GridView)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(470, 507)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "视图"
        '
        'GridView
        '
        Me.GridView.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.GridView.ColumnInfo = "Name:name;FieldName:name;Caption:名称;FieldType:1;Update:False;DBKey:False;Unique:False;MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:True;AllowMerging:False;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAlign:1;Visible:True;Width:75;Format:;EditMask:;ComboList:;Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Print:False;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:False;DB_FilterIndex:0;DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Visible:0;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:"
        Me.GridView.Connection = Nothing
        Me.GridView.DB_AllowEditing = False
        Me.GridView.DB_AllowEmpty = False
        Me.GridView.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridView.DB_Descript = Nothing
        Me.GridView.DB_EditableExpress = Nothing
        Me.GridView.DB_FilterField = Nothing
        Me.GridView.DB_RelField = Nothing
        Me.GridView.DB_SelActiveBy = Nothing
        Me.GridView.DB_SelSourceString = Nothing
        Me.GridView.DB_SelSrcAttachFilter = Nothing
        Me.GridView.DB_SelSrcTempAttachFilter = Nothing
        Me.GridView.DB_SourceFilter = Nothing
        Me.GridView.DB_SourceString = Nothing
        Me.GridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridView.ExtendLastCol = True
        Me.GridView.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.GridView.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridView.Location = New System.Drawing.Point(0, 0)
        Me.GridView.Name = "GridView"
        Me.GridView.RowNumberWidth = 32
        Me.GridView.ShowRowNumber = True
        Me.GridView.Size = New System.Drawing.Size(470, 507)
        Me.GridView.SourceString = "Select name from sysobjects Where xtype='V' and category=0 order by name"
        Me.GridView.TabIndex = 3
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(490, 26)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(76, 23)
        Me.btnNew.TabIndex = 6
        Me.btnNew.Text = "新增(&N)"
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(490, 58)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(76, 23)
        Me.btnEdit.TabIndex = 7
        Me.btnEdit.Text = "修改(&E)"
        '
        'btnDel
        '
        Me.btnDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDel.Location = New System.Drawing.Point(490, 88)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(76, 23)
        Me.btnDel.TabIndex = 5
        Me.btnDel.Text = "删除(&D)"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(490, 238)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(76, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "关闭(&C)"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(490, 132)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(76, 23)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.Text = "刷新(&R)"
        '
        'frmReportSQLSPMgr
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(574, 539)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportSQLSPMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "存储过程、函数、触发器及视图管理"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
