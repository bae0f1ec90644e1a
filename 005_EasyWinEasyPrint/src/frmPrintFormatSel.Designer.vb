<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintFormatSel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintFormatSel))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSetAsDefault = New System.Windows.Forms.Button
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdLargeIcon = New C1.Win.C1Command.C1Command
        Me.cmdSmallIcon = New C1.Win.C1Command.C1Command
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.btnSetBtnDefault = New System.Windows.Forms.Button
        Me.btnClearBtnDefault = New System.Windows.Forms.Button
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(306, 23)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(306, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnSetAsDefault
        '
        Me.btnSetAsDefault.Location = New System.Drawing.Point(306, 212)
        Me.btnSetAsDefault.Name = "btnSetAsDefault"
        Me.btnSetAsDefault.Size = New System.Drawing.Size(90, 23)
        Me.btnSetAsDefault.TabIndex = 1
        Me.btnSetAsDefault.Text = "设为默认(&D)"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdLargeIcon)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSmallIcon)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdLargeIcon
        '
        Me.cmdLargeIcon.Category = "1"
        Me.cmdLargeIcon.ImageIndex = 2
        Me.cmdLargeIcon.Name = "cmdLargeIcon"
        Me.cmdLargeIcon.Text = "大图标"
        '
        'cmdSmallIcon
        '
        Me.cmdSmallIcon.Category = "1"
        Me.cmdSmallIcon.ImageIndex = 3
        Me.cmdSmallIcon.Name = "cmdSmallIcon"
        Me.cmdSmallIcon.Text = "小图标"
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2})
        Me.C1ToolBar1.Location = New System.Drawing.Point(251, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(48, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdLargeIcon
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdSmallIcon
        Me.C1CommandLink2.SortOrder = 1
        '
        'ListView1
        '
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(7, 23)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(292, 216)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 2
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'btnSetBtnDefault
        '
        Me.btnSetBtnDefault.Location = New System.Drawing.Point(306, 174)
        Me.btnSetBtnDefault.Name = "btnSetBtnDefault"
        Me.btnSetBtnDefault.Size = New System.Drawing.Size(90, 23)
        Me.btnSetBtnDefault.TabIndex = 1
        Me.btnSetBtnDefault.Text = "设为按钮默认"
        '
        'btnClearBtnDefault
        '
        Me.btnClearBtnDefault.Location = New System.Drawing.Point(305, 145)
        Me.btnClearBtnDefault.Name = "btnClearBtnDefault"
        Me.btnClearBtnDefault.Size = New System.Drawing.Size(90, 23)
        Me.btnClearBtnDefault.TabIndex = 1
        Me.btnClearBtnDefault.Text = "取消按钮默认"
        '
        'frmPrintFormatSel
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(403, 247)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnClearBtnDefault)
        Me.Controls.Add(Me.btnSetBtnDefault)
        Me.Controls.Add(Me.btnSetAsDefault)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintFormatSel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择打印模板"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSetAsDefault As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdLargeIcon As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSmallIcon As C1.Win.C1Command.C1Command
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents btnSetBtnDefault As System.Windows.Forms.Button
    Friend WithEvents btnClearBtnDefault As System.Windows.Forms.Button
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
End Class
