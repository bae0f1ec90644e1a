Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Designer

' What the designer's test classes share: the designer (part 002) started as its users start it, on the warehouse
' database, and its globals, forms and commands reached as they click them. The designer's modules are Friend: its
' globals (ModMain) are reached by reflection, its forms and their public members directly.
Public MustInherit Class DesignerTestBase
    Protected ReadOnly m_Db As StockDatabaseFixture
    Protected ReadOnly m_Cnn As EasyDBConnection
    Protected Shared ReadOnly ModMain As Type = GetType(frmMain).Assembly.GetType("Easy.Designer.ModMain")
    Private m_Failure As Exception

    Protected Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        m_Cnn = Db.Connect()
    End Sub

    Protected Shared Function [Global](ByVal Name As String) As Object
        Return ModMain.GetField(Name).GetValue(Nothing)
    End Function

    Protected Shared ReadOnly Property MainWin As frmMain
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

    Protected Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ' A control or command of a form by its member name (for controls the form builds without a Name).
    Protected Shared Function Member(Of T)(ByVal f As Object, ByVal Name As String) As T
        Return CType(f.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), T)
    End Function

    ' Clicks a command of the command library (a menu item or toolbar button), as a user does.
    Protected Shared Sub Command(ByVal f As Form, ByVal Name As String)
        Invoke(Member(Of Object)(f, Name))
    End Sub

    Protected Shared Sub Invoke(ByVal c As Object)
        Dim src = c.GetType().Assembly.GetType("C1.Win.C1Command.ClickSourceEnum")
        c.GetType().GetMethod("Invoke", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {[Enum].ToObject(src, 0), Nothing})
    End Sub

    ' Selects the node of the root browser's tree whose tag is Tag (e.g. "T0": the bill templates outside a group).
    Protected Shared Sub SelectNode(ByVal Root As frmRoot, ByVal Tag As String)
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
    Protected Shared Sub SelectRow(ByVal Root As frmRoot, ByVal Field As String, ByVal Value As String)
        Dim Grid = Find(Of EasyGrid)(Root, "Grid")
        Grid.Row = Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, Field)) = Value)
        Grid.Rows(Grid.Row).Selected = True
    End Sub

    Protected Shared Sub ClickButton(ByVal f As Control, ByVal Name As String)
        Find(Of Button)(f, Name).PerformClick()
    End Sub

    ' Answers the class editor that "new" on the basic-data node opens: the class's name and table, then OK.
    Protected Shared Sub OnNewClass(ByVal d As FormDriver, ByVal Name As String, ByVal Table As String)
        d.On("FrmBasicClassEdit", Sub(f, n)
                                      FormDriver.SetText(f, "txtName", Name)
                                      FormDriver.SetText(f, "txtTableName", Table)
                                      FormDriver.Click(f, If(n = 0, "btnOk", "btnCancel"))
                                  End Sub)
    End Sub

    ' Makes a class with "new" on the basic-data node, as a user does; the designer says nothing.
    Protected Sub NewClass(ByVal Name As String, ByVal Table As String)
        Using d As New FormDriver
            OnNewClass(d, Name, Table)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "B0")
                              ClickButton(Root, "btnNew")
                          End Sub)
            Xunit.Assert.Empty(d.Messages)
        End Using
    End Sub

    ' Answers the dialog that "new" on the reports' node opens: the report's code, name and kind (0, as the dialog
    ' starts; 2: 复杂自定义), then OK.
    Protected Shared Sub OnNewReport(ByVal d As FormDriver, ByVal ID As String, ByVal Name As String, Optional ByVal Kind As Integer = 0)
        d.On("FrmReportNew", Sub(f, n)
                                 FormDriver.SetText(f, "txtReportID", ID)
                                 FormDriver.SetText(f, "txtReportName", Name)
                                 Find(Of Easy.Win.Input.EasyRadioButton)(f, "EasyRadioButton1").Value(True) = Kind
                                 FormDriver.Click(f, "btnOk")
                             End Sub)
    End Sub

    ' Starts the designer as its users do (Sub Main, the login form, administrator), runs Job once the main window
    ' shows the root browser, then closes the main window (designers left open are closed unsaved).
    Protected Sub InDesigner(ByVal d As FormDriver, ByVal Job As Action(Of frmRoot))
        PointAtDatabase(CType([Global]("EasyUser"), EasyUser))
        ModMain.GetField("MainWin").SetValue(Nothing, New frmMain)
        Dim Failure As Exception = Nothing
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
        If Failure Is Nothing Then Failure = m_Failure
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ' Runs Act on the modal dialog of class FormName the first time it shows, then closes it.
    Protected Sub OnDialog(ByVal d As FormDriver, ByVal FormName As String, ByVal Act As Action(Of Form))
        d.On(FormName, Sub(f, n)
                           If n > 0 Then Return
                           f.BeginInvoke(New MethodInvoker(Sub()
                                                               Try
                                                                   Act(f)
                                                               Catch ex As Exception
                                                                   m_Failure = ex
                                                               End Try
                                                               f.Close()
                                                           End Sub))
                       End Sub)
    End Sub
End Class
