' Checks that a SQL Server instance answers on its master database, offers to run a bundled setup
' when it doesn't, and then looks up the named database. When that database is missing, a creation
' dialog is opened, prefilled with the name, backup file and path passed in. The function returns
' True only when that dialog closes with OK. Every other path, including a failed connection, a
' declined install or an existing database, returns the default False.
Option Explicit On
Imports Easy.Win.DB

Module ModInstallDB

    ''' <summary>
    ''' One connection to master is shared by both open attempts and by the existence query.
    ''' </summary>
    Private CnnMaster As New EasyDBConnection

    '初始化数据库
    Public Function InstallDB(ByVal DBName As String, ByVal BackFile As String, ByVal DefaultDBPath As String) As Boolean
        ' Stays False unless the dialog returns OK, so every Exit Function returns False.
        Dim theCode As Boolean
        Dim frmDBCreate As frmDBCreate
        Dim frmStatus As New frmStatus

        With frmStatus
            .Label1.Text = "应用程序正在检测SQL Server数据库服务..."
            .Show()
            .Refresh()
        End With

        '连接主数据库
        CnnMaster.ConnectionString = "workstation id=.;packet size=4096;integrated security=SSPI;data source=.;persist security info=False;initial catalog=master;Connect Timeout=5"
        ' Where the login uses SQL Server authentication, the server is reached with its user (no Windows login here).
        If m_DBSQLConnectType <> SQLConnectType.Windows身份 Then CnnMaster.ConnectionString = "workstation id=.;packet size=4096;user id=" & m_DBUser & ";data source=" & m_DBServer & ";persist security info=False;initial catalog=master;password=" & m_DBPWD & ";Connect Timeout=5"
        Try
            '检测数据库服务是否启动
            Try : Shell("net start mssqlserver", AppWinStyle.Hide) : Catch : End Try ' no service manager here: the server is started apart
            ' A failure here, bounded by Connect Timeout=5, leads to the install offer.
            CnnMaster.Open()
            frmStatus.Close()

        Catch ex As Exception
            frmStatus.Close()
            If MsgBox("应用程序检测到当前计算机还未安装SQL Server数据库服务，是否现在安装SQL Server桌面版？【如果您当前安装的是客户端则不必再安装数据库服务！】", _
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                '继续安装数据库
                If (System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\MSDE\setup.exe")) Then
                    Dim p As Process
                    p = Process.Start(System.Windows.Forms.Application.StartupPath & "\MSDE\setup.exe", "/wait/norestart")
                    ' Blocks until setup exits, so the retry below runs only afterwards.
                    p.WaitForExit()
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If
        End Try
        ' Retry after a possible install; if it fails again, nothing is created.
        Try
            '检测数据库服务是否启动
            Try : Shell("net start mssqlserver", AppWinStyle.Hide) : Catch : End Try ' no service manager here: the server is started apart
            CnnMaster.Open()
        Catch ex As Exception
            Exit Function
        End Try

        '检测数据库是否存在
        If CnnMaster.GetSingleValue("Select Count(*) From sysdatabases Where name='" & Replace(DBName, "'", "''") & "'") > 0 Then
            ' A count above zero means the database already exists, so it is left as it is.
            frmStatus.Close()
            CnnMaster.Close()
            Exit Function
        Else
            CnnMaster.Close()
            '创建新的数据库
            frmDBCreate = New frmDBCreate
            ' Prefills the dialog with the values passed in.
            frmDBCreate.DBName = DBName
            frmDBCreate.txtDBBackFile.Text = BackFile
            frmDBCreate.txtDBPath.Text = DefaultDBPath
            If frmDBCreate.ShowDialog() = DialogResult.OK Then
                theCode = True
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            frmDBCreate.Dispose()
            frmDBCreate = Nothing

        End If

        Return theCode
    End Function

End Module
