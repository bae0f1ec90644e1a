Imports Xunit

' The database the programs start on (001_part/Data/EasyStockMgr.sql): rights filters and the stock procedure; the
' designer keeping its classes up.
Public Class StockDatabaseTests
    Inherits DesignerTestBase
    Implements IClassFixture(Of StockDatabaseFixture)

    Public Sub New(ByVal Db As StockDatabaseFixture)
        MyBase.New(Db)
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

    ' The designer's class editor keeps a new class on a table that is already in the database (as the shipped classes'
    ' tables are): the class is stored and the table keeps its rows.
    <Fact>
    Public Sub ANewClassIsKeptOnATableThatExists()
        m_Cnn.Execute("create table Base_Unit (FID int not null primary key, FParentID int, FCode nvarchar(50), FName nvarchar(255), FDisabled bit)")
        m_Cnn.Execute("insert into Base_Unit (FID, FParentID, FCode, FName, FDisabled) values (1, 0, '01', N'个', 0)")
        NewClass("计量单位", "Base_Unit")
        Assert.Equal("计量单位", m_Cnn.GetSingleValue("Select FName from t_ItemClass Where FSQLTableName='Base_Unit'"))
        Assert.Equal("个", m_Cnn.GetSingleValue("Select FName from Base_Unit Where FID=1"))
    End Sub

End Class
