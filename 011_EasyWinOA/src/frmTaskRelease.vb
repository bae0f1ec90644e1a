''' <summary>
''' Releases a task: a new work pack owned by the current user, sent as a "WorkPack" message to the
''' ticked people; they open it from their task list (TaskMsgGrid) and share its files.
''' </summary>
Friend Class frmTaskRelease

    Private Sub frmTaskRelease_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtName.Text) = "" Then
            MsgBox("请输入任务名称！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim Receivers As List(Of String) = tvwReceivers.CheckedUsers
        ' An empty receiver list is rejected before any write, so no pack is saved without a
        ' message.
        If Receivers.Count = 0 Then
            MsgBox("请选择接收人员！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' The new pack ID is an uppercase GUID in braces, and it also becomes each message's
        ' FDocPackID.
        Dim DocPackID As String = "{" & Guid.NewGuid.ToString.ToUpper & "}"
        Dim SenderID As String = "G" & GroupID & "U" & UserID
        Dim SenderName As String = EasyUser.GetLoginUserRealName(Cnn, UserID)
        Cnn.BeginTrans()
        Try
            ' @p2 and @p3 are used twice, so the sender is both creator and current owner of the
            ' pack.
            ModMain.Execute(Cnn, "Insert Into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorName,FCreatorID,FCreateTime,FCurOwnerName,FCurOwnerID)Values(@p0,@p1,@p2,@p3,getdate(),@p2,@p3)", DocPackID, Trim(txtName.Text), SenderName, SenderID)
            For Each ReceiverID As String In Receivers
                ' Each message starts as "NotArrive" with an empty FFuncID. The task name goes to
                ' FBusinessName and the typed text to FContent.
                ModMain.Execute(Cnn, "Insert Into t_OA_TaskMsg(FTaskMsgID,FMsgState,FMsgType,FDocPackID,FFuncID,FBusinessName,FContent,FSenderID,FSenderName,FSendTime,FReceiverID,FReceiverName)Values(@p0,'NotArrive','WorkPack',@p1,'',@p2,@p3,@p4,@p5,getdate(),@p6,@p7)", _
                                "{" & Guid.NewGuid.ToString.ToUpper & "}", DocPackID, Trim(txtName.Text), txtContent.Text, SenderID, SenderName, ReceiverID, GetOrgUserName(ReceiverID))
            Next
            ' The pack and all its messages commit together. On error they roll back and the form
            ' stays open for another try.
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("发布任务错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
