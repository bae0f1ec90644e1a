''' <summary>
''' Shows the messages for the current UserID in a grid and lets the user filter, locate, print,
''' export and delete them. Load applies skin and language and hands CnnMain to the grid, which must
''' happen before any search retrieves data. Search builds a condition from the dialog and passes it
''' with UserID to the grid's Retrieve, and RetrieveEnd then resizes the rows. Clear deletes every
''' row currently shown, so it acts on whatever the last search returned.
''' </summary>
Friend Class frmMessageMgr

    Private Sub frmMessageMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Report.frmMessageMgr", Me)
        EasyGrid1.Connection = CnnMain
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim l_objWhere As Easy.Win.EasyWhere.frmMessageSearch
        Dim l_strWhere As String
        l_objWhere = New Easy.Win.EasyWhere.frmMessageSearch
        If (l_objWhere.ShowDialog = DialogResult.OK) Then
            ' Index 0 is treated as no sender filter, so only a real selection adds a condition.
            If l_objWhere.cmbUserName.SelectedIndex > 0 Then
                ' Each condition adds " And " only when one already exists, so the first one has
                ' no leading joiner.
                l_strWhere = l_strWhere & IIf(l_strWhere <> "", " And ", "") & "FSendUserID=" & l_objWhere.cmbUserName.SelectedValue
            End If
            If l_objWhere.RadioButton2.Checked Then
                l_strWhere = l_strWhere & IIf(l_strWhere <> "", " And ", "") & "FSendTime between '" & l_objWhere.DateTimePicker1.Value & "' And '" & l_objWhere.DateTimePicker2.Value & "'"
            End If
            If Trim(l_objWhere.txtTopic.Text) <> "" Then
                l_strWhere = l_strWhere & IIf(l_strWhere <> "", " And ", "") & "FMessageText like '%" & EasyFC.SQLEncode(Trim(l_objWhere.txtTopic.Text)) & "%'"
            End If
            ' Prefixing " And " makes the conditions extend the grid's own query; with no
            ' conditions an empty string is passed.
            EasyGrid1.Retrieve(UserID, IIf(l_strWhere <> "", " And " & l_strWhere, ""))
        End If
        ' The dialog is disposed whether it was confirmed or cancelled.
        l_objWhere.Dispose()
        l_objWhere = Nothing
    End Sub
    Private Sub btnLocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocate.Click
        Dim l_frmFind As New Easy.Win.EasyBase.frmPointFind
        l_frmFind.Grid = EasyGrid1
        l_frmFind.chkFindHidden.Visible = False
        l_frmFind.ShowDialog()
        l_frmFind.Dispose()
        l_frmFind = Nothing
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' AbortRetryIgnore (2) plus OkCancel (1) equals YesNoCancel (3), so Yes previews, No
        ' prints and Cancel does nothing.
        Select Case MsgBox(EasyUser.GetLanguageText("Report.frmMessageMgr.String.String1", "是否进行打印预览？"), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Case MsgBoxResult.Yes
                EasyPrint.Preview("Message", EasyGrid1, EasyUser.GetLanguageText("Report.frmMessageMgr.String.String2", "消息"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case MsgBoxResult.No
                EasyPrint.Print("Message", EasyGrid1, EasyUser.GetLanguageText("Report.frmMessageMgr.String.String2", "消息"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        End Select
    End Sub
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        EasyPrint.ExportData("", "", EasyGrid1, True, True, Nothing)
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Dim i As Integer
        If MsgBox(EasyUser.GetLanguageText("Report.frmMessageMgr.String.String3", "确定要删除查询得到的所有消息记录？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
            ' Each row is matched by send time to the second, sender and receiving UserID, so rows
            ' sharing all three are removed together.
            For i = 0 To EasyGrid1.Rows.Count - 1
                CnnMain.Execute("Delete from t_Message Where FSendTime='" & Format(EasyGrid1.Item(i, "FSendTime"), "yyyy-MM-dd HH:mm:ss") & "' And FSendUserID=" & EasyGrid1.Item(i, "FSendUserID") & " And FReceUserID=" & UserID)
            Next
            ' Reloads the grid so deleted rows disappear from view.
            EasyGrid1.RefreshData()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub EasyGrid1_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.RetrieveEnd
        ' Fits row heights from the first non-fixed row to the last, measuring columns 1 through
        ' the last, with no extra space.
        EasyGrid1.FlexGrid.AutoSizeRows(EasyGrid1.FlexGrid.Rows.Fixed, 1, EasyGrid1.FlexGrid.Rows.Count - 1, EasyGrid1.FlexGrid.Cols.Count - 1, 0, C1.Win.C1FlexGrid.AutoSizeFlags.None)
    End Sub
End Class
