''' <summary>
''' When the form becomes visible, sets the EasyReport state panel to a fixed ready message and
''' clears the help panel, skipping any panel that is Nothing.
''' </summary>
Public Class frmNvg

    Private Sub frmNvg_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If (Me.Visible) Then
            If (EasyReport.StatusBarStatePanel IsNot Nothing) Then
                EasyReport.StatusBarStatePanel.Text = "就绪"
            End If
            If (EasyReport.StatusBarHelpPanel IsNot Nothing) Then
                EasyReport.StatusBarHelpPanel.Text = ""
            End If
        End If
    End Sub
End Class
