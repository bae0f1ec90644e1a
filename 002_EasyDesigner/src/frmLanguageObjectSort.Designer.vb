<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLanguageObjectSort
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLanguageObjectSort))
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'EasyGrid1
        '
        Me.EasyGrid1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.EasyGrid1.AllowUpdate = True
        Me.EasyGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EasyGrid1.ColumnInfo = resources.GetString("EasyGrid1.ColumnInfo")
        Me.EasyGrid1.Connection = Nothing
        Me.EasyGrid1.DataOrderColumn = "FIndex"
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
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(3, 3)
        Me.EasyGrid1.Modification = Easy.Win.EasyGrid.ModificationEnum.Update
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 32
        Me.EasyGrid1.ShowRowNumber = True
        Me.EasyGrid1.Size = New System.Drawing.Size(413, 500)
        Me.EasyGrid1.SourceString = "Select * from t_LanguageObject Where FParent='@' Order by FIndex"
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 0
        Me.EasyGrid1.UpdateTableName = "t_LanguageObject"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(422, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.Location = New System.Drawing.Point(422, 54)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveUp.TabIndex = 1
        Me.btnMoveUp.Text = "上移"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.Location = New System.Drawing.Point(422, 83)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveDown.TabIndex = 1
        Me.btnMoveDown.Text = "下移"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'frmLanguageObjectSort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(509, 506)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.EasyGrid1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLanguageObjectSort"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLanguageObjectMgr"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
End Class
