Imports Easy.Win
Imports Xunit

' EasyDBConnection (part 012): every library reads and writes its tables through it.
Public Class EasyDBConnectionTests
    Implements IClassFixture(Of SqlServerFixture)

    Private ReadOnly m_Server As SqlServerFixture

    Public Sub New(ByVal Server As SqlServerFixture)
        m_Server = Server
    End Sub

    ''' <summary>
    ''' Each call builds a new connection for Database on the fixture's server, logging in with
    ''' Password. The wait-reconnect dialog flag is cleared before the connection string is set, so
    ''' the tests run without that dialog.
    ''' </summary>
    Private Function Connect(ByVal Database As String, Optional ByVal Password As String = "sa") As EasyDBConnection
        Dim Cnn As New EasyDBConnection
        Cnn.ShowWaitReConnectDialog = False
        Cnn.ConnectionString = m_Server.ConnectionString(Database, Password)
        Return Cnn
    End Function

    <Fact>
    Public Sub WritesReadsAndRollsBackThroughTheConnection()
        ' The database is created through master. A second connection whose string names dbtest
        ' then works inside it.
        Connect("master").Execute("create database dbtest")
        Dim Cnn = Connect("dbtest")
        Cnn.Execute("create table t_Item (FID int identity(1,1) primary key, FName varchar(50), FQty money)")
        Cnn.Execute("insert into t_Item (FName, FQty) values ('Bolt', 3.5)")
        Dim p As New EasyDBConnection.ParameterCollection
        ' The parameter names match the @p0 and @p1 placeholders of the insert below, and each
        ' value carries an explicit SqlDbType.
        p.Add("@p0", "Nut", SqlDbType.VarChar)
        p.Add("@p1", 4, SqlDbType.Money)
        Cnn.Execute("insert into t_Item (FName, FQty) values (@p0, @p1)", p)

        Dim dt = Cnn.GetDataTable("select FID, FName, FQty from t_Item order by FID")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("Nut", dt.Rows(1)("FName"))
        ' The sum is 3.5 from the literal insert plus 4 from the parameterised one, giving 7.5.
        Assert.Equal(7.5D, CDec(Cnn.GetSingleValue("select sum(FQty) from t_Item")))

        ' The delete runs inside the transaction, so after the rollback both rows are counted
        ' again.
        Cnn.BeginTrans()
        Cnn.Execute("delete from t_Item")
        Cnn.RollbackTrans()
        Assert.Equal(2, CInt(Cnn.GetSingleValue("select count(*) from t_Item")))
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefused()
        ' The failure may arrive wrapped in another exception. The whole exception text, including
        ' any inner exceptions, is therefore searched for the login message.
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() Connect("master", "wrong").GetSingleValue("select 1"))
        Assert.Contains("Login failed", ex.ToString())
    End Sub

    ' An ODBC parameter made from a SqlDbType carries the matching type and no value; only the object is needed, no driver.
    <Fact>
    Public Sub AnOdbcParameterGetsTheTypeOfItsSqlDbTypeAndNoValue()
        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.Odbc)
        Dim p = CType(Cnn.NewParameter("@p", SqlDbType.Int), Data.Common.DbParameter)
        Assert.Null(p.Value)
        Assert.Equal(DbType.Int32, p.DbType)
    End Sub

End Class
