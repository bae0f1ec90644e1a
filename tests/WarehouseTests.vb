Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.MiriBex
Imports Xunit

' The warehouse program (part 001) run as its users run it: ModMain.Main logs the
' administrator in through the login form on the server that LogInfo.ini in the program folder names, and shows
' frmMain; each job is then done in the main window: its menu tree, the bill windows of the program's MiriBex, the
' program's own forms. The rules of ModMain's bill handlers are seen through real saves and checks of bills.
Public Class WarehouseTests
    Implements IClassFixture(Of StockDatabaseFixture), IDisposable

    Private ReadOnly m_Db As StockDatabaseFixture
    Private ReadOnly Cnn As EasyDBConnection

    ' The program's module (Friend): its fields are the ones Sub Main wires.
    Private Shared ReadOnly Program As Type = GetType(通用仓库管理系统.frmMain).Assembly.GetType("通用仓库管理系统.ModMain")
    Private Shared ReadOnly HandlerHubs As String() = {"BillEvent", "ReportEvent", "UserEvent", "BaseEvent", "MenuEvent"}

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        Cnn = Db.Connect()
        MakeStock()
        For Each t In {"Bill_SaleOutput_Base", "Bill_SaleOutput_Detail", "Bill_Move_Base", "Bill_Move_Detail", "Bill_StorageCheck_Base", "Bill_StorageCheck_Detail",
                       "Bill_Loss_Base", "Bill_Loss_Detail", "Bill_StorageCheckInput_Base", "Bill_StorageCheckInput_Detail"}
            Cnn.Execute("Delete from " & t)
        Next
        ' The open period starts on the first of the month two months ago; no month is closed.
        Cnn.Execute("Delete from Period")
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@Start", PeriodStart, SqlDbType.DateTime)
        Cnn.Execute("Insert into Period(FYear,FMonth,FPeriod,FStartDate) Values(0,0,'000000',@Start)", p)
        ' The program's handlers listen on the libraries' shared event hubs only while its tests run.
        Dim Hubs As Object() = {Bills.EventHandler, Reports.EventHandler, Users.EventHandler, Bases.EventHandler, Menus.EventHandler}
        For i As Integer = 0 To HandlerHubs.Length - 1
            Program.GetProperty(HandlerHubs(i), BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(Nothing, Hubs(i))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Name In HandlerHubs
            Program.GetProperty(Name, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        Next
        ' What Sub Main and frmMain set in the libraries' shared state, back to where the other tests expect it.
        Bases.MdiParent = Nothing : Bills.MdiParent = Nothing : Reports.MdiParent = Nothing
        Bases.StatusBarStatePanel = Nothing : Bills.StatusBarStatePanel = Nothing : Bills.StatusBarHelpPanel = Nothing
        Reports.StatusBarStatePanel = Nothing : Reports.StatusBarHelpPanel = Nothing
        Users.TryDays = 0
        Users.ScriptEnable = False
        Cnn.Close()
    End Sub

#Region "the program"
    Private Shared Function Field(ByVal Name As String) As Object
        Return Program.GetField(Name).GetValue(Nothing)
    End Function
    Private Shared ReadOnly Property Users As Easy.Win.EasyUser.EasyUser
        Get
            Return Field("EasyUser")
        End Get
    End Property
    Private Shared ReadOnly Property Bills As Easy.Win.MiriBex.MiriBex
        Get
            Return Field("MiriBex")
        End Get
    End Property
    Private Shared ReadOnly Property Bases As Easy.Win.EasyBase.EasyBase
        Get
            Return Field("EasyBase")
        End Get
    End Property
    Private Shared ReadOnly Property Reports As Easy.Win.EasyReport.EasyReport
        Get
            Return Field("EasyReport")
        End Get
    End Property
    Private Shared ReadOnly Property Menus As Easy.Win.MainMenu.EasyMenu
        Get
            Return Field("EasyMenu")
        End Get
    End Property

    ' The program folder: LogInfo.ini names the server (as the login form's data-source settings save it).
    Private Sub WriteLogInfo(ByVal AppDir As String, ByVal Port As Integer)
        File.WriteAllLines(Path.Combine(AppDir, "LogInfo.ini"), {"DBServer=127.0.0.1," & Port, "DBUser=sa", "DBPwd=" & Easy.ET99MOD.Cryptogram("sa"),
                                                                 "DBConnectType=1", "DBName=EasyStockMgr"})
    End Sub

    ' Starts the program (ModMain.Main) as its user does: the administrator (or User, whose password is his name) logs
    ' in through the login form; Work runs in the main window once it shows (its navigation window is the last one
    ' opened), then the window closes.
    Private Sub RunProgram(ByVal d As FormDriver, ByVal Work As Action(Of Form), Optional ByVal AppDir As String = Nothing, Optional ByVal Port As Integer = 0, Optional ByVal User As String = "admin")
        If AppDir Is Nothing Then AppDir = m_Db.AppDir
        WriteLogInfo(AppDir, If(Port = 0, m_Db.Port, Port))
        Users.AppPath = AppDir
        Users.FixedDBInfo = False
        d.On("FrmLoginSQLCenter", Sub(f, n)
                                      If n > 0 Then f.Close() : Return
                                      FormDriver.SetText(f, "CmbLoginUser", User)
                                      FormDriver.SetText(f, "TxtLoginPWD", User)
                                      FormDriver.Click(f, "btnLogin")
                                  End Sub)
        ' The libraries' About box that an unregistered copy shows on opening a bill window.
        d.On("FrmAbout", Sub(f, n) f.Close())
        Dim Failure As Exception = Nothing, Shown As Boolean
        d.On("frmNvg", Sub(f, n)
                           If n > 0 OrElse Shown Then Return
                           Shown = True
                           Dim Main As Form = f.MdiParent
                           ' The work runs after this step (the driver answers no form while a step runs).
                           Main.BeginInvoke(New MethodInvoker(Sub()
                                                                  Try
                                                                      Work(Main)
                                                                  Catch ex As Exception
                                                                      Failure = ex
                                                                  End Try
                                                                  ' Windows left open (bills) go without asking; then the main window closes.
                                                                  For Each c In Main.MdiChildren
                                                                      If c IsNot f Then c.Dispose()
                                                                  Next
                                                                  Main.Close()
                                                              End Sub))
                       End Sub)
        Program.GetMethod("Main").Invoke(Nothing, Nothing)
        If Failure IsNot Nothing Then Throw New InvalidOperationException("the work in the main window failed; messages: " & String.Join(" | ", d.Messages), Failure)
        Assert.True(Shown, "the main window did not show: " & String.Join("|", d.Messages))
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ' Runs a command of the program's menu tree (辅助模块, or the node at the end of Path), as a double click on its
    ' node does.
    Private Shared Sub MenuCommand(ByVal Main As Form, ByVal ParamArray Path() As String)
        If Path.Length = 1 Then Path = {"辅助模块", Path(0)}
        Dim tv = Find(Of TreeView)(Main, "TreeView1")
        Dim Nodes = tv.Nodes, Node As TreeNode = Nothing
        For Each Name In Path
            Node = Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = Name)
            Node.Expand()
            Nodes = Node.Nodes
        Next
        tv.SelectedNode = Node
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tv, {EventArgs.Empty})
    End Sub

    ' A bill window of the program's MiriBex (a window of the main window), in browse mode or on a new bill.
    Private Shared Function OpenBill(ByVal TemplateID As String, Optional ByVal BillID As Integer = 0) As BillManagerForm
        Dim f = CType(Bills.ShowBill(TemplateID, True, Nothing, FormBorderStyle.Sizable, Nothing, FormShowConstants.vbModeless, OperateModeEnum.Brow, BillID), BillManagerForm)
        If BillID = 0 Then Bills.DoCommand(f, "cmdNew")
        Return f
    End Function

    Private Shared Sub SetHead(ByVal f As BillManagerForm, ByVal ParamArray Values() As Object)
        For i As Integer = 0 To Values.Length - 1 Step 2
            Bills.DataWindow(f)(CStr(Values(i))).Value = Values(i + 1)
        Next
    End Sub

    ' Types a line into the bill's grid (the first line is there on a new bill), column by column.
    Private Shared Sub AddLine(ByVal f As BillManagerForm, ByVal ParamArray Values() As Object)
        Dim g = Bills.DataWindow(f).Grid
        If g.Rows.Count = 0 OrElse Val(g.Item(g.Rows.Count - 1, "FMaterielID") & "") <> 0 Then Bills.DoCommand(f, "cmdAddRow")
        For i As Integer = 0 To Values.Length - 1 Step 2
            g.Item(g.Rows.Count - 1, CStr(Values(i))) = Values(i + 1)
        Next
    End Sub

    ' Saves (or checks, ...) the bill: True when the window took the command (back in browse mode, the flag set).
    Private Shared Function Save(ByVal f As BillManagerForm) As Boolean
        Bills.DoCommand(f, "cmdSave")
        Return Bills.DataWindow(f).OperateMode = OperateModeEnum.Brow
    End Function

    ' Clicks a command of a form's menus or toolbars (the item that shows it), and waits for it.
    Private Shared Sub Press(ByVal f As Control, ByVal CommandName As String)
        Dim Items As New List(Of ToolStripItem)
        Dim AddItems As Action(Of ToolStripItemCollection) = Sub(c)
                                                                 For Each it As ToolStripItem In c
                                                                     Items.Add(it)
                                                                     If TypeOf it Is ToolStripDropDownItem Then AddItems(CType(it, ToolStripDropDownItem).DropDownItems)
                                                                 Next
                                                             End Sub
        Dim Walk As Action(Of Control) = Sub(c)
                                             If TypeOf c Is ToolStrip Then AddItems(CType(c, ToolStrip).Items)
                                             For Each ch As Control In c.Controls
                                                 Walk(ch)
                                             Next
                                         End Sub
        Walk(f)
        Items.First(Function(x) x.Name = CommandName).PerformClick()
    End Sub

    Private Function Value(ByVal Sql As String) As Object
        Return Cnn.GetSingleValue(Sql)
    End Function
