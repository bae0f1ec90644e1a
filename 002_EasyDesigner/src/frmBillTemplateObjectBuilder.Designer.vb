<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBillTemplateObjectBuilder
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.btnBuildObject = New System.Windows.Forms.Button
        Me.btnBuildAllObj = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.cmdBuilder = New C1.Win.C1Command.C1Command
        Me.cmdBuilderAll = New C1.Win.C1Command.C1Command
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(8, 8)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(300, 400)
        Me.TreeView1.TabIndex = 0
        '
        'btnBuildObject
        '
        Me.btnBuildObject.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnBuildObject.Location = New System.Drawing.Point(316, 8)
        Me.btnBuildObject.Name = "btnBuildObject"
        Me.btnBuildObject.Size = New System.Drawing.Size(96, 25)
        Me.btnBuildObject.TabIndex = 1
        Me.btnBuildObject.Text = "生成对象(&B)"
        '
        'btnBuildAllObj
        '
        Me.btnBuildAllObj.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnBuildAllObj.Location = New System.Drawing.Point(316, 40)
        Me.btnBuildAllObj.Name = "btnBuildAllObj"
        Me.btnBuildAllObj.Size = New System.Drawing.Size(96, 25)
        Me.btnBuildAllObj.TabIndex = 2
        Me.btnBuildAllObj.Text = "生成全部(&A)"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnHelp.Location = New System.Drawing.Point(316, 351)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(96, 25)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "帮助(&H)"
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(316, 383)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(96, 25)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "关闭(&C)"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBuilder)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBuilderAll)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.cmdBuilder), New C1.Win.C1Command.C1CommandLink(Me.cmdBuilderAll)})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'cmdBuilder
        '
        Me.cmdBuilder.Name = "cmdBuilder"
        Me.cmdBuilder.Text = "生成对象"
        '
        'cmdBuilderAll
        '
        Me.cmdBuilderAll.Name = "cmdBuilderAll"
        Me.cmdBuilderAll.Text = "生成全部一级对象"
        '
        'frmBillTemplateObjectBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(420, 416)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.btnBuildObject)
        Me.Controls.Add(Me.btnBuildAllObj)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.MinimizeBox = False
        Me.Name = "frmBillTemplateObjectBuilder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "对象生成器"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdBuilder As C1.Win.C1Command.C1Command
    Friend WithEvents cmdBuilderAll As C1.Win.C1Command.C1Command
End Class
