Imports System.IO
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Xunit

' EasyUser (part 007): the administrator's jobs (/work/shared/jobs.md D, U01-U13), each driven through EasyUser and
' the forms it opens, on the warehouse database. The first start and the first login are in EasyUserTests.
Public Class EasyUserJobsTests
    Implements IClassFixture(Of StockDatabaseFixture)

    Private ReadOnly m_Db As StockDatabaseFixture

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
    End Sub

    ' Clicks a command of a form's menus or toolbars (the item that shows it), as a user does.
    Friend Shared Sub ClickCommand(ByVal f As Form, ByVal CommandName As String)
        Dim it = FindItem(f.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c)).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()), CommandName)
        f.BeginInvoke(New MethodInvoker(Sub() it.PerformClick()))
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return {c}.Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) AllControls(x)))
    End Function

    Private Shared Function FindItem(ByVal Items As IEnumerable(Of ToolStripItem), ByVal Name As String) As ToolStripItem
        For Each it In Items
            If it.Name = Name Then Return it
            Dim dd = TryCast(it, ToolStripDropDownItem)
            If dd IsNot Nothing Then
                Dim found = FindItem(dd.DropDownItems.Cast(Of ToolStripItem)(), Name)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    ' The item of a main menu's submenu, by their texts.
    Private Shared Function MenuItem(ByVal Menu As MenuStrip, ByVal MenuText As String, ByVal ItemText As String) As ToolStripItem
        Dim m = Menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = MenuText)
        Return m.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = ItemText)
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal f As Form, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    Private Function AddUser(ByVal ID As Integer, ByVal Name As String, ByVal Password As String) As Integer
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ID, SqlDbType.Int)
        p.Add("@Name", Name, SqlDbType.NVarChar)
        p.Add("@Pwd", Easy.ET99MOD.Cryptogram(Password), SqlDbType.NVarChar)
        m_Db.Connect().Execute("Insert Into t_User(FID,FUserName,FPwd,FEmpID,FComment,FDisabled)Values(@ID,@Name,@Pwd,0,'',0)", p)
        Return ID
    End Function

    ' A basic-data class as the designer registers it, protected (its rights are set in the rights form).
    Private Sub AddProtectedClass(ByVal ItemClassID As String, ByVal ViewableUsers As String)
        m_Db.Connect().Execute("Insert Into t_ItemClass(FParentID,FItemClassID,FIndex,FName,FSQLTableName,FVisible,FProtect,FDataStyle,FCheckActive,FGroupAloneProtect,FRecordViewProtect,FViewableUsers,FAddableUsers,FEditableUsers,FDelableUsers,FLogicDelableUsers)" &
                               "Values(0,'" & ItemClassID & "',1,'Class " & ItemClassID & "','Base_Materiel',1,1,0,0,0,0,'" & ViewableUsers & "','','','','')")
    End Sub

    Private Function LoginThroughTheForm(ByVal eu As EasyUser, ByVal d As FormDriver, ByVal UserName As String, ByVal ParamArray Passwords() As String) As Boolean
        d.On("FrmLoginSQLCenter", Sub(f, n)
                                      If n >= Passwords.Length Then f.Close() : Return
                                      FormDriver.SetText(f, "CmbLoginUser", UserName)
                                      FormDriver.SetText(f, "TxtLoginPWD", Passwords(n))
                                      FormDriver.Click(f, "btnLogin")
                                  End Sub)
        Return eu.Login()
    End Function

    ' U01: in the login form a user changes his password (old one first); then only the new one logs him in.
    <Fact>
    Public Sub ChangingThePasswordInTheLoginFormLetsOnlyTheNewOneIn()
        Dim eu = m_Db.LoginAsAdmin()
        AddUser(20, "porter", "old")
        Using d As New FormDriver
            d.On("FrmChgPWD", Sub(f, n)
                                  If n > 0 Then f.Close() : Return
                                  FormDriver.SetText(f, "txtOldPWD", "old")
                                  FormDriver.SetText(f, "txtNewPWD", "new")
                                  FormDriver.SetText(f, "txtNewPWD2", "new")
                                  FormDriver.Click(f, "btnOK")
                              End Sub)
            d.On("FrmLoginSQLCenter", Sub(f, n)
                                          Select Case n
                                              Case 0
                                                  FormDriver.SetText(f, "CmbLoginUser", "porter")
                                                  FormDriver.Click(f, "btnChgPWD")
                                              Case 1, 2
                                                  FormDriver.SetText(f, "TxtLoginPWD", If(n = 1, "old", "new"))
                                                  FormDriver.Click(f, "btnLogin")
                                              Case Else
                                                  f.Close()
                                          End Select
                                      End Sub)
            Assert.True(eu.Login())
            Assert.Contains(d.Messages, Function(m) m.Contains("密码已修改"))
            Assert.Contains(d.Messages, Function(m) m.Contains("密码错误"))
        End Using
        Assert.Equal(20, eu.LoginUserID)
    End Sub

    ' U02: the administrator adds a user in the user list (new user, password twice); that user then logs in.
    <Fact>
    Public Sub AnAdministratorAddsAUserWhoThenLogsInWithHisPassword()
        Dim eu = m_Db.LoginAsAdmin()
        Using d As New FormDriver
            d.On("frmUser", Sub(f, n) If n = 0 Then ClickCommand(f, "cmdNew") Else f.Close())
            d.On("frmUserProperty", Sub(f, n)
                                        If n > 0 Then f.Close() : Return
                                        FormDriver.SetText(f, "txtUserName", "keeper")
                                        FormDriver.SetText(f, "txtPWD", "k1")
                                        FormDriver.SetText(f, "txtPWD2", "k1")
                                        FormDriver.Click(f, "btnOK")
                                    End Sub)
            eu.ShowUser(FormShowConstants.vbModal)
            Assert.True(LoginThroughTheForm(eu, d, "keeper", "k1"))
        End Using
        Assert.Equal("keeper", eu.LoginUserName)
    End Sub

    ' U02: in the rights form of a user the administrator lets him view all protected classes; he then may view one,
    ' and still not add to it.
    <Fact>
    Public Sub GrantingARightInTheRightsFormLetsTheUserUseIt()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Clerk = AddUser(21, "clerk21", "")
        AddProtectedClass("90", "")
        Assert.False(eu.CheckEnabledBasicClass("90", Operate1Enum.View, False, False, Clerk))
        Using d As New FormDriver
            d.On("frmUser", Sub(f, n)
                                If n > 0 Then f.Close() : Return
                                Dim g = Find(Of EasyGrid)(f, "Grid")
                                g.Col = g.Cols.IndexOf("FUserName", True)
                                g.Row = Enumerable.Range(0, g.Rows.Count).First(Function(r) CStr(g.Item(r, "FUserName")) = "clerk21")
                                ClickCommand(f, "cmdFunctionSet")
                            End Sub)
            d.On("FrmFunctionSet", Sub(f, n)
                                       If n > 0 Then f.Close() : Return
                                       Find(Of CheckBox)(f, "chkBaseAllViewable").Checked = True
                                       FormDriver.Click(f, "btnOk")
                                   End Sub)
            eu.ShowUser(FormShowConstants.vbModal)
        End Using
        Assert.True(eu.CheckEnabledBasicClass("90", Operate1Enum.View, False, False, Clerk))
        Assert.False(eu.CheckEnabledBasicClass("90", Operate1Enum.Add, False, False, Clerk))
    End Sub

    ' U03: a buyer entrusts his rights to a deputy for a month (from now); the deputy may then do what the buyer may.
    <Fact>
    Public Sub EntrustingRightsLetsTheDeputyDoWhatTheEntrusterMay()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Buyer = AddUser(31, "buyer", "")
        Dim Deputy = AddUser(32, "deputy", "")
        AddProtectedClass("91", Buyer & ";")
        Assert.False(eu.CheckEnabledBasicClass("91", Operate1Enum.View, False, False, Deputy))
        Assert.True(eu.Login(Buyer, "127.0.0.1," & m_Db.Port, "sa", "sa", SQLConnectType.SQLServer身份, "EasyStockMgr", False))
        Using d As New FormDriver
            d.On("frmUserEntrustMgr", Sub(f, n) If n = 0 Then FormDriver.Click(f, "btnNew") Else f.Close())
            d.On("frmUserEntrustEdit", Sub(f, n)
                                           If n > 0 Then f.Close() : Return
                                           FormDriver.SetText(f, "cmbUser", "deputy")
                                           FormDriver.Click(f, "btnOK")
                                       End Sub)
            eu.UserEntrustMgr()
        End Using
        Assert.True(eu.CheckEnabledBasicClass("91", Operate1Enum.View, False, False, Deputy))
    End Sub

    ' U04: what a user does is written to the operation log, and the log form lists it.
    <Fact>
    Public Sub TheOperationLogListsWhatWasDone()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Listed As New List(Of String)
        eu.OperateLogWrite = True
        Try
            eu.WriteOperateLog("盘点仓库 A")
            Using d As New FormDriver
                d.On("FrmOperateLog", Sub(f, n)
                                          For Each r As DataGridViewRow In Find(Of DataGridView)(f, "Grid").Rows
                                              Listed.Add(CStr(r.Cells("操作").Value) & "|" & CStr(r.Cells("用户").Value))
                                          Next
                                          f.Close()
                                      End Sub)
                eu.ShowOperateLog(FormShowConstants.vbModal)
            End Using
        Finally
            eu.OperateLogWrite = False
        End Try
        Assert.Contains("盘点仓库 A|admin", Listed)
    End Sub

    ' U04: with the error log of the connection on, a statement the database refuses is logged, and the database log
    ' form lists it among the errors.
    <Fact>
    Public Sub TheDatabaseLogListsAStatementTheDatabaseRefused()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Listed As New List(Of String)
        eu.Connection.WriteErrLog = True
        Try
            Assert.ThrowsAny(Of Exception)(Sub() eu.Connection.Execute("Update t_NoSuchTable Set FName='x'"))
            Using d As New FormDriver
                d.On("FrmDBLog", Sub(f, n)
                                     Find(Of CheckBox)(f, "chkErrLog").Checked = True
                                     For Each r As DataGridViewRow In Find(Of DataGridView)(f, "Grid").Rows
                                         Listed.Add(CStr(r.Cells("语句").Value))
                                     Next
                                     f.Close()
                                 End Sub)
                eu.ShowDBLog(FormShowConstants.vbModal)
            End Using
        Finally
            eu.Connection.WriteErrLog = False
        End Try
        Assert.Contains("Update t_NoSuchTable Set FName='x'", Listed)
    End Sub

    ' U04: a record another computer is editing is reported as locked, until the administrator unlocks it in the
    ' lock manager of the user list.
    <Fact>
    Public Sub ALockedRecordIsRefusedUntilTheAdministratorUnlocksIt()
        Dim eu = m_Db.LoginAsAdmin()
        m_Db.Connect().Execute("Insert into t_LockData(FTableName,FComputerName,FDataKey,FDescript,FUserName,FLockTime)Values('Bill_Loss_Base','STORE-PC','7','','clerk',getdate())")
        Dim Computer As String = Nothing
        Assert.True(eu.IsDataLocked("Bill_Loss_Base", "7", False, Computer))
        Assert.Equal("STORE-PC", Computer)
        Using d As New FormDriver
            d.Answer = Function(m) If(m.Contains("解锁"), DialogResult.Yes, DialogResult.None)
            d.On("frmUser", Sub(f, n) If n = 0 Then ClickCommand(f, "cmdUnLockData") Else f.Close())
            d.On("frmLockDataMgr", Sub(f, n)
                                       If n > 0 Then f.Close() : Return
                                       Dim g = Find(Of DataGridView)(f, "Grid")
                                       g.ClearSelection()
                                       g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("FDataKey").Value) = "7").Selected = True
                                       FormDriver.Click(f, "btnUnLock")
                                   End Sub)
            eu.ShowUser(FormShowConstants.vbModal)
        End Using
        Assert.False(eu.IsDataLocked("Bill_Loss_Base", "7", False))
    End Sub

    ' U05: the administrator restores a backup as a new account set in the account manager; it is registered with
    ' the dates its database holds, and listed.
    <Fact>
    Public Sub RestoringABackupAsANewAccountSetRegistersAndListsIt()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("Update t_AccountInfo Set FStartDate='2025-01-01',FEndDate='2025-12-31' Where FDBName='EasyStockMgr'")
        Dim BackFile = Path.Combine(m_Db.DataDir, "books2025.bak")
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@File", BackFile, SqlDbType.NVarChar)
        m_Db.Connect("master").Execute("backup database EasyStockMgr to disk=@File", p)
        Dim Listed As New List(Of String)
        Using d As New FormDriver
            d.On("frmActMgr", Sub(f, n)
                                  If n = 0 Then FormDriver.Click(f, "btnRestore") : Return
                                  Dim g = Find(Of EasyGrid)(f, "EasyGrid1")
                                  For r = 0 To g.Rows.Count - 1
                                      Listed.Add(CStr(g.Item(r, "FName")))
                                  Next
                                  f.Close()
                              End Sub)
            d.On("frmActRestore", Sub(f, n)
                                      If n > 0 Then f.Close() : Return
                                      FormDriver.SetText(f, "cmbDBServerName", "127.0.0.1," & m_Db.Port)
                                      FormDriver.SetText(f, "txtCode", "A2025")
                                      FormDriver.SetText(f, "txtName", "Books 2025")
                                      FormDriver.SetText(f, "txtDBName", "Stock2025")
                                      FormDriver.SetText(f, "txtDBBackFile", BackFile)
                                      FormDriver.SetText(f, "txtDBPath", m_Db.DataDir & "/")
                                      FormDriver.Click(f, "btnOK")
                                  End Sub)
            eu.AccountMgr(FormShowConstants.vbModal)
            Assert.Contains(d.Messages, Function(m) m.Contains("还原成功"))
        End Using
        Assert.Contains("Books 2025", Listed)
        Assert.Equal(New Date(2025, 1, 1), CDate(Cnn.GetSingleValue("Select FStartDate from t_AccountInfo Where FCode='A2025'")))
        Assert.Equal(1, CInt(m_Db.Connect("Stock2025").GetSingleValue("Select count(*) from t_User Where FUserName='admin'")))
    End Sub

    ' U06: the account database is backed up to a file on the server; the file restores to the same data.
    <Fact>
    Public Sub BackingUpTheAccountDatabaseWritesAFileThatRestoresIt()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Dir = Path.Combine(m_Db.DataDir, "backups")
        Directory.CreateDirectory(Dir)
        Using d As New FormDriver
            d.On("frmActBackFile", Sub(f, n)
                                       If n > 0 Then f.Close() : Return
                                       FormDriver.SetText(f, "txtPath", Dir)
                                       FormDriver.SetText(f, "txtFile", "stock.bak")
                                       FormDriver.Click(f, "btnOK")
                                   End Sub)
            eu.DBBackup()
            Assert.Contains(d.Messages, Function(m) m.Contains("备份成功"))
        End Using
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@File", Path.Combine(Dir, "stock.bak"), SqlDbType.NVarChar)
        m_Db.Connect("master").Execute("restore database StockCopy from disk=@File", p)
        Assert.Equal(CInt(m_Db.Connect().GetSingleValue("Select count(*) from t_User")), CInt(m_Db.Connect("StockCopy").GetSingleValue("Select count(*) from t_User")))
    End Sub

    ' U08: the administrator gives the clients' codes a new format and last code in the code format list; the next
    ' automatic code follows them.
    <Fact>
    Public Sub ChangingACodeFormatChangesTheNextAutomaticCode()
        Dim eu = m_Db.LoginAsAdmin()
        m_Db.Connect().Execute("Update t_DBKey Set FFormat='#####',FMaxKey='0' Where FTableName='Base_Client' And FFieldName='FCode'")
        Assert.Equal("00001", eu.GetDBKey("Base_Client", "FCode"))
        Using d As New FormDriver
            d.On("frmCodeFormatSet", Sub(f, n)
                                         If n > 0 Then f.Close() : Return
                                         Dim g = Find(Of DataGridView)(f, "Grid")
                                         Dim r = g.Rows.Cast(Of DataGridViewRow)().First(Function(x) CStr(x.Cells("FTableName").Value) = "Base_Client")
                                         r.Cells("FFormat").Value = "C-###"
                                         r.Cells("FMaxKey").Value = "C-005"
                                         FormDriver.Click(f, "btnSave")
                                     End Sub)
            eu.DataCodeFormatSet(FormShowConstants.vbModal)
        End Using
        Assert.Equal("C-006", eu.GetDBKey("Base_Client", "FCode"))
    End Sub

    ' U09: in the grid settings a user renames one column and hides another; a grid opened afterwards shows them so.
    <Fact>
    Public Sub ColumnsRenamedAndHiddenInTheGridSettingsStaySoInTheNextGrid()
        Dim eu = m_Db.LoginAsAdmin()
        Dim NewGrid = Function()
                          Dim g As New EasyGrid
                          g.Cols.Add().FieldName = "FName"
                          g.Cols(0).Name = "FName" : g.Cols(0).Caption = "名称"
                          g.Cols.Add().FieldName = "FQty"
                          g.Cols(1).Name = "FQty" : g.Cols(1).Caption = "数量"
                          Return g
                      End Function
        Using Host As New Form, First = NewGrid(), d As New FormDriver
            Host.Controls.Add(First)
            d.On("frmGridSet", Sub(f, n)
                                   If n > 0 Then f.Close() : Return
                                   Dim g = Find(Of EasyGrid)(f, "grid")
                                   g.Item(g.FindRow("FQty", 0, "FFieldName", False, True, True), "FCaption") = "Quantity"
                                   g.Item(g.FindRow("FName", 0, "FFieldName", False, True, True), "FVisible") = False
                                   FormDriver.Click(f, "btnOk")
                               End Sub)
            eu.GridSet(First, "Stock.Materiel")
        End Using
        Using Second = NewGrid()
            eu.ReadGridSetting(Second, "Stock.Materiel")
            Assert.Equal("Quantity", Second.Cols("FQty").Caption)
            Assert.False(Second.Cols("FName").Visible)
        End Using
    End Sub

    ' U10: the user picks a skin in the skin menu: the open forms take its colours, and the choice is kept.
    <Fact>
    Public Sub PickingASkinInTheMenuRepaintsTheOpenForms()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("Insert Into t_skinproj(FProjName,FIsDefault,FVisible,FIndex)Values('Sky',0,1,1)")
        Cnn.Execute("Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1)Values('Sky','Form','Form'," & Color.LightSkyBlue.ToArgb() & ")")
        Dim OldSkin = eu.Skin
        Using Main As New Form, MainMenu As New C1.Win.C1Command.C1MainMenu, mnuSkin As New C1.Win.C1Command.C1CommandMenu
            mnuSkin.Text = "皮肤"
            MainMenu.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(mnuSkin))
            Main.Controls.Add(MainMenu)
            Main.Show()
            Try
                eu.LoadSkinsMenu(mnuSkin)
                eu.ShowUser(Main)
                Dim Users = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmUser")
                MenuItem(MainMenu, "皮肤", "Sky").PerformClick()
                Assert.Equal(Color.LightSkyBlue.ToArgb(), Users.BackColor.ToArgb())
                Assert.Equal("Sky", eu.ReadLocalValue("Skin"))
                Users.Close()
            Finally
                eu.DeleteLocalValue("Skin")
                eu.Skin = OldSkin
            End Try
        End Using
    End Sub

    ' U10: updating the skins clears the copy of the skin details kept in the local settings.
    <Fact>
    Public Sub UpdatingTheSkinsClearsTheirLocalCopy()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Local As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)
        Assert.True(eu.GetLocalConfigConnection(Local))
        If Not Local.TableExists("t_skindetail") Then Local.Execute("CREATE TABLE t_skindetail (FProjName varchar(50), FTopic varchar(50), FKey varchar(50), FIntValue1 int)")
        Local.Execute("Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1)Values('Sky','Form','Form',1)")
        eu.UpdateSkin()
        Assert.Equal(0, CInt(Local.GetSingleValue("Select count(*) from t_skindetail")))
        Local.Dispose()
    End Sub

    ' U11: the administrator sets the update mode to local (kept in Start.ini beside the program); updating then
    ' needs the updater Start.exe, which is not here.
    <Fact>
    Public Sub TheUpdateModeIsKeptBesideTheProgramAndUpdatingNeedsTheUpdater()
        Dim eu = m_Db.LoginAsAdmin()
        Dim StartIni = Path.Combine(Application.StartupPath, "Start.ini")
        Dim Before As String = If(File.Exists(StartIni), File.ReadAllText(StartIni), Nothing)
        Try
            Using d As New FormDriver
                d.On("frmUpdateModeSet", Sub(f, n)
                                             If n > 0 Then f.Close() : Return
                                             Find(Of RadioButton)(f, "RadioButton1").Checked = True
                                             FormDriver.Click(f, "btnOK")
                                         End Sub)
                eu.UpdateModeSet()
                Assert.Contains("UpdateMode=Local", File.ReadAllLines(StartIni))
                eu.UpdateOnLine()
                Assert.Contains(d.Messages, Function(m) m.Contains("缺少更新组件"))
            End Using
        Finally
            If Before Is Nothing Then File.Delete(StartIni) Else File.WriteAllText(StartIni, Before)
        End Try
    End Sub

    ' U12: without the USB key nothing registers, and the trial runs: the login tells the days left, and the
    ' registration box says the program is not registered.
    <Fact>
    Public Sub WithoutTheUsbKeyNothingRegistersAndTheTrialRuns()
        Dim eu = m_Db.LoginAsAdmin()
        Using d As New FormDriver
            Assert.False(eu.Register("Designer", "Client", "SN-1"))
            Assert.Equal("", eu.ClientName)
            Assert.False(eu.RegisterWithDB())
            eu.TryDays = 30
            Try
                eu.DeleteLocalValue("TryStartDate")
                Assert.True(eu.Login(2, "127.0.0.1," & m_Db.Port, "sa", "sa", SQLConnectType.SQLServer身份, "EasyStockMgr", False))
                eu.Register()
            Finally
                eu.TryDays = 0
                eu.DeleteLocalValue("TryStartDate")
            End Try
            Assert.Contains(d.Messages, Function(m) m.Contains("未检索到加密锁，不能注册"))
            Assert.Contains(d.Messages, Function(m) m.Contains("还剩 30 天"))
            Assert.Contains(d.Messages, Function(m) m.Contains("软件未注册") AndAlso m.Contains("试用剩余天数：30"))
        End Using
    End Sub

    ' U12: the locked system opens again only with the logged-in user's password.
    <Fact>
    Public Sub TheLockedSystemOpensOnlyWithTheUsersPassword()
        Dim eu = m_Db.LoginAsAdmin()
        Using d As New FormDriver
            d.On("Form", Sub(f, n)
                             If n > 1 Then f.Close() : Return
                             f.Controls.OfType(Of TextBox)().Single().Text = If(n = 0, "guess", "admin")
                             Dim Unlock = f.Controls.OfType(Of Button)().Single()
                             f.BeginInvoke(New MethodInvoker(Sub() Unlock.PerformClick()))
                         End Sub)
            eu.LockSystem()
            Assert.Equal(1, d.Messages.Where(Function(m) m.Contains("密码错误")).Count())
        End Using
    End Sub

    ' U13: the application start script stored in the database runs, with the objects the program hands it.
    <Fact>
    Public Sub TheApplicationStartScriptRunsWithTheProgramsObjects()
        Dim eu = m_Db.LoginAsAdmin()
        m_Db.Connect().Execute("Insert Into t_script(FClass,FEventName,FIndex,FScript)Values(0,'Application Start',1,'Cnn.Execute(""Insert Into t_OperateLog(FUserID,FComputerName,FDate,FDescript)Values(0,''script'',getdate(),''started'')"")')")
        Dim AddObjects As Easy.Win.EasyUser.EventHandler.OnBeforeVBAEngineCompileEventHandler = Sub(s, e) e.Engine.AddGlobalObject("Cnn", eu.Connection)
        AddHandler eu.EventHandler.OnBeforeVBAEngineCompile, AddObjects
        eu.ScriptEnable = True
        Try
            eu.RunApplicationStartScript()
        Finally
            eu.ScriptEnable = False
            RemoveHandler eu.EventHandler.OnBeforeVBAEngineCompile, AddObjects
        End Try
        Assert.Equal(1, CInt(m_Db.Connect().GetSingleValue("Select count(*) from t_OperateLog Where FDescript='started'")))
    End Sub

    ' U10: with the open user list, the user picks another language in the language menu: the list is shown in it.
    <Fact>
    Public Sub PickingALanguageInTheMenuTranslatesTheOpenForms()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("Insert Into t_LanguageType(FIndex,FIsDefault,FLanguageName,FVisible,FMenuText)Values(1,1,'中文',1,'中文')")
        Cnn.Execute("Insert Into t_LanguageType(FIndex,FIsDefault,FLanguageName,FVisible,FMenuText)Values(2,0,'English',1,'English')")
        Cnn.Execute("Insert Into t_LanguageData(FKey,FLanguageName,FText,FClass)Values('User.frmUser','English','Users',0)")
        Using Main As New Form, MainMenu As New C1.Win.C1Command.C1MainMenu, mnuLanguage As New C1.Win.C1Command.C1CommandMenu
            mnuLanguage.Text = "语言"
            MainMenu.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(mnuLanguage))
            Main.Controls.Add(MainMenu)
            Main.Show()
            Try
                eu.LoadLanguagesMenu(mnuLanguage)
                eu.ShowUser(Main)
                Dim Users = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmUser")
                Assert.Equal("用户管理", Users.Text)
                MenuItem(MainMenu, "语言", "English").PerformClick()
                Assert.Equal("Users", Users.Text)
                Assert.Equal("English", eu.ReadLocalValue("Language"))
                Users.Close()
            Finally
                eu.DeleteLocalValue("Language")
                eu.Language = Nothing
                eu.DefaultLanguage = Nothing
            End Try
        End Using
    End Sub
End Class
