''' <summary>
''' Export dialog, skinned and localized on load, where the sheet-name box is usable only while the
''' append option is checked; OK returns DialogResult.OK to the caller.
''' </summary>
Friend Class frmExportSheet

    Private Sub frmExportSheet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("frmExportSheet", Me)
    End Sub

    Private Sub rdoAppendSheet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoAppendSheet.CheckedChanged
        txtSheetName.Enabled = rdoAppendSheet.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' No DialogResult is set here, so a caller using ShowDialog sees Cancel.
        Me.Close()
    End Sub
End Class
