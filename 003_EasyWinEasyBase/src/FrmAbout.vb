''' <summary>
''' About dialog: on load it adds the runtime version, the client name from ModMain.EasyUser, and
''' GetVersion's result with a build stamp to the labels, and its link label passes its own text to
''' the shell.
''' </summary>
Public Class FrmAbout

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblEnvironment.Text &= " " & Environment.Version.ToString

        Me.lblClientName.Text = "使用单位：" & ModMain.EasyUser.ClientName

        ' The build stamp is the executable file's last write time, formatted as eight date
        ' digits, a dot, then hour and minute.
        Me.lblVersion.Text = "版本号：" & Me.GetVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.ExecutablePath), "yyyyMMdd.HHmm") & ")"

    End Sub

    Private Function GetVersion() As String
        Dim bc As String = Reflection.Assembly.GetExecutingAssembly.FullName
        Dim ic As Integer
        Dim st As Integer
        Dim sVer As String

        ic = InStr(bc, "Version=")
        If ic > 0 Then
            st = InStr(ic + 8, bc, ",")
            sVer = Mid(bc, ic + 8, st - ic - 8)
            Return sVer
        End If

    End Function


    Private Sub lblDesignerWebSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDesignerWebSite.LinkClicked

        Try
            Dim sURL As String = lblDesignerWebSite.Text
            Me.lblDesignerWebSite.LinkVisited = True
            System.Diagnostics.Process.Start(sURL)
        Catch ex As System.Exception
            MessageBox.Show("不能打开这个连接！")
        End Try


    End Sub
End Class
