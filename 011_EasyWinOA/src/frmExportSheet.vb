''' <summary>
''' Export options dialog that applies the user's skin and language on load and reports confirmation
''' through DialogResult, so the caller can then read its controls.
''' </summary>
Friend Class frmExportSheet

    Private Sub frmExportSheet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("frmExportSheet", Me)
    End Sub

    Private Sub rdoAppendSheet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoAppendSheet.CheckedChanged
        txtSheetName.Enabled = rdoAppendSheet.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel sets no DialogResult, so a modal caller gets Cancel rather than OK.
        Me.Close()
    End Sub

End Class
