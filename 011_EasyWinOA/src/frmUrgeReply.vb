' Shows one urge record, its reply, and lets the user save a reply draft, send the reply or mark
' the message finished. Load reads the task message by TaskMsgID, then the t_OA_Urge row it points
' to, and shows or hides buttons by message type. SaveReply serves both Save and Reply. The first
' time it runs on an "Urge" message, it closes that row and creates a "ReplyTemp" row, which
' changes TaskMsgID and MsgType on the form. Reply then turns the current row into a "Reply"
' addressed to the urge's sender, inside a transaction.
Imports C1.Win.C1FlexGrid
Imports Easy.Win
Friend Class frmUrgeReply

    ''' <summary>
    ''' Read only in Load, so it must be set before the form loads. When true, it disables Finish
    ''' and Reply.
    ''' </summary>
    Friend isReadOnly As Boolean
    Friend TaskMsgID As String
    ''' <summary>
    ''' Starts as the stored message type and becomes "ReplyTemp" after the first save of an "Urge".
    ''' </summary>
    Dim MsgType As String
    ''' <summary>
    ''' FDocPackID of the task message, used as the key into t_OA_Urge.
    ''' </summary>
    Dim UrgeID As String
    ''' <summary>
    ''' The urge's sender, who becomes the receiver when the reply is sent.
    ''' </summary>
    Dim SenderID As String


    Private Sub frmUrgeReply_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Dim r As DataRow
        r = Cnn.GetSingleRow("Select FMsgType,FDocPackID,FSenderID from t_OA_TaskMsg Where FTaskMsgID='" & EasyFC.SQLEncode(TaskMsgID) & "'")
        UrgeID = r.Item("FDocPackID")
        MsgType = r.Item("FMsgType")
        ' A "Reply" message is view-only. Every other type hides Finish and allows editing.
        If MsgType = "Reply" Then
            cmdReply.Visible = False
            cmdSave.Visible = False
            txtReplyMessage.ReadOnly = True
        Else
            cmdFinish.Visible = False
            txtReplyMessage.Focus()
        End If

        r = Cnn.GetSingleRow("Select * from t_OA_Urge Where FUrgeID='" & EasyFC.SQLEncode(UrgeID) & "'")
        lblSender.Text = r.Item("FSenderName")
        SenderID = r.Item("FSenderID")
        lblSendTime.Text = Format(r.Item("FUrgeDate"), "yyyy年MM月dd日 HH:mm:ss")
        lblTaskName.Text = r.Item("FUrgeTask")

        ' An existing reply shows its stored replier and date. Otherwise the current user and the
        ' current time are shown.
        If MsgType = "Reply" Then
            lblReplyName.Text = r.Item("FReplyUserName")
            lblReplyTime.Text = Format(r.Item("FReplyDate"), "yyyy年MM月dd日 HH:mm:ss")
        Else
            lblReplyName.Text = EasyUser.GetLoginUserRealName
            lblReplyTime.Text = Format(Now, "yyyy年MM月dd日 HH:mm:ss")
        End If
        txtSendMessage.Text = r.Item("FUrgeOpi")
        txtReplyMessage.Text = EasyFC.IsNull(r.Item("FReplyOpi"), "", "", False)

        ' Assigning the reply text above can raise TextChanged and enable Save, so it is reset
        ' here.
        cmdSave.Enabled = False
        cmdFinish.Enabled = Not isReadOnly
        cmdReply.Enabled = Not isReadOnly
    End Sub

    Private Sub cmdReply_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdReply.Click
        If Trim(txtReplyMessage.Text) = "" Then
            ' Answering Yes goes on to send an empty reply.
            If MsgBox("正文为空，确定回复吗？", vbQuestion + vbYesNo, "提示") = vbNo Then
                Exit Sub
            Else
                txtReplyMessage.Focus()
            End If
        Else
            If MsgBox("确定回复吗？", vbQuestion + vbYesNo, "提示") = vbNo Then
                Exit Sub
            End If
        End If

        ' SaveReply may replace these two values, so they are kept to restore the form's state if
        ' the transaction rolls back.
        Dim oldTaskMsgID As String = TaskMsgID
        Dim oldMsgType As String = MsgType
        Cnn.BeginTrans()
        Try
            SaveReply()
            ' Updates the row SaveReply left current, usually the "ReplyTemp" draft.
            Cnn.Execute("Update t_OA_TaskMsg set FMsgType='Reply',FReceiverID='" & EasyFC.SQLEncode(SenderID) & "',FSendTime=getdate(),FMsgState='NotArrive' Where FTaskMsgID='" & EasyFC.SQLEncode(TaskMsgID) & "'")
            Cnn.CommitTrans()
            RefreshTaskMsgGrid()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Cnn.RollbackTrans()
            TaskMsgID = oldTaskMsgID
            MsgType = oldMsgType
            MsgBox("发送消息错误，信息：" & ex.Message)
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        SaveReply()
        cmdSave.Enabled = False
    End Sub

    Private Sub SaveReply()
        Dim Sql As String
        ' Runs only once per form. Afterwards MsgType is "ReplyTemp", so later saves only update
        ' t_OA_Urge.
        If MsgType = "Urge" Then
            Sql = "Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FTaskMsgID='" & EasyFC.SQLEncode(TaskMsgID) & "'"
            Cnn.Execute(Sql)
            TaskMsgID = "{" & Guid.NewGuid.ToString.ToUpper & "}"
            ' The draft is sent to and received by the current user, written as "G" & GroupID &
            ' "U" & UserID, for example 'G3U12'.
            Sql = "Insert Into t_OA_TaskMsg(FTaskMsgID,FMsgState,FMsgType,FDocPackID,FBusinessName,FContent,FSenderID,FSenderName,FSendTime,FReceiverID)" _
                & "Values('" & EasyFC.SQLEncode(TaskMsgID) & "','NotArrive','ReplyTemp','" & EasyFC.SQLEncode(UrgeID) & "','关于" & EasyFC.SQLEncode(lblTaskName.Text) & "的催办答复','催办答复','G" & GroupID & "U" & UserID & "','" _
                & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'G" & GroupID & "U" & UserID & "')"
            Cnn.Execute(Sql)
            MsgType = "ReplyTemp"
        End If

        ' Each save overwrites the reply text, the replier's name and the reply date.
        Sql = "Update t_OA_Urge set FReplyOpi='" & EasyFC.SQLEncode(txtReplyMessage.Text) & "',FReplyUserName='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "',FReplyDate=getdate() Where FUrgeID='" & EasyFC.SQLEncode(UrgeID) & "'"
        Cnn.Execute(Sql)
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFinish.Click
        ' Closes the message without storing any reply text.
        Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FTaskMsgID='" & EasyFC.SQLEncode(TaskMsgID) & "'")
        RefreshTaskMsgGrid()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub txtReplyMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReplyMessage.TextChanged
        cmdSave.Enabled = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        EasyUser.Help(Me, "EasyOA", Me.Name, Me.Text)
    End Sub
End Class
