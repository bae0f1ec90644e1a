Imports Easy.Win

''' <summary>
''' Layout of the query designer (kind "Q", FQueryType 1): a "查询定义" page with tables, joins
''' and fields, a "SQL语句" page with the generated SQL and a "参数" page with the query's
''' parameters (kept under FQueryType 11); the design menu and, outside the main window, a
''' save/close toolbar. Loading, saving and the commands the query's own files lack are here.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReportQuery
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Public QueryName As String
    Private m_Edited As Boolean

    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents cmdDesignMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdEditName As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCopyID As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImportSysQuery As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTestQuery As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCommandMgr As C1.Win.C1Command.C1Command
    Friend WithEvents CmbSrcTable As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmbTable As Easy.Win.Input.EasyComboBox

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.cmdDesignMenu = New C1.Win.C1Command.C1CommandMenu
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.GridTable = New Easy.Win.EasyGrid
        Me.GridRelation = New Easy.Win.EasyGrid
        Me.GridField = New Easy.Win.EasyGrid
        Me.GridParas = New Easy.Win.EasyGrid
        Me.txtSQL = New System.Windows.Forms.TextBox
        Me.CmbSrcTable = New Easy.Win.Input.EasyComboBox
        Me.cmbSrcTable_Para = New Easy.Win.Input.EasyComboBox
        Me.cmbTable = New Easy.Win.Input.EasyComboBox
        Me.SuspendLayout()

        Me.C1CommandHolder1.Owner = Me
        Me.cmdDesignMenu.Name = "cmdDesignMenu"
        Me.cmdDesignMenu.Text = "设计(&D)"
        Me.C1CommandHolder1.Commands.Add(Me.cmdDesignMenu)
        Me.cmdImportSysQuery = NewCommand(C1CommandHolder1, "cmdImportSysQuery", "引入系统查询定义(&I)...", AddressOf cmdImportSysQuery_Click)
        Me.cmdTestQuery = NewCommand(C1CommandHolder1, "cmdTestQuery", "校验查询定义(&T)", AddressOf cmdTestQuery_Click)
        Me.cmdCommandMgr = NewCommand(C1CommandHolder1, "cmdCommandMgr", "附加命令(&M)...", AddressOf cmdCommandMgr_Click)
        Me.cmdEditName = NewCommand(C1CommandHolder1, "cmdEditName", "修改查询描述(&N)...", AddressOf cmdEditName_Click)
        Me.cmdCopyID = NewCommand(C1CommandHolder1, "cmdCopyID", "复制查询代码(&C)", AddressOf cmdCopyID_Click)
        Me.cmdCopyID.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmdSave = NewCommand(C1CommandHolder1, "cmdSave", "保存", AddressOf cmdSave_Click)
        Me.cmdSave.Enabled = False
        Me.cmdSave.Visible = False
        Me.cmdClose = NewCommand(C1CommandHolder1, "cmdClose", "关闭", AddressOf cmdClose_Click)
        Me.cmdClose.Visible = False
        Me.cmdExport = NewCommand(C1CommandHolder1, "cmdExport", "导出", AddressOf cmdExport_Click)
        Me.cmdDesignMenu.CommandLinks.AddRange(Links(cmdImportSysQuery, cmdTestQuery, cmdCommandMgr, cmdEditName, cmdCopyID))
        Me.cmdDesignMenu.CommandLinks(2).Delimiter = True
        Me.cmdDesignMenu.CommandLinks(3).Delimiter = True
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(Me.cmdDesignMenu))
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandLinks.AddRange(Links(cmdSave, cmdClose, cmdExport))
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Visible = False

        ModReportData.BuildTableGrid(Me.GridTable, 1)
        ModReportData.BuildRelationGrid(Me.GridRelation, 1)
        ModReportData.BuildFieldGrid(Me.GridField, 1)
        ModReportData.BuildParaGrid(Me.GridParas, 11)
        Me.GridTable.Name = "GridTable"
        Me.GridRelation.Name = "GridRelation"
        Me.GridField.Name = "GridField"
        Me.GridParas.Name = "GridParas"
        Me.cmbTable.TextField = "FSQLTableName"
        Me.cmbTable.ValueField = "FSQLTableName"
        Me.CmbSrcTable.SourceString = FrmReportStyle1.SrcTableSource
        Me.CmbSrcTable.TextField = "FSQLTableName"
        Me.CmbSrcTable.ValueField = "FSQLTableName"
        Me.cmbSrcTable_Para.SourceString = FrmReportStyle1.SrcTableSource
        Me.cmbSrcTable_Para.TextField = "FSQLTableName"
        Me.cmbSrcTable_Para.ValueField = "FSQLTableName"

        Dim PageDefine As New System.Windows.Forms.TabPage("查询定义")
        Dim PageSQL As New System.Windows.Forms.TabPage("SQL语句")
        Dim PageParas As New System.Windows.Forms.TabPage("参数")
        Dim TopPanel As New System.Windows.Forms.Panel
        TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        TopPanel.Height = 190
        Dim TablePanel As System.Windows.Forms.Panel = GridWithButtons(Me.GridTable, _
            NewButton("btnTableAdd", "添加表", AddressOf btnTableAdd_Click), NewButton("btnTableDel", "删除表", AddressOf btnTableDel_Click))
        TablePanel.Dock = System.Windows.Forms.DockStyle.Left
        TablePanel.Width = 420
        Dim RelationPanel As System.Windows.Forms.Panel = GridWithButtons(Me.GridRelation, _
            NewButton("btnRelationAdd", "添加关系", AddressOf btnRelationAdd_Click), NewButton("btnRelationDel", "删除关系", AddressOf btnRelationDel_Click))
        RelationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        TopPanel.Controls.Add(RelationPanel)
        TopPanel.Controls.Add(TablePanel)
        Dim FieldPanel As System.Windows.Forms.Panel = GridWithButtons(Me.GridField, _
            NewButton("btnFieldAdd", "添加字段", AddressOf btnFieldAdd_Click), NewButton("btnFieldInsert", "插入字段", AddressOf btnFieldInsert_Click), _
            NewButton("btnFieldDel", "删除字段", AddressOf btnFieldDel_Click))
        FieldPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Dim Splitter1 As New System.Windows.Forms.Splitter
        Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        PageDefine.Controls.Add(FieldPanel)
        PageDefine.Controls.Add(Splitter1)
        PageDefine.Controls.Add(TopPanel)
        Me.txtSQL.Multiline = True
        Me.txtSQL.ReadOnly = True
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQL.Name = "txtSQL"
        PageSQL.Controls.Add(Me.txtSQL)
        Dim ParaPanel As System.Windows.Forms.Panel = GridWithButtons(Me.GridParas, _
            NewButton("btnAddPara", "添加参数", AddressOf btnAddPara_Click), NewButton("btnInsertPara", "插入参数", AddressOf btnInsertPara_Click), _
            NewButton("btnRemovePara", "删除参数", AddressOf btnRemovePara_Click))
        ParaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        PageParas.Controls.Add(ParaPanel)
        Me.TabControl1.TabPages.AddRange(New System.Windows.Forms.TabPage() {PageDefine, PageSQL, PageParas})
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"

        Me.ClientSize = New System.Drawing.Size(960, 600)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Name = "frmReportQuery"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查询"

        ' Handlers of the query's own files
        AddHandler Me.Activated, AddressOf frmReportQuery_Activated
        AddHandler Me.Deactivate, AddressOf frmReportQuery_Deactivate
        AddHandler Me.Closing, AddressOf frmReportQuery_Closing
        AddHandler Me.Closed, AddressOf frmReportQuery_Closed
        AddHandler Me.Disposed, AddressOf frmReportQuery_Disposed
        AddHandler Me.GridField.ItemChanged, AddressOf GridField_ItemChanged
        AddHandler Me.GridField.ChangeEdit, AddressOf GridField_ChangeEdit
        AddHandler Me.GridRelation.ItemChanged, AddressOf GridRelation_ItemChanged
        AddHandler Me.CmbSrcTable.KeyUp, AddressOf CmbSrcTable_KeyUp
        AddHandler Me.TabControl1.SelectedIndexChanged, AddressOf TabControl1_SelectedIndexChanged
        AddHandler Me.GridParas.BeforeEdit, AddressOf GridParas_BeforeEdit
        AddHandler Me.GridParas.CellButtonClick, AddressOf GridParas_CellButtonClick
        AddHandler Me.GridParas.ChangeEdit, AddressOf GridParas_ChangeEdit
        AddHandler Me.GridParas.ItemChanged, AddressOf GridParas_ItemChanged
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public Property Edited() As Boolean
        Get
            Return m_Edited
        End Get
        Set(ByVal Value As Boolean)
            If DataLocked AndAlso Value Then MsgBox("当前数据被其它用户锁定，此时所做的修改无法保存，请关闭后重试！", MsgBoxStyle.Information, "提示")
            m_Edited = Value And Not DataLocked
            If Me.MdiParent IsNot Nothing Then ModMain.MainWin.cmdSave.Enabled = m_Edited
            Me.cmdSave.Enabled = m_Edited
            Me.Text = "查询-" & QueryID & "-" & QueryName & IIf(m_Edited, "*", IIf(DataLocked, "(只读)", ""))
        End Set
    End Property

    Private Sub frmReportQuery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.MdiParent Is Nothing Then
            Me.cmdSave.Visible = True
            Me.cmdClose.Visible = True
            Me.C1CommandDock1.Visible = True
        End If
        QueryName = Win.EasyFC.IsNull(Cnn.GetSingleValue("Select FQueryName from t_r_sql_query Where FQueryType=1 And FQueryID='" & Win.EasyFC.SQLEncode(QueryID) & "'"), "", "", False)
        If Not DataLocked Then EasyUser.LockData("t_r_sql_query", "1-" & QueryID, Nothing)
        Me.Text = "查询-" & QueryID & "-" & QueryName & IIf(DataLocked, "(只读)", "")
        SetMenu(True)
        For Each Grid As Easy.Win.EasyGrid In New Easy.Win.EasyGrid() {GridTable, GridRelation, GridField, GridParas}
            Grid.Connection = Cnn
            Grid.Cols("FQueryID").DefaultValue = QueryID
            Grid.Retrieve(QueryID)
            Grid.AllowEditing = Not DataLocked
        Next
        Me.cmbTable.Connection = Cnn
        Me.cmbTable.Fill(GetSysTables(0))
        Me.GridTable.Cols("FTableName").Editor = Me.cmbTable
        Me.CmbSrcTable.Connection = Cnn
        Me.GridField.Cols("FSrcTable").Editor = Me.CmbSrcTable
        Me.cmbSrcTable_Para.Connection = Cnn
        Me.GridParas.Cols("FSrcTable").Editor = Me.cmbSrcTable_Para
        Me.cmdExport.Visible = Me.MdiParent Is Nothing
    End Sub

    ''' <summary>Saves in one transaction; False (with a message) when it fails.</summary>
    Public Function Save() As Boolean
        MainWin.stbState.Text = "正在保存查询..."
        Cnn.BeginTrans()
        Try
            ModReportData.SaveQuery(Me, Cnn)
            Cnn.CommitTrans()
            Save = True
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("保存查询出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        MainWin.stbState.Text = "就绪"
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Save()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.Close()
    End Sub

    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ModData.Export(Me)
    End Sub

    Private Sub GridTable_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles GridTable.ItemChanged
        Edited = True
        SQLDefineEdited = True
    End Sub

    Private Sub btnTableAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        GridTable.Rows.Insert()
    End Sub

    Private Sub btnTableDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If GridTable.Rows.Count > 0 Then
            GridTable.Rows.Delete()
            Edited = True
            SQLDefineEdited = True
        End If
    End Sub

    Private Sub btnRelationAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        GridRelation.Rows.Insert()
    End Sub

    Private Sub btnRelationDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If GridRelation.Rows.Count > 0 Then
            GridRelation.Rows.Delete()
            Edited = True
            SQLDefineEdited = True
        End If
    End Sub

    Private Sub btnFieldAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        GridField.Rows.Insert()
    End Sub

    Private Sub btnFieldInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        GridField.Rows.Insert(GridField.Row)
    End Sub

    Private Sub btnFieldDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If GridField.Rows.Count > 0 Then
            GridField.Rows.Delete()
            Edited = True
            SQLDefineEdited = True
        End If
    End Sub

End Class
