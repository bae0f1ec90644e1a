' This About dialog fills its labels on load with the runtime version, the client name from
' ModMain.EasyUser and the assembly version. It closes on the button and opens the link label's
' text through the shell.
Option Explicit On 

Imports System.Security
Imports System.Windows.Forms

<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Partial Public Class FrmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblEnvironment.Text = lblEnvironment.Text & " " & System.Environment.Version.ToString

        lblClientName.Text = "使用单位：" + ModMain.EasyUser.ClientName
        lblVersion.Text = "版本号：" + GetVersion()
    End Sub

    Private Function GetVersion() As String
        Dim strAssName As String, RET As String
        Dim str1 As Integer

        strAssName = System.Reflection.Assembly.GetExecutingAssembly.FullName
        str1 = InStr(strAssName, "Version=")
        If str1 > 0 Then
            Dim str2 As Integer
            str2 = InStr(str1 + 8, strAssName, ",")
            RET = Mid(strAssName, str1 + 8, (str2 - str1 - 8))
            Return RET
        End If
        ' Without a version field, the label shows only its prefix.
        Return Nothing
    End Function

    Private Sub lblDesignerWebSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDesignerWebSite.LinkClicked
        Try
            Me.lblDesignerWebSite.LinkVisited = True
            ' Any failure to start the link shows a message instead.
            System.Diagnostics.Process.Start(Me.lblDesignerWebSite.Text)

        Catch ex As Exception
            MessageBox.Show("不能打开这个连接！")
        End Try
    End Sub
End Class
