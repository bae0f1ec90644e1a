<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.mnuFile = New C1.Win.C1Command.C1CommandMenu
        Me.mnuWindow = New C1.Win.C1Command.C1CommandMenu
        Me.mnuHelp = New C1.Win.C1Command.C1CommandMenu
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.cmdSaveAs = New C1.Win.C1Command.C1Command
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.cmdSaveAll = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.cmdCloseAll = New C1.Win.C1Command.C1Command
        Me.cmdImport = New C1.Win.C1Command.C1Command
        Me.cmdExportAll = New C1.Win.C1Command.C1Command
        Me.cmdExit = New C1.Win.C1Command.C1Command
        Me.cmdShowRoot = New C1.Win.C1Command.C1Command
        Me.cmdCascade = New C1.Win.C1Command.C1Command
        Me.cmdTileHorizontal = New C1.Win.C1Command.C1Command
        Me.cmdAbout = New C1.Win.C1Command.C1Command
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.stbState = New System.Windows.Forms.StatusBarPanel
        Me.stbUser = New System.Windows.Forms.StatusBarPanel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stbState, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stbUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.mnuFile)
        Me.C1CommandHolder1.Commands.Add(Me.mnuWindow)
        Me.C1CommandHolder1.Commands.Add(Me.mnuHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAs)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCloseAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExportAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowRoot)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCascade)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTileHorizontal)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAbout)
        Me.C1CommandHolder1.Owner = Me
        '
        'mnuFile
        '
        Me.mnuFile.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.cmdSave), New C1.Win.C1Command.C1CommandLink(Me.cmdSaveAs), New C1.Win.C1Command.C1CommandLink(Me.cmdSaveAll), New C1.Win.C1Command.C1CommandLink(Me.cmdExport), New C1.Win.C1Command.C1CommandLink(Me.cmdClose), New C1.Win.C1Command.C1CommandLink(Me.cmdCloseAll), New C1.Win.C1Command.C1CommandLink(Me.cmdImport), New C1.Win.C1Command.C1CommandLink(Me.cmdExportAll), New C1.Win.C1Command.C1CommandLink(Me.cmdExit)})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "文件(&F)"
        '
        'mnuWindow
        '
        Me.mnuWindow.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.cmdShowRoot), New C1.Win.C1Command.C1CommandLink(Me.cmdCascade), New C1.Win.C1Command.C1CommandLink(Me.cmdTileHorizontal)})
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Text = "窗口(&W)"
        '
        'mnuHelp
        '
        Me.mnuHelp.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.cmdAbout)})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "帮助(&H)"
        '
        'commands
        '
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "保存(&S)"
        Me.cmdSave.Enabled = False
        Me.cmdSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Text = "另存为(&A)..."
        Me.cmdSaveAs.Enabled = False
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "导出(&E)..."
        Me.cmdExport.Enabled = False
        Me.cmdSaveAll.Name = "cmdSaveAll"
        Me.cmdSaveAll.Text = "全部保存(&L)"
        Me.cmdSaveAll.Enabled = False
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭(&C)"
        Me.cmdClose.Enabled = False
        Me.cmdCloseAll.Name = "cmdCloseAll"
        Me.cmdCloseAll.Text = "全部关闭"
        Me.cmdCloseAll.Enabled = False
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Text = "导入(&I)..."
        Me.cmdExportAll.Name = "cmdExportAll"
        Me.cmdExportAll.Text = "全部导出..."
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Text = "退出(&X)"
        Me.cmdShowRoot.Name = "cmdShowRoot"
        Me.cmdShowRoot.Text = "设计对象(&R)"
        Me.cmdCascade.Name = "cmdCascade"
        Me.cmdCascade.Text = "层叠(&C)"
        Me.cmdTileHorizontal.Name = "cmdTileHorizontal"
        Me.cmdTileHorizontal.Text = "水平平铺(&H)"
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Text = "关于(&A)..."
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.mnuFile), New C1.Win.C1Command.C1CommandLink(Me.mnuWindow), New C1.Win.C1Command.C1CommandLink(Me.mnuHelp)})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Name = "C1MainMenu1"
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.cmdSave), New C1.Win.C1Command.C1CommandLink(Me.cmdSaveAs), New C1.Win.C1Command.C1CommandLink(Me.cmdExport), New C1.Win.C1Command.C1CommandLink(Me.cmdSaveAll), New C1.Win.C1Command.C1CommandLink(Me.cmdClose), New C1.Win.C1Command.C1CommandLink(Me.cmdShowRoot)})
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        '
        'StatusBar1
        '
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.stbState, Me.stbUser})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(1016, 22)
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        '
        'stbState
        '
        Me.stbState.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.stbState.Name = "stbState"
        Me.stbState.Text = "就绪"
        '
        'stbUser
        '
        Me.stbUser.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.stbUser.Name = "stbUser"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 700)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.Text = "开发平台"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stbState, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stbUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents mnuFile As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mnuWindow As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mnuHelp As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSaveAs As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSaveAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCloseAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImport As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExportAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShowRoot As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCascade As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTileHorizontal As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAbout As C1.Win.C1Command.C1Command
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents stbState As System.Windows.Forms.StatusBarPanel
    Friend WithEvents stbUser As System.Windows.Forms.StatusBarPanel
End Class
