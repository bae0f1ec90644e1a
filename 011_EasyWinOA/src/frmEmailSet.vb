''' <summary>
''' Edits the e-mail sender settings (address, display name, SMTP server, user and password) in one
''' of two key sets chosen by isPublic: shared public values or the current user's private values.
''' Load copies stored values into the text boxes and OK writes them back under the same keys, so
''' the key names in both handlers must stay paired. The password passes through EasyUser.Cryptogram
''' on both read and save. isPublic must be set before the form is shown, because Load reads it.
''' </summary>
Friend Class frmEmailSet
    ''' <summary>
    ''' False by default, so the form edits the user's private settings unless the caller sets this.
    ''' </summary>
    Friend isPublic As Boolean
    
    Private Sub frmEmailSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("frmEmailSet", Me)
        If isPublic Then
            ' Adds a suffix to the title so the public mode is visible to the user.
            Me.Text = Me.Text + "-公共"
            txtEMailAddress.Text = EasyUser.ReadPublicValue("@EMail-Public-Address", Nothing)
            txtDisplayName.Text = EasyUser.ReadPublicValue("@EMail-Public-DisplayName", Nothing)
            txtSMTPServer.Text = EasyUser.ReadPublicValue("@EMail-Public-SMTP-Server", Nothing)
            txtUserName.Text = EasyUser.ReadPublicValue("@EMail-Public-SMTP-User", Nothing)
            ' The stored password is passed through Cryptogram before it is shown.
            txtPsw.Text = EasyUser.Cryptogram(EasyUser.ReadPublicValue("@EMail-Public-SMTP-PSW", Nothing))
        Else
            ' Private reads pass "" as the default, while public reads pass Nothing.
            txtEMailAddress.Text = EasyUser.ReadUserPrivateValue("@EMail-Address", "")
            txtDisplayName.Text = EasyUser.ReadUserPrivateValue("@EMail-DisplayName", "")
            txtSMTPServer.Text = EasyUser.ReadUserPrivateValue("@EMail-SMTP-Server", "")
            txtUserName.Text = EasyUser.ReadUserPrivateValue("@EMail-SMTP-User", "")
            txtPsw.Text = EasyUser.Cryptogram(EasyUser.ReadUserPrivateValue("@EMail-SMTP-PSW", ""))
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If isPublic Then
            EasyUser.SavePublicValue("@EMail-Public-Address", txtEMailAddress.Text)
            EasyUser.SavePublicValue("@EMail-Public-DisplayName", txtDisplayName.Text)
            EasyUser.SavePublicValue("@EMail-Public-SMTP-Server", txtSMTPServer.Text)
            EasyUser.SavePublicValue("@EMail-Public-SMTP-User", txtUserName.Text)
            ' Cryptogram is applied to the typed password before storing, matching the call used
            ' at load.
            EasyUser.SavePublicValue("@EMail-Public-SMTP-PSW", EasyUser.Cryptogram(txtPsw.Text))
        Else
            EasyUser.SaveUserPrivateValue("@EMail-Address", txtEMailAddress.Text)
            EasyUser.SaveUserPrivateValue("@EMail-DisplayName", txtDisplayName.Text)
            EasyUser.SaveUserPrivateValue("@EMail-SMTP-Server", txtSMTPServer.Text)
            EasyUser.SaveUserPrivateValue("@EMail-SMTP-User", txtUserName.Text)
            EasyUser.SaveUserPrivateValue("@EMail-SMTP-PSW", EasyUser.Cryptogram(txtPsw.Text))
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without saving, so nothing typed is written.
        Me.Close()
    End Sub

End Class
