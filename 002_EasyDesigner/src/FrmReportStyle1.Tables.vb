' Implements the report designer form's editing of a report query, held in four grids: source
' tables, table relations, output fields and parameters. The load handler binds every grid to
' ReportID, wires the drop-down editors and locks the report row unless DataLocked is already set.
' Cell edits and deletions raise both Edited and SQLDefineEdited. The Edited setter keeps the Save
' buttons and the window title in step with that flag. Closing the form offers to save everything
' in one database transaction. Relation and field rows name tables by alias, or by table name when
' a table has no alias, so renaming a table or alias rewrites those references.
Imports System.Windows.Forms
Imports Easy.Win.Input
Imports Easy.Win

Partial Public Class FrmReportStyle1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values above zero make the title show the source system name read from t_DBSource; this
    ''' value is also passed to the table and field lookups.
    ''' </summary>
    Public SystemID As Integer
    Public ReportID As String
    Public ReportName As String
    ''' <summary>
    ''' Must be set before Load. When True, Load skips LockData and Edited can never become True.
    ''' </summary>
    Public DataLocked As Boolean

    Private m_Edited As Boolean   '标记报表是否有未保存的修改
    Friend SQLDefineEdited As Boolean   '标记SQL定制项是否有未保存的修改

    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents cmbRelField As Easy.Win.Input.EasyComboBox
    Friend WithEvents GridRelation As Easy.Win.EasyGrid
    Friend WithEvents cmbTable As Easy.Win.Input.EasyComboBox
    Friend WithEvents GridTable As Easy.Win.EasyGrid
    Friend WithEvents cmbField As Easy.Win.Input.EasyComboBox
    Friend WithEvents CmbSrcTable As Easy.Win.Input.EasyComboBox
    Friend WithEvents GridField As Easy.Win.EasyGrid
    Friend WithEvents cmdAutoBuildSQL As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReBuildSQL As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents cmbSrcTable_Para As Easy.Win.Input.EasyComboBox
    Friend WithEvents GridParas As Easy.Win.EasyGrid
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command

    ''' <summary>
    ''' Setting this property refreshes both Save commands and the title. The title gets a trailing
    ''' "*" while edits are pending, or the read-only suffix when the data is locked.
    ''' </summary>
    Public Property Edited() As Boolean
        Set(ByVal Value As Boolean)
            If DataLocked Then MsgBox("当前数据被其它用户锁定，此时所做的修改无法保存，请关闭后重试！", MsgBoxStyle.Information, "提示")
            ' Value And Not DataLocked keeps a locked report clean even when asked to mark it
            ' edited, so nothing is offered for saving.
            m_Edited = Value And Not DataLocked
            ' The main window's Save command is shared by MDI children, so only a form hosted in
            ' the MDI parent updates it.
            If Not Me.MdiParent Is Nothing Then ModMain.MainWin.cmdSave.Enabled = m_Edited
            Me.cmdSave.Enabled = m_Edited
            If m_Edited Then
                Me.Text = "报表-" & Me.ReportID & "-" & Me.ReportName & "*"
            Else
                Me.Text = "报表-" & Me.ReportID & "-" & Me.ReportName & IIf(Me.DataLocked, "(只读)", "")
            End If
            If SystemID > 0 Then Me.Text = Me.Text & " 来源：" & ModMain.Cnn.GetSingleValue("Select FSystemName from t_DBSource Where FSystemID=" & Me.SystemID)
        End Set
        Get
            Return m_Edited
        End Get
    End Property

    ''' <summary>
    ''' Runs before the form closes and decides whether closing may go ahead, saving the report if
    ''' the user asks.
    ''' </summary>
    Private Sub FrmReportStyle1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Commits any cell still being typed into, so its change reaches Edited and the save below
        ' includes it.
        Me.GridTable.FinishEditing()
        Me.GridRelation.FinishEditing()
        Me.GridField.FinishEditing()
        Me.GridParas.FinishEditing()

        e.Cancel = False
        If Me.Edited = True Then
            Select Case MsgBox("是否保存当前报表？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "提示")
                Case MsgBoxResult.Yes
                    ModMain.MainWin.stbState.Text = "正在保存报表..."
                    ' The report is saved inside one transaction, so a failure rolls back every
                    ' table written so far.
                    ModMain.Cnn.BeginTrans()
                    Try
                        ModReportData.SaveReport(Me, ModMain.Cnn)
                        ModMain.Cnn.CommitTrans()
                    Catch ex As Exception
                        ModMain.Cnn.RollbackTrans()
                        MsgBox("保存报表出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        ' Cancelling the close after a failed save keeps the form open, so the
                        ' unsaved edits are not lost.
                        e.Cancel = True
                    End Try
                    '更新根节点
                    If Microsoft.VisualBasic.Left(ModMain.MainWin.frmRoot.TreeView1.SelectedNode.Tag, 1) = "R" Then
                        Dim RootRow As Integer
                        RootRow = ModMain.MainWin.frmRoot.Grid.FindRow(Me.ReportID, 0, "FReportID", False, True, True)
                        If RootRow >= 0 Then
                            ModMain.MainWin.frmRoot.Grid.RetrieveRow(RootRow, "Select FModiDate from t_r_main", "FReportID", Nothing)
                        End If
                    End If
                    ModMain.MainWin.stbState.Text = "就绪"
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub FrmReportStyle1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' A form without an MDI parent cannot use the main window's toolbar, so it shows its own
        ' Save and Close commands and their dock.
        If Me.MdiParent Is Nothing Then
            Me.cmdSave.Visible = True
            Me.cmdClose.Visible = True
            Me.C1CommandDock1.Visible = True
        End If

        If Me.DataLocked Then
            Me.Text = "报表-" & Me.ReportID & "-" & Me.ReportName & "(只读)"
        Else
            Me.Text = "报表-" & Me.ReportID & "-" & Me.ReportName
            ' Only an unlocked report is locked for this user, so other users opening it see it as
            ' locked.
            ModMain.EasyUser.LockData("t_r_main", ReportID, Nothing)
        End If
        If SystemID > 0 Then Me.Text = Me.Text & " 来源：" & ModMain.Cnn.GetSingleValue("Select FSystemName from t_DBSource Where FSystemID=" & Me.SystemID)

        ModMain.SetMenu(True)

        ' Default values are set before Retrieve, so every row later inserted into any of the four
        ' grids carries this report's ID.
        Me.GridTable.Cols("FQueryID").DefaultValue = Me.ReportID
        Me.GridRelation.Cols("FQueryID").DefaultValue = Me.ReportID
        Me.GridField.Cols("FQueryID").DefaultValue = Me.ReportID
        Me.GridParas.Cols("FQueryID").DefaultValue = Me.ReportID
        Me.GridTable.Retrieve(Me.ReportID)
        Me.GridRelation.Retrieve(Me.ReportID)
        Me.GridField.Retrieve(Me.ReportID)
        Me.GridParas.Retrieve(Me.ReportID)
        Me.GridTable.Cols("FTableName").Editor = cmbTable
        Me.GridRelation.Cols("FFieldName1").Editor = cmbRelField
        Me.GridRelation.Cols("FFieldName2").Editor = cmbRelField
        Me.CmbSrcTable.Connection = ModMain.Cnn
        Me.GridField.Cols("FSrcTable").Editor = Me.CmbSrcTable
        Me.GridField.Cols("FFieldName").Editor = Me.cmbField
        Me.cmbField.Connection = ModMain.Cnn
        Me.cmbTable.Connection = ModMain.Cnn
        ' Filled after its connection is set: setting the connection drops the rows read before.
        Me.cmbTable.Fill(GetSysTables(Me.SystemID))
        Me.cmbRelField.Connection = ModMain.Cnn
        ' Trailing spaces typed into the field editor are kept rather than trimmed.
        CType(Me.cmbField.TextBox, C1.Win.C1Input.C1TextBox).TrimEnd = False

        Me.GridParas.Cols("FSrcTable").Editor = Me.cmbSrcTable_Para
        Me.cmbSrcTable_Para.Connection = ModMain.Cnn

        '默认定制SQL语句为自动定制，不可修改
        Me.txtSQL.ReadOnly = cmdAutoBuildSQL.Checked
        ' Rebuilding is offered only in automatic mode. In manual mode the SQL text is edited
        ' directly.
        Me.cmdReBuildSQL.Enabled = cmdAutoBuildSQL.Checked
        ' Export is shown only when the form runs outside the MDI parent.
        Me.cmdExport.Visible = Me.MdiParent Is Nothing
    End Sub

#Region " 数据表记录处理 "
    ''' <summary>
    ''' Keeps relation and field rows pointing at a table after its name or alias changes, comparing
    ''' names case-insensitively, then marks the report and its SQL definition as edited.
    ''' </summary>
    Private Sub GridTable_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        Select Case e.Col
            Case Me.GridTable.Cols.IndexOf("FTableName")
                ' Runs only when the table has no alias, because only then do other rows refer to
                ' it by table name. Both old and new names must be non-blank, so filling a new row
                ' or clearing a name rewrites nothing.
                If Trim(Me.GridTable.Item(e.Row, "FTableAlias")) = "" AndAlso Trim(e.NewValue) <> "" AndAlso Trim(e.OldValue) <> "" Then
                    'HACK: 数据库名称可能为大小写不一致，ACCESS数据库尤其是这个情况
                    With Me.GridRelation
                        For Row As Integer = 0 To .Rows.Count - 1
                            If LCase(e.OldValue) = LCase(.Item(Row, "FTableAlias1")) Then .Item(Row, "FTableAlias1") = e.NewValue
                            If LCase(e.OldValue) = LCase(.Item(Row, "FTableAlias2")) Then .Item(Row, "FTableAlias2") = e.NewValue
                        Next
                    End With
                    With Me.GridField
                        For Row As Integer = 0 To .Rows.Count - 1
                            If LCase(e.OldValue) = LCase(.Item(Row, "FTableAlias")) Then .Item(Row, "FTableAlias") = e.NewValue
                        Next
                    End With
                End If
            Case Me.GridTable.Cols.IndexOf("FTableAlias")
                'HACK: 更新关系表和字段表中的显示字段表对应值
                Dim TableName As String = Me.GridTable.Item(e.Row, "FTableName")
                With Me.GridRelation
                    For Row As Integer = 0 To .Rows.Count - 1
                        If LCase(IIf(e.OldValue = "", TableName, e.OldValue)) = LCase(.Item(Row, "FTableAlias1")) Then .Item(Row, "FTableAlias1") = IIf(e.NewValue = "", TableName, e.NewValue)
                        If LCase(IIf(e.OldValue = "", TableName, e.OldValue)) = LCase(.Item(Row, "FTableAlias2")) Then .Item(Row, "FTableAlias2") = IIf(e.NewValue = "", TableName, e.NewValue)
                    Next
                End With
                With Me.GridField
                    For Row As Integer = 0 To .Rows.Count - 1
                        If LCase(IIf(e.OldValue = "", TableName, e.OldValue)) = LCase(.Item(Row, "FTableAlias")) Then .Item(Row, "FTableAlias") = IIf(e.NewValue = "", TableName, e.NewValue)
                    Next
                End With
        End Select
        Me.Edited = True
        Me.SQLDefineEdited = True
    End Sub

    ''' <summary>
    ''' Adding or inserting a row does not mark the report edited. For GridTable the flag is raised
    ''' by ItemChanged once a cell of the new row changes.
    ''' </summary>
    Private Sub btnTableAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridTable.Rows.Insert()
    End Sub

    Private Sub btnTableInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridTable.Rows.Insert(Me.GridTable.Row)
    End Sub

    Private Sub btnTableDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The row-count guard means deleting from an empty grid neither fails nor marks the report
        ' edited.
        If Me.GridTable.Rows.Count > 0 Then
            Me.GridTable.Rows.Delete()
            Me.Edited = True
            Me.SQLDefineEdited = True
        End If
    End Sub

#End Region

#Region " 关系表记录处理 "

    ''' <summary>
    ''' Fills each relation column's choices just before editing starts, so they reflect the current
    ''' table grid.
    ''' </summary>
    Private Sub GridRelation_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs)
        Dim TableAlias As String
        Dim Row As Integer
        Dim Table As String

        Select Case e.Col
            ' Builds a pipe-separated list naming each table by its alias, or by its name when it
            ' has no alias; rows with neither are skipped. Example: rows (Orders, o) and
            ' (Customers, "") give "|o|Customers".
            Case Me.GridRelation.Cols.IndexOf("FTableAlias1"), Me.GridRelation.Cols.IndexOf("FTableAlias2")
                With Me.GridTable
                    For Row = 0 To .Rows.Count - 1
                        If .Item(Row, "FTableAlias") <> "" Then
                            TableAlias = TableAlias & "|" & .Item(Row, "FTableAlias")
                        ElseIf .Item(Row, "FTableName") <> "" Then
                            TableAlias = TableAlias & "|" & .Item(Row, "FTableName")
                        End If
                    Next
                End With
                Me.GridRelation.Cols(e.Col).ComboList = TableAlias
            Case Me.GridRelation.Cols.IndexOf("FFieldName1")
                Dim Row1 As Integer
                ' The alias column is searched first, then the table-name column, mirroring how
                ' the list above names tables. Either way the real table name is used to load the
                ' field choices.
                Row1 = Me.GridTable.FindRow(Me.GridRelation.Item(e.Row, "FTableAlias1"), 0, "FTableAlias")
                If Row1 >= 0 Then
                    Table = Me.GridTable.Item(Row1, "FTableName")
                Else
                    Row1 = Me.GridTable.FindRow(Me.GridRelation.Item(e.Row, "FTableAlias1"), 0, "FTableName")
                    If Row1 >= 0 Then Table = Me.GridTable.Item(Row1, "FTableName")
                End If
                ' If neither search finds the chosen alias, Table stays unassigned when passed to
                ' GetFields.
                Me.cmbRelField.Fill(GetFields(Table, Me.SystemID))
            Case Me.GridRelation.Cols.IndexOf("FFieldName2")
                Dim Row2 As Integer
                Row2 = Me.GridTable.FindRow(Me.GridRelation.Item(e.Row, "FTableAlias2"), 0, "FTableAlias")
                If Row2 >= 0 Then
                    Table = Me.GridTable.Item(Row2, "FTableName")
                Else
                    Row2 = Me.GridTable.FindRow(Me.GridRelation.Item(e.Row, "FTableAlias2"), 0, "FTableName")
                    If Row2 >= 0 Then Table = Me.GridTable.Item(Row2, "FTableName")
                End If
                Me.cmbRelField.Fill(GetFields(Table, Me.SystemID))
        End Select
    End Sub

    Private Sub btnRelationAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridRelation.Rows.Insert()
    End Sub

    Private Sub btnRelationInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridRelation.Rows.Insert(Me.GridRelation.Row)
    End Sub

    Private Sub btnRelationDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same guard as the table grid: nothing happens on an empty grid.
        If Me.GridRelation.Rows.Count > 0 Then
            Me.GridRelation.Rows.Delete()
            Me.Edited = True
            Me.SQLDefineEdited = True
        End If
    End Sub

#End Region

#Region " 字段表记录处理 "

    Private Sub btnFieldAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridField.Rows.Insert()
    End Sub

    Private Sub btnFieldInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.GridField.Rows.Insert(Me.GridField.Row)
    End Sub

    Private Sub btnFieldDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same guard as the table grid: nothing happens on an empty grid, and a real delete marks
        ' both the report and its SQL definition as edited.
        If Me.GridField.Rows.Count > 0 Then
            Me.GridField.Rows.Delete()
            Me.Edited = True
            Me.SQLDefineEdited = True
        End If
    End Sub

#End Region

End Class
