Imports System.IO
Imports System.Windows.Forms
Imports Easy.Win.EasyUser
Imports Xunit

' EasyUser (part 007): the first start of the warehouse program and the login.
Public Class EasyUserTests
    Implements IClassFixture(Of SqlServerFixture)

    Private ReadOnly m_Server As SqlServerFixture

    Public Sub New(ByVal Server As SqlServerFixture)
        m_Server = Server
    End Sub

    ' The program's folder with the database backup that the build puts beside the program.
    Private Shared Function ProgramFolder() As String
        ' Each call makes a new GUID-named folder under the temp path, so every test starts
        ' without a database file left by an earlier run.
        Dim dir = Path.Combine(Path.GetTempPath(), "easy-app-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "Data"))
        ' BaseDirectory ends with a slash; trimming it first makes GetDirectoryName return the
        ' folder above the output folder, where 001_part/Data is looked up.
        Dim repo = Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        ' The script is copied without its .sql extension to Data/EasyStockMgr, the file name that
        ' the ConnectDBError handler passes to InstallDB.
        File.Copy(Path.Combine(repo, "001_part/Data/EasyStockMgr.sql"), Path.Combine(dir, "Data/EasyStockMgr"))
        Return dir
    End Function

    Private Function NewEasyUser(ByVal AppDir As String) As EasyUser
        Dim eu As New EasyUser
        eu.AppPath = AppDir
        eu.DBServer = "127.0.0.1," & m_Server.Port
        eu.DBUser = "sa"
        eu.DBPWD = "sa"
        eu.DBName = "EasyStockMgr"
        eu.DBSQLConnectType = SQLConnectType.SQLServer身份
        eu.FixedDBInfo = True
        ' as the warehouse program's ModMain.UserEvent_ConnectDBError does
        AddHandler eu.EventHandler.ConnectDBError, Sub(s, e)
                                                       ' Only a server on this machine is repaired:
                                                       ' InstallDB builds the database from the copied file
                                                       ' into the Data folder, and Handled takes its
                                                       ' result, so a failed install leaves the error
                                                       ' unhandled.
                                                       If eu.IsDBServer(e.DBServerName) Then e.Handled = eu.InstallDB("EasyStockMgr", AppDir & "\Data\EasyStockMgr", AppDir & "\Data\")
                                                   End Sub
        Return eu
    End Function

    <Fact>
    Public Sub FirstStartInstallsTheDatabaseAndOnlyTheRightPasswordLogsIn()
        Dim AppDir = ProgramFolder()
        Dim eu = NewEasyUser(AppDir)
        Dim Password As String = "wrong"
        Using d As New FormDriver
            d.On("frmDBCreate", Sub(f, n) If n = 0 Then FormDriver.Click(f, "btnOK"))
            d.On("FrmLoginSQLCenter", Sub(f, n)
                                          If n > 0 Then f.Close() : Return
                                          FormDriver.SetText(f, "CmbLoginUser", "admin")
                                          FormDriver.SetText(f, "TxtLoginPWD", Password)
                                          FormDriver.Click(f, "btnLogin")
                                      End Sub)
            ' With no database yet, this first Login raises ConnectDBError and installs it, yet
            ' the wrong password still refuses the login.
            Assert.False(eu.Login())
            Assert.Contains(d.Messages, Function(m) m.Contains("密码"))
            Assert.Equal(1, CInt(New Easy.Win.EasyDBConnection With {.ShowWaitReConnectDialog = False, .ConnectionString = m_Server.ConnectionString("master")} _
                .GetSingleValue("select count(*) from sysdatabases where name='EasyStockMgr'")))

            ' The lambda reads Password each time it runs, so this value is what the next login
            ' form receives.
            Password = "admin"
            Assert.True(eu.Login())
            Assert.Equal(2, eu.LoginUserID)
        End Using
    End Sub

End Class
