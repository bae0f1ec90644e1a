' Runs the approval side of a document-pack form. Every file or bill assigned to the current user
' is matched on the checker string "G" & GroupID & "U" & UserID against FCheckerID. Grid rows
' assigned to the user are shown in blue, and the check panel is shown editable, read-only or
' hidden depending on a file's check state. Bill events are filtered to windows whose tree node
' links back to the sending form, and they are vetoed when the pack is read-only, the document is
' not editable, or the bill is under examination. After each approval the user is taken to the
' next pending item; when there is none, the task message is finished and the form closes.
Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after the check panel finishes an approval step. It looks for the next pending item in
    ''' this order: a bill or report awaiting this user, then a grid file awaiting this user. If
    ''' neither exists, it closes out the task and the form.
    ''' </summary>
    Private Sub DocCheckPnl1_Process(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocCheckPnl1.Process
        Dim DocInfoID As String
        Dim Nodes() As TreeNode
        Dim Row As Integer
        ' The panel's Tag is the sender stored by ShowBillCheckState. A bill manager form means
        ' the approval came from a bill window, so the file grid is left alone.
        Select Case True
            Case TypeOf sender.Tag Is Easy.Win.MiriBex.BillManagerForm
            Case Else
                ' Reloads the processed row so its new checker and state show. It is then reset to
                ' black, undoing the blue that GridFiles_RetrieveEnd gave it.
                GridFiles.RetrieveRow(GridFiles.Row, "FFileID")
                GridFiles.Rows(GridFiles.Row).Style.ForeColor = Color.Black
        End Select
        ' Only Bill or Report files still in the Examing state and assigned to this user qualify.
        ' The returned FDocInfoID is also the tree-node name searched for below.
        DocInfoID = CStr(ModMain.Cnn.GetSingleValue("Select FDocInfoID from t_OA_Files Where FDocPackID='" & Replace(DocPackID, "'", "''") & "' And (FFileType='Bill' Or FFileType='Report') And FCheckState='Examing' And FCheckerID='G" & ModMain.GroupID & "U" & ModMain.UserID & "'"))
        If DocInfoID <> "" Then
            C1DockingTab1.SelectedIndex = 0
            ' Searches the whole tree, including child nodes. Tree node names are DocInfoIDs,
            ' which is the same name the bill handlers read through Tag.Name.
            Nodes = tvwFuncDoc.Nodes.Find(DocInfoID, True)
            If Nodes.Length > 0 Then
                tvwFuncDoc.SelectedNode = Nodes(0)
            End If
        Else
            Row = GridFiles.FindRow("G" & ModMain.GroupID & "U" & ModMain.UserID, 0, "FCheckerID", False, True, True)
            If Row >= 0 Then
                C1DockingTab1.SelectedIndex = 1
                GridFiles.ScrollToRow(Row)
                ' Calls the grid's mouse-down handler directly with Nothing as the event args, so
                ' that handler must not depend on them.
                GridFiles_MouseDown(GridFiles, Nothing)
            Else
                ' AndAlso skips the query when there is no task message. The message is marked
                ' Finish only when its type is Examing, and the task grid is then refreshed.
                If TaskMsgID <> "" AndAlso ModMain.Cnn.GetSingleValue("Select FMsgType from t_OA_TaskMsg Where FTaskMsgID='" & Replace(TaskMsgID, "'", "''") & "'") = "Examing" Then
                    ModMain.Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FTaskMsgID='" & Replace(TaskMsgID, "'", "''") & "'")
                    ModMain.RefreshTaskMsgGrid()
                End If
                Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints blue each row whose checker is the current user. For example, user 5 in group 2
    ''' matches FCheckerID "G2U5".
    ''' </summary>
    Private Sub GridFiles_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridFiles.RetrieveEnd
        For i As Integer = 0 To GridFiles.Rows.Count - 1
            If GridFiles.Item(i, "FCheckerID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "G" & ModMain.GroupID & "U" & ModMain.UserID Then
                GridFiles.Rows(i).Style.ForeColor = Color.Blue
            End If
        Next
    End Sub

    ''' <summary>
    ''' Decides the check panel's mode from the file's current checker and state. IsNull in the
    ''' query turns NULL columns into "", so the comparisons below never meet DBNull. When no row is
    ''' found, the panel and splitter are hidden.
    ''' </summary>
    Private Sub ShowBillCheckState(ByVal sender As Object, ByVal DocInfoID As String, ByVal FileID As String, Optional ByVal Prompt As Boolean = True)
        Dim FileRow As DataRow = ModMain.Cnn.GetSingleRow("Select IsNull(FCheckerID,'') as FCheckerID,IsNull(FCheckState,'') as FCheckState from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'")
        If FileRow IsNot Nothing Then
            ' The current user is the checker, so the panel is initialised with False and the user
            ' can act on it.
            If FileRow("FCheckerID") = "G" & ModMain.GroupID & "U" & ModMain.UserID Then
                DocCheckPnl1.Visible = True
                ' Stores the sender so DocCheckPnl1_Process can later tell a bill window apart
                ' from the file grid.
                DocCheckPnl1.Tag = sender
                DocCheckPnl1.FileID = FileID
                DocCheckPnl1.DocInfoID = DocInfoID
                DocCheckPnl1.Init(False)
                Splitter2.Visible = True
            ElseIf FileRow("FCheckState") = "" Or FileRow("FCheckState") = "NotExamine" Then
                Splitter2.Visible = False
                DocCheckPnl1.Visible = False
            Else
                DocCheckPnl1.Visible = True
                DocCheckPnl1.Tag = sender
                DocCheckPnl1.FileID = FileID
                DocCheckPnl1.DocInfoID = DocInfoID
                ' Any other state, for example Examing under another user or an already finished
                ' check, gets the panel initialised with True.
                DocCheckPnl1.Init(True)
                Splitter2.Visible = True
                ' BillEvent_RecordChanged passes Prompt as False, so moving between records never
                ' pops this message.
                If Prompt AndAlso FileRow("FCheckState") = "Examing" Then
                    MsgBox("当前数据正在由 " & ModMain.GetOrgDesc(CStr(ModMain.Cnn.GetSingleValue("Select FCheckerID from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'"))) & " 审批，您不能修改！", MsgBoxStyle.Information, "提示")
                End If
            End If
        Else
            Splitter2.Visible = False
            DocCheckPnl1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the check panel whenever a bill window linked to this form moves to another
    ''' record.
    ''' </summary>
    Private Sub BillEvent_RecordChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.RecordChangedEventArgs) Handles BillEvent.RecordChanged
        ' The window's Tag is the tree node that opened it, and the node's Tag is the bill form.
        ' This filter keeps bill windows opened elsewhere from affecting this form.
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            ' File IDs take the form bill type, hyphen, bill ID; for example type "PO" and bill 12
            ' give "PO-12".
            Dim FileID As String = CStr(e.DataWindow.BaseItemValue("FBillType") & "-" & e.BillID)
            ShowBillCheckState(sender, CStr(e.DataWindow.Tag.Name), FileID, False)
        End If
    End Sub

    Private Sub ReportEvent_BeforeLoad(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.LoadEventArgs) Handles ReportEvent.BeforeLoad
        ' Only the report whose ID matches tvwFuncDoc.Tag belongs to the node being processed. The
        ' report form is stored on CurProcNode so it can later be matched as a sender.
        If e.ReportID = tvwFuncDoc.Tag Then
            CurProcNode.Tag = sender
            If e.ReportID = "TaskFinishState" Then
                ' The TaskFinishState report is limited to this pack by passing DocPackID as its
                ' @TaskID filter.
                ModMain.EasyReport.FilterParameters(CType(sender, Easy.Win.EasyReport.ReportForm))("@TaskID").Value = DocPackID
            End If
        End If
    End Sub

    Private Sub cmdPowerSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPowerSet.Click
        ' Only the file's creator may open share settings. tvwFiles must have a selected node
        ' here.
        If ModMain.Cnn.GetSingleValue("Select FCreatorID from t_OA_Files Where FFileID='" & Replace(tvwFiles.SelectedNode.Name, "'", "''") & "'") = "G" & ModMain.GroupID & "U" & ModMain.UserID Then
            Dim frm As New frmSetFileShare
            frm.FileID = tvwFiles.SelectedNode.Name
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Else
            MsgBox("只有公文所有者才能对其设置权限！", MsgBoxStyle.Exclamation, "提示")
        End If
    End Sub

    ''' <summary>
    ''' Rejects an edit in three checks, in order: the pack is read-only, the document is marked not
    ''' editable for this function, or the bill is under examination.
    ''' </summary>
    Private Sub BillEvent_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.BeforeEdit
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            If isReadOnly Then
                e.Cancel = True
                MsgBox("卷宗只读！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            ' FEditable is converted implicitly to Boolean, so a False value cancels the edit.
            If Not ModMain.Cnn.GetSingleValue("Select FEditable from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(CStr(e.DataWindow.Tag.Name), "'", "''") & "'") Then
                MsgBox("卷宗不能修改！", MsgBoxStyle.Exclamation, "提示")
                e.Cancel = True
                Exit Sub
            End If
            Dim FileID As String = CStr(e.DataWindow.BaseItemValue("FBillType") & "-" & e.BillID)
            ' Any row with this file ID in the Examing state blocks editing. The message names the
            ' current checker.
            If ModMain.Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "' And FCheckState = 'Examing'") > 0 Then
                MsgBox("当前数据正在由 " & ModMain.GetOrgDesc(CStr(ModMain.Cnn.GetSingleValue("Select FCheckerID from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'"))) & " 审批，您不能修改！", MsgBoxStyle.Information, "提示")
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike BeforeUnCheck, this handler checks only the examination state, not read-only or
    ''' editability.
    ''' </summary>
    Private Sub BillEvent_BeforeUnCheck1(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BeforeUnCheckEventArgs) Handles BillEvent.BeforeUnCheck1
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            Dim FileID As String = CStr(e.DataWindow.BaseItemValue("FBillType") & "-" & e.BillID)
            If ModMain.Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "' And FCheckState = 'Examing'") > 0 Then
                MsgBox("当前数据正在由 " & ModMain.GetOrgDesc(CStr(ModMain.Cnn.GetSingleValue("Select FCheckerID from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'"))) & " 审批，您不能修改！", MsgBoxStyle.Information, "提示")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub cmdRefer_CommandStateQuery(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles cmdRefer.CommandStateQuery
        ' Refer, set-into-pack and delete share one enabled state: they are off when the grid is
        ' empty or the pack is read-only.
        cmdRefer.Enabled = If(GridFiles.Rows.Count <= 0 OrElse isReadOnly, False, True)
        cmdSetIntoPack.Enabled = cmdRefer.Enabled
        cmdDelete.Enabled = cmdRefer.Enabled
    End Sub

    ''' <summary>
    ''' Applies the same read-only and editability gates as editing, but without the examination
    ''' check.
    ''' </summary>
    Private Sub BillEvent_BeforeCheck(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CheckEventArgs) Handles BillEvent.BeforeCheck
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            If isReadOnly Then
                e.Cancel = True
                MsgBox("卷宗只读！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            If Not ModMain.Cnn.GetSingleValue("Select FEditable from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(CStr(e.DataWindow.Tag.Name), "'", "''") & "'") Then
                MsgBox("卷宗不能修改！", MsgBoxStyle.Exclamation, "提示")
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same two gates as BeforeCheck, applied to un-checking.
    ''' </summary>
    Private Sub BillEvent_BeforeUnCheck(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BeforeUnCheckEventArgs) Handles BillEvent.BeforeUnCheck
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            If isReadOnly Then
                e.Cancel = True
                MsgBox("卷宗只读！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            If Not ModMain.Cnn.GetSingleValue("Select FEditable from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(CStr(e.DataWindow.Tag.Name), "'", "''") & "'") Then
                MsgBox("卷宗不能修改！", MsgBoxStyle.Exclamation, "提示")
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same two gates, applied before a bill is disabled.
    ''' </summary>
    Private Sub BillEvent_BeforeDisable(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.BeforeDisable
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            If isReadOnly Then
                e.Cancel = True
                MsgBox("卷宗只读！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            If Not ModMain.Cnn.GetSingleValue("Select FEditable from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(CStr(e.DataWindow.Tag.Name), "'", "''") & "'") Then
                MsgBox("卷宗不能修改！", MsgBoxStyle.Exclamation, "提示")
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same two gates, applied before a bill is re-enabled.
    ''' </summary>
    Private Sub BillEvent_BeforeUnDisable(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.BeforeUnDisable
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            If isReadOnly Then
                e.Cancel = True
                MsgBox("卷宗只读！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            If Not ModMain.Cnn.GetSingleValue("Select FEditable from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(CStr(e.DataWindow.Tag.Name), "'", "''") & "'") Then
                MsgBox("卷宗不能修改！", MsgBoxStyle.Exclamation, "提示")
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same two gates, applied before a bill is deleted.
    ''' </summary>
    Private Sub BillEvent_BeforeDelete(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BeforeDeleteEventArgs) Handles BillEvent.BeforeDelete
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            If isReadOnly Then
                e.Cancel = True
                MsgBox("卷宗只读！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            If Not ModMain.Cnn.GetSingleValue("Select FEditable from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(CStr(e.DataWindow.Tag.Name), "'", "''") & "'") Then
                MsgBox("卷宗不能修改！", MsgBoxStyle.Exclamation, "提示")
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each edit to the description cell is written straight to t_OA_Files. Edits to any other
    ''' column are not saved here.
    ''' </summary>
    Private Sub GridFiles_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs) Handles GridFiles.ItemChanged
        Select Case e.Col
            Case GridFiles.Cols.IndexOf("FFileDesc", True)
                ModMain.Cnn.Execute("Update t_OA_Files set FFileDesc='" & EasyFC.SQLEncode(CStr(e.NewValue)) & "' Where FFileID='" & Replace(CStr(GridFiles.Item(e.Row, "FFileID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "'", "''") & "'")
        End Select
    End Sub

    Private Sub cmdShowLegend_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowLegend.Click
        cmdShowLegend.Checked = Not cmdShowLegend.Checked
        pnlLegend.Visible = cmdShowLegend.Checked
    End Sub

    ''' <summary>
    ''' Closing a linked bill window also closes the pack when FCloseDocPack is set for this
    ''' document. DocPackClosing stops this from running while the pack itself is closing its
    ''' windows.
    ''' </summary>
    Private Sub BillEvent_Closed(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.ClosedEventArgs) Handles BillEvent.Closed
        If Not DocPackClosing AndAlso TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender AndAlso ModMain.Cnn.GetSingleValue("Select FCloseDocPack from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(CStr(e.DataWindow.Tag.Name), "'", "''") & "'") Then
            ' Detaching the node from the bill form during Close keeps this window from matching
            ' the sender filter again. The link is restored to Me afterward so it survives if the
            ' form stays open.
            e.DataWindow.Tag.Tag = Nothing
            Close()
            e.DataWindow.Tag.Tag = Me
        End If
    End Sub

    ''' <summary>
    ''' Once shown, hands focus back to DefActiveForm when one is set.
    ''' </summary>
    Private Sub frmDocPackProc_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If DefActiveForm IsNot Nothing Then
            DefActiveForm.Activate()
        End If
    End Sub
End Class
