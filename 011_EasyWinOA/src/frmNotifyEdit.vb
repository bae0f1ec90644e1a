''' <summary>
''' Writes or changes a notice (t_OA_Notify) and the people it goes to: each gets a "Notify" task
''' message, held back ("Disable") until the notice is released and its start date comes;
''' TaskMsgGrid.RefreshData then delivers it and finishes it after the end date. Set NotifyID before
''' showing to change a notice; after OK it holds the notice's ID.
''' </summary>
Friend Class frmNotifyEdit
    ''' <summary>
    ''' Empty means a new notice, and Load then leaves the fields blank with today as start date.
    ''' btnOK puts a new braced GUID here, and resets it to empty if the save fails.
    ''' </summary>
    Friend NotifyID As String

    Private Sub frmNotifyEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' The kinds already used by notices are offered in the combo. Blank and null kinds are
        ' left out.
        For Each dr As DataRow In Cnn.GetDataTable("Select distinct FKind from t_OA_Notify Where IsNull(FKind,'')<>''").Rows
            cmbKind.Items.Add(dr("FKind"))
        Next
        ' Today is the default start date, and a stored notice may override it below.
        dtpStartDate.Value = Today
        If NotifyID = "" Then Exit Sub
        Dim dt As DataTable = GetTable(Cnn, "Select * from t_OA_Notify Where FNotifyID=@p0", NotifyID)
        If dt.Rows.Count > 0 Then
            Dim Row As DataRow = dt.Rows(0)
            txtTitle.Text = Row("FTitle") & ""
            cmbKind.Text = Row("FKind") & ""
            rtbContent.Rtf = Row("FContent") & ""
            ' FPromulgate is saved as 0 or 1; any nonzero value ticks the released box.
            chkPromulgate.Checked = Val(Row("FPromulgate") & "") <> 0
            ' A null date leaves its picker unchecked, which btnOK saves back as null: no start or
            ' no end limit.
            dtpStartDate.Checked = Not IsDBNull(Row("FStartDate"))
            If dtpStartDate.Checked Then dtpStartDate.Value = Row("FStartDate")
            dtpEndDate.Checked = Not IsDBNull(Row("FEndDate"))
            If dtpEndDate.Checked Then dtpEndDate.Value = Row("FEndDate")
        End If
        dt.Dispose()
        ' The receivers are recovered from the notice's task messages, whose FDocPackID holds the
        ' notice ID. IDs with no node in the tree are skipped.
        For Each dr As DataRow In GetTable(Cnn, "Select FReceiverID from t_OA_TaskMsg Where FMsgType='Notify' And FDocPackID=@p0", NotifyID).Rows
            Dim Node As TreeNode = tvwReceivers.SelectOrgnizeNode(dr("FReceiverID") & "")
            If Node IsNot Nothing Then Node.Checked = True
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtTitle.Text) = "" Then
            MsgBox("请输入标题！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' An unchecked picker saves DBNull, and the time part is dropped. The state below then
        ' gives, for example, "Disable" for a released notice starting tomorrow, and "Disable" for
        ' any unreleased notice.
        Dim StartDate As Object = IIf(dtpStartDate.Checked, dtpStartDate.Value.Date, DBNull.Value)
        Dim EndDate As Object = IIf(dtpEndDate.Checked, dtpEndDate.Value.Date, DBNull.Value)
        ' Released and started: the messages go out at the next refresh of the task lists.
        Dim State As String = IIf(chkPromulgate.Checked AndAlso (Not dtpStartDate.Checked OrElse dtpStartDate.Value.Date <= Today), "NotArrive", "Disable")
        ' The sender key joins group and user, so group 2 and user 15 give "G2U15".
        Dim SenderID As String = "G" & GroupID & "U" & UserID
        Dim SenderName As String = EasyUser.GetLoginUserRealName(Cnn, UserID)
        ' This is a working list. The loop below removes each receiver that already has a message,
        ' so only the new receivers reach the insert loop.
        Dim Receivers As List(Of String) = tvwReceivers.CheckedUsers
        Dim IsNew As Boolean = NotifyID = ""
        ' The notice and its messages are written in one transaction, so a failure leaves neither
        ' one half saved.
        Cnn.BeginTrans()
        Try
            If IsNew Then
                NotifyID = "{" & Guid.NewGuid.ToString.ToUpper & "}"
                ModMain.Execute(Cnn, "Insert Into t_OA_Notify(FNotifyID,FKind,FTitle,FContent,FPromulgator,FPromulgateDate,FPromulgate,FState,FStartDate,FEndDate)Values(@p0,@p1,@p2,@p3,@p4,getdate(),@p5,1,@p6,@p7)", _
                                NotifyID, cmbKind.Text, Trim(txtTitle.Text), rtbContent.Rtf, SenderName, CInt(IIf(chkPromulgate.Checked, 1, 0)), StartDate, EndDate)
            Else
                ModMain.Execute(Cnn, "Update t_OA_Notify set FKind=@p1,FTitle=@p2,FContent=@p3,FPromulgator=@p4,FPromulgateDate=getdate(),FPromulgate=@p5,FStartDate=@p6,FEndDate=@p7 Where FNotifyID=@p0", _
                                NotifyID, cmbKind.Text, Trim(txtTitle.Text), rtbContent.Rtf, SenderName, CInt(IIf(chkPromulgate.Checked, 1, 0)), StartDate, EndDate)
            End If
            ' Messages of people no longer ticked go; the others follow the notice's state.
            For Each dr As DataRow In GetTable(Cnn, "Select FTaskMsgID,FReceiverID,FMsgState from t_OA_TaskMsg Where FMsgType='Notify' And FDocPackID=@p0", NotifyID).Rows
                If Not Receivers.Contains(dr("FReceiverID") & "") Then
                    ModMain.Execute(Cnn, "Delete from t_OA_TaskMsg Where FTaskMsgID=@p0", dr("FTaskMsgID") & "")
                Else
                    Receivers.Remove(dr("FReceiverID") & "")
                    ' A message is rewritten only when the notice is held back now or the message
                    ' itself was held back. A message already delivered under a released notice
                    ' keeps its state, kind and title.
                    If State = "Disable" OrElse dr("FMsgState") & "" = "Disable" Then
                        ModMain.Execute(Cnn, "Update t_OA_TaskMsg set FMsgState=@p1,FBusinessName=@p2,FContent=@p3 Where FTaskMsgID=@p0", dr("FTaskMsgID") & "", State, cmbKind.Text, Trim(txtTitle.Text))
                    End If
                End If
            Next
            For Each ReceiverID As String In Receivers
                ModMain.Execute(Cnn, "Insert Into t_OA_TaskMsg(FTaskMsgID,FMsgState,FMsgType,FDocPackID,FBusinessName,FContent,FSenderID,FSenderName,FSendTime,FReceiverID,FReceiverName)Values(@p0,@p1,'Notify',@p2,@p3,@p4,@p5,@p6,getdate(),@p7,@p8)", _
                                "{" & Guid.NewGuid.ToString.ToUpper & "}", State, NotifyID, cmbKind.Text, Trim(txtTitle.Text), SenderID, SenderName, ReceiverID, GetOrgUserName(ReceiverID))
            Next
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            ' The generated ID must not stay, or a retry would take the update path for a notice
            ' that was rolled back.
            If IsNew Then NotifyID = ""
            MsgBox("保存通知错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' The task lists are refreshed only after the commit, so messages that are new, released
        ' or removed show at once.
        RefreshTaskMsgGrid()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
