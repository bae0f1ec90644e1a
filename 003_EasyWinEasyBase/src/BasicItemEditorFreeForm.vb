' Implements a free-form editor window for one record of a configured item class, built around
' DataWindow1, which loads, edits, saves and navigates records. On load it reads the class's
' designed commands from t_itemcommand (localized through t_LanguageData when needed), turns them
' into toolbar commands, and packs their visibility, enable and protection rules into
' Command.Category for later evaluation. RecordChanged decides whether the shown record may be
' edited, taking the row lock and raising plug-in events through IEventHandler. cmdSave.Enabled
' doubles as the unsaved-changes flag, which every navigation, add, approve and close path checks
' first. An optional RecLocateGrid from the caller drives record order and is refreshed after
' saves and approvals.
Imports System.ComponentModel
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase.ModMain

<EditorBrowsable(EditorBrowsableState.Never)> _
Partial Public Class BasicItemEditorFreeForm
    ''' <summary>
    ''' Record ID opened at load; zero makes the form start a new record instead.
    ''' </summary>
    Friend OpenShowItemID As Integer
    ''' <summary>
    ''' View-only mode: when True, RecordChanged keeps the record read-only and the grid row buttons
    ''' stay hidden.
    ''' </summary>
    Friend ShowOnly As Boolean
    ''' <summary>
    ''' List grid supplied by the caller; when set, navigation follows its row order, batch printing
    ''' becomes available, and saves and approvals refresh its matching row.
    ''' </summary>
    Friend RecLocateGrid As EasyGrid
    ''' <summary>
    ''' Row index in RecLocateGrid chosen by GetItemID; the move handlers scroll the list grid to it
    ''' after loading the record.
    ''' </summary>
    Private _NewRow As Integer
    ''' <summary>
    ''' Query parameters from the last locate dialog, handed back to EasyWhere.GetWhere so the next
    ''' search starts from them.
    ''' </summary>
    Private FilterParameters As Easy.Win.EasyWhere.ParameterCollection

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Window size is saved as "width,height" (for example "800,600") only while the window is
    ''' Normal, so a maximized size is not stored as the normal one; the window state is saved
    ''' unless minimized, so reopening does not start minimized. Both keys carry the TemplateID.
    ''' </summary>
    Private Sub BasicItemEditorFreeForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If WindowState = FormWindowState.Normal Then
            EasyUser.SaveLocalValue("BasicFreeForm-Form-" & Me.DataWindow1.TemplateID, Me.Width & "," & Me.Height)
        End If
        If WindowState <> FormWindowState.Minimized Then
            EasyUser.SaveLocalValue("BasicFreeForm-WindowState-" & Me.DataWindow1.TemplateID, CStr(CInt(WindowState)))
        End If
    End Sub

    ''' <summary>
    ''' Copies the current row of the focused grid into DataWindow1's copy buffer, but only when
    ''' that grid allows editing.
    ''' </summary>
    Private Sub cmdCopyRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopyRow.Click
        If TypeOf (Me.DataWindow1.ActiveControl) Is EasyGrid Then
            Dim Grid As EasyGrid = CType(Me.DataWindow1.ActiveControl, EasyGrid)
            If Grid.AllowEditing Then
                Me.DataWindow1.GridCopyRow(Grid)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pastes the buffered row into the focused grid; GridEnterCell keeps this command disabled
    ''' when there is nothing to paste.
    ''' </summary>
    Private Sub cmdPasteRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPasteRow.Click
        If TypeOf (Me.DataWindow1.ActiveControl) Is EasyGrid Then
            Dim Grid As EasyGrid = CType(Me.DataWindow1.ActiveControl, EasyGrid)
            Me.DataWindow1.GridPasteRow(Grid)
        End If
    End Sub

    ''' <summary>
    ''' Routes buttons placed on the data window itself. DB_StateCommandName is tab-separated: field
    ''' 2 names the command and field 3, when present, names the target grid; with no grid name the
    ''' matching toolbar handler acts on the active grid.
    ''' </summary>
    Private Sub DataWindow1_ButtonClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.ButtonClickEventArges) Handles DataWindow1.ButtonClick
        ' LCase below makes command names case-insensitive, so "cmdSave" and "CMDSAVE" both match.
        Dim Caption As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 2)
        Select Case LCase(Caption)
            Case "cmdadd"
                e.Handled = True
                cmdAdd_Click(cmdAdd, Nothing)
            Case "cmdnewcopy"
                e.Handled = True
                cmdNewCopy_Click(cmdNewCopy, Nothing)
            Case "cmdsave"
                e.Handled = True
                cmdSave_Click(cmdSave, Nothing)
            Case "cmdaddrow"
                e.Handled = True
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                If GridName = "" Then
                    cmdAddRow_Click(cmdAddRow, Nothing)
                Else
                    Me.DataWindow1.GridAddRow(Me.DataWindow1.Grid(GridName))
                End If
            Case "cmdinsertrow"
                e.Handled = True
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                If GridName = "" Then
                    cmdInsertRow_Click(cmdInsertRow, Nothing)
                Else
                    Me.DataWindow1.GridInsertRow(Me.DataWindow1.Grid(GridName))
                End If
            Case "cmddeleterow"
                e.Handled = True
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                If GridName = "" Then
                    cmdDeleteRow_Click(cmdDeleteRow, Nothing)
                Else
                    Me.DataWindow1.GridDeleteRow(Me.DataWindow1.Grid(GridName))
                End If
            Case "cmdmoverowup"
                e.Handled = True
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                If GridName = "" Then
                    Me.DataWindow1.GridMoveRowUp()
                Else
                    Me.DataWindow1.GridMoveRowUp(Me.DataWindow1.Grid(GridName))
                End If
            Case "cmdmoverowdown"
                e.Handled = True
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                If GridName = "" Then
                    Me.DataWindow1.GridMoveRowDown()
                Else
                    Me.DataWindow1.GridMoveRowDown(Me.DataWindow1.Grid(GridName))
                End If
            Case "cmdcopyrow"
                e.Handled = True
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                If GridName = "" Then
                    cmdCopyRow_Click(cmdCopyRow, Nothing)
                Else
                    Me.DataWindow1.GridCopyRow(Me.DataWindow1.Grid(GridName))
                End If
            Case "cmdpasterow"
                e.Handled = True
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                If GridName = "" Then
                    cmdPasteRow_Click(cmdPasteRow, Nothing)
                Else
                    Me.DataWindow1.GridPasteRow(Me.DataWindow1.Grid(GridName))
                End If
            ' A named grid opens the layout dialog under the same
            ' "EasyBase-<TemplateID>-GridStyle-<table or name>" key that Load reads, so saved
            ' layouts are restored on the next open.
            Case "cmdgridset"
                Dim GridName As String = GetSubString(e.Button.DB_StateCommandName, vbTab, 3)
                Dim Grid As EasyGrid
                If GridName = "" Then
                    cmdGridSet_Click(cmdGridSet, Nothing)
                Else
                    Grid = Me.DataWindow1.Grid(GridName)
                End If
                If Not Grid Is Nothing Then
                    EasyUser.GridSet(Grid, "EasyBase-" & DataWindow1.TemplateID & "-GridStyle-" & IIf(Grid.UpdateTableName <> "", Grid.UpdateTableName, Grid.Name))
                End If
            Case "cmdmovetop"
                e.Handled = True
                cmdMoveTop_Click(cmdMoveTop, Nothing)
            Case "cmdmoveprior"
                e.Handled = True
                cmdMovePrior_Click(cmdMovePrior, Nothing)
            Case "cmdmovenext"
                e.Handled = True
                cmdMoveNext_Click(cmdMoveNext, Nothing)
            Case "cmdmoveend"
                e.Handled = True
                cmdMoveEnd_Click(cmdMoveEnd, Nothing)
            Case "cmdcheck"
                cmdCheck_Click(cmdCheck, Nothing)
            Case "cmduncheck"
                cmdUnCheck_Click(cmdUnCheck, Nothing)
            ' Any other name is looked up among the command holder's commands, including those
            ' created from t_itemcommand in Load; a synthetic click is then sent through
            ' C1CommandHolder1_CommandClick so designed commands get the same permission and
            ' expression checks as a toolbar click.
            Case Else
                Dim Command As C1.Win.C1Command.C1Command = Me.C1CommandHolder1.Commands(Caption)
                If Not Command Is Nothing Then
                    Dim ee As New C1.Win.C1Command.CommandClickEventArgs(Command, New C1.Win.C1Command.ClickEventArgs(CType(0, C1.Win.C1Command.ClickSourceEnum), Nothing, Nothing))
                    Me.C1CommandHolder1_CommandClick(Me.C1CommandHolder1, ee)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Keeps Paste Row enabled only when the entered grid is editable and already holds a copied
    ''' row (DB_CopyRow), so pasting into a read-only grid or from an empty buffer is not offered.
    ''' </summary>
    Private Sub DataWindow1_GridEnterCell(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles DataWindow1.GridEnterCell
        If e.Grid.AllowEditing AndAlso Not e.Grid.DB_CopyRow Is Nothing Then
            cmdPasteRow.Enabled = True
        Else
            cmdPasteRow.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the form for the template. Language texts first, then designed commands and toolbar
    ''' links, grid layouts, the plug-in load event and skin colors, and finally either the
    ''' requested record or a new one. Opening the record last means RecordChanged runs with the
    ''' commands already in place.
    ''' </summary>
    Private Sub BasicItemEditorFreeForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If EasyUser.IsDefaultLanguage = False Then '设置语言
            EasyUser.SetCommandLanguage("Basic.frmBasicItemEditFreeForm.ToolBar", Me.C1CommandHolder1)
            EasyUser.SetToolBarLanguage("Basic.frmBasicItemEditFreeForm.ToolBar", Me.C1ToolBar1)
            Me.stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
        End If
        Dim e1 As EventHandler.BasicDataEditorFormLoadEventArgs
        ' The BasicDataEditor wrapper around this form is what plug-in handlers and ModCommand
        ' receive.
        Dim de As New BasicDataEditor(Me)


        Dim dr As DataRow
        Dim Cmd As String
        ' Single quotes are doubled so TemplateID and the language name can sit inside SQL string
        ' literals; for example O'Brien becomes O''Brien.
        Dim SqlTemplateID As String = Replace(Me.DataWindow1.TemplateID, "'", "''")
        Dim SqlLanguage As String = Replace(EasyUser.Language, "'", "''")
        If EasyUser.IsDefaultLanguage Then
            Cmd = "Select * from t_itemcommand Where FItemClassID='" & SqlTemplateID & "' And FForm=1 And FUsed=1 And FCommandClass>=0 Order by FButtonIndex"
        Else
            ' Localized form: five left joins look up texts in t_LanguageData by keys shaped
            ' "t_itemcommand.<TemplateID>.<CommandName>.<field>", and isnull falls back to the
            ' base column when no translation exists, so the *_l columns are filled whenever the
            ' base text is.
            Cmd = "Select a.*,isnull(l.FText,a.FCommandText) as FCommandText_l,isnull(l2.FText,a.FButtonText) as FButtonText_l,isnull(l3.FText,a.FToolTipText) as FToolTipText_l,isnull(l4.FText,a.FContextMenuText) as FContextMenuText_l,isnull(l5.FText,a.FDisabledPrompt) as FDisabledPrompt_l from t_itemcommand a left outer join t_LanguageData l on 't_itemcommand." & SqlTemplateID & ".'+FCommandName+'.FCommandText'=l.FKey And l.FLanguageName='" & SqlLanguage & "' left outer join t_LanguageData l2 on 't_itemcommand." & SqlTemplateID & ".'+FCommandName+'.FButtonText'=l2.FKey And l2.FLanguageName='" & SqlLanguage & "' left outer join t_LanguageData l3 on 't_itemcommand." & SqlTemplateID & ".'+FCommandName+'.FToolTipText'=l3.FKey And l3.FLanguageName='" & SqlLanguage & "' left outer join t_LanguageData l4 on 't_itemcommand." & SqlTemplateID & ".'+FCommandName+'.FContextMenuText'=l4.FKey And l4.FLanguageName='" & SqlLanguage & "' left outer join t_LanguageData l5 on 't_itemcommand." & SqlTemplateID & ".'+FCommandName+'.FDisabledPrompt'=l5.FKey And l5.FLanguageName='" & SqlLanguage & "' Where a.FItemClassID='" & SqlTemplateID & "' And a.FForm=1 And a.FUsed=1 And a.FCommandClass>=0 Order by a.FButtonIndex"
        End If
        ' Rows arrive ordered by FButtonIndex, which sets the order in which toolbar links are
        ' inserted.
        Dim Tb As DataTable = CnnMain.GetDataTable(Cmd)
        For Each dr In Tb.Rows
            If DR("FCommandClass") >= 0 Then
                Dim Command As New C1.Win.C1Command.C1Command
                Command.Name = DR("FCommandName")
                If EasyUser.IsDefaultLanguage Then
                    Command.Text = DR("FCommandText")
                Else
                    If DR("FCommandText_l") <> "" Then
                        Command.Text = DR("FCommandText_l")
                    End If
                End If
                ' Category packs the command's rules as "Design:<class>|" TAB visible-expression
                ' TAB enabled-expression TAB disabled-prompt TAB protect-flag. CommandClick,
                ' CommandStateQuery and GridDoubleClick read these tab fields counted from 1, and
                ' read the class number with Val(Mid(...,8)), which stops at "|"; for
                ' "Design:6|..." that gives 6.
                Command.Category = "Design:" & DR("FCommandClass") & "|" & vbTab & DR("FVisibleExpress") & vbTab & DR("FEnabledExpress") & vbTab
                If EasyUser.IsDefaultLanguage Then
                    Command.Category &= DR("FDisabledPrompt")
                Else
                    If DR("FDisabledPrompt_l") <> "" Then
                        Command.Category &= DR("FDisabledPrompt_l")
                    Else
                        Command.Category &= DR("FDisabledPrompt")
                    End If
                End If
                Command.Category &= vbTab & DR("FProtect")
                Command.Visible = DR("FUsed")
                ' The stored icon bytes are decoded through a MemoryStream into a 16x16 icon.
                If Not IsDBNull(dr("FIcon")) Then
                    Dim by() As Byte = CType(dr("FIcon"), Byte())
                    Dim ms As New System.IO.MemoryStream(by)
                    Command.Icon = New Drawing.Icon(ms, 16, 16)
                    by = Nothing
                    ms = Nothing
                End If
                Me.C1CommandHolder1.Commands.Add(Command)

                ' A toolbar button is created only for commands with non-blank button text; other
                ' commands exist solely in the holder and can still be reached through data-window
                ' buttons.
                If Trim(DR("FButtonText")) <> "" Then
                    Dim CmdLink As New C1.Win.C1Command.C1CommandLink(Command)
                    If EasyUser.IsDefaultLanguage Then
                        CmdLink.Text = DR("FButtonText")
                        CmdLink.ToolTipText = DR("FToolTipText")
                    Else
                        If DR("FButtonText_l") <> "" Then
                            CmdLink.Text = DR("FButtonText_l")
                        End If
                        If DR("FToolTipText_l") <> "" Then
                            CmdLink.ToolTipText = DR("FToolTipText_l")
                        End If
                    End If
                    CmdLink.Delimiter = DR("FButtonDelimiter")
                    ' Without FButtonIndexName the link goes to position 0. With one,
                    ' ModCommand.C1ToolBar is called with that name and the link is inserted at
                    ' ModCommand.Index + 1, just after the position that call leaves in
                    ' ModCommand.Index.
                    Dim Index As Integer = 0
                    If DR("FButtonIndexName") <> "" Then
                        ModCommand.C1ToolBar(de, DR("FButtonIndexName"))
                        Index = ModCommand.Index + 1
                    End If
                    Me.C1ToolBar1.CommandLinks.Insert(Index, CmdLink)
                End If
            Else
                Dim Command As C1.Win.C1Command.C1Command = Me.C1CommandHolder1.Commands.Item(DR("FCommandName"))
                Command.Category = DR("FEnabledExpress") & vbTab
                If EasyUser.IsDefaultLanguage Then
                    Command.Category &= DR("FDisabledPrompt")
                Else
                    If DR("FDisabledPrompt_l") <> "" Then
                        Command.Category &= DR("FDisabledPrompt_l")
                    Else
                        Command.Category &= DR("FDisabledPrompt")
                    End If
                End If
            End If
        Next
        ' The command rows are copied into C1Command objects above, so the table can be released
        ' here.
        Tb.Dispose()
        Tb = Nothing

        ' Row-editing buttons appear only for editable forms that contain at least one grid;
        ' whether they are enabled is decided later by cmdNew, cmdNewCopy and RecordChanged.
        If ShowOnly = False AndAlso Me.DataWindow1.Grids.Count > 0 Then
            cmdAddRow.Visible = True
            cmdInsertRow.Visible = True
            cmdDeleteRow.Visible = True
            cmdCopyRow.Visible = True
            cmdPasteRow.Visible = True
            cmdGridSet.Visible = True
        End If

        ' The no-permission notice is kept in stbHelp.Tag, which RecordChanged appends to the
        ' window title.
        If Not Me.DataWindow1.Editable Then
            Me.stbHelp.Tag = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt2", "对不起，你没有修改") & Me.DataWindow1.TemplateName & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt3", "的权限！")
        End If

        ' The separator before the preview button is shown only when the form is not view-only.
        tlbPreview.Delimiter = Not ShowOnly

        For Each ob As Object In Me.DataWindow1.ControlsList
            If TypeOf (ob) Is EasyGrid Then
                ' Each grid restores the layout that grid settings store under
                ' "EasyBase-<TemplateID>-GridStyle-<update table, or the grid name without one>".
                EasyUser.ReadGridSetting(CType(ob, EasyGrid), "EasyBase-" & DataWindow1.TemplateID & "-GridStyle-" & IIf(ob.UpdateTableName <> "", ob.UpdateTableName, ob.Name))
            End If
        Next

        ' Lets plug-in handlers adjust the form once its commands and grid layouts exist, before
        ' any record is loaded.
        e1 = New EventHandler.BasicDataEditorFormLoadEventArgs
        e1._DataEditor = de
        e1._ItemClassID = Me.DataWindow1.TemplateID
        IEventHandler._BasicDataEditorFormLoad(de, e1)
        de = Nothing
        e1 = Nothing
        If EasyUser.Skin Is Nothing = False Then
            Me.C1CommandDock1.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1ToolBar1.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
            Me.StatusStrip1.BackColor = EasyUser.Skin.CommandBackColor
            ' ToArgb of -1 is opaque white (0xFFFFFFFF), so the skin's container color replaces
            ' the data window background only when that background is still white.
            If Me.DataWindow1.BackColor.ToArgb = -1 Then
                Me.DataWindow1.BackColor = EasyUser.Skin.ContainerBackColor
            End If
        End If

        ' Batch printing walks the rows of RecLocateGrid, so it is hidden when no list grid was
        ' supplied.
        If RecLocateGrid Is Nothing Then
            Me.cmdBatchPrint.Visible = False
        End If
        ' MoveToRecord loads the record and leads to RecordChanged, which sets editability and
        ' locking; a zero ID starts a new record instead.
        If OpenShowItemID <> 0 Then
            Me.DataWindow1.MoveToRecord(OpenShowItemID)
        Else
            cmdNew_Click(cmdNew, Nothing)
        End If
        ' Format printing defaults to on ("1") when no local value was saved for this template.
        Me.cmdUseFormatPrint.Checked = IIf(EasyUser.ReadLocalValue("EasyBase-" & Me.DataWindow1.TemplateID & "-UseFormatPrint", "1") = "1", True, False)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' cmdAdd remembers in UserData which add mode was used last ("New" or "NewCopy"), so the
    ''' shared toolbar button repeats that mode.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAdd.Click
        If cmdAdd.UserData = "NewCopy" Then
            cmdNewCopy_Click(cmdNewCopy, Nothing)
        Else
            cmdNew_Click(cmdNew, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Starts a blank record. The add permission is checked first, unsaved changes may be saved or
    ''' discarded, and a record held in Edit mode is unlocked before the form leaves it. Browse mode
    ''' is set before AddNew, and the grid row commands are enabled only when AddNew succeeds and
    ''' grids exist.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNew.Click
        If EasyUser.CheckEnabledBasicClass(DataWindow1.TemplateID, Operate1Enum.Add) = False Then
            Return
        End If
        ' AskSaveData returns False on Cancel or on a failed save, and the new record is then
        ' abandoned so the pending changes are kept.
        If cmdSave.Enabled Then If Not AskSaveData() Then Return
        If DataWindow1.OperateMode = OperateModeEnum.Edit Then
            EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
        End If
        With cmdAdd
            .ImageIndex = 0
            .UserData = "New"
            .ToolTipText = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.ToolBar.cmdNew.ToolTipText", "新增(Ctrl+A)")
        End With
        Me.Text = DataWindow1.TemplateName & "—" & EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.String1", "新增")
        DataWindow1.SetOperateMode(OperateModeEnum.Brow)
        If DataWindow1.AddNew() Then
            If DataWindow1.Grids.Count > 0 Then
                cmdAddRow.Enabled = True
                cmdDeleteRow.Enabled = True
                cmdInsertRow.Enabled = True
                cmdCopyRow.Enabled = True
                cmdPasteRow.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a new record copied from the current one by calling AddNew(True).
    ''' </summary>
    Private Sub cmdNewCopy_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNewCopy.Click
        If EasyUser.CheckEnabledBasicClass(DataWindow1.TemplateID, Operate1Enum.Add) = False Then
            Return
        End If
        If cmdSave.Enabled Then If Not AskSaveData() Then Return
        If DataWindow1.OperateMode = OperateModeEnum.Edit Then
            EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
        End If
        ' The form goes read-only while the copy is prepared and rows are trimmed.
        DataWindow1.SetReadOnly(True)
        Dim Grid As EasyGrid
        With DataWindow1.Grids
            ' A trailing row still in NewModified state on a grid that keeps default blank rows is
            ' only a placeholder, so it is removed before copying; otherwise the copy would carry
            ' an empty line.
            For Each Grid In DataWindow1.Grids
                If Grid.Rows.Count > 0 AndAlso Grid.DB_EditDefaultRows >= 0 AndAlso Grid.ItemState(Grid.Rows.Count - 1) = EasyGrid.ModifiedStateEnum.NewModified Then
                    Grid.Rows.Delete(Grid.Rows.Count - 1)
                End If
            Next
            With cmdAdd
                .ImageIndex = 1
                .UserData = "NewCopy"
                .ToolTipText = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.ToolBar.cmdNewCopy.ToolTipText", "复制新增(Ctrl+A)")
            End With
            Me.Text = DataWindow1.TemplateName & "—" & EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.String1", "新增")
            DataWindow1.SetOperateMode(OperateModeEnum.Brow)
            If DataWindow1.AddNew(True) Then
                ' .Count refers to DataWindow1.Grids through the enclosing With block.
                If .Count > 0 Then
                    cmdAddRow.Enabled = True
                    cmdDeleteRow.Enabled = True
                    cmdInsertRow.Enabled = True
                    cmdCopyRow.Enabled = True
                    cmdPasteRow.Enabled = True
                    ' After the copy, column expressions are expanded again and a grid left empty
                    ' gets one blank row when it keeps default rows, matching the setup
                    ' RecordChanged does for records in edit.
                    For Each Grid In DataWindow1.Grids
                        DataWindow1.ExplanGridColExpressionForExpand(Grid)
                        If Grid.Rows.Count = 0 AndAlso Grid.DB_EditDefaultRows >= 0 Then
                            Grid.Rows.Add()
                        End If
                    Next
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Asks whether to save pending changes. Yes returns the result of DataWindow1.Save, so a
    ''' failed save counts as not resolved. No cancels any grid edit in progress and returns True so
    ''' the caller can discard. Cancel returns False. Callers continue only on True.
    ''' </summary>
    Private Function AskSaveData() As Boolean
        Select Case MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt1", "数据已更改，是否保存？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Case MsgBoxResult.Yes
                Return DataWindow1.Save()
            Case MsgBoxResult.No
                If TypeOf (DataWindow1.ActiveControl) Is EasyGrid Then
                    ' Cancelling the active grid edit stops a half-typed cell from being committed
                    ' once the user has chosen to discard.
                    CType(DataWindow1.ActiveControl, EasyGrid).CancelEdit = True
                End If
                Return True
            Case MsgBoxResult.Cancel
                Return False
        End Select
    End Function

    ''' <summary>
    ''' On a successful save the unsaved flag is cleared and Edit(True) puts the saved record back
    ''' into editing; on failure cmdSave stays enabled so the changes still count as unsaved.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState2", "正在保存数据") & "..."
        If DataWindow1.Save Then
            cmdSave.Enabled = False
            DataWindow1.Edit(True)
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
    End Sub

    ''' <summary>
    ''' The four move handlers share one pattern: resolve pending changes, unlock a record held in
    ''' Edit mode, switch to read-only browse, load the target ID from GetItemID, then scroll the
    ''' list grid to _NewRow. Top and End load their ID without checking it, while Prior and Next
    ''' load only a positive ID.
    ''' </summary>
    Private Sub cmdMoveTop_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMoveTop.Click
        If cmdSave.Enabled Then
            If Not AskSaveData() Then
                Exit Sub
            Else
                ' After AskSaveData succeeds, the flag is cleared so the move does not ask again.
                cmdSave.Enabled = False
            End If
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState3", "正在读取数据") & "..."
        If DataWindow1.OperateMode = OperateModeEnum.Edit Then
            EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
        End If
        DataWindow1.SetReadOnly(True)
        DataWindow1.SetOperateMode(OperateModeEnum.Brow)
        DataWindow1.MoveToRecord(GetItemID("Top"))
        If Not RecLocateGrid Is Nothing Then
            RecLocateGrid.ScrollToRow(_NewRow)
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
    End Sub

    Private Sub cmdMovePrior_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMovePrior.Click
        If cmdSave.Enabled Then
            If Not AskSaveData() Then
                Exit Sub
            Else
                cmdSave.Enabled = False
            End If
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState3", "正在读取数据") & "..."

        If DataWindow1.OperateMode = OperateModeEnum.Edit Then
            EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
        End If
        ' A zero ID means there is no earlier record; GetItemID has already shown the message, and
        ' the current record stays loaded.
        Dim ItemID As Integer = GetItemID("Prior")
        If ItemID > 0 Then
            DataWindow1.SetReadOnly(True)
            DataWindow1.SetOperateMode(OperateModeEnum.Brow)
            DataWindow1.MoveToRecord(ItemID)
        End If
        If Not RecLocateGrid Is Nothing Then
            RecLocateGrid.ScrollToRow(_NewRow)
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
    End Sub

    Private Sub cmdMoveNext_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMoveNext.Click
        If cmdSave.Enabled Then
            If Not AskSaveData() Then
                Exit Sub
            Else
                cmdSave.Enabled = False
            End If
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState3", "正在读取数据") & "..."

        If DataWindow1.OperateMode = OperateModeEnum.Edit Then
            EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
        End If
        ' A zero ID means there is no later record; the current record stays loaded and is not
        ' reloaded.
        Dim ItemID As Integer = GetItemID("Next")
        If ItemID > 0 Then
            DataWindow1.SetReadOnly(True)
            DataWindow1.SetOperateMode(OperateModeEnum.Brow)
            DataWindow1.MoveToRecord(ItemID)
        End If
        If Not RecLocateGrid Is Nothing Then
            RecLocateGrid.ScrollToRow(_NewRow)
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
    End Sub

    Private Sub cmdMoveEnd_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMoveEnd.Click
        If cmdSave.Enabled Then
            If Not AskSaveData() Then
                Exit Sub
            Else
                cmdSave.Enabled = False
            End If
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState3", "正在读取数据") & "..."
        If DataWindow1.OperateMode = OperateModeEnum.Edit Then
            EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
        End If
        DataWindow1.SetReadOnly(True)
        DataWindow1.SetOperateMode(OperateModeEnum.Brow)
        DataWindow1.MoveToRecord(GetItemID("End"))
        If Not RecLocateGrid Is Nothing Then
            RecLocateGrid.ScrollToRow(_NewRow)
        End If
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
    End Sub

    ''' <summary>
    ''' Returns the FID to move to, or 0 when there is none. Without a list grid, the order is FID
    ''' order in UpdateTableName: Top and End take Min and Max, Prior takes the largest FID below
    ''' the current one, and Next the smallest above it. With IDs 10, 35, 42, 50 and current 42,
    ''' Prior gives 35 and Next gives 50. With a list grid, its row order is used and _NewRow
    ''' records the chosen row.
    ''' </summary>
    Private Function GetItemID(ByVal Direction As String) As Integer
        Dim ItemID As Integer
        If RecLocateGrid Is Nothing Then
            Dim Where As String
            Select Case Direction
                Case "Top"
                    ' IsNull turns the NULL returned by Min/Max on an empty result into 0, which
                    ' triggers the boundary message.
                    ItemID = IsNull(CnnMain.GetSingleValue("Select Min(FID) as FID From " & DataWindow1.UpdateTableName & Where), 0)
                    If ItemID = 0 Then
                        MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt3", "已到第一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                Case "Prior"
                    ItemID = IsNull(CnnMain.GetSingleValue("Select Max(FID) as FID From " & DataWindow1.UpdateTableName & Where & IIf(Where = "", " Where ", " And ") & "FID<" & DataWindow1.CurDataID), 0)
                    If ItemID = 0 Then
                        MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt3", "已到第一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                Case "Next"
                    ItemID = IsNull(CnnMain.GetSingleValue("Select Min(FID) as FID From " & DataWindow1.UpdateTableName & Where & IIf(Where = "", " Where ", " And ") & "FID>" & DataWindow1.CurDataID), 0)
                    If ItemID = 0 Then
                        MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt4", "已到最后一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                Case "End"
                    ItemID = IsNull(CnnMain.GetSingleValue("Select Max(FID) as FID From " & DataWindow1.UpdateTableName & Where), 0)
                    If ItemID = 0 Then
                        MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt4", "已到最后一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
            End Select
            ItemID = IIf(IsDBNull(ItemID), 0, ItemID)
        Else
            ' A stale _NewRow past the end of the list ends the lookup early; Return Nothing in an
            ' Integer function yields 0.
            If _NewRow >= RecLocateGrid.Rows.Count Then
                Return Nothing
            End If
            Select Case Direction
                Case "Top"
                    _NewRow = 0
                Case "Prior"
                    ' Prior stops at row 0 and Next stops at the last row. The Exit Function paths
                    ' return ItemID's default of 0 and leave _NewRow unchanged, so the caller
                    ' scrolls back to the row already shown.
                    If RecLocateGrid.Row <= 0 Then
                        MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt3", "已到第一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        Exit Function
                    Else
                        _NewRow = RecLocateGrid.Row - 1
                    End If
                Case "Next"
                    If RecLocateGrid.Row = RecLocateGrid.Rows.Count - 1 Then
                        MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt4", "已到最后一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        Exit Function
                    Else
                        _NewRow = RecLocateGrid.Row + 1
                    End If
                Case "End"
                    ' Example: with 5 list rows, End picks row 4, and Next from row 2 picks row 3;
                    ' the FID column of that row is returned.
                    _NewRow = RecLocateGrid.Rows.Count - 1
            End Select
            ItemID = RecLocateGrid.Item(_NewRow, "FID")
        End If
        Return ItemID
    End Function


    ''' <summary>
    ''' Shows an input hint in the status bar for editable multi-line text boxes (line breaks by
    ''' Ctrl+Enter) and for combo boxes (double-click or F2 for lookup).
    ''' </summary>
    Friend Sub DataWindow1_BaseItemEnter(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemEventArgs) Handles DataWindow1.BaseItemEnter
        If e.Editor.ReadOnly = False Then
            If (TypeOf (e.Editor) Is Easy.Win.Input.EasyTextBox AndAlso e.Editor.MultiLine) Then
                Me.stbHelp.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbHelp1", "Ctrl+回车键输入换行符")
            End If
            If TypeOf (e.Editor) Is Easy.Win.Input.EasyComboBox Then
                Me.stbHelp.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbHelp2", "请双击鼠标或按F2查找和管理相关信息")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the hint only for the editor kinds that set one, so other status text survives
    ''' leaving plain fields.
    ''' </summary>
    Friend Sub DataWindow1_BaseItemLeave(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemEventArgs) Handles DataWindow1.BaseItemLeave
        If TypeOf (e.Editor) Is Easy.Win.Input.EasyComboBox Or (TypeOf (e.Editor) Is Easy.Win.Input.EasyTextBox AndAlso e.Editor.MultiLine) Then
            Me.stbHelp.Text = ""
        End If
    End Sub

    Friend Sub DataWindow1_GridColEditorEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataWindow1.GridColEditorEnter
        Me.stbHelp.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbHelp2", "请双击鼠标或按F2查找和管理相关信息")
    End Sub

    Private Sub DataWindow1_GridColEditorLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataWindow1.GridColEditorLeave
        stbHelp.Text = ""
    End Sub

    ''' <summary>
    ''' A change to an editor bound for update (DB_Update) marks the record dirty by enabling
    ''' cmdSave, which is the flag that save prompts, navigation and approval read.
    ''' </summary>
    Private Sub DataWindow1_BaseItemTextChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemEventArgs) Handles DataWindow1.BaseItemTextChanged
        If e.Editor.DB_Update Then cmdSave.Enabled = True
    End Sub

    Private Sub DataWindow1_BaseItemValueChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemValueChangedEventArgs) Handles DataWindow1.BaseItemValueChanged
        If e.Editor.DB_Update Then cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs after a record is loaded and decides whether it may be edited. Editing requires
    ''' template edit rights and a form that is not view-only. The row must not be locked by someone
    ''' else, approval state is then considered, and finally BasicBeforeEdit handlers may veto. An
    ''' editable record is locked and put in Edit mode; otherwise it stays in browse mode with the
    ''' grid row commands disabled. The save flag is reset at the end because loading is not a user
    ''' change.
    ''' </summary>
    Private Sub DataWindow1_RecordChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataWindow1.RecordChanged
        Dim Editable As Boolean
        If DataWindow1.Editable AndAlso ShowOnly = False Then
            Dim LockCompName, LockMsg, LockOperator As String
            ' A lock counts as the user's own when the form has an FModifyDate editor and the
            ' lock's computer name and operator match this machine and the logged-in user, for
            ' example a lock left by an earlier session of the same user. In that case editing
            ' continues; otherwise the lock message goes into stbHelp.Tag and approval commands
            ' are disabled.
            If EasyUser.IsDataLocked(DataWindow1.UpdateTableName, DataWindow1.CurDataID, False, LockCompName, LockOperator, LockMsg) Then
                If DataWindow1.BaseItemEditor("FModifyDate") IsNot Nothing AndAlso LockCompName = Environment.MachineName AndAlso LockOperator = EasyUser.GetLoginUserRealName Then
                    Editable = True
                    Me.stbHelp.Tag = ""
                    cmdCheck.Enabled = True
                    cmdUnCheck.Enabled = True
                Else
                    Editable = False
                    Me.stbHelp.Tag = LockMsg
                    cmdCheck.Enabled = False
                    cmdUnCheck.Enabled = False
                End If
            Else
                Editable = True
                Me.stbHelp.Tag = ""
                cmdCheck.Enabled = True
                cmdUnCheck.Enabled = True
            End If
            If Editable Then
                ' With approval active and the record approved (Check_Editor value 1),
                ' EditableAfterCheck decides whether it may still be changed; unapproved records,
                ' or forms without a check editor, stay editable.
                If DataWindow1.CheckActive Then
                    If DataWindow1.Check_Editor Is Nothing = False Then
                        If DataWindow1.Check_Editor.Value = 1 Then
                            Editable = DataWindow1.EditableAfterCheck
                        Else
                            Editable = True
                        End If
                    Else
                        Editable = True
                    End If
                Else
                    Editable = True
                End If
            End If
            If Editable Then
                ' Plug-in handlers get the record ID and can set Cancel to keep it read-only;
                ' their answer also sets the approval commands.
                Dim e1 As New EventHandler.BasicBeforeEditEventArgs
                Dim de As New BasicDataEditor(Me)
                e1._DataEditor = de
                e1._ItemClassID = DataWindow1.TemplateID
                e1._ItemID = DataWindow1.CurDataID
                IEventHandler._BasicBeforeEdit(e1)
                Editable = Not e1.Cancel
                e1 = Nothing
                de = Nothing

                cmdCheck.Enabled = Editable
                cmdUnCheck.Enabled = Editable
            End If
            DataWindow1.SetReadOnly(Not Editable)

        Else
            Editable = False
        End If

        If Editable Then
            ' The lock taken here is released by navigation, new-record and approval handlers
            ' through UnLockData when they leave Edit mode, so those paths must keep that call.
            EasyUser.LockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
            DataWindow1.SetOperateMode(OperateModeEnum.Edit)
            Dim e1 As New EventHandler.BasicBeginEditEventArgs
            Dim de As New BasicDataEditor(Me)
            e1._DataEditor = de
            e1._ItemClassID = Me.DataWindow1.TemplateID
            e1._ItemID = Me.DataWindow1.CurDataID
            IEventHandler._BasicBeginEdit(Me, e1)
            de = Nothing
            e1 = Nothing

            If DataWindow1.Grids.Count > 0 Then
                cmdAddRow.Enabled = True
                cmdDeleteRow.Enabled = True
                cmdInsertRow.Enabled = True
                cmdCopyRow.Enabled = True
                cmdPasteRow.Enabled = True
                ' Empty grids that keep default rows get one blank row ready for entry, after
                ' their column expressions are expanded.
                For Each Grid As EasyGrid In DataWindow1.Grids
                    DataWindow1.ExplanGridColExpressionForExpand(Grid)
                    If Grid.Rows.Count = 0 AndAlso Grid.DB_EditDefaultRows >= 0 Then
                        Grid.Rows.Add()
                    End If
                Next
            End If
        Else
            DataWindow1.SetOperateMode(OperateModeEnum.Brow)
            cmdAddRow.Enabled = False
            cmdDeleteRow.Enabled = False
            cmdInsertRow.Enabled = False
            cmdCopyRow.Enabled = False
            cmdPasteRow.Enabled = False
        End If
        cmdSave.Enabled = False
        ' Approve is shown for unapproved records (value 0) and Unapprove for any other value, so
        ' only one of the pair is visible.
        If DataWindow1.Check_Editor Is Nothing = False Then
            If DataWindow1.Check_Editor.Value = 0 Then
                Me.cmdCheck.Visible = True
                Me.cmdUnCheck.Visible = False
            Else
                Me.cmdCheck.Visible = False
                Me.cmdUnCheck.Visible = True
            End If
        End If
        ' The title ends with stbHelp.Tag, which holds a lock or no-permission message when one
        ' applies, or an empty string.
        Me.Text = DataWindow1.TemplateName & "—" & EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.String2", "属性") & " " & Me.stbHelp.Tag
    End Sub

    ''' <summary>
    ''' Inserted, deleted or changed rows in a grid that saves back to the database (AllowUpdate)
    ''' mark the record dirty.
    ''' </summary>
    Private Sub DataWindow1_GridAfterInsertRow(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridAfterInsertRowEventArgs) Handles DataWindow1.GridAfterInsertRow
        If e.Grid.AllowUpdate Then cmdSave.Enabled = True
    End Sub

    Private Sub DataWindow1_GridAfterDeleteRow(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridAfterDeleteRowEventArgs) Handles DataWindow1.GridAfterDeleteRow
        If e.Grid.AllowUpdate Then cmdSave.Enabled = True
    End Sub

    Private Sub DataWindow1_GridItemChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemChangedEventArgs) Handles DataWindow1.GridItemChanged
        If e.Grid.AllowUpdate Then cmdSave.Enabled = True
    End Sub

    Private Sub DataWindow1_GridItemChangeEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles DataWindow1.GridItemChangeEdit
        If e.Grid.AllowUpdate Then cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows loading progress as filled/total rows, for example "250/1000...", until GridFillEnd
    ''' restores the ready text.
    ''' </summary>
    Private Sub DataWindow1_GridFilling(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridFillingEventArgs) Handles DataWindow1.GridFilling
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState3", "正在读取数据") & " " & e.FilledDataRowCount & "/" & e.DataRowCount & "..."
    End Sub

    Private Sub DataWindow1_GridFillEnd(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridEventArgs) Handles DataWindow1.GridFillEnd
        Me.stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
    End Sub

    Private Sub DataWindow1_ImageDataChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemEventArgs) Handles DataWindow1.ImageDataChanged
        If e.Editor.DB_Update Then cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Approves the current record. It refuses while changes are unsaved or the record is new,
    ''' because approval works on the stored record. ModBase.CheckItem validates the data before
    ''' BasicItemCheck runs; after success the lock is released and both the form and the list row
    ''' are reloaded to show the new state.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheck.Click
        If cmdSave.Enabled Or DataWindow1.OperateMode = OperateModeEnum.Add Then
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        Else
            If MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt10", "确定审批当前") & DataWindow1.TemplateName & "？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                If ModBase.CheckItem(DataWindow1, "", True, Nothing) Then
                    If ModBase.BasicItemCheck(DataWindow1.TemplateID, DataWindow1.CurDataID) Then
                        EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
                        DataWindow1.RefreshData()
                        If Not RecLocateGrid Is Nothing Then
                            RecLocateGrid.RetrieveRow(RecLocateGrid.Row, DataWindow1.UpdateTableName & ".FID", DataWindow1.CurDataID)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Revokes approval after confirmation. In browse mode the record may be locked by someone
    ''' else, and the IsDataLocked call with True stops the action in that case before
    ''' BasicItemUnCheck runs. On success the lock is dropped and the form and list row are
    ''' refreshed.
    ''' </summary>
    Private Sub cmdUnCheck_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnCheck.Click
        If MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt14", "确定反审批当前") & DataWindow1.TemplateName & "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
            If DataWindow1.OperateMode = OperateModeEnum.Brow Then
                Dim LockCompName, LockMsg, LockOperator As String
                If EasyUser.IsDataLocked(DataWindow1.UpdateTableName, DataWindow1.CurDataID, True, LockCompName, LockMsg, LockOperator) Then
                    Exit Sub
                End If
            End If
            If BasicItemUnCheck(DataWindow1.TemplateID, DataWindow1.CurDataID) Then
                EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
                DataWindow1.RefreshData()
                If Not RecLocateGrid Is Nothing Then
                    RecLocateGrid.RetrieveRow(RecLocateGrid.Row, DataWindow1.UpdateTableName & ".FID", DataWindow1.CurDataID)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the caller's list in step with saves: an added record gets a new list row filled by
    ''' looking up "&lt;UpdateTableName&gt;.FID" = DataID, and an edited one refreshes the current
    ''' list row.
    ''' </summary>
    Private Sub DataWindow1_AfterSave(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.AfterSaveEventArgs) Handles DataWindow1.AfterSave
        If Not RecLocateGrid Is Nothing Then
            If e.AddOrEdit = AddOrEditEnum.Add Then
                If Not RecLocateGrid Is Nothing Then
                    RecLocateGrid.RetrieveRow(RecLocateGrid.Rows.Insert(), DataWindow1.UpdateTableName & ".FID", e.DataID)
                End If
            Else
                If Not RecLocateGrid Is Nothing Then
                    RecLocateGrid.RetrieveRow(RecLocateGrid.Row, DataWindow1.UpdateTableName & ".FID", e.DataID)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares a new record. When it is not a copy, FParentID is set from DataWindow1.ParentID and
    ''' any pending InitParas are applied. Both steps run before approval command visibility is
    ''' reset for the new record.
    ''' </summary>
    Private Sub DataWindow1_BeginAddNew(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BeginAddNewEventArgs) Handles DataWindow1.BeginAddNew
        If ShowOnly = False AndAlso DataWindow1.Grids.Count > 0 Then
            cmdAddRow.Visible = True
            cmdDeleteRow.Visible = True
        End If
        If e.IsCopy = False Then
            Dim EditorControl As Object = DataWindow1.BaseItemEditor("FParentID")
            If Not EditorControl Is Nothing Then
                EditorControl.Value = DataWindow1.ParentID
                ' Setting the parent value can raise BaseItemValueChanged, which would mark the
                ' record dirty; clearing cmdSave.Enabled stops an untouched new record from
                ' prompting for save.
                cmdSave.Enabled = False
            End If

            ' InitParas are applied once and then cleared, so a later new record in the same form
            ' starts without them.
            If Not InitParas Is Nothing Then
                Dim P As Easy.Win.EasyWhere.InitPara
                Dim Grid As EasyGrid
                Dim GridName As String
                For Each P In InitParas
                    If P.ParaType = Easy.Win.EasyWhere.InitParaType.BaseField Then
                        DataWindow1.BaseItemValue(P.FieldName) = P.Value
                    Else
                        ' Grid parameters may name the grid with or without a "grid." prefix
                        ' (case-insensitive): "Grid.Details" and "Details" both target the grid
                        ' named Details.
                        If LCase(Microsoft.VisualBasic.Left(P.FieldName, 5)) = "grid." Then
                            GridName = Mid(P.FieldName, 6)
                        Else
                            GridName = P.FieldName
                        End If
                        Grid = DataWindow1.Grid(GridName)
                        If Not Grid Is Nothing Then
                            ' A grid parameter may carry a DataTable or a string, and each is
                            ' passed to the matching MiriBex.FillGrid overload.
                            If TypeOf (P.Value) Is DataTable Then
                                MiriBex.FillGrid(Grid, CType(P.Value, DataTable))
                            Else
                                MiriBex.FillGrid(Grid, CStr(P.Value))
                            End If
                        End If
                    End If
                Next
                InitParas = Nothing
            End If
        End If
        If DataWindow1.CheckActive Then
            If DataWindow1.Check_Editor Is Nothing = False Then
                cmdCheck.Visible = True
                cmdUnCheck.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles format printing and stores it per template as "1" or "0"; Load reads this value back
    ''' with "1" as the default.
    ''' </summary>
    Private Sub cmdUseFormatPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUseFormatPrint.Click
        cmdUseFormatPrint.Checked = Not cmdUseFormatPrint.Checked
        EasyUser.SaveLocalValue("EasyBase-" & Me.DataWindow1.TemplateID & "-UseFormatPrint", CStr(IIf(cmdUseFormatPrint.Checked, 1, 0)))
    End Sub


    ''' <summary>
    ''' Evaluates the FEnabledExpress stored for a command of this form (FForm=1) against the
    ''' current record after substituting system parameters. An empty expression allows the command.
    ''' A false result shows the stored FDisabledPrompt when there is one and returns False.
    ''' </summary>
    Private Function CheckEnabledExpress(ByVal CommandName As String) As Boolean
        Dim EnabledExpress As String = CnnMain.GetSingleValue("Select FEnabledExpress from t_ItemCommand Where FItemClassID='" & Replace(DataWindow1.TemplateID, "'", "''") & "' And FForm=1 And FCommandName='" & Replace(CommandName, "'", "''") & "'")
        If EnabledExpress <> "" Then
            If Not DataWindow1.ExecuteExpression(EasyWhere.SetSysPara(EnabledExpress)) Then
                Dim DisabledPrompt As String = CnnMain.GetSingleValue("Select FDisabledPrompt from t_ItemCommand Where FItemClassID='" & Replace(DataWindow1.TemplateID, "'", "''") & "' And FForm=1 And FCommandName='" & Replace(CommandName, "'", "''") & "'")
                If DisabledPrompt <> "" Then
                    MsgBox(DisabledPrompt, MsgBoxStyle.Information, "提示")
                End If
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Preview needs a saved record and passes the cmdPrint enable rule. PrintFormatSel returns
    ''' Nothing when cancelled, an empty string to preview the data window's own layout, or a format
    ''' name to render through PrintBasicItem. The dialog's last argument is the inverse of the Use
    ''' Format Print setting.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        If DataWindow1.OperateMode = OperateModeEnum.Add Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt2", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If Not CheckEnabledExpress("cmdPrint") Then Exit Sub
        Dim S As String = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Basic, DataWindow1.TemplateID, , , Not Me.cmdUseFormatPrint.Checked)
        If Not IsNothing(S) Then
            If S = "" Then
                EasyPrint.Preview("EasyBase-" & DataWindow1.TemplateID, DataWindow1, DataWindow1.TemplateName)
            Else
                PrintBasicItem(DataWindow1.TemplateID, DataWindow1.CurDataID, S, ExportTypeEnum.Preview, True, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as preview but sends the output to the printer; a cancelled format choice prints
    ''' nothing.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        If DataWindow1.OperateMode = OperateModeEnum.Add Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt2", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If Not CheckEnabledExpress("cmdPrint") Then Exit Sub
        Dim S As String = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Basic, DataWindow1.TemplateID, , , Not Me.cmdUseFormatPrint.Checked)
        If Not IsNothing(S) Then
            If S = "" Then
                EasyPrint.Print("EasyBase-" & DataWindow1.TemplateID, DataWindow1, DataWindow1.TemplateName)
            Else
                PrintBasicItem(DataWindow1.TemplateID, DataWindow1.CurDataID, S, ExportTypeEnum.Print, True, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints a range of records from the list grid with one chosen format. The two NumericUpDown
    ''' values are inclusive row indexes in RecLocateGrid, so 2 to 4 prints the FIDs of rows 2, 3
    ''' and 4. Nothing prints when the dialog is cancelled or no format name is returned.
    ''' </summary>
    Private Sub cmdBatchPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBatchPrint.Click
        If DataWindow1.OperateMode = OperateModeEnum.Add Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt2", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If Not CheckEnabledExpress("cmdPrint") Then Exit Sub
        Dim F As New frmBatchPrint
        F.Grid = RecLocateGrid
        If F.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim S As String = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Basic, DataWindow1.TemplateID)
            If S <> "" Then
                Dim IDi, IDi2, i As Integer
                IDi = CType(F.NumericUpDown1.Value, Integer)
                IDi2 = CType(F.NumericUpDown2.Value, Integer)
                For i = IDi To IDi2
                    PrintBasicItem(DataWindow1.TemplateID, RecLocateGrid.Item(i, "FID"), S, ExportTypeEnum.Print, False, "")
                Next
            End If
        End If
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub cmdAddRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddRow.Click
        DataWindow1.GridAddRow()
    End Sub

    Private Sub cmdInsertRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInsertRow.Click
        DataWindow1.GridInsertRow()
    End Sub

    Private Sub cmdDeleteRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteRow.Click
        DataWindow1.GridDeleteRow()
    End Sub

    ''' <summary>
    ''' Runs designed and user commands. For "Design:" commands, tab field 5 "True" requires command
    ''' permission, and a false enable expression (field 3) shows the field-4 prompt and stops.
    ''' Plug-in handlers come next and can mark the click handled. Otherwise a class above 0 runs
    ''' through ModBase.DoEditorFormCommandClass, and classes 6 and 7 also refresh the current list
    ''' row. "User:" commands check the extension right named after the prefix and go to the
    ''' handlers only.
    ''' </summary>
    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        If Microsoft.VisualBasic.Left(e.Command.Category, 7) = "Design:" Then
            If GetSubString(e.Command.Category, vbTab, 5) = "True" Then
                If EasyUser.CheckEnabledBasicCommand(DataWindow1.TemplateID, 1, e.Command.Name, True) = False Then
                    Exit Sub
                End If
            End If
            Dim ExecuteOK As String = GetSubString(e.Command.Category, vbTab, 3)
            If ExecuteOK <> "" AndAlso Not DataWindow1.ExecuteExpression(EasyWhere.SetSysPara(ExecuteOK)) Then
                If GetSubString(e.Command.Category, vbTab, 4) <> "" Then
                    MsgBox(GetSubString(e.Command.Category, vbTab, 4), MsgBoxStyle.Information, "提示")
                End If
                Exit Sub
            End If
            Dim e1 As New EventHandler.BasicDataEditorCommandClickEventArgs
            e1._ItemClassID = DataWindow1.TemplateID
            e1._ItemID = CType(DataWindow1.CurDataID, Integer)
            e1._CommandName = e.Command.Name
            Dim de As New BasicDataEditor(Me)
            e1._DataEditor = de

            IEventHandler._BasicDataEditorCommandClick(Me, e1)
            If e1.Handled Then
                e1 = Nothing
                Exit Sub
            End If
            e1 = Nothing

            ' Val reads the digits after "Design:" and stops at "|", so "Design:6|..." gives class
            ' 6; a class of 0 leaves the command to the plug-in handlers alone.
            Dim [Class] As Short = Val(Mid(e.Command.Category, 8))
            If [Class] > 0 Then
                ModBase.DoEditorFormCommandClass(Me.DataWindow1.TemplateID, de, e.Command, e.Command.Name, [Class])
                If [Class] = 6 OrElse [Class] = 7 Then
                    If Not Me.RecLocateGrid Is Nothing Then
                        Me.RecLocateGrid.RetrieveRow(Me.RecLocateGrid.Row, Me.DataWindow1.UpdateTableName & ".FID", Me.DataWindow1.CurDataID)
                    End If
                End If
            End If

            de = Nothing
        ElseIf Microsoft.VisualBasic.Left(e.Command.Category, 5) = "User:" Then
            Dim Categroy As String = Microsoft.VisualBasic.Mid(e.Command.Category, 6)
            If Categroy <> "" Then
                If EasyUser.CheckEnabledExtend(Categroy) = False Then
                    Exit Sub
                End If
            End If
            Dim e1 As New EventHandler.BasicDataEditorCommandClickEventArgs
            Dim de As New BasicDataEditor(Me)
            e1._DataEditor = de
            e1._ItemClassID = DataWindow1.TemplateID
            e1._ItemID = CType(DataWindow1.CurDataID, Integer)
            e1._CommandName = e.Command.Name
            IEventHandler._BasicDataEditorCommandClick(Me, e1)
            e1 = Nothing
            de = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closing with unsaved changes prompts to save: Yes keeps the form open if the save fails, No
    ''' closes without saving, and Cancel keeps it open.
    ''' </summary>
    Private Sub BasicItemEditorFreeForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If cmdSave.Enabled Then
            Select Case MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StringFolder.Prompt1", "数据已更改，是否保存？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Case MsgBoxResult.Yes
                    e.Cancel = Not DataWindow1.Save()
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub cmdPrintMenu_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintMenu.Click
        cmdPrint_Click(cmdPrint, e)
    End Sub

    ''' <summary>
    ''' Finds a record by query. After pending changes are resolved, the query dialog is opened with
    ''' the last parameters. The first FID matching the returned where clause is loaded in browse
    ''' mode, and the list grid scrolls to that FID when it holds it. The parameters are kept for
    ''' the next search even when nothing matches.
    ''' </summary>
    Private Sub cmdLocate_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        If cmdSave.Enabled Then
            If Not AskSaveData() Then
                Exit Sub
            Else
                cmdSave.Enabled = False
            End If
        End If
        If EasyWhere.GetWhere(Me.DataWindow1.TemplateID, Easy.Win.EasyWhere.QueryTypeEnum.Basic, FilterParameters) Then
            Dim ItemID As Integer = CnnMain.GetSingleValue("Select top 1 FID from " & DataWindow1.UpdateTableName & IIf(EasyWhere.WhereString = "", "", " Where " & EasyWhere.WhereString))
            FilterParameters = EasyWhere.Parameters
            If ItemID > 0 Then
                If DataWindow1.OperateMode = OperateModeEnum.Edit Then
                    EasyUser.UnLockData(DataWindow1.UpdateTableName, DataWindow1.CurDataID)
                End If
                stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState3", "正在读取数据") & "..."
                DataWindow1.SetReadOnly(True)
                DataWindow1.SetOperateMode(OperateModeEnum.Brow)
                DataWindow1.MoveToRecord(ItemID)
                If Not RecLocateGrid Is Nothing Then
                    ' FindRow returns a negative index when the FID is not in the list, and the
                    ' list is then left where it was.
                    Dim i As Integer = RecLocateGrid.FindRow(ItemID, 0, "FID")
                    If i >= 0 Then
                        RecLocateGrid.ScrollToRow(i)
                    End If
                End If
                stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemEditFreeForm.StatusBar.stbState", "就绪")
            Else
                MsgBox(EasyUser.GetLanguageText("Basic.frmPointFind.Prompt1", "没有找到匹配的信息行！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If

    End Sub

    ''' <summary>
    ''' The download-all item is shown in the print menu only when the template has downloadable
    ''' documents.
    ''' </summary>
    Private Sub cmdPrintMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrintMenu.Popup
        cmdDownloadAllDoc.Visible = ModBase.HaveDownloadableDoc(DataWindow1.TemplateID)
    End Sub

    Private Sub cmdDownloadAllDoc_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDownloadAllDoc.Click
        ' A CurDataID of 0 means the record has not been saved yet, so there are no documents to
        ' download.
        If DataWindow1.CurDataID = 0 Then
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ModBase.DownloadAllDoc(DataWindow1.TemplateID, DataWindow1.CurDataID)
    End Sub

    ''' <summary>
    ''' The state query of cmdSave serves as a refresh point for designed commands: each "Design:"
    ''' command's visibility follows its field-2 expression. Its enabled state follows the field-3
    ''' expression only when there is no disabled prompt, so commands with a prompt stay clickable
    ''' and CommandClick can explain why they are refused.
    ''' </summary>
    Private Sub cmdSave_CommandStateQuery(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles cmdSave.CommandStateQuery
        Dim cd As C1.Win.C1Command.C1Command
        For Each cd In Me.C1CommandHolder1.Commands
            If Microsoft.VisualBasic.Left(cd.Category, 7) = "Design:" Then
                Dim S As String = GetSubString(cd.Category, vbTab, 2)
                If S <> "" Then
                    cd.Visible = Me.DataWindow1.ExecuteExpression(S)
                End If
                S = GetSubString(cd.Category, vbTab, 3)
                If S <> "" AndAlso GetSubString(cd.Category, vbTab, 4) = "" Then
                    cd.Enabled = Me.DataWindow1.ExecuteExpression(S)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the layout dialog for the active grid under the same key Load restores from.
    ''' </summary>
    Private Sub cmdGridSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        Dim Grid As EasyGrid = Me.DataWindow1.GetActiveGrid(False)
        If Not Grid Is Nothing Then
            EasyUser.GridSet(Grid, "EasyBase-" & DataWindow1.TemplateID & "-GridStyle-" & IIf(Grid.UpdateTableName <> "", Grid.UpdateTableName, Grid.Name))
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a grid cell can run a designed lookup command. The matching command is found
    ''' once per grid and cached in Grid.Script as "&lt;command name&gt; TAB &lt;class&gt;"; an
    ''' empty Script means no match, so the search is not repeated. The cached command runs through
    ''' DoEditorFormCommandClass only while it is enabled.
    ''' </summary>
    Private Sub DataWindow1_GridDoubleClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles DataWindow1.GridDoubleClick
        If IsNothing(e.Grid.Script) Then
            e.Grid.Script = ""
            For Each cd As C1.Win.C1Command.C1Command In Me.C1CommandHolder1.Commands
                If Microsoft.VisualBasic.Left(cd.Category, 7) = "Design:" Then
                    Dim C As Short = Val(Mid(cd.Category, 8))
                    ' Classes 1 and 3 keep their double-click flag in FCommandDefined field 4 or
                    ' field 7 respectively; a flag of "1" qualifies the command.
                    If C = 1 OrElse C = 3 Then
                        Dim S As String = CnnMain.GetSingleValue("Select FCommandDefined from t_itemcommand Where FItemClassID='" & Replace(DataWindow1.TemplateID, "'", "''") & "' And FCommandName='" & Replace(cd.Name, "'", "''") & "'")
                        If GetSubString(S, vbTab, IIf(C = 1, 4, 7)) = "1" Then
                            ' The part of field 3 before the first "." is compared,
                            ' case-insensitively, with the double-clicked column name:
                            ' "Detail.FItemID" matches column "detail". A later matching command
                            ' overwrites an earlier one in the cache.
                            Dim Editor As String = GetSubString(S, vbTab, 3)
                            Dim i As Integer = InStr(Editor, ".")
                            If i > 0 Then
                                Editor = Microsoft.VisualBasic.Left(Editor, i - 1)
                                If LCase(e.Name) = LCase(Editor) Then
                                    e.Grid.Script = cd.Name & vbTab & CStr(C)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If e.Grid.Script <> "" Then
            Dim CommandName As String = GetSubString(e.Grid.Script, vbTab, 1)
            If C1CommandHolder1.Commands.Item(CommandName).Enabled Then
                Dim de As New BasicDataEditor(Me)
                ModBase.DoEditorFormCommandClass(Me.DataWindow1.TemplateID, de, Nothing, CommandName, GetSubString(e.Grid.Script, vbTab, 2))
                de = Nothing
            End If
        End If
    End Sub
End Class
