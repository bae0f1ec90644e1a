' Enforces per-function document rules and handles the document pack form's file actions for a
' document pack, using the function's rows in t_OA_FuncDocs and the pack's rows in t_OA_Files.
' BillEvent_Load links the current tree node, the bill manager form and its data window through
' their Tag properties, and both add-new handlers act only on data windows carrying that link.
' Hosted windows and external processes stored in tree node and grid row Tags are kept over the
' work panel whenever the panel is resized or the form moves. Deleting a file and submitting it
' for approval each run their database changes inside a transaction on the shared connection, then
' refresh the grid or tree to match.
Imports Easy.Win.MiriBex
Imports System.Runtime.InteropServices
Imports Easy.Win.MiriBex.EventHandler

Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

#If False Then ' SetWindowPos is declared once, in frmDocPackProc.vb
    Declare Function SetWindowPos Lib "user32" (
    ByVal hwnd As Integer,
    ByVal hWndInsertAfter As Integer,
    ByVal x As Integer,
    ByVal y As Integer,
    ByVal cx As Integer,
    ByVal cy As Integer,
    ByVal wFlags As Integer) As Integer
#End If

    ''' <summary>
    ''' Converts any value to text and doubles each single quote so it can sit between quotes in the
    ''' concatenated SQL, e.g. O'Neil becomes O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlStr(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Cancels a new record when the pack is read-only, the function forbids adding, a prerequisite
    ''' document is missing, or the maximum count is reached; the checks run in that order and the
    ''' first failure ends the handler.
    ''' </summary>
    Private Sub BillEvent_BeforeAddNew(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BeforeAddNewEventArgs) Handles BillEvent.BeforeAddNew
        If TypeOf e.DataWindow.Tag Is TreeNode Then
            ' The data window's Tag is the tree node set in BillEvent_Load, and that node's Tag
            ' must be this same bill form, so add events from other forms pass through untouched.
            If e.DataWindow.Tag.Tag Is sender Then
                If isReadOnly Then
                    e.Cancel = True
                    MsgBox("卷宗只读！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
                Dim sCmd As String
                sCmd = "Select FAddable,FMustHaveDoc,FMaxDocs from t_OA_FuncDocs Where FFuncID='" & SqlStr(FuncID) & "' And FDocInfoID='" & SqlStr(e.DataWindow.Tag.Name) & "'"
                Dim oRow As DataRow = Cnn.GetSingleRow(sCmd)
                If Not oRow("FAddable") Then
                    MsgBox("卷宗不能新增！", MsgBoxStyle.Exclamation, "提示")
                    e.Cancel = True
                    Exit Sub
                End If
                '检查前面必须要输入的公文
                If oRow("FMustHaveDoc") <> "" Then
                    sCmd = "Select FDocInfoID,FDocInfoName,FNodeType,FSrcType,FSrcID from t_OA_DocInfo Where FDocInfoID='" & SqlStr(oRow("FMustHaveDoc")) & "'"
                    Dim oDocRow As DataRow = Cnn.GetSingleRow(sCmd)
                    If Not oDocRow Is Nothing Then
                        If oDocRow("FNodeType") = "form" Then
                            ' For form documents of source type 4, the prerequisite counts as
                            ' present when the form's update table has at least one row for this
                            ' pack; an empty table name or a table without FDocPackID is not
                            ' checked.
                            If oDocRow("FSrcType") = 4 Then
                                Dim sTableName As String = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlStr(oDocRow("FSrcID")) & "'")
                                If sTableName <> "" AndAlso Cnn.FieldExists(sTableName, "FDocPackID") Then
                                    If Cnn.GetSingleValue("Select count(*) from " & sTableName & " Where FDocPackID='" & SqlStr(Me.DocPackID) & "'") = 0 Then
                                        MsgBox("请先输入" & oDocRow("FDocInfoName") & "！", MsgBoxStyle.Information, "提示")
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                End If
                            End If
                        ElseIf oDocRow("FNodeType") = "word" Then
                            ' For word documents the prerequisite is present when t_OA_Files holds
                            ' a file of that document type for this pack.
                            If Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FDocPackID='" & SqlStr(Me.DocPackID) & "' And FDocInfoID='" & SqlStr(oDocRow("FDocInfoID")) & "'") = 0 Then
                                MsgBox("请先输入" & oDocRow("FDocInfoName") & "！", MsgBoxStyle.Information, "提示")
                                e.Cancel = True
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                '检查公文份数
                If oRow("FMaxDocs") > 0 Then
                    If Cnn.FieldExists(e.DataWindow.UpdateTableName, "FDocPackID") Then
                        If Cnn.GetSingleValue("Select count(*) from " & e.DataWindow.UpdateTableName & " Where FDocPackID='" & SqlStr(Me.DocPackID) & "'") >= oRow("FMaxDocs") Then
                            MsgBox("已达到或超过最大公文数！", MsgBoxStyle.Information, "提示")
                            e.Cancel = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets FDocPackID on the new record so it belongs to this pack and is counted by the maximum
    ''' check above; nothing happens when the window has no such editor.
    ''' </summary>
    Private Sub BillEvent_BeginAddNew(ByVal sender As Object, ByVal e As BeginAddNewEventArgs) Handles BillEvent.BeginAddNew
        If TypeOf e.DataWindow.Tag Is TreeNode Then
            If e.DataWindow.Tag.Tag Is sender Then
                Dim oField As Object = e.DataWindow.BaseItemEditor("FDocPackID")
                If Not oField Is Nothing Then
                    oField.Value = Me.DocPackID
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Only loads of the template stored in tvwFuncDoc.Tag are handled; the form's commands are
    ''' then switched on or off from the FAddable, FEditable and FDelable flags for this function
    ''' and document type.
    ''' </summary>
    Private Sub BillEvent_Load(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.LoadEventArgs) Handles BillEvent.Load
        If e.TemplateID = tvwFuncDoc.Tag Then
            ' These three assignments form the chain node to form, form to data window, and window
            ' back to node; the add handlers test this chain and MoveForm positions the form found
            ' in the node's Tag.
            CurProcNode.Tag = sender
            sender.Tag = e.DataWindow
            e.DataWindow.Tag = CurProcNode
            Dim oRow As DataRow = Cnn.GetSingleRow("Select FAddable,FEditable,FDelable from t_OA_FuncDocs Where FFuncID='" & SqlStr(FuncID) & "' And FDocInfoID='" & SqlStr(CurProcNode.Name) & "'")
            If Not oRow Is Nothing Then
                With MiriBex.Commands(CType(sender, BillManagerForm))
                    .Item("cmdNew").Use = oRow("FAddable")
                    .Item("cmdDisable").Use = oRow("FDelable")
                    .Item("cmdUnDisable").Use = oRow("FDelable")
                    .Item("cmdDelete").Use = oRow("FDelable")
                    .Item("cmdDelete").Visible = oRow("FDelable")
                    ' Without edit rights, editing, the optional OA submit and examine commands
                    ' (tested with IsExists) and all four check levels are disabled.
                    If Not oRow("FEditable") Then
                        .Item("cmdEdit").Use = False
                        If .IsExists("cmdOASubmit") Then .Item("cmdOASubmit").Use = False
                        If .IsExists("cmdOAExamine") Then .Item("cmdOAExamine").Use = False
                        If .IsExists("cmdOAUnExamine") Then .Item("cmdOAUnExamine").Use = False
                        .Item("cmdCheck1").Use = False
                        .Item("cmdUnCheck1").Use = False
                        .Item("cmdCheck2").Use = False
                        .Item("cmdUnCheck2").Use = False
                        .Item("cmdCheck3").Use = False
                        .Item("cmdUnCheck3").Use = False
                        .Item("cmdCheck4").Use = False
                        .Item("cmdUnCheck4").Use = False
                    End If
                End With
            End If
        End If
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub tvwFuncDoc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwFuncDoc.DoubleClick
        ShowData(tvwFuncDoc.SelectedNode, False)
    End Sub

    Private Sub PnlWorkArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlWorkArea.Resize
        MoveForm()
    End Sub

    ''' <summary>
    ''' Only nodes without a Tag are descended into, so children of a node holding a window or
    ''' process are not visited. A live process's main window is moved with SetWindowPos, any other
    ''' Tag gets its bounds set late-bound, and exited processes are skipped.
    ''' </summary>
    Private Sub MoveForm(ByVal Nodes As TreeNodeCollection, ByVal Bounds As Rectangle)
        For Each oNode As TreeNode In Nodes
            If Not oNode.Tag Is Nothing Then
                If TypeOf oNode.Tag Is System.Diagnostics.Process Then
                    If Not DirectCast(oNode.Tag, Process).HasExited Then
                        SetWindowPos(oNode.Tag.MainWindowHandle.ToInt32(), 0, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height, &H10)
                    End If
                Else
                    oNode.Tag.Top = Bounds.Top
                    oNode.Tag.Left = Bounds.Left
                    oNode.Tag.Width = Bounds.Width
                    oNode.Tag.Height = Bounds.Height
                End If
            Else
                MoveForm(oNode.Nodes, Bounds)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same positioning as the tree version, applied to the Tag of every grid row, with no
    ''' recursion.
    ''' </summary>
    Private Sub MoveForm(ByVal Grid As EasyGrid, ByVal Bounds As Rectangle)
        Dim oObj As Object
        For i As Integer = 0 To Grid.Rows.Count - 1
            oObj = Grid.Rows(i).Tag
            If Not oObj Is Nothing Then
                If TypeOf oObj Is System.Diagnostics.Process Then
                    If Not DirectCast(oObj, Process).HasExited Then
                        SetWindowPos(oObj.MainWindowHandle.ToInt32(), 0, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height, &H10)
                    End If
                Else
                    oObj.Top = Bounds.Top
                    oObj.Left = Bounds.Left
                    oObj.Width = Bounds.Width
                    oObj.Height = Bounds.Height
                End If
            End If
        Next
    End Sub
    Private Sub MoveForm()
        ' Converts the work panel's bounds from pnlRight's coordinates to screen coordinates,
        ' which SetWindowPos and the hosted windows' positions are given.
        Dim Bounds As Rectangle = pnlRight.RectangleToScreen(Me.PnlWorkArea.Bounds)
        MoveForm(tvwFuncDoc.Nodes, Bounds)
        MoveForm(tvwFiles.Nodes, Bounds)
        MoveForm(Me.GridFiles, Bounds)
    End Sub

    Private Sub frmDocPackProc_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        MoveForm()
    End Sub


    ''' <summary>
    ''' Deletes the current file only while FCheckState is empty, NotExamine or NoNeed; any window
    ''' or process showing it is closed first.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
        If GridFiles.Rows.Count > 0 Then
            If GridFiles.Item(Nothing, "FCheckState", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "" AndAlso GridFiles.Item(Nothing, "FCheckState", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "NotExamine" AndAlso GridFiles.Item(Nothing, "FCheckState", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "NoNeed" Then
                MsgBox("当前文书已被处理，您不能删除！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            If MsgBox("确定要删除""" & GridFiles.Item(Nothing, "FFileDesc", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """吗？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                If Not GridFiles.Rows(GridFiles.Row).Tag Is Nothing Then
                    If TypeOf GridFiles.Rows(GridFiles.Row).Tag Is System.Diagnostics.Process Then
                        If Not DirectCast(GridFiles.Rows(GridFiles.Row).Tag, Process).HasExited Then
                            DirectCast(GridFiles.Rows(GridFiles.Row).Tag, Process).CloseMainWindow()
                        End If
                    Else
                        GridFiles.Rows(GridFiles.Row).Tag.Close()
                    End If
                End If
                ' The server copy, when files are stored on disk, and the t_OA_Files row are
                ' removed inside the transaction; the tree refresh and grid row removal run after
                ' the commit, so TransBegined keeps the catch from rolling back a finished
                ' transaction.
                Cnn.BeginTrans()
                Try
                    If OA_DocPack_File_StoreType = FileStoreTypeEnum.File Then
                        ' The stored file name is the store path, a slash, the file id and its
                        ' extension.
                        EasyFC.DeleteServerFile(Cnn, OA_DocPack_File_StorePath & "/" & GridFiles.Item(Nothing, "FFileID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & GridFiles.Item(Nothing, "FFileExtension", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                    End If
                    Cnn.Execute("Delete from t_OA_Files Where FFileID='" & SqlStr(GridFiles.Item(Nothing, "FFileID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'")
                    Cnn.CommitTrans()
                    If GridFiles.Item(Nothing, "FDocInfoID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "" Then
                        ' Finds the document type's node by key at any depth; if its list form is
                        ' open and now empty, the node's icon goes back to its StateImageKey.
                        Dim oNodes() As TreeNode = tvwFuncDoc.Nodes.Find(GridFiles.Item(Nothing, "FDocInfoID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), True)
                        If oNodes.Length > 0 Then
                            If Not oNodes(0).Tag Is Nothing Then
                                DirectCast(oNodes(0).Tag, frmDocList).EasyGrid1.RefreshData()
                                If DirectCast(oNodes(0).Tag, frmDocList).EasyGrid1.Rows.Count = 0 Then
                                    oNodes(0).ImageKey = oNodes(0).StateImageKey
                                    oNodes(0).SelectedImageKey = oNodes(0).ImageKey
                                End If
                            End If
                        End If
                    End If
                    GridFiles.Rows.Delete()
                Catch ex As Exception
                    If Cnn.TransBegined Then Cnn.RollbackTrans()
                    MsgBox("删除文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Submits the current file for approval by choosing a checker and recording the next step. The
    ''' next step is the stored FCheckStep plus one, with null read as -1, and MaxChkStep is the
    ''' highest configured step or -1. Example: stored null with steps 0 to 2 gives step 0, chosen
    ''' for step 0; stored 2 gives 3, which exceeds 2 and reports the file as finished.
    ''' </summary>
    Private Sub cmdRefer_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefer.Click
        If GridFiles.Rows.Count > 0 Then
            If GridFiles.Item(Nothing, "FCheckState", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "Examing" Then
                MsgBox("当前文书正在被审批，您不能操作！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            Dim sOpID As String = ""
            Dim FCheckStep As Short = -1
            If GridFiles.Item(Nothing, "FDocInfoID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "" Then
                FCheckStep = Cnn.GetSingleValue("Select isnull(FCheckStep,-1)+1 from t_OA_Files Where FFileID='" & SqlStr(GridFiles.Item(Nothing, "FFileID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'")
                Dim MaxChkStep As Short = Cnn.GetSingleValue("Select isnull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & SqlStr(GridFiles.Item(Nothing, "FDocInfoID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'")
                ' With no configured steps only the message shows; L1 is reached with sOpID empty,
                ' so nothing is written.
                If MaxChkStep = -1 Then
                    MsgBox("当前文书无需审批！", MsgBoxStyle.Information, "提示")
                    GoTo L1
                ElseIf FCheckStep <= MaxChkStep Then
                    '处理直接领导为当前人时
                    If Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & SqlStr(GridFiles.Item(Nothing, "FDocInfoID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "' And FStep=" & FCheckStep) Then
                        ' The flag is read from the step the file goes to. When it is set, the
                        ' step-based leader choice is skipped.
                        GoTo L0
                    End If
                    ' The leader is chosen for this document type and step; cancelling the dialog
                    ' leaves sOpID empty and nothing is written.
                    Dim frm As New frmSelExamineLeader
                    frm.DocInfoID = GridFiles.Item(Nothing, "FDocInfoID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                    frm.ChkStep = FCheckStep
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        sOpID = frm.LeaderID
                    End If
                    frm.Dispose()
                    frm = Nothing
                    GoTo L1
                Else
                    MsgBox("当前文书已经审批完毕！", MsgBoxStyle.Information, "提示")
                    GoTo L1
                End If
            End If
            '没有指定步骤的审批，则由用户指定
L0:         If Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & GroupID) = "" AndAlso _
            Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & UserID) = "" Then
                ' Reached when the file has no document type, leaving FCheckStep at -1, or when
                ' the step's FDirectlyLeader flag is set; a leader must be set on the user's group
                ' or on the user before one can be chosen.
                MsgBox("没有为当前用户指定直接领导！", MsgBoxStyle.Information, "提示")
                Exit Sub
            Else
                Dim frm As New frmSelExamineLeader
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sOpID = frm.LeaderID
                End If
                frm.Dispose()
                frm = Nothing
            End If
' Marks the file Examing with its checker and step, and adds a NotArrive task message for the
' checker unless an unfinished one already exists for this pack, function and receiver; the sender
' id is written as G, the group id, U, the user id.
L1:         If sOpID <> "" Then
                Cnn.BeginTrans()
                Try
                    Dim sCmd As String
                    sCmd = "Update t_OA_Files set FCheckState='Examing',FCheckerID='" & SqlStr(sOpID) & "',FCheckStep=" & FCheckStep & " Where FFileID='" & SqlStr(GridFiles.Item(Nothing, "FFileID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'"
                    Cnn.Execute(sCmd)
                    If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" & SqlStr(DocPackID) & "' And FFuncID='" & SqlStr(FuncID) & "' And FReceiverID='" & SqlStr(sOpID) & "' And FMsgState<>'Finish'") = 0 Then
                        sCmd = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFuncID,FBusinessName,FContent,FReceiverID,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)" & _
                                "Values('{" & System.Guid.NewGuid.ToString.ToUpper & "}','" & SqlStr(DocPackID) & "','" & SqlStr(FuncID) & "','" & SqlStr(Cnn.GetSingleValue("Select FDocPackName from t_OA_DocPacks Where FDocPackID='" & SqlStr(DocPackID) & "'")) & "'," & _
                                "'" & SqlStr(Cnn.GetSingleValue("Select FFuncName from t_OA_Func Where FFuncID='" & SqlStr(FuncID) & "'")) & "'," & _
                                "'" & SqlStr(sOpID) & "','G" & GroupID & "U" & UserID & "','" & SqlStr(EasyUser.GetLoginUserRealName()) & "',getdate(),'NotArrive','Examing')"
                        Cnn.Execute(sCmd)
                    End If
                    Cnn.CommitTrans()
                    ' Reloads the current row by FFileID so the grid shows the new check state.
                    GridFiles.RetrieveRow(GridFiles.Row, "FFileID")
                Catch ex As Exception
                    Cnn.RollbackTrans()
                    MsgBox("提交审批出错，信息：" & ex.Message)
                End Try
            End If
        End If
    End Sub

End Class
