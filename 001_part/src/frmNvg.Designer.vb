<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNvg
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNvg))
        Me.NavigationPanel1 = New Easy.Win.MainMenu.NavigationPanel
        Me.SuspendLayout()
        '
        'NavigationPanel1
        '
        Me.NavigationPanel1.ActiveLayerID = "main"
        Me.NavigationPanel1.BackColor = System.Drawing.Color.White
        Me.NavigationPanel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NavigationPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavigationPanel1.Location = New System.Drawing.Point(0, 0)
        Me.NavigationPanel1.MainMenu = Nothing
        Me.NavigationPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.NavigationPanel1.MdiTabControl = Nothing
        Me.NavigationPanel1.Name = "NavigationPanel1"
        Me.NavigationPanel1.Size = New System.Drawing.Size(540, 440)
        Me.NavigationPanel1.TabIndex = 22
        '
        'frmNvg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 440)
        Me.Controls.Add(Me.NavigationPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNvg"
        Me.Text = "导航"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NavigationPanel1 As Easy.Win.MainMenu.NavigationPanel
End Class
