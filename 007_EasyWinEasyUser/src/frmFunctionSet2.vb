Imports Easy.Win.EasyBase
Imports Easy.Win.DB.SqlClient
Imports Easy.Win.EasyPromComponent

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmFunctionSet2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without a size, so both arrays stay Nothing until something assigns them; check for
    ''' Nothing before reading a length or indexing. They belong to this form instance and are lost
    ''' when it closes.
    ''' </summary>
    Dim CopySetUsers() As Stru_User
    ''' <summary>
    ''' Groups use the same Stru_User structure as users, so code filling either array works with
    ''' one record shape.
    ''' </summary>
    Dim CopySetGroups() As Stru_User

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched, because every control here
    ''' is created inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False this runs from the finalizer, where other managed objects must
        ' not be touched. Only the explicit Dispose path releases the components.
        If disposing AndAlso components IsNot Nothing Then
            ' ImageList1 is the only component created with this container, so this call is what
            ' frees its images; the controls on the form are freed by the base form instead.
            components.Dispose()
        End If
        ' Runs on both paths so the base form still releases its window handle.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFunctionSet2))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Label1 = New System.Windows.Forms.Label
        Me.tvwModule = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAdd = New C1.Win.C1Command.C1Command
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddAllUsers = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRemove = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRemoveAll = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdFunctionSet1 = New C1.Win.C1Command.C1Command
        Me.cmdCopySetUsers = New C1.Win.C1Command.C1Command
        Me.cmdPasteSetUsers = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.btnRemoveUsers = New System.Windows.Forms.Button
        Me.lstAbleUsers = New Easy.Win.Input.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnRemoveUser = New System.Windows.Forms.Button
        Me.btnAddUsers = New System.Windows.Forms.Button
        Me.btnRemoveGroups = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnRemoveGroup = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lstAbleGroups = New Easy.Win.Input.ListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tvwUsers = New System.Windows.Forms.TreeView
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 4)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwModule)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(849, 583)
        Me.SplitContainer1.SplitterDistance = 357
        Me.SplitContainer1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "功能模块："
        '
        'tvwModule
        '
        Me.tvwModule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvwModule.HideSelection = False
        Me.tvwModule.ImageIndex = 0
        Me.tvwModule.ImageList = Me.ImageList1
        Me.tvwModule.Location = New System.Drawing.Point(0, 23)
        Me.tvwModule.Name = "tvwModule"
        Me.tvwModule.SelectedImageIndex = 0
        Me.tvwModule.Size = New System.Drawing.Size(354, 560)
        Me.tvwModule.TabIndex = 0
        Me.tvwModule.Tag = ""
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "UserGroup")
        Me.ImageList1.Images.SetKeyName(1, "User")
        Me.ImageList1.Images.SetKeyName(2, "Folder")
        Me.ImageList1.Images.SetKeyName(3, "Basic")
        Me.ImageList1.Images.SetKeyName(4, "DataGroup")
        Me.ImageList1.Images.SetKeyName(5, "Group")
        Me.ImageList1.Images.SetKeyName(6, "Ass")
        Me.ImageList1.Images.SetKeyName(7, "Report")
        Me.ImageList1.Images.SetKeyName(8, "View")
        Me.ImageList1.Images.SetKeyName(9, "Bill")
        Me.ImageList1.Images.SetKeyName(10, "Data")
        Me.ImageList1.Images.SetKeyName(11, "Delete")
        Me.ImageList1.Images.SetKeyName(12, "Add")
        Me.ImageList1.Images.SetKeyName(13, "Disable")
        Me.ImageList1.Images.SetKeyName(14, "Check")
        Me.ImageList1.Images.SetKeyName(15, "UnCheck")
        Me.ImageList1.Images.SetKeyName(16, "Edit")
        Me.ImageList1.Images.SetKeyName(17, "Command")
        Me.ImageList1.Images.SetKeyName(18, "Object")
        Me.ImageList1.Images.SetKeyName(19, "Grid")
        Me.ImageList1.Images.SetKeyName(20, "Col")
        Me.ImageList1.Images.SetKeyName(21, "Img")
        Me.ImageList1.Images.SetKeyName(22, "CustomFunction")
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainer2.Panel2.Controls.Add(Me.tvwUsers)
        Me.SplitContainer2.Size = New System.Drawing.Size(488, 583)
        Me.SplitContainer2.SplitterDistance = 302
        Me.SplitContainer2.TabIndex = 2
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.C1ToolBar1)
        Me.SplitContainer3.Panel1.Controls.Add(Me.btnRemoveUsers)
        Me.SplitContainer3.Panel1.Controls.Add(Me.lstAbleUsers)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer3.Panel1.Controls.Add(Me.btnRemoveUser)
        Me.SplitContainer3.Panel1.Controls.Add(Me.btnAddUsers)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.btnRemoveGroups)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer3.Panel2.Controls.Add(Me.btnRemoveGroup)
        Me.SplitContainer3.Panel2.Controls.Add(Me.btnAdd)
        Me.SplitContainer3.Panel2.Controls.Add(Me.lstAbleGroups)
        Me.SplitContainer3.Size = New System.Drawing.Size(302, 583)
        Me.SplitContainer3.SplitterDistance = 314
        Me.SplitContainer3.TabIndex = 3
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink6, Me.C1CommandLink7})
        Me.C1ToolBar1.Location = New System.Drawing.Point(188, -1)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(48, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAdd)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRemove)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRemoveAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFunctionSet1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddAllUsers)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCopySetUsers)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPasteSetUsers)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink5, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink4})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdAdd
        '
        'cmdAdd
        '
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Text = "授权"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdAddAllUsers
        Me.C1CommandLink5.SortOrder = 1
        '
        'cmdAddAllUsers
        '
        Me.cmdAddAllUsers.Name = "cmdAddAllUsers"
        Me.cmdAddAllUsers.Text = "授权该组下所有用户"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdRemove
        Me.C1CommandLink2.SortOrder = 2
        '
        'cmdRemove
        '
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Text = "移除"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdRemoveAll
        Me.C1CommandLink3.SortOrder = 3
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.Text = "全部移除"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdFunctionSet1
        Me.C1CommandLink4.Delimiter = True
        Me.C1CommandLink4.SortOrder = 4
        '
        'cmdFunctionSet1
        '
        Me.cmdFunctionSet1.Name = "cmdFunctionSet1"
        Me.cmdFunctionSet1.Text = "按角色授权"
        '
        'cmdCopySetUsers
        '
        Me.cmdCopySetUsers.Icon = CType(resources.GetObject("cmdCopySetUsers.Icon"), System.Drawing.Icon)
        Me.cmdCopySetUsers.Name = "cmdCopySetUsers"
        Me.cmdCopySetUsers.Text = "复制授权用户及组"
        '
        'cmdPasteSetUsers
        '
        Me.cmdPasteSetUsers.Icon = CType(resources.GetObject("cmdPasteSetUsers.Icon"), System.Drawing.Icon)
        Me.cmdPasteSetUsers.Name = "cmdPasteSetUsers"
        Me.cmdPasteSetUsers.Text = "粘贴授权用户及组"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdCopySetUsers
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdPasteSetUsers
        Me.C1CommandLink7.SortOrder = 1
        '
        'btnRemoveUsers
        '
        Me.btnRemoveUsers.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRemoveUsers.Location = New System.Drawing.Point(242, 152)
        Me.btnRemoveUsers.Name = "btnRemoveUsers"
        Me.btnRemoveUsers.Size = New System.Drawing.Size(60, 23)
        Me.btnRemoveUsers.TabIndex = 9
        Me.btnRemoveUsers.Text = ">>"
        Me.btnRemoveUsers.UseVisualStyleBackColor = True
        '
        'lstAbleUsers
        '
        Me.lstAbleUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstAbleUsers.FormattingEnabled = True
        Me.lstAbleUsers.ItemHeight = 12
        Me.lstAbleUsers.Location = New System.Drawing.Point(0, 23)
        Me.lstAbleUsers.Name = "lstAbleUsers"
        Me.lstAbleUsers.SelectedRow = Nothing
        Me.lstAbleUsers.Size = New System.Drawing.Size(236, 280)
        Me.lstAbleUsers.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "授权用户："
        '
        'btnRemoveUser
        '
        Me.btnRemoveUser.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRemoveUser.Location = New System.Drawing.Point(242, 123)
        Me.btnRemoveUser.Name = "btnRemoveUser"
        Me.btnRemoveUser.Size = New System.Drawing.Size(60, 23)
        Me.btnRemoveUser.TabIndex = 8
        Me.btnRemoveUser.Text = ">"
        Me.btnRemoveUser.UseVisualStyleBackColor = True
        '
        'btnAddUsers
        '
        Me.btnAddUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddUsers.Location = New System.Drawing.Point(242, 288)
        Me.btnAddUsers.Name = "btnAddUsers"
        Me.btnAddUsers.Size = New System.Drawing.Size(60, 23)
        Me.btnAddUsers.TabIndex = 7
        Me.btnAddUsers.Text = "<<"
        Me.btnAddUsers.UseVisualStyleBackColor = True
        '
        'btnRemoveGroups
        '
        Me.btnRemoveGroups.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRemoveGroups.Location = New System.Drawing.Point(242, 150)
        Me.btnRemoveGroups.Name = "btnRemoveGroups"
        Me.btnRemoveGroups.Size = New System.Drawing.Size(60, 23)
        Me.btnRemoveGroups.TabIndex = 6
        Me.btnRemoveGroups.Text = ">>"
        Me.btnRemoveGroups.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "授权组："
        '
        'btnRemoveGroup
        '
        Me.btnRemoveGroup.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRemoveGroup.Location = New System.Drawing.Point(242, 121)
        Me.btnRemoveGroup.Name = "btnRemoveGroup"
        Me.btnRemoveGroup.Size = New System.Drawing.Size(60, 23)
        Me.btnRemoveGroup.TabIndex = 5
        Me.btnRemoveGroup.Text = ">"
        Me.btnRemoveGroup.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(242, 4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(60, 23)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.Text = "<"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lstAbleGroups
        '
        Me.lstAbleGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstAbleGroups.FormattingEnabled = True
        Me.lstAbleGroups.ItemHeight = 12
        Me.lstAbleGroups.Location = New System.Drawing.Point(0, 23)
        Me.lstAbleGroups.Name = "lstAbleGroups"
        Me.lstAbleGroups.SelectedRow = Nothing
        Me.lstAbleGroups.Size = New System.Drawing.Size(236, 232)
        Me.lstAbleGroups.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "所有用户组及用户："
        '
        'tvwUsers
        '
        Me.tvwUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvwUsers.HideSelection = False
        Me.tvwUsers.ImageIndex = 0
        Me.tvwUsers.ImageList = Me.ImageList1
        Me.tvwUsers.Location = New System.Drawing.Point(2, 23)
        Me.tvwUsers.Name = "tvwUsers"
        Me.tvwUsers.SelectedImageIndex = 0
        Me.tvwUsers.Size = New System.Drawing.Size(177, 557)
        Me.tvwUsers.TabIndex = 5
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(858, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(858, 71)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmFunctionSet2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(945, 588)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFunctionSet2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "授权"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents is what lets Handles clauses bind to these fields; dropping it silently detaches
    ''' their event handlers.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' HideSelection is off, so the chosen module stays highlighted while focus moves to the lists
    ''' and buttons.
    ''' </summary>
    Friend WithEvents tvwModule As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' As the form's CancelButton with DialogResult Cancel, Esc presses it, and under ShowDialog
    ''' either way closes the form without handler code.
    ''' </summary>
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnRemoveGroups As System.Windows.Forms.Button
    Friend WithEvents btnRemoveGroup As System.Windows.Forms.Button
    Friend WithEvents btnRemoveUsers As System.Windows.Forms.Button
    Friend WithEvents btnRemoveUser As System.Windows.Forms.Button
    Friend WithEvents btnAddUsers As System.Windows.Forms.Button
    ''' <summary>
    ''' Shares ImageList1 with tvwModule, so both trees resolve ImageIndex values against the same
    ''' 23 keyed images, and ImageIndex 0 shows the image keyed UserGroup.
    ''' </summary>
    Friend WithEvents tvwUsers As System.Windows.Forms.TreeView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    ''' <summary>
    ''' Key names are assigned by position 0 to 22 over images loaded from the resource stream, so
    ''' reordering the keys relabels images rather than moving them.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lstAbleUsers As Easy.Win.Input.ListBox
    Friend WithEvents lstAbleGroups As Easy.Win.Input.ListBox
    ''' <summary>
    ''' Its five links run in SortOrder 0 to 4, and the Delimiter on the last link draws a separator
    ''' before cmdFunctionSet1.
    ''' </summary>
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' Holds the context menu and seven commands; the menu and the toolbar reach commands only
    ''' through links, and each command is linked from exactly one of them.
    ''' </summary>
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdAdd As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRemove As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRemoveAll As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFunctionSet1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddAllUsers As C1.Win.C1Command.C1Command
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    ''' <summary>
    ''' Links only the copy and paste commands, with paste placed after copy by its SortOrder of 1.
    ''' </summary>
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents cmdCopySetUsers As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPasteSetUsers As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink

End Class
