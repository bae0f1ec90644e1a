Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Xunit

' EasyUser (part 007): the administrator's jobs, each driven through EasyUser and
' the forms it opens, on the warehouse database; the jobs the warehouse program's main window joins (help, skins,
' languages, lock, registration, update, the navigation cache, opening stock) through the program itself (001
' ModMain.Main and frmMain). The first start and the first login are in EasyUserTests.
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

    ' A command of a form's menus or toolbars, clicked and done.
    Private Shared Sub RunCommand(ByVal f As Form, ByVal CommandName As String)
        FindItem(f.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c)).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()), CommandName).PerformClick()
    End Sub

    ' An entry of a submenu of the main window's menu (a skin, a language), by its text.
    Private Shared Function SubMenuItem(ByVal Main As Form, ByVal MenuName As String, ByVal Text As String) As ToolStripItem
        Dim m = CType(FindItem(Main.MainMenuStrip.Items.Cast(Of ToolStripItem)(), MenuName), ToolStripMenuItem)
        Return m.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = Text)
    End Function

    ' The warehouse program's module (Friend): its fields are the libraries Sub Main wires.
    Private Shared ReadOnly Program As Type = GetType(通用仓库管理系统.frmMain).Assembly.GetType("通用仓库管理系统.ModMain")
    Private Shared ReadOnly HandlerHubs As String() = {"BillEvent", "ReportEvent", "UserEvent", "BaseEvent", "MenuEvent"}

    Private Shared Function ProgramField(ByVal Name As String) As Object
        Return Program.GetField(Name).GetValue(Nothing)
    End Function

    ' Runs the warehouse program as its user does (as WarehouseTests does): LogInfo.ini beside it names the server, the
    ' user logs in through the login form, Work runs in the main window once it shows, then the window closes. The
    ' program's handlers listen on the libraries' event hubs only while it runs; what it sets in them is undone after.
    Private Sub RunProgram(ByVal d As FormDriver, ByVal Work As Action(Of Form))
        Dim eu As EasyUser = ProgramField("EasyUser")
        Dim Bases As Easy.Win.EasyBase.EasyBase = ProgramField("EasyBase")
        Dim Bills As Easy.Win.MiriBex.MiriBex = ProgramField("MiriBex")
        Dim Reports As Easy.Win.EasyReport.EasyReport = ProgramField("EasyReport")
        Dim Hubs As Object() = {Bills.EventHandler, Reports.EventHandler, eu.EventHandler, Bases.EventHandler, CType(ProgramField("EasyMenu"), Easy.Win.MainMenu.EasyMenu).EventHandler}
        For i As Integer = 0 To HandlerHubs.Length - 1
            Program.GetProperty(HandlerHubs(i), BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(Nothing, Hubs(i))
        Next
        File.WriteAllLines(Path.Combine(m_Db.AppDir, "LogInfo.ini"), {"DBServer=127.0.0.1," & m_Db.Port, "DBUser=sa", "DBPwd=" & Easy.ET99MOD.Cryptogram("sa"),
                                                                        "DBConnectType=1", "DBName=EasyStockMgr"})
        eu.AppPath = m_Db.AppDir
        eu.FixedDBInfo = False
        d.On("FrmLoginSQLCenter", Sub(f, n)
                                      If n > 0 Then f.Close() : Return
                                      FormDriver.SetText(f, "CmbLoginUser", "admin")
                                      FormDriver.SetText(f, "TxtLoginPWD", "admin")
                                      FormDriver.Click(f, "btnLogin")
                                  End Sub)
        Dim Failure As Exception = Nothing, Shown As Boolean
        d.On("frmNvg", Sub(f, n)
                           If n > 0 OrElse Shown Then Return
                           Shown = True
                           Dim Main As Form = f.MdiParent
                           Main.BeginInvoke(New MethodInvoker(Sub()
                                                                  Try
                                                                      Work(Main)
                                                                  Catch ex As Exception
                                                                      Failure = ex
                                                                  End Try
                                                                  Main.Close()
                                                              End Sub))
                       End Sub)
        Try
            Program.GetMethod("Main").Invoke(Nothing, Nothing)
        Finally
            For Each Name In HandlerHubs
                Program.GetProperty(Name, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
            Next
            Bases.MdiParent = Nothing : Bills.MdiParent = Nothing : Reports.MdiParent = Nothing
            Bases.StatusBarStatePanel = Nothing : Bills.StatusBarStatePanel = Nothing : Bills.StatusBarHelpPanel = Nothing
            Reports.StatusBarStatePanel = Nothing : Reports.StatusBarHelpPanel = Nothing
            eu.TryDays = 0
            eu.ScriptEnable = False
        End Try
        If Failure IsNot Nothing Then Throw New InvalidOperationException("the work in the main window failed; messages: " & String.Join(" | ", d.Messages), Failure)
        Assert.True(Shown, "the main window did not show: " & String.Join("|", d.Messages))
    End Sub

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

    ' In the login form a user changes his password (old one first); then only the new one logs him in.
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

    ' The login form unfolds its data-source panel whole (测试连接 inside the form) and folds it away again.
    <Fact>
    Public Sub TheLoginFormShowsItsDataSourcePanelWholeWhenUnfolded()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Whole As New List(Of Boolean)
        Using d As New FormDriver
            d.On("FrmLoginSQLCenter", Sub(f, n)
                                          Dim Fits = Function(c As Control) f.ClientRectangle.Contains(f.RectangleToClient(c.RectangleToScreen(c.ClientRectangle)))
                                          Dim SrvSet = Find(Of Button)(f, "btnSrvSet")
                                          Whole.Add(Fits(Find(Of GroupBox)(f, "GroupBox1")) AndAlso Not Fits(Find(Of Button)(f, "btnTestDB")))
                                          SrvSet.PerformClick()
                                          Whole.Add(Fits(Find(Of GroupBox)(f, "GroupBox2")))
                                          SrvSet.PerformClick()
                                          Whole.Add(Not Fits(Find(Of Button)(f, "btnTestDB")))
                                          f.Close()
                                      End Sub)
            Assert.False(eu.Login())
        End Using
        Assert.Equal({True, True, True}, Whole)
    End Sub

    ' The administrator adds a user in the user list (new user, password twice); that user then logs in.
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

    ' In the rights form of a user the administrator lets him view all protected classes; he then may view one,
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

    ' In 按功能模块授权 the administrator picks a class's 查看 and grants it to a user with < (his menu then opens the
    ' class), copies those rights onto 新增, and takes 查看 away again with >.
    <Fact>
    Public Sub TheModuleRightsFormGrantsCopiesAndTakesRights()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Clerk = AddUser(22, "clerk22", "")
        AddProtectedClass("92", "")
        Dim Granted As Boolean
        Using d As New FormDriver
            d.On("frmUser", Sub(f, n) If n = 0 Then ClickCommand(f, "cmdFuctionSet2") Else f.Close())
            d.On("frmFunctionSet2", Sub(f, n)
                                        If n > 0 Then f.Close() : Return
                                        Dim Modules = Find(Of TreeView)(f, "tvwModule")
                                        Modules.Nodes("Basics").Expand()
                                        Dim ClassNode = Modules.Nodes("Basics").Nodes.Cast(Of TreeNode)().Single(Function(x) CStr(x.Tag) = "92")
                                        ClassNode.Expand()
                                        Dim Users = Find(Of TreeView)(f, "tvwUsers")
                                        Users.SelectedNode = Users.Nodes("Users").Nodes.Cast(Of TreeNode)().Single(Function(x) CStr(x.Tag) = "U" & Clerk)
                                        Modules.SelectedNode = ClassNode.Nodes("BasicView")
                                        Find(Of Button)(f, "btnAdd").PerformClick()
                                        Granted = eu.CheckEnabledBasicClass("92", Operate1Enum.View, False, False, Clerk)
                                        RunCommand(f, "cmdCopySetUsers")
                                        Modules.SelectedNode = ClassNode.Nodes("BasicAdd")
                                        RunCommand(f, "cmdPasteSetUsers")
                                        Modules.SelectedNode = ClassNode.Nodes("BasicView")
                                        Find(Of Easy.Win.Input.ListBox)(f, "lstAbleUsers").SelectedIndex = 0
                                        Find(Of Button)(f, "btnRemoveUser").PerformClick()
                                        f.Close()
                                    End Sub)
            eu.ShowUser(FormShowConstants.vbModal)
        End Using
        Assert.True(Granted)
        Assert.False(eu.CheckEnabledBasicClass("92", Operate1Enum.View, False, False, Clerk))
        Assert.True(eu.CheckEnabledBasicClass("92", Operate1Enum.Add, False, False, Clerk))
    End Sub

    ' A buyer entrusts his rights to a deputy for a month (from now), after 确定 without a user is refused; the
    ' deputy may then do what the buyer may.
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
                                           If n > 1 Then f.Close() : Return
                                           If n = 1 Then FormDriver.SetText(f, "cmbUser", "deputy")
                                           FormDriver.Click(f, "btnOK")
                                       End Sub)
            eu.UserEntrustMgr()
            Assert.Contains(d.Messages, Function(m) m.Contains("请指定用户"))
        End Using
        Assert.True(eu.CheckEnabledBasicClass("91", Operate1Enum.View, False, False, Deputy))
    End Sub

    ' What a user does is written to the operation log, and the log form lists it.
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

    ' With the error log of the connection on, a statement the database refuses is logged, and the database log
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

    ' A record another computer is editing is reported as locked, until the administrator unlocks it in the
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

    ' The administrator restores a backup as a new account set in the account manager; it is registered with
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

    ' The account database is backed up to a file in the folder the backup form offers (the server's data folder);
    ' the file restores to the same data.
    <Fact>
    Public Sub BackingUpTheAccountDatabaseWritesAFileThatRestoresIt()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Dir As String = Nothing
        Using d As New FormDriver
            d.On("frmActBackFile", Sub(f, n)
                                       If n > 0 Then f.Close() : Return
                                       Dir = Find(Of TextBox)(f, "txtPath").Text
                                       FormDriver.SetText(f, "txtFile", "stock.bak")
                                       FormDriver.Click(f, "btnOK")
                                   End Sub)
            eu.DBBackup()
            Assert.Contains(d.Messages, Function(m) m.Contains("备份成功"))
        End Using
        Assert.True(Directory.Exists(Dir), Dir)
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@File", Path.Combine(Dir, "stock.bak"), SqlDbType.NVarChar)
        m_Db.Connect("master").Execute("restore database StockCopy from disk=@File", p)
        Assert.Equal(CInt(m_Db.Connect().GetSingleValue("Select count(*) from t_User")), CInt(m_Db.Connect("StockCopy").GetSingleValue("Select count(*) from t_User")))
    End Sub

    ' The administrator gives the clients' codes a new format and last code in the code format list; the next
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

    ' In the grid settings a user renames one column and hides another; a grid opened afterwards shows them so.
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

    ' With the user list open, the user picks a skin and then a language in the main window's 系统 menu: the main
    ' window and the list take the skin's colours, the list the language's texts, and both choices are kept.
    <Fact>
    Public Sub PickingASkinAndALanguageInTheSystemMenuAppliesThem()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Cnn = m_Db.Connect()
        Cnn.Execute("Insert Into t_skinproj(FProjName,FIsDefault,FVisible,FIndex)Values('Sky',0,1,1)")
        Cnn.Execute("Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1)Values('Sky','Form','Form'," & Color.LightSkyBlue.ToArgb() & ")")
        Cnn.Execute("Insert Into t_LanguageType(FIndex,FIsDefault,FLanguageName,FVisible,FMenuText)Values(1,1,'中文',1,'中文')")
        Cnn.Execute("Insert Into t_LanguageType(FIndex,FIsDefault,FLanguageName,FVisible,FMenuText)Values(2,0,'English',1,'English')")
        Cnn.Execute("Insert Into t_LanguageData(FKey,FLanguageName,FText,FClass)Values('User.frmUser','English','Users',0)")
        Dim OldSkin = eu.Skin
        Dim Colours As New List(Of Integer), Titles As New List(Of String)
        Try
            Using d As New FormDriver
                RunProgram(d, Sub(Main)
                                  eu.ShowUser(Main)
                                  Dim Users = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmUser")
                                  Titles.Add(Users.Text)
                                  SubMenuItem(Main, "cmdSkinMenu", "Sky").PerformClick()
                                  Colours.AddRange({Main.BackColor.ToArgb(), Users.BackColor.ToArgb()})
                                  SubMenuItem(Main, "cmdLanguageMenu", "English").PerformClick()
                                  Titles.Add(Users.Text)
                                  Users.Close()
                              End Sub)
            End Using
            Assert.Equal({Color.LightSkyBlue.ToArgb(), Color.LightSkyBlue.ToArgb()}, Colours)
            Assert.Equal({"用户管理", "Users"}, Titles)
            Assert.Equal("Sky", eu.ReadLocalValue("Skin"))
            Assert.Equal("English", eu.ReadLocalValue("Language"))
        Finally
            eu.DeleteLocalValue("Skin")
            eu.DeleteLocalValue("Language")
            eu.Skin = OldSkin
            eu.Language = Nothing
            eu.DefaultLanguage = Nothing
        End Try
    End Sub

    ' Updating the skins clears the copy of the skin details kept in the local settings.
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

    ' In the main window's 帮助 menu the administrator sets the update mode to local (kept in Start.ini beside the
    ' program); 在线升级 then starts the updater beside the program (Start.exe, here the stand-in the build puts in out/)
    ' with the update server's settings (Upgrade.ini), and the update mode is saved again after it.
    <Fact>
    Public Sub OnlineUpdateStartsTheUpdaterInTheModeSetInItsSettings()
        Dim Dir = Application.StartupPath
        Dim Files = {"Start.ini", "Upgrade.ini", "Start.exe", "Start.log"}
        Dim Before = Files.ToDictionary(Function(x) x, Function(x) If(File.Exists(Path.Combine(Dir, x)), File.ReadAllBytes(Path.Combine(Dir, x)), Nothing))
        Try
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Start.exe"), Path.Combine(Dir, "Start.exe"), True)
            File.WriteAllLines(Path.Combine(Dir, "Upgrade.ini"), {"Server=127.0.0.1", "Dir=/stock/update", "User=upduser"})
            File.Delete(Path.Combine(Dir, "Start.log"))
            Using d As New FormDriver
                d.On("frmUpdateModeSet", Sub(f, n)
                                             If n > 0 Then f.Close() : Return
                                             Find(Of RadioButton)(f, "RadioButton1").Checked = True
                                             FormDriver.Click(f, "btnOK")
                                         End Sub)
                RunProgram(d, Sub(Main)
                                  RunCommand(Main, "cmdUpdateModeSet")
                                  RunCommand(Main, "cmdUpdateOnLine")
                                  RunCommand(Main, "cmdUpdateModeSet")
                              End Sub)
            End Using
            Assert.Contains("UpdateMode=Local", File.ReadAllLines(Path.Combine(Dir, "Start.ini")))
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

    ' Without the USB key nothing registers, and the trial runs: the login tells the days left, and the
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

    ' 锁定系统 in the main window's 系统 menu locks the system until the logged-in user's password is typed, and 注册
    ' in its 帮助 menu tells that the program is not registered (no USB key).
    <Fact>
    Public Sub TheMainWindowLocksTheSystemUntilThePasswordAndShowsTheRegistration()
        Using d As New FormDriver
            d.On("Form", Sub(f, n)
                             If n > 1 Then f.Close() : Return
                             f.Controls.OfType(Of TextBox)().Single().Text = If(n = 0, "guess", "admin")
                             Dim Unlock = f.Controls.OfType(Of Button)().Single()
                             f.BeginInvoke(New MethodInvoker(Sub() Unlock.PerformClick()))
                         End Sub)
            RunProgram(d, Sub(Main)
                              RunCommand(Main, "cmdLockSystem")
                              RunCommand(Main, "cmdRegister")
                          End Sub)
            Assert.Equal(1, d.Messages.Where(Function(m) m.Contains("密码错误")).Count())
            Assert.Contains(d.Messages, Function(m) m.Contains("软件未注册"))
        End Using
    End Sub

    ' Help in the main window (its 帮助 command, also on the toolbar and F1) and in a library's window (whose
    ' help command raises OnHelpClick, which the program answers) opens the library's help once each, and the program
    ' goes on (here the help page is missing, which the library says).
    <Fact>
    Public Sub HelpOpensTheLibrarysHelpAndTheProgramGoesOn()
        Using d As New FormDriver
            RunProgram(d, Sub(Main)
                              RunCommand(Main, "cmdHelp")
                              CType(ProgramField("EasyUser"), EasyUser).ShowUser(Main)
                              Dim Users = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmUser")
                              RunCommand(Users, "cmdHelp")
                              Users.Close()
                          End Sub)
            Assert.Equal(2, d.Messages.Where(Function(m) m.Contains("没有找到帮助文件")).Count())
        End Using
    End Sub

    ' In the main window's 系统 menu the user keeps the navigation layers locally (导航保存设置), and 重新下载导航
    ' drops the local copy, so the layers are read from the server again.
    <Fact>
    Public Sub TheSystemMenuKeepsTheNavigationLocallyAndDownloadsItAgain()
        Dim eu = m_Db.LoginAsAdmin()
        Dim Local As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)
        Assert.True(eu.GetLocalConfigConnection(Local))
        For Each t In {"t_menu_nvg_layer", "t_menu_nvg_layer_ctl", "t_menu_nvg_layer_correlative"}
            If Not Local.TableExists(t) Then Local.Execute("CREATE TABLE " & t & " (FLayerID varchar(50))")
        Next
        Try
            Using d As New FormDriver
                d.On("frmNvgSaveSet", Sub(f, n)
                                          If n > 0 Then f.Close() : Return
                                          Find(Of RadioButton)(f, "rdoNvgLocal").Checked = True
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
                RunProgram(d, Sub(Main)
                                  RunCommand(Main, "cmdNvgSaveSet")
                                  RunCommand(Main, "cmdReDownloadNvg")
                              End Sub)
            End Using
            Assert.Equal(1, CInt(eu.ReadLocalValue("EasyMainMenu-Nvg-Save-2", 0)))
            Assert.False(Local.TableExists("t_menu_nvg_layer"))
        Finally
            eu.SaveLocalValue("EasyMainMenu-Nvg-Save-2", 0)
            Local.Dispose()
        End Try
    End Sub

    ' The administrator types an opening amount with decimals (25.5) into 期初数据录入 (辅助模块 of the main window's
    ' menu tree) and saves: it is kept, and the storage's stock moves by it.
    <Fact>
    Public Sub AnOpeningAmountWithDecimalsIsSaved()
        Dim Cnn = m_Db.Connect()
        For Each Statement In {"Delete from Base_Storage", "Delete from Base_Materiel", "Delete from Materiel_Stock", "Delete from Period Where FYear<>0",
                               "Insert into Base_Storage(FID,FParentID,FCode,FName,FDisabled) Values(1,0,'01',N'总仓',0)",
                               "Insert into Base_Materiel(FID,FParentID,FCode,FName,FDisabled) Values(11,0,'S01',N'螺丝',0)"}
            Cnn.Execute(Statement)
        Next
        Using d As New FormDriver
            d.On("frmMaterielInitInput", Sub(f, n)
                                             Dim g = Find(Of DataGridView)(f, "grdData")
                                             If n > 0 Then g.CancelEdit() : f.Close() : Return
                                             g.CurrentCell = g.Rows(0).Cells("FInitMoney")
                                             g.BeginEdit(True)
                                             g.EditingControl.Text = "25.5"
                                             FormDriver.Click(f, "btnSave")
                                         End Sub)
            RunProgram(d, Sub(Main)
                              Dim Tree = Find(Of TreeView)(Main, "TreeView1")
                              Dim Root = Tree.Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "辅助模块")
                              Root.Expand()
                              Tree.SelectedNode = Root.Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "期初数据录入")
                              GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tree, {EventArgs.Empty})
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("期初数据已保存"))
        End Using
        Assert.Equal(25.5D, CDec(Cnn.GetSingleValue("Select FInitMoney from Materiel_Stock Where FStorageID=1 And FMaterielID=11")))
        Assert.Equal(25.5D, CDec(Cnn.GetSingleValue("Select FStockMoney from Materiel_Stock Where FStorageID=1 And FMaterielID=11")))
    End Sub

    ' The application start script stored in the database runs, with the objects the program hands it.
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
End Class
