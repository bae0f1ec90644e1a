''' <summary>
''' Lets the user write, save, send or delete an urge message about a task. If UrgeID is set before
''' the form loads, the stored urge row supplies TaskName, ReceiverID and the text; otherwise the
''' caller must set TaskName and ReceiverID. SaveUrge serves both Save and Send: while UrgeID is
''' empty it creates a GUID key shared by a t_OA_Urge row and a draft t_OA_TaskMsg row, and
''' afterwards it only updates the text. Send then turns the draft into a real message inside one
''' transaction.
''' </summary>
Friend Class frmUrgeSend
    Friend UrgeID As String
    Friend TaskName As String
    Friend ReceiverID As String
    Private Sub frmUrgeSend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        lblSendTime.Text = Format(Now, "yyyy年MM月dd日 HH:mm:ss")
        If UrgeID <> "" Then
            Dim dmUrge As DataRow = cnn.GetSingleRow("Select FUrgeTask,FUrgeOpi,FReplyUserID from t_OA_Urge Where FUrgeID='" & EasyFC.SQLEncode(UrgeID) & "'")
            TaskName = dmUrge("FUrgeTask")
            ReceiverID = dmUrge("FReplyUserID")
            txtMessage.Text = dmUrge("FUrgeOpi")
            ' This must follow the txtMessage.Text assignment, because that assignment raises
            ' TextChanged, which re-enables Save.
            cmdSave.Enabled = False
            cmdDelete.Enabled = True
        End If
        lblTaskName.Text = TaskName
        ' ReceiverID has the form "G<group>U<user>", so the text after the first "U" is the user
        ' id; "G3U17" gives "17". With no "U", InStr returns 0 and Mid starts at 1, passing the
        ' whole string.
        lblReceiver.Text = EasyUser.GetLoginUserRealName(Mid(ReceiverID, InStr(ReceiverID, "U") + 1))
    End Sub

    Private Sub cmdSend_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSend.Click
        If Trim(txtMessage.Text) = "" Then
            If MsgBox("正文为空，确定发送吗？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                Exit Sub
            End If
        Else
            If MsgBox("确定发送吗？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        ' SaveUrge fills an empty UrgeID with a new key. Restoring it after a rollback makes a
        ' retry insert again instead of updating rows the rollback removed.
        Dim savedUrgeID As String = UrgeID
        cnn.BeginTrans()
        Try
            SaveUrge()
            ' This readdresses the draft from the sender to ReceiverID, changes its type from
            ' UrgeTemp to Urge and stamps the send time.
            cnn.Execute("Update t_OA_TaskMsg set FMsgType='Urge',FReceiverID='" & EasyFC.SQLEncode(ReceiverID) & "',FSendTime=getdate(),FMsgState='NotArrive' Where FTaskMsgID='" & EasyFC.SQLEncode(UrgeID) & "'")
            cnn.CommitTrans()
            RefreshTaskMsgGrid()
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            cnn.RollbackTrans()
            UrgeID = savedUrgeID
            MsgBox("发送消息错误，信息：" & ex.Message)
        End Try

    End Sub
    Private Sub SaveUrge()
        Dim sql As String
        Dim senderName As String
        ' An empty UrgeID means nothing is stored yet. The braced upper-case GUID becomes the key
        ' of both rows, which is what lets Send and Delete find the message by UrgeID.
        If UrgeID = "" Then
            UrgeID = "{" & System.Guid.NewGuid.ToString.ToUpper & "}"
            senderName = EasyUser.GetLoginUserRealName()
            sql = "Insert Into t_OA_Urge(FUrgeID,FUrgeTask,FSenderID,FSenderName,FUrgeDate,FUrgeOpi,FReplyUserID,FUrgeCTime,FUrgeMTime)Values('" & _
            UrgeID & "','" & EasyFC.SQLEncode(lblTaskName.Text) & "','G" & GroupID & "U" & _
            UserID & "','" & EasyFC.SQLEncode(senderName) & "',getdate(),'" & EasyFC.SQLEncode(txtMessage.Text) & "','" & EasyFC.SQLEncode(ReceiverID) & "',getdate(),getdate())"
            cnn.Execute(sql)

            ' The draft message is addressed to the sender itself with type UrgeTemp until
            ' cmdSend_Click rewrites it.
            sql = "Insert Into t_OA_TaskMsg(FTaskMsgID,FMsgState,FMsgType,FDocPackID,FBusinessName,FContent,FSenderID,FSenderName,FSendTime,FReceiverID)Values('" & _
            UrgeID & "','NotArrive','UrgeTemp','" & _
            UrgeID & "','关于" & EasyFC.SQLEncode(lblTaskName.Text) & "的催办','催办','G" & GroupID & "U" & _
            UserID & "','" & EasyFC.SQLEncode(senderName) & "',getdate(),'G" & GroupID & "U" & _
            UserID & "')"
            cnn.Execute(sql)
        Else
            sql = "Update t_OA_Urge set FUrgeOpi='" & EasyFC.SQLEncode(txtMessage.Text) & "',FUrgeDate=getdate(),FUrgeMTime=getdate() Where FUrgeID='" & EasyFC.SQLEncode(UrgeID) & "'"
            cnn.Execute(sql)
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        SaveUrge()
        ' Save stays disabled until txtMessage changes again.
        cmdSave.Enabled = False
        cmdDelete.Enabled = True
        RefreshTaskMsgGrid()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
        If MsgBox("确定删除已保存的催办信息？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            ' Both rows share the UrgeID key, so these two deletes remove the urge and its message
            ' together.
            cnn.Execute("Delete from t_OA_Urge Where FUrgeID='" & EasyFC.SQLEncode(UrgeID) & "'")
            cnn.Execute("Delete from t_OA_TaskMsg Where FTaskMsgID='" & EasyFC.SQLEncode(UrgeID) & "'")
            RefreshTaskMsgGrid()
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub txtMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged
        cmdSave.Enabled = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        EasyUser.Help(Me, "EasyOA", Me.Name, Me.Text)
    End Sub
End Class
