''' <summary>
''' The e-mail form of SendEMail: the caller fills the receiver, subject, body and attachments;
''' Send sends through the account set in frmEmailSet, which Set opens.
''' </summary>
Friend Class frmEMailSend
    ''' <summary>
    ''' Files to send with the mail. When this is Nothing or empty, the attachment label keeps its
    ''' designed text. Only each file's FileName is read here.
    ''' </summary>
    Friend Attachment() As File

    Private Sub frmEMailSend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        If Attachment IsNot Nothing AndAlso Attachment.Length > 0 Then
            Dim Names As New List(Of String)
            For Each f As File In Attachment
                ' Only the name part is listed, so "C:\a\b.doc" shows as "b.doc".
                Names.Add(IO.Path.GetFileName(f.FileName))
            Next
            lblAttachment.Text = "附件：" & String.Join("; ", Names.ToArray)
        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        If Trim(txtTo.Text) = "" Then
            MsgBox("请输入收件人！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Try
            ' Any error from SendMail shows its message and keeps the form open with its input, so
            ' the user can change the account through Set and send again.
            SendMail(txtTo.Text, txtSubject.Text, txtBody.Text, Attachment)
        Catch ex As Exception
            MsgBox("发送邮件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' OK is returned only after SendMail finished without an exception.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        Dim frm As New frmEmailSet
        frm.ShowDialog()
        frm.Dispose()
    End Sub
End Class
