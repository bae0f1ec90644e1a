' Applies the user skin when the dialog loads. OK sets DialogResult to OK and closes, so the
' caller can tell which button ended the dialog.
Imports Easy.Win.Input
Imports Easy.Win.DB
Friend Class frmSelLoginAs

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmSelLoginAs_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
    End Sub
End Class
