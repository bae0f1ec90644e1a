<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NavigationPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lvwCorrelative As System.Windows.Forms.ListView
    Friend WithEvents Page As Easy.Win.Input.Panel

    Friend WithEvents ImageList_lvw As System.Windows.Forms.ImageList
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NavigationPanel))
        Me.Page = New Easy.Win.Input.Panel
        Me.lvwCorrelative = New System.Windows.Forms.ListView
        Me.ImageList_lvw = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.SuspendLayout()
        '
        'Page
        '
        Me.Page.AutoScroll = True
        Me.Page.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Page.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Page.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Page.Location = New System.Drawing.Point(0, 0)
        Me.Page.Margin = New System.Windows.Forms.Padding(4)
        Me.Page.Name = "Page"
        Me.Page.Size = New System.Drawing.Size(736, 306)
        Me.Page.TabIndex = 0
        '
        'lvwCorrelative
        '
        Me.lvwCorrelative.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.lvwCorrelative.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lvwCorrelative.HideSelection = False
        Me.lvwCorrelative.LargeImageList = Me.ImageList_lvw
        Me.lvwCorrelative.Location = New System.Drawing.Point(0, 311)
        Me.lvwCorrelative.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwCorrelative.MultiSelect = False
        Me.lvwCorrelative.Name = "lvwCorrelative"
        Me.lvwCorrelative.Size = New System.Drawing.Size(736, 179)
        Me.lvwCorrelative.SmallImageList = Me.ImageList_lvw
        Me.lvwCorrelative.TabIndex = 0
        Me.lvwCorrelative.UseCompatibleStateImageBehavior = False
        Me.lvwCorrelative.View = System.Windows.Forms.View.List
        Me.lvwCorrelative.Visible = False
        '
        'ImageList_lvw
        '
        Me.ImageList_lvw.ImageStream = CType(resources.GetObject("ImageList_lvw.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_lvw.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_lvw.Images.SetKeyName(0, "")
        Me.ImageList_lvw.Images.SetKeyName(1, "")
        Me.ImageList_lvw.Images.SetKeyName(2, "")
        Me.ImageList_lvw.Images.SetKeyName(3, "")
        Me.ImageList_lvw.Images.SetKeyName(4, "")
        Me.ImageList_lvw.Images.SetKeyName(5, "")
        Me.ImageList_lvw.Images.SetKeyName(6, "")
        Me.ImageList_lvw.Images.SetKeyName(7, "")
        Me.ImageList_lvw.Images.SetKeyName(8, "")
        Me.ImageList_lvw.Images.SetKeyName(9, "")
        Me.ImageList_lvw.Images.SetKeyName(10, "")
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 306)
        Me.Splitter1.Margin = New System.Windows.Forms.Padding(4)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(736, 5)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        Me.Splitter1.Visible = False
        '
        'NavigationPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Page)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.lvwCorrelative)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "NavigationPanel"
        Me.Size = New System.Drawing.Size(736, 490)
        Me.ResumeLayout(False)

    End Sub

End Class
