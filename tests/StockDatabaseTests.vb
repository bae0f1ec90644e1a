Imports Xunit

' The database the programs start on (001_part/Data/EasyStockMgr.sql): rights filters and the stock procedure.
Public Class StockDatabaseTests
    Implements IClassFixture(Of StockDatabaseFixture)

    Private ReadOnly m_Db As StockDatabaseFixture

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
    End Sub

    <Fact>
    Public Sub TheAdministratorLogsInWithoutAForm()
        Dim eu = m_Db.LoginAsAdmin()
        Assert.Equal(2, eu.LoginUserID)
        Assert.Equal("admin", eu.LoginUserName)
    End Sub

    ' Rights lists are "user IDs;group IDs": the super-user group sees everything, others only what names them.
    <Fact>
    Public Sub OperateAllowGrantsByUserOrGroupList()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("insert into t_User (FID, FUserName, FPwd, FDisabled) values (7, 'clerk', '', 0)")
        Cnn.Execute("insert into t_UserGroup (FID, FGroupName, FParentID) values (9, 'store', 0)")
        Cnn.Execute("insert into t_UserGroupRelation (FUserGroupID, FUserID) values (9, 7)")
        Assert.Equal(1, CInt(Cnn.GetSingleValue("select dbo.OperateAllow('', 2)")))
        Assert.Equal(0, CInt(Cnn.GetSingleValue("select dbo.OperateAllow('', 7)")))
        Assert.Equal(1, CInt(Cnn.GetSingleValue("select dbo.OperateAllow('7;', 7)")))
        Assert.Equal(1, CInt(Cnn.GetSingleValue("select dbo.OperateAllow(';9', 7)")))
        Assert.Equal(0, CInt(Cnn.GetSingleValue("select dbo.OperateAllow('3;4', 7)")))
    End Sub

End Class
