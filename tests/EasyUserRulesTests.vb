Imports System.IO
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Xunit

' EasyUser (part 007): the rules its jobs rest on: rights lists and entrustment, automatic codes and bill numbers,
' the trial, the scopes of stored values, account sets and server names.
Public Class EasyUserRulesTests
    Implements IClassFixture(Of StockDatabaseFixture)

    Private ReadOnly m_Db As StockDatabaseFixture

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
    End Sub

    ' User 41 is in group 52, whose parent is group 51.
    Private Function LoginWithAStoreClerk() As EasyUser
        Dim eu = m_Db.LoginAsAdmin()
        Dim Cnn = m_Db.Connect()
        If CInt(Cnn.GetSingleValue("Select count(*) from t_User Where FID=41")) = 0 Then
            Cnn.Execute("Insert Into t_User(FID,FUserName,FPwd,FDisabled)Values(41,'clerk41','',0)")
            Cnn.Execute("Insert Into t_UserGroup(FID,FGroupName,FFullName,FParentID)Values(51,'store','store',0)")
            Cnn.Execute("Insert Into t_UserGroup(FID,FGroupName,FFullName,FParentID)Values(52,'north','store\north',51)")
            Cnn.Execute("Insert Into t_UserGroupRelation(FUserGroupID,FUserID)Values(52,41)")
        End If
        Return eu
    End Function

    Private Shared Function Login(ByVal eu As EasyUser, ByVal Db As StockDatabaseFixture, ByVal UserID As Integer) As Boolean
        Return eu.Login(UserID, "127.0.0.1," & Db.Port, "sa", "sa", SQLConnectType.SQLServer身份, "EasyStockMgr", False)
    End Function

    ' A rights list is "user IDs;group IDs": a user may when his ID is there (whole IDs only), or his group or a
    ' group above it; an empty list lets only administrators.
    <Fact>
    Public Sub RightsListsGrantByUserIDOrByTheUsersGroupsAndTheirParents()
        Dim eu = LoginWithAStoreClerk()
        Assert.True(eu.CheckEnabled("7,41;", 41))
        Assert.False(eu.CheckEnabled("141,4;", 41))
        Assert.False(eu.CheckEnabled(";41", 41))
        Assert.True(eu.CheckEnabled(";9,52", 41))
        Assert.True(eu.CheckEnabled(";51", 41))
        Assert.False(eu.CheckEnabled(";53", 41))
        Assert.False(eu.CheckEnabled(CObj(DBNull.Value), 41))
        Assert.True(eu.CheckEnabled("", 2))
    End Sub

    ' The rights form offers only protected classes, bills and reports; the others are open to everyone.
    <Fact>
    Public Sub OnlyProtectedClassesBillsAndReportsAreGuarded()
        Dim eu = LoginWithAStoreClerk()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("Insert Into t_ItemClass(FItemClassID,FName,FProtect,FViewableUsers)Values('92','open',0,'')")
        Cnn.Execute("Insert Into t_ItemClass(FItemClassID,FName,FProtect,FViewableUsers)Values('93','guarded',1,'')")
        Cnn.Execute("Insert Into t_m_form(FTemplateID,FTemplateName,FClass,FProtect,FViewableUsers)Values('B92','open bill',0,0,'')")
        Cnn.Execute("Insert Into t_m_form(FTemplateID,FTemplateName,FClass,FProtect,FViewableUsers)Values('B93','guarded bill',0,1,'')")
        Cnn.Execute("Insert Into t_r_main(FReportID,FReportName,FProtect,FViewableUsers)Values('R92','open report',0,'')")
        Cnn.Execute("Insert Into t_r_main(FReportID,FReportName,FProtect,FViewableUsers)Values('R93','guarded report',1,'41;')")
        Assert.True(eu.CheckEnabledBasicClass("92", Operate1Enum.Edit, False, False, 41))
        Assert.False(eu.CheckEnabledBasicClass("93", Operate1Enum.View, False, False, 41))
        Assert.True(eu.CheckEnabledBillView("B92", False, 41))
        Assert.False(eu.CheckEnabledBillView("B93", False, 41))
        Assert.True(eu.CheckEnabledReport("R92", False, 41))
        Assert.True(eu.CheckEnabledReport("R93", False, 41))
    End Sub

    ' An entrustment passes on what the entruster may (an administrator: everything), only between its dates.
    <Fact>
    Public Sub AnEntrustmentPassesOnTheEntrustersRightsOnlyWithinItsDates()
        Dim eu = LoginWithAStoreClerk()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("Insert Into t_User(FID,FUserName,FPwd,FDisabled)Values(43,'auditor43','',0)")
        Cnn.Execute("Insert Into t_UserEntrust(FUserID,FEntrustUserID,FSetDate,FStartDate,FEndDate)Values(41,43,getdate(),'2000-01-01','2000-12-31')")
        Assert.False(eu.CheckEnabled("41;", 43))
        Cnn.Execute("Insert Into t_UserEntrust(FUserID,FEntrustUserID,FSetDate,FStartDate,FEndDate)Values(2,43,getdate(),'2000-01-01','2999-12-31')")
        Assert.True(eu.CheckEnabled("", 43))
    End Sub

    ' Deleting a user in the user list takes his ID out of every rights list, and keeps the others.
    <Fact>
    Public Sub DeletingAUserTakesHimOutOfEveryRightsList()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("Insert Into t_User(FID,FUserName,FPwd,FDisabled)Values(44,'leaver44','',0)")
        Cnn.Execute("Insert Into t_ItemClass(FItemClassID,FName,FProtect,FViewableUsers,FAddableUsers)Values('94','goods',1,'2,44,45;52','44;')")
        Using d As New FormDriver
            d.Answer = Function(m) If(m.Contains("确定删除用户"), DialogResult.Yes, DialogResult.None)
            d.On("frmUser", Sub(f, n)
                                If n > 0 Then f.Close() : Return
                                Dim g = EasyUserJobsTests.Find(Of EasyGrid)(f, "Grid")
                                g.Col = g.Cols.IndexOf("FUserName", True)
                                g.Row = Enumerable.Range(0, g.Rows.Count).First(Function(r) CStr(g.Item(r, "FUserName")) = "leaver44")
                                EasyUserJobsTests.ClickCommand(f, "cmdDelete")
                            End Sub)
            eu.ShowUser(FormShowConstants.vbModal)
        End Using
        Assert.Equal(0, CInt(Cnn.GetSingleValue("Select count(*) from t_User Where FID=44")))
        Assert.Equal("2,45;52", CStr(Cnn.GetSingleValue("Select FViewableUsers from t_ItemClass Where FItemClassID='94'")))
        Assert.Equal(";", CStr(Cnn.GetSingleValue("Select FAddableUsers from t_ItemClass Where FItemClassID='94'")))
    End Sub

    ' A code format: # a digit, @ a capital, * a small letter, anything else stays; the next code counts up from the
    ' right and carries, and a full format gives no code.
    <Fact>
    Public Sub CodesCountUpWithinTheirFormatAndEndWhenFull()
        Dim eu = m_Db.LoginAsAdmin()
        Assert.Equal("A10", eu.GetNextFormatCode("A09", "@##"))
        Assert.Equal("B00", eu.GetNextFormatCode("A99", "@##"))
        Assert.Equal("", eu.GetNextFormatCode("Z99", "@##"))
        Assert.Equal("M-ba", eu.GetNextFormatCode("M-az", "M-**"))
        Assert.Equal("A09", eu.GetNextFormatCode("A10", "@##", True))
        Assert.True(eu.CodeIsFormated("B07", "@##"))
        Assert.False(eu.CodeIsFormated("B7x", "@##"))
    End Sub

    ' A bill number with the date in its format counts within the day and starts again on a new day; numbers that
    ' bills already use are skipped.
    <Fact>
    Public Sub ABillNumberWithTheDateCountsWithinTheDayAndSkipsUsedNumbers()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Cnn = m_Db.Connect()
        Dim Today = CDate(Cnn.GetSingleValue("Select getdate()")).ToString("yyyyMMdd")
        Dim Yesterday = CDate(Cnn.GetSingleValue("Select getdate()")).AddDays(-1).ToString("yyyyMMdd")
        Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FClass,FUpdateTableName,FCodeFormat,FMaxKey,FMultiData,FProtect)Values('LOSS','Loss',0,'Bill_Loss_Base','yyyymmdd-###','" & Yesterday & "-005',0,1)")
        Assert.Equal(Today & "-001", eu.GetBillNo("LOSS"))
        Cnn.Execute("Insert into Bill_Loss_Base(FBillID,FBillNo)Values(1,'" & Today & "-002')")
        Assert.Equal(Today & "-003", eu.GetBillNo("LOSS"))
        Assert.Equal(Today & "-003", CStr(Cnn.GetSingleValue("Select FMaxKey from t_m_form Where FTemplateID='LOSS'")))
    End Sub

    ' Unregistered, a trial of 30 days counts from the first run kept beside the program: on its last day the login
    ' says so, after it (or with the clock set back before its start) the login is refused.
    <Fact>
    Public Sub TheTrialCountsFromTheFirstRunAndThenRefusesTheLogin()
        Dim eu = m_Db.LoginAsAdmin()
        Using d As New FormDriver
            eu.TryDays = 30
            eu.TryAdvancePromptDays = 7
            Try
                eu.SaveLocalValue("TryStartDate", Now.Date.AddDays(-29).ToString("yyyy-MM-dd"))
                Assert.True(Login(eu, m_Db, 2))
                Assert.Contains(d.Messages, Function(m) m.Contains("还剩 1 天"))
                eu.SaveLocalValue("TryStartDate", Now.Date.AddDays(-30).ToString("yyyy-MM-dd"))
                Assert.False(Login(eu, m_Db, 2))
                eu.SaveLocalValue("TryStartDate", Now.Date.AddDays(1).ToString("yyyy-MM-dd"))
                Assert.False(Login(eu, m_Db, 2))
                Assert.Equal(2, d.Messages.Where(Function(m) m.Contains("试用期已满")).Count())
            Finally
                eu.TryDays = 0
                eu.DeleteLocalValue("TryStartDate")
            End Try
        End Using
    End Sub

    ' Local values belong to the program's folder, public values to everyone, private values to their user.
    <Fact>
    Public Sub StoredValuesKeepTheirScope()
        Dim eu = LoginWithAStoreClerk()
        eu.SaveLocalValue("Printer.Bill", "P1")
        eu.SaveLocalValue("Printer.Label", "P2")
        eu.SavePublicValue("Company", "ACME")
        eu.SaveUserPrivateValue("Theme", "dark")
        Assert.True(Login(eu, m_Db, 41))
        Assert.Equal("ACME", eu.ReadPublicValue("Company"))
        Assert.Equal("", eu.ReadUserPrivateValue("Theme"))
        Assert.Equal("P1", eu.ReadLocalValue("Printer.Bill"))
        eu.DeleteLocalValues("Printer.")
        Assert.Equal("", eu.ReadLocalValue("Printer.Label"))
        Assert.True(Login(eu, m_Db, 2))
        Assert.Equal("dark", eu.ReadUserPrivateValue("Theme"))
    End Sub

    ' A restore that fails registers no account set.
    <Fact>
    Public Sub ARestoreThatFailsRegistersNoAccountSet()
        Dim eu = m_Db.LoginAsAdmin()
        Dim BadFile = Path.Combine(m_Db.DataDir, "broken.bak")
        File.WriteAllText(BadFile, "this is no backup")
        Using d As New FormDriver
            d.On("frmActMgr", Sub(f, n) If n = 0 Then FormDriver.Click(f, "btnRestore") Else f.Close())
            d.On("frmActRestore", Sub(f, n)
                                      If n > 0 Then f.Close() : Return
                                      FormDriver.SetText(f, "cmbDBServerName", "127.0.0.1," & m_Db.Port)
                                      FormDriver.SetText(f, "txtCode", "BAD")
                                      FormDriver.SetText(f, "txtName", "Broken")
                                      FormDriver.SetText(f, "txtDBName", "Broken")
                                      FormDriver.SetText(f, "txtDBBackFile", BadFile)
                                      FormDriver.SetText(f, "txtDBPath", m_Db.DataDir & "/")
                                      FormDriver.Click(f, "btnOK")
                                  End Sub)
            eu.AccountMgr(FormShowConstants.vbModal)
            Assert.Contains(d.Messages, Function(m) m.Contains("数据还原失败"))
        End Using
        Assert.Equal(0, CInt(m_Db.Connect().GetSingleValue("Select count(*) from t_AccountInfo Where FCode='BAD'")))
    End Sub

    ' The name of the database server on this machine is the machine's, with the port or instance kept.
    <Fact>
    Public Sub TheLocalServersNameKeepsItsPort()
        Dim eu = m_Db.LoginAsAdmin()
        Assert.True(eu.IsDBServer("127.0.0.1," & m_Db.Port))
        Assert.False(eu.IsDBServer("store-server"))
        Assert.Equal(Environment.MachineName & "," & m_Db.Port, eu.GetDBServerName())
    End Sub

    ' A record whose code has an apostrophe is edited and keeps its code: the code is its own, so it is not refused as
    ' used.
    <Fact>
    Public Sub AnEditedRecordKeepsItsCodeWithAnApostrophe()
        Dim eu = m_Db.LoginAsAdmin()
        m_Db.Connect().Execute("Insert into Base_Client(FID,FParentID,FCode,FName,FDisabled) Values(71,0,'O''Neil',N'奥尼尔',0)")
        Using d As New FormDriver
            Assert.Equal("O'Neil", eu.GetDBKey("Base_Client", "FCode", DBKeyDataType.String, "O'Neil", AddOrEdit:=DBKeyAddOrEdit.recEdit, OldDBKey:="O'Neil"))
            Assert.Empty(d.Messages)
        End Using
    End Sub

    ' The settings of the update server may hold a section header and blank lines: online update passes over them and
    ' starts the updater (Start.exe, here the stand-in the build puts in out/) with the server's settings.
    <Fact>
    Public Sub OnlineUpdateReadsSettingsWithASectionHeaderAndBlankLines()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Dir = Application.StartupPath
        Dim Files = {"Start.ini", "Upgrade.ini", "Start.exe", "Start.log"}
        Dim Before = Files.ToDictionary(Function(x) x, Function(x) If(File.Exists(Path.Combine(Dir, x)), File.ReadAllBytes(Path.Combine(Dir, x)), Nothing))
        Try
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Start.exe"), Path.Combine(Dir, "Start.exe"), True)
            File.WriteAllLines(Path.Combine(Dir, "Start.ini"), {"UpdateMode=Local"})
            File.WriteAllLines(Path.Combine(Dir, "Upgrade.ini"), {"[Upgrade]", "Server=127.0.0.1", "", "Dir=/stock/update", "User=upduser"})
            File.Delete(Path.Combine(Dir, "Start.log"))
            eu.UpdateOnLine()
            Dim Log = Path.Combine(Dir, "Start.log")
            For i As Integer = 1 To 100
                If File.Exists(Log) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Threading.Thread.Sleep(300)
            Assert.Equal({"Server: 127.0.0.1", "User: upduser", "Folder: /stock/update"}, File.ReadAllLines(Log).Skip(1).ToArray())
        Finally
            For Each x In Files
                If Before(x) Is Nothing Then File.Delete(Path.Combine(Dir, x)) Else File.WriteAllBytes(Path.Combine(Dir, x), Before(x))
            Next
        End Try
    End Sub

    ' The global script stored in the database runs its Active at every login, also when it was stored after an
    ' earlier login.
    <Fact>
    Public Sub TheGlobalScriptRunsAtEveryLoginAlsoWhenStoredAfterAnEarlierOne()
        Dim eu = m_Db.LoginAsAdmin()
        eu.ScriptEnable = True
        Try
            Using d As New FormDriver
                Assert.True(Login(eu, m_Db, 2))
                m_Db.Connect().Execute("Insert Into t_script(FClass,FEventName,FIndex,FScript)Values(-1,'',1,'Public Sub Active()" & vbLf & "MsgBox(""script active"")" & vbLf & "End Sub')")
                Assert.True(Login(eu, m_Db, 2))
                Assert.True(Login(eu, m_Db, 2))
                Assert.Equal(2, d.Messages.Where(Function(m) m = "script active").Count())
            End Using
        Finally
            eu.ScriptEnable = False
            m_Db.Connect().Execute("Delete From t_script Where FClass=-1")
        End Try
    End Sub

End Class
