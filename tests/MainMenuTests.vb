Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Win.MainMenu
Imports Xunit

' MainMenu (part 015): the tree menu, the command dispatcher, "my work"/"my reports", the navigation panel and the
' menu's options, wired as the warehouse program wires them after its login (001 ModMain.Main: EasyMenu.UserID and
' Connection, the libraries' connections; frmMain places the MainMenu control and frmNvg the NavigationPanel).
Public Class MainMenuTests
    Implements IClassFixture(Of StockDatabaseFixture)

    Private ReadOnly m_Db As StockDatabaseFixture
    Private ReadOnly Cnn As EasyDBConnection
    Private ReadOnly EasyMenu As New EasyMenu

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        Dim eu = Db.LoginAsAdmin()
        Cnn = Db.Connect()
        If CInt(Cnn.GetSingleValue("Select count(*) from t_User Where FID=41")) = 0 Then
            ' a store clerk (user 41 in group 52) and the report tree: group "库存" with two reports, one at the root
            Cnn.Execute("Insert Into t_User(FID,FUserName,FPwd,FDisabled)Values(41,'clerk41','',0)")
            Cnn.Execute("Insert Into t_UserGroup(FID,FGroupName,FFullName,FParentID)Values(52,'north','north',0)")
            Cnn.Execute("Insert Into t_UserGroupRelation(FUserGroupID,FUserID)Values(52,41)")
            Cnn.Execute("Insert Into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey)Values('Report',1,'01',N'库存',0,'01')")
            Cnn.Execute("Insert Into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey)Values('Report',2,'02',N'财务',0,'02')")
            Cnn.Execute("Insert Into t_r_main(FIndex,FReportID,FReportName,FReportStyle,FParentID,FVisible,FViewableUsers)Values(1,'R01',N'库存表',0,1,1,'41;')")
            Cnn.Execute("Insert Into t_r_main(FIndex,FReportID,FReportName,FReportStyle,FParentID,FVisible,FViewableUsers)Values(2,'R02',N'成本表',0,1,1,'')")
            Cnn.Execute("Insert Into t_r_main(FIndex,FReportID,FReportName,FReportStyle,FParentID,FVisible,FViewableUsers)Values(3,'R03',N'收支表',0,2,1,'7;')")
            Cnn.Execute("Insert Into t_r_main(FIndex,FReportID,FReportName,FReportStyle,FParentID,FVisible,FViewableUsers,FProtect,FRetrieveAtSelectedBasicNode,FSystemID,FComment,FReportTitle,FSourceString)Values(4,'R04',N'日报',0,0,1,';52',1,1,0,'','','Select FCode,FName from Base_Dept @')")
        End If
    End Sub

    Private Function Login(ByVal UserID As Integer) As Easy.Win.EasyUser.EasyUser
        Dim eu As New Easy.Win.EasyUser.EasyUser
        Assert.True(eu.Login(UserID, "127.0.0.1," & m_Db.Port, "sa", "sa", SQLConnectType.SQLServer身份, "EasyStockMgr", False))
        EasyMenu.UserID = UserID
        EasyMenu.Connection = eu.Connection
        HostWiring.Wire(eu)
        Return eu
    End Function

    Private Shared Function Child(ByVal Nodes As TreeNodeCollection, ByVal Text As String) As TreeNode
        Return Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = Text)
    End Function

    Private Shared Function Texts(ByVal Nodes As TreeNodeCollection) As String()
        Return Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ' A double click on a command node runs it through the library of its kind: a report opens in the report
    ' window, a basic-data class in its manager, a bill list in the list window, the program's own command reaches
    ' the host's CommandClick handler.
    <Fact>
    Public Sub DoubleClickingACommandRunsItThroughItsLibrary()
        Dim eu = Login(2)
        Dim Clicked As New List(Of String)
        Dim h As Easy.Win.MainMenu.EventHandler.CommandClickEventHandler = Sub(s, e) Clicked.Add(e.CommandName)
        AddHandler EasyMenu.EventHandler.CommandClick, h
        Using d As New FormDriver, f As New Form, m As New Easy.Win.MainMenu.MainMenu
            f.Controls.Add(m)
            f.Show()
            EasyWinTests.Pump()
            Dim Udf = Child(m.TreeView.Nodes, "辅助模块")
            Udf.Expand()
            DoubleClick(m, Child(Udf.Nodes, "期间设置"))
            Assert.Equal({"SetPeriod"}, Clicked.ToArray())
            Dim Reports = Child(m.TreeView.Nodes, "报表查询")
            Reports.Expand()
            DoubleClick(m, Child(Reports.Nodes, "日报"))
            EasyWinTests.Pump()
            Dim Report = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "ReportForm")
            Assert.Equal("报表-日报", Report.Text)
            Report.Close()
            Assert.Empty(d.Messages)
        End Using
        RemoveHandler EasyMenu.EventHandler.CommandClick, h
    End Sub

    ' On "我的报表" the user adds a report group (the group editor), then a report into it (the items manager);
    ' the tree then holds the group with the report, which opens from there.
    <Fact>
    Public Sub AReportPutIntoANewGroupOfMyReportsOpensFromThere()
        Login(2)
        Using d As New FormDriver, f As New Form, m As New Easy.Win.MainMenu.MainMenu
            f.Controls.Add(m)
            f.Show()
            EasyWinTests.Pump()
            d.On("frmWorkGroupEdit", Sub(w, n)
                                         FormDriver.SetText(w, "txtName", "月报")
                                         FormDriver.Click(w, "btnOk")
                                     End Sub)
            d.On("frmMyReportsMgr", Sub(w, n)
                                        Dim Commands = CType(w.Controls.Find("tvwCommands", True)(0), TreeView)
                                        Dim Reports = Child(Commands.Nodes, "报表查询")
                                        Reports.Expand()
                                        Commands.SelectedNode = Child(Reports.Nodes, "日报")
                                        FormDriver.Click(w, "btnAdd")
                                        FormDriver.Click(w, "btnClose")
                                    End Sub)
            Dim Mine = Child(m.TreeView.Nodes, "我的报表")
            m.TreeView.SelectedNode = Mine
            RunCommand(m, "cmdAddWorkGroup")
            Dim Group = Child(Mine.Nodes, "月报")
            m.TreeView.SelectedNode = Group
            RunCommand(m, "cmdAddWorkItem")
            Group = Child(Child(m.TreeView.Nodes, "我的报表").Nodes, "月报")
            Group.Expand()
            DoubleClick(m, Child(Group.Nodes, "日报"))
            EasyWinTests.Pump()
            Dim Report = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "ReportForm")
            Assert.Equal("报表-日报", Report.Text)
            Report.Close()
            Assert.Equal(1, CInt(Cnn.GetSingleValue("Select count(*) from t_menu_tvw_user_command a inner join t_menu_tvw_user_group g on a.FParentID=g.FID Where a.FUserID=2 And a.FClass=2 And g.FName=N'月报' And a.FCommandType='Report' And a.FCommandID='R04'")))
            Assert.Empty(d.Messages)
        End Using
    End Sub

    ' The navigation panel shows the default layer: its label and tiles (a tile without text shows its command's
    ' name) and the related-commands list; a tile's "Layer:" command switches the panel to that layer, whose tile
    ' runs the program's own command; a list entry opens its report as a dialog.
    <Fact>
    Public Sub TheNavigationPanelShowsItsLayerAndItsTilesRunTheirCommands()
        Login(2)
        Cnn.Execute("Insert Into t_menu_nvg_layer(FLayerID,FLayerName,FIndex,FActiveNodeID,FShowCorrelative)Values('main',N'主页',1,'',1)")
        Cnn.Execute("Insert Into t_menu_nvg_layer(FLayerID,FLayerName,FIndex,FActiveNodeID,FShowCorrelative)Values('stock',N'库存',2,'报表查询',0)")
        NvgControl("main", "Label", "FText", "仓库管理")
        NvgControl("main", "MenuCommandAction", "FText", "库存", "FName", "tileStock", "FActiveCommandID", "Layer:stock", "FLeft", 10)
        NvgControl("stock", "MenuCommandAction", "FText", "", "FName", "tilePeriod", "FActiveCommandID", "UDF:SetPeriod")
        Cnn.Execute("Insert Into t_menu_nvg_layer_correlative(FLayerID,FIndex,FActiveCommandID)Values('main',1,'Report:R04')")
        Dim Clicked As New List(Of String)
        Dim h As Easy.Win.MainMenu.EventHandler.CommandClickEventHandler = Sub(s, e) Clicked.Add(e.CommandName)
        AddHandler EasyMenu.EventHandler.CommandClick, h
        Using d As New FormDriver, f As New Form, Nvg As New NavigationPanel
            Nvg.Dock = DockStyle.Fill
            f.Controls.Add(Nvg)
            f.Show()
            EasyWinTests.Pump()
            Dim Page = Nvg.Controls.Find("Page", True)(0)
            Assert.Contains(Page.Controls.Cast(Of Control)(), Function(c) TypeOf c Is Easy.Win.Input.EasyLabel AndAlso c.Text = "仓库管理")
            Dim List = CType(Nvg.Controls.Find("lvwCorrelative", True)(0), ListView)
            Assert.Equal({"日报"}, List.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
            Click(Nvg.Controls.Find("tileStock", True)(0))
            Dim Tile = Nvg.Controls.Find("tilePeriod", True)(0)
            Assert.Equal("期间设置", Tile.Text)
            Assert.DoesNotContain(Page.Controls.Cast(Of Control)(), Function(c) TypeOf c Is Easy.Win.Input.EasyLabel)
            Click(Tile)
            Assert.Equal({"SetPeriod"}, Clicked.ToArray())
            Nvg.ShowLayer("main")
            Dim Shown As String = Nothing
            d.On("ReportForm", Sub(w, n)
                                   Shown = w.Text
                                   w.Close()
                               End Sub)
            List.Items(0).Selected = True
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(List, New Object() {EventArgs.Empty})
            Assert.Equal("报表-日报", Shown)
            Assert.Empty(d.Messages)
        End Using
        RemoveHandler EasyMenu.EventHandler.CommandClick, h
    End Sub

    ' In the menu's options the user keeps the navigation layers locally: a layer is then read from the local
    ' copy made the first time it shows, so a later change on the server shows only after EasyMenu.ReDownloadNvgMenu.
    <Fact>
    Public Sub WithTheLocalNavigationCacheALayerChangesOnlyAfterItIsDownloadedAgain()
        Dim eu = Login(2)
        Cnn.Execute("Insert Into t_menu_nvg_layer(FLayerID,FLayerName,FIndex,FActiveNodeID,FShowCorrelative)Values('cache',N'缓存',3,'缓存',0)")
        NvgControl("cache", "Label", "FText", "旧")
        Using d As New FormDriver, f As New Form, m As New Easy.Win.MainMenu.MainMenu, Nvg As New NavigationPanel
            Nvg.Dock = DockStyle.Right
            f.Controls.Add(Nvg)
            f.Controls.Add(m)
            m.NavigationPanel = Nvg
            Nvg.MainMenu = m
            f.Show()
            EasyWinTests.Pump()
            d.On("frmOption", Sub(w, n)
                                  CType(w.Controls.Find("rdoNvgLocal", True)(0), RadioButton).Checked = True
                                  FormDriver.Click(w, "btnOk")
                              End Sub)
            Try
                RunCommand(m, "cmdOption")
                Dim Shown = Function() Nvg.Controls.Find("Page", True)(0).Controls.OfType(Of Easy.Win.Input.EasyLabel)().Single().Text
                Nvg.ShowLayer("cache")
                Cnn.Execute("Update t_menu_nvg_layer_ctl Set FText=N'新' Where FLayerID='cache'")
                Nvg.ShowLayer("cache")
                Assert.Equal("旧", Shown())
                EasyMenu.ReDownloadNvgMenu()
                Nvg.ShowLayer("cache")
                Assert.Equal("新", Shown())
                Assert.Empty(d.Messages)
            Finally
                EasyMenu.ReDownloadNvgMenu()
                eu.SaveLocalValue("EasyMainMenu-Nvg-Save-2", 0)
            End Try
        End Using
    End Sub

    ' The program's navigation window closed and opened again from its toolbar: a node of the menu tree shows
    ' its layer, with the task grid, in the new window only (the closed one, whose grid is never loaded, shows none).
    <Fact>
    Public Sub AfterTheNavigationWindowIsOpenedAgainTheTreeShowsItsLayerThere()
        Login(2)
        Cnn.Execute("Insert Into t_menu_nvg_layer(FLayerID,FLayerName,FIndex,FActiveNodeID,FShowCorrelative)Values('tasks',N'任务',4,'辅助模块',0)")
        NvgControl("tasks", "TaskMsgGrid", "FName", "grdTasks", "FForeColor", 60)
        Try
            Using d As New FormDriver, Main As New 通用仓库管理系统.frmMain
                Main.Show()
                EasyWinTests.Pump()
                Main.MdiChildren.Single().Close()
                RunCommand(Main, "cmdNavigation")
                Dim m = CType(Main.Controls.Find("MainMenu1", True)(0), Easy.Win.MainMenu.MainMenu)
                m.TreeView.SelectedNode = Child(m.TreeView.Nodes, "辅助模块")
                EasyWinTests.Pump()
                Assert.Empty(d.Messages)
                Assert.Single(Main.MdiChildren.Single().Controls.Find("Page", True)(0).Controls.OfType(Of Easy.Win.OA.TaskMsgGrid)())
            End Using
        Finally
            ' The program's handlers and main window (its module, started by the window) leave the libraries to the other tests.
            Dim Program = GetType(通用仓库管理系统.frmMain).Assembly.GetType("通用仓库管理系统.ModMain")
            For Each Hub In {"BillEvent", "ReportEvent", "UserEvent", "BaseEvent", "MenuEvent"}
                Program.GetProperty(Hub, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, Nothing)
            Next
            For Each Part In {"EasyBase", "MiriBex", "EasyReport"}
                Program.GetField(Part).GetValue(Nothing).MdiParent = Nothing
            Next
        End Try
    End Sub

    ' A control of a navigation layer as the layer designer saves it: every column empty or 0 (black text in the
    ' default font, anchored top-left, no parent container), then the given values.
    Private Sub NvgControl(ByVal LayerID As String, ByVal CtlClass As String, ByVal ParamArray Values() As Object)
        Dim v As New Dictionary(Of String, Object) From {{"FLayerID", LayerID}, {"FCtlClass", CtlClass}, {"FTop", 10}, {"FLeft", 10}, {"FWidth", 120}, {"FHeight", 40},
            {"FText", ""}, {"FImageUrl", ""}, {"FNavigateUrl", ""}, {"FActiveCommandID", ""}, {"FFont", "宋体, 9pt"}, {"FForeColor", Drawing.Color.Black.ToArgb()},
            {"FTextAlign", 1}, {"FBorderStyle", 0}, {"FSizeMode", 0}, {"FName", ""}, {"FAnchor", 5}, {"FTag", ""}, {"FParent", ""}}
        For i As Integer = 0 To Values.Length - 1 Step 2
            v(CStr(Values(i))) = Values(i + 1)
        Next
        Dim p As New EasyDBConnection.ParameterCollection
        For Each k In v.Keys
            p.Add("@" & k, v(k), If(TypeOf v(k) Is String, SqlDbType.NVarChar, SqlDbType.Int))
        Next
        Cnn.Execute("Insert Into t_menu_nvg_layer_ctl(" & String.Join(",", v.Keys) & ")Values(@" & String.Join(",@", v.Keys) & ")", p)
    End Sub

    Private Shared Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {EventArgs.Empty})
        EasyWinTests.Pump()
    End Sub

    ' A command of the menu's context menu or toolbar, clicked.
    Private Shared Sub RunCommand(ByVal m As Control, ByVal Name As String)
        Dim c = CType(m.GetType().GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(m, Nothing), C1.Win.C1Command.C1Command)
        GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})
    End Sub

    Private Shared Sub DoubleClick(ByVal m As Easy.Win.MainMenu.MainMenu, ByVal Node As TreeNode)
        m.TreeView.SelectedNode = Node
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(m.TreeView, New Object() {EventArgs.Empty})
    End Sub

    ' The menu tree's own toolbar shows its buttons (选项, 刷新, 关闭) on the bar, and 选项 opens the menu's options.
    <Fact>
    Public Sub TheMenusToolbarShowsItsButtonsAndItsOptionsOpen()
        Dim eu = Login(2)
        Using d As New FormDriver, f As New Form, m As New Easy.Win.MainMenu.MainMenu
            f.Controls.Add(m)
            f.Show()
            EasyWinTests.Pump()
            Dim Bar = CType(m.Controls.Find("C1ToolBar1", True)(0), ToolStrip)
            Assert.Equal({"cmdOption", "cmdRefresh", "cmdClose"}, Bar.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Placement = ToolStripItemPlacement.Main).Select(Function(i) i.Name).ToArray())
            Dim Opened As Boolean
            d.On("frmOption", Sub(w, n)
                                  Opened = True
                                  w.Close()
                              End Sub)
            Bar.Items("cmdOption").PerformClick()
            Assert.True(Opened)
        End Using
    End Sub

    ' With the rights filter on, the clerk's tree holds the fixed roots, and under "报表查询" only the reports
    ' dbo.OperateAllow lets him view (by his ID or his group) and the groups that hold one; texts in his language.
    <Fact>
    Public Sub TheMenuTreeShowsTheUsersRootsAndOnlyTheReportsHeMayView()
        Dim eu = Login(41)
        eu.HiddenNotAbleData = True
        Try
            Using f As New Form, m As New Easy.Win.MainMenu.MainMenu
                f.Controls.Add(m)
                f.Show()
                EasyWinTests.Pump()
                Assert.Equal({"我的工作", "我的报表", "基础设置", "管理模块", "辅助模块", "批量处理", "报表查询"}, Texts(m.TreeView.Nodes))
                Dim Reports = Child(m.TreeView.Nodes, "报表查询")
                Reports.Expand()
                Assert.Equal({"库存", "日报"}, Texts(Reports.Nodes))
                Child(Reports.Nodes, "库存").Expand()
                Assert.Equal({"库存表"}, Texts(Child(Reports.Nodes, "库存").Nodes))
                Assert.Equal("Report:R01", Child(Reports.Nodes, "库存").Nodes(0).Tag)
            End Using
        Finally
            eu.HiddenNotAbleData = False
        End Try
    End Sub

    ' A work group cannot be moved under one of its own subgroups; it keeps its parent.
    <Fact>
    Public Sub AWorkGroupCannotBeMovedUnderItsOwnSubgroup()
        Login(2)
        Cnn.Execute("Insert Into t_menu_tvw_user_group(FID,FUserID,FClass,FCode,FName,FParentID,FNodeKey)Values(61,2,1,'61',N'甲组',0,'061')")
        Cnn.Execute("Insert Into t_menu_tvw_user_group(FID,FUserID,FClass,FCode,FName,FParentID,FNodeKey)Values(62,2,1,'6101',N'乙组',61,'061001')")
        Using d As New FormDriver, f As New Form, m As New Easy.Win.MainMenu.MainMenu
            f.Controls.Add(m)
            f.Show()
            EasyWinTests.Pump()
            d.On("frmWorkGroupEdit", Sub(w, n)
                                         If n = 0 Then CType(w.Controls.Find("txtParentCode", True)(0), Easy.Win.Input.EasyComboBox).Value(True) = 62
                                         FormDriver.Click(w, If(n = 0, "btnOk", "btnCancel"))
                                     End Sub)
            Dim Work = Child(m.TreeView.Nodes, "我的工作")
            Work.Expand()
            m.TreeView.SelectedNode = Child(Work.Nodes, "甲组")
            RunCommand(m, "cmdEditWorkGroup")
            Assert.Equal({"不能将自身设为上级组！"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(Cnn.GetSingleValue("Select FParentID from t_menu_tvw_user_group Where FID=61")))
    End Sub

    ' A layer's related-commands list holds one of the program's own commands, stored without an icon: the
    ' layer shows with the command listed.
    <Fact>
    Public Sub ALayersRelatedListShowsAProgramCommandWithoutAnIcon()
        Login(2)
        Cnn.Execute("Insert Into t_menu_nvg_layer(FLayerID,FLayerName,FIndex,FActiveNodeID,FShowCorrelative)Values('udf',N'辅助',5,'udf',1)")
        NvgControl("udf", "Label", "FText", "辅助")
        Cnn.Execute("Insert Into t_menu_nvg_layer_correlative(FLayerID,FIndex,FActiveCommandID)Values('udf',1,'UDF:SetPeriod')")
        Using d As New FormDriver, f As New Form, Nvg As New NavigationPanel
            Nvg.Dock = DockStyle.Fill
            f.Controls.Add(Nvg)
            f.Show()
            EasyWinTests.Pump()
            Nvg.ShowLayer("udf")
            Dim List = CType(Nvg.Controls.Find("lvwCorrelative", True)(0), ListView)
            Assert.Equal({"期间设置"}, List.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
            Assert.Empty(d.Messages)
        End Using
    End Sub

End Class

' The libraries' connections and user, as the warehouse program hands them out after its login (001 ModMain.Main).
Friend Module HostWiring
    Public Sub Wire(ByVal eu As Easy.Win.EasyUser.EasyUser)
        Dim w As New Easy.Win.EasyWhere.EasyWhere
        w.ConnectionMain = eu.Connection
        w.ConnectionAccount = eu.ConnectionAccount
        w.UserID = eu.LoginUserID
        Dim r As New Easy.Win.EasyReport.EasyReport
        r.ConnectionMain = eu.Connection
        r.ConnectionAccount = eu.ConnectionAccount
        r.UserID = eu.LoginUserID
        Dim p As New Easy.Win.EasyPrint.EasyPrint
        p.Connection = eu.Connection
        p.UserID = eu.LoginUserID
        Dim b As New Easy.Win.EasyBase.EasyBase
        b.ConnectionMain = eu.Connection
        b.ConnectionAccount = eu.ConnectionAccount
        b.UserID = eu.LoginUserID
        Dim x As New Easy.Win.MiriBex.MiriBex
        x.ConnectionMain = eu.Connection
        x.ConnectionAccount = eu.ConnectionAccount
        x.UserID = eu.LoginUserID
    End Sub
End Module