#End Region

#Region "test data: storages, goods and stock (made in the basic-data screens)"
    Private Shared ReadOnly PeriodStart As Date = DateSerial(Today.Year, Today.Month - 2, 1)
    Private Const Store1 As Integer = 1, Store2 As Integer = 2, Screw As Integer = 11, Nail As Integer = 12

    ' Two storages, two goods, and the stock of storage 1: 10 screws (worth 50) and 4 nails (worth 8).
    Private Sub MakeStock()
        Cnn.Execute("Delete from Base_Storage") : Cnn.Execute("Delete from Base_Materiel") : Cnn.Execute("Delete from Materiel_Stock") : Cnn.Execute("Delete from Materiel_Stock_Check")
        Cnn.Execute("Insert into Base_Storage(FID,FParentID,FCode,FName,FDisabled) Values(1,0,'01',N'总仓',0)")
        Cnn.Execute("Insert into Base_Storage(FID,FParentID,FCode,FName,FDisabled) Values(2,0,'02',N'分仓',0)")
        Cnn.Execute("Insert into Base_Materiel(FID,FParentID,FCode,FName,FDisabled) Values(11,0,'S01',N'螺丝',0)")
        Cnn.Execute("Insert into Base_Materiel(FID,FParentID,FCode,FName,FDisabled) Values(12,0,'N01',N'钉子',0)")
        Cnn.Execute("Insert into Materiel_Stock(FStorageID,FMaterielID,FInitNumber,FInitMoney,FStockNumber,FStockMoney) Values(1,11,0,0,10,50)")
        Cnn.Execute("Insert into Materiel_Stock(FStorageID,FMaterielID,FInitNumber,FInitMoney,FStockNumber,FStockMoney) Values(1,12,0,0,4,8)")
    End Sub
