' Edits the update settings stored in Start.ini beside the executable. The user can choose local
' updating, a typed FTP location, or the FTP location taken from Upgrade.ini. The Load handler
' fills the fields from Start.ini and then from Upgrade.ini, and picks a radio button from what it
' read. The OK handler writes every field back to Start.ini, so values the form cannot edit are
' kept when saving. Passwords are written through Encrypt and read through Decrypt with the same
' key and IV strings.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms.Cursors

Friend Class frmUpdateModeSet

    ''' <summary>
    ''' These mirror the Start.ini entries: Load fills them and btnOK_Click rewrites them.
    ''' FtpFailureStart and StartFileName have no controls, so they pass through unchanged.
    ''' </summary>
    Dim UpdateMode As String
    Dim FtpServer As String
    Dim FtpDir As String
    Dim FtpUser As String
    Dim FtpPwd As String = ""
    Dim FtpFailureStart As Boolean
    Dim StartFileName As String


    ''' <summary>
    ''' Values read from Upgrade.ini in Load. RadioButton3 uses them, and Load compares them with
    ''' the Start.ini values to choose the first radio button.
    ''' </summary>
    Dim UpdateFailureStart As Boolean
    Dim UpdateFtpServer As String
    Dim UpdateFtpUser As String
    Dim UpdateFtpPwd As String
    Dim UpdateFtpDir As String

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim fs As StreamWriter

        ' Select Case True takes the first checked button. In Local mode, or if no button is
        ' checked, the FTP fields keep what Load read, so the old FTP lines are written back
        ' unchanged.
        Select Case True
            Case RadioButton1.Checked
                UpdateMode = "Local"
            Case RadioButton2.Checked
                UpdateMode = "Remote"
                FtpServer = txtFtpServer.Text
                FtpUser = txtFtpUser.Text
                FtpPwd = txtFtpPWD.Text
                FtpDir = txtFtpSoftDir.Text
            Case RadioButton3.Checked
                UpdateMode = "Remote"
                FtpServer = UpdateFtpServer
                FtpUser = UpdateFtpUser
                FtpPwd = UpdateFtpPwd
                FtpDir = UpdateFtpDir
        End Select


        ' False overwrites Start.ini instead of appending, so afterwards the file holds exactly
        ' these seven lines.
        fs = New StreamWriter(Application.StartupPath & "\Start.ini", False, Encoding.Default)
        fs.WriteLine("UpdateMode=" & UpdateMode)
        fs.WriteLine("FtpServer=" & FtpServer)
        fs.WriteLine("FtpDir=" & FtpDir)
        fs.WriteLine("FtpLoginUser=" & FtpUser)
        ' This must use the same key and IV as the Decrypt calls in Load, or the saved password
        ' cannot be read back.
        fs.WriteLine("FtpLoginPwd=" & Encrypt(FtpPwd, "KEY-XXXX", "IV-XXXXX"))
        fs.WriteLine("FtpFailureStart=" & IIf(FtpFailureStart, "1", "0"))
        fs.WriteLine("StartFileName=" & StartFileName)
        fs.Close()
        fs = Nothing

        Me.Close()


    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' This also fires when Load sets RadioButton2.Checked, so the FTP boxes can be edited only
        ' for the typed-location choice.
        GroupBox2.Enabled = RadioButton2.Checked
    End Sub


    Private Sub frmUpdateModeSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sline As String
        Dim iPos As Integer
        Dim sKey As String

        If LanguageName <> DefaultLanguageName Then
            SetFormLanguage("User.frmUpdateModeSet", LanguageName, Me)
        End If
        SetSkin(Me, ModSkin.Skin)

        Dim strPathFileName As String = Application.StartupPath + "\Start.ini"

        Dim fileinfo As New FileInfo(strPathFileName)

        If fileinfo.Exists Then
            Try

                ' Setting Normal clears a read-only attribute, which lets btnOK_Click overwrite
                ' the file later.
                fileinfo.Attributes = FileAttributes.Normal
                Dim fs As New StreamReader(strPathFileName, Encoding.Default)
                Try
                sline = fs.ReadLine
                While Not sline Is Nothing
                    iPos = InStr(sline, "=")
                    ' A line with no "=" gets an empty key and is skipped.
                    If iPos > 0 Then sKey = LCase(Microsoft.VisualBasic.Left(sline, iPos - 1)) Else sKey = ""
                    Select Case sKey
                        Case "updatemode"
                            ' The value is lowercased because btnOK_Click writes "Local" or
                            ' "Remote", while the selection below tests "local". Only this value
                            ' is trimmed; the others keep any spaces after "=".
                            UpdateMode = LCase(Trim(Mid(sline, iPos + 1)))

                        ' "server" is accepted as a second key for the same value.
                        Case "ftpserver", "server"
                            FtpServer = Mid(sline, iPos + 1)

                        Case "ftpdir"
                            FtpDir = Mid(sline, iPos + 1)

                        Case "ftploginuser"
                            FtpUser = Mid(sline, iPos + 1)

                        Case "ftploginpwd"
                            ' If the stored text fails to decrypt, the password keeps its previous
                            ' value, which is an empty string on the first load.
                            Try
                                FtpPwd = Decrypt(Mid(sline, iPos + 1), "KEY-XXXX", "IV-XXXXX")
                            Catch ex As Exception
                            End Try

                        Case "ftpfailurestart"
                            ' Any value other than exactly "1" gives False.
                            FtpFailureStart = IIf(Mid(sline, iPos + 1) = "1", True, False)

                        Case "startfilename"
                            StartFileName = Mid(sline, iPos + 1)
                    End Select
                    sline = fs.ReadLine
                End While
                Finally
                fs.Close()
                End Try
                fs = Nothing
            Catch ex As Exception
                ' Any failure while reading Start.ini ends Load here, so Upgrade.ini is not read
                ' and no radio button is set.
                Exit Sub
            End Try
        End If

            fileinfo = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '以下从Upgrade.ini文件中得到Ftp设置
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            fileinfo = New FileInfo(Application.StartupPath + "\Upgrade.ini")

            ' Upgrade.ini is read whether or not Start.ini exists.
            If fileinfo.Exists Then
                fileinfo.Attributes = FileAttributes.Normal
                ' Unlike the Start.ini read, this one has no Try, so an error here leaves Load
                ' with the exception.
                Dim fs As New StreamReader(Application.StartupPath + "\Upgrade.ini", Encoding.Default)
                sline = fs.ReadLine
                While Not sline Is Nothing
                    iPos = InStr(sline, "=")
                    If iPos > 0 Then
                        sKey = LCase(Microsoft.VisualBasic.Left(sline, iPos - 1))
                        Select Case sKey
                            Case "server"
                                UpdateFtpServer = Mid(sline, iPos + 1)
                            Case "dir"
                                UpdateFtpDir = Mid(sline, iPos + 1)
                            Case "user"
                                UpdateFtpUser = Mid(sline, iPos + 1)
                            Case "pwd"
                                Try
                                    UpdateFtpPwd = Decrypt(Mid(sline, iPos + 1), "KEY-XXXX", "IV-XXXXX")
                                Catch ex As Exception
                                End Try
                        End Select
                    End If
                    sline = fs.ReadLine
                End While
                fs.Close()
                fs = Nothing
            End If


            fileinfo = Nothing

        ' Without Start.ini no button is preselected. Pressing OK with none checked then writes an
        ' empty UpdateMode.
        If File.Exists(strPathFileName) Then
            Select Case UpdateMode
                Case "local"
                    RadioButton1.Checked = True
                Case Else
                    ' Server, user and password must match Upgrade.ini; the directory is not
                    ' compared. Server and user are compared without regard to case, but only the
                    ' Start.ini server is trimmed. So " Host" matches "host", while an Upgrade.ini
                    ' value of " host" does not match "host". The password must match exactly.
                    If LCase(Trim(FtpServer)) = LCase(UpdateFtpServer) _
                    AndAlso LCase(FtpUser) = LCase(UpdateFtpUser) _
                    AndAlso FtpPwd = UpdateFtpPwd Then
                        RadioButton3.Checked = True
                    Else
                        ' Any difference puts the Start.ini values into the editable boxes.
                        RadioButton2.Checked = True
                        txtFtpServer.Text = FtpServer
                        txtFtpUser.Text = FtpUser
                        txtFtpPWD.Text = FtpPwd
                        txtFtpSoftDir.Text = FtpDir
                    End If
            End Select
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without writing, so Start.ini stays as it was.
        Me.Close()
    End Sub
End Class
