Option Strict On
Option Explicit On 
Imports Easy.Win.Input.Common


''' <summary>
''' An About dialog that fills its labels when it loads: a logo from the startup folder, the runtime
''' version, and this executable's version with build stamps from file write times. It also shows a
''' list of the companion libraries and designer details read from EasyUser. The link label's own
''' text is the target opened on click. The logo image is held by the picture box until the form is
''' disposed, and it is released then.
''' </summary>
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class FrmAbout

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Enter and Esc also reach this, since the button is both the accept and the cancel
        ' button.
        Me.Close()
    End Sub


    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the first logo found is used, checked as ico, then jpg, then bmp. FromFile keeps
        ' that file locked while the image is shown.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.ico") Then
            Me.PicFlag.Image = Image.FromFile(Application.StartupPath & "\Logo.ico")
        ElseIf System.IO.File.Exists(Application.StartupPath & "\Logo.jpg") Then
            Me.PicFlag.Image = Image.FromFile(Application.StartupPath & "\Logo.jpg")
        ElseIf System.IO.File.Exists(Application.StartupPath & "\Logo.bmp") Then
            Me.PicFlag.Image = Image.FromFile(Application.StartupPath & "\Logo.bmp")
        End If

        ' Appends the common language runtime version to the label's existing text, so the
        ' design-time text acts as the caption.
        Me.lblEnvironment.Text = lblEnvironment.Text & " " & Environment.Version.ToString

        Dim pstrVersion As String


        ' GetVersion returns Nothing when "Version=" is not found, and the concatenations below
        ' then treat it as an empty string.
        pstrVersion = GetVersion()
        ' The build stamp is the executable's last-write time, formatted as yyyyMMdd.HHmm with a
        ' 24-hour clock.
        Me.lblVersion.Text = "版本号：" & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.ExecutablePath), "yyyyMMdd.HHmm") & ")"

        ' Every library line repeats this executable's version; only the build stamp is the
        ' library's own file time. A missing file shows a 1601 date rather than failing.
        Me.lstDllVersion.Items.Add("Easy.Win.EasyUser.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.EasyUser.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.MiriBex.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.MiriBex.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.EasyBase.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.EasyBase.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.EasyReport.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.EasyReport.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.EasyPrint.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.EasyPrint.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.EasyWhere.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.EasyWhere.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.EasyGrid.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.EasyGrid.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.Fc.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.Fc.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.Input.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.Input.dll"), "yyyyMMdd.HHmm") & ")")
        Me.lstDllVersion.Items.Add("Easy.Win.DB.dll " & pstrVersion & " (Build:" & Format(System.IO.File.GetLastWriteTime(Application.StartupPath & "\Easy.Win.DB.dll"), "yyyyMMdd.HHmm") & ")")

        ' The designer name and web site come from EasyUser. The site text is also what
        ' LinkClicked launches, so it must be something Process.Start can open.
        lblDesigner.Text = "版权所有：" & EasyUser.Designer
        Me.lblDesignerWebSite.Text = EasyUser.DesignerWebSit

    End Sub

    ''' <summary>
    ''' Disposing the image releases the file lock that Image.FromFile took on the logo. Without it,
    ''' the file stays locked until the image is finalized.
    ''' </summary>
    Private Sub FrmAbout_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not Me.PicFlag.Image Is Nothing Then
            Me.PicFlag.Image.Dispose()
        End If
    End Sub

    Private Function GetVersion() As String
        Dim strFullName As String
        Dim intPos As Integer
        Dim intPos1 As Integer

        strFullName = System.Reflection.Assembly.GetExecutingAssembly.FullName
        intPos = InStr(strFullName, "Version=")
        If intPos > 0 Then
            intPos1 = InStr(intPos + 8, strFullName, ",")
            GetVersion = Mid(strFullName, intPos + 8, intPos1 - intPos - 8)
        End If
    End Function

    Private Sub lblDesignerWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDesignerWebSite.LinkClicked
        Try
            ' The link is marked visited before the launch, so it shows as visited even when
            ' starting the process fails.
            lblDesignerWebSite.LinkVisited = True
            System.Diagnostics.Process.Start(Me.lblDesignerWebSite.Text)
        Catch ex As Exception
        End Try
    End Sub

End Class
