''' <summary>
''' Lists the notices (newest first) and writes, changes, reads or deletes them.
''' </summary>
Friend Class frmNotifyMgr

    Private Sub frmNotifyMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        LoadList("")
    End Sub

    ''' <summary>Fills the list; the item of SelectID (if any) is selected.</summary>
    Private Sub LoadList(ByVal SelectID As String)
        lvwNotify.Items.Clear()
        ' The newest come first by FPromulgateDate. Each save in frmNotifyEdit resets it to the
        ' current time, so an edited notice moves to the top.
        For Each dr As DataRow In Cnn.GetDataTable("Select FNotifyID,FTitle,FKind,FPromulgator,FPromulgateDate,FPromulgate from t_OA_Notify Order By FPromulgateDate Desc").Rows
            Dim itm As ListViewItem = lvwNotify.Items.Add(dr("FTitle") & "")
            ' The Tag holds the notice ID that SelectedID returns.
            itm.Tag = dr("FNotifyID") & ""
            itm.SubItems.Add(dr("FKind") & "")
            itm.SubItems.Add(dr("FPromulgator") & "")
            ' A null date shows as empty text instead of being formatted.
            itm.SubItems.Add(IIf(IsDBNull(dr("FPromulgateDate")), "", Format(dr("FPromulgateDate"), "yyyy-MM-dd")))
            itm.SubItems.Add(IIf(Val(dr("FPromulgate") & "") <> 0, "已发布", "未发布"))
            ' After an add or edit, this selects the saved notice again in the refreshed list.
            If itm.Tag = SelectID Then itm.Selected = True
        Next
    End Sub

    Private Function SelectedID() As String
        ' Only the first selected item counts. An empty result means nothing is selected, and each
        ' button then does nothing.
        If lvwNotify.SelectedItems.Count = 0 Then Return ""
        Return lvwNotify.SelectedItems(0).Tag
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' NotifyAdd gives "" when nothing was saved, so the list reloads only after a save.
        Dim NotifyID As String = NotifyAdd()
        If NotifyID <> "" Then LoadList(NotifyID)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim NotifyID As String = SelectedID()
        ' The list reloads only when NotifyEdit returns True.
        If NotifyID <> "" AndAlso NotifyEdit(NotifyID) Then LoadList(NotifyID)
    End Sub

    ''' <summary>
    ''' A double-click on the list reads the notice just as the Read button does.
    ''' </summary>
    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click, lvwNotify.DoubleClick
        Dim NotifyID As String = SelectedID()
        If NotifyID <> "" Then NotifyRead(NotifyID)
    End Sub

    ''' <summary>Deletes the notice with its messages and attached files.</summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim NotifyID As String = SelectedID()
        If NotifyID = "" Then Exit Sub
        If MsgBox("确定要删除""" & lvwNotify.SelectedItems(0).Text & """吗？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
        Cnn.BeginTrans()
        Try
            ' The messages and the file rows are deleted with the notice in one transaction, all
            ' together or not at all.
            ModMain.Execute(Cnn, "Delete from t_OA_TaskMsg Where FMsgType='Notify' And FDocPackID=@p0", NotifyID)
            ModMain.Execute(Cnn, "Delete from t_OA_Files Where FDocPackID=@p0", NotifyID)
            ModMain.Execute(Cnn, "Delete from t_OA_Notify Where FNotifyID=@p0", NotifyID)
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("删除通知错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' The task lists are refreshed so the deleted notice's messages disappear from them.
        RefreshTaskMsgGrid()
        LoadList("")
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
