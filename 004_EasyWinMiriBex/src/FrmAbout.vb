''' <summary>
''' The about dialog fills its labels when loaded with the runtime version, the client name from
''' ModFunctionLibs.EasyUser, the assembly version and a build stamp, then lets the user open the
''' link label's address or close the form.
''' </summary>
Friend Class FrmAbout
    Inherits System.Windows.Forms.Form


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Appends to the label's existing text, so the designer's caption stays as a prefix.
        lblEnvironment.Text = lblEnvironment.Text & " " & System.Environment.Version.ToString
        lblClientName.Text = "使用单位：" & ModFunctionLibs.EasyUser.ClientName
        ' The build stamp is the running executable's last write time, which may be a host program
        ' rather than this library.
        lblVersion.Text = "版本号：" & GetVersion() & " (Build:" & Format(System.IO.File.GetLastWriteTime(System.Windows.Forms.Application.ExecutablePath), "yyyyMMdd.HHmm") & ")"
    End Sub

    Private Function GetVersion() As String
        Dim strAssembly As String = System.Reflection.Assembly.GetExecutingAssembly.FullName
        Dim g_Version As String
        Dim intStart As Integer
        Dim intDown As Integer
        intStart = InStr(strAssembly, "Version=")
        If intStart > 0 Then
            intDown = InStr(intStart + 8, strAssembly, ",")
            Return Mid(strAssembly, intStart + 8, intDown - intStart - 8)
        Else
            Return g_Version
        End If
    End Function

    Private Sub lblDesignerWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDesignerWebSite.LinkClicked
        Try
            lblDesignerWebSite.LinkVisited = True
            ' The label text is the address opened.
            Process.Start(lblDesignerWebSite.Text)
        Catch ex As Exception
            ' Any failure to start the address is shown as a message instead of being raised.
            MessageBox.Show("不能打开这个连接！")
        End Try
    End Sub
End Class
