<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataImportModelBuilder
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataImportModelBuilder))
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.btnBuild = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSelAll = New System.Windows.Forms.Button
        Me.btnDiSelAll = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'EasyGrid1
        '
        Me.EasyGrid1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.EasyGrid1.AllowEditing = True
        Me.EasyGrid1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.EasyGrid1.ColumnInfo = resources.GetString("EasyGrid1.ColumnInfo")
        Me.EasyGrid1.Connection = Nothing
        Me.EasyGrid1.DB_ActiveColBeginNew = Nothing
        Me.EasyGrid1.DB_AllowEditing = False
        Me.EasyGrid1.DB_AllowEmpty = False
        Me.EasyGrid1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EasyGrid1.DB_Descript = Nothing
        Me.EasyGrid1.DB_EditableExpress = Nothing
        Me.EasyGrid1.DB_Filter = True
        Me.EasyGrid1.DB_FilterField = Nothing
        Me.EasyGrid1.DB_IsCopy = True
        Me.EasyGrid1.DB_Protect = False
        Me.EasyGrid1.DB_RelField = Nothing
        Me.EasyGrid1.DB_SelActiveBy = Nothing
        Me.EasyGrid1.DB_SelSourceString = Nothing
        Me.EasyGrid1.DB_SelSrcAttachFilter = Nothing
        Me.EasyGrid1.DB_SelSrcTempAttachFilter = Nothing
        Me.EasyGrid1.DB_SourceFilter = Nothing
        Me.EasyGrid1.DB_SourceString = Nothing
        Me.EasyGrid1.DB_Visible = CType(1, Short)
        Me.EasyGrid1.DB_VisibleExpress = Nothing
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(12, 12)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 32
        Me.EasyGrid1.ShowRowNumber = True
        Me.EasyGrid1.Size = New System.Drawing.Size(328, 288)
        Me.EasyGrid1.SourceString = "Select FSQLColumnName,FName,FMustInput,FSelected=1 from t_ItemPropDesc Where FIt" & _
            "emClassID='@' And FVisible=1 And FDataType<>'图像' and FDataType<>'文档' Order by FIn" & _
            "dex" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 0
        '
        'btnBuild
        '
        Me.btnBuild.Location = New System.Drawing.Point(353, 12)
        Me.btnBuild.Name = "btnBuild"
        Me.btnBuild.Size = New System.Drawing.Size(75, 23)
        Me.btnBuild.TabIndex = 1
        Me.btnBuild.Text = "生成(&B)"
        Me.btnBuild.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(353, 41)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSelAll
        '
        Me.btnSelAll.Location = New System.Drawing.Point(353, 109)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelAll.TabIndex = 2
        Me.btnSelAll.Text = "全选"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'btnDiSelAll
        '
        Me.btnDiSelAll.Location = New System.Drawing.Point(353, 138)
        Me.btnDiSelAll.Name = "btnDiSelAll"
        Me.btnDiSelAll.Size = New System.Drawing.Size(75, 23)
        Me.btnDiSelAll.TabIndex = 3
        Me.btnDiSelAll.Text = "全消"
        Me.btnDiSelAll.UseVisualStyleBackColor = True
        '
        'frmDataImportModelBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 312)
        Me.Controls.Add(Me.btnDiSelAll)
        Me.Controls.Add(Me.btnSelAll)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnBuild)
        Me.Controls.Add(Me.EasyGrid1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataImportModelBuilder"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "生成模板文件"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnBuild As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSelAll As System.Windows.Forms.Button
    Friend WithEvents btnDiSelAll As System.Windows.Forms.Button
End Class
