''' <summary>
''' Shows an about dialog: on load it appends the runtime version to the environment label and puts
''' the assembly version, cut out of the assembly's full name, in the version label. Clicking the
''' link label runs its text through the shell.
''' </summary>
Friend Class FrmAbout

    Public Sub New()
        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblEnvironment.Text = Me.lblEnvironment.Text & " " & Environment.Version.ToString
        Me.lblVersion.Text = "版本号：" & Me.GetVersion()
    End Sub

    Private Function GetVersion() As String
        Dim strVersion As String
        Dim strTemp As String
        Dim intPos0 As Integer, intPos1 As Integer
        strTemp = System.Reflection.Assembly.GetExecutingAssembly.FullName
        intPos0 = InStr(strTemp, "Version=")
        If intPos0 > 0 Then
            ' Looks for the comma that ends the version field, starting just past the 8 characters
            ' of "Version=".
            intPos1 = InStr(intPos0 + 8, strTemp, ",")
            strVersion = Mid$(strTemp, intPos0 + 8, intPos1 - intPos0 - 8)
            Return (strVersion)
        End If
    End Function

    Private Sub lblDesignerWebSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDesignerWebSite.LinkClicked
        Try
            lblDesignerWebSite.LinkVisited = True
            ' The link is marked visited first; if the label text cannot be started as a process,
            ' a message box is shown instead.
            System.Diagnostics.Process.Start(lblDesignerWebSite.Text)
        Catch ex As Exception
            MessageBox.Show("不能打开这个连接！")
        End Try
    End Sub
End Class