#End Region

    ' The program starts, the administrator logs in through the login form, and the main window shows the menu
    ' tree, hosts the libraries' windows and names the operator in its status bar.
    <Fact>
    Public Sub TheProgramStartsAfterLoginWithItsMenuTreeAndOperator()
        Dim Roots As New List(Of String), Parent As Object = Nothing, Main As Form = Nothing, OperatorText As String = ""
        Using d As New FormDriver
            RunProgram(d, Sub(f)
                              Main = f
                              For Each n As TreeNode In Find(Of TreeView)(f, "TreeView1").Nodes
                                  Roots.Add(n.Text)
                              Next
                              Parent = Bills.MdiParent
                              OperatorText = Find(Of StatusStrip)(f, "StatusStrip1").Items("stbUser").Text
                          End Sub)
        End Using
        Assert.Equal({"我的工作", "我的报表", "基础设置", "管理模块", "辅助模块", "批量处理", "报表查询"}, Roots.Take(7).ToArray())
        Assert.Same(Main, Parent)
        Assert.Contains("admin", OperatorText)
        Assert.Equal(2, CInt(Field("UserID")))
    End Sub

    ' The main window's menu tree lists the program's own commands under 辅助模块; the navigation window, closed
    ' and opened again from the window menu, sets the status bar back to ready.
    <Fact>
    Public Sub TheMenuTreeListsTheProgramsCommandsAndTheNavigationWindowComesBack()
        Dim Commands As New List(Of String), State As String = "", Back As Boolean
        Using d As New FormDriver
            RunProgram(d, Sub(f)
                              Dim Root = Find(Of TreeView)(f, "TreeView1").Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "辅助模块")
                              Root.Expand()
                              For Each n As TreeNode In Root.Nodes
                                  Commands.Add(n.Text)
                              Next
                              f.MdiChildren.Single(Function(c) TypeOf c Is 通用仓库管理系统.frmNvg).Close()
                              Dim Status = Find(Of StatusStrip)(f, "StatusStrip1").Items("stbState")
                              Status.Text = "正在查询..."
                              Press(f, "cmdNavigation")
                              State = Status.Text
                              Back = f.MdiChildren.Any(Function(c) TypeOf c Is 通用仓库管理系统.frmNvg AndAlso c.Visible)
                          End Sub)
        End Using
        Assert.Equal({"系统初始化", "期初数据录入", "期间设置", "月末结账", "年度结转", "下发盘点数据"}, Commands.ToArray())
        Assert.True(Back)
        Assert.Equal("就绪", State)
    End Sub

    ' A stock bill dated in the open period is saved with its lines; the same bill dated before the period's
    ' start is refused.
    <Fact>
    Public Sub AStockBillIsSavedInTheOpenPeriodButNotBeforeIt()
        Dim Early As Boolean, Saved As Boolean, BillID As Integer
        Using d As New FormDriver
            RunProgram(d, Sub(f)
                              Dim b = OpenBill("SaleOutput")
                              SetHead(b, "FDate", PeriodStart.AddDays(-1), "FStorageID", Store1)
                              AddLine(b, "FMaterielID", Screw, "FMaterielCode", "S01", "FNumber", 3)
                              Early = Save(b)
                              SetHead(b, "FDate", PeriodStart)
                              Saved = Save(b)
                              BillID = Bills.DataWindow(b).CurBillID
                          End Sub)
            Assert.False(Early)
            Assert.Contains(d.Messages, Function(m) m.Contains("日期不能小于本月起始日期"))
        End Using
        Assert.True(Saved)
        Assert.Equal(PeriodStart, CDate(Value("select FDate from Bill_SaleOutput_Base where FBillID=" & BillID)))
        Assert.Equal(3D, CDec(Value("select FNumber from Bill_SaleOutput_Detail where FBillID=" & BillID)))
    End Sub

    ' BeforeSave: a date after today is saved only when the user confirms it.
    <Fact>
    Public Sub ABillDatedAfterTodayIsSavedOnlyWhenConfirmed()
        Dim Answer As DialogResult = DialogResult.No, First As Boolean, Second As Boolean
        Using d As New FormDriver
            d.Answer = Function(t) If(t.Contains("日期大于当前日期"), Answer, DialogResult.None)
            RunProgram(d, Sub(f)
                              Dim b = OpenBill("SaleOutput")
                              SetHead(b, "FDate", Today.AddDays(3), "FStorageID", Store1)
                              AddLine(b, "FMaterielID", Screw, "FNumber", 1)
                              First = Save(b)
                              Answer = DialogResult.Yes
                              Second = Save(b)
                          End Sub)
            Assert.Equal(2, d.Messages.Where(Function(m) m.Contains("日期大于当前日期")).Count)
        End Using
        Assert.False(First)
        Assert.True(Second)
        Assert.Equal(1, CInt(Value("select count(*) from Bill_SaleOutput_Base")))
    End Sub

    ' BeforeSave: a move bill needs two different storages.
    <Fact>
    Public Sub AMoveBillWithinOneStorageIsRefused()
        Dim Same As Boolean, Two As Boolean
        Using d As New FormDriver
            RunProgram(d, Sub(f)
                              Dim b = OpenBill("MoveBill")
                              SetHead(b, "FDate", PeriodStart, "FStorageOutID", Store1, "FStorageInID", Store1)
                              AddLine(b, "FMaterielID", Screw, "FNumber", 2)
                              Same = Save(b)
                              SetHead(b, "FStorageInID", Store2)
                              Two = Save(b)
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("调入调出仓库不能相同"))
        End Using
        Assert.False(Same)
        Assert.True(Two)
        Assert.Equal(Store2, CInt(Value("select FStorageInID from Bill_Move_Base")))
    End Sub

    ' A saved sale of Number screws from storage 1 (10 in stock), in its window.
    Private Shared Function SavedSale(ByVal Number As Integer, Optional ByVal BillDate As Date = Nothing) As BillManagerForm
        Dim b = OpenBill("SaleOutput")
        SetHead(b, "FDate", If(BillDate = Nothing, PeriodStart.AddDays(5), BillDate), "FStorageID", Store1)
        AddLine(b, "FMaterielID", Screw, "FMaterielCode", "S01", "FNumber", Number)
        Assert.True(Save(b))
        Return b
    End Function

    Private Shared Function Checked(ByVal b As BillManagerForm) As Integer
        Return Val(Bills.DataWindow(b)("FCheck1").Value & "")
    End Function

    ' A sale within the stock is approved and un-approved in its window.
    <Fact>
    Public Sub ASaleWithinTheStockIsApprovedAndUnapproved()
        Dim AfterCheck As Integer, AfterUnCheck As Integer, BillID As Integer
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            RunProgram(d, Sub(f)
                              Dim b = SavedSale(4)
                              BillID = Bills.DataWindow(b).CurBillID
                              Bills.DoCommand(b, "cmdCheck1")
                              AfterCheck = CInt(Value("select FCheck1 from Bill_SaleOutput_Base where FBillID=" & BillID))
                              Bills.DoCommand(b, "cmdUnCheck1")
                              AfterUnCheck = CInt(Value("select FCheck1 from Bill_SaleOutput_Base where FBillID=" & BillID))
                          End Sub)
            Assert.DoesNotContain(d.Messages, Function(m) m.Contains("库存量不够"))
        End Using
        Assert.Equal(1, AfterCheck)
        Assert.Equal(0, AfterUnCheck)
    End Sub

    ' 删除行 under 修改 of the shipped sale bill removes the current line (the shipped grids select by row), and the
    ' saved bill no longer has it.
    <Fact>
    Public Sub DeleteRowRemovesTheCurrentLineOfAShippedBill()
        Dim BillID As Integer
        Using d As New FormDriver
            RunProgram(d, Sub(f)
                              Dim b = OpenBill("SaleOutput")
                              SetHead(b, "FDate", PeriodStart.AddDays(5), "FStorageID", Store1)
                              AddLine(b, "FMaterielID", Screw, "FMaterielCode", "S01", "FNumber", 1)
                              AddLine(b, "FMaterielID", Nail, "FMaterielCode", "N01", "FNumber", 2)
                              Assert.True(Save(b))
                              Bills.DoCommand(b, "cmdEdit")
                              Bills.DataWindow(b).Grid.Row = 0
                              Bills.DoCommand(b, "cmdDeleteRow")
                              Assert.True(Save(b))
                              BillID = Bills.DataWindow(b).CurBillID
                          End Sub)
        End Using
        Assert.Equal(Nail, CInt(Value("select FMaterielID from Bill_SaleOutput_Detail where FBillID=" & BillID)))
        Assert.Equal(1, CInt(Value("select count(*) from Bill_SaleOutput_Detail where FBillID=" & BillID)))
    End Sub

    ' With the sale bill's 商品 made a drop-down (下拉数据源, type String, as the designer saves it), Tab typed
    ' in that cell moves to the next cell of the line, where the code typed next lands; the head's 仓库 keeps its value
    ' (the Tab went to the head's next control: the combo's text box did not pass on its PreviewKeyDown). A goods ID
    ' that is not in the list is refused when 保存 finishes the cell (it was written), and on Tab, where it holds its
    ' cell (the next cell was held) until Escape drops it; a key typed in another cell then lands there.
    <Fact>
    Public Sub TabInADropDownCellOfABillMovesToTheNextCell()
        Dim Code As String = Nothing, Storage As Object = Nothing, Held As String = Nothing, Messages As String = Nothing, Number As Object = Nothing, Goods As Object = Nothing
        Cnn.Execute("Update t_m_ctl_gridcol Set FSourceString='SELECT FID,FCode,FName FROM Base_Materiel',FFieldType=1 Where FTemplateID='SaleOutput' And FFieldName='FMaterielID'")
        Try
            Using d As New FormDriver
                RunProgram(d, Sub(f)
                                  Dim b = OpenBill("SaleOutput")
                                  SetHead(b, "FStorageID", Store1)
                                  Dim g = Bills.DataWindow(b).Grid
                                  g.Col = g.Cols.IndexOf("FMaterielID")
                                  g.FlexGrid.StartEditing()
                                  For Each ch In "98"
                                      FormDriver.Key(b, &H102, AscW(ch))
                                  Next
                                  g.FinishEditing()
                                  Goods = g.Item(0, "FMaterielID")
                                  g.FlexGrid.StartEditing()
                                  For Each ch In "99"
                                      FormDriver.Key(b, &H102, AscW(ch))
                                  Next
                                  FormDriver.Key(b, &H100, Keys.Tab)
                                  Held = g.Cols(g.Col).Name
                                  FormDriver.Key(b, &H100, Keys.Escape)
                                  g.Col = g.Cols.IndexOf("FNumber")
                                  FormDriver.Key(b, &H102, AscW("3"))
                                  g.FinishEditing()
                                  Number = g.Item(0, "FNumber")
                                  g.Col = g.Cols.IndexOf("FMaterielID")
                                  g.FlexGrid.StartEditing()
                                  FormDriver.Key(b, &H100, Keys.Tab)
                                  For Each ch In "N01"
                                      FormDriver.Key(b, &H102, AscW(ch))
                                  Next
                                  g.FinishEditing()
                                  Code = g.Item(0, "FMaterielCode")
                                  Storage = Bills.DataWindow(b)("FStorageID").Value
                              End Sub)
                Messages = String.Join("/", d.Messages)
            End Using
        Finally
            Cnn.Execute("Update t_m_ctl_gridcol Set FSourceString='',FFieldType=2 Where FTemplateID='SaleOutput' And FFieldName='FMaterielID'")
        End Try
        Assert.Equal({"无效的数据！/无效的数据！", "FMaterielID", "3", ""}, {Messages, Held, CStr(Number), CStr(Goods)})
        Assert.Equal("N01", Code)
        Assert.Equal(Store1, CInt(Storage))
    End Sub

    ' 查询列表 of the shipped sale bill, 重取 and 确定: the list shows the saved sale and moves the bill to it by
    ' its key (the list's columns are the bill's head fields; the key was not one of them: "无效的列：FBillID").
    <Fact>
    Public Sub TheSaleBillsSearchListFindsTheSavedSale()
        Dim Listed As Integer
        Using d As New FormDriver
            d.On("FrmGetWhere", Sub(f, n) FormDriver.Click(f, "btnOk"))
            RunProgram(d, Sub(f)
                              Dim b = SavedSale(4)
                              Bills.DoCommand(b, "cmdList")
                              Dim List = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.GetType().Name = "frmRetrieveList")
                              Press(List, "cmdSearch")
                              Listed = Find(Of EasyGrid)(List, "Grid1").Rows.Count
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(1, Listed)
    End Sub

    ' BeforeCheck1: a sale beyond the stock (12 screws of 10) is approved without a word as shipped (negative stock
    ' allowed, no prompt); with the prompt the user decides; when negative stock is not allowed it is refused.
    <Fact>
    Public Sub ASaleBeyondTheStockFollowsTheNegativeStockSettings()
        Dim Silent As Integer, Declined As Integer, Accepted As Integer, Refused As Integer, Prompts As New List(Of Integer)
        Dim Answer As DialogResult = DialogResult.Yes
        Using d As New FormDriver
            d.Answer = Function(t) If(t.Contains("是否忽略"), Answer, DialogResult.Yes)
            RunProgram(d, Sub(f)
                              Dim CheckOnce = Function() As Integer
                                                  Dim b = SavedSale(12)
                                                  Bills.DoCommand(b, "cmdCheck1")
                                                  Prompts.Add(d.Messages.Where(Function(m) m.Contains("库存量不够")).Count)
                                                  Return CInt(Value("select FCheck1 from Bill_SaleOutput_Base where FBillID=" & Bills.DataWindow(b).CurBillID))
                                              End Function
                              Silent = CheckOnce()
                              Users.SavePublicValue("PromptFor负库存", "1")
                              Answer = DialogResult.No
                              Declined = CheckOnce()
                              Answer = DialogResult.Yes
                              Accepted = CheckOnce()
                              Users.SavePublicValue("Allow负库存", "0")
                              Refused = CheckOnce()
                              Users.SavePublicValue("Allow负库存", "1")
                              Users.SavePublicValue("PromptFor负库存", "0")
                          End Sub)
        End Using
        Assert.Equal({1, 0, 1, 0}, {Silent, Declined, Accepted, Refused})
        Assert.Equal({0, 1, 2, 3}, Prompts.ToArray())
    End Sub

    ' BeforeCheck1: with negative stock not allowed, a sale of two lines of 6 screws, each within the 10 in stock but
    ' not together, is refused.
    <Fact>
    Public Sub ASaleWhoseLinesTogetherExceedTheStockIsRefused()
        Dim Approved As Integer = -1
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            RunProgram(d, Sub(f)
                              Users.SavePublicValue("Allow负库存", "0")
                              Dim b = OpenBill("SaleOutput")
                              SetHead(b, "FDate", PeriodStart.AddDays(5), "FStorageID", Store1)
                              AddLine(b, "FMaterielID", Screw, "FMaterielCode", "S01", "FNumber", 6)
                              AddLine(b, "FMaterielID", Screw, "FMaterielCode", "S01", "FNumber", 6)
                              Assert.True(Save(b))
                              Bills.DoCommand(b, "cmdCheck1")
                              Approved = Checked(b)
                              Users.SavePublicValue("Allow负库存", "1")
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("第2行商品代码[S01]的指定仓库的库存量不够"))
        End Using
        Assert.Equal(0, Approved)
    End Sub

    ' BeforeUnCheck1: once its month is closed an approved bill can't be un-approved.
    <Fact>
    Public Sub AnApprovedBillOfAClosedMonthCanNotBeUnapproved()
        Dim StillChecked As Integer
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            d.On("frmSetMonthEnd", Sub(f, n) If n = 0 Then FormDriver.Click(f, "btnOk") Else f.Close())
            RunProgram(d, Sub(f)
                              Dim b = SavedSale(2)
                              Bills.DoCommand(b, "cmdCheck1")
                              MenuCommand(f, "月末结账")
                              Bills.DoCommand(b, "cmdRefresh")
                              Bills.DoCommand(b, "cmdUnCheck1")
                              StillChecked = CInt(Value("select FCheck1 from Bill_SaleOutput_Base"))
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("已经月结，不能反审核"))
        End Using
        Assert.Equal(1, StillChecked)
    End Sub

    ' The period setting moves the open period's start; a bill dated before it can then not be approved.
    <Fact>
    Public Sub ThePeriodSettingMovesTheStartBillsAreApprovedAgainst()
        Dim NewStart = PeriodStart.AddDays(10), Approved As Integer = -1
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            d.On("frmSetPara", Sub(f, n)
                                   If n > 0 Then f.Close() : Return
                                   Find(Of DateTimePicker)(f, "dtpStartDate").Value = NewStart
                                   FormDriver.Click(f, "btnOk")
                               End Sub)
            RunProgram(d, Sub(f)
                              Dim b = SavedSale(1)
                              MenuCommand(f, "期间设置")
                              Bills.DoCommand(b, "cmdCheck1")
                              Approved = CInt(Value("select FCheck1 from Bill_SaleOutput_Base"))
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("业务日期不能小于本月起始日期"))
        End Using
        Assert.Equal(NewStart, CDate(Value("select FStartDate from Period where FYear=0")))
        Assert.Equal(0, Approved)
    End Sub

    ' Month-end is refused while a bill of the month is not approved; once it is, the month is closed: its bills
    ' carry the period, the month is kept in Period and the open period starts on the next month's first day.
    <Fact>
    Public Sub MonthEndClosesTheMonthOnlyWhenItsBillsAreApproved()
        Dim RefusedWhileOpen As Integer
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            d.On("frmSetMonthEnd", Sub(f, n) If n = 0 Then FormDriver.Click(f, "btnOk") Else f.Close())
            RunProgram(d, Sub(f)
                              Dim b = SavedSale(2)
                              MenuCommand(f, "月末结账")
                              RefusedWhileOpen = CInt(Value("select count(*) from Period"))
                              Bills.DoCommand(b, "cmdCheck1")
                              MenuCommand(f, "月末结账")
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("本月还有未审核的销售出库单"))
        End Using
        Assert.Equal(1, RefusedWhileOpen)
        Assert.Equal(Format(PeriodStart, "yyyyMM"), CStr(Value("select FPeriod from Bill_SaleOutput_Base")))
        Assert.Equal(1, CInt(Value("select count(*) from Period where FYear=" & PeriodStart.Year & " and FMonth=" & PeriodStart.Month)))
        Assert.Equal(PeriodStart.AddMonths(1), CDate(Value("select FStartDate from Period where FYear=0")))
    End Sub

    ' A stock count (8 screws found of 10 in the book) approved makes a checked loss bill for the margin and
    ' links it; the generated loss bill can't be deleted by hand; un-approving the count un-approves it.
    <Fact>
    Public Sub AnApprovedStockCountMakesAProtectedLossBill()
        Dim LossID As Integer, Linked As Integer, LossChecked As Integer, AfterUnCheck As Integer = -1, BillNo As String = ""
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            RunProgram(d, Sub(f)
                              Dim b = OpenBill("CheckBill")
                              SetHead(b, "FDate", PeriodStart.AddDays(5), "FStorageID", Store1, "FMakeDate", PeriodStart.AddDays(5))
                              AddLine(b, "FMaterielID", Screw, "FAccountNumber", 10, "FAccountMoney", 50, "FStockNumber", 8, "FStockMoney", 40, "FPrice", 5)
                              Assert.True(Save(b))
                              Bills.DoCommand(b, "cmdCheck1")
                              BillNo = CStr(Bills.DataWindow(b)("FBillNo").Value)
                              LossID = CInt(Value("select FBillID from Bill_Loss_Base"))
                              Linked = CInt(Value("select FLossBillID from Bill_StorageCheck_Base"))
                              LossChecked = CInt(Value("select FCheck1 from Bill_Loss_Base"))
                              Dim l = OpenBill("LossBill", LossID)
                              Bills.DoCommand(l, "cmdDelete")
                              Bills.DoCommand(b, "cmdUnCheck1")
                              AfterUnCheck = CInt(Value("select FCheck1 from Bill_Loss_Base"))
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("不能删除"))
        End Using
        Assert.Equal(LossID, Linked)
        Assert.Equal(1, LossChecked)
        Assert.Equal(0, AfterUnCheck)
        Assert.Equal(BillNo & "-Loss", CStr(Value("select FBillNo from Bill_Loss_Base")))
        Assert.Equal(-2D, CDec(Value("select FNumber from Bill_Loss_Detail where FBillID=" & LossID)))
        Assert.Equal(-10D, CDec(Value("select FMoney from Bill_Loss_Detail where FBillID=" & LossID)))
    End Sub

    ' The stock of storage 1 is pushed out for a count date; a count bill of that date takes the nails from
    ' the pushed stock (cmdGetPointStock: the custom data PointStock), the screws counted in an approved count-input
    ' bill (cmdReadInput), and then the book figures of both (cmdReadAccount).
    <Fact>
    Public Sub ACountBillsCommandsFillItsLinesFromThePushedStockTheInputAndTheBook()
        Dim CountDate = PeriodStart.AddDays(3), Lines As New List(Of String)
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            d.On("frmSavePointStock", Sub(f, n)
                                          If n > 0 Then f.Close() : Return
                                          Find(Of ComboBox)(f, "cmbStorage").SelectedValue = Store1
                                          Find(Of DateTimePicker)(f, "dtpDate").Value = CountDate
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            d.On("frmSelCustomData", Sub(f, n)
                                         Dim g = Find(Of EasyGrid)(f, "Grid")
                                         g.Row = g.FindRow("N01", 0, "FCode", False, True)
                                         Press(f, "cmdSelect")
                                     End Sub)
            RunProgram(d, Sub(f)
                              MenuCommand(f, "下发盘点数据")
                              Dim i = OpenBill("CheckInputBill")
                              SetHead(i, "FDate", CountDate, "FStorageID", Store1)
                              AddLine(i, "FMaterielID", Screw, "FNumber", 9, "FMoney", 45)
                              Assert.True(Save(i))
                              Bills.DoCommand(i, "cmdCheck1")
                              Dim b = OpenBill("CheckBill")
                              SetHead(b, "FDate", CountDate, "FStorageID", Store1)
                              For Each c In {"cmdGetPointStock", "cmdReadInput", "cmdReadAccount"}
                                  Bills.DoCommand(b, c)
                              Next
                              Dim g = Bills.DataWindow(b).Grid
                              For r = 0 To g.Rows.Count - 1
                                  Lines.Add(String.Join(",", From c In {"FMaterielID", "FAccountNumber", "FStockNumber"} Select CStr(Val(g.Item(r, c) & ""))))
                              Next
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("库存数据2条"))
        End Using
        Assert.Equal(2, CInt(Value("select count(*) from Materiel_Stock_Check where FStorageID=1 and FDate='" & Format(CountDate, "yyyy-MM-dd") & "'")))
        Assert.Equal({Nail & ",4,0", Screw & ",10,9"}, Lines.Where(Function(l) Not l.StartsWith("0,")).ToArray())
    End Sub

    ' Month-end needs the extended right "01"; a user who is not given it can't close a month.
    <Fact>
    Public Sub AUserWithoutTheMonthEndRightCanNotCloseAMonth()
        Cnn.Execute("Insert into t_User(FID,FUserName,FPwd,FEmpID,FComment,FDisabled) Values(7,'clerk','" & Easy.ET99MOD.Cryptogram("clerk") & "',0,'',0)")
        Dim Shown As Boolean
        Using d As New FormDriver
            d.On("frmSetMonthEnd", Sub(f, n)
                                       Shown = True
                                       f.Close()
                                   End Sub)
            RunProgram(d, Sub(f) MenuCommand(f, "月末结账"), User:="clerk")
            Assert.Contains(d.Messages, Function(m) m.Contains("没有此操作的权限"))
        End Using
        Assert.False(Shown)
    End Sub

    ' System initialisation deletes the bills, sets the stock back to the opening figures, forgets the closed
    ' months and starts the open period on the given date.
    <Fact>
    Public Sub SystemInitialisationStartsTheWarehouseOver()
        Dim NewStart = PeriodStart.AddDays(7)
        Cnn.Execute("Update Materiel_Stock set FInitNumber=6 where FMaterielID=11")
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            d.On("frmSysInitialize", Sub(f, n)
                                         If n > 0 Then f.Close() : Return
                                         Find(Of DateTimePicker)(f, "dtpStartDate").Value = NewStart
                                         FormDriver.Click(f, "btnOk")
                                     End Sub)
            RunProgram(d, Sub(f)
                              SavedSale(2)
                              Cnn.Execute("Insert into Period(FYear,FMonth,FPeriod,FStartDate) Values(2000,1,'200001','2000-01-01')")
                              MenuCommand(f, "系统初始化")
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("系统初始化完成"))
        End Using
        Assert.Equal(0, CInt(Value("select count(*) from Bill_SaleOutput_Base")))
        Assert.Equal(0, CInt(Value("select count(*) from Bill_SaleOutput_Detail")))
        Assert.Equal(6D, CDec(Value("select FStockNumber from Materiel_Stock where FStorageID=1 and FMaterielID=11")))
        Assert.Equal(0, CInt(Value("select count(*) from Period where FYear<>0")))
        Assert.Equal(NewStart, CDate(Value("select FStartDate from Period where FYear=0")))
    End Sub

    ' An opening quantity typed for the goods of a storage is saved; the stock moves by the same difference.
    <Fact>
    Public Sub AnOpeningStockEnteredMovesTheStock()
        Using d As New FormDriver
            d.On("frmMaterielInitInput", Sub(f, n)
                                             If n > 0 Then f.Close() : Return
                                             Dim g = Find(Of DataGridView)(f, "grdData")
                                             Dim Row = g.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("FCode").Value) = "S01")
                                             Row.Cells("FInitNumber").Value = 3
                                             FormDriver.Click(f, "btnSave")
                                         End Sub)
            RunProgram(d, Sub(f) MenuCommand(f, "期初数据录入"))
            Assert.Contains(d.Messages, Function(m) m.Contains("期初数据已保存"))
        End Using
        Assert.Equal(3D, CDec(Value("select FInitNumber from Materiel_Stock where FStorageID=1 and FMaterielID=11")))
        Assert.Equal(13D, CDec(Value("select FStockNumber from Materiel_Stock where FStorageID=1 and FMaterielID=11")))
    End Sub

    ' About in a bill window shows the program's own About box (the program's name and version), not the library's.
    <Fact>
    Public Sub AboutInABillWindowShowsTheProgramsAboutBox()
        Dim Shown As String = ""
        Using d As New FormDriver
            d.On("frmAbout", Sub(f, n)
                                 Shown = Find(Of Label)(f, "lblProgramName").Text & "|" & Find(Of Label)(f, "lblVersion").Text
                                 f.Close()
                             End Sub)
            RunProgram(d, Sub(f) Bills.DoCommand(OpenBill("SaleOutput"), "cmdAbout"))
        End Using
        Assert.Equal(Users.ProgramName & "|版本号：" & Users.ProgramVersion, Shown)
    End Sub
    ' The goods list opens from the menu tree (基础设置, 基础资料, 商品: the shipped class "04"); a goods item named
    ' in the editor of its 新增 gets its spell code from the program's handler (Chinese code page of the locale).
    <Fact>
    Public Sub ANewGoodsItemGetsTheSpellCodeOfItsName()
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n > 0 Then f.Close() : Return
                                            Dim pp As Object = f.Controls.Find("PropPage", True)(0)
                                            Dim g As EasyGrid = pp.TabPages(0).Tag
                                            Assert.True(g.FlexGrid.StartEditing(g.FindRow("FName", 0, "SQLColumnName", False, True, True) + g.FlexGrid.Rows.Fixed, g.Cols.IndexOf("Value", True) + 1))
                                            g.FlexGrid.Editor.Text = "螺丝刀"
                                            g.FlexGrid.FinishEditing()
                                            Press(f, "cmdSave")
                                        End Sub)
            RunProgram(d, Sub(f)
                              MenuCommand(f, "基础设置", "基础资料", "商品")
                              Dim List = Application.OpenForms.Cast(Of Form)().Single(Function(c) c.GetType().Name = "BasicItemManagerForm")
                              Press(List, "cmdNew")
                              List.Close()
                          End Sub)
        End Using
        Assert.Equal("LSD", CStr(Value("select FName_Spell from Base_Materiel where FName=N'螺丝刀'")))
    End Sub
    ' The carry-over form: a history account Code (database EasyStockMgr_Code) and the new start date.
    Private Shared Sub AnswerCarryOver(ByVal d As FormDriver, ByVal Code As String, ByVal NewStart As Date)
        d.On("frmActCreate", Sub(f, n)
                                 If n > 0 Then f.Close() : Return
                                 FormDriver.SetText(f, "txtCode", Code)
                                 FormDriver.SetText(f, "txtName", "历史" & Code)
                                 FormDriver.SetText(f, "txtDBName", "EasyStockMgr_" & Code)
                                 Find(Of DateTimePicker)(f, "dtpStartDate").Value = NewStart
                                 FormDriver.Click(f, "btnOK")
                             End Sub)
    End Sub

    ' The carry-over to a new start date, once the month before it is closed and its bills approved: the account
    ' is copied to a history database, the earlier bills leave the working account, and each goods' stock before the
    ' date (the dated stock row, else the opening figure) becomes the history's closing and the working account's
    ' opening stock.
    <Fact>
    Public Sub CarryOverKeepsTheHistoryAndOpensTheNewPeriodWithTheStockBeforeIt()
        Dim NewStart = PeriodStart.AddMonths(1)
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@Date", PeriodStart.AddDays(5), SqlDbType.DateTime)
        Cnn.Execute("Insert into Materiel_Stock_Check(FStorageID,FMaterielID,FDate,FStockNumber,FStockMoney) Values(1,11,@Date,7,35)", p)
        Cnn.Execute("Insert into Period(FYear,FMonth,FPeriod,FStartDate) Values(" & PeriodStart.Year & "," & PeriodStart.Month & ",'" & Format(PeriodStart, "yyyyMM") & "','" & Format(PeriodStart, "yyyy-MM-dd") & "')")
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            AnswerCarryOver(d, "H1", NewStart)
            RunProgram(d, Sub(f)
                              Bills.DoCommand(SavedSale(2), "cmdCheck1")
                              MenuCommand(f, "年度结转")
                          End Sub)
            Assert.Contains(d.Messages, Function(m) m.Contains("结转完成"))
        End Using
        Dim History = m_Db.Connect("EasyStockMgr_H1")
        Try
            Assert.Equal(1, CInt(History.GetSingleValue("select count(*) from Bill_SaleOutput_Base")))
            Assert.Equal(7D, CDec(History.GetSingleValue("select FStockNumber from Materiel_Stock where FStorageID=1 and FMaterielID=11")))
        Finally
            History.Close()
        End Try
        Assert.Equal(0, CInt(Value("select count(*) from Bill_SaleOutput_Base")))
        Assert.Equal(7D, CDec(Value("select FInitNumber from Materiel_Stock where FStorageID=1 and FMaterielID=11")))
        Assert.Equal(10D, CDec(Value("select FStockNumber from Materiel_Stock where FStorageID=1 and FMaterielID=11")))
    End Sub
    ' BeforeCreateAccountDB: no carry-over while the month before the new start date is not closed.
    <Fact>
    Public Sub CarryOverIsRefusedWhileTheMonthBeforeIsOpen()
        Using d As New FormDriver
            AnswerCarryOver(d, "H2", PeriodStart.AddMonths(1))
            RunProgram(d, Sub(f) MenuCommand(f, "年度结转"))
            Assert.Contains(d.Messages, Function(m) m.Contains("月份还没有月结"))
        End Using
        Assert.Equal(0, CInt(Value("select count(*) from t_AccountInfo where FCode='H2'")))
    End Sub
End Class
