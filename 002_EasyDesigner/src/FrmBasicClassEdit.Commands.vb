' Handles the events of a form that edits the definition of a basic-data class. When the approval
' option is switched on or off, a system "FCheck" row is added to or removed from GridFields.
' Choosing a group table loads grouping settings from t_ItemClass, and the form can export the
' class to a .bas file. Two grids hold command definitions: GridCommand for the view menu, whose
' C1 commands carry the suffix "_1", and GridCommand2 for the editor menu, with the suffix "_2".
' Edits in those grids are copied onto the live C1 commands, context menu and toolbars only while
' the grid's Tag is "Load". SqlText and SqlName quote values that are built into SQL strings.
Option Strict Off
Option Explicit On
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Partial Public Class FrmBasicClassEdit
    Inherits System.Windows.Forms.Form

#Region "类别"
    ''' <summary>
    ''' Switching approval on adds the FCheck field row once. Switching it off removes that row, but
    ''' in Edit mode it asks first when the column is already defined and the table holds data,
    ''' because saving would drop the column and its data.
    ''' </summary>
    Private Sub chkCheckActive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCheckActive.CheckedChanged
        Dim Row As Easy.Win.EasyGrid.RowCollection.Row
        Dim i As Integer
        If chkCheckActive.Checked = True Then
            ' FindRow gives -1 when no row has FSQLColumnName "FCheck", so checking the box again
            ' never adds a second FCheck row.
            i = Me.GridFields.FindRow("FCheck", 0, "FSQLColumnName", False, True, True)
            If i = -1 Then
                ' The row is inserted at index 5 for data style 1 and index 6 otherwise, and
                ' FIndex is set one higher. For example, style 1 gives index 5 and FIndex 6.
                Row = Me.GridFields.Rows.Add(IIf(rdoDataStyle1.Checked, 5, 6))
                Row.Item("FIndex", True) = IIf(rdoDataStyle1.Checked, 5, 6) + 1
                Row.Item("FName", True) = "审批"
                Row.Item("FSQLColumnName", True) = "FCheck"
                Row.Item("FDataType", True) = "逻辑"
                Row.Item("FPageName", True) = "1.基本资料"
                Row.Item("FFilter", True) = 1
                Row.Item("FDefault", True) = 0
                Row.Item("FDefaultValue", True) = 0
                Row.Item("FMustInput", True) = 1
                ' The gray background marks the row as a system field and sets it apart from
                ' user-defined fields.
                Row.Style.BackColor = Color.LightGray
                Row = Nothing
            End If
        Else
            ' With Option Strict Off, the first count is used as a Boolean, so any nonzero count
            ' counts as True. AndAlso skips the row count of the data table when FCheck is not yet
            ' defined. The table name is trimmed and bracket-quoted.
            If (EditMode = DBKeyAddOrEdit.Edit) AndAlso Cnn.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID=" & SqlText(Me.ItemClassID) & " And FSQLColumnName='FCheck'") AndAlso (Cnn.GetSingleValue("Select count(*) from " & SqlName(Trim(txtTableName.Text))) > 0) Then
                If MsgBox("当前的基础资料已存在数据，取消审批功能将删除FCheck字段，导致数据丢失，是否确定？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    i = Me.GridFields.FindRow("FCheck", 0, "FSQLColumnName", False, True, True)
                    If i >= 0 Then Me.GridFields.Rows.Delete(i)
                Else
                    ' Checking the box again raises this handler a second time. That nested call
                    ' finds the FCheck row, which was never deleted, so it adds nothing and
                    ' re-enables the three dependent controls. Exit Sub then skips the enabling
                    ' lines below.
                    chkCheckActive.Checked = True
                    Exit Sub
                End If
            Else
                i = Me.GridFields.FindRow("FCheck", 0, "FSQLColumnName", False, True, True)
                If i >= 0 Then Me.GridFields.Rows.Delete(i)
            End If
        End If
        ' The after-approval options can only be used while approval is active.
        Me.lblAfterCheck.Enabled = chkCheckActive.Checked
        Me.chkEditableAfterCheck.Enabled = Me.chkCheckActive.Checked
        Me.chkDelableAfterCheck.Enabled = Me.chkCheckActive.Checked
    End Sub

    ''' <summary>
    ''' For any group table other than t_ItemGroup, the grouping settings are copied from the class
    ''' whose FSQLTableName matches. If no class matches, the current levels and code rule are kept,
    ''' but chkaloneProtect is still hidden. bGroup is always True here, so Enabled depends only on
    ''' chkAllowGroup.
    ''' </summary>
    Private Sub cmbGroupTableName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGroupTableName.SelectedIndexChanged
        Dim Row As DataRow, bGroup As Boolean
        bGroup = True
        If LCase(cmbGroupTableName.Text) <> "t_itemgroup" Then '不为要资料分组
            Row = Cnn.GetSingleRow("Select FGroupLevels,FGroupCodeRule,FDataStyle from t_ItemClass Where FSQLTableName=" & SqlText(cmbGroupTableName.Text))
            If Not Row Is Nothing Then
                NumNodeLevels.Value = CDec(Row("FGroupLevels"))
                txtGroupCodeRule.Text = CStr(Row("FGroupCodeRule"))
                ' If FDataStyle is 1, data may sit on non-leaf nodes and team view protection is
                ' offered. Any other style forces data onto leaves and clears and hides team
                ' protection.
                If Row("FDataStyle") = 1 Then
                    chkDataMustAtLeaf.Checked = False
                    chkDataMustAtLeaf.Enabled = bGroup And chkAllowGroup.Checked
                    chkRecordViewProtect_Team.Visible = True
                Else
                    chkDataMustAtLeaf.Checked = True
                    chkDataMustAtLeaf.Enabled = False
                    chkRecordViewProtect_Team.Checked = False
                    chkRecordViewProtect_Team.Visible = False
                End If
            End If
            chkaloneProtect.Visible = False
        Else
            chkDataMustAtLeaf.Enabled = bGroup And chkAllowGroup.Checked
            chkRecordViewProtect_Team.Visible = True
            chkaloneProtect.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Wraps a value in single quotes and doubles any embedded quote, so O'Neil becomes 'O''Neil'.
    ''' Appending "" turns Nothing into an empty string before Replace runs.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        Return "'" & Replace(Value & "", "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Wraps an identifier in brackets and doubles any closing bracket, so a]b becomes [a]]b].
    ''' </summary>
    Private Shared Function SqlName(ByVal Value As String) As String
        Return "[" & Replace(Value & "", "]", "]]") & "]"
    End Function

    Private Sub txtCode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.Leave
        ' A blank code falls back to the placeholder text instead of staying empty.
        If Trim(txtCode.Text) = "" Then txtCode.Text = "自动"
    End Sub
    ''' <summary>
    ''' This option and the team option exclude each other. Clearing the other box raises its
    ''' handler, but that handler acts only on True, so the two handlers never loop.
    ''' </summary>
    Private Sub chkRecordViewProtect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecordViewProtect.CheckedChanged
        If chkRecordViewProtect.Checked = True Then
            chkRecordViewProtect_Team.Checked = False
        End If
    End Sub

    Private Sub chkRecordViewProtect_Team_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecordViewProtect_Team.CheckedChanged
        If chkRecordViewProtect_Team.Checked = True Then
            chkRecordViewProtect.Checked = False
        End If
    End Sub

    Private Sub FrmBasicClassEdit_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' The lock on t_ItemClass is released only in Edit mode when DataLocked is False. It is
        ' keyed by OldItemClassID, not ItemClassID.
        If DataLocked = False Then
            If EditMode = DBKeyAddOrEdit.Edit Then
                EasyUser.UnLockData("t_ItemClass", OldItemClassID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The suggested file name is built from the class name. If showing the dialog throws, it is
    ''' shown again with a name built from the code.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim SaveFileDialog1 As New SaveFileDialog, RE As DialogResult
        SaveFileDialog1.DefaultExt = "bas"
        SaveFileDialog1.FileName = "基础资料-" & txtName.Text & ".bas"
        SaveFileDialog1.Filter = "基础资料模板文件(*.bas)|*.bas|所有文件(*.*)|*.*"
        Try
            RE = SaveFileDialog1.ShowDialog()
        Catch ex As Exception
            SaveFileDialog1.FileName = "基础资料-" & txtCode.Text & ".bas"
            RE = SaveFileDialog1.ShowDialog()
        End Try
        If RE = DialogResult.OK Then
            Try
                ' Any existing file is deleted before the export. If the delete fails, a message
                ' is shown, the dialog is disposed and nothing is exported.
                If System.IO.File.Exists(SaveFileDialog1.FileName) Then
                    System.IO.File.Delete(SaveFileDialog1.FileName)
                End If
            Catch ex As Exception
                MsgBox("删除文件：" & SaveFileDialog1.FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                SaveFileDialog1.Dispose()
                Exit Sub
            End Try
            ' ModData.ExportBasic writes the class identified by ItemClassID to the chosen path. A
            ' forced garbage collection follows.
            ModData.ExportBasic(SaveFileDialog1.FileName, ItemClassID)
            GC.Collect()
        End If
        SaveFileDialog1.Dispose()
        SaveFileDialog1 = Nothing
    End Sub
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        EasyUser.Help(Me, "Designer", Me.Name, "")
    End Sub


#End Region

#Region "新命令"

#Region "视图菜单"
    '增加命令
    Private Sub btnAddCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCommand.Click
        ' The modal dialog gets a reference to this form through pForm. It is disposed as soon as
        ' it closes.
        Dim frmBasicCommandEdit1 As New frmBasicCommandEdit1
        frmBasicCommandEdit1.AddOrEdit = DBKeyAddOrEdit.Add
        frmBasicCommandEdit1.pForm = Me
        frmBasicCommandEdit1.ShowDialog()
        frmBasicCommandEdit1.Dispose()
        frmBasicCommandEdit1 = Nothing
    End Sub
    '编辑命令
    Private Sub btnEditCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditCommand.Click
        ' The edit dialog opens only when GridCommand has a current row.
        If GridCommand.Row >= 0 Then
            Dim frmBasicCommandEdit1 As New frmBasicCommandEdit1
            frmBasicCommandEdit1.AddOrEdit = DBKeyAddOrEdit.Edit
            frmBasicCommandEdit1.pForm = Me
            frmBasicCommandEdit1.ShowDialog()
            frmBasicCommandEdit1.Dispose()
            frmBasicCommandEdit1 = Nothing
        End If
    End Sub

    '删除命令
    Private Sub btnDeleteCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteCommand.Click
        If GridCommand.Row >= 0 Then
            ' The C1 command is found by the row's FCommandName plus "_1". Its links are removed
            ' from the context menu and from toolbar 1 before the grid row is deleted.
            If MsgBox("确定删除命令" & GridCommand.Item(Nothing, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                Dim Command As C1.Win.C1Command.C1Command = C1Command(GridCommand.Item(Nothing, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1")
                Dim ContextMenu As C1.Win.C1Command.C1CommandLink = C1ContextMenu(Command.Name)
                If Not ContextMenu Is Nothing Then
                    C1ContextMenu1.CommandLinks.Remove(ContextMenu)
                End If
                ContextMenu = C1ToolBar(C1ToolBar1, Command.Name)
                If Not ContextMenu Is Nothing Then
                    C1ToolBar1.CommandLinks.Remove(ContextMenu)
                End If
                GridCommand.Rows.Delete()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the command holder by name, ignoring case, and returns the first match. If the loop
    ''' finds nothing, the function returns Nothing.
    ''' </summary>
    Friend Function C1Command(ByVal Name As String) As C1.Win.C1Command.C1Command
        For Each Item As C1.Win.C1Command.C1Command In C1CommandHolder1.Commands
            If LCase(Item.Name) = LCase(Name) Then Return Item
        Next
    End Function

    ''' <summary>
    ''' Finds the link in C1ContextMenu1 whose Command is the very same object as the named command,
    ''' and returns Nothing if there is none.
    ''' </summary>
    Friend Function C1ContextMenu(ByVal Name As String) As C1.Win.C1Command.C1CommandLink
        Dim Command As C1.Win.C1Command.C1Command = C1Command(Name)
        For Each Item As C1.Win.C1Command.C1CommandLink In C1ContextMenu1.CommandLinks
            If Item.Command Is Command Then Return Item
        Next
    End Function

    ''' <summary>
    ''' Works like C1ContextMenu but takes the toolbar as a parameter, so the view-menu and
    ''' editor-menu handlers can share it.
    ''' </summary>
    Friend Function C1ToolBar(ByVal ToolBar As C1.Win.C1Command.C1ToolBar, ByVal Name As String) As C1.Win.C1Command.C1CommandLink
        Dim Command As C1.Win.C1Command.C1Command = C1Command(Name)
        For Each Item As C1.Win.C1Command.C1CommandLink In ToolBar.CommandLinks
            If Item.Command Is Command Then Return Item
        Next
    End Function

#End Region

    Private Sub GridCommand_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCommand.DoubleClick
        ' A double-click opens the edit dialog only on read-only columns, so editable cells keep
        ' in-place editing.
        If Not GridCommand.Cols(GridCommand.Col).AllowEditing Then btnEditCommand_Click(btnEditCommand, e)
    End Sub

    Private Sub GridCommand_ItemChanged(ByVal sender As System.Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles GridCommand.ItemChanged
        ' Edits reach the C1 objects only while Tag equals "Load"; with any other Tag they stay in
        ' the grid. The Case values are column indexes looked up by name, and the first match
        ' wins. Text and visibility go to the command itself. The context-menu and button columns
        ' go to the matching link and are skipped when that link is missing.
        If GridCommand.Tag = "Load" Then
            Select Case e.Col
                Case GridCommand.Cols.IndexOf("FCommandText", True)
                    C1Command(GridCommand.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1").Text = e.NewValue
                Case GridCommand.Cols.IndexOf("FUsed", True)
                    C1Command(GridCommand.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1").Visible = e.NewValue
                Case GridCommand.Cols.IndexOf("FContextMenuText", True)
                    Dim ContextMenu As C1.Win.C1Command.C1CommandLink = C1ContextMenu(GridCommand.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1")
                    If Not ContextMenu Is Nothing Then ContextMenu.Text = e.NewValue
                Case GridCommand.Cols.IndexOf("FContextMenuDelimiter", True)
                    Dim ContextMenu As C1.Win.C1Command.C1CommandLink = C1ContextMenu(GridCommand.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1")
                    If Not ContextMenu Is Nothing Then ContextMenu.Delimiter = e.NewValue
                Case GridCommand.Cols.IndexOf("FButtonText", True)
                    Dim ToolBar As C1.Win.C1Command.C1CommandLink = C1ToolBar(C1ToolBar1, GridCommand.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1")
                    If Not ToolBar Is Nothing Then ToolBar.Text = e.NewValue
                Case GridCommand.Cols.IndexOf("FButtonDelimiter", True)
                    Dim ToolBar As C1.Win.C1Command.C1CommandLink = C1ToolBar(C1ToolBar1, GridCommand.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1")
                    If Not ToolBar Is Nothing Then ToolBar.Delimiter = e.NewValue
                Case GridCommand.Cols.IndexOf("FToolTipText", True)
                    Dim ToolBar As C1.Win.C1Command.C1CommandLink = C1ToolBar(C1ToolBar1, GridCommand.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_1")
                    If Not ToolBar Is Nothing Then ToolBar.ToolTipText = e.NewValue
            End Select
        End If
    End Sub
#End Region

#Region "编辑器菜单"
    '增加命令
    Private Sub btnAddEditorCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddEditorCommand.Click
        ' Works like the view-menu add, but for the editor menu, whose commands use the suffix
        ' "_2".
        Dim frmBasicCommandEdit2 As New frmBasicCommandEdit2
        frmBasicCommandEdit2.AddOrEdit = DBKeyAddOrEdit.Add
        frmBasicCommandEdit2.pForm = Me
        frmBasicCommandEdit2.ShowDialog()
        frmBasicCommandEdit2.Dispose()
        frmBasicCommandEdit2 = Nothing
    End Sub
    '编辑命令
    Private Sub btnEditEditorCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditEditorCommand.Click
        ' The edit dialog opens only when GridCommand2 has a current row.
        If GridCommand2.Row >= 0 Then
            Dim frmBasicCommandEdit2 As New frmBasicCommandEdit2
            frmBasicCommandEdit2.AddOrEdit = DBKeyAddOrEdit.Edit
            frmBasicCommandEdit2.pForm = Me
            frmBasicCommandEdit2.ShowDialog()
            frmBasicCommandEdit2.Dispose()
            frmBasicCommandEdit2 = Nothing
        End If
    End Sub
    '删除命令
    Private Sub btnDeleteEditorCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteEditorCommand.Click
        If GridCommand2.Row >= 0 Then
            If MsgBox("确定删除命令" & GridCommand2.Item(Nothing, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                ' Editor-menu commands have only a toolbar 2 link and no context-menu entry, so
                ' only that link is removed before the row is deleted.
                Dim Command As C1.Win.C1Command.C1Command = C1Command(GridCommand2.Item(Nothing, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_2")
                Dim ToolBar As C1.Win.C1Command.C1CommandLink = C1ToolBar(C1ToolBar2, Command.Name)
                If Not ToolBar Is Nothing Then C1ToolBar2.CommandLinks.Remove(ToolBar)
                GridCommand2.Rows.Delete()
            End If
        End If
    End Sub

    Private Sub GridCommand2_ItemChanged(ByVal sender As System.Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles GridCommand2.ItemChanged
        ' Mirrors GridCommand_ItemChanged for the "_2" commands and C1ToolBar2, with no
        ' context-menu columns, and likewise acts only while Tag equals "Load".
        If GridCommand2.Tag = "Load" Then
            Select Case e.Col
                Case GridCommand2.Cols.IndexOf("FCommandText", True)
                    C1Command(GridCommand2.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_2").Text = e.NewValue
                Case GridCommand2.Cols.IndexOf("FUsed", True)
                    C1Command(GridCommand2.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_2").Visible = e.NewValue
                Case GridCommand2.Cols.IndexOf("FButtonText", True)
                    Dim ToolBar As C1.Win.C1Command.C1CommandLink = C1ToolBar(C1ToolBar2, GridCommand2.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_2")
                    If Not ToolBar Is Nothing Then ToolBar.Text = e.NewValue
                Case GridCommand2.Cols.IndexOf("FButtonDelimiter", True)
                    Dim ToolBar As C1.Win.C1Command.C1CommandLink = C1ToolBar(C1ToolBar2, GridCommand2.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_2")
                    If Not ToolBar Is Nothing Then ToolBar.Delimiter = e.NewValue
                Case GridCommand2.Cols.IndexOf("FToolTipText", True)
                    Dim ToolBar As C1.Win.C1Command.C1CommandLink = C1ToolBar(C1ToolBar2, GridCommand2.Item(e.Row, "FCommandName", BufferNameEnum.PrimaryBuffer, True) & "_2")
                    If Not ToolBar Is Nothing Then ToolBar.ToolTipText = e.NewValue
            End Select
        End If
    End Sub

    Private Sub GridCommand2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCommand2.DoubleClick
        ' The edit dialog opens only on double-clicks in read-only columns.
        If Not GridCommand2.Cols(GridCommand2.Col).AllowEditing Then btnEditEditorCommand_Click(btnEditEditorCommand, e)
    End Sub

#End Region

#Region "测试"
    ''' <summary>
    ''' Clicks in the command preview show the clicked command's name and scroll the matching grid
    ''' to it. Tab 1 uses GridCommand and tab 2 uses GridCommand2; clicks on other tabs are ignored.
    ''' </summary>
    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        Dim Index As Integer, s As String
        Select Case TabControl1.SelectedIndex
            Case 1
                ' UserData is used when it is non-empty, and the command Name otherwise. With late
                ' binding, a Nothing UserData compares equal to "", so it also falls back to Name.
                If e.Command.UserData = "" Then
                    s = e.Command.Name
                Else
                    s = e.Command.UserData
                End If
                lblCommandName1.Text = "您点击的命令名称是：" & s
                Index = GridCommand.FindRow(s, 0, "FCommandName", False, True, True)
                If Index >= 0 Then GridCommand.ScrollToRow(Index)
            Case 2
                If e.Command.UserData = "" Then
                    s = e.Command.Name
                Else
                    s = e.Command.UserData
                End If
                lblCommandName2.Text = "您点击的命令名称是：" & s
                Index = GridCommand2.FindRow(s, 0, "FCommandName", False, True, True)
                If Index >= 0 Then GridCommand2.ScrollToRow(Index)
        End Select
    End Sub


#End Region

End Class
