Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Designer
Imports Xunit

' The designer (part 002, EasyDesigner.exe): its jobs (/work/shared/jobs.md B) driven through its main window, the
' root browser and the designers they open, on the warehouse database. The designer's modules are Friend: its
' globals (ModMain) are reached by reflection, its forms and their public members directly.
Public Class DesignerTests
    Implements IClassFixture(Of StockDatabaseFixture)

    Private ReadOnly m_Db As StockDatabaseFixture
    Private ReadOnly m_Cnn As EasyDBConnection
    Private Shared ReadOnly ModMain As Type = GetType(frmMain).Assembly.GetType("Easy.Designer.ModMain")

    Private Shared Function [Global](ByVal Name As String) As Object
        Return ModMain.GetField(Name).GetValue(Nothing)
    End Function

    Private Shared ReadOnly Property MainWin As frmMain
        Get
            Return CType([Global]("MainWin"), frmMain)
        End Get
    End Property

    ' The designer's EasyUser pointed at the stand-in's database, as its settings file would point it.
    Private Sub PointAtDatabase(ByVal eu As EasyUser)
        eu.AppPath = m_Db.AppDir
        eu.DBServer = "127.0.0.1," & m_Db.Port
        eu.DBUser = "sa"
        eu.DBPWD = "sa"
        eu.DBName = "EasyStockMgr"
        eu.DBSQLConnectType = SQLConnectType.SQLServer身份
        eu.FixedDBInfo = True
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ' Clicks a command of the command library (a menu item or toolbar button), as a user does.
    Private Shared Sub Command(ByVal f As Form, ByVal Name As String)
        Dim c As Object = f.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f)
        Dim src = c.GetType().Assembly.GetType("C1.Win.C1Command.ClickSourceEnum")
        c.GetType().GetMethod("Invoke", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {[Enum].ToObject(src, 0), Nothing})
    End Sub

    ' Selects the node of the root browser's tree whose tag is Tag (e.g. "T0": the bill templates outside a group).
    Private Shared Sub SelectNode(ByVal Root As frmRoot, ByVal Tag As String)
        Dim Tree = Find(Of TreeView)(Root, "TreeView1")
        Dim All As New List(Of TreeNode)
        Dim Walk As Action(Of TreeNodeCollection) = Sub(Nodes)
                                                        For Each n As TreeNode In Nodes
                                                            All.Add(n)
                                                            Walk(n.Nodes)
                                                        Next
                                                    End Sub
        Walk(Tree.Nodes)
        Tree.SelectedNode = All.First(Function(n) CStr(n.Tag) = Tag)
    End Sub

    ' Selects the row of the root browser's list whose column Field holds Value.
    Private Shared Sub SelectRow(ByVal Root As frmRoot, ByVal Field As String, ByVal Value As String)
        Dim Grid = Find(Of EasyGrid)(Root, "Grid")
        Grid.Row = Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, Field)) = Value)
    End Sub

    Private Shared Sub ClickButton(ByVal f As Control, ByVal Name As String)
        Find(Of Button)(f, Name).PerformClick()
    End Sub

    ' Starts the designer as its users do (Sub Main, the login form, administrator), runs Job once the main window
    ' shows the root browser, then closes the main window (designers left open are closed unsaved).
    Private Sub InDesigner(ByVal d As FormDriver, ByVal Job As Action(Of frmRoot))
        PointAtDatabase(CType([Global]("EasyUser"), EasyUser))
        ModMain.GetField("MainWin").SetValue(Nothing, New frmMain)
        Dim Failure As Exception = Nothing
        Dim dbg As New Timer With {.Interval = 2000} 'DBG
        AddHandler dbg.Tick, Sub() IO.File.AppendAllText("/tmp/tda/forms.txt", String.Join(",", Application.OpenForms.Cast(Of Form)().Select(Function(x) x.GetType().Name & ":" & x.Visible & ":" & x.Text)) & " | " & String.Join(";", d.Messages) & vbLf) 'DBG
        dbg.Start() 'DBG
        d.On("FrmLoginSQLCenter", Sub(f, n)
                                      FormDriver.SetText(f, "CmbLoginUser", "admin")
                                      FormDriver.SetText(f, "TxtLoginPWD", "admin")
                                      FormDriver.Click(f, "btnLogin")
                                  End Sub)
        d.On("frmRoot", Sub(f, n)
                            If n > 0 Then Return
                            ' posted: the job's own dialogs are answered by the driver's next ticks
                            f.BeginInvoke(New MethodInvoker(Sub()
                                                                Try
                                                                    Job(CType(f, frmRoot))
                                                                Catch ex As Exception
                                                                    Failure = ex
                                                                End Try
                                                                For Each c As Form In f.MdiParent.MdiChildren
                                                                    If c IsNot f AndAlso c.GetType().GetProperty("Edited") IsNot Nothing Then CObj(c).Edited = False
                                                                Next
                                                                f.MdiParent.Close()
                                                            End Sub))
                        End Sub)
        ModMain.GetMethod("main").Invoke(Nothing, New Object() {New String() {}})
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        m_Cnn = Db.Connect()
    End Sub

    ' D01: the designer starts with its login form; after the administrator logs in, its main window opens with the
    ' root browser, whose tree lists every kind of design object of the database.
    <Fact>
    Public Sub TheDesignerOpensItsObjectTreeAfterTheLogin()
        Dim Kinds As New List(Of String)
        Using d As New FormDriver
            InDesigner(d, Sub(Root)
                              For Each Node As TreeNode In Find(Of TreeView)(Root, "TreeView1").Nodes(0).Nodes
                                  Kinds.Add(Node.Text)
                              Next
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(2, CInt([Global]("UserID")))
        Assert.Equal(New String() {"基础资料", "辅助资料", "单据模板", "数据查询", "查询条件", "查询参数", "报表", "打印模板", "图形导航"}, Kinds.ToArray())
    End Sub

    ' D06: a blank bill template made with "new" on the bill templates' node is stored and opens in the bill designer.
    <Fact>
    Public Sub ANewBillTemplateIsStoredAndOpensInTheBillDesigner()
        Dim Opened As frmBillDesigner = Nothing
        Using d As New FormDriver
            d.On("frmBillTemplateNew", Sub(f, n)
                                           FormDriver.SetText(f, "txtTemplateID", "Order1")
                                           FormDriver.SetText(f, "txtTemplateName", "订单")
                                           FormDriver.Click(f, "btnOk")
                                       End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "T0")
                              ClickButton(Root, "btnNew")
                              Opened = Root.MdiParent.MdiChildren.OfType(Of frmBillDesigner)().Single()
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Order1", Opened.TemplateID)
        Assert.Equal("订单", Opened.TemplateName)
        Assert.Equal("纵向", m_Cnn.GetSingleValue("Select FPageDirection from t_m_form Where FTemplateID='Order1'"))
    End Sub

    ' A blank bill template, as "new bill template" writes it (frmBillTemplateNew), outside any group.
    Private Sub AddBlankTemplate(ByVal TemplateID As String, ByVal Name As String)
        m_Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FComment,FClass,FParentID,FWidth,FHeight,FPageName,FPageDirection,FPageWidth,FPageHeight,FScaleControlStyle,FModel,FMultiData,FCodeFormat,FModification,FViewableUsers,FVisible,FProtect,FIndex,FModiDate)" &
                      "values('" & TemplateID & "','" & Name & "','',0,0,800,500,'自定义','纵向',790,490,0,0,0,'',0,'2',1,1,1,getdate())")
    End Sub

    ' Opens the template in the bill designer from the root browser (its row, then "open").
    Private Shared Function OpenTemplate(ByVal Root As frmRoot, ByVal TemplateID As String) As frmBillDesigner
        SelectNode(Root, "T0")
        SelectRow(Root, "FTemplateID", TemplateID)
        ClickButton(Root, "btnOpen")
        Return Root.MdiParent.MdiChildren.OfType(Of frmBillDesigner)().Single(Function(x) x.TemplateID = TemplateID)
    End Function

    ' D07: in the bill designer a field is put on the second page of a tab control and a lines grid gets two columns;
    ' saved, the template holds the queries the designer builds, and the bill window lays the field out on that page.
    <Fact>
    Public Sub ADesignedBillTemplateIsSavedWithItsQueriesAndTheBillWindowShowsIt()
        m_Cnn.Execute("create table Bill_Ord_Base (FBillID int not null primary key, FBillNo nvarchar(50), FNote nvarchar(255))")
        m_Cnn.Execute("create table Bill_Ord_Detail (FBillID int not null, FOrder int not null, FQty decimal(18,4))")
        AddBlankTemplate("Ord", "订货单")
        Dim PageName As String = Nothing
        Using d As New FormDriver
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "Ord")
                              Dim Page = Find(Of Control)(f, "Page")
                              f.UpdateTableName = "Bill_Ord_Base"
                              Command(f, "cmdAddTextBox")
                              With CType(Page.Controls(0), Easy.Win.Input.EasyTextBox)
                                  .DB_FieldName = "FBillID"
                                  .DB_DBKey = True
                              End With
                              Command(f, "cmdAddTabControl")
                              Dim Tab = Page.Controls.OfType(Of Easy.Win.Input.TabControl)().Single()
                              f.ActiveContainer = Tab.TabPages(1)
                              PageName = Tab.TabPages(1).Name
                              Command(f, "cmdAddTextBox")
                              CType(Tab.TabPages(1).Controls(0), Easy.Win.Input.EasyTextBox).DB_FieldName = "FNote"
                              f.ActiveContainer = Page
                              Command(f, "cmdAddGrid")
                              Dim Grid = Page.Controls.OfType(Of EasyGrid)().Single()
                              Grid.UpdateTableName = "Bill_Ord_Detail"
                              For Each Field In {"FBillID", "FOrder", "FQty"}
                                  Command(f, "cmdAddGridCol")
                                  Grid.Cols(Grid.Cols.Count - 1).FieldName = Field
                                  Grid.Cols(Grid.Cols.Count - 1).DBKey = Field <> "FQty"
                              Next
                              Application.DoEvents()
                              Assert.Same(f, MainWin.ActiveMdiChild)
                              Assert.True(f.Edited)
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Select Bill_Ord_Base.FNote,Bill_Ord_Base.FBillID From Bill_Ord_Base", m_Cnn.GetSingleValue("Select FSourceString from t_m_form Where FTemplateID='Ord'"))
        Assert.Equal("Select Bill_Ord_Detail.FBillID,Bill_Ord_Detail.FOrder,Bill_Ord_Detail.FQty From Bill_Ord_Detail Where Bill_Ord_Detail.FBillID=@ Order by Bill_Ord_Detail.FOrder",
                     m_Cnn.GetSingleValue("Select FSourceString from t_m_ctl_grid Where FTemplateID='Ord'"))
        Dim eu = m_Db.LoginAsAdmin()
        Dim MiriBex As New Easy.Win.MiriBex.MiriBex With {.ConnectionMain = eu.Connection, .ConnectionAccount = eu.ConnectionAccount, .UserID = eu.LoginUserID, .AppPath = m_Db.AppDir}
        Using d As New FormDriver
            Dim Bill = MiriBex.ShowBill("Ord", True, Nothing, FormBorderStyle.Sizable, Nothing, FormShowConstants.vbModeless, Easy.Win.MiriBex.OperateModeEnum.Brow, 0)
            Assert.Empty(d.Messages)
            Assert.Equal(PageName, MiriBex.DataWindow(Bill)("FNote").Parent.Name)
            Bill.Dispose()
        End Using
    End Sub

End Class
