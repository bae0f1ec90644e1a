''' <summary>
''' The program's own About box (the libraries' OnAboutClick handlers in ModMain open it instead of theirs): the
''' program name and version that Sub Main gives EasyUser, the registered client and the runtime.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.lblProgramName.Text = EasyUser.ProgramName
        Me.lblVersion.Text = "版本号：" & EasyUser.ProgramVersion
        Me.lblClientName.Text = "使用单位：" & EasyUser.ClientName
        Me.lblEnvironment.Text = Me.lblEnvironment.Text & " " & System.Environment.Version.ToString
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
