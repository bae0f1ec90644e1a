Partial Class frmRadioButtonEdit
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnDelCol As System.Windows.Forms.Button
    Friend WithEvents btnInsertCol As System.Windows.Forms.Button
    Friend WithEvents btnAddCol As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Grid1 As Easy.Win.EasyGrid

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRadioButtonEdit))
        Me.btnDelCol = New System.Windows.Forms.Button
        Me.btnInsertCol = New System.Windows.Forms.Button
        Me.btnAddCol = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.Grid1 = New Easy.Win.EasyGrid
        Me.SuspendLayout()
        '
        'btnDelCol
        '
        Me.btnDelCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelCol.Location = New System.Drawing.Point(170, 240)
        Me.btnDelCol.Name = "btnDelCol"
        Me.btnDelCol.Size = New System.Drawing.Size(64, 24)
        Me.btnDelCol.TabIndex = 12
        Me.btnDelCol.Text = "删除"
        '
        'btnInsertCol
        '
        Me.btnInsertCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsertCol.Location = New System.Drawing.Point(90, 240)
        Me.btnInsertCol.Name = "btnInsertCol"
        Me.btnInsertCol.Size = New System.Drawing.Size(64, 24)
        Me.btnInsertCol.TabIndex = 11
        Me.btnInsertCol.Text = "插入"
        '
        'btnAddCol
        '
        Me.btnAddCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddCol.Location = New System.Drawing.Point(10, 240)
        Me.btnAddCol.Name = "btnAddCol"
        Me.btnAddCol.Size = New System.Drawing.Size(64, 24)
        Me.btnAddCol.TabIndex = 10
        Me.btnAddCol.Text = "新增"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(354, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "放弃(&C)"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(258, 240)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(64, 24)
        Me.btnOk.TabIndex = 8
        Me.btnOk.Text = "确定(&O)"
        '
        'Grid1
        '
        Me.Grid1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.Grid1.AllowEditing = True
        Me.Grid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.Grid1.ColumnInfo = resources.GetString("Grid1.ColumnInfo")
        Me.Grid1.DB_AllowEmpty = False
        Me.Grid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid1.FootStyleInfo = resources.GetString("Grid1.FootStyleInfo")
        Me.Grid1.Location = New System.Drawing.Point(4, 4)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowNumberWidth = 32
        Me.Grid1.ShowRowNumber = True
        Me.Grid1.Size = New System.Drawing.Size(418, 227)
        Me.Grid1.SourceString = ""
        Me.Grid1.StyleInfo = resources.GetString("Grid1.StyleInfo")
        Me.Grid1.TabIndex = 13
        '
        'frmRadioButtonEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(426, 269)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.btnDelCol)
        Me.Controls.Add(Me.btnInsertCol)
        Me.Controls.Add(Me.btnAddCol)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRadioButtonEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "单选按钮组编辑器"
        Me.ResumeLayout(False)

    End Sub

End Class
