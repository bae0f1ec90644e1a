''' <summary>
''' Designer of a stored-procedure report (t_r_main FReportStyle 1): the procedure that returns the
''' data (FSourceString), the output fields of its result (t_r_sql_query_field FQueryType 0) and,
''' in its own window, the column settings of the result (t_r_sp_colset). Opened by
''' ModReportData.LoadReport and saved by ModReportData.SaveReport.
''' </summary>
Public Class FrmReportStyle2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read in Load to choose the connection whose procedure names fill cmbSpList, so it has to be
    ''' set before the form is shown.
    ''' </summary>
    Public SystemID As Integer
    ''' <summary>
    ''' Key of the report throughout the form: lock and unlock, default FQueryID of new field rows,
    ''' grid retrieval, window title, clipboard copy and the ReportID handed to each child window.
    ''' </summary>
    Public ReportID As String
    Public ReportName As String
    ''' <summary>
    ''' When True the form takes no lock and releases none, the field grid cannot be edited, and
    ''' Edited can never become True.
    ''' </summary>
    Public DataLocked As Boolean
    ''' <summary>
    ''' Backing field of Edited; change it only through the property so the save commands and title
    ''' stay in step.
    ''' </summary>
    Private m_Edited As Boolean

    ''' <summary>Windows made when first opened; SaveReport writes their grids.</summary>
    Public frmRelReportsMgr As frmRelationReportsMgr
    ''' <summary>
    ''' Created on first use and then reused, so rows typed in it survive closing that window.
    ''' </summary>
    Public frmCommandMgr As frmReportCommandMgr
    ''' <summary>
    ''' Stays Nothing until the column-set command is first used; Closed disposes it if it exists.
    ''' </summary>
    Public DataColumnSet As FrmReportSPColSet

    ''' <summary>
    ''' Text changes here mark the report edited (see cmbSpList_ValueChanged).
    ''' </summary>
    Public WithEvents cmbSpList As Easy.Win.Input.EasyComboBox
    Friend WithEvents GridField As Easy.Win.EasyGrid
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents cmdDesignMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdColSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRelReportsMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCommandMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCopyID As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command

    Public Sub New()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1CommandHolder1.Owner = Me
        Me.cmdDesignMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdDesignMenu.Name = "cmdDesignMenu"
        Me.cmdDesignMenu.Text = "设计(&D)"
        Me.C1CommandHolder1.Commands.Add(Me.cmdDesignMenu)
        Me.cmdColSet = ModReportData.NewCommand(C1CommandHolder1, "cmdColSet", "列集设置(&S)...", Nothing)
        Me.cmdRelReportsMgr = ModReportData.NewCommand(C1CommandHolder1, "cmdRelReportsMgr", "关联报表(&L)...", Nothing)
        Me.cmdCommandMgr = ModReportData.NewCommand(C1CommandHolder1, "cmdCommandMgr", "附加命令(&M)...", Nothing)
        Me.cmdCopyID = ModReportData.NewCommand(C1CommandHolder1, "cmdCopyID", "复制报表代码(&C)", Nothing)
        Me.cmdCopyID.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmdSave = ModReportData.NewCommand(C1CommandHolder1, "cmdSave", "保存", Nothing)
        ' Stays disabled until a change sets Edited to True.
        Me.cmdSave.Enabled = False
        Me.cmdClose = ModReportData.NewCommand(C1CommandHolder1, "cmdClose", "关闭", Nothing)
        Me.cmdExport = ModReportData.NewCommand(C1CommandHolder1, "cmdExport", "导出", Nothing)
        Me.cmdDesignMenu.CommandLinks.AddRange(ModReportData.Links(cmdColSet, cmdRelReportsMgr, cmdCommandMgr, cmdCopyID))
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(Me.cmdDesignMenu))
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(ModReportData.Links(cmdSave, cmdClose, cmdExport))
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        ' Hidden at first; Load shows the toolbar only when the form is not an MDI child.
        Me.C1CommandDock1.Visible = False

        Dim TopPanel As New System.Windows.Forms.Panel
        TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        TopPanel.Height = 34
        Dim Label1 As New System.Windows.Forms.Label
        Label1.Text = "存储过程："
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(6, 10)
        Me.cmbSpList = New Easy.Win.Input.EasyComboBox
        Me.cmbSpList.Name = "cmbSpList"
        Me.cmbSpList.Location = New System.Drawing.Point(80, 6)
        Me.cmbSpList.Size = New System.Drawing.Size(300, 21)
        ' Both text and value come from the name column, so the combo's text and value are the
        ' procedure name.
        Me.cmbSpList.TextField = "name"
        Me.cmbSpList.ValueField = "name"
        TopPanel.Controls.Add(Label1)
        TopPanel.Controls.Add(Me.cmbSpList)

        Me.GridField = New Easy.Win.EasyGrid
        Me.GridField.Name = "GridField"
        ModReportData.BuildFieldGrid(Me.GridField, 0)
        ' The buttons are not WithEvents fields, so their handlers are wired here by AddressOf
        ' instead of Handles.
        Dim FieldPanel As System.Windows.Forms.Panel = ModReportData.GridWithButtons(Me.GridField, _
            ModReportData.NewButton("btnFieldAdd", "添加字段", AddressOf btnFieldAdd_Click), _
            ModReportData.NewButton("btnFieldInsert", "插入字段", AddressOf btnFieldInsert_Click), _
            ModReportData.NewButton("btnFieldDel", "删除字段", AddressOf btnFieldDel_Click))
        FieldPanel.Dock = System.Windows.Forms.DockStyle.Fill

        ' The fill panel is added first and the menu last: WinForms docks from the end of the
        ' collection backwards, so the menu takes the top edge, then the toolbar dock, then the
        ' procedure panel, and the field grid fills the rest. Reordering these calls changes the
        ' layout.
        Me.Controls.Add(FieldPanel)
        Me.Controls.Add(TopPanel)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.ClientSize = New System.Drawing.Size(900, 520)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报表"
    End Sub

    Public Property Edited() As Boolean
        Get
            Return m_Edited
        End Get
        Set(ByVal Value As Boolean)
            ' Every attempt to mark a locked report edited shows this message, and the flag still
            ' ends up False.
            If DataLocked AndAlso Value Then MsgBox("当前数据被其它用户锁定，此时所做的修改无法保存，请关闭后重试！", MsgBoxStyle.Information, "提示")
            ' Example: DataLocked True and Value True gives True And False = False; with
            ' DataLocked False the flag simply follows Value.
            m_Edited = Value And Not DataLocked
            ' As an MDI child the main window's save command mirrors this form's state; the form's
            ' own cmdSave is updated in every case.
            If Me.MdiParent IsNot Nothing Then ModMain.MainWin.cmdSave.Enabled = m_Edited
            Me.cmdSave.Enabled = m_Edited
            ' For ReportID "R01" and ReportName "Sales" the title is "报表-R01-Sales*" when edited,
            ' "报表-R01-Sales(只读)" when locked and unedited, and "报表-R01-Sales" otherwise.
            Me.Text = "报表-" & ReportID & "-" & ReportName & IIf(m_Edited, "*", IIf(DataLocked, "(只读)", ""))
        End Set
    End Property

    Private Sub FrmReportStyle2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A standalone window needs its own save and close buttons; inside the MDI main window
        ' these three are hidden.
        Me.cmdSave.Visible = Me.MdiParent Is Nothing
        Me.cmdClose.Visible = Me.MdiParent Is Nothing
        Me.C1CommandDock1.Visible = Me.MdiParent Is Nothing
        ' The lock is taken only when the data is not already locked, matching the release in
        ' FrmReportStyle2_Closed.
        If Not DataLocked Then ModMain.EasyUser.LockData("t_r_main", ReportID, Nothing)
        ' The title is set directly rather than through Edited, so loading neither shows the lock
        ' message nor marks the report edited.
        Me.Text = "报表-" & ReportID & "-" & ReportName & IIf(DataLocked, "(只读)", "")
        ModMain.SetMenu(True)
        ' The procedures of the report's database: the main one, or the system it comes from.
        Me.cmbSpList.Connection = ModReportData.SystemConnection(SystemID)
        ' sysobjects rows with xtype 'P' are the SQL Server stored procedures, listed
        ' alphabetically.
        Me.cmbSpList.SourceString = "Select name from sysobjects Where xtype='P' Order by name"
        ' Field definitions come from the main connection, not the system connection used for the
        ' procedure list.
        Me.GridField.Connection = ModMain.Cnn
        ' Set before Retrieve so every row added afterwards already belongs to this report.
        Me.GridField.Cols("FQueryID").DefaultValue = ReportID
        Me.GridField.Retrieve(ReportID)
        Me.GridField.AllowEditing = Not DataLocked
    End Sub

    Private Sub FrmReportStyle2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Commits a cell still being edited before Edited is checked.
        Me.GridField.FinishEditing()
        If Not Edited Then Exit Sub
        ' Yes saves and keeps the window open if saving fails; No closes without saving; Cancel
        ' keeps the window open.
        Select Case MsgBox("是否保存当前报表？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "提示")
            Case MsgBoxResult.Yes
                If Not Save() Then e.Cancel = True
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub

    Private Sub FrmReportStyle2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Released only under the same condition that took the lock in Load.
        If Not DataLocked Then ModMain.EasyUser.UnLockData("t_r_main", ReportID)
        ' The column-set window is only hidden between showings, so it is disposed here with its
        ' parent.
        If DataColumnSet IsNot Nothing Then DataColumnSet.Dispose()
    End Sub

    ''' <summary>Saves in one transaction; False (with a message) when it fails.</summary>
    Public Function Save() As Boolean
        ' The status text is restored at the end whatever the outcome, because the Catch handles
        ' the error instead of rethrowing it.
        ModMain.MainWin.stbState.Text = "正在保存报表..."
        ' Everything SaveReport writes commits or rolls back as one unit.
        ModMain.Cnn.BeginTrans()
        Try
            ModReportData.SaveReport(Me, ModMain.Cnn)
            ModMain.Cnn.CommitTrans()
            ' Save keeps its default False unless this line runs after a successful commit.
            Save = True
        Catch ex As Exception
            ModMain.Cnn.RollbackTrans()
            MsgBox("保存报表出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        ModMain.MainWin.stbState.Text = "就绪"
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        Save()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        ModData.Export(Me)
    End Sub

    Private Sub cmdCopyID_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopyID.Click
        System.Windows.Forms.Clipboard.SetDataObject(ReportID)
        MsgBox("已将报表代码复制到系统剪贴板！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub cmdColSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdColSet.Click
        ' Built once and then reshown, so its grid keeps unsaved rows between openings until the
        ' report is saved.
        If DataColumnSet Is Nothing Then
            DataColumnSet = New FrmReportSPColSet
            DataColumnSet.ReportID = ReportID
            ' Gives the child a way to mark this report edited when its grid changes.
            DataColumnSet.pForm = Me
        End If
        DataColumnSet.ShowDialog()
    End Sub

    Private Sub cmdRelReportsMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRelReportsMgr.Click
        If frmRelReportsMgr Is Nothing Then
            frmRelReportsMgr = New frmRelationReportsMgr
            frmRelReportsMgr.ReportID = ReportID
            frmRelReportsMgr.pForm = Me
        End If
        frmRelReportsMgr.ShowDialog()
    End Sub

    Private Sub cmdCommandMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCommandMgr.Click
        If frmCommandMgr Is Nothing Then
            frmCommandMgr = New frmReportCommandMgr
            frmCommandMgr.ReportID = ReportID
            frmCommandMgr.pForm = Me
        End If
        frmCommandMgr.ShowDialog()
    End Sub

    ''' <summary>
    ''' Handles TextChanged despite its name; changes made while the form is not visible do not
    ''' count as edits.
    ''' </summary>
    Private Sub cmbSpList_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSpList.TextChanged
        If Me.Visible Then Edited = True
    End Sub

    Private Sub GridField_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles GridField.ItemChanged
        Edited = True
    End Sub

    Private Sub btnFieldAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Adding or inserting a row does not set Edited by itself; a later cell change or a delete
        ' does.
        GridField.Rows.Insert()
    End Sub

    Private Sub btnFieldInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Inserts at the current row, GridField.Row.
        GridField.Rows.Insert(GridField.Row)
    End Sub

    Private Sub btnFieldDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Does nothing on an empty grid; Edited is set here because a deletion does not raise
        ' ItemChanged.
        If GridField.Rows.Count > 0 Then
            GridField.Rows.Delete()
            Edited = True
        End If
    End Sub

End Class

''' <summary>
''' Column settings of a stored-procedure report's result (t_r_sp_colset): caption, visibility,
''' protection and viewers of each result column. Kept by FrmReportStyle2.DataColumnSet until the
''' report is saved.
''' </summary>
Public Class FrmReportSPColSet
    Inherits System.Windows.Forms.Form

    Public WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Public ReportID As String
    ''' <summary>
    ''' Late-bound: any object with a writable Edited property works, and FrmReportStyle2 assigns
    ''' itself here.
    ''' </summary>
    Public pForm As Object
    ''' <summary>
    ''' Keeps a reshown window from retrieving again, which would discard rows not yet saved.
    ''' </summary>
    Private Loaded As Boolean

    Public Sub New()
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.EasyGrid1.Name = "EasyGrid1"
        ' Rows come back ordered by FIndex, the column order of the procedure result.
        ModReportData.SetupGrid(Me.EasyGrid1, "t_r_sp_colset", "Select * from t_r_sp_colset Where FReportID='@' Order by FIndex")
        ModReportData.AddCol(Me.EasyGrid1, "FReportID", "报表代码", , 60, True, False)
        ModReportData.AddCol(Me.EasyGrid1, "FIndex", "顺序", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True, False)
        ModReportData.AddCol(Me.EasyGrid1, "FFieldName", "字段", , 120)
        ModReportData.AddCol(Me.EasyGrid1, "FText", "标题", , 120)
        ' New column settings start visible.
        ModReportData.AddCol(Me.EasyGrid1, "FVisible", "显示", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 40).DefaultValue = "1"
        ModReportData.AddCol(Me.EasyGrid1, "FProtect", "保护", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 40)
        ModReportData.AddCol(Me.EasyGrid1, "FVisibleExpress", "显示条件", , 120)
        ModReportData.AddCol(Me.EasyGrid1, "FViewableUsers", "可见用户", , 120)
        Me.Controls.Add(ModReportData.GridWithButtons(Me.EasyGrid1, _
            ModReportData.NewButton("btnAdd", "添加", AddressOf btnAdd_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click)))
        ' The button panel is the only control added, so index 0 is that panel.
        Me.Controls(0).Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(700, 360)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "列集设置"
    End Sub

    Private Sub FrmReportSPColSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set before the Loaded check so the default follows ReportID on every load.
        Me.EasyGrid1.Cols("FReportID").DefaultValue = ReportID
        If Loaded Then Exit Sub
        Me.EasyGrid1.Connection = ModMain.Cnn
        Me.EasyGrid1.Retrieve(ReportID)
        Loaded = True
    End Sub

    Private Sub EasyGrid1_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles EasyGrid1.ItemChanged
        ' Each cell change marks the parent report edited so it will be saved with it.
        If pForm IsNot Nothing Then pForm.Edited = True
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EasyGrid1.Rows.Insert()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count > 0 Then
            Me.EasyGrid1.Rows.Delete()
            ' A deletion is not an item change, so the parent is marked edited here.
            If pForm IsNot Nothing Then pForm.Edited = True
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Commits a pending cell edit so the hidden grid holds it when the report is saved.
        Me.EasyGrid1.FinishEditing()
        Me.Close()
    End Sub

End Class
