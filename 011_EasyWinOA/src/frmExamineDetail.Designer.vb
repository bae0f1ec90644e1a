<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExamineDetail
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExamineDetail))
        Me.GridExamines = New Easy.Win.EasyGrid
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'GridExamines
        '
        Me.GridExamines.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.GridExamines.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridExamines.ColumnInfo = resources.GetString("GridExamines.ColumnInfo")
        Me.GridExamines.DataSource = Nothing
        Me.GridExamines.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridExamines.FootStyleInfo = resources.GetString("GridExamines.FootStyleInfo")
        Me.GridExamines.Location = New System.Drawing.Point(5, 12)
        Me.GridExamines.Name = "GridExamines"
        Me.GridExamines.RowNumberWidth = 32
        Me.GridExamines.ShowRowNumber = True
        Me.GridExamines.Size = New System.Drawing.Size(541, 197)
        Me.GridExamines.SourceString = "Select *,case FCheckResult when 0 then '退回重审' else '通过' end as FCheckResultDesc fro" & _
            "m t_OA_FileExamines Where FFileID='@' Order By FCheckTime"
        Me.GridExamines.StyleInfo = resources.GetString("GridExamines.StyleInfo")
        Me.GridExamines.TabIndex = 9
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(238, 215)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmExamineDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(550, 250)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.GridExamines)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExamineDetail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "审批/处理详细情况"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridExamines As Easy.Win.EasyGrid
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
