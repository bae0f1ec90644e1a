<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRoot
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

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnEditName = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCopyCode = New System.Windows.Forms.Button
        Me.btnTest = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.lblRight = New System.Windows.Forms.Label
        Me.Grid = New Easy.Win.EasyGrid
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.cmdAddGroup = New C1.Win.C1Command.C1Command
        Me.cmdEditGroup = New C1.Win.C1Command.C1Command
        Me.cmdDeleteGroup = New C1.Win.C1Command.C1Command
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRight.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(240, 500)
        Me.TreeView1.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(240, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 500)
        Me.Splitter1.TabStop = False
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.Grid)
        Me.pnlRight.Controls.Add(Me.lblRight)
        Me.pnlRight.Controls.Add(Me.pnlButtons)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.TabIndex = 1
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnRefresh)
        Me.pnlButtons.Controls.Add(Me.btnImport)
        Me.pnlButtons.Controls.Add(Me.btnTest)
        Me.pnlButtons.Controls.Add(Me.btnCopyCode)
        Me.pnlButtons.Controls.Add(Me.btnDelete)
        Me.pnlButtons.Controls.Add(Me.btnEditName)
        Me.pnlButtons.Controls.Add(Me.btnOpen)
        Me.pnlButtons.Controls.Add(Me.btnNew)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(600, 30)
        '
        'buttons
        '
        Me.btnNew.Location = New System.Drawing.Point(4, 4)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(72, 23)
        Me.btnNew.Text = "新建(&N)"
        Me.btnOpen.Location = New System.Drawing.Point(80, 4)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(72, 23)
        Me.btnOpen.Text = "打开(&O)"
        Me.btnEditName.Location = New System.Drawing.Point(156, 4)
        Me.btnEditName.Name = "btnEditName"
        Me.btnEditName.Size = New System.Drawing.Size(72, 23)
        Me.btnEditName.Text = "描述(&E)"
        Me.btnDelete.Location = New System.Drawing.Point(232, 4)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(72, 23)
        Me.btnDelete.Text = "删除(&D)"
        Me.btnCopyCode.Location = New System.Drawing.Point(308, 4)
        Me.btnCopyCode.Name = "btnCopyCode"
        Me.btnCopyCode.Size = New System.Drawing.Size(72, 23)
        Me.btnCopyCode.Text = "复制代码"
        Me.btnTest.Location = New System.Drawing.Point(384, 4)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(72, 23)
        Me.btnTest.Text = "测试(&T)"
        Me.btnImport.Location = New System.Drawing.Point(460, 4)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(72, 23)
        Me.btnImport.Text = "导入(&I)"
        Me.btnRefresh.Location = New System.Drawing.Point(536, 4)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(72, 23)
        Me.btnRefresh.Text = "刷新(&R)"
        '
        'lblRight
        '
        Me.lblRight.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(600, 20)
        Me.lblRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Grid
        '
        Me.Grid.AllowEditing = False
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.ExtendLastCol = True
        Me.Grid.Name = "Grid"
        Me.Grid.ShowRowNumber = True
        Me.Grid.TabIndex = 2
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteGroup)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.cmdAddGroup), New C1.Win.C1Command.C1CommandLink(Me.cmdEditGroup), New C1.Win.C1Command.C1CommandLink(Me.cmdDeleteGroup)})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'cmdAddGroup
        '
        Me.cmdAddGroup.Name = "cmdAddGroup"
        Me.cmdAddGroup.Text = "新建组(&A)..."
        '
        'cmdEditGroup
        '
        Me.cmdEditGroup.Name = "cmdEditGroup"
        Me.cmdEditGroup.Text = "修改组(&E)..."
        '
        'cmdDeleteGroup
        '
        Me.cmdDeleteGroup.Name = "cmdDeleteGroup"
        Me.cmdDeleteGroup.Text = "删除组(&D)"
        '
        'frmRoot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 500)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView1)
        Me.Name = "frmRoot"
        Me.ShowInTaskbar = False
        Me.Text = "设计对象"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdAddGroup As C1.Win.C1Command.C1Command
End Class
