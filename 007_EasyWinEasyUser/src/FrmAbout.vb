' An About dialog that, on load, fills its labels with the runtime version, client name and an
' assembly version parsed from the assembly's full name, and opens its link label's text when
' clicked.
Imports System.Reflection

Friend Class FrmAbout
    Inherits System.Windows.Forms.Form
#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器支持所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub


#End Region

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Appends the runtime version to the label's existing designer text rather than replacing
        ' it.
        Me.lblEnvironment.Text = Me.lblEnvironment.Text + " " + System.Environment.Version.ToString
        Me.lblClientName.Text = "使用单位：" & ClientName
        Me.lblVersion.Text = "版本号:" + Me.GetVersion()
    End Sub

    Private Function GetVersion() As String
        Dim fullName, tmp As String
        Dim iPos1, iPos2 As Integer

        ' Get the current assembly's full name:
        fullName = Assembly.GetExecutingAssembly.FullName

        ' Extract the version string from FullName, taking 
        ' everything between "Version=" and ","
        iPos1 = InStr(fullName, "Version=")
        ' If "Version=" is absent, tmp stays Nothing and that is returned.
        If iPos1 > 0 Then
            iPos2 = InStr(iPos1 + 8, fullName, ",")
            tmp = Mid(fullName, iPos1 + 8, iPos2 - iPos1 - 8)
        End If

        ' Return the result
        Return tmp
    End Function

    Private Sub lblDesignerWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDesignerWebSite.LinkClicked
        Try
            lblDesignerWebSite.LinkVisited = True
            ' The label's displayed text is passed to the shell as the target to open, and any
            ' exception is swallowed silently.
            System.Diagnostics.Process.Start(Me.lblDesignerWebSite.Text)
        Catch ex As Exception
        End Try
    End Sub
End Class
