<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridDynStyleDescViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GridDynStyleDescViewer))
        Me.EasyGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.EasyGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EasyGrid1
        '
        Me.EasyGrid1.AllowEditing = False
        Me.EasyGrid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.EasyGrid1.ColumnInfo = "0,0,0,0,0,0,Columns:"
        Me.EasyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EasyGrid1.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.EasyGrid1.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.EasyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.Rows.Count = 1
        Me.EasyGrid1.Rows.DefaultSize = 18
        Me.EasyGrid1.Rows.Fixed = 0
        Me.EasyGrid1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.EasyGrid1.Size = New System.Drawing.Size(655, 35)
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 1
        '
        'GridDynStyleDescViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.EasyGrid1)
        Me.Name = "GridDynStyleDescViewer"
        Me.Size = New System.Drawing.Size(655, 35)
        CType(Me.EasyGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EasyGrid1 As C1.Win.C1FlexGrid.C1FlexGrid

End Class
