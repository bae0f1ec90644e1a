<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskMsgGrid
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskMsgGrid))
        Me.GridTaskMsg = New Easy.Win.EasyGrid
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.C1ContextMenuTaskMsg = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink27 = New C1.Win.C1Command.C1CommandLink
        Me.cmdTaskProcess = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUrgeTask = New C1.Win.C1Command.C1Command
        Me.C1CommandLink28 = New C1.Win.C1Command.C1CommandLink
        Me.cmdTaskRefresh = New C1.Win.C1Command.C1Command
        Me.C1CommandLink29 = New C1.Win.C1Command.C1CommandLink
        Me.cmdTaskGridSet = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridTaskMsg
        '
        Me.GridTaskMsg.Col = -1
        Me.GridTaskMsg.ColumnInfo = Nothing
        Me.GridTaskMsg.DataSource = Nothing
        Me.GridTaskMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridTaskMsg.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridTaskMsg.FootStyleInfo = resources.GetString("GridTaskMsg.FootStyleInfo")
        Me.GridTaskMsg.Location = New System.Drawing.Point(0, 0)
        Me.GridTaskMsg.Name = "GridTaskMsg"
        Me.GridTaskMsg.RowNumberWidth = 75
        Me.GridTaskMsg.Size = New System.Drawing.Size(684, 336)
        Me.GridTaskMsg.StyleInfo = resources.GetString("GridTaskMsg.StyleInfo")
        Me.GridTaskMsg.TabIndex = 0
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "REFRESH.ICO")
        Me.ImageList.Images.SetKeyName(1, "Form.ico")
        Me.ImageList.Images.SetKeyName(2, "Task")
        Me.ImageList.Images.SetKeyName(3, "Audit")
        Me.ImageList.Images.SetKeyName(4, "Urge")
        Me.ImageList.Images.SetKeyName(5, "UrgeTemp")
        Me.ImageList.Images.SetKeyName(6, "Reply")
        Me.ImageList.Images.SetKeyName(7, "ReplyTemp")
        Me.ImageList.Images.SetKeyName(8, "TaskAlert")
        Me.ImageList.Images.SetKeyName(9, "ERPAlarm")
        Me.ImageList.Images.SetKeyName(10, "Examing")
        Me.ImageList.Images.SetKeyName(11, "Notify")
        Me.ImageList.Images.SetKeyName(12, "WorkPack")
        Me.ImageList.Images.SetKeyName(13, "BillReturn")
        '
        'C1ContextMenuTaskMsg
        '
        Me.C1ContextMenuTaskMsg.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink27, Me.C1CommandLink11, Me.C1CommandLink28, Me.C1CommandLink29})
        Me.C1ContextMenuTaskMsg.Name = "C1ContextMenuTaskMsg"
        '
        'C1CommandLink27
        '
        Me.C1CommandLink27.Command = Me.cmdTaskProcess
        Me.C1CommandLink27.DefaultItem = True
        '
        'cmdTaskProcess
        '
        Me.cmdTaskProcess.Name = "cmdTaskProcess"
        Me.cmdTaskProcess.Text = "处理"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdUrgeTask
        Me.C1CommandLink11.SortOrder = 1
        '
        'cmdUrgeTask
        '
        Me.cmdUrgeTask.Name = "cmdUrgeTask"
        Me.cmdUrgeTask.Text = "催办"
        '
        'C1CommandLink28
        '
        Me.C1CommandLink28.Command = Me.cmdTaskRefresh
        Me.C1CommandLink28.Delimiter = True
        Me.C1CommandLink28.SortOrder = 2
        '
        'cmdTaskRefresh
        '
        Me.cmdTaskRefresh.ImageIndex = 0
        Me.cmdTaskRefresh.Name = "cmdTaskRefresh"
        Me.cmdTaskRefresh.Text = "刷新"
        '
        'C1CommandLink29
        '
        Me.C1CommandLink29.Command = Me.cmdTaskGridSet
        Me.C1CommandLink29.Delimiter = True
        Me.C1CommandLink29.SortOrder = 3
        '
        'cmdTaskGridSet
        '
        Me.cmdTaskGridSet.ImageIndex = 1
        Me.cmdTaskGridSet.Name = "cmdTaskGridSet"
        Me.cmdTaskGridSet.Text = "表格样式"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenuTaskMsg)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTaskProcess)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUrgeTask)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTaskRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTaskGridSet)
        Me.C1CommandHolder1.ImageList = Me.ImageList
        Me.C1CommandHolder1.Owner = Me
        '
        'TaskMsgGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridTaskMsg)
        Me.Name = "TaskMsgGrid"
        Me.Size = New System.Drawing.Size(684, 336)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridTaskMsg As Easy.Win.EasyGrid
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents C1ContextMenuTaskMsg As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink27 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink28 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink29 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdTaskProcess As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUrgeTask As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTaskRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTaskGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
