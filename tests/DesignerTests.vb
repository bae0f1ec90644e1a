Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Designer
Imports Xunit

' The designer (part 002, EasyDesigner.exe): its jobs driven through its main window, the
' root browser and the designers they open, on the warehouse database. The designer's modules are Friend: its
' globals (ModMain) are reached by reflection, its forms and their public members directly.
Public Class DesignerTests
    Inherits DesignerTestBase
    Implements IClassFixture(Of StockDatabaseFixture)

    ''' <summary>
    ''' The fixture comes from xUnit's class fixture, so one database serves every test of this
    ''' class. Rows a test writes stay for the tests after it, so each test uses its own template
    ''' codes, class tables and group numbers.
    ''' </summary>
    Public Sub New(ByVal Db As StockDatabaseFixture)
        MyBase.New(Db)
    End Sub

    ' Presses the left button on the grid's point p, moves to q and lets go, as a user drags.
    Private Shared Sub Drag(ByVal c As Control, ByVal p As Drawing.Point, ByVal q As Drawing.Point)
        ' Each step invokes Control's protected mouse handler by reflection. The call dispatches
        ' to the control's own override, so the grid reacts as it would to a real mouse. When p
        ' equals q, the sequence is a plain click.
        For Each Stp In {Tuple.Create("OnMouseDown", p), Tuple.Create("OnMouseMove", q), Tuple.Create("OnMouseMove", q), Tuple.Create("OnMouseUp", q)}
            ' The points are in the control's client coordinates. The arguments give the left
            ' button, one click and no wheel delta.
            GetType(Control).GetMethod(Stp.Item1, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, Stp.Item2.X, Stp.Item2.Y, 0)})
        Next
    End Sub

    ' The designer starts with its login form; after the administrator logs in, its main window opens with the
    ' root browser, whose tree lists every kind of design object of the database.
    <Fact>
    Public Sub TheDesignerOpensItsObjectTreeAfterTheLogin()
        ' Filled inside the job and checked only after InDesigner returns, because by then the
        ' main window and its tree are closed.
        Dim Kinds As New List(Of String)
        Using d As New FormDriver
            InDesigner(d, Sub(Root)
                              ' Only the children of the tree's first top node are read, in tree
                              ' order. That order is the one the final assertion expects.
                              For Each Node As TreeNode In Find(Of TreeView)(Root, "TreeView1").Nodes(0).Nodes
                                  Kinds.Add(Node.Text)
                              Next
                          End Sub)
            ' The driver collects the text of each message the program shows. Other tests compare
            ' this list to exact texts, so an empty list means the run showed none.
            Assert.Empty(d.Messages)
        End Using
        ' The designer's global UserID is set by the login that InDesigner answers as "admin"; in
        ' this database it is 2.
        Assert.Equal(2, CInt([Global]("UserID")))
        Assert.Equal(New String() {"基础资料", "辅助资料", "单据模板", "数据查询", "查询条件", "查询参数", "报表", "打印模板", "图形导航"}, Kinds.ToArray())
    End Sub

    ' A row dragged before another in the root browser's list keeps its new place (FIndex of its table).
    <Fact>
    Public Sub ARowDraggedInTheRootBrowserKeepsItsNewPlace()
        ' Both rows are written with FIndex 1 and FParentID 0, so both list under the node "T0".
        AddBlankTemplate("Drag1", "甲")
        AddBlankTemplate("Drag2", "乙")
        ' Gives Drag2 a higher FIndex than Drag1, so that Drag1 starts ahead of it and the drag
        ' has a real move to make.
        m_Cnn.Execute("Update t_m_form Set FIndex=2 Where FTemplateID='Drag2'")
        Using d As New FormDriver
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "T0")
                              Dim Grid = Find(Of EasyGrid)(Root, "Grid")
                              ' Turns a template code into the flex grid's cell rectangle in
                              ' column 0. The data row index is found through the EasyGrid's
                              ' items, then offset by Rows.Fixed because the flex grid counts its
                              ' fixed header rows too.
                              Dim Cell = Function(ID As String) Grid.FlexGrid.GetCellRect(Grid.FlexGrid.Rows.Fixed + Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, "FTemplateID")) = ID), 0)
                              Dim p = Cell("Drag2"), q = Cell("Drag1")
                              ' The press and release land on the centres of the two cells, so
                              ' each one falls inside its row whatever the cell size.
                              Drag(Grid.FlexGrid, New Drawing.Point(p.X + p.Width \ 2, p.Y + p.Height \ 2), New Drawing.Point(q.X + q.Width \ 2, q.Y + q.Height \ 2))
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' Only the order of the two FIndex values is checked, not the numbers, so any renumbering
        ' that puts Drag2 first passes.
        Assert.True(CInt(m_Cnn.GetSingleValue("Select FIndex from t_m_form Where FTemplateID='Drag2'")) < CInt(m_Cnn.GetSingleValue("Select FIndex from t_m_form Where FTemplateID='Drag1'")))
        ' The rows stay whole: only FIndex is written.
        Assert.Equal("甲", m_Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='Drag1'"))
        ' Checked so that writing the new order does not overwrite another column of the dragged
        ' row.
        Assert.Equal("乙", m_Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='Drag2'"))
    End Sub

    ' A group added on the basic-data classes' node is stored as their group and appears in the tree.
    <Fact>
    Public Sub AGroupAddedOnAKindsNodeIsStoredAsItsGroup()
        Using d As New FormDriver
            ' The group editor's answer: a name, then OK. The number n passed to handlers is 0 on
            ' the driver's first call for that form and higher on later calls.
            d.On("frmGroupEdit", Sub(f, n)
                                     FormDriver.SetText(f, "txtName", "原料类")
                                     FormDriver.Click(f, "btnOk")
                                 End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "B0")
                              ' The command is clicked while the basic-data node "B0" is selected,
                              ' so the new group is made under that kind.
                              Command(Root, "cmdAddGroup")
                              ' The node's tag is "B" followed by the stored FID. SelectNode fails
                              ' through First when no node carries that tag, so this line also
                              ' checks that the tree shows the new group.
                              SelectNode(Root, "B" & m_Cnn.GetSingleValue("Select FID from t_menu_tvw_group Where FClass='Basic' And FName='原料类'"))
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' A parent of 0 means the group was stored at the top of its kind, not under another
        ' group.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select FParentID from t_menu_tvw_group Where FClass='Basic' And FName='原料类'")))
    End Sub

    ' Groups are numbered within their kind, so a kind's first group may share its number with another kind's.
    <Fact>
    Public Sub AGroupOfAnotherKindMayShareAGroupsNumber()
        ' A navigation group numbered 1 is put in first, so the query group made next would clash
        ' with it if group numbers were shared across kinds.
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('Nvg',1,'01','门户',0,'001')")
        Using d As New FormDriver
            d.On("frmGroupEdit", Sub(f, n)
                                     FormDriver.SetText(f, "txtName", "库存查询组")
                                     ' Only the first showing gets OK. Any later showing is
                                     ' cancelled instead of sending the same name again.
                                     FormDriver.Click(f, If(n = 0, "btnOk", "btnCancel"))
                                 End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "Q0")
                              Command(Root, "cmdAddGroup")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' The query kind had no group before, so its first group gets FID 1 next to the navigation
        ' group's 1.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select FID from t_menu_tvw_group Where FClass='Query' And FName='库存查询组'")))
    End Sub

    ' A group cannot be moved under one of its own subgroups; it keeps its parent.
    <Fact>
    Public Sub AGroupCannotBeMovedUnderItsOwnSubgroup()
        ' Group 91 sits at the top of the basic-data kind. Its subgroup 92 has FParentID 91, and
        ' its code and node key extend the parent's.
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('Basic',91,'91','成品类',0,'091')")
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('Basic',92,'9101','半成品类',91,'091001')")
        Using d As New FormDriver
            d.On("frmGroupEdit", Sub(f, n)
                                     ' On the first showing, the subgroup 92 is picked as the new
                                     ' parent of group 91 by the combo's value; later showings are
                                     ' cancelled.
                                     If n = 0 Then Find(Of Easy.Win.Input.EasyComboBox)(f, "txtParentCode").Value(True) = 92
                                     FormDriver.Click(f, If(n = 0, "btnOk", "btnCancel"))
                                 End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "B91")
                              Command(Root, "cmdEditGroup")
                          End Sub)
            ' The refusal must be the only message, and exactly this text.
            Assert.Equal({"不能将自身设为上级组！"}, d.Messages.ToArray())
        End Using
        ' The parent is read back from the table, so the refusal must also have left the stored
        ' row untouched.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select FParentID from t_menu_tvw_group Where FClass='Basic' And FID=91")))
    End Sub

    ' A bill-template group cannot be moved under one of its own subgroups; it keeps its parent.
    <Fact>
    Public Sub ABillTemplateGroupCannotBeMovedUnderItsOwnSubgroup()
        ' The same parent and subgroup pair as before, this time among the bill-template groups.
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('Bill',93,'93','销售',0,'093')")
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('Bill',94,'9301','零售',93,'093001')")
        Using d As New FormDriver
            d.On("frmBillTemplateGroup", Sub(f, n)
                                             ' This editor takes the parent as a code typed into
                                             ' its box ("9301", the subgroup's code), not as a
                                             ' group number.
                                             If n = 0 Then FormDriver.SetText(f, "txtParentCode", "9301")
                                             FormDriver.Click(f, If(n = 0, "btnOk", "btnCancel"))
                                         End Sub)
            InDesigner(d, Sub(Root)
                              ' The editor is opened directly in edit mode on group 93. ShowDialog
                              ' runs its modal loop inside the job, where the driver answers it.
                              Dim f As New frmBillTemplateGroup With {.EditMode = DBKeyAddOrEdit.Edit, .FItemID = 93}
                              f.ShowDialog()
                          End Sub)
            Assert.Equal({"不能将自身设为上级组！"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select FParentID from t_menu_tvw_group Where FClass='Bill' And FID=93")))
    End Sub

    ' A menu-command group cannot be moved under one of its own subgroups; it keeps its parent.
    <Fact>
    Public Sub AMenuCommandGroupCannotBeMovedUnderItsOwnSubgroup()
        ' The pair once more, among the menu-command groups, with numbers of its own.
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('UDFCmd',95,'95','工具',0,'095')")
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('UDFCmd',96,'9501','外部工具',95,'095001')")
        Using d As New FormDriver
            d.On("frmUDFMenuGroupEdit", Sub(f, n)
                                            ' As in the basic-data test, the parent is picked by
                                            ' the combo's value: 96, the subgroup of 95.
                                            If n = 0 Then Find(Of Easy.Win.Input.EasyComboBox)(f, "txtParentCode").Value(True) = 96
                                            FormDriver.Click(f, If(n = 0, "btnOk", "btnCancel"))
                                        End Sub)
            InDesigner(d, Sub(Root)
                              Dim f As New frmUDFMenuGroupEdit With {.EditMode = DBKeyAddOrEdit.Edit, .FItemID = 95}
                              f.ShowDialog()
                          End Sub)
            ' All three group editors give the same refusal text.
            Assert.Equal({"不能将自身设为上级组！"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select FParentID from t_menu_tvw_group Where FClass='UDFCmd' And FID=95")))
    End Sub

    ' Deleting the last bill template on a storage table offers to drop the table; 是 drops it and its documentation.
    <Fact>
    Public Sub DeletingTheLastTemplateOnAStorageTableDropsItOnRequest()
        ' The template is pointed at t_Store1, the table is created, and the table is registered
        ' in t_m_DBTable. No other template uses that table.
        AddBlankTemplate("Store1", "存储单")
        m_Cnn.Execute("Update t_m_form Set FUpdateTableName='t_Store1' Where FTemplateID='Store1'")
        m_Cnn.Execute("Create table t_Store1(FID int)")
        m_Cnn.Execute("Insert into t_m_DBTable(FGroupID,FIndex,FTableID,FSQLTableName,FName) values(97,1,97,'t_Store1','存储单')")
        Using d As New FormDriver
            ' Yes answers every question, so both the delete confirmation and the offer to drop
            ' the table are accepted.
            d.Answer = Function(t) DialogResult.Yes
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "T0")
                              SelectRow(Root, "FTemplateID", "Store1")
                              ClickButton(Root, "btnDelete")
                          End Sub)
            ' The order is checked as well: the confirmation comes first, then the offer about the
            ' now unused table.
            Assert.Equal({"确定删除选定模板？", "存储表已经没有被其它单据模板引用，要删除存储表及数据结构文档吗？"}, d.Messages.ToArray())
        End Using
        ' Only the registration row in t_m_DBTable is checked here.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_m_DBTable Where FSQLTableName='t_Store1'")))
    End Sub

    ' A new basic-data class is stored with its standard properties and its data table is created.
    <Fact>
    Public Sub ANewBasicDataClassIsStoredWithItsDataTable()
        NewClass("客户", "t_CustomerX")
        Dim ID = CStr(m_Cnn.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='t_CustomerX'"))
        Assert.Equal("客户", m_Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & ID & "'"))
        ' The new class starts with five property rows, the standard properties the designer
        ' writes.
        Assert.Equal(5, CInt(m_Cnn.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & ID & "'")))
        ' The query runs only if t_CustomerX was created with an FCode column, and it counts no
        ' rows in the new table.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(FCode) from t_CustomerX")))
    End Sub

    ' A new auxiliary-data type is stored and listed under the auxiliary data.
    <Fact>
    Public Sub ANewAuxiliaryDataTypeIsStoredAndListed()
        Dim Listed As Boolean
        Using d As New FormDriver
            d.On("FrmAssistantClassEdit", Sub(f, n)
                                              ' Reached through member properties, because this
                                              ' editor builds these controls without names that
                                              ' Controls.Find could match.
                                              Member(Of TextBox)(f, "txtTypeID").Text = "Colour"
                                              Member(Of TextBox)(f, "txtName").Text = "颜色"
                                              Dim Ok = Member(Of Button)(f, "btnOk")
                                              ' The click is posted to the form's message queue,
                                              ' so it runs after the driver's handler has
                                              ' returned.
                                              f.BeginInvoke(New MethodInvoker(AddressOf Ok.PerformClick))
                                          End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "A0")
                              ClickButton(Root, "btnNew")
                              Dim Grid = Find(Of EasyGrid)(Root, "Grid")
                              ' Read inside the job, because the root browser's grid is gone once
                              ' InDesigner returns.
                              Listed = Enumerable.Range(0, Grid.Rows.Count).Any(Function(r) CStr(Grid.Item(r, "FTypeID")) = "Colour")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.True(Listed)
        ' FParentID 0 marks the stored row as the type itself, not as an entry under a type.
        Assert.Equal("颜色", m_Cnn.GetSingleValue("Select FName from t_SubMesType Where FTypeID='Colour' And FParentID=0"))
    End Sub

    ' A data synchronisation between two bills, added in the tools' relation manager, is stored.
    <Fact>
    Public Sub ABillSynchronisationAddedInTheRelationManagerIsStored()
        AddBlankTemplate("RelSrc", "同步源单")
        AddBlankTemplate("RelTag", "同步目标单")
        Using d As New FormDriver
            d.On("frmRelMgr", Sub(f, n)
                                  If n = 0 Then
                                      Dim Tree = Find(Of TreeView)(f, "TreeView1")
                                      ' Nodes.Find matches node keys and searches the whole tree,
                                      ' so the synchronisation node is found at any depth.
                                      Tree.SelectedNode = Tree.Nodes.Find("RelSyn", True)(0)
                                      FormDriver.Click(f, "btnAdd")
                                  Else
                                      ' Later calls close the manager, which ends the command run
                                      ' from the menu.
                                      FormDriver.Click(f, "btnClose")
                                  End If
                              End Sub)
            d.On("frmRelSynBillSet", Sub(f, n)
                                         Find(Of Easy.Win.Input.EasyComboBox)(f, "cmbSrcBillType").Value(True) = "RelSrc"
                                         Find(Of Easy.Win.Input.EasyComboBox)(f, "cmbSrcRelField").Value(True) = "FBillNo"
                                         ' The control names stand as the form has them:
                                         ' "cmdTrgBillType" is the target bill's combo.
                                         Find(Of Easy.Win.Input.EasyComboBox)(f, "cmdTrgBillType").Value(True) = "RelTag"
                                         Find(Of Easy.Win.Input.EasyComboBox)(f, "cmbTagRelField").Value(True) = "FOrderNo"
                                         FormDriver.Click(f, "btnOK")
                                     End Sub)
            InDesigner(d, Sub(Root)
                              ' The Tools command is matched by the start of its menu text. Each
                              ' match is invoked, and the late-bound Text and Invoke need no
                              ' compile-time type.
                              For Each c In Member(Of Object)(MainWin, "C1CommandHolder1").Commands
                                  If CStr(c.Text).StartsWith("单据关联及数据同步") Then Invoke(c)
                              Next
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' One stored row must hold both bills and both relation fields.
        Assert.Equal("RelTag", m_Cnn.GetSingleValue("Select FTagBillType from t_bill_relsyn Where FSrcBillType='RelSrc' And FSrcRelField='FBillNo' And FTagRelField='FOrderNo'"))
    End Sub

    ' A new data query made with "new" on the queries' node is stored and opens in the query designer.
    <Fact>
    Public Sub ANewDataQueryIsStoredAndOpensInTheQueryDesigner()
        Dim Opened As frmReportQuery = Nothing
        Using d As New FormDriver
            d.On("frmReportQueryEdit", Sub(f, n)
                                           FormDriver.SetText(f, "txtQueryID", "Q1")
                                           FormDriver.SetText(f, "txtQueryName", "库存查询")
                                           FormDriver.Click(f, "btnOk")
                                       End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "Q0")
                              ClickButton(Root, "btnNew")
                              ' Single requires that exactly one query designer is open after
                              ' "new".
                              Opened = Root.MdiParent.MdiChildren.OfType(Of frmReportQuery)().Single()
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' The new dialog's code reaches the designer that opens, not only the table.
        Assert.Equal("Q1", Opened.QueryID)
        ' Stored as type 1 at the top level, FParentID 0.
        Assert.Equal("库存查询", m_Cnn.GetSingleValue("Select FQueryName from t_r_sql_query Where FQueryID='Q1' And FQueryType=1 And FParentID=0"))
    End Sub

    ' A new query-parameter table gets a parameter in its designer; the main window's "save" stores it.
    <Fact>
    Public Sub AParameterAddedToANewParameterTableIsSavedByTheMainWindow()
        Using d As New FormDriver
            d.On("frmReportParameterNew", Sub(f, n)
                                              FormDriver.SetText(f, "txtQueryID", "P1")
                                              FormDriver.SetText(f, "txtQueryName", "日期参数")
                                              FormDriver.Click(f, "btnOk")
                                          End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "P0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmReportParameter)().Single()
                              ' Adds an empty row to the field grid, and the next lines fill that
                              ' row 0.
                              ClickButton(f, "btnFieldAdd")
                              Dim Grid = Find(Of EasyGrid)(f, "GridField")
                              Grid.Item(0, "FParaName") = "FDate"
                              Grid.Item(0, "FCaption") = "日期"
                              ' The data type is given as a number, 3, the value this grid column
                              ' stores.
                              Grid.Item(0, "FDataType") = 3
                              ' Processes the queued window messages, so the grid edits have taken
                              ' effect before the save command runs.
                              Application.DoEvents()
                              ' The main window's save is clicked, not a command of the parameter
                              ' designer. The save works on the active designer window.
                              Command(MainWin, "cmdSave")
                              ' Edited goes back to False only when the save went through.
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("日期", m_Cnn.GetSingleValue("Select FCaption from t_r_sql_para_field Where FQueryID='P1' And FParaName='FDate'"))
    End Sub

    ' A blank bill template made with "new" on the bill templates' node is stored and opens in the bill designer.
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
        ' "纵向" is checked because it is a value the new-template dialog writes itself; the test
        ' gives no page direction.
        Assert.Equal("纵向", m_Cnn.GetSingleValue("Select FPageDirection from t_m_form Where FTemplateID='Order1'"))
    End Sub

    ' A blank bill template, as "new bill template" writes it (frmBillTemplateNew), outside any group.
    Private Sub AddBlankTemplate(ByVal TemplateID As String, ByVal Name As String)
        ' Every row gets FParentID 0, FIndex 1 and page direction 纵向. Tests that need another
        ' order or group change the row after inserting it.
        m_Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FComment,FClass,FParentID,FWidth,FHeight,FPageName,FPageDirection,FPageWidth,FPageHeight,FScaleControlStyle,FModel,FMultiData,FCodeFormat,FModification,FViewableUsers,FVisible,FProtect,FIndex,FModiDate)" &
                      "values('" & TemplateID & "','" & Name & "','',0,0,800,500,'自定义','纵向',790,490,0,0,0,'',0,'2',1,1,1,getdate())")
    End Sub

    ' Opens the template in the bill designer from the root browser (its row, then "open").
    Private Shared Function OpenTemplate(ByVal Root As frmRoot, ByVal TemplateID As String) As frmBillDesigner
        SelectNode(Root, "T0")
        SelectRow(Root, "FTemplateID", TemplateID)
        ClickButton(Root, "btnOpen")
        ' The designer is picked by its template code, so it is found even when other bill
        ' designers are open.
        Return Root.MdiParent.MdiChildren.OfType(Of frmBillDesigner)().Single(Function(x) x.TemplateID = TemplateID)
    End Function

    ' The bill library on the administrator's login (its connections and user), as the warehouse program opens bills.
    Private Function WarehouseBills() As Easy.Win.MiriBex.MiriBex
        ' Logged in through the fixture as administrator. The bill library then gets that login's
        ' two connections and user ID.
        Dim eu = m_Db.LoginAsAdmin()
        Return New Easy.Win.MiriBex.MiriBex With {.ConnectionMain = eu.Connection, .ConnectionAccount = eu.ConnectionAccount, .UserID = eu.LoginUserID, .AppPath = m_Db.AppDir}
    End Function

    ' Opens the saved bill BillID (0: none) of the template for browsing.
    Private Shared Function Browse(ByVal MiriBex As Easy.Win.MiriBex.MiriBex, ByVal TemplateID As String, ByVal BillID As Integer) As Form
        ' Opens the bill modeless in browse mode, so the call returns the window at once.
        Return MiriBex.ShowBill(TemplateID, True, Nothing, FormBorderStyle.Sizable, Nothing, FormShowConstants.vbModeless, Easy.Win.MiriBex.OperateModeEnum.Brow, BillID)
    End Function

    ' In the bill designer a field is put on the second page of a tab control and a lines grid gets two columns;
    ' saved, the template holds the queries the designer builds, and the bill window lays the field out on that page.
    <Fact>
    Public Sub ADesignedBillTemplateIsSavedWithItsQueriesAndTheBillWindowShowsIt()
        ' The head table's key is FBillID. The lines table repeats FBillID and numbers its lines
        ' with FOrder.
        m_Cnn.Execute("create table Bill_Ord_Base (FBillID int not null primary key, FBillNo nvarchar(50), FNote nvarchar(255))")
        m_Cnn.Execute("create table Bill_Ord_Detail (FBillID int not null, FOrder int not null, FQty decimal(18,4))")
        AddBlankTemplate("Ord", "订货单")
        Dim PageName As String = Nothing
        Using d As New FormDriver
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "Ord")
                              Dim Page = Find(Of Control)(f, "Page")
                              f.UpdateTableName = "Bill_Ord_Base"
                              ' The first text box lands on the empty page, so Controls(0) is it.
                              ' It is bound to the key column.
                              Command(f, "cmdAddTextBox")
                              With CType(Page.Controls(0), Easy.Win.Input.EasyTextBox)
                                  .DB_FieldName = "FBillID"
                                  .DB_DBKey = True
                              End With
                              Command(f, "cmdAddTabControl")
                              Dim Tab = Page.Controls.OfType(Of Easy.Win.Input.TabControl)().Single()
                              ' Setting the active container to the second tab page makes the next
                              ' added control land on that page.
                              f.ActiveContainer = Tab.TabPages(1)
                              ' Kept for comparison with the parent of the field in the bill
                              ' window.
                              PageName = Tab.TabPages(1).Name
                              Command(f, "cmdAddTextBox")
                              CType(Tab.TabPages(1).Controls(0), Easy.Win.Input.EasyTextBox).DB_FieldName = "FNote"
                              ' Set back to the page, so the grid lands on the page and not on the
                              ' tab.
                              f.ActiveContainer = Page
                              Command(f, "cmdAddGrid")
                              Dim Grid = Page.Controls.OfType(Of EasyGrid)().Single()
                              Grid.UpdateTableName = "Bill_Ord_Detail"
                              For Each Field In {"FBillID", "FOrder", "FQty"}
                                  Command(f, "cmdAddGridCol")
                                  Grid.Cols(Grid.Cols.Count - 1).FieldName = Field
                                  ' FBillID and FOrder are marked as keys and FQty is not. The
                                  ' expected lines query shows what the designer makes of that.
                                  Grid.Cols(Grid.Cols.Count - 1).DBKey = Field <> "FQty"
                              Next
                              Application.DoEvents()
                              ' The main window's save acts on its active child, so this designer
                              ' must be the active child.
                              Assert.Same(f, MainWin.ActiveMdiChild)
                              Assert.True(f.Edited)
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' Compared as exact text, column order included: FNote comes before FBillID.
        Assert.Equal("Select Bill_Ord_Base.FNote,Bill_Ord_Base.FBillID From Bill_Ord_Base", m_Cnn.GetSingleValue("Select FSourceString from t_m_form Where FTemplateID='Ord'"))
        ' In the expected text, the two key columns go to different places: FBillID to the Where
        ' clause with the "@" placeholder, and FOrder to the Order by.
        Assert.Equal("Select Bill_Ord_Detail.FBillID,Bill_Ord_Detail.FOrder,Bill_Ord_Detail.FQty From Bill_Ord_Detail Where Bill_Ord_Detail.FBillID=@ Order by Bill_Ord_Detail.FOrder",
                     m_Cnn.GetSingleValue("Select FSourceString from t_m_ctl_grid Where FTemplateID='Ord'"))
        Dim MiriBex = WarehouseBills()
        Using d As New FormDriver
            ' A new driver gets its own message list for the bill window. BillID 0 opens the
            ' template with no saved bill.
            Dim Bill = Browse(MiriBex, "Ord", 0)
            Assert.Empty(d.Messages)
            ' The bound field must sit on the tab page where the designer placed it.
            Assert.Equal(PageName, MiriBex.DataWindow(Bill)("FNote").Parent.Name)
            Assert.True(MiriBex.DataWindow(Bill)("FNote").Enabled)
            ' Disposed inside the driver's scope, so the modeless window is gone before the driver
            ' is.
            Bill.Dispose()
        End Using
    End Sub

    ' A command added in the basic-data class editor (its command grid's "add" dialog) is saved with the class.
    <Fact>
    Public Sub ACommandAddedInTheClassEditorIsSavedWithTheClass()
        Using d As New FormDriver
            d.On("FrmBasicClassEdit", Sub(f, n)
                                          If n = 0 Then
                                              FormDriver.SetText(f, "txtName", "供应商")
                                              FormDriver.SetText(f, "txtTableName", "t_SupplierX")
                                              ' The command grid's add button sits on the second
                                              ' tab, so that tab is selected before the button is
                                              ' clicked.
                                              Find(Of TabControl)(f, "TabControl1").SelectedTab = Find(Of TabPage)(f, "TabPage2")
                                              FormDriver.Click(f, "btnAddCommand")
                                          Else
                                              ' When the driver calls again after the command
                                              ' dialog, OK stores the class together with its new
                                              ' command.
                                              FormDriver.Click(f, "btnOk")
                                          End If
                                      End Sub)
            d.On("frmBasicCommandEdit1", Sub(f, n)
                                             Member(Of TextBox)(f, "txtCommandName").Text = "cmdAudit"
                                             Member(Of TextBox)(f, "txtCommandText").Text = "审核"
                                             Member(Of TextBox)(f, "txtButtonText").Text = "审核"
                                             Dim Ok = Member(Of Button)(f, "btnOk")
                                             f.BeginInvoke(New MethodInvoker(AddressOf Ok.PerformClick))
                                         End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "B0")
                              ClickButton(Root, "btnNew")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Dim ID = CStr(m_Cnn.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='t_SupplierX'"))
        ' Every stored value is in the Where clause, so a single row must match them all, with
        ' FForm 0 and FUsed 1.
        Assert.Equal("审核", m_Cnn.GetSingleValue("Select FButtonText from t_ItemCommand Where FItemClassID='" & ID & "' And FForm=0 And FCommandName='cmdAudit' And FCommandText='审核' And FUsed=1"))
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select FCommandClass from t_ItemCommand Where FItemClassID='" & ID & "' And FCommandName='cmdAudit'")))
        ' A command made in this dialog gets class 0 and an empty definition.
        Assert.Equal("", m_Cnn.GetSingleValue("Select FCommandDefined from t_ItemCommand Where FItemClassID='" & ID & "' And FCommandName='cmdAudit'"))
    End Sub

    ' 撤消 after a grid's columns were edited (a column added; a column's caption changed in the property window)
    ' brings back the columns as they were.
    <Fact>
    Public Sub UndoAfterEditingGridColumnsKeepsTheGridsColumns()
        AddBlankTemplate("UndoCol", "撤消单")
        Dim Fields As String() = Nothing, Caption As String = Nothing
        Using d As New FormDriver
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "UndoCol")
                              Command(f, "cmdAddGrid")
                              Dim Grid = f.Page.Controls.OfType(Of EasyGrid)().Single()
                              For Each Field In {"FBillID", "FQty"}
                                  Command(f, "cmdAddGridCol")
                                  Grid.Cols(Grid.Cols.Count - 1).FieldName = Field
                              Next
                              ' A third, empty column is added so the undo has a step to take
                              ' back. Afterwards the columns must be the first two again.
                              Command(f, "cmdAddGridCol")
                              Command(f, "cmdUnDo")
                              Fields = Enumerable.Range(0, Grid.Cols.Count).Select(Function(i) Grid.Cols(i).FieldName).ToArray()
                              ' Opens the property window. The caption is set directly to 数量, then
                              ' loaded into the window, so that 数量 is the value the edit replaces.
                              Command(f, "cmdProperty")
                              Dim Prop = Application.OpenForms.OfType(Of frmBillProperty)().Single()
                              Dim Col = Grid.Cols(1)
                              Col.Caption = "数量"
                              Prop.ReadObjectList(Col)
                              Dim Row = Enumerable.Range(0, Prop.PropGrid.Rows.Count).First(Function(r) CStr(Prop.PropGrid(r, "PropName")) = "Caption")
                              ' The edit goes through the grid's own editor on the Caption row, so
                              ' the change comes from the property window.
                              Prop.PropGrid.StartEditing(Row, Prop.PropGrid.Cols("PropValue").Index)
                              Prop.PropGrid.Editor.Text = "重量"
                              Prop.PropGrid.FinishEditing()
                              ' This undo must restore 数量, the caption before the property
                              ' window's edit.
                              Command(f, "cmdUnDo")
                              Caption = Grid.Cols(1).Caption
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal({"FBillID", "FQty"}, Fields)
        Assert.Equal("数量", Caption)
    End Sub

    ' 复制代码 on a basic-data class, 描述(E) on a bill template and 测试(T) on the auxiliary data run on the
    ' picked row of the root browser.
    <Fact>
    Public Sub TheRootBrowsersRowActionsRunOnThePickedRow()
        ' A class is stored directly, with code 77, so the browser has a known row to pick.
        m_Cnn.Execute("Insert into t_ItemClass(FItemClassID,FName,FParentID,FIndex,FSQLTableName,FType) values('77','仓位',0,1,'t_Place77',2)")
        AddBlankTemplate("Desc1", "描述单")
        Dim Described As String = Nothing
        Using d As New FormDriver
            ' Captures the template code the describe dialog shows, then closes the dialog, which
            ' proves the dialog opened on the picked row.
            OnDialog(d, "frmBillTemplateEdit", Sub(f) Described = Member(Of TextBox)(f, "txtTemplateID").Text)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "B0")
                              SelectRow(Root, "FItemClassID", "77")
                              ClickButton(Root, "btnCopyCode")
                              SelectNode(Root, "T0")
                              SelectRow(Root, "FTemplateID", "Desc1")
                              ClickButton(Root, "btnEditName")
                              SelectNode(Root, "A0")
                              ' The test action on the auxiliary data is only run. Its result is
                              ' not checked, which is why the messages are checked with Contains.
                              ClickButton(Root, "btnTest")
                          End Sub)
            ' The copy action's message must be among the collected texts, whatever the other
            ' actions show.
            Assert.Contains("已将选定基础资料内码复制到剪贴板！", d.Messages)
        End Using
        Assert.Equal("Desc1", Described)
    End Sub

    ' A row picked by a click on one of its data cells is the row 删除 deletes.
    <Fact>
    Public Sub ARowPickedByClickingADataCellIsDeleted()
        m_Cnn.Execute("Insert into t_SubMesType(FParentID,FTypeID,FIndex,FName,FVisible) values(0,'Keep1',1,'留',1)")
        m_Cnn.Execute("Insert into t_SubMesType(FParentID,FTypeID,FIndex,FName,FVisible) values(0,'Gone1',2,'删',1)")
        Using d As New FormDriver
            ' Only the delete question gets Yes. Any other message gets None.
            d.Answer = Function(t) If(t.StartsWith("确定删除"), DialogResult.Yes, DialogResult.None)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "A0")
                              Dim Grid = Find(Of EasyGrid)(Root, "Grid")
                              ' The rectangle of a data cell in column 2 of the Gone1 row, offset
                              ' by the flex grid's fixed rows as in the drag test.
                              Dim r = Grid.FlexGrid.GetCellRect(Grid.FlexGrid.Rows.Fixed + Enumerable.Range(0, Grid.Rows.Count).First(Function(i) CStr(Grid.Item(i, "FTypeID")) = "Gone1"), 2)
                              Dim p As New Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
                              ' Press and release on the same point: a click that picks the row.
                              Drag(Grid.FlexGrid, p, p)
                              ClickButton(Root, "btnDelete")
                          End Sub)
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_SubMesType Where FTypeID='Gone1'")))
        ' Checked so that the click picked one row only, and Keep1 survived.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_SubMesType Where FTypeID='Keep1'")))
    End Sub

    ' A group picked from 上级组 in the new-template dialog becomes the template's group.
    <Fact>
    Public Sub AGroupPickedInTheNewTemplateDialogIsTheTemplatesGroup()
        ' A bill-template group with FID 5 and code 05, the number expected back as the template's
        ' parent.
        m_Cnn.Execute("Insert into t_menu_tvw_group(FClass,FID,FCode,FName,FParentID,FNodeKey) values('Bill',5,'05','采购',0,'005')")
        Using d As New FormDriver
            d.On("frmBillTemplateNew", Sub(f, n)
                                           ' The group is picked by typing its name into the
                                           ' combo's Text, not by its value.
                                           Find(Of Easy.Win.Input.EasyComboBox)(f, "txtParentCode").Text = "采购"
                                           FormDriver.SetText(f, "txtTemplateID", "Grp1")
                                           FormDriver.SetText(f, "txtTemplateName", "采购单")
                                           FormDriver.Click(f, "btnOk")
                                       End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "T0")
                              ClickButton(Root, "btnNew")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(5, CInt(m_Cnn.GetSingleValue("Select FParentID from t_m_form Where FTemplateID='Grp1'")))
    End Sub

    ' A table of the database is registered as a custom table from the Tools menu (twice: the head and
    ' the lines table, on the designer's own connection), its fields entered; 生成对象 then builds the bill's field
    ' and its lines grid from them.
    <Fact>
    Public Sub TheObjectBuilderBuildsFromTablesRegisteredInTheToolsMenu()
        AddBlankTemplate("Reg", "登记单")
        ' Two tables the shipped database holds but has not registered.
        m_Cnn.Execute("Create table Bill_Reg_Base(FBillID int, FRemark nvarchar(50))")
        m_Cnn.Execute("Create table Bill_Reg_Detail(FBillID int, FNumber decimal(18,2))")
        ' Each showing of the table dialog takes the next table name. The custom table command
        ' runs twice, so the head table comes first.
        Dim Tables As New Queue(Of String)({"Bill_Reg_Base", "Bill_Reg_Detail"})
        ' Each showing of the field editor takes the next field in the same order, one field for
        ' each table.
        Dim Fields As New Queue(Of String)({"FRemark", "FNumber"})
        Dim Built As String = Nothing, GridFields As String() = Nothing
        Using d As New FormDriver
            d.Answer = Function(t) If(t.StartsWith("确定生成"), DialogResult.Yes, DialogResult.None)
            d.On("frmDBTableGet", Sub(f, n)
                                      FormDriver.SetText(f, "cmbTable", Tables.Dequeue())
                                      FormDriver.Click(f, "btnOK")
                                  End Sub)
            d.On("frmReportCustomDBInfoEdit", Sub(f, n)
                                                  ' Choose counts from 1, so n 0, 1 and 2 give add
                                                  ' field, save and close.
                                                  FormDriver.Click(f, Choose(n + 1, "btnAdd", "btnSave", "btnClose"))
                                              End Sub)
            d.On("frmCustomDBFieldEdit", Sub(f, n)
                                             Dim Field = Fields.Dequeue()
                                             FormDriver.SetText(f, "txtName", Field)
                                             FormDriver.SetText(f, "txtSQLColumnName", Field)
                                             FormDriver.Click(f, "btnOk")
                                         End Sub)
            d.On("frmBillTemplateObjectBuilder", Sub(f, n)
                                                     Dim Tree = Find(Of TreeView)(f, "TreeView1")
                                                     If n = 0 Then
                                                         FormDriver.Click(f, "btnBuildAllObj")
                                                     ElseIf n = 1 Then
                                                         ' On the second call, the first child of the tree's
                                                         ' second top node is built alone. That build adds no
                                                         ' message to the list.
                                                         Tree.SelectedNode = Tree.Nodes(1).Nodes(0)
                                                         FormDriver.Click(f, "btnBuildObject")
                                                     Else
                                                         FormDriver.Click(f, "btnClose")
                                                     End If
                                                 End Sub)
            InDesigner(d, Sub(Root)
                              ' Runs the Tools command 自定义表 twice, once for each table waiting in
                              ' the queue.
                              For i = 1 To 2
                                  For Each c In Member(Of Object)(MainWin, "C1CommandHolder1").Commands
                                      If CStr(c.Text).StartsWith("自定义表") Then Invoke(c)
                                  Next
                              Next
                              Dim f = OpenTemplate(Root, "Reg")
                              f.UpdateTableName = "Bill_Reg_Base"
                              ' Opens the object builder for this design, on the update table set
                              ' just before.
                              Command(f, "cmdBuilder")
                              Built = String.Join(",", f.Page.Controls.OfType(Of Easy.Win.Input.EasyTextBox)().Select(Function(c) c.DB_FieldName))
                              Dim Grid = f.Page.Controls.OfType(Of EasyGrid)().Single()
                              GridFields = Enumerable.Range(0, Grid.Cols.Count).Select(Function(i) Grid.Cols(i).FieldName).ToArray()
                          End Sub)
            ' The messages in order: one save message per table, then the builder's confirmation
            ' and its done message.
            Assert.Equal({"保存成功！", "保存成功！", "确定生成所有一级对象？", "对象生成完毕！"}, d.Messages)
        End Using
        Assert.Equal("FRemark", Built)
        ' The lines grid holds only FNumber, the field entered for the lines table.
        Assert.Equal({"FNumber"}, GridFields)
    End Sub

    ' 全选 in a reopened bill design (nothing selected) selects every placed control, one of them main.
    <Fact>
    Public Sub SelectAllSelectsEveryControl()
        AddBlankTemplate("Sel", "选择单")
        Dim Selected As Integer
        Using d As New FormDriver
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "Sel")
                              Command(f, "cmdAddTextBox")
                              Command(f, "cmdAddTextBox")
                              Command(MainWin, "cmdSave")
                              f.Close()
                              ' Saved, closed and reopened, so the new designer starts with
                              ' nothing selected.
                              f = OpenTemplate(Root, "Sel")
                              Command(f, "cmdSelectAll")
                              ' A placed control counts as selected when its Tag is a Selector.
                              Selected = f.Page.Controls.Cast(Of Control)().Count(Function(c) TypeOf c.Tag Is Easy.Designer.Selector)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(2, Selected)
    End Sub

    ' 生成对象 on the shipped loss bill's tables (registered in t_m_DBTable) builds each head field as its type
    ' gives it, and the lines grid with them.
    <Fact>
    Public Sub TheObjectBuilderBuildsFromTheShippedBillTables()
        AddBlankTemplate("LossY", "损溢单二")
        Dim Dates As String = Nothing, GridFields As String() = Nothing
        Using d As New FormDriver
            d.Answer = Function(t) If(t.StartsWith("确定生成"), DialogResult.Yes, DialogResult.None)
            ' The first call builds every first-level object, and any later call closes the
            ' builder.
            d.On("frmBillTemplateObjectBuilder", Sub(f, n) FormDriver.Click(f, If(n = 0, "btnBuildAllObj", "btnClose")))
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "LossY")
                              f.UpdateTableName = "Bill_Loss_Base"
                              Command(f, "cmdBuilder")
                              ' The names of the date pickers, sorted, so their order on the page
                              ' does not matter.
                              Dates = String.Join(",", f.Page.Controls.OfType(Of Easy.Win.Input.EasyDatePicker)().Select(Function(c) c.DB_FieldName).OrderBy(Function(x) x))
                              Dim Grid = f.Page.Controls.OfType(Of EasyGrid)().Single()
                              GridFields = Enumerable.Range(0, Grid.Cols.Count).Select(Function(i) Grid.Cols(i).FieldName).ToArray()
                          End Sub)
            Assert.Equal({"确定生成所有一级对象？", "对象生成完毕！"}, d.Messages)
        End Using
        Assert.Equal("FDate", Dates)
        ' Contains, because the lines grid may have more columns than FNumber.
        Assert.Contains("FNumber", GridFields)
    End Sub

    ' 生成全部 on a bill template whose update table is a basic-data class's table (goods) builds the fields the
    ' builder lists from the class's properties (they were looked up among the registered bill tables).
    <Fact>
    Public Sub TheObjectBuilderBuildsFromAClassTable()
        AddBlankTemplate("GoodsT", "商品单")
        Dim Built As String = Nothing
        Using d As New FormDriver
            d.Answer = Function(t) If(t.StartsWith("确定生成"), DialogResult.Yes, DialogResult.None)
            d.On("frmBillTemplateObjectBuilder", Sub(f, n) FormDriver.Click(f, If(n = 0, "btnBuildAllObj", "btnClose")))
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "GoodsT")
                              ' Base_Materiel is the table of a basic-data class, not a bill
                              ' table.
                              f.UpdateTableName = "Base_Materiel"
                              Command(f, "cmdBuilder")
                              ' Each control's DB_FieldName is read late-bound, whatever its type,
                              ' then the names are sorted and joined.
                              Built = String.Join(",", f.Page.Controls.Cast(Of Object)().Select(Function(c) CStr(c.DB_FieldName)).OrderBy(Function(x) x))
                          End Sub)
            Assert.Equal({"确定生成所有一级对象？", "对象生成完毕！"}, d.Messages)
        End Using
        Assert.Equal("FCode,FDisabled,FID,FName,FName_Spell,FParentID", Built)
    End Sub

    ' A second class on the departments' table is saved (the table's code rule row, which it has, was added again).
    <Fact>
    Public Sub ASecondClassOnATableIsSaved()
        NewClass("部门二", "Base_Dept")
        ' Base_Dept already has one class in this database, so two rows show the second one was
        ' stored.
        Assert.Equal(2, CInt(m_Cnn.GetSingleValue("Select count(*) from t_ItemClass Where FSQLTableName='Base_Dept'")))
    End Sub

    ' A class made in the designer is deleted from the root browser (it was stored as a preset class).
    <Fact>
    Public Sub AClassMadeInTheDesignerIsDeleted()
        Using d As New FormDriver
            d.Answer = Function(t) If(t.StartsWith("确定删除"), DialogResult.Yes, DialogResult.None)
            OnNewClass(d, "商品二", "Base_GoodsV2")
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "B0")
                              ClickButton(Root, "btnNew")
                              ' The class is deleted right after it was made, from the list under
                              ' "B0".
                              SelectRow(Root, "FName", "商品二")
                              ClickButton(Root, "btnDelete")
                          End Sub)
            ' The delete question must be the only message, so the delete raised no error.
            Assert.Equal({"确定删除选定的基础资料类别？"}, d.Messages)
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_ItemClass Where FSQLTableName='Base_GoodsV2'")))
    End Sub

    ' A command added in the bill designer's 附加命令 window is saved with the template and runs in the
    ' bill window (class 6 sets the bill's check flag and checker).
    <Fact>
    Public Sub ACommandDesignedOnABillRunsInTheBillWindow()
        AddBlankTemplate("Cmd", "命令单")
        ' Bill 31 is stored in the loss bill table under the new template's type, so the bill
        ' window can open it.
        m_Cnn.Execute("Insert into Bill_Loss_Base(FBillID,FBillNo,FBillType) values(31,'C31','Cmd')")
        Using d As New FormDriver
            d.On("frmCommandDefined", Sub(f, n)
                                          Dim Grid = Find(Of EasyGrid)(f, "Grid")
                                          ' Inserts a row into the empty command grid, so the next
                                          ' lines fill row 0.
                                          Grid.Rows.Insert()
                                          Grid.Item(0, "FCommandName") = "cmdSign"
                                          Grid.Item(0, "FCommandText") = "签字"
                                          Grid.Item(0, "FCommandClass") = 6
                                          ' Three values separated by tabs: 0, then the flag
                                          ' column and the checker column that class 6 writes.
                                          Grid.Item(0, "FCommandDefined") = "0" & vbTab & "FCheck1" & vbTab & "FChecker1"
                                          Grid.Item(0, "FButtonText") = "签字"
                                          FormDriver.Click(f, "btnClose")
                                      End Sub)
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "Cmd")
                              f.UpdateTableName = "Bill_Loss_Base"
                              Command(f, "cmdAddTextBox")
                              With CType(f.Page.Controls(0), Easy.Win.Input.EasyTextBox)
                                  .DB_FieldName = "FBillID"
                                  .DB_DBKey = True
                              End With
                              ' Opens the command window that the handler above fills and closes,
                              ' before the save.
                              Command(f, "cmdCommandMgr")
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Dim MiriBex = WarehouseBills()
        Using d As New FormDriver
            Dim Bill = Browse(MiriBex, "Cmd", 31)
            ' Runs the designed command on the open bill, as its button would.
            MiriBex.DoCommand(Bill, "cmdSign")
            Bill.Dispose()
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select FCheck1 from Bill_Loss_Base Where FBillID=31")))
        ' The checker is stored as the login name of the user the bill library was given.
        Assert.Equal("admin", m_Cnn.GetSingleValue("Select FChecker1 from Bill_Loss_Base Where FBillID=31"))
    End Sub

    ' On the shipped sale bill the storage box becomes a 下拉框 on Base_Storage whose 下拉列 are typed in the
    ' property window's text editor; it saves without a question, and the bill window shows a saved sale's storage by
    ' the name from the list.
    <Fact>
    Public Sub ADropDownMadeInThePropertyWindowListsItsRowsInTheBill()
        m_Cnn.Execute("Insert into Base_Storage(FID,FParentID,FCode,FName,FDisabled) Values(72,0,'72',N'西库',0)")
        ' Sale 41 is stored on storage 72, the row inserted just before.
        m_Cnn.Execute("Insert into Bill_SaleOutput_Base(FBillID,FBillNo,FBillType,FPeriod,FStorageID,FDisabled,FCheck1) values(41,'XS41','SaleOutput','000000',72,0,0)")
        Using d As New FormDriver
            d.On("frmTextEditor", Sub(f, n)
                                      ' Two columns separated by a tab, each a list of Name:Value
                                      ' pairs separated by semicolons: the hidden FID under the
                                      ' field's alias, and FName under the alias FStorageID_FName.
                                      FormDriver.SetText(f, "TextBox1", "Name:FID;Alias:FStorageID;Visible:False;Query:True" & vbTab & "Name:FName;Alias:FStorageID_FName;Query:True")
                                      FormDriver.Click(f, "btnOk")
                                  End Sub)
            InDesigner(d, Sub(Root)
                              Dim f = OpenTemplate(Root, "SaleOutput")
                              ' A click at the text box's origin selects it, so the delete command
                              ' removes that box.
                              Drag(f.Page.Controls.OfType(Of Easy.Win.Input.EasyTextBox)().Single(Function(c) c.DB_FieldName = "FStorageID"), Drawing.Point.Empty, Drawing.Point.Empty)
                              Command(f, "cmdDelObj")
                              Command(f, "cmdAddComboBox")
                              Dim Combo = f.Page.Controls.OfType(Of Easy.Win.Input.EasyComboBox)().Single()
                              Combo.DB_FieldName = "FStorageID" : Combo.DB_SrcTable = "Base_Storage" : Combo.DB_SrcField = "FID" : Combo.TextField = "FName"
                              Combo.DB_AttachFilter = "Select FID,FName from Base_Storage"
                              Command(f, "cmdProperty")
                              Dim g = Application.OpenForms.OfType(Of frmBillProperty)().Single().PropGrid
                              Dim Row = Enumerable.Range(0, g.Rows.Count).First(Function(r) CStr(g(r, "PropName")) = "ColumnInfo")
                              ' The property grid is scrolled to the ColumnInfo row and its value
                              ' cell is made current, so GetCellRect returns a visible rectangle.
                              g.TopRow = Row : g.Row = Row : g.Col = g.Cols("PropValue").Index
                              Dim Cell = g.GetCellRect(g.Row, g.Col)
                              ' A click 3 pixels inside the cell's top right corner. It opens the
                              ' text editor answered by the frmTextEditor handler above.
                              Drag(g, New Drawing.Point(Cell.Right - 3, Cell.Top + 3), New Drawing.Point(Cell.Right - 3, Cell.Top + 3))
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Dim MiriBex = WarehouseBills()
        Using d As New FormDriver
            Dim Bill = Browse(MiriBex, "SaleOutput", 41)
            ' The bill window shows 西库, the name of storage 72 from the combo's list, not the
            ' stored number.
            Assert.Equal("西库", MiriBex.DataWindow(Bill)("FStorageID").Text)
            Bill.Dispose()
            Assert.Empty(d.Messages)
        End Using
    End Sub

End Class
