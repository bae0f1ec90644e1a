''' <summary>
''' Designer of a query filter (kind "W", t_r_sql_query FQueryType 2): the fields a filter dialog
''' offers, with caption, data type and lookup source (t_r_sql_query_field FQueryType 2). Opened
''' from the root tree; saved by ModReportData.SaveQueryFilter.
''' </summary>
Public Class frmReportQueryFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Code of the filter. Load uses it as the Retrieve argument and as the default FQueryID of new
    ''' rows. It also forms the lock key "2-" plus the code, and cmdCopyID puts it on the clipboard.
    ''' </summary>
    Public QueryID As String
    ''' <summary>
    ''' Load overwrites this with FQueryName read from t_r_sql_query, so any value set beforehand
    ''' only lasts until Load. It is used only in the title.
    ''' </summary>
    Public QueryName As String
    ''' <summary>True when another user holds the lock: the form is read-only and never unlocks.</summary>
    Public DataLocked As Boolean
    ''' <summary>
    ''' Backing field of Edited. The setter keeps it False whenever DataLocked is True.
    ''' </summary>
    Private m_Edited As Boolean

    Friend WithEvents GridField As Easy.Win.EasyGrid
    Friend WithEvents CmbSrcTable As Easy.Win.Input.EasyComboBox
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents cmdDesignMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdEditName As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCopyID As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command

    ''' <summary>
    ''' Builds the menu, toolbar and field grid in code. Load finishes the setup that needs the
    ''' connection and the query code.
    ''' </summary>
    Public Sub New()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1CommandHolder1.Owner = Me
        Me.cmdDesignMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdDesignMenu.Name = "cmdDesignMenu"
        Me.cmdDesignMenu.Text = "设计(&D)"
        Me.C1CommandHolder1.Commands.Add(Me.cmdDesignMenu)
        Me.cmdEditName = ModReportData.NewCommand(C1CommandHolder1, "cmdEditName", "修改查询条件描述(&M)...", Nothing)
        Me.cmdCopyID = ModReportData.NewCommand(C1CommandHolder1, "cmdCopyID", "复制查询条件代码(&C)", Nothing)
        Me.cmdCopyID.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmdSave = ModReportData.NewCommand(C1CommandHolder1, "cmdSave", "保存", Nothing)
        ' Starts disabled. Only the Edited setter turns it on.
        Me.cmdSave.Enabled = False
        Me.cmdClose = ModReportData.NewCommand(C1CommandHolder1, "cmdClose", "关闭", Nothing)
        Me.cmdDesignMenu.CommandLinks.AddRange(ModReportData.Links(cmdEditName, cmdCopyID))
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(Me.cmdDesignMenu))
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(ModReportData.Links(cmdSave, cmdClose))
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        ' Hidden by default. Load shows the toolbar only when the form has no MDI parent; inside
        ' an MDI window the main window's save command is driven instead.
        Me.C1CommandDock1.Visible = False

        Me.GridField = New Easy.Win.EasyGrid
        Me.GridField.Name = "GridField"
        ModReportData.BuildFieldGrid(Me.GridField, 2)
        Me.CmbSrcTable = New Easy.Win.Input.EasyComboBox
        ' The drop-down lists table names from FrmReportStyle1.SrcTableSource and stores the name
        ' it shows. Its connection is set in Load.
        Me.CmbSrcTable.SourceString = FrmReportStyle1.SrcTableSource
        Me.CmbSrcTable.TextField = "FSQLTableName"
        Me.CmbSrcTable.ValueField = "FSQLTableName"
        Dim FieldPanel As System.Windows.Forms.Panel = ModReportData.GridWithButtons(Me.GridField, _
            ModReportData.NewButton("btnFieldAdd", "添加字段", AddressOf btnFieldAdd_Click), _
            ModReportData.NewButton("btnFieldInsert", "插入字段", AddressOf btnFieldInsert_Click), _
            ModReportData.NewButton("btnFieldDel", "删除字段", AddressOf btnFieldDel_Click))
        FieldPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(FieldPanel)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.ClientSize = New System.Drawing.Size(900, 520)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查询条件"
    End Sub

    Public Property Edited() As Boolean
        Get
            Return m_Edited
        End Get
        Set(ByVal Value As Boolean)
            ' The message appears on every attempt to mark a locked form as edited.
            If DataLocked AndAlso Value Then MsgBox("当前数据被其它用户锁定，此时所做的修改无法保存，请关闭后重试！", MsgBoxStyle.Information, "提示")
            ' With DataLocked True the flag stays False whatever Value is. For example, Value True
            ' and DataLocked True give False, so saving stays disabled.
            m_Edited = Value And Not DataLocked
            ' Only an MDI child mirrors the flag onto the main window's save command.
            If Me.MdiParent IsNot Nothing Then ModMain.MainWin.cmdSave.Enabled = m_Edited
            Me.cmdSave.Enabled = m_Edited
            ' The suffix is "*" when edited, otherwise "(只读)" when locked, otherwise empty.
            Me.Text = "查询条件-" & QueryID & "-" & QueryName & IIf(m_Edited, "*", IIf(DataLocked, "(只读)", ""))
        End Set
    End Property

    ''' <summary>
    ''' Order matters here. The lock is taken and the default FQueryID is set before Retrieve, and
    ''' the source-table editor is attached once the grid and combo have their connection.
    ''' </summary>
    Private Sub frmReportQueryFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.MdiParent Is Nothing Then
            Me.cmdSave.Visible = True
            Me.cmdClose.Visible = True
            Me.C1CommandDock1.Visible = True
        End If
        ' The code passes through SQLEncode before being concatenated into the SQL text.
        QueryName = Win.EasyFC.IsNull(ModMain.Cnn.GetSingleValue("Select FQueryName from t_r_sql_query Where FQueryType=2 And FQueryID='" & Win.EasyFC.SQLEncode(QueryID) & "'"), "", "", False)
        ' A locked form takes no lock of its own, and Closed checks the same flag before
        ' unlocking.
        If DataLocked Then
            Me.GridField.AllowEditing = False
        Else
            ' Same key as the root tree uses for filters: "2-" and the code.
            ModMain.EasyUser.LockData("t_r_sql_query", "2-" & QueryID, Nothing)
        End If
        Me.Text = "查询条件-" & QueryID & "-" & QueryName & IIf(DataLocked, "(只读)", "")
        ModMain.SetMenu(True)
        Me.GridField.Connection = ModMain.Cnn
        ' Rows added or inserted later carry this filter's code without the user typing it.
        Me.GridField.Cols("FQueryID").DefaultValue = QueryID
        Me.GridField.Retrieve(QueryID)
        Me.CmbSrcTable.Connection = ModMain.Cnn
        ' Cells of FSrcTable are edited through CmbSrcTable, so its KeyUp handler gives F2 in that
        ' column.
        Me.GridField.Cols("FSrcTable").Editor = Me.CmbSrcTable
    End Sub

    Private Sub frmReportQueryFilter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Commits a cell still being edited before Edited is checked.
        Me.GridField.FinishEditing()
        If Not Edited Then Exit Sub
        ' Yes saves and keeps the form open if saving fails. No closes and drops the changes.
        ' Cancel keeps the form open.
        Select Case MsgBox("是否保存当前查询条件？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "提示")
            Case MsgBoxResult.Yes
                If Not Save() Then e.Cancel = True
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub

    Private Sub frmReportQueryFilter_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases the lock Load took under the same key.
        If Not DataLocked Then ModMain.EasyUser.UnLockData("t_r_sql_query", "2-" & QueryID)
    End Sub

    ''' <summary>Saves in one transaction; False (with a message) when it fails.</summary>
    Public Function Save() As Boolean
        ' The status text is reset after the Try block, so it returns to "就绪" on success and on
        ' failure.
        ModMain.MainWin.stbState.Text = "正在保存查询条件..."
        ' Every write made by SaveQueryFilter falls within this transaction, so an exception rolls
        ' all of them back.
        ModMain.Cnn.BeginTrans()
        Try
            ModReportData.SaveQueryFilter(Me, ModMain.Cnn)
            ModMain.Cnn.CommitTrans()
            ' Set only after the commit. On an exception the function keeps its default value
            ' False.
            Save = True
        Catch ex As Exception
            ModMain.Cnn.RollbackTrans()
            MsgBox("保存查询条件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        ModMain.MainWin.stbState.Text = "就绪"
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        ' The result is ignored here because Save has already reported any failure.
        Save()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdCopyID_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopyID.Click
        System.Windows.Forms.Clipboard.SetDataObject(QueryID)
        MsgBox("已将查询条件代码复制到系统剪贴板！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub cmdEditName_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditName.Click
        ' Renaming is refused while another user holds the lock, matching the read-only grid.
        If DataLocked Then
            MsgBox("当前数据被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        ' The rename dialog is modal and opened in edit mode for type 2 queries. It also receives
        ' this form as frmDesigner.
        Dim frm As New frmReportQueryEdit
        frm.QueryID = QueryID
        frm.QueryType = 2
        frm.AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.Edit
        frm.frmDesigner = Me
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub GridField_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles GridField.ItemChanged
        ' Every cell change marks the filter as edited.
        Me.Edited = True
    End Sub

    Private Sub CmbSrcTable_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CmbSrcTable.KeyUp
        ' F2 opens the detailed lookup settings of the current field.
        If e.KeyCode = System.Windows.Forms.Keys.F2 Then
            ' Commits the typed table name, because the dialog reads the current row's cells in
            ' its Load.
            Me.GridField.FinishEditing()
            Dim frm As New frmReportQueryFieldSrcEdit
            frm.pGrid = Me.GridField
            frm.ShowDialog()
            frm.Dispose()
        End If
    End Sub

    Private Sub btnFieldAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Unlike btnFieldInsert, this passes no row index. Edited is not set here.
        Me.GridField.Rows.Insert()
    End Sub

    Private Sub btnFieldInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridField.Rows.Insert(Me.GridField.Row)
    End Sub

    Private Sub btnFieldDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty grid is skipped. Deleting sets Edited directly instead of waiting for a cell
        ' change.
        If Me.GridField.Rows.Count > 0 Then
            Me.GridField.Rows.Delete()
            Me.Edited = True
        End If
    End Sub

End Class
