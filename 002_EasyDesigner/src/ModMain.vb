Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Easy.Win

''' <summary>
''' Shared state for the program: the login connections, the user ID and a single instance of each
''' component, all filled in by main.
''' </summary>
Module ModMain
    Public Cnn As Easy.Win.EasyDBConnection
    Public CnnDBCenter As Easy.Win.EasyDBConnection
    Public UserID As Integer

    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public EasyFc As New Easy.Win.EasyFC
    Public EasyBase As New Easy.Win.EasyBase.EasyBase
    Public MiriBex As New Easy.Win.MiriBex.MiriBex
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    Public EasyReport As New Easy.Win.EasyReport.EasyReport
    Public EasyPrint As New Easy.Win.EasyPrint.EasyPrint

    Public MainWin As New frmMain

    Public IrisSkin As Sunisoft.IrisSkin.SkinEngine

    ''' <summary>
    ''' If the key or value is missing, the null-conditional call yields Nothing, which becomes 0
    ''' here.
    ''' </summary>
    Private dpi As Integer = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop\WindowMetrics")?.GetValue("AppliedDPI")

    ''' <summary>
    ''' The scale factor is never below 1. For example, 144 dpi gives 144 / 96 = 1.5, while a
    ''' missing value (0) or 96 gives 1.
    ''' </summary>
    Public rt As Double = IIf(dpi > 96, dpi, 96) / 96
    Public InitOpenDataType As String
    Public InitOpenDataID As String

    ''' <summary>
    ''' Binding to the components' EventHandler objects lets the handlers below react to report and
    ''' bill events.
    ''' </summary>
    Private WithEvents ReportEvent As EasyReport.EventHandler = EasyReport.EventHandler
    Private WithEvents BillEvent As MiriBex.EventHandler = MiriBex.EventHandler

    Public Sub main(ByVal arg() As String)
        EasyUser.LoginForm = Easy.Win.EasyUser.LoginFormEnum.UserDB
        EasyUser.ClientNameShow = False
        EasyUser.Register("示例公司", "示例公司", "YOUR_REGISTRATION_KEY")
        EasyUser.ProgramName = "示例企业信息管理系统开发平台"
        EasyUser.LoginFormText = "开发平台"
        EasyUser.FixedLogo = False
        EasyUser.EnabledEditCustomPower = True
        ' If DesignerConfig.ini is not in the startup folder, only administrators may log in.
        If Not File.Exists(Application.StartupPath & "\DesignerConfig.ini") Then
            EasyUser.AdministratorOnly = True
        End If
        Dim blnResult As Boolean
        '网站传递登陆参数
        If arg.Length >= 2 AndAlso arg(0) = "ValdaLor" AndAlso IsNumeric(arg(1)) Then
            blnResult = EasyUser.Login(arg(1), False)
        End If
        ' When the argument login is not attempted or fails, blnResult is False and the
        ' interactive login runs instead.
        If Not blnResult Then
            blnResult = EasyUser.Login
        End If
        If blnResult Then
            ' Extra arguments are read only after a successful login. For example, args
            ' X,5,Bill,12,A give InitOpenDataType "Bill" and InitOpenDataID "12<tab>A". With fewer
            ' than four arguments, both stay Nothing.
            If arg.Length >= 4 Then
                InitOpenDataType = arg(2)
                InitOpenDataID = arg(3)
                If arg.Length >= 5 Then
                    InitOpenDataID = InitOpenDataID & vbTab & arg(4)
                End If
                If arg.Length >= 6 Then
                    InitOpenDataID = InitOpenDataID & vbTab & arg(5)
                End If
            End If
            ' Every component gets the same connection and user ID from the login.
            UserID = EasyUser.LoginUserID
            Cnn = EasyUser.Connection
            CnnDBCenter = EasyUser.ConnectionAccount

            EasyBase.Connection = Cnn
            EasyBase.UserID = UserID

            MiriBex.Connection = Cnn
            MiriBex.UserID = UserID

            EasyWhere.Connection = Cnn
            EasyWhere.UserID = UserID

            EasyReport.Connection = Cnn
            EasyReport.UserID = UserID

            EasyPrint.Connection = Cnn
            EasyPrint.UserID = UserID

            ' ShowDialog blocks until the main window closes, and then main returns.
            MainWin.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Save-all and close-all are always enabled or disabled together.
    ''' </summary>
    Public Sub SetMenu(ByVal myEnabled As Boolean)
        MainWin.cmdSaveAll.Enabled = myEnabled
        MainWin.cmdCloseAll.Enabled = myEnabled
    End Sub
    Private Sub ReportEvent_BeforeLoad(ByVal sender As Object, ByVal e As EasyReport.EventHandler.LoadEventArgs) Handles ReportEvent.BeforeLoad
        e.ReportGrid.Tag = "Easy.Designer.Test"
    End Sub
    Private Sub ReportEvent_CommandClick(ByVal sender As Object, ByVal e As EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.CommandClick
        ' Only cmdOpenData has its default report action cancelled, and other commands run
        ' normally.
        If e.CommandName = "cmdOpenData" Then
            e.UnDoDefault = True
        End If
    End Sub

    Private Sub ReportEvent_GridDoubleClick(ByVal sender As Object, ByVal e As EasyReport.EventHandler.GridDoubleClickEventArgs) Handles ReportEvent.GridDoubleClick
        ' The default double-click action on a report grid is cancelled every time.
        e.UnDoDefault = True
    End Sub
    Private Sub BillEvent_CustomDataListCommandClick(ByVal sender As Object, ByVal e As MiriBex.EventHandler.DataListCommandClickEventArgs) Handles BillEvent.CustomDataListCommandClick
        ' For bill data lists, marking cmdOpenData as handled stops its built-in processing.
        If e.CommandName = "cmdOpenData" Then
            e.Handled = True
        End If
    End Sub

End Module
