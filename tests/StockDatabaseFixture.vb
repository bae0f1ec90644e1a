Imports System.IO
Imports Easy.Win
Imports Easy.Win.EasyUser

' The SQL Server stand-in with the warehouse program's database restored from the backup the program ships
' (001_part/Data/EasyStockMgr.sql, as `restore database` takes it), for the tests of one class (IClassFixture).
' LoginAsAdmin logs the administrator in through EasyUser's own login without a form.
Public Class StockDatabaseFixture
    Inherits SqlServerFixture

    Public ReadOnly AppDir As String

    Public Sub New()
        AppDir = Path.Combine(DataDir, "app")
        Directory.CreateDirectory(Path.Combine(AppDir, "Data"))
        Dim repo = Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        File.Copy(Path.Combine(repo, "001_part/Data/EasyStockMgr.sql"), Path.Combine(AppDir, "Data/EasyStockMgr"))
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@File", Path.Combine(AppDir, "Data/EasyStockMgr"), SqlDbType.NVarChar)
        Connect("master").Execute("restore database EasyStockMgr from disk=@File", p)
    End Sub

    Public Function Connect(Optional ByVal Database As String = "EasyStockMgr") As EasyDBConnection
        Dim Cnn As New EasyDBConnection
        Cnn.ShowWaitReConnectDialog = False
        Cnn.ConnectionString = ConnectionString(Database)
        Return Cnn
    End Function

    Public Function LoginAsAdmin() As EasyUser
        Dim eu As New EasyUser
        eu.AppPath = AppDir
        eu.DBName = "EasyStockMgr"
        If Not eu.Login(2, "127.0.0.1," & Port, "sa", "sa", SQLConnectType.SQLServer身份, "EasyStockMgr", False) Then
            Throw New InvalidOperationException("the administrator could not log in")
        End If
        Return eu
    End Function
End Class
