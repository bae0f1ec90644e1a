<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdSysMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdOption = New C1.Win.C1Command.C1Command
        Me.cmdExit = New C1.Win.C1Command.C1Command
        Me.cmdWindowMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdNavigation = New C1.Win.C1Command.C1Command
        Me.cmdShowMenu = New C1.Win.C1Command.C1Command
        Me.cmdCascade = New C1.Win.C1Command.C1Command
        Me.cmdTileHorizontal = New C1.Win.C1Command.C1Command
        Me.cmdTileVertical = New C1.Win.C1Command.C1Command
        Me.cmdCloseAll = New C1.Win.C1Command.C1Command
        Me.cmdHelpMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.cmdAbout = New C1.Win.C1Command.C1Command
        Me.cmdSkinMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdLanguageMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdNvgSaveSet = New C1.Win.C1Command.C1Command
        Me.cmdReDownloadNvg = New C1.Win.C1Command.C1Command
        Me.cmdLockSystem = New C1.Win.C1Command.C1Command
        Me.cmdRegister = New C1.Win.C1Command.C1Command
        Me.cmdUpdateOnLine = New C1.Win.C1Command.C1Command
        Me.cmdUpdateModeSet = New C1.Win.C1Command.C1Command
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink23 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink24 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink25 = New C1.Win.C1Command.C1CommandLink
        Me.MainMenu1 = New Easy.Win.MainMenu.MainMenu
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbHelp = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbUser = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbAccount = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbDate = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdSysMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOption)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdWindowMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNavigation)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCascade)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTileHorizontal)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTileVertical)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCloseAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelpMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAbout)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSkinMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLanguageMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNvgSaveSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReDownloadNvg)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLockSystem)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRegister)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUpdateOnLine)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUpdateModeSet)
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdSysMenu
        '
        Me.cmdSysMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink4, Me.C1CommandLink18, Me.C1CommandLink19, Me.C1CommandLink20, Me.C1CommandLink21, Me.C1CommandLink22, Me.C1CommandLink5})
        Me.cmdSysMenu.Name = "cmdSysMenu"
        Me.cmdSysMenu.Text = "系统(&S)"
        '
        'cmdOption
        '
        Me.cmdOption.Name = "cmdOption"
        Me.cmdOption.Text = "选项..."
        '
        'cmdExit
        '
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Text = "退出(&X)"
        '
        'cmdWindowMenu
        '
        Me.cmdWindowMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink6, Me.C1CommandLink7, Me.C1CommandLink8, Me.C1CommandLink9, Me.C1CommandLink10, Me.C1CommandLink11})
        Me.cmdWindowMenu.Name = "cmdWindowMenu"
        Me.cmdWindowMenu.Text = "窗口(&W)"
        '
        'cmdNavigation
        '
        Me.cmdNavigation.Name = "cmdNavigation"
        Me.cmdNavigation.Text = "导航"
        '
        'cmdShowMenu
        '
        Me.cmdShowMenu.Name = "cmdShowMenu"
        Me.cmdShowMenu.Text = "功能菜单"
        '
        'cmdCascade
        '
        Me.cmdCascade.Name = "cmdCascade"
        Me.cmdCascade.Text = "层叠"
        '
        'cmdTileHorizontal
        '
        Me.cmdTileHorizontal.Name = "cmdTileHorizontal"
        Me.cmdTileHorizontal.Text = "水平平铺"
        '
        'cmdTileVertical
        '
        Me.cmdTileVertical.Name = "cmdTileVertical"
        Me.cmdTileVertical.Text = "垂直平铺"
        '
        'cmdCloseAll
        '
        Me.cmdCloseAll.Name = "cmdCloseAll"
        Me.cmdCloseAll.Text = "关闭所有窗口"
        '
        'cmdHelpMenu
        '
        Me.cmdHelpMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink12, Me.C1CommandLink23, Me.C1CommandLink24, Me.C1CommandLink25, Me.C1CommandLink13})
        Me.cmdHelpMenu.Name = "cmdHelpMenu"
        Me.cmdHelpMenu.Text = "帮助(&H)"
        '
        'cmdHelp
        '
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelp.Text = "帮助"
        '
        'cmdAbout
        '
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Text = "关于..."
        '
        'cmdSkinMenu
        '
        Me.cmdSkinMenu.Name = "cmdSkinMenu"
        Me.cmdSkinMenu.Text = "皮肤"
        '
        'cmdLanguageMenu
        '
        Me.cmdLanguageMenu.Name = "cmdLanguageMenu"
        Me.cmdLanguageMenu.Text = "语言"
        '
        'cmdNvgSaveSet
        '
        Me.cmdNvgSaveSet.Name = "cmdNvgSaveSet"
        Me.cmdNvgSaveSet.Text = "导航保存设置..."
        '
        'cmdReDownloadNvg
        '
        Me.cmdReDownloadNvg.Name = "cmdReDownloadNvg"
        Me.cmdReDownloadNvg.Text = "重新下载导航"
        '
        'cmdLockSystem
        '
        Me.cmdLockSystem.Name = "cmdLockSystem"
        Me.cmdLockSystem.Text = "锁定系统"
        '
        'cmdRegister
        '
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.Text = "注册..."
        '
        'cmdUpdateOnLine
        '
        Me.cmdUpdateOnLine.Name = "cmdUpdateOnLine"
        Me.cmdUpdateOnLine.Text = "在线升级"
        '
        'cmdUpdateModeSet
        '
        Me.cmdUpdateModeSet.Name = "cmdUpdateModeSet"
        Me.cmdUpdateModeSet.Text = "升级设置..."
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(800, 24)
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdSysMenu
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdWindowMenu
        Me.C1CommandLink2.SortOrder = 1
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdHelpMenu
        Me.C1CommandLink3.SortOrder = 2
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdOption
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdExit
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 6
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdSkinMenu
        Me.C1CommandLink18.SortOrder = 1
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdLanguageMenu
        Me.C1CommandLink19.SortOrder = 2
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Command = Me.cmdNvgSaveSet
        Me.C1CommandLink20.Delimiter = True
        Me.C1CommandLink20.SortOrder = 3
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.Command = Me.cmdReDownloadNvg
        Me.C1CommandLink21.SortOrder = 4
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdLockSystem
        Me.C1CommandLink22.Delimiter = True
        Me.C1CommandLink22.SortOrder = 5
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdNavigation
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdShowMenu
        Me.C1CommandLink7.SortOrder = 1
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdCascade
        Me.C1CommandLink8.Delimiter = True
        Me.C1CommandLink8.SortOrder = 2
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdTileHorizontal
        Me.C1CommandLink9.SortOrder = 3
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdTileVertical
        Me.C1CommandLink10.SortOrder = 4
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdCloseAll
        Me.C1CommandLink11.Delimiter = True
        Me.C1CommandLink11.SortOrder = 5
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdHelp
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdAbout
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 4
        '
        'C1CommandLink23
        '
        Me.C1CommandLink23.Command = Me.cmdRegister
        Me.C1CommandLink23.Delimiter = True
        Me.C1CommandLink23.SortOrder = 1
        '
        'C1CommandLink24
        '
        Me.C1CommandLink24.Command = Me.cmdUpdateOnLine
        Me.C1CommandLink24.SortOrder = 2
        '
        'C1CommandLink25
        '
        Me.C1CommandLink25.Command = Me.cmdUpdateModeSet
        Me.C1CommandLink25.SortOrder = 3
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink14, Me.C1CommandLink15, Me.C1CommandLink16, Me.C1CommandLink17})
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 24)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(800, 25)
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdNavigation
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdShowMenu
        Me.C1CommandLink15.SortOrder = 1
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdHelp
        Me.C1CommandLink16.Delimiter = True
        Me.C1CommandLink16.SortOrder = 2
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdExit
        Me.C1CommandLink17.SortOrder = 3
        '
        'MainMenu1
        '
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainMenu1.Location = New System.Drawing.Point(0, 49)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(220, 529)
        Me.MainMenu1.TabIndex = 2
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(220, 49)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 529)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.stbHelp, Me.stbUser, Me.stbAccount, Me.stbDate})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 578)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(800, 22)
        Me.StatusStrip1.TabIndex = 4
        '
        'stbState
        '
        Me.stbState.AutoSize = False
        Me.stbState.Name = "stbState"
        Me.stbState.Size = New System.Drawing.Size(160, 17)
        Me.stbState.Text = "就绪"
        Me.stbState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbHelp
        '
        Me.stbHelp.Name = "stbHelp"
        Me.stbHelp.Spring = True
        Me.stbHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbUser
        '
        Me.stbUser.Name = "stbUser"
        '
        'stbAccount
        '
        Me.stbAccount.Name = "stbAccount"
        '
        'stbDate
        '
        Me.stbDate.Name = "stbDate"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.C1MainMenu1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "仓库管理系统"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdSysMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdOption As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdWindowMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdNavigation As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShowMenu As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCascade As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTileHorizontal As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTileVertical As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCloseAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdHelpMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAbout As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSkinMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdLanguageMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdNvgSaveSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReDownloadNvg As C1.Win.C1Command.C1Command
    Friend WithEvents cmdLockSystem As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRegister As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUpdateOnLine As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUpdateModeSet As C1.Win.C1Command.C1Command
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink20 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink21 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink22 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink23 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink24 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink25 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents MainMenu1 As Easy.Win.MainMenu.MainMenu
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbHelp As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbUser As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbAccount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbDate As System.Windows.Forms.ToolStripStatusLabel
End Class
