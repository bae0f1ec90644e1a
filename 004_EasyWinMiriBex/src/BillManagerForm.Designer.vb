Imports C1.Win.C1Command

Partial Public Class BillManagerForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1CommandHolder1 As C1CommandHolder
    Friend WithEvents C1MainMenu1 As C1MainMenu
    Friend WithEvents C1ToolBar1 As C1ToolBar
    Friend WithEvents DataWindow1 As BillDataWindow
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbHelp As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbClientName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbAccountName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbLoginUser As System.Windows.Forms.ToolStripStatusLabel

    Friend WithEvents cmdFileMenu As C1CommandMenu
    Friend WithEvents cmdEditMenu As C1CommandMenu
    Friend WithEvents cmdViewMenu As C1CommandMenu
    Friend WithEvents cmdHelpMenu As C1CommandMenu

    Friend WithEvents cmdNew As C1Command
    Friend WithEvents cmdNewCopy As C1Command
    Friend WithEvents cmdEdit As C1Command
    Friend WithEvents cmdSave As C1Command
    Friend WithEvents cmdCancel As C1Command
    Friend WithEvents cmdDelete As C1Command
    Friend WithEvents cmdPreview As C1Command
    Friend WithEvents cmdPrint As C1Command
    Friend WithEvents cmdUseFormatPrint As C1Command
    Friend WithEvents cmdExit As C1Command
    Friend WithEvents cmdDisable As C1Command
    Friend WithEvents cmdUnDisable As C1Command
    Friend WithEvents cmdCheck1 As C1Command
    Friend WithEvents cmdCheck2 As C1Command
    Friend WithEvents cmdCheck3 As C1Command
    Friend WithEvents cmdCheck4 As C1Command
    Friend WithEvents cmdUnCheck1 As C1Command
    Friend WithEvents cmdUnCheck2 As C1Command
    Friend WithEvents cmdUnCheck3 As C1Command
    Friend WithEvents cmdUnCheck4 As C1Command
    Friend WithEvents cmdAddRow As C1Command
    Friend WithEvents cmdInsertRow As C1Command
    Friend WithEvents cmdDeleteRow As C1Command
    Friend WithEvents cmdCopyRow As C1Command
    Friend WithEvents cmdPasteRow As C1Command
    Friend WithEvents cmdMoveRowUp As C1Command
    Friend WithEvents cmdMoveRowDown As C1Command
    Friend WithEvents cmdBatchEdit As C1Command
    Friend WithEvents cmdTop As C1Command
    Friend WithEvents cmdPrior As C1Command
    Friend WithEvents cmdNext As C1Command
    Friend WithEvents cmdEnd As C1Command
    Friend WithEvents cmdList As C1Command
    Friend WithEvents cmdRefresh As C1Command
    Friend WithEvents cmdHelp As C1Command
    Friend WithEvents cmdAbout As C1Command

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' A command of the holder, with its menu text, shortcut and (for the toolbar) image index.
    ''' </summary>
    Private Function NewCommand(ByVal Name As String, ByVal Text As String, Optional ByVal Shortcut As Shortcut = Shortcut.None) As C1Command
        Dim c As New C1Command
        c.Name = Name
        c.Text = Text
        If Shortcut <> Shortcut.None Then c.Shortcut = Shortcut
        C1CommandHolder1.Commands.Add(c)
        Return c
    End Function

    Private Function NewMenu(ByVal Name As String, ByVal Text As String, ByVal ParamArray Items() As Object) As C1CommandMenu
        Dim m As New C1CommandMenu
        m.Name = Name
        m.Text = Text
        C1CommandHolder1.Commands.Add(m)
        ' Nothing in the list starts a new group.
        Dim Delimiter As Boolean
        For Each Item As Object In Items
            If Item Is Nothing Then
                Delimiter = True
            Else
                Dim l As New C1CommandLink(CType(Item, C1Command))
                l.Delimiter = Delimiter
                m.CommandLinks.Add(l)
                Delimiter = False
            End If
        Next
        Return m
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1CommandHolder
        Me.C1MainMenu1 = New C1MainMenu
        Me.C1ToolBar1 = New C1ToolBar
        Me.DataWindow1 = New BillDataWindow
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbHelp = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbAccountName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbLoginUser = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()

        Me.cmdNew = NewCommand("cmdNew", "新增(&N)", Shortcut.CtrlN)
        Me.cmdNewCopy = NewCommand("cmdNewCopy", "复制新增")
        Me.cmdEdit = NewCommand("cmdEdit", "修改(&E)", Shortcut.CtrlE)
        Me.cmdSave = NewCommand("cmdSave", "保存(&S)", Shortcut.CtrlS)
        Me.cmdCancel = NewCommand("cmdCancel", "放弃(&Z)")
        Me.cmdDelete = NewCommand("cmdDelete", "删除(&D)")
        Me.cmdPreview = NewCommand("cmdPreview", "打印预览(&V)")
        Me.cmdPrint = NewCommand("cmdPrint", "打印(&P)", Shortcut.CtrlP)
        Me.cmdUseFormatPrint = NewCommand("cmdUseFormatPrint", "使用套打格式")
        Me.cmdExit = NewCommand("cmdExit", "退出(&X)")
        Me.cmdDisable = NewCommand("cmdDisable", "作废")
        Me.cmdUnDisable = NewCommand("cmdUnDisable", "恢复")
        Me.cmdCheck1 = NewCommand("cmdCheck1", "审核")
        Me.cmdCheck2 = NewCommand("cmdCheck2", "二级审核")
        Me.cmdCheck3 = NewCommand("cmdCheck3", "三级审核")
        Me.cmdCheck4 = NewCommand("cmdCheck4", "四级审核")
        Me.cmdUnCheck1 = NewCommand("cmdUnCheck1", "反审核")
        Me.cmdUnCheck2 = NewCommand("cmdUnCheck2", "反二级审核")
        Me.cmdUnCheck3 = NewCommand("cmdUnCheck3", "反三级审核")
        Me.cmdUnCheck4 = NewCommand("cmdUnCheck4", "反四级审核")
        Me.cmdAddRow = NewCommand("cmdAddRow", "增加行")
        Me.cmdInsertRow = NewCommand("cmdInsertRow", "插入行")
        Me.cmdDeleteRow = NewCommand("cmdDeleteRow", "删除行")
        Me.cmdCopyRow = NewCommand("cmdCopyRow", "复制行")
        Me.cmdPasteRow = NewCommand("cmdPasteRow", "粘贴行")
        Me.cmdMoveRowUp = NewCommand("cmdMoveRowUp", "上移行")
        Me.cmdMoveRowDown = NewCommand("cmdMoveRowDown", "下移行")
        Me.cmdBatchEdit = NewCommand("cmdBatchEdit", "批量修改...")
        Me.cmdTop = NewCommand("cmdTop", "第一张")
        Me.cmdPrior = NewCommand("cmdPrior", "上一张")
        Me.cmdNext = NewCommand("cmdNext", "下一张")
        Me.cmdEnd = NewCommand("cmdEnd", "最后一张")
        Me.cmdList = NewCommand("cmdList", "查询列表(&L)", Shortcut.F3)
        Me.cmdRefresh = NewCommand("cmdRefresh", "刷新(&R)", Shortcut.F5)
        Me.cmdHelp = NewCommand("cmdHelp", "帮助(&H)", Shortcut.F1)
        Me.cmdAbout = NewCommand("cmdAbout", "关于(&A)...")

        Me.cmdFileMenu = NewMenu("cmdFileMenu", "文件(&F)", cmdNew, cmdNewCopy, cmdEdit, cmdSave, cmdCancel, cmdDelete, Nothing, cmdPreview, cmdPrint, cmdUseFormatPrint, Nothing, cmdExit)
        Me.cmdEditMenu = NewMenu("cmdEditMenu", "编辑(&E)", cmdDisable, cmdUnDisable, Nothing, cmdCheck1, cmdUnCheck1, cmdCheck2, cmdUnCheck2, cmdCheck3, cmdUnCheck3, cmdCheck4, cmdUnCheck4, _
            Nothing, cmdAddRow, cmdInsertRow, cmdDeleteRow, cmdCopyRow, cmdPasteRow, cmdMoveRowUp, cmdMoveRowDown, cmdBatchEdit)
        Me.cmdViewMenu = NewMenu("cmdViewMenu", "查看(&V)", cmdTop, cmdPrior, cmdNext, cmdEnd, Nothing, cmdList, cmdRefresh)
        Me.cmdHelpMenu = NewMenu("cmdHelpMenu", "帮助(&H)", cmdHelp, cmdAbout)

        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1CommandLink() {New C1CommandLink(cmdFileMenu), New C1CommandLink(cmdEditMenu), New C1CommandLink(cmdViewMenu), New C1CommandLink(cmdHelpMenu)})
        Me.C1MainMenu1.Dock = DockStyle.Top
        Me.C1MainMenu1.Name = "C1MainMenu1"
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Dim Buttons() As C1Command = {cmdNew, cmdEdit, cmdSave, cmdCancel, cmdDelete, cmdCheck1, cmdUnCheck1, cmdPreview, cmdPrint, cmdTop, cmdPrior, cmdNext, cmdEnd, cmdList, cmdRefresh, cmdExit}
        For Each c As C1Command In Buttons
            Dim l As New C1CommandLink(c)
            l.ButtonLook = ButtonLookFlags.Text
            l.Delimiter = (c Is cmdCheck1 OrElse c Is cmdPreview OrElse c Is cmdTop OrElse c Is cmdList OrElse c Is cmdExit)
            Me.C1ToolBar1.CommandLinks.Add(l)
        Next
        Me.C1ToolBar1.Dock = DockStyle.Top
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Owner = Me
        '
        'DataWindow1
        '
        Me.DataWindow1.Dock = DockStyle.Fill
        Me.DataWindow1.Name = "DataWindow1"
        Me.DataWindow1.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.stbState.Name = "stbState"
        Me.stbState.Text = "就绪"
        Me.stbState.Spring = False
        Me.stbState.AutoSize = False
        Me.stbState.Width = 160
        Me.stbState.TextAlign = ContentAlignment.MiddleLeft
        Me.stbHelp.Name = "stbHelp"
        Me.stbHelp.Spring = True
        Me.stbHelp.TextAlign = ContentAlignment.MiddleLeft
        Me.stbClientName.Name = "stbClientName"
        Me.stbAccountName.Name = "stbAccountName"
        Me.stbLoginUser.Name = "stbLoginUser"
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {Me.stbState, Me.stbHelp, Me.stbClientName, Me.stbAccountName, Me.stbLoginUser})
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'BillManagerForm
        '
        Me.AutoScaleMode = AutoScaleMode.None
        Me.ClientSize = New Size(760, 520)
        Me.Controls.Add(Me.DataWindow1)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.C1MainMenu1
        Me.Name = "BillManagerForm"
        Me.StartPosition = FormStartPosition.CenterScreen
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
