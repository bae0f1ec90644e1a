''' <summary>
''' Shows a picture file of a document pack or notice over the caller's work area; the caller sets
''' Text, the picture (PictureBox1.Image or ImageLocation) and the bounds before Show.
''' </summary>
Friend Class frmPicShow

    Private Sub frmPicShow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
    End Sub
End Class
