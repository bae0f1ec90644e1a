Option Explicit On

Imports System.Windows.Forms
Imports Easy.Win.DB
Imports Easy.Win.EasyUser

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl




#Region " Windows 窗体设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainMenu))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdAddWorkGroup = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdEditWorkGroup = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDelWorkGroup = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdAddWorkItem = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDelWorkItem = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdWorkItemMgr = New C1.Win.C1Command.C1Command()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdRefresh = New C1.Win.C1Command.C1Command()
        Me.cmdOption = New C1.Win.C1Command.C1Command()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LeftBar = New System.Windows.Forms.Label()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.pnlToolbar = New System.Windows.Forms.Panel()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.TimerHide = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAutoHidePause = New System.Windows.Forms.Timer(Me.components)
        Me.lblTop = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RightPanel.SuspendLayout()
        Me.pnlToolbar.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(0, 30)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(224, 434)
        Me.TreeView1.TabIndex = 0
        Me.TreeView1.Tag = ""
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = (CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer))
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "MyWorks")
        Me.ImageList1.Images.SetKeyName(1, "MyReports")
        Me.ImageList1.Images.SetKeyName(2, "FolderClosed")
        Me.ImageList1.Images.SetKeyName(3, "FolderOpen")
        Me.ImageList1.Images.SetKeyName(4, "SysSet")
        Me.ImageList1.Images.SetKeyName(5, "UserMgr")
        Me.ImageList1.Images.SetKeyName(6, "BasicCenter")
        Me.ImageList1.Images.SetKeyName(7, "Basics")
        Me.ImageList1.Images.SetKeyName(8, "Asss")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        Me.ImageList1.Images.SetKeyName(15, "")
        Me.ImageList1.Images.SetKeyName(16, "")
        Me.ImageList1.Images.SetKeyName(17, "")
        Me.ImageList1.Images.SetKeyName(18, "")
        Me.ImageList1.Images.SetKeyName(19, "")
        Me.ImageList1.Images.SetKeyName(20, "")
        Me.ImageList1.Images.SetKeyName(21, "")
        Me.ImageList1.Images.SetKeyName(22, "")
        Me.ImageList1.Images.SetKeyName(23, "")
        Me.ImageList1.Images.SetKeyName(24, "")
        Me.ImageList1.Images.SetKeyName(25, "")
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink3, Me.C1CommandLink5, Me.C1CommandLink2, Me.C1CommandLink4, Me.C1CommandLink7})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdAddWorkGroup
        '
        'cmdAddWorkGroup
        '
        Me.cmdAddWorkGroup.ImageIndex = 2
        Me.cmdAddWorkGroup.Name = "cmdAddWorkGroup"
        Me.cmdAddWorkGroup.Text = "添加工作组(&G)"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdEditWorkGroup
        Me.C1CommandLink3.SortOrder = 1
        '
        'cmdEditWorkGroup
        '
        Me.cmdEditWorkGroup.Name = "cmdEditWorkGroup"
        Me.cmdEditWorkGroup.Text = "修改工作组(&D)"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdDelWorkGroup
        Me.C1CommandLink5.SortOrder = 2
        '
        'cmdDelWorkGroup
        '
        Me.cmdDelWorkGroup.Name = "cmdDelWorkGroup"
        Me.cmdDelWorkGroup.Text = "删除工作组(&R)"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdAddWorkItem
        Me.C1CommandLink2.Delimiter = True
        Me.C1CommandLink2.SortOrder = 3
        '
        'cmdAddWorkItem
        '
        Me.cmdAddWorkItem.Name = "cmdAddWorkItem"
        Me.cmdAddWorkItem.Text = "添加工作任务(&A)"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdDelWorkItem
        Me.C1CommandLink4.SortOrder = 4
        '
        'cmdDelWorkItem
        '
        Me.cmdDelWorkItem.Name = "cmdDelWorkItem"
        Me.cmdDelWorkItem.Text = "删除工作任务(&D)"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdWorkItemMgr
        Me.C1CommandLink7.Delimiter = True
        Me.C1CommandLink7.SortOrder = 5
        '
        'cmdWorkItemMgr
        '
        Me.cmdWorkItemMgr.Name = "cmdWorkItemMgr"
        Me.cmdWorkItemMgr.Text = "管理工作任务(&M)"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddWorkGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddWorkItem)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditWorkGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelWorkItem)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelWorkGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdWorkItemMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOption)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageIndex = 17
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Text = "刷新"
        '
        'cmdOption
        '
        Me.cmdOption.ImageIndex = 18
        Me.cmdOption.Name = "cmdOption"
        Me.cmdOption.Text = "选项"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 21
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'LeftBar
        '
        Me.LeftBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LeftBar.BackColor = System.Drawing.SystemColors.Window
        Me.LeftBar.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.LeftBar.Location = New System.Drawing.Point(-2, 0)
        Me.LeftBar.Name = "LeftBar"
        Me.LeftBar.Size = New System.Drawing.Size(24, 471)
        Me.LeftBar.TabIndex = 2
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.TreeView1)
        Me.RightPanel.Controls.Add(Me.pnlToolbar)
        Me.RightPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RightPanel.Location = New System.Drawing.Point(24, 0)
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Size = New System.Drawing.Size(224, 464)
        Me.RightPanel.TabIndex = 3
        '
        'pnlToolbar
        '
        Me.pnlToolbar.Controls.Add(Me.C1ToolBar1)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.pnlToolbar.Size = New System.Drawing.Size(224, 30)
        Me.pnlToolbar.TabIndex = 3
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink8, Me.C1CommandLink6, Me.C1CommandLink11})
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.C1ToolBar1.Location = New System.Drawing.Point(152, 4)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(72, 26)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdOption
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdRefresh
        Me.C1CommandLink6.SortOrder = 1
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdClose
        Me.C1CommandLink11.SortOrder = 2
        '
        'TimerHide
        '
        Me.TimerHide.Interval = 10
        '
        'TimerAutoHidePause
        '
        Me.TimerAutoHidePause.Interval = 10
        '
        'lblTop
        '
        Me.lblTop.BackColor = System.Drawing.SystemColors.Window
        Me.lblTop.Location = New System.Drawing.Point(-2, 0)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(24, 110)
        Me.lblTop.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblTop)
        Me.Panel1.Controls.Add(Me.LeftBar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(24, 464)
        Me.Panel1.TabIndex = 5
        '
        'MainMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RightPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MainMenu"
        Me.Size = New System.Drawing.Size(248, 464)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RightPanel.ResumeLayout(False)
        Me.pnlToolbar.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region " 成员与属性 "
#End Region

#Region " 方法 "
    ''' <summary>
    ''' DefaultValue only tells the designer which value to skip when serializing or resetting; it
    ''' does not set m_ActionStyle, so the field's own initial value applies until the property is
    ''' assigned.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(EasyMenu.ActionStyleEnum), "DblClick")> _
    Public Property ActionStyle() As EasyMenu.ActionStyleEnum
        Get
            Return m_ActionStyle
        End Get
        Set(ByVal Value As EasyMenu.ActionStyleEnum)
            m_ActionStyle = Value
            ' Only Click turns on hot tracking and the hand cursor; any other style restores the
            ' defaults.
            If Value = EasyMenu.ActionStyleEnum.Click Then
                Me.TreeView1.HotTracking = True
                Me.TreeView1.Cursor = Cursors.Hand
            Else
                Me.TreeView1.HotTracking = False
                Me.TreeView1.Cursor = Cursors.Default
            End If
        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) hides the ID from the property grid, and a default of 0 keeps the designer
    ''' from writing an assignment that would trigger the tree load at design time.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), System.ComponentModel.Browsable(False)> _
    Public Property UserID() As Integer
        Get
            Return ModMainMenu.UserID
        End Get
        Set(ByVal Value As Integer)
            ' The ID lives in ModMainMenu, not in this control.
            ModMainMenu.UserID = Value
            ' The tree is built only once a connection exists and the ID is positive; setting 0,
            ' or setting it before the connection, stores the ID but leaves the tree unchanged.
            If ModMainMenu.Cnn IsNot Nothing And ModMainMenu.UserID > 0 Then
                ' The order is fixed: settings are read first, the roots are rebuilt by AddRoot,
                ' and LoadSelected then runs against the freshly rebuilt tree rather than the old
                ' nodes.
                ReadSetting()
                AddRoot()
                LoadSelected()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The toolbar is only stored here; nothing in this class reads it back, so callers must set it
    ''' before any code that uses it runs.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(C1.Win.C1Command.C1ToolBar), Nothing)> _
    Public Property MainFormToolBar() As C1.Win.C1Command.C1ToolBar
        Get
            Return m_MainFormToolBar
        End Get
        Set(ByVal Value As C1.Win.C1Command.C1ToolBar)
            m_MainFormToolBar = Value
        End Set
    End Property

    ''' <summary>
    ''' Like MainFormToolBar, this only holds the reference for other code in the class; assigning
    ''' it has no immediate effect.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(C1.Win.C1Command.C1MainMenu), Nothing)> _
    Public Property MainFormMenu() As C1.Win.C1Command.C1MainMenu
        Get
            Return m_MainFormMenu
        End Get
        Set(ByVal Value As C1.Win.C1Command.C1MainMenu)
            m_MainFormMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' Requires ModMainMenu.Cnn and ModMainMenu.EasyUser to be set, because every root asks
    ''' EasyUser for its text and one root depends on a database count; the UserID setter calls it
    ''' only after checking Cnn.
    ''' </summary>
    Private Sub AddRoot()
        ' Clearing first lets a second UserID assignment rebuild the roots instead of adding them
        ' again.
        Me.TreeView1.Nodes.Clear()
        Dim NewNode As System.Windows.Forms.TreeNode

        ' The key is the fixed Chinese text and only the display text is localized, so lookups by
        ' key work in any language.
        NewNode = Me.TreeView1.Nodes.Add("我的工作", ModMainMenu.EasyUser.GetLanguageText("MainWin.EasyMenu.MyWork", "我的工作"))
        ' The two personal roots are told apart by the tags "User1" and "User2", while the other
        ' roots carry their fixed Chinese key as the tag.
        NewNode.Tag = "User1"
        NewNode.ImageIndex = 0
        NewNode.SelectedImageIndex = 0
        ' The empty child gives the node an expand sign even though its real children are not
        ' added here.
        NewNode.Nodes.Add("")

        ' Icon index 1 matches the "MyReports" key in ImageList1, just as index 0 matches
        ' "MyWorks" above.
        NewNode = Me.TreeView1.Nodes.Add("我的报表", ModMainMenu.EasyUser.GetLanguageText("MainWin.EasyMenu.MyReport", "我的报表"))
        NewNode.Tag = "User2"
        NewNode.ImageIndex = 1
        NewNode.SelectedImageIndex = 1
        NewNode.Nodes.Add("")

        ' Index 4 is the "SysSet" image, one of the few keyed entries.
        NewNode = Me.TreeView1.Nodes.Add("基础设置", ModMainMenu.EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet", "基础设置"))
        NewNode.Tag = "基础设置"
        NewNode.ImageIndex = 4
        NewNode.SelectedImageIndex = 4
        NewNode.Nodes.Add("")

        NewNode = Me.TreeView1.Nodes.Add("管理模块", ModMainMenu.EasyUser.GetLanguageText("MainWin.EasyMenu.Work", "管理模块"))
        NewNode.Tag = "管理模块"
        ' Root icons are chosen by position in ImageList1, and most entries from 9 up have no key,
        ' so reordering the image list changes these icons.
        NewNode.ImageIndex = 10
        NewNode.SelectedImageIndex = 10
        NewNode.Nodes.Add("")

        ' This root appears only when at least one command row is in use with FParentID of 0 or
        ' more; otherwise the tree has six roots.
        If ModMainMenu.Cnn.GetSingleValue("Select count(*) from t_menu_tvw_udf_command Where FUsed=1 And FParentID>=0") > 0 Then
            ' When the count is, say, 3, this root becomes the fifth of seven, placed between 管理模块
            ' and 批量处理, so any code that walks roots by position must allow for it.
            NewNode = Me.TreeView1.Nodes.Add("辅助模块", ModMainMenu.EasyUser.GetLanguageText("MainWin.EasyMenu.AssWork", "辅助模块"))
            NewNode.Tag = "辅助模块"
            NewNode.ImageIndex = 16
            NewNode.SelectedImageIndex = 16
            NewNode.Nodes.Add("")
        End If

        NewNode = Me.TreeView1.Nodes.Add("批量处理", ModMainMenu.EasyUser.GetLanguageText("MainWin.EasyMenu.BillList", "批量处理"))
        NewNode.Tag = "批量处理"
        NewNode.ImageIndex = 11
        NewNode.SelectedImageIndex = 11
        NewNode.Nodes.Add("")

        NewNode = Me.TreeView1.Nodes.Add("报表查询", ModMainMenu.EasyUser.GetLanguageText("MainWin.EasyMenu.Report", "报表查询"))
        NewNode.Tag = "报表查询"
        NewNode.ImageIndex = 13
        NewNode.SelectedImageIndex = 13
        NewNode.Nodes.Add("")

        ' This runs after every root is added, so the handler sees the complete top level of the
        ' tree.
        Dim args As New EventHandler.AfterLoadMenuEventArgs
        args.TreeView = Me.TreeView1
        ' The handler gets this control as sender and the live TreeView in args, so it can add,
        ' remove or reorder root nodes before the user sees them.
        ModMainMenu.IEventHandler._AfterLoadMenu(Me, args)
        args = Nothing
    End Sub

#End Region
End Class
