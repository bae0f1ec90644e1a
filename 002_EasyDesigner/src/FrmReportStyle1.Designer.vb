Imports Easy.Win

''' <summary>
''' Layout of the SQL-style report designer: a "查询定义" page with the tables, joins and fields
''' of the report, a "SQL语句" page with the SQL text and a "参数" page with its parameters; the
''' design menu and, outside the main window, a save/close toolbar.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmReportStyle1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents cmdDesignMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdImportParas As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExportParas As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRelReportsMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCommandMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImportSysQuery As C1.Win.C1Command.C1Command

    ''' <summary>The related-reports and command windows, made when first opened; SaveReport writes them.</summary>
    Public frmRelReportsMgr As frmRelationReportsMgr
    Public frmCommandMgr As frmReportCommandMgr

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
        Me.cmbTable = New Easy.Win.Input.EasyComboBox
        Me.cmbRelField = New Easy.Win.Input.EasyComboBox
        Me.cmbField = New Easy.Win.Input.EasyComboBox
        Me.CmbSrcTable = New Easy.Win.Input.EasyComboBox
        Me.cmbSrcTable_Para = New Easy.Win.Input.EasyComboBox
        Me.SuspendLayout()

        ' Commands
        Me.C1CommandHolder1.Owner = Me
        Me.cmdDesignMenu.Name = "cmdDesignMenu"
        Me.cmdDesignMenu.Text = "设计(&D)"
        Me.C1CommandHolder1.Commands.Add(Me.cmdDesignMenu)
        Me.cmdImportSysQuery = NewCommand(C1CommandHolder1, "cmdImportSysQuery", "引入系统查询定义(&I)...", AddressOf cmdImportSysQuery_Click)
        Me.cmdAutoBuildSQL = NewCommand(C1CommandHolder1, "cmdAutoBuildSQL", "自动生成SQL语句(&A)", AddressOf cmdAutoBuildSQL_Click)
        Me.cmdReBuildSQL = NewCommand(C1CommandHolder1, "cmdReBuildSQL", "重新生成SQL语句(&R)", AddressOf cmdReBuildSQL_Click)
        Me.cmdImportParas = NewCommand(C1CommandHolder1, "cmdImportParas", "导入参数(&P)...", AddressOf cmdImportParas_Click)
        Me.cmdExportParas = NewCommand(C1CommandHolder1, "cmdExportParas", "导出参数(&E)...", AddressOf cmdExportParas_Click)
        Me.cmdRelReportsMgr = NewCommand(C1CommandHolder1, "cmdRelReportsMgr", "关联报表(&L)...", AddressOf cmdRelReportsMgr_Click)
        Me.cmdCommandMgr = NewCommand(C1CommandHolder1, "cmdCommandMgr", "附加命令(&M)...", AddressOf cmdCommandMgr_Click)
        Me.cmdCopyID = NewCommand(C1CommandHolder1, "cmdCopyID", "复制报表代码(&C)", Nothing)
        Me.cmdCopyID.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmdSave = NewCommand(C1CommandHolder1, "cmdSave", "保存", AddressOf cmdSave_Click)
        Me.cmdSave.Enabled = False
        Me.cmdSave.Visible = False
        Me.cmdClose = NewCommand(C1CommandHolder1, "cmdClose", "关闭", AddressOf cmdClose_Click)
        Me.cmdClose.Visible = False
        Me.cmdExport = NewCommand(C1CommandHolder1, "cmdExport", "导出", AddressOf cmdExport_Click)
        Me.cmdDesignMenu.CommandLinks.AddRange(Links(cmdImportSysQuery, cmdAutoBuildSQL, cmdReBuildSQL, cmdImportParas, cmdExportParas, cmdRelReportsMgr, cmdCommandMgr, cmdCopyID))
        Me.cmdDesignMenu.CommandLinks(1).Delimiter = True
        Me.cmdDesignMenu.CommandLinks(3).Delimiter = True
        Me.cmdDesignMenu.CommandLinks(5).Delimiter = True
        Me.cmdDesignMenu.CommandLinks(7).Delimiter = True

        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(Me.cmdDesignMenu))
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandLinks.AddRange(Links(cmdSave, cmdClose, cmdExport))
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Visible = False

        ' Grids and their editors
        ModReportData.BuildTableGrid(Me.GridTable, 0)
        ModReportData.BuildRelationGrid(Me.GridRelation, 0)
        ModReportData.BuildFieldGrid(Me.GridField, 0)
        ModReportData.BuildParaGrid(Me.GridParas, 0)
        Me.GridTable.Name = "GridTable"
        Me.GridRelation.Name = "GridRelation"
        Me.GridField.Name = "GridField"
        Me.GridParas.Name = "GridParas"
        Me.cmbTable.Name = "cmbTable"
        Me.cmbTable.TextField = "FSQLTableName"
        Me.cmbTable.ValueField = "FSQLTableName"
        Me.cmbRelField.Name = "cmbRelField"
        Me.cmbRelField.TextField = "FSQLColumnName"
        Me.cmbRelField.ValueField = "FSQLColumnName"
        Me.cmbField.Name = "cmbField"
        Me.cmbField.TextField = "FSQLColumnName"
        Me.cmbField.ValueField = "FSQLColumnName"
        Me.CmbSrcTable.Name = "CmbSrcTable"
        Me.CmbSrcTable.SourceString = SrcTableSource
        Me.CmbSrcTable.TextField = "FSQLTableName"
        Me.CmbSrcTable.ValueField = "FSQLTableName"
        Me.cmbSrcTable_Para.Name = "cmbSrcTable_Para"
        Me.cmbSrcTable_Para.SourceString = SrcTableSource
        Me.cmbSrcTable_Para.TextField = "FSQLTableName"
        Me.cmbSrcTable_Para.ValueField = "FSQLTableName"

        ' Pages
        Dim PageDefine As New System.Windows.Forms.TabPage("查询定义")
        Dim PageSQL As New System.Windows.Forms.TabPage("SQL语句")
        Dim PageParas As New System.Windows.Forms.TabPage("参数")
        Dim TopPanel As New System.Windows.Forms.Panel
        TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        TopPanel.Height = 190
        Dim TablePanel As System.Windows.Forms.Panel = GridWithButtons(Me.GridTable, _
            NewButton("btnTableAdd", "添加表", AddressOf btnTableAdd_Click), NewButton("btnTableInsert", "插入表", AddressOf btnTableInsert_Click), _
            NewButton("btnTableDel", "删除表", AddressOf btnTableDel_Click))
        TablePanel.Dock = System.Windows.Forms.DockStyle.Left
        TablePanel.Width = 420
        Dim RelationPanel As System.Windows.Forms.Panel = GridWithButtons(Me.GridRelation, _
            NewButton("btnRelationAdd", "添加关系", AddressOf btnRelationAdd_Click), NewButton("btnRelationInsert", "插入关系", AddressOf btnRelationInsert_Click), _
            NewButton("btnRelationDel", "删除关系", AddressOf btnRelationDel_Click))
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
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQL.Name = "txtSQL"
        PageSQL.Controls.Add(Me.txtSQL)
        Dim ParaPanel As System.Windows.Forms.Panel = GridWithButtons(Me.GridParas, _
            NewButton("btnParaAdd", "添加参数", AddressOf btnParaAdd_Click), NewButton("btnParaInsert", "插入参数", AddressOf btnParaInsert_Click), _
            NewButton("btnParaDel", "删除参数", AddressOf btnParaDel_Click))
        ParaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        PageParas.Controls.Add(ParaPanel)
        Me.TabControl1.TabPages.AddRange(New System.Windows.Forms.TabPage() {PageDefine, PageSQL, PageParas})
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"

        ' Form
        Me.ClientSize = New System.Drawing.Size(960, 600)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Name = "FrmReportStyle1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报表"

        ' Handlers of the report's own files
        AddHandler Me.Load, AddressOf FrmReportStyle1_Load
        AddHandler Me.Closing, AddressOf FrmReportStyle1_Closing
        AddHandler Me.FormClosed, AddressOf FrmReportStyle1_FormClosed
        AddHandler Me.GridTable.ItemChanged, AddressOf GridTable_ItemChanged
        AddHandler Me.GridRelation.BeforeEdit, AddressOf GridRelation_BeforeEdit
        AddHandler Me.GridRelation.ItemChanged, AddressOf GridRelation_ItemChanged
        AddHandler Me.GridField.BeforeEdit, AddressOf GridField_BeforeEdit
        AddHandler Me.GridField.ItemChanged, AddressOf GridField_ItemChanged
        AddHandler Me.GridField.CellButtonClick, AddressOf GridField_CellButtonClick
        AddHandler Me.CmbSrcTable.KeyUp, AddressOf CmbSrcTable_KeyUp
        AddHandler Me.TabControl1.SelectedIndexChanged, AddressOf TabControl1_SelectedIndexChanged
        AddHandler Me.GridParas.BeforeEdit, AddressOf GridParas_BeforeEdit
        AddHandler Me.GridParas.CellButtonClick, AddressOf GridParas_CellButtonClick
        AddHandler Me.GridParas.ChangeEdit, AddressOf GridParas_ChangeEdit
        AddHandler Me.GridParas.ItemChanged, AddressOf GridParas_ItemChanged
        AddHandler Me.cmbSrcTable_Para.KeyUp, AddressOf cmbSrcTable_Para_KeyUp
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Tables a lookup can take its values from, with the kind the field editors read from FType:
    ''' 1 basic data, 1.5 all items, 2 auxiliary data of one type (FSrcFilter), 3 a bill table of one
    ''' template (FSrcFilter), 4 a custom table.
    ''' </summary>
    Friend Const SrcTableSource As String = "Select FSQLTableName,FName,1 as FType,'' as FSrcFilter from t_ItemClass" & _
        " Union All Select 't_Item','所有项目',1.5,''" & _
        " Union All Select 't_SubMessage',FName,2,FTypeID from t_SubMesType" & _
        " Union All Select FUpdateTableName,FTemplateName,3,FTemplateID from t_m_form Where FClass=0" & _
        " Union All Select FSQLTableName,FSQLTableName,4,'' from t_CustomTable"

    ''' <summary>Saves the report in one transaction (the main window's Save); False with a message when it fails.</summary>
    Public Function Save() As Boolean
        MainWin.stbState.Text = "正在保存报表..."
        Cnn.BeginTrans()
        Try
            ModReportData.SaveReport(Me, Cnn)
            Cnn.CommitTrans()
            Save = True
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("保存报表出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        MainWin.stbState.Text = "就绪"
    End Function

    Private Sub cmdCopyID_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopyID.Click
        Clipboard.SetDataObject(ReportID)
        MsgBox("已将报表代码复制到系统剪贴板！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub FrmReportStyle1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' The lock taken on load is released unless another user held the report.
        If Not Me.DataLocked Then ModMain.EasyUser.UnLockData("t_r_main", ReportID)
    End Sub

    Private Sub cmdImportSysQuery_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.TabControl1.SelectedIndex = 0
        Dim frmImport As New FrmReportStyle1_ImportSQLDefine
        With frmImport
            .GridTable = Me.GridTable
            .GridRelation = Me.GridRelation
            .GridField = Me.GridField
            .ShowDialog()
            .Dispose()
        End With
        Me.Edited = True
        Me.SQLDefineEdited = True
    End Sub

    ''' <summary>Switches between SQL text built from the definition and text written by hand.</summary>
    Private Sub cmdAutoBuildSQL_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.cmdAutoBuildSQL.Checked = Not Me.cmdAutoBuildSQL.Checked
        Me.txtSQL.ReadOnly = Me.cmdAutoBuildSQL.Checked
        Me.cmdReBuildSQL.Enabled = Me.cmdAutoBuildSQL.Checked
        If Me.cmdAutoBuildSQL.Checked Then cmdReBuildSQL_Click(sender, e)
        Me.Edited = True
    End Sub

    Private Sub cmdReBuildSQL_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.SQLDefineEdited = True
        If Me.TabControl1.SelectedIndex = 1 Then
            TabControl1_SelectedIndexChanged(Me.TabControl1, EventArgs.Empty)
        Else
            Me.TabControl1.SelectedIndex = 1
        End If
    End Sub

    Private Sub cmdRelReportsMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If Me.frmRelReportsMgr Is Nothing Then
            Me.frmRelReportsMgr = New frmRelationReportsMgr
            Me.frmRelReportsMgr.ReportID = ReportID
            Me.frmRelReportsMgr.pForm = Me
        End If
        Me.frmRelReportsMgr.ShowDialog()
    End Sub

    Private Sub cmdCommandMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If Me.frmCommandMgr Is Nothing Then
            Me.frmCommandMgr = New frmReportCommandMgr
            Me.frmCommandMgr.ReportID = ReportID
            Me.frmCommandMgr.pForm = Me
        End If
        Me.frmCommandMgr.ShowDialog()
    End Sub

    Private Sub btnParaAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridParas.Rows.Insert()
    End Sub

    Private Sub btnParaInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridParas.Rows.Insert(Me.GridParas.Row)
    End Sub

    Private Sub btnParaDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.GridParas.Rows.Count > 0 Then
            Me.GridParas.Rows.Delete()
            Me.Edited = True
        End If
    End Sub

End Class
