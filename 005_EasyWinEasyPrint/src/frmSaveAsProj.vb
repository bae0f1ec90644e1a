''' <summary>
''' Asks for the name of a print settings scheme and whether it is private (RadioButton1, kept
''' in the local configuration) or shared (RadioButton2, kept in the main database).
''' </summary>
Friend Class frmSaveAsProj

    Private Sub frmSaveAsProj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Print.frmSaveAsProj", Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' An empty name is not accepted; the dialog stays open.
        If Trim(txtProjName.Text) = "" Then
            txtProjName.Focus()
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
