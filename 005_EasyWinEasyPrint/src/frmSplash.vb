''' <summary>
''' The small "please wait" window shown while a document is generated, printed or exported.
''' Callers may change Label1's text before showing it.
''' </summary>
Friend Class frmSplash

    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        If EasyUser.IsDefaultLanguage = False Then
            Label1.Text = EasyUser.GetLanguageText("Print.frmSplash.Label1", Label1.Text)
        End If
    End Sub
End Class
