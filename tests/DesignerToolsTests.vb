Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Designer
Imports Xunit

' The designer's jobs (reports, print templates, navigation layers, deleting,
' save-as, event scripts, OA definitions, skins, languages, maintenance, SQL objects, view mappings), driven
' through its main window as DesignerTests drives it, on the warehouse database.
Public Class DesignerToolsTests
    Inherits DesignerTestBase
    Implements IClassFixture(Of StockDatabaseFixture)

    ''' <summary>
    ''' xUnit builds one StockDatabaseFixture for the whole class and hands it to every test's
    ''' constructor, so all tests here share one warehouse database and each test's inserts stay
    ''' visible to the tests that run after it; the base constructor keeps the fixture for m_Db and
    ''' m_Cnn.
    ''' </summary>
    Public Sub New(ByVal Db As StockDatabaseFixture)
        MyBase.New(Db)
    End Sub

    ' Clicks the item of the main window's Tools menu whose text starts with Text.
    Private Shared Sub Tool(ByVal Text As String)
        ' The Tools menu items live in a command holder that is read by reflection, so a private
        ' holder is found too; if the main window had no such property, GetProperty would return
        ' Nothing and this line would throw a NullReferenceException rather than the
        ' ArgumentException below.
        Dim Holder = MainWin.GetType().GetProperty("C1CommandHolder1", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(MainWin)
        ' Commands and Text are late-bound through Object, so this works without referencing the
        ' holder's command types.
        For Each c As Object In CObj(Holder).Commands
            ' The match is on a prefix, and the loop returns after the first hit, so a prefix
            ' shared by two items always clicks the one that comes earlier in Commands.
            If CStr(c.Text).StartsWith(Text) Then
                Invoke(c)
                Return
            End If
        Next
        ' Reached only when no item's text starts with Text, so a renamed or missing menu item
        ' fails the test with the text that was searched for.
        Throw New ArgumentException(Text)
    End Sub

    ''' <summary>
    ''' Writes a report row straight into t_r_main, without going through the designer, so the
    ''' delete and save-as tests have a report to find under the reports' node; only the code, name
    ''' and SQL vary, and FReportStyle is 0, the same style the first test's check filters on.
    ''' </summary>
    Private Sub AddReport(ByVal ReportID As String, ByVal Name As String, ByVal SQL As String)
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ReportID, SqlDbType.NVarChar)
        p.Add("@Name", Name, SqlDbType.NVarChar)
        p.Add("@SQL", SQL, SqlDbType.NVarChar)
        m_Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FSourceString,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID) values(1,@ID,@Name,'',0,0,@SQL,1,1,1,'2',0)", p)
    End Sub

    ' A new SQL report made with "new" on the reports' node opens in the report designer; its SQL written by
    ' hand is saved with the main window's Save.
    <Fact>
    Public Sub ANewReportOpensInTheReportDesignerAndSavesItsSQL()
        ' The driver answers the forms registered on it and collects the text of every message box
        ' into d.Messages, which each test checks once the flow has ended.
        Using d As New FormDriver
            ' Rpt1 passed here is the ReportID that the designer opened by "new" must carry below.
            OnNewReport(d, "Rpt1", "库存表")
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              ClickButton(Root, "btnNew")
                              ' Single also proves that exactly one report designer is open; zero
                              ' or two would throw.
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle1)().Single()
                              Assert.Equal("Rpt1", f.ReportID)
                              ' The SQL is built automatically first and then overwritten, so the
                              ' hand-written text set on the next line is what Save has to store.
                              Command(f, "cmdAutoBuildSQL")
                              ' This exact string, trailing @ included, is compared with
                              ' FSourceString after the driver is disposed.
                              Find(Of TextBox)(f, "txtSQL").Text = "Select FItemID from t_Item @"
                              ' Save is issued on the main window, not on the child; Edited
                              ' turning False shows that the command reached the active designer.
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' Read after the Using block, so the value comes from the database and not from the open
        ' form.
        Assert.Equal("Select FItemID from t_Item @", m_Cnn.GetSingleValue("Select FSourceString from t_r_main Where FReportID='Rpt1' And FReportStyle=0"))
    End Sub

    ' A print template made for a bill template opens in the print designer; a label put on it is saved.
    <Fact>
    Public Sub ANewBillPrintTemplateIsSavedWithItsLabel()
        ' The bill template Dlv is the parent that the new print format must point to; its ID is
        ' also the key of the node path selected below.
        m_Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FComment,FClass,FParentID,FWidth,FHeight,FPageName,FPageDirection,FPageWidth,FPageHeight,FScaleControlStyle,FModel,FMultiData,FCodeFormat,FModification,FViewableUsers,FVisible,FProtect,FIndex,FModiDate)" &
                      "values('Dlv','发货单','',0,0,800,500,'自定义','纵向',790,490,0,0,0,'',0,'2',1,1,1,getdate())")
        Using d As New FormDriver
            ' The new-format dialog gets code P1 and a name, then OK; P1 is the FFormatID checked
            ' at the end.
            d.On("frmPrintFormatNew", Sub(f, n)
                                          FormDriver.SetText(f, "txtFormatID", "P1")
                                          FormDriver.SetText(f, "txtFormatName", "发货单格式")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            InDesigner(d, Sub(Root)
                              ' The path names the bill templates' node and, after the separator,
                              ' the template Dlv, so "new" makes a format for that template.
                              SelectNode(Root, "M0,|Dlv")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmPrintDesigner)().Single()
                              Command(f, "cmdAddLabel")
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Dlv", m_Cnn.GetSingleValue("Select FParentID from t_pnt_form Where FClass=0 And FFormatID='P1'"))
        ' Exactly one label row proves the single cmdAddLabel was saved once, under the same
        ' class, template and format as the format row.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_pnt_ctl_label Where FClass=0 And FParentID='Dlv' And FFormatID='P1'")))
    End Sub

    ' A new navigation layer opens in the layer designer; a label put on it is saved with the layer.
    <Fact>
    Public Sub ANewNavigationLayerIsSavedWithItsLabel()
        Using d As New FormDriver
            ' The layer dialog supplies the ID L1, which both checks at the end look up.
            d.On("frmNvgLayerEdit", Sub(f, n)
                                        FormDriver.SetText(f, "txtID", "L1")
                                        FormDriver.SetText(f, "txtName", "采购导航")
                                        FormDriver.Click(f, "btnOk")
                                    End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "N0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmNvgLayerDesigner)().Single()
                              Command(f, "cmdAddLabel")
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("采购导航", m_Cnn.GetSingleValue("Select FLayerName from t_menu_nvg_layer Where FLayerID='L1'"))
        ' One control row for L1 shows that the label went out with the layer's own row.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_menu_nvg_layer_ctl Where FLayerID='L1'")))
    End Sub

    ' Deleting a report from the root browser (answered yes) removes it with its query fields.
    <Fact>
    Public Sub DeletingAReportRemovesItsDefinition()
        AddReport("RptDel", "待删报表", "Select 1 @")
        ' A query field keyed by the report's ID, so the test can see that deleting the report
        ' also removes rows in this second table.
        m_Cnn.Execute("Insert into t_r_sql_query_field(FQueryID,FQueryType,FFieldName,FIndex,FOutPut) values('RptDel',0,'FItemID',1,1)")
        Using d As New FormDriver
            ' Every question is answered Yes, so the delete confirmation is accepted.
            d.Answer = Function(t) DialogResult.Yes
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              SelectRow(Root, "FReportID", "RptDel")
                              ClickButton(Root, "btnDelete")
                          End Sub)
            ' The confirmation is the only message; an error box during the delete would add a
            ' second entry and fail here.
            Assert.Equal({"确定删除选中的报表？"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_r_main Where FReportID='RptDel'")))
        ' Zero rows in both tables: the report and the query field that hangs on its ID.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_r_sql_query_field Where FQueryID='RptDel'")))
    End Sub

    ' "save as" of the main window copies the open report under a new code and name.
    <Fact>
    Public Sub SaveAsCopiesTheOpenReportUnderANewCode()
        AddReport("RptSrc", "原报表", "Select FItemID from t_Item @")
        Using d As New FormDriver
            ' The save-as dialog supplies the new code and name; RptCopy is then expected both on
            ' the open designer and in t_r_main.
            d.On("frmReportSaveAs", Sub(f, n)
                                        FormDriver.SetText(f, "txtReportID", "RptCopy")
                                        FormDriver.SetText(f, "txtReportName", "副本报表")
                                        FormDriver.Click(f, "btnOk")
                                    End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              SelectRow(Root, "FReportID", "RptSrc")
                              ' The report must be open in a designer, because save-as works on
                              ' the open report.
                              ClickButton(Root, "btnOpen")
                              Command(MainWin, "cmdSaveAs")
                              ' After save-as, the one open designer shows the copy, not the
                              ' source.
                              Assert.Equal("RptCopy", Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle1)().Single().ReportID)
                          End Sub)
            Assert.Equal({"另存为成功！"}, d.Messages.ToArray())
        End Using
        Assert.Equal("副本报表", m_Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='RptCopy'"))
        Assert.Equal("Select FItemID from t_Item @", m_Cnn.GetSingleValue("Select FSourceString from t_r_main Where FReportID='RptCopy'"))
        ' The source row keeps its old name, so the copy was a new row and not a rename.
        Assert.Equal("原报表", m_Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='RptSrc'"))
    End Sub

    ' An AfterLogin event script, rebuilt into the desktop script module with "rebuild event scripts" of the Tools
    ' menu, runs when the warehouse program (its Sub Main, the login form) logs the administrator in.
    <Fact>
    Public Sub ARebuiltAfterLoginScriptRunsAtTheWarehouseLogin()
        ' One parameter collection serves both inserts, so the event name in t_script_hlp and in
        ' t_script is the same string.
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@Event", "AfterLogin(ByVal sender As Object, ByVal e As LoginEventArgs)", SqlDbType.NVarChar)
        ' When run, the script writes a log row whose text is "AfterLogin " followed by the login
        ' user's ID; the last assertion counts that row.
        p.Add("@Script", "e.ConnectionMain.Execute(""Insert Into t_DevelopLog(FID,FDevelopLog) Values('"" & Guid.NewGuid().ToString() & ""','AfterLogin "" & e.LoginUserID & ""')"")", SqlDbType.NVarChar)
        m_Cnn.Execute("Insert into t_script_hlp(FClass,FEventName,FEventPara,FIndex) values(0,@Event,'',1)", p)
        m_Cnn.Execute("Insert into t_script(FClass,FEventName,FIndex,FScript) values(0,@Event,1,@Script)", p)
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            ' Answer Yes accepts the question that comes before rebuilding.
            InDesigner(d, Sub(Root) Tool("重建事件脚本"))
            ' First the confirmation, then the completion notice, in that order and nothing else.
            Assert.Equal({"重新生成并保存所有事件脚本？", "事件脚本已生成！"}, d.Messages.ToArray())
        End Using
        ' The generated module is stored as the FClass -1 row; carriage returns are removed so
        ' that the check below can expect a bare line feed after the handler's signature.
        Dim Script = CStr(m_Cnn.GetSingleValue("Select FScript from t_script Where FClass=-1")).Replace(vbCr, "")
        Assert.Contains("Dim WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler", Script)
        ' Ending the expected text with a line feed makes sure the whole signature line matches,
        ' not just its start.
        Assert.Contains("Private Sub UserEvent_AfterLogin(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.AfterLogin" & vbLf, Script)

        ' The warehouse program, as WarehouseTests starts it; its handlers leave the libraries' hubs afterwards.
        Dim Program = GetType(通用仓库管理系统.frmMain).Assembly.GetType("通用仓库管理系统.ModMain")
        ' The program's shared EasyUser field is set up before Main runs, because Main reads it.
        Dim Users = CType(Program.GetField("EasyUser").GetValue(Nothing), EasyUser)
        ' Connection settings for this test's database server and port are written into the ini
        ' file in the fixture's program folder; the password goes through the library's Cryptogram
        ' before it is stored.
        File.WriteAllLines(Path.Combine(m_Db.AppDir, "LogInfo.ini"), {"DBServer=127.0.0.1," & m_Db.Port, "DBUser=sa", "DBPwd=" & Easy.ET99MOD.Cryptogram("sa"), "DBConnectType=1", "DBName=EasyStockMgr"})
        Users.AppPath = m_Db.AppDir
        Users.FixedDBInfo = False
        Try
            Using d As New FormDriver
                ' The login form is filled and submitted only when n is 0; when n is above zero it
                ' is closed, so that a repeated login cannot keep Main from returning.
                d.On("FrmLoginSQLCenter", Sub(f, n)
                                              If n > 0 Then f.Close() : Return
                                              FormDriver.SetText(f, "CmbLoginUser", "admin")
                                              FormDriver.SetText(f, "TxtLoginPWD", "admin")
                                              FormDriver.Click(f, "btnLogin")
                                          End Sub)
                ' Closing the MDI parent is posted with BeginInvoke, so it runs after the
                ' navigation form has finished opening; that ends the program's message loop and
                ' lets Main return.
                d.On("frmNvg", Sub(f, n) If n = 0 Then f.MdiParent.BeginInvoke(New MethodInvoker(AddressOf f.MdiParent.Close)))
                ' Main is shared and takes no arguments, hence Nothing for both the target and the
                ' parameters; the call blocks until the program's windows are closed.
                Program.GetMethod("Main").Invoke(Nothing, Nothing)
                Assert.Empty(d.Messages)
            End Using
        Finally
            ' Runs even if the login fails, so the shared EasyUser values and the five event
            ' properties set during Main do not carry over into later tests.
            Users.TryDays = 0
            Users.ScriptEnable = False
            For Each Name In {"BillEvent", "ReportEvent", "UserEvent", "BaseEvent", "MenuEvent"}
                Program.GetProperty(Name, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
            Next
        End Try
        ' 2 is the LoginUserID written for the admin login; one row means the rebuilt handler ran
        ' exactly once.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_DevelopLog Where FDevelopLog='AfterLogin 2'")))
    End Sub

    ' In the OA document types (Tools menu) a folder with a document of two approval steps is saved, the first
    ' step's operator chosen in the operators' dialog (its buttons in view); opened again, the folder lists the
    ' document, and a click on it shows both steps.
    <Fact>
    Public Sub AnOADocumentTypeIsSavedWithItsStepsAndShownAgain()
        ' These are filled inside the dialog handlers and checked after the driver is disposed.
        Dim Opened As Integer, Steps As Integer, OkInView As Boolean
        Using d As New FormDriver
            d.On("frmOrgnizeMultiSel", Sub(f, n)
                                           Dim Ok = Member(Of Button)(f, "btnOk")
                                           ' OK counts as in view only if its bounds lie fully
                                           ' inside the client area and it sits below the tree, so
                                           ' it is not covered by the tree.
                                           OkInView = f.ClientRectangle.Contains(Ok.Bounds) AndAlso Ok.Top >= Member(Of TreeView)(f, "TreeView1").Bottom
                                           ' Find searches the whole tree for the key and indexes
                                           ' the first hit, so a missing node throws here.
                                           Member(Of TreeView)(f, "TreeView1").Nodes.Find("G2U2", True)(0).Checked = True
                                           ' The click is posted, so it runs after this handler
                                           ' returns and the dialog's loop is running.
                                           f.BeginInvoke(New MethodInvoker(AddressOf Ok.PerformClick))
                                       End Sub)
            ' The same form is opened twice by the two Tool calls; the first opening builds and
            ' saves, the second only reads.
            OnDialog(d, "frmDocInfo", Sub(f)
                                          Opened += 1
                                          If Opened = 1 Then
                                              Command(f, "cmdAddFolder")
                                              Command(f, "cmdAddDoc")
                                              ClickButton(f, "btnAddStep")
                                              ClickButton(f, "btnAddStep")
                                              ' Selecting the first step makes the operator choice
                                              ' apply to step 0, which is the FStep the last
                                              ' assertion checks.
                                              Find(Of TreeView)(f, "tvwStep").SelectedNode = Find(Of TreeView)(f, "tvwStep").Nodes(0)
                                              ClickButton(f, "btnOperator")
                                              Command(f, "cmdSave")
                                          Else
                                              Dim Tree = Find(Of TreeView)(f, "tvwDocInfo")
                                              ' The folder is found by the default name that
                                              ' cmdAddFolder gave it; Single throws if the save
                                              ' made none or two.
                                              Dim Node = Tree.Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "新卷宗")
                                              Tree.SelectedNode = Node
                                              Node.Expand()
                                              ' The document is the folder's first child;
                                              ' selecting it is what fills the step tree.
                                              Tree.SelectedNode = Node.Nodes(0)
                                              Steps = Find(Of TreeView)(f, "tvwStep").Nodes.Count
                                          End If
                                      End Sub)
            InDesigner(d, Sub(Root)
                              Tool("OA文档类型")
                              Tool("OA文档类型")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.True(OkInView)
        Assert.Equal(2, Steps)
        Dim Folder = CStr(m_Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FNodeType='folder' And FDocInfoName='新卷宗'"))
        Dim Doc = CStr(m_Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FNodeType='form' And FParentID='" & Folder & "'"))
        ' Steps are stored from 0, so the second step added is FStep 1.
        Assert.Equal("步骤2", m_Cnn.GetSingleValue("Select FStepName from t_OA_DocChkStep Where FStep=1 And FDocInfoID='" & Doc & "'"))
        ' The node key G2U2 that was checked in the operators' dialog matches type G2U and ID 2
        ' stored for step 0.
        Assert.Equal("G2U", m_Cnn.GetSingleValue("Select FOrgnizeType from t_OA_DocChkStepOrg Where FStep=0 And FOrgnizeID=2 And FDocInfoID='" & Doc & "'"))
    End Sub

    ' In the OA functions (Tools menu) a unit made in a new organisation, with a document attached, is saved;
    ' opened again, a click on the organisation and then on its unit shows the unit's document.
    <Fact>
    Public Sub AnOAFunctionUnitIsSavedWithItsDocumentAndShownAgain()
        ' A ready document row, so the unit has something to attach; its ID {LEAVE} is also the
        ' key of its node in the documents' tree.
        m_Cnn.Execute("Insert into t_OA_DocInfo(FDocInfoID,FDocInfoName,FParentID,FNodeType,FSrcType,FSrcID,FFinalIntoDoc,FFinalStateIntoField,FFilterFieldName,FFilterFieldType,FAttachFilter,FType,FIndex) values('{LEAVE}','请假单','','form',0,'',0,'','',0,'',0,1)")
        Dim Opened As Integer, Docs As String = Nothing
        Using d As New FormDriver
            OnDialog(d, "frmFunction", Sub(f)
                                           Opened += 1
                                           Dim Tree = Find(Of TreeView)(f, "tvwFunction")
                                           If Opened = 1 Then
                                               Command(f, "cmdAddFolder")
                                               Command(f, "cmdAddFunc")
                                               Dim Apps = Find(Of TreeView)(f, "tvwAppData")
                                               ' The node is searched in all levels of the tree by
                                               ' the document's ID.
                                               Apps.SelectedNode = Apps.Nodes.Find("{LEAVE}", True)(0)
                                               ClickButton(f, "btnAddDoc")
                                               Command(f, "cmdSave")
                                           Else
                                               ' On the second opening, the organisation is found
                                               ' by its default name and the unit is its first
                                               ' child.
                                               Dim Node = Tree.Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "新业务组织")
                                               Tree.SelectedNode = Node
                                               Node.Expand()
                                               Tree.SelectedNode = Node.Nodes(0)
                                               ' The unit's documents joined with commas; a single
                                               ' "请假单" means exactly one document is attached.
                                               Docs = String.Join(",", Find(Of TreeView)(f, "tvwUnit").Nodes.Cast(Of TreeNode)().Select(Function(x) x.Text))
                                           End If
                                       End Sub)
            InDesigner(d, Sub(Root)
                              Tool("OA功能")
                              Tool("OA功能")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("请假单", Docs)
        Dim Org = CStr(m_Cnn.GetSingleValue("Select FFuncID from t_OA_Func Where FFuncName='新业务组织'"))
        ' The unit is looked up under the organisation's ID, so a unit saved under another parent
        ' would not be found.
        Dim Unit = CStr(m_Cnn.GetSingleValue("Select FFuncID from t_OA_Func Where FFuncName='新业务单元' And FParentID='" & Org & "'"))
        Assert.Equal("{LEAVE}", m_Cnn.GetSingleValue("Select FDocInfoID from t_OA_FuncDocs Where FFuncID='" & Unit & "'"))
    End Sub

    ' An OA function organisation deleted and then saved by answering Yes when the form closes is gone from the
    ' database.
    <Fact>
    Public Sub AnOAFunctionDeletedAndSavedOnClosingIsGone()
        ' A top-level organisation row (empty parent) for the delete to remove.
        m_Cnn.Execute("Insert into t_OA_Func(FFuncID,FFuncName,FParentID,FFullName,FNodeType,FIndex,FType) values('{DROPME}','旧组织','','旧组织',0,0,0)")
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            OnDialog(d, "frmFunction", Sub(f)
                                           Dim Tree = Find(Of TreeView)(f, "tvwFunction")
                                           ' Searching top-level nodes only is enough, since the
                                           ' row has no parent.
                                           Tree.SelectedNode = Tree.Nodes.Find("{DROPME}", False)(0)
                                           ' Nothing is saved here; the deletion is only stored
                                           ' when closing the form asks to save and Answer says
                                           ' Yes.
                                           Command(f, "cmdDelete")
                                       End Sub)
            InDesigner(d, Sub(Root) Tool("OA功能"))
            ' The save question is the only message, so the delete itself asked for no
            ' confirmation.
            Assert.Equal({"是否保存所做的修改？"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_OA_Func Where FFuncID='{DROPME}'")))
    End Sub

    ' The skin manager (Tools menu) deletes a scheme with its settings; the other scheme stays.
    <Fact>
    Public Sub DeletingASkinSchemeRemovesItsSettings()
        ' Two schemes, each with one settings row, so the test can see that only the chosen
        ' scheme's rows go.
        For Each Name In {"蓝色", "绿色"}
            m_Cnn.Execute("Insert into t_skinproj(FProjName,FIsDefault,FVisible,FIndex) values('" & Name & "',0,1,1)")
            m_Cnn.Execute("Insert into t_skindetail(FProjName,FTopic,FKey,FIntValue1) values('" & Name & "','Grid','BackColor',1)")
        Next
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            OnDialog(d, "frmSkinsMgr", Sub(f)
                                           Dim Grid = Find(Of EasyGrid)(f, "EasyGrid1")
                                           ' The grid's current row is set to the index of the
                                           ' scheme's row; First throws if the scheme is not
                                           ' listed.
                                           Grid.Row = Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, "FProjName")) = "绿色")
                                           ClickButton(f, "btnDelete")
                                       End Sub)
            InDesigner(d, Sub(Root) Tool("皮肤管理"))
            Assert.Equal({"确定删除皮肤方案""绿色""？"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_skindetail Where FProjName='绿色'")))
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_skinproj Where FProjName='绿色'")))
        ' The other scheme's settings row survives.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_skindetail Where FProjName='蓝色'")))
    End Sub

    ' "new" in the skin manager (Tools menu) opens the skin settings, which ask for the scheme's name; the menu
    ' colour and the grid's highlight colour picked there are saved with the default editor border, and the manager
    ' lists the scheme.
    <Fact>
    Public Sub ASkinMadeWithColoursIsListedInTheSkinManager()
        ' The border skins' folder beside the program, which the settings read.
        Dim SkinDir = Path.Combine(Application.StartupPath, "skin")
        ' The folder is deleted afterwards only if this test created it.
        Dim Made As Boolean = Not Directory.Exists(SkinDir)
        Directory.CreateDirectory(SkinDir)
        ' The colours are taken in the order the dialogs open: the first for the menu colour, the
        ' second for the grid highlight, as the checks at the end expect.
        Dim Colours As New Queue(Of Color)({Color.LightCyan, Color.Yellow})
        Dim Listed As Boolean, Failure As Exception = Nothing
        Try
            Using d As New FormDriver
                ' The name prompt has one text box; it gets the scheme's name and then its OK
                ' button is clicked.
                d.On("Form", Sub(f, n)
                                 f.Controls.OfType(Of TextBox)().Single().Text = "海蓝"
                                 f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                             End Sub)
                ' the colour dialog: the next colour picked
                d.On("DialogForm", Sub(f, n)
                                       ' The dialog form's private owner field is the colour
                                       ' dialog itself; its Color is set late-bound, and then
                                       ' DialogResult OK closes the form as a pick.
                                       CObj(f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)).Color = Colours.Dequeue()
                                       f.DialogResult = DialogResult.OK
                                   End Sub)
                d.On("frmSkinsSet", Sub(f, n)
                                        ' Acts only when n is 0 and the scheme combo shows the new
                                        ' name; otherwise the form is left alone.
                                        If n > 0 OrElse Find(Of ComboBox)(f, "cmbSkinProj").Text <> "海蓝" Then Return
                                        ' The clicks are posted so they run inside the settings
                                        ' form's loop; an exception there would not reach the
                                        ' test, so it is kept in Failure and thrown again later,
                                        ' and the form is closed either way so the manager can go
                                        ' on.
                                        f.BeginInvoke(New MethodInvoker(Sub()
                                                                            Try
                                                                                ClickButton(f, "btnGetMenuBackColor")
                                                                                ' A label has no PerformClick, so its protected
                                                                                ' OnClick is called through reflection to open the
                                                                                ' colour dialog.
                                                                                GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Find(Of Label)(f, "lblGridHighLightBackColor"), {EventArgs.Empty})
                                                                                ClickButton(f, "btnSave")
                                                                            Catch ex As Exception
                                                                                Failure = ex
                                                                            End Try
                                                                            f.Close()
                                                                        End Sub))
                                    End Sub)
                ' btnNew opens the name prompt and the settings in turn; the grid is read after
                ' they have closed.
                OnDialog(d, "frmSkinsMgr", Sub(f)
                                               ClickButton(f, "btnNew")
                                               Dim Grid = Find(Of EasyGrid)(f, "EasyGrid1")
                                               Listed = Enumerable.Range(0, Grid.Rows.Count).Any(Function(r) CStr(Grid.Item(r, "FProjName")) = "海蓝")
                                           End Sub)
                InDesigner(d, Sub(Root) Tool("皮肤管理"))
                Assert.Empty(d.Messages)
            End Using
        Finally
            ' Directory.Delete without recursion, so it would throw if the test left anything in
            ' the folder.
            If Made Then Directory.Delete(SkinDir)
        End Try
        ' Thrown after Finally, so the folder is cleaned up before the settings form's error fails
        ' the test.
        If Failure IsNot Nothing Then Throw Failure
        Assert.True(Listed)
        Assert.Equal(Color.LightCyan.ToArgb(), CInt(m_Cnn.GetSingleValue("Select FIntValue2 from t_skindetail Where FProjName='海蓝' And FKey='MainForm'")))
        Assert.Equal(Color.Yellow.ToArgb(), CInt(m_Cnn.GetSingleValue("Select FIntValue5 from t_skindetail Where FProjName='海蓝' And FKey='Grid'")))
        ' The test never touches the border, so this checks the default that Save writes.
        Assert.Equal(CInt(BorderStyle.Fixed3D), CInt(m_Cnn.GetSingleValue("Select FIntValue1 from t_skindetail Where FProjName='海蓝' And FKey='ControlStyle'")))
    End Sub

    ' Two language objects added with "add language object" of the Tools menu are stored in their order; the
    ' second, moved up in "sort language objects", comes first.
    <Fact>
    Public Sub LanguageObjectsAreAddedAndSorted()
        ' Each opening of the edit form takes the next key, so the first Tool call stores
        ' Msg.Hello and the second Msg.Bye.
        Dim Keys As New Queue(Of String)({"Msg.Hello", "Msg.Bye"})
        Using d As New FormDriver
            d.On("frmLanguageObjectEdit", Sub(f, n)
                                              ' Only acts when n is 0.
                                              If n > 0 Then Return
                                              Dim Key = Keys.Dequeue()
                                              FormDriver.SetText(f, "txtKey", Key)
                                              FormDriver.SetText(f, "txtName", Key & " text")
                                              FormDriver.Click(f, "btnOK")
                                          End Sub)
            OnDialog(d, "frmLanguageObjectSort", Sub(f)
                                                     Dim Grid = Find(Of EasyGrid)(f, "EasyGrid1")
                                                     ' Msg.Bye is the second object added; moving it up
                                                     ' once puts it first.
                                                     Grid.Row = Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, "FKey")) = "Msg.Bye")
                                                     ClickButton(f, "btnMoveUp")
                                                 End Sub)
            InDesigner(d, Sub(Root)
                              Tool("添加语言对象")
                              Tool("添加语言对象")
                              Tool("语言对象排序")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Msg.Hello text", m_Cnn.GetSingleValue("Select FName from t_LanguageObject Where FKey='Msg.Hello' And FParent=''"))
        ' Top-level objects ordered by FIndex must now list Msg.Bye before Msg.Hello.
        Assert.Equal({"Msg.Bye", "Msg.Hello"}, m_Cnn.GetDataTable("Select FKey from t_LanguageObject Where FParent='' Order by FIndex").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
    End Sub

    ' A system parameter added in the system parameters (Tools menu) is stored visible.
    <Fact>
    Public Sub ASystemParameterAddedInTheToolIsStored()
        Using d As New FormDriver
            d.On("frmReportSysParaEdit", Sub(f, n)
                                             FormDriver.SetText(f, "txtKey", "CompanyName")
                                             FormDriver.SetText(f, "txtName", "公司名称")
                                             FormDriver.SetText(f, "txtValue", "东方商贸")
                                             FormDriver.Click(f, "btnOk")
                                         End Sub)
            ' Add in the manager opens the edit form that is filled in above.
            OnDialog(d, "frmSysParaMgr", Sub(f) ClickButton(f, "btnAdd"))
            InDesigner(d, Sub(Root) Tool("系统参数"))
            Assert.Empty(d.Messages)
        End Using
        ' Key, name and FVisible 1 all have to match for the value to be found.
        Assert.Equal("东方商贸", m_Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='CompanyName' And FName='公司名称' And FVisible=1"))
    End Sub

    ' A line added in the development log (Tools menu) is stored with its text; opened again, the log's "load"
    ' shows it and its export writes it into the Excel file.
    <Fact>
    Public Sub ADevelopmentLogLineIsShownAgainAndExported()
        Dim Opened As Integer, Shown As Boolean
        ' The export file goes into the fixture's data folder, and the expected message contains
        ' this full path.
        Dim Xls = Path.Combine(m_Db.DataDir, "devlog.xls")
        Using d As New FormDriver
            ' The file dialog is answered with that path.
            d.On("DialogForm", Sub(f, n) Ui.AnswerFileDialog(f, Xls))
            OnDialog(d, "frmDevelopLog", Sub(f)
                                             Opened += 1
                                             Dim Grid = Find(Of EasyGrid)(f, "EasyGrid1")
                                             If Opened = 1 Then
                                                 ClickButton(f, "btnAdd")
                                                 ' The text is typed into the last grid row, the one
                                                 ' btnAdd appended.
                                                 Grid.Item(Grid.Rows.Count - 1, "FDevelopLog") = "加了开发日志的列"
                                             Else
                                                 ClickButton(f, "btnLoad")
                                                 ' Shown is set only if load brings the line back
                                                 ' from the database on the second opening.
                                                 Shown = Enumerable.Range(0, Grid.Rows.Count).Any(Function(r) CStr(Grid.Item(r, "FDevelopLog")) = "加了开发日志的列")
                                                 ClickButton(f, "btnExport")
                                             End If
                                         End Sub)
            InDesigner(d, Sub(Root)
                              Tool("开发日志")
                              Tool("开发日志")
                          End Sub)
            ' The export's success notice is the only message.
            Assert.Equal({"已成功导出到文档" & Xls & "，是否打开该文档？"}, d.Messages.ToArray())
        End Using
        Assert.True(Shown)
        ' The stored line carries the user name Admin.
        Assert.Equal("Admin", m_Cnn.GetSingleValue("Select FUserName from t_DevelopLog Where FDevelopLog='加了开发日志的列'"))
        Using s = File.OpenRead(Xls)
            Dim Sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0)
            ' Rows run from 0 to LastRowNum inclusive, hence the +1; NPOI returns Nothing for rows
            ' that were never written, so those are skipped, and only string cells are compared.
            Assert.Contains(Enumerable.Range(0, Sheet.LastRowNum + 1).Select(Function(r) Sheet.GetRow(r)).Where(Function(r) r IsNot Nothing).SelectMany(Function(r) r.Cells).Where(Function(c) c.CellType = NPOI.SS.UserModel.CellType.String).Select(Function(c) c.StringCellValue), Function(v) v = "加了开发日志的列")
        End Using
    End Sub

    ' The SQL Server objects tool (Tools menu) drops the view selected on its views page.
    <Fact>
    Public Sub TheSQLObjectsToolDropsTheSelectedView()
        ' A throwaway view so the tool has something to drop.
        m_Cnn.Execute("create view v_DropMe as select FID from t_Item")
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            OnDialog(d, "frmSQLSPMgr", Sub(f)
                                           ' Index 3 is the views page that the grid below belongs
                                           ' to.
                                           Find(Of TabControl)(f, "TabControl1").SelectedIndex = 3
                                           Dim Grid = Find(Of EasyGrid)(f, "GridView")
                                           ' The grid's name column holds the object names; First
                                           ' throws if the view is not listed.
                                           Grid.Row = Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, "name")) = "v_DropMe")
                                           ClickButton(f, "btnDel")
                                       End Sub)
            InDesigner(d, Sub(Root) Tool("存储过程、函数"))
            Assert.Equal({"确定删除视图""v_DropMe"""}, d.Messages.ToArray())
        End Using
        ' No row in sysobjects means the view really was dropped from the database.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from sysobjects Where name='v_DropMe'")))
    End Sub

    ' A view registered in the view mappings (Tools menu) is stored with the basic-data table it stands for (the
    ' common item table).
    <Fact>
    Public Sub AViewMappingIsRegisteredForABasicDataTable()
        m_Cnn.Execute("create view v_Items as select FID from t_Item")
        Using d As New FormDriver
            d.On("frmViewMappingEdit", Sub(f, n)
                                           ' Filled and submitted only when n is 0; when n is
                                           ' above zero the form is closed.
                                           If n > 0 Then f.Close() : Return
                                           FormDriver.SetText(f, "cmbView", "v_Items")
                                           ' The second entry of the relation list; the final
                                           ' check expects the common item table for it.
                                           CType(f.Controls.Find("CmbRelData", True)(0), ComboBox).SelectedIndex = 1
                                           FormDriver.Click(f, "btnOK")
                                       End Sub)
            OnDialog(d, "frmViewMappingMgr", Sub(f) ClickButton(f, "btnAdd"))
            InDesigner(d, Sub(Root) Tool("视图映射"))
            Assert.Empty(d.Messages)
        End Using
        ' The mapping row links the view to t_Item.
        Assert.Equal("t_Item", m_Cnn.GetSingleValue("Select FTableName from t_view_mapping Where FViewName='v_Items'"))
    End Sub

End Class
