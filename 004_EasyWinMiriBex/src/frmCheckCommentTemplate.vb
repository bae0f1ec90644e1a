' Shows a check-comment dialog whose comment is entered in a data window that loads a configured
' template, moves to bill BillID and opens it for editing. OK and No close the dialog only when
' DataWindow1.Save succeeds, while Cancel closes without saving. TemplateID, BillID and Level must
' be set before the form is shown, because the load handler uses them for the caption, the button
' labels, the template and the record.
Imports Easy.Win.DB
Imports Easy.Win.Input
Imports Easy.Win.EasyUser

Friend Class frmCheckCommentTemplate
    Friend TemplateID As String 'MiriBex模板ID
    Friend BillID As Integer    '单据ID
    Friend Level As Integer     '调用批注窗体的按自已权限时的级别

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' If Save fails, DialogResult is left unset and the dialog stays open so the user can
        ' correct the entry.
        If DataWindow1.Save Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnNO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNO.Click
        If DataWindow1.Save Then
            Me.DialogResult = Windows.Forms.DialogResult.No
            Me.Close()
        End If
    End Sub

    Private Sub frmCheckCommentTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sTemp As String = CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='cmdCheck" & Level & "'")
        If sTemp <> "" Then
            Me.Text = sTemp
        End If
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Bill.frmCheckComment", Me)

        Dim crExpand As DataRow = CnnMain.GetSingleRow("Select FReturnSupport,FChkCmtBasicTable,FOKCommandText,FReturnCommandText from t_m_chkexpand Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FLevel=" & Level)
        If crExpand.Item("FOKCommandText") <> "" Then
            btnOK.Text = crExpand.Item("FOKCommandText") & "(&O)"
        End If
        If crExpand.Item("FReturnCommandText") <> "" Then
            btnNO.Text = crExpand.Item("FReturnCommandText") & "(&N)"
        End If
        btnNO.Visible = crExpand.Item("FReturnSupport")
        ' The template name is FChkCmtBasicTable from its 12th character onward. A value shorter
        ' than that yields an empty name.
        DataWindow1.LoadTemplate(Mid(crExpand.Item("FChkCmtBasicTable"), 12))
        ' Both keys are FBillID, so MoveToRecord below locates the record by the BillID passed in.
        DataWindow1.DBPrimaryKey = "FBillID"
        DataWindow1.UserPrimaryKey = "FBillID"
        ' A DeleteThenInsert mode is switched to Update for this session only, and the user is
        ' warned to change the template itself.
        If DataWindow1.Modification = EasyGrid.ModificationEnum.DeleteThenInsert Then
            DataWindow1.Modification = EasyGrid.ModificationEnum.Update
            MsgBox("批注模板及其中的字表的更新模式应当设置为Update模式，否则会造成数据丢失，请到模板中设置！", MsgBoxStyle.Exclamation)
        End If
        ' Positioning must come before Edit so that editing targets this bill's record.
        DataWindow1.MoveToRecord(BillID)
        DataWindow1.Edit(True)
        crExpand.Table.Dispose()
        crExpand = Nothing
    End Sub
End Class
