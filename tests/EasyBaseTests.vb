Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyBase
Imports Easy.Designer
Imports Xunit

' EasyBase (part 003): basic data of the warehouse program. The goods class "04" (Base_Materiel) is given as the
' designer writes a class (t_ItemClass, t_ItemPropDesc, t_DBKey; 002 FrmBasicClassEdit): the five properties every
' new class starts with plus the program's FName_Spell.
Public Class EasyBaseTests
    Implements IClassFixture(Of StockDatabaseFixture)

    ''' <summary>
    ''' The class fixture is shared by every test in this class; it is kept so tests can log in
    ''' again, switch the login user and reach DataDir.
    ''' </summary>
    Private ReadOnly m_Db As StockDatabaseFixture
    ''' <summary>
    ''' A single connection opened in the constructor; it serves as both the main and the account
    ''' connection of Base and carries every direct SQL insert and check in the tests.
    ''' </summary>
    Private ReadOnly Cnn As EasyDBConnection
    ''' <summary>
    ''' The library under test; xUnit builds a new instance of this class for each test, so each
    ''' test gets a fresh EasyBase wired by the constructor.
    ''' </summary>
    Private ReadOnly Base As New Easy.Win.EasyBase.EasyBase

    ''' <summary>
    ''' Runs before each test: logs in as admin, opens the connection, wires Base and the sibling
    ''' libraries to it as user 2, and makes sure goods class 04 exists.
    ''' </summary>
    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        ' The session returned here is not kept; tests that need it (to change LoginUserID or take
        ' its connection) call LoginAsAdmin again.
        Db.LoginAsAdmin()
        Cnn = Db.Connect()
        Base.ConnectionMain = Cnn
        Base.ConnectionAccount = Cnn
        ' User 2 is the id that the user-switching tests restore LoginUserID to in their Finally
        ' blocks.
        Base.UserID = 2
        ' as the warehouse program's Sub Main wires the libraries
        Dim Bills As New Easy.Win.MiriBex.MiriBex With {.ConnectionMain = Cnn, .ConnectionAccount = Cnn, .UserID = 2}
        Dim Where As New Easy.Win.EasyWhere.EasyWhere With {.ConnectionMain = Cnn, .ConnectionAccount = Cnn, .UserID = 2}
        Dim Report As New Easy.Win.EasyReport.EasyReport With {.ConnectionMain = Cnn, .ConnectionAccount = Cnn, .UserID = 2}
        Dim Print As New Easy.Win.EasyPrint.EasyPrint With {.Connection = Cnn, .UserID = 2}
        ' Class 04 is added only when missing, so it is written once and then reused across tests
        ' in the same database; later tests find the count 1 and skip both inserts.
        If CInt(Cnn.GetSingleValue("select count(*) from t_ItemClass where FItemClassID='04'")) = 0 Then
            ' Writes the class row, its code key row and the five starting properties with indexes
            ' 1 to 5.
            AddClass("04", "商品", "Base_Materiel")
            ' Index 6 follows the five starting properties; this is the column the first test's
            ' handler fills from FName.
            AddProp("04", 6, "拼音码", "FName_Spell", "文本", "255", PropType:=2)
        End If
    End Sub

#Region "a class as the designer writes it"
    ''' <summary>
    ''' Writes a class as three kinds of rows: the t_ItemClass row, a t_DBKey row for the table's
    ''' FCode and five t_ItemPropDesc rows. CheckActive lands in FCheckActive; the other class
    ''' settings are fixed in the insert, and tests needing a different setting update the row
    ''' afterwards.
    ''' </summary>
    Private Sub AddClass(ByVal ID As String, ByVal Name As String, ByVal Table As String, Optional ByVal CheckActive As Boolean = False)
        ' One parameter collection serves both inserts; the t_DBKey insert reads only @Table from
        ' it.
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ID, SqlDbType.NVarChar)
        p.Add("@Name", Name, SqlDbType.NVarChar)
        p.Add("@Table", Table, SqlDbType.NVarChar)
        p.Add("@Check", CheckActive, SqlDbType.Bit)
        ' Fixed values worth knowing: FProtect 0 (no rights checked until a test sets it),
        ' FDataStyle 0, FUseFreeEditForm 0, group table t_ItemGroup and FNodeKeyLength 2. The
        ' categories test expects a top node key two characters long, matching that 2.
        Cnn.Execute("Insert into t_ItemClass(FItemClassID,FParentID,FIndex,FName,FComment,FSQLTableName,FVisible,FProtect,FType,FUpdateType,FCodeType," &
            "FDataStyle,FUseFreeEditForm,FRetrieveAtOpen,FAllowGroup,FGroupTableName,FDataMustAtLeaf,FRecordViewProtect,FFixedAttachFilter,FNodeKeyLength," &
            "FGroupLevels,FGroupCodeRule,FGroupNodeFormat,FGroupAloneProtect,FCheckActive,FEditableAfterCheck,FDelableAfterCheck,FCodeFormat,FModiDate) " &
            "Values(@ID,0,1,@Name,'',@Table,1,0,0,0,0,0,0,1,1,'t_ItemGroup',0,0,'',2,0,'','',0,@Check,0,0,'',getdate())", p)
        ' FMaxKey starts at 0 for the class table's FCode; tests that save the first item of a
        ' fresh class expect the code "00001".
        Cnn.Execute("Insert into t_DBKey(FTableName,FFieldName,FFieldType,FFormat,FMaxKey) Values(@Table,'FCode',1,'',0)", p)
        ' FID is hidden, unique and required; AddProp writes Visible to both FVisible and
        ' FEditable, so it is also not editable.
        AddProp(ID, 1, "内码", "FID", "整数", "", Visible:=False, Unique:=True, MustInput:=True)
        ' The parent group is looked up in t_ItemGroup by FID, shown by FName and filtered by
        ' FCode; Copy carries it into a copied item.
        AddProp(ID, 2, "上级组", "FParentID", "整数", "", SrcTable:="t_ItemGroup", SrcField:="FID", DisplayField:="FName", FilterField:="FCode", Copy:=True)
        ' Unique and required, with the default value "自动"; tests that leave the code untouched
        ' expect the next code from t_DBKey.
        AddProp(ID, 3, "代码", "FCode", "文本", "50", Unique:=True, MustInput:=True, DefaultValue:="自动")
        ' Unique names are what make the second auxiliary and class 47 tests meaningful: class 47
        ' turns this flag off and the parent's on.
        AddProp(ID, 4, "名称", "FName", "文本", "255", Unique:=True, MustInput:=True, Copy:=True)
        ' Hidden (so also not editable) with default "0", so new items start enabled.
        AddProp(ID, 5, "禁用", "FDisabled", "逻辑", "", Visible:=False, DefaultValue:="0")
    End Sub

    Private Sub AddProp(ByVal ID As String, ByVal Index As Integer, ByVal Name As String, ByVal Column As String, ByVal DataType As String, ByVal Size As String,
                        Optional ByVal PropType As Integer = 0, Optional ByVal Visible As Boolean = True, Optional ByVal Unique As Boolean = False,
                        Optional ByVal MustInput As Boolean = False, Optional ByVal Copy As Boolean = False, Optional ByVal DefaultValue As String = "",
                        Optional ByVal SrcTable As String = "", Optional ByVal SrcField As String = "", Optional ByVal DisplayField As String = "",
                        Optional ByVal FilterField As String = "", Optional ByVal Page As String = "1.基本资料")
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ID, SqlDbType.NVarChar)
        p.Add("@Index", Index, SqlDbType.Int)
        p.Add("@Name", Name, SqlDbType.NVarChar)
        p.Add("@Column", Column, SqlDbType.NVarChar)
        p.Add("@Type", DataType, SqlDbType.NVarChar)
        p.Add("@Size", Size, SqlDbType.NVarChar)
        p.Add("@Default", DefaultValue, SqlDbType.NVarChar)
        p.Add("@SrcTable", SrcTable, SqlDbType.NVarChar)
        p.Add("@SrcField", SrcField, SqlDbType.NVarChar)
        p.Add("@Display", DisplayField, SqlDbType.NVarChar)
        p.Add("@Filter", FilterField, SqlDbType.NVarChar)
        p.Add("@Page", Page, SqlDbType.NVarChar)
        p.Add("@PropType", PropType, SqlDbType.Int)
        p.Add("@Visible", Visible, SqlDbType.Bit)
        p.Add("@Unique", Unique, SqlDbType.Bit)
        p.Add("@Must", MustInput, SqlDbType.Bit)
        p.Add("@Copy", Copy, SqlDbType.Bit)
        ' Columns not taken from the parameters are written as empty strings or constants: FFilter
        ' 1, FAllowBatchModi 1, FProtect 0 and empty user lists, so no property-level rights
        ' apply.
        Cnn.Execute("Insert into t_ItemPropDesc(FItemClassID,FIndex,FName,FComment,FSQLColumnName,FDataType,FSize,FDefault,FDefaultValue,FEditMask,FFormat," &
            "FSrcTable,FSrcField,FSrcFilter,FDisplayField,FFilterField,FPageName,FPropType,FFilter,FVisible,FVisibleExpress,FEditable,FEditableExpress," &
            "FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FExpress,FValidExpress,FValidMessage,FDynFixedAttachFilter,FDynTempAttachFilter,FProtect," &
            "FRelDataProtectMap,FEditorType,FAutoPostBack,FImageStoreType,FImageServerStorePath,FColumnInfo,FViewableUsers,FEditableUsers) " &
            "Values(@ID,@Index,@Name,'',@Column,@Type,@Size,'',@Default,'','',@SrcTable,@SrcField,'',@Display,@Filter,@Page,@PropType,1,@Visible,'',@Visible,''," &
            "1,@Copy,@Unique,1-@Must,@Must,'','','','','',0,0,0,0,0,'','','','')", p)
    End Sub

    ' A goods item as the editor writes it (t_Item and the class table share FID).
    Private Function AddGoods(ByVal Code As String, ByVal Name As String, Optional ByVal ParentID As Integer = 0) As Integer
        ' The new FID is one past the largest in t_Item, or 1 when t_Item is empty; the same FID
        ' keys the row in t_Item and in Base_Materiel.
        Dim ID = CInt(Cnn.GetSingleValue("select isnull(max(FID),0)+1 from t_Item"))
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ID, SqlDbType.Int)
        p.Add("@Parent", ParentID, SqlDbType.Int)
        p.Add("@Code", Code, SqlDbType.NVarChar)
        p.Add("@Name", Name, SqlDbType.NVarChar)
        ' FFullName repeats the name and FDetail is 1; FItemClassID is always '04', so this helper
        ' only makes goods.
        Cnn.Execute("Insert into t_Item(FItemClassID,FParentID,FID,FCode,FName,FFullName,FDetail,FDisabled) Values('04',@Parent,@ID,@Code,@Name,@Name,1,0)", p)
        ' FName_Spell is written empty, so the spell code is only ever filled by the editor path
        ' in the first test.
        Cnn.Execute("Insert into Base_Materiel(FID,FCode,FParentID,FName,FDisabled,FName_Spell) Values(@ID,@Code,@Parent,@Name,0,'')", p)
        Return ID
    End Function

    ''' <summary>
    ''' Column and ID are spliced into the SQL text, so Column must be a real column name of
    ''' Base_Materiel; the value comes back as GetSingleValue returns it and callers convert it.
    ''' </summary>
    Private Function Goods(ByVal ID As Integer, ByVal Column As String) As Object
        Return Cnn.GetSingleValue("select " & Column & " from Base_Materiel where FID=" & ID)
    End Function
#End Region

#Region "driving the forms"
    ' Clicks the toolbar or menu item of a command, as the user does.
    Private Shared Sub Press(ByVal f As Form, ByVal CommandName As String)
        ' First throws when no item of the form has that name, which fails the test. BeginInvoke
        ' queues the click to the form's message loop, so it runs after the current FormDriver
        ' callback has returned rather than inside it.
        Dim it = Items(f).First(Function(x) x.Name = CommandName)
        f.BeginInvoke(New MethodInvoker(Sub() it.PerformClick()))
    End Sub

    ''' <summary>
    ''' Flattens a tool strip item collection depth-first, each item before its drop-down children;
    ''' a menu File holding Save yields File and then Save.
    ''' </summary>
    Private Shared Function Items(ByVal c As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        Dim l As New List(Of ToolStripItem)
        For Each it As ToolStripItem In c
            l.Add(it)
            If TypeOf it Is ToolStripDropDownItem Then l.AddRange(Items(CType(it, ToolStripDropDownItem).DropDownItems))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Walks the whole control tree and collects the items of every ToolStrip in it, so Press
    ''' reaches both toolbar buttons and menu entries.
    ''' </summary>
    Private Shared Function Items(ByVal c As Control) As IEnumerable(Of ToolStripItem)
        Dim l As New List(Of ToolStripItem)
        If TypeOf c Is ToolStrip Then
            l.AddRange(Items(CType(c, ToolStrip).Items))
        End If
        For Each ch As Control In c.Controls
            l.AddRange(Items(ch))
        Next
        Return l
    End Function

    Private Shared Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        ' Searches all nested controls; indexing (0) throws when nothing has that name, and CType
        ' throws when the first match is not of type T.
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ' Makes the grid row of an item the current one, as a click on its name does.
    Private Shared Sub Choose(ByVal g As EasyGrid, ByVal ID As Integer)
        ' Looks the item up by its FID value as text; the assertion requires a non-negative row
        ' index before selecting.
        Dim r = g.FindRow(CStr(ID), 0, "FID", False, True, True)
        Assert.True(r >= 0, "no row for " & ID)
        ' The FlexGrid's row is the data row plus its fixed rows, and its column is one past
        ' FName's position in Cols (SetProp uses the same offset); for example, data row 2 with
        ' one fixed row selects grid row 3.
        g.FlexGrid.Select(r + g.FlexGrid.Rows.Fixed, g.Cols.IndexOf("FName", False) + 1)
        ' In ListBox mode the row's own Selected flag carries the selection, so it is set in
        ' addition to the cell selection.
        If g.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox Then g.Rows(r).Selected = True
        ' Confirms that the wrapper's current row followed the FlexGrid selection, which is what
        ' commands such as cmdDelete act on.
        Assert.Equal(r, g.Row)
    End Sub

    Private Shared Sub CloseForm(ByVal f As Form)
        ' Queued with BeginInvoke like Press, so the form closes from its message loop after the
        ' callback returns.
        f.BeginInvoke(New MethodInvoker(Sub() f.Close()))
    End Sub

    ' The property grid row of a field in the grid editor (BasicItemEditorForm), on its first page.
    Private Shared Function PropGrid(ByVal f As Form) As EasyGrid
        ' PropPage is reached late-bound through Object; the first tab page's Tag is expected to
        ' hold the EasyGrid and is converted on return.
        Dim pp As Object = f.Controls.Find("PropPage", True)(0)
        Return pp.TabPages(0).Tag
    End Function

    ' Types a value into the property grid's Value cell of a field, as the user does.
    Private Shared Sub SetProp(ByVal f As Form, ByVal Column As String, ByVal Value As String)
        ' Finds the row whose SQLColumnName is Column and edits its Value cell, applying the
        ' fixed-row and +1 column offsets as Choose does.
        Dim g = PropGrid(f)
        Dim fg = g.FlexGrid
        ' StartEditing returns False for a cell that cannot be edited; the message names the
        ' column, so a hidden or read-only field fails here.
        Assert.True(fg.StartEditing(g.FindRow(Column, 0, "SQLColumnName", False, True, True) + fg.Rows.Fixed, g.Cols.IndexOf("Value", True) + 1), "not editable: " & Column)
        ' The text goes through the grid's editor, and FinishEditing commits it the way a typed
        ' value is committed; the first test depends on this path raising BasicItemPropChanged.
        fg.Editor.Text = Value
        fg.FinishEditing()
    End Sub
#End Region

#Region "the designer (part 002), for what it makes"
    ' The designer started as its users start it (DesignerTestBase), for classes and print formats made on its screens.
    Private Class Designer
        Inherits DesignerTestBase

        Public Sub New(ByVal Db As StockDatabaseFixture)
            ' Hands the fixture to DesignerTestBase, which starts the designer against the same
            ' database.
            MyBase.New(Db)
        End Sub

        ' Runs Job on the root browser after selecting the tree node tagged Tag and pressing its 新建.
        Public Sub NewOn(ByVal d As FormDriver, ByVal Tag As String, Optional ByVal Job As Action(Of frmRoot) = Nothing)
            ' The order matters: the tree node must be selected before btnNew so the new object is
            ' made under it, and Job runs last on the root browser, where it can reach the windows
            ' that btnNew opened.
            InDesigner(d, Sub(Root)
                              SelectNode(Root, Tag)
                              ClickButton(Root, "btnNew")
                              If Job IsNot Nothing Then Job(Root)
                          End Sub)
        End Sub

        ' Saves a designer window with its 保存, as the user does; a saved window is no longer edited.
        Public Shared Sub Save(ByVal f As Form)
            Command(f, "cmdSave")
            ' Edited is read late-bound, so any designer window type exposing that member can be
            ' passed.
            Assert.False(CBool(CObj(f).Edited))
        End Sub
    End Class
#End Region

    ' A new goods item typed into the editor is saved with the next code, its spell code filled by the
    ' warehouse program's BasicItemPropChanged handler, and kept in t_Item as well.
    <Fact>
    Public Sub NewGoodsItemIsSavedWithNextCodeAndSpellCode()
        ' Stands in for the warehouse program's handler: only a change of FName in class 04 sets
        ' FName_Spell, which it takes from EasyFC.GetChineseSpell of the new value.
        Dim handler = Sub(s As Object, e As EventHandler.BasicItemPropChangedEventArgs)
                          If e.ItemClassID = "04" AndAlso e.FieldName = "FName" Then e.DataEditor.ItemValue("FName_Spell") = EasyFC.GetChineseSpell(e.NewValue)
                      End Sub
        AddHandler Base.EventHandler.BasicItemPropChanged, handler
        ' The thread culture is saved and switched to zh-CN for this test only, and the Finally
        ' block restores it so later tests run under the original culture.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("zh-CN")
        Try
            Using d As New FormDriver
                ' n counts the calls for this form name: the first call types a name and saves,
                ' and any later call closes the editor.
                d.On("BasicItemEditorForm", Sub(f, n)
                                                If n = 0 Then
                                                    SetProp(f, "FName", "螺丝刀")
                                                    Press(f, "cmdSave")
                                                Else
                                                    CloseForm(f)
                                                End If
                                            End Sub)
                ' BasicItemAdd returns the new item's FID, or 0 when nothing is saved; the
                ' messages the driver caught are shown if it fails.
                Dim ID = Base.BasicItemAdd("04", 0)
                Assert.True(ID > 0, String.Join("|", d.Messages))
                Dim r = Cnn.GetSingleRow("select FCode,FName,FName_Spell from Base_Materiel where FID=" & ID)
                ' The class's FCode key starts at 0 in t_DBKey, and the first item is expected to
                ' get "00001".
                Assert.Equal("00001", CStr(r("FCode")))
                Assert.Equal("螺丝刀", CStr(r("FName")))
                ' The test expects "LSD" in the spell code, showing the handler's value reached
                ' the saved row.
                Assert.Equal("LSD", CStr(r("FName_Spell")))
                Assert.Equal("04", CStr(Cnn.GetSingleValue("select FItemClassID from t_Item where FID=" & ID)))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
            ' The handler is removed in Finally, so a failed assertion still leaves the event
            ' clean.
            RemoveHandler Base.EventHandler.BasicItemPropChanged, handler
        End Try
    End Sub

    ' The management centre lists the classes under "基础资料"; choosing the goods class lists its items, and
    ' disabling the chosen item (with the user's yes) disables it in both tables.
    <Fact>
    Public Sub ManagementCentreListsTheGoodsOfTheChosenClassAndDisablesOne()
        ' The goods item is written straight into both tables, so the list has at least one known
        ' row to find by its FID.
        Dim ID = AddGoods("B0101", "扳手")
        Dim listed As New List(Of String)
        Using d As New FormDriver
            ' Every question is answered Yes, which confirms the disabling.
            d.Answer = Function(t)
                           Return DialogResult.Yes
                       End Function
            ' If the about box comes up while the program shows its screens, it is closed so it
            ' does not block the test.
            d.On("FrmAbout", Sub(f, n) CloseForm(f))
            d.On("BaseManagerForm", Sub(f, n)
                                        If n = 0 Then
                                            ' Expands the first root node and selects its child
                                            ' whose text is "商品"; the grid is read right after, so
                                            ' the test expects this selection to load the class's
                                            ' items.
                                            Dim tv = Find(Of TreeView)(f, "TreeView1")
                                            tv.Nodes(0).Expand()
                                            tv.SelectedNode = tv.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(x) x.Text = "商品")
                                            Dim g = Find(Of EasyGrid)(f, "Grid")
                                            ' Every listed name is kept for the check after the
                                            ' form closes, since the grid is gone by then.
                                            For r As Integer = 0 To g.Rows.Count - 1
                                                listed.Add(CStr(g.Item(r, "FName")))
                                            Next
                                            Choose(g, ID)
                                            ' Disable acts on the current row Choose just set; any
                                            ' later call of this form's handler closes it.
                                            Press(f, "cmdDisable")
                                        Else
                                            CloseForm(f)
                                        End If
                                    End Sub)
            ' The modal Show returns only after the callback closes the form, so the asserts below
            ' see the finished work.
            Base.Show(FormShowConstants.vbModal)
            Assert.Contains("扳手", listed)
            ' The disabled flag is checked in both Base_Materiel and t_Item, since an item lives
            ' in both.
            Assert.True(CBool(Goods(ID, "FDisabled")), String.Join("|", d.Messages))
            Assert.True(CBool(Cnn.GetSingleValue("select FDisabled from t_Item where FID=" & ID)))
        End Using
    End Sub

    ' The list of the goods class shows its items; deleting the chosen one removes it from both tables.
    <Fact>
    Public Sub GoodsListDeletesTheChosenItem()
        Dim ID = AddGoods("B0201", "钳子")
        Dim shown As Integer
        Using d As New FormDriver
            ' Every confirmation, including the delete prompt, is answered Yes.
            d.Answer = Function(t) DialogResult.Yes
            ' The steps are keyed by n: first a refresh, then, on the next call, count the rows,
            ' choose the item and delete it; any later call closes the list.
            d.On("BasicItemManagerForm", Sub(f, n)
                                             If n = 0 Then
                                                 Press(f, "cmdRefresh")
                                             ElseIf n = 1 Then
                                                 Dim g = Find(Of EasyGrid)(f, "Grid")
                                                 shown = g.Rows.Count
                                                 Choose(g, ID)
                                                 Press(f, "cmdDelete")
                                             Else
                                                 CloseForm(f)
                                             End If
                                         End Sub)
            ' The manager is opened by table name rather than by class ID; the modal call returns
            ' once the list closes.
            Base.BaseManager("Base_Materiel", FormModal:=FormShowConstants.vbModal)
            Assert.True(shown > 0)
            ' A deleted item must be gone from both tables, not only disabled.
            Assert.Equal(0, CInt(Cnn.GetSingleValue("select count(*) from Base_Materiel where FID=" & ID)))
            Assert.Equal(0, CInt(Cnn.GetSingleValue("select count(*) from t_Item where FID=" & ID)))
        End Using
    End Sub

    ' An auxiliary item typed into its editor is kept under its type with the next code; the same name twice is
    ' refused.
    <Fact>
    Public Sub AuxiliaryItemIsAddedUnderItsTypeOnce()
        Dim p As New EasyDBConnection.ParameterCollection
        ' Adds the type 'Unit' with FNumFormat '###'; its format has three places and the first
        ' code expected is "001".
        Cnn.Execute("Insert into t_SubMesType(FParentID,FTypeID,FIndex,FName,FNumFormat,FVisible,FProtect,FInput,FComment,FModifier,FViewableUsers,FAddableUsers,FEditableUsers,FLogicDelableUsers,FDelableUsers) " &
                    "Values(0,'Unit',1,N'计量单位','###',1,0,1,'','','','','','','')")
        Using d As New FormDriver
            d.On("FrmAssistantItemEdit", Sub(f, n)
                                             If n = 0 Then
                                                 ' The first call types the name and confirms; any
                                                 ' later call closes the editor, so the second add
                                                 ' also gets one try.
                                                 FormDriver.SetText(f, "txtName", "个")
                                                 FormDriver.Click(f, "tlbOk")
                                             Else
                                                 CloseForm(f)
                                             End If
                                         End Sub)
            ' AssistantItemAdd returns the new ID, or 0 when nothing is saved.
            Dim ID = Base.AssistantItemAdd("Unit")
            Assert.True(ID > 0)
            Assert.Equal("001", CStr(Cnn.GetSingleValue("select FCode from t_SubMessage where FTypeID='Unit' and FName=N'个'")))
            ' The same name typed again is expected to be refused with 0 and a message containing
            ' "已存在".
            Assert.Equal(0, Base.AssistantItemAdd("Unit"))
            Assert.Contains(d.Messages, Function(m) m.Contains("已存在"))
            ' Exactly one unit row remains, proving the refused second add wrote nothing.
            Assert.Equal(1, CInt(Cnn.GetSingleValue("select count(*) from t_SubMessage where FTypeID='Unit'")))
        End Using
    End Sub

    ' A category gets the next node key of its level and a sub-category its parent's key plus its own; a
    ' category that holds goods is not deleted.
    <Fact>
    Public Sub CategoriesGetNodeKeysUnderTheirParentAndACategoryInUseStays()
        ' The callback reads Name when it runs, so changing Name between the two BasicNodeAdd
        ' calls gives the two nodes different names.
        Dim Name As String = "五金"
        Using d As New FormDriver
            d.On("FrmBasicClassNodeEdit", Sub(f, n)
                                              If n = 0 Then
                                                  FormDriver.SetText(f, "txtName", Name)
                                                  FormDriver.Click(f, "btnOk")
                                              Else
                                                  CloseForm(f)
                                              End If
                                          End Sub)
            ' A parent ID of 0 makes a top-level category, and the returned FID is used as the
            ' parent of the next one.
            Dim Top = Base.BasicNodeAdd("04", 0)
            Name = "手动工具"
            Dim Child = Base.BasicNodeAdd("04", Top)
            Assert.True(Top > 0 AndAlso Child > 0, String.Join("|", d.Messages))
            Dim TopKey = CStr(Cnn.GetSingleValue("select FNodeKey from t_ItemGroup where FID=" & Top))
            Dim ChildKey = CStr(Cnn.GetSingleValue("select FNodeKey from t_ItemGroup where FID=" & Child))
            ' Two characters match the FNodeKeyLength of 2 written by AddClass; a sub-category's
            ' key is its parent's key with "01" appended, for example "01" then "0101".
            Assert.Equal(2, TopKey.Length)
            Assert.Equal(TopKey & "01", ChildKey)
            ' The full name joins the parent's and the child's names with a backslash.
            Assert.Equal("五金\手动工具", CStr(Cnn.GetSingleValue("select FFullName from t_ItemGroup where FID=" & Child)))

            ' Putting a goods item under the child category is what must block its deletion.
            AddGoods("B0501", "锤子", Child)
            ' BasicNodeDelete returns False and the group row stays.
            Assert.False(Base.BasicNodeDelete("04", Child))
            Assert.Equal(1, CInt(Cnn.GetSingleValue("select count(*) from t_ItemGroup where FID=" & Child)))
        End Using
    End Sub

    ' Managing the categories with multi-select shows their list only (the category tree followed it and overrode
    ' its result).
    <Fact>
    Public Sub ManagingCategoriesWithMultiSelectShowsTheirListOnly()
        Dim Shown As New List(Of String)
        Using d As New FormDriver
            ' The same callback is registered for both candidate forms: it records the type that
            ' actually opened and closes it.
            For Each Name In {"frmNodeDataListSel", "FrmBasicNodeManager"}
                d.On(Name, Sub(f, n)
                               Shown.Add(f.GetType().Name)
                               CloseForm(f)
                           End Sub)
            Next
            ' The True argument asks for multi-select management.
            Base.NodeKeyManager("Base_Materiel", True)
        End Using
        ' Distinct keeps a form shown more than once from counting twice; only the list form may
        ' appear.
        Assert.Equal({"frmNodeDataListSel"}, Shown.Distinct())
    End Sub

    ' Another screen picks goods from the class's list: the chosen row comes back.
    <Fact>
    Public Sub PickingGoodsReturnsTheChosenRow()
        Dim ID = AddGoods("B0601", "卷尺")
        Using d As New FormDriver
            ' First call refreshes, second chooses the item and presses select, any later call
            ' closes the list.
            d.On("BasicItemManagerForm", Sub(f, n)
                                             If n = 0 Then
                                                 Press(f, "cmdRefresh")
                                             ElseIf n = 1 Then
                                                 Choose(Find(Of EasyGrid)(f, "Grid"), ID)
                                                 Press(f, "cmdSelect")
                                             Else
                                                 CloseForm(f)
                                             End If
                                         End Sub)
            ' BaseSelect returns the chosen rows as a DataTable; with one row chosen it must hold
            ' exactly that row.
            Dim dt = Base.BaseSelect("Base_Materiel")
            Assert.NotNull(dt)
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal("卷尺", CStr(dt.Rows(0)("FName")))
        End Using
    End Sub

    ' A command the designer gave the goods list (class 13, run a program with its arguments) runs the program
    ' from the list's toolbar.
    <Fact>
    Public Sub ADesignedCommandOfTheGoodsListRunsItsProgram()
        ' A unique temp path per run, named with a GUID in "N" format (32 digits, no hyphens), so
        ' no file left by another run can pass the check.
        Dim Done = IO.Path.Combine(IO.Path.GetTempPath(), "easybase-b08-" & Guid.NewGuid().ToString("N"))
        Dim p As New EasyDBConnection.ParameterCollection
        ' FCommandDefined holds the program and its arguments separated by a tab; the shell writes
        ' "ok" into the file, whose existence proves the command ran.
        p.Add("@Defined", "/bin/sh" & vbTab & "-c ""echo ok > " & Done & """", SqlDbType.NVarChar)
        ' Command class 13 with the name cmdLabel; Press finds the toolbar item by that name.
        Cnn.Execute("Insert into t_ItemCommand(FItemClassID,FForm,FIndex,FCommandName,FCommandText,FCommandClass,FCommandDefined,FShortCut,FUsed,FInMenuBar,FMenuText,FMenuIndex,FMenuDelimiter," &
            "FButtonText,FButtonIndex,FButtonIndexName,FButtonDelimiter,FToolTipText,FContextMenuText,FContextMenuIndex,FContextMenuIndexName,FContextMenuDelimiter,FEnabledExpress,FDisabledPrompt," &
            "FVisibleExpress,FBatchProcessable,FProtect,FDoableUsers,FFunctionID) Values('04',0,1,'cmdLabel',N'标签',13,@Defined,0,1,0,'',0,0,N'标签',0,'',0,'','',0,'',0,'','','',0,0,'','')", p)
        Using d As New FormDriver
            d.On("BasicItemManagerForm", Sub(f, n)
                                             ' The single-line If holds both branches: the first
                                             ' call presses the designed command, later calls
                                             ' close the list.
                                             If n = 0 Then Press(f, "cmdLabel") Else CloseForm(f)
                                         End Sub)
            Base.BaseManager("Base_Materiel", FormModal:=FormShowConstants.vbModal)
            Dim Waited = 0
            ' The program runs in its own process, so the file is polled up to 50 times at 100 ms,
            ' about five seconds, before the test fails.
            Do While Not IO.File.Exists(Done) AndAlso Waited < 50
                Threading.Thread.Sleep(100) : Waited += 1
            Loop
            Assert.True(IO.File.Exists(Done), String.Join("|", d.Messages))
            ' The marker file is removed so the temp folder does not collect one per run.
            IO.File.Delete(Done)
        End Using
    End Sub

    ' Codes are unique within the class: an item given a code in use is not saved, a free code is kept as typed.
    <Fact>
    Public Sub ACodeInUseIsRefusedAndAFreeOneKept()
        ' U001 is put in use first, so the first typed code is refused.
        AddGoods("U001", "螺母")
        ' Captured by the callback, so the second BasicItemAdd types the new value set later.
        Dim Code As String = "U001"
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n = 0 Then
                                                SetProp(f, "FCode", Code)
                                                SetProp(f, "FName", "垫圈" & Code)
                                                Press(f, "cmdSave")
                                            Else
                                                CloseForm(f)
                                            End If
                                        End Sub)
            ' Any question raised during the refusal is answered No.
            d.Answer = Function(t) DialogResult.No
            ' The refused save is expected to return 0 and leave a message containing "已使用".
            Assert.Equal(0, Base.BasicItemAdd("04", 0))
            Assert.Contains(d.Messages, Function(m) m.Contains("已使用"))
            Code = "U002"
            Dim ID = Base.BasicItemAdd("04", 0)
            ' A free code is kept exactly as typed rather than replaced by the next automatic
            ' code.
            Assert.Equal("U002", CStr(Goods(ID, "FCode")))
        End Using
    End Sub

    ' An item entered before its class got approval (its FCheck still null) opens for editing and is saved
    ' (the null approval state could not be read, so the item did not open).
    <Fact>
    Public Sub AnItemEnteredBeforeApprovalWasTurnedOnIsEdited()
        ' Class 46 and its table are created once per database, with approval turned on for the
        ' class.
        If CInt(Cnn.GetSingleValue("select count(*) from t_ItemClass where FItemClassID='46'")) = 0 Then
            Cnn.Execute("Create table Base_Tool46(FID int not null primary key,FParentID int,FCode nvarchar(50),FName nvarchar(255),FDisabled bit default 0,FCheck int)")
            ' CheckActive True writes FCheckActive 1, and the FCheck property is added after the
            ' five starting ones.
            AddClass("46", "工具46", "Base_Tool46", CheckActive:=True)
            AddProp("46", 6, "审核", "FCheck", "逻辑", "", Visible:=False, DefaultValue:="0")
        End If
        Dim ID = CInt(Cnn.GetSingleValue("select isnull(max(FID),0)+1 from t_Item"))
        Cnn.Execute("Insert into t_Item(FItemClassID,FParentID,FID,FCode,FName,FFullName,FDetail,FDisabled) Values('46',0," & ID & ",'T4601',N'锯',N'锯',1,0)")
        ' FCheck is left out of the insert, so the item's approval state is null, which is the
        ' case under test.
        Cnn.Execute("Insert into Base_Tool46(FID,FParentID,FCode,FName,FDisabled) Values(" & ID & ",0,'T4601',N'锯',0)")
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n = 0 Then
                                                SetProp(f, "FName", "钢锯")
                                                Press(f, "cmdSave")
                                            Else
                                                CloseForm(f)
                                            End If
                                        End Sub)
            ' BasicItemEdit returns True once the edited item is saved; the new name is read back
            ' after the driver is disposed.
            Assert.True(Base.BasicItemEdit("46", ID), String.Join("|", d.Messages))
        End Using
        Assert.Equal("钢锯", CStr(Cnn.GetSingleValue("select FName from Base_Tool46 where FID=" & ID)))
    End Sub

    ' A field taken from a source table and marked unique keeps a second item with its value from being saved
    ' (such fields were left out of the check): a class whose items each need a group of their own.
    <Fact>
    Public Sub ASecondItemInTheGroupOfAClassWithAUniqueGroupIsRefused()
        If CInt(Cnn.GetSingleValue("select count(*) from t_ItemClass where FItemClassID='47'")) = 0 Then
            ' Class 47 gets its own table so that flipping its unique flags leaves the goods class
            ' alone.
            Cnn.Execute("Create table Base_Place47(FID int not null primary key,FParentID int,FCode nvarchar(50),FName nvarchar(255),FDisabled bit default 0)")
            AddClass("47", "库位47", "Base_Place47")
            ' 1-FUnique flips the flags written by AddClass: FParentID goes from 0 to 1 and FName
            ' from 1 to 0, so items may share names but not a group. It runs only when the class
            ' is created, so the flip happens once.
            Cnn.Execute("Update t_ItemPropDesc set FUnique=1-FUnique where FItemClassID='47' and FSQLColumnName in ('FParentID','FName')")
        End If
        Dim Name As String = "库位甲"
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n = 0 Then
                                                SetProp(f, "FName", Name)
                                                Press(f, "cmdSave")
                                            Else
                                                CloseForm(f)
                                            End If
                                        End Sub)
            ' Questions are answered No so the refusal ends without a retry.
            d.Answer = Function(t) DialogResult.No
            ' The first item under group 0 is saved.
            Assert.True(Base.BasicItemAdd("47", 0) > 0, String.Join("|", d.Messages))
            Name = "库位乙"
            ' The second item has a different name but the same parent 0, so the unique parent is
            ' expected to refuse it with a message containing "存在数据相同的记录".
            Assert.Equal(0, Base.BasicItemAdd("47", 0))
            Assert.Contains(d.Messages, Function(m) m.Contains("存在数据相同的记录"))
        End Using
        ' Exactly one row remains in the class table.
        Assert.Equal(1, CInt(Cnn.GetSingleValue("select count(*) from Base_Place47")))
    End Sub

    ' Logical delete disables an item in both tables and undelete brings it back; a physical delete removes it.
    <Fact>
    Public Sub LogicalDeleteDisablesAndUndeleteRestores()
        Dim ID = AddGoods("L001", "锉刀")
        ' With the third argument True the row stays and is disabled; the flag must be set in both
        ' tables.
        Assert.True(Base.BasicItemDelete("04", ID, True, False))
        Assert.True(CBool(Goods(ID, "FDisabled")))
        Assert.True(CBool(Cnn.GetSingleValue("select FDisabled from t_Item where FID=" & ID)))
        ' Undelete clears the flag in both tables again.
        Assert.True(Base.BasicItemUnDelete("04", ID))
        Assert.False(CBool(Goods(ID, "FDisabled")))
        Assert.False(CBool(Cnn.GetSingleValue("select FDisabled from t_Item where FID=" & ID)))
        ' With the third argument False the row is removed from the class table.
        Assert.True(Base.BasicItemDelete("04", ID, False, False))
        Assert.Equal(0, CInt(Cnn.GetSingleValue("select count(*) from Base_Materiel where FID=" & ID)))
    End Sub

    ' A user without the right to change the goods class gets no editor for an item: he is told so (the right was
    ' never checked).
    <Fact>
    Public Sub AnItemIsNotOpenedForEditingWithoutTheRightToChangeIt()
        Dim ID = AddGoods("R001", "角尺")
        ' User 21 exists only as a login for this test; it is given no rights of its own.
        Cnn.Execute("Insert into t_User(FID,FUserName,FPwd,FEmpID,FComment,FDisabled) Values(21,'clerk','',0,'',0)")
        ' FProtect 1 turns on rights for class 04, and an empty FEditableUsers leaves nobody named
        ' as an editor.
        Cnn.Execute("Update t_ItemClass set FProtect=1,FEditableUsers='' where FItemClassID='04'")
        ' The session returned by LoginAsAdmin is the one whose LoginUserID the library consults;
        ' switching it makes the next calls run as user 21.
        Dim eu = m_Db.LoginAsAdmin()
        Dim Opened = False
        Try
            eu.LoginUserID = 21
            Using d As New FormDriver
                d.On("BasicItemEditorForm", Sub(f, n)
                                                ' Any appearance of the editor marks the test as
                                                ' failed through Opened.
                                                Opened = True
                                                CloseForm(f)
                                            End Sub)
                ' BasicItemEdit returns False without opening the editor, and the exact no-right
                ' message is expected among the caught messages.
                Assert.False(Base.BasicItemEdit("04", ID))
                Assert.False(Opened)
                Assert.Contains("对不起，您没有此操作的权限！", d.Messages)
            End Using
        Finally
            ' The user and the class protection are restored in Finally, so later tests edit class
            ' 04 as admin again.
            eu.LoginUserID = 2
            Cnn.Execute("Update t_ItemClass set FProtect=0 where FItemClassID='04'")
        End Try
    End Sub

    ' A goods item is exported to PDF through the print format the designer gave its class (class 2, no XML
    ' layout: the data window branch); OnFormatPrint sees the item's values in the format before the output.
    <Fact>
    Public Sub AGoodsItemIsExportedToPdfThroughItsPrintFormat()
        Dim ID = AddGoods("P001", "游标卡尺")
        ' The PDF goes into the fixture's data folder under a name made from the item's FID.
        Dim Pdf = IO.Path.Combine(m_Db.DataDir, "goods-" & ID & ".pdf")
        Dim p As New EasyDBConnection.ParameterCollection
        ' The font is bound as a parameter; the control inserts below reuse this collection.
        p.Add("@Font", "宋体, 9pt", SqlDbType.NVarChar)
        ' Format G1 of class 2 belongs to class '04', has an A4-sized page of 210 by 297, and its
        ' empty FXMLDocument selects the data window branch; FDefault 1 marks it as the default
        ' format.
        Cnn.Execute("Insert into t_pnt_form(FClass,FParentID,FFormatID,FFormatName,FPageWidth,FPageHeight,FMarginLeft,FMarginTop,FMarginRight,FMarginBottom," &
            "FPageDirection,FFixPrint,FUserSourceString,FXMLDocument,FVisible,FDefault) Values(2,'04','G1',N'商品卡',210,297,1,1,'1','1',N'纵向','0','0','',1,1)")
        ' Each entry is "field|top"; the field name is used for both FName and FFieldName. For
        ' example, "FName|50" places an FName text box at top 50.
        For Each f In New String() {"FCode|20", "FName|50"}
            Cnn.Execute("Insert into t_pnt_ctl_base(FClass,FParentID,FFormatID,FName,FFieldName,FCtlClass,FTop,FLeft,FWidth,FHeight,FFont,FVisible,FPrint,FDataType," &
                "FLabelText,FShowLabel) Values(2,'04','G1','" & f.Split("|"c)(0) & "','" & f.Split("|"c)(0) & "','TextBox'," & f.Split("|"c)(1) & ",20,200,24,@Font,1,1,1,'',0)", p)
        Next
        Dim Seen As String = ""
        Dim handler = Sub(s As Object, e As EventHandler.OnFormatPrintEventArgs)
                          ' The handler reduces the event to one line holding the class, the item
                          ' ID, the format ID and the texts of both controls, so a single assert
                          ' checks them all.
                          Seen = e.ItemClassID & " " & e.ItemID & " " & e.PrintFormatID & " " & e.PrintDataWindow("FCode").Text & " " & e.PrintDataWindow("FName").Text
                      End Sub
        AddHandler Base.EventHandler.OnFormatPrint, handler
        Try
            Using d As New FormDriver
                d.On("FrmAbout", Sub(f, n) CloseForm(f))
                ' The call returns after the export; the handler must have run before the file is
                ' checked.
                Base.ExportToPDF("04", ID, "G1", False, Pdf)
                ' For example, item 7 would give "04 7 G1 P001 游标卡尺".
                Assert.Equal("04 " & ID & " G1 P001 游标卡尺", Seen)
                Assert.True(IO.File.Exists(Pdf), String.Join("|", d.Messages))
                Assert.True(New IO.FileInfo(Pdf).Length > 0)
            End Using
        Finally
            ' The print handler is removed even when an assertion fails.
            RemoveHandler Base.EventHandler.OnFormatPrint, handler
        End Try
    End Sub

    ' A class made in the designer with the group code rule "##>###" gets node keys three wide: its
    ' categories are added in the warehouse program (the node key length was written as 0, which ended the program).
    <Fact>
    Public Sub ACategoryOfAClassMadeInTheDesignerGetsTheNodeKeyLengthOfItsRule()
        Using d As New FormDriver
            ' The class dialog is filled with a name, a table and the group code rule, then
            ' confirmed; it is expected only once.
            d.On("FrmBasicClassEdit", Sub(f, n)
                                          FormDriver.SetText(f, "txtName", "工具B05")
                                          FormDriver.SetText(f, "txtTableName", "Base_ToolB05")
                                          FormDriver.SetText(f, "txtGroupCodeRule", "##>###")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            ' The designer makes the class under the tree node tagged "B0", and no message may be
            ' raised while doing so.
            Call New Designer(m_Db).NewOn(d, "B0")
            Assert.Empty(d.Messages)
        End Using
        ' The designer chooses the class ID, so it is found by the table name typed above.
        Dim ID = CStr(Cnn.GetSingleValue("select FItemClassID from t_ItemClass where FSQLTableName='Base_ToolB05'"))
        ' The rule "##>###" is expected to give a node key length of 3.
        Assert.Equal(3, CInt(Cnn.GetSingleValue("select FNodeKeyLength from t_ItemClass where FItemClassID='" & ID & "'")))
        Dim Name As String = "手工具"
        Using d As New FormDriver
            d.On("FrmBasicClassNodeEdit", Sub(f, n)
                                              ' In a single-line If both statements after Then
                                              ' belong to it: later calls close the dialog and
                                              ' return, and only the first call types and
                                              ' confirms.
                                              If n > 0 Then CloseForm(f) : Return
                                              FormDriver.SetText(f, "txtName", Name)
                                              FormDriver.Click(f, "btnOk")
                                          End Sub)
            Dim Top = Base.BasicNodeAdd(ID, 0)
            Name = "锤类"
            Dim Child = Base.BasicNodeAdd(ID, Top)
            Assert.True(Top > 0 AndAlso Child > 0, String.Join("|", d.Messages))
            ' The group table is read from the class row rather than assumed to be t_ItemGroup.
            Dim Groups = CStr(Cnn.GetSingleValue("select FGroupTableName from t_ItemClass where FItemClassID='" & ID & "'"))
            Assert.Equal("001", CStr(Cnn.GetSingleValue("select FNodeKey from " & Groups & " where FID=" & Top)))
            ' With a width of 3, the top node is "001" and its child is its parent's key plus its
            ' own, "001001".
            Assert.Equal("001001", CStr(Cnn.GetSingleValue("select FNodeKey from " & Groups & " where FID=" & Child)))
        End Using
    End Sub

    ' A code typed into a new item stays when an empty name is refused, and the item is saved with it
    ' once named (it was saved with the next automatic code).
    <Fact>
    Public Sub ATypedCodeStaysWhenAnEmptyNameIsRefused()
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n = 0 Then
                                                ' The first save has a code but no name and is
                                                ' refused; the second call adds the name and saves
                                                ' again on the same editor.
                                                SetProp(f, "FCode", "T0301")
                                                Press(f, "cmdSave")
                                            ElseIf n = 1 Then
                                                SetProp(f, "FName", "凿子")
                                                Press(f, "cmdSave")
                                            Else
                                                CloseForm(f)
                                            End If
                                        End Sub)
            Dim ID = Base.BasicItemAdd("04", 0)
            ' The refusal must have been reported with a message containing "不可空".
            Assert.Contains(d.Messages, Function(m) m.Contains("不可空"))
            ' The returned ID is the item saved on the second try; its code must be the typed one.
            Assert.Equal("T0301", CStr(Goods(ID, "FCode")))
        End Using
    End Sub

    ' Items added one after another in the editor opened from the list join the list and its count, and
    ' an item edited right after being added changes its own row, not the list's first one.
    <Fact>
    Public Sub ItemsAddedFromTheListJoinItAndKeepItsFirstRow()
        ' One known item guarantees the list has a first row before anything is added.
        AddGoods("B0211", "扁锉")
        Dim Before, After As Integer, First As String = "", FirstAfter As String = "", Caption As String = ""
        Dim Names As New List(Of String)
        Using d As New FormDriver
            ' The editor steps: save 甲, start a new item, save it as 乙, then rename that same item
            ' 丙 and save; any later call closes.
            d.On("BasicItemEditorForm", Sub(f, n)
                                            Select Case n
                                                Case 0 : SetProp(f, "FName", "B02甲") : Press(f, "cmdSave")
                                                Case 1 : Press(f, "cmdNew")
                                                Case 2 : SetProp(f, "FName", "B02乙") : Press(f, "cmdSave")
                                                Case 3 : SetProp(f, "FName", "B02丙") : Press(f, "cmdSave")
                                                Case Else : CloseForm(f)
                                            End Select
                                        End Sub)
            ' The list steps: refresh, then record the row count and first name and open the
            ' editor, then on its next call read everything again and close.
            d.On("BasicItemManagerForm", Sub(f, n)
                                             Dim g = Find(Of EasyGrid)(f, "Grid")
                                             If n = 0 Then
                                                 Press(f, "cmdRefresh")
                                             ElseIf n = 1 Then
                                                 ' Before and First are taken from the refreshed
                                                 ' list, before the editor adds anything.
                                                 Before = g.Rows.Count
                                                 First = CStr(g.Item(0, "FName"))
                                                 Press(f, "cmdNew")
                                             Else
                                                 After = g.Rows.Count
                                                 FirstAfter = CStr(g.Item(0, "FName"))
                                                 ' The caption label must carry the new count,
                                                 ' checked below against the text "共计： N 条记录".
                                                 Caption = Find(Of Control)(f, "lblRight").Text
                                                 For r As Integer = 0 To g.Rows.Count - 1
                                                     Names.Add(CStr(g.Item(r, "FName")))
                                                 Next
                                                 CloseForm(f)
                                             End If
                                         End Sub)
            Base.BaseManager("Base_Materiel", FormModal:=FormShowConstants.vbModal)
        End Using
        ' Two rows, not three, are expected, since 乙 was renamed 丙 rather than added a second
        ' time.
        Assert.Equal(Before + 2, After)
        ' The first row must be unchanged; the rename must land on the new item's row.
        Assert.Equal(First, FirstAfter)
        Assert.Contains("共计： " & After & " 条记录", Caption)
        Assert.Contains("B02甲", Names)
        Assert.Contains("B02丙", Names)
        ' 乙 must be gone, because that row now shows 丙.
        Assert.DoesNotContain("B02乙", Names)
    End Sub

    ' A print format of the goods class made with the designer's 新建 and saved in its print designer is
    ' offered when an item is printed from its editor (the save wrote it hidden), and the item printed through it
    ' reaches the printer with its text and its field's label (the template's own page is not one the printer lists; the
    ' label's colour is left unset).
    <Fact>
    Public Sub AGoodsItemIsPrintedThroughAFormatMadeInThePrintDesigner()
        Using d As New FormDriver
            ' The new-format dialog gets ID B07 and the name 商品签 and is confirmed.
            d.On("frmPrintFormatNew", Sub(f, n)
                                          FormDriver.SetText(f, "txtFormatID", "B07")
                                          FormDriver.SetText(f, "txtFormatName", "商品签")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            ' The format is made under the designer node tagged "M2,|04", and its print designer
            ' window, found among the MDI children, is saved.
            Call New Designer(m_Db).NewOn(d, "M2,|04", Sub(Root) Designer.Save(Root.MdiParent.MdiChildren.First(Function(c) c.GetType().Name = "frmPrintDesigner")))
            Assert.Empty(d.Messages)
        End Using
        ' A text box for FName with the label "字段：" shown; the label is what the printed page is
        ' searched for below.
        Cnn.Execute("Insert into t_pnt_ctl_base(FClass,FParentID,FFormatID,FName,FFieldName,FCtlClass,FTop,FLeft,FWidth,FHeight,FFont,FVisible,FPrint,FDataType," &
            "FLabelText,FShowLabel) Values(2,'04','B07','FName','FName','TextBox',20,20,200,24,'DejaVu Sans, 9pt',1,1,1,N'字段：',1)")
        ' A random six-digit suffix makes this run's name unique in the printed output, so an
        ' older PDF cannot satisfy the check.
        Dim Item = "Caliper" & New Random().Next(100000, 999999)
        Dim ID = AddGoods("B07", Item)
        ' Printing is checked only when a printer named "PDF" is installed; otherwise only the
        ' format list is checked.
        Dim Printer = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Cast(Of String)().Contains("PDF")
        Dim Offered As New List(Of String)
        Dim Started = Now
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n = 0 Then Press(f, "cmdPrint") Else CloseForm(f)
                                        End Sub)
            ' Every format offered is recorded; the print is cancelled when there is no such
            ' printer or 商品签 is missing, and otherwise 商品签 is selected and confirmed.
            d.On("frmPrintFormatSel", Sub(f, n)
                                          Dim l = Find(Of ListView)(f, "ListView1")
                                          Offered.AddRange(l.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                          Dim Format = l.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = "商品签")
                                          If Not Printer OrElse Format Is Nothing Then FormDriver.Click(f, "btnCancel") : Return
                                          Format.Selected = True
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            d.On("FrmAbout", Sub(f, n) CloseForm(f))
            ' Any further dialog is accepted through its AcceptButton, queued like the other
            ' clicks.
            d.On("DialogForm", Sub(f, n) f.BeginInvoke(New MethodInvoker(Sub() CType(f.AcceptButton, Button).PerformClick())))
            Base.BasicItemEdit("04", ID)
            ' The format must be offered regardless of whether printing happened.
            Assert.Contains("商品签", Offered)
        End Using
        If Not Printer Then Return
        ' cups-pdf writes the job under the user's PDF folder
        Dim Printed = False
        ' The print output is read from the PDF folder in the user's profile.
        Dim Folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Polls up to 60 times at 500 ms, about thirty seconds, for the print job to be written.
        For Wait As Integer = 1 To 60
            If IO.Directory.Exists(Folder) Then
                ' Only files written since one second before the start of printing are read, so
                ' earlier jobs are skipped.
                For Each f In IO.Directory.GetFiles(Folder, "*.pdf").Where(Function(x) IO.File.GetLastWriteTime(x) >= Started.AddSeconds(-1))
                    ' pdftotext with "-" writes its text to standard output, which is redirected
                    ' here; the output is read to the end before WaitForExit.
                    Dim p = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("pdftotext", """" & f & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    Dim Text = p.StandardOutput.ReadToEnd()
                    ' AndAlso binds tighter than OrElse, so a file counts only when it holds both
                    ' the item name and the label, and one match keeps Printed True.
                    Printed = Printed OrElse Text.Contains(Item) AndAlso Text.Contains("字段：")
                    p.WaitForExit()
                Next
            End If
            If Printed Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.True(Printed, "no printed page shows " & Item & " with its label")
    End Sub

    ' Two goods imported from an .xlsx workbook (导入) are enabled (the shipped table gave FDisabled no default and
    ' the import leaves it out) and show in the list on 刷新 (the tree read again chose no node, so the list stayed).
    <Fact>
    Public Sub ImportedGoodsShowInTheRefreshedList()
        ' The workbook is written into the fixture's data folder and then chosen in the import's
        ' file dialog.
        Dim Xlsx = IO.Path.Combine(m_Db.DataDir, "goods.xlsx")
        ' Excel is created late-bound from the interop assembly next to the test binaries, so no
        ' compile-time reference is needed.
        Dim Excel As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Microsoft.Office.Interop.dll")).GetType("Microsoft.Office.Interop.Excel.Application"))
        Dim Sheet As Object = Excel.Workbooks.Add().Sheets(1)
        ' Row 1 holds the header 名称 and rows 2 and 3 hold the two goods, so the import should find
        ' two records.
        Sheet.Cells(1, 1).Value = "名称"
        Sheet.Cells(2, 1).Value = "导入甲"
        Sheet.Cells(3, 1).Value = "导入乙"
        Sheet.SaveAs(Xlsx)
        ' one connection, as the program hands EasyUser's to EasyBase (the import's codes are drawn inside its transaction)
        Base.ConnectionMain = m_Db.LoginAsAdmin().Connection
        Dim Names As New List(Of String)
        Using d As New FormDriver
            ' Only the question starting with "确定导入" is answered Yes; any other question gets
            ' None.
            d.Answer = Function(t) If(t.StartsWith("确定导入"), DialogResult.Yes, DialogResult.None)
            d.On("frmDataImport", Sub(f, n)
                                      ' The import form's steps: pick the file, then import; later
                                      ' calls do nothing.
                                      If n < 2 Then FormDriver.Click(f, If(n = 0, "btnGetExcelFile", "btnImport"))
                                  End Sub)
            ' The file dialog is answered with the workbook path.
            d.On("DialogForm", Sub(f, n) Ui.AnswerFileDialog(f, Xlsx))
            d.On("BasicItemManagerForm", Sub(f, n)
                                             ' Both statements follow Then: the first two calls
                                             ' press import and then refresh and return; the next
                                             ' call reads the list and closes it.
                                             If n < 2 Then Press(f, If(n = 0, "cmdImport", "cmdRefresh")) : Return
                                             Dim g = Find(Of EasyGrid)(f, "Grid")
                                             Names.AddRange(Enumerable.Range(0, g.Rows.Count).Select(Function(r) CStr(g.Item(r, "FName"))))
                                             CloseForm(f)
                                         End Sub)
            Base.BaseManager("Base_Materiel", FormModal:=FormShowConstants.vbModal)
            ' The message expects exactly two imported records.
            Assert.Contains("成功导入2条记录！是否查看导入报告？", d.Messages)
        End Using
        Assert.Contains("导入甲", Names)
        Assert.Contains("导入乙", Names)
        ' Both imported rows must be enabled, counted only where FDisabled is 0.
        Assert.Equal(2, CInt(Cnn.GetSingleValue("select count(*) from Base_Materiel where FName in (N'导入甲',N'导入乙') and FDisabled=0")))
    End Sub

    ' A class whose items are edited on a form of its own (its data window, template FClass 1) starts no new item
    ' for a user without the right to add to it: he is told so (the window went on adding after the message).
    <Fact>
    Public Sub AClassOwnFormStartsNoNewItemWithoutTheRightToAdd()
        ' Class 48 is created once, with the edit form of its own turned on, rights on and an
        ' empty FAddableUsers, so no user is named as able to add.
        If CInt(Cnn.GetSingleValue("select count(*) from t_ItemClass where FItemClassID='48'")) = 0 Then
            Cnn.Execute("Create table Base_Tool48(FID int not null primary key,FParentID int,FCode nvarchar(50),FName nvarchar(255),FDisabled bit default 0)")
            AddClass("48", "工具48", "Base_Tool48")
            Cnn.Execute("Update t_ItemClass set FUseFreeEditForm=1,FProtect=1,FAddableUsers='' where FItemClassID='48'")
            ' User 48 is the login used for the refused add.
            Cnn.Execute("Insert into t_User(FID,FUserName,FPwd,FEmpID,FComment,FDisabled) Values(48,'keeper','',0,'',0)")
            ' Template '48' has FClass 1 and updates Base_Tool48; the background is stored as the
            ' ARGB number of the system control colour.
            Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FClass,FUpdateTableName,FSourceString,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) " &
                "Values('48',N'工具48',1,'Base_Tool48','Select Base_Tool48.* From Base_Tool48',400,300,400,300," & Drawing.SystemColors.Control.ToArgb & ")")
            Cnn.Execute("Insert into t_m_ctl_base(FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FFont,FLabelFont,FForeColor,FLabelForeColor," &
                "FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FValue1,FValue2) Values('48','TextBox','FCode','FCode',N'代码',1,10,10,215,21,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,'32767','0')")
            ' the designer's save leaves no column empty
            For Each t In {"t_m_form", "t_m_ctl_base"}
                ' The "where 1=0" query returns no rows but its columns give the schema, and only
                ' template 48's rows are touched. For each null column, string columns become ''
                ' and primitive ones become 0; for example, a null string comment becomes ''.
                ' Columns of other types, such as Decimal or DateTime, are left as they are.
                For Each c As DataColumn In Cnn.GetDataTable("select * from " & t & " where 1=0").Columns
                    If c.DataType Is GetType(String) OrElse c.DataType.IsPrimitive Then Cnn.Execute("Update " & t & " set " & c.ColumnName & "=" & If(c.DataType Is GetType(String), "''", "0") & " where FTemplateID='48' and " & c.ColumnName & " is null")
                Next
            Next
        End If
        Dim eu = m_Db.LoginAsAdmin()
        Try
            Using d As New FormDriver
                Dim dw As New BasicDataWindow
                ' The template is loaded while the admin is still the user; the switch to user 48
                ' comes only before AddNew.
                dw.LoadTemplate("48")
                eu.LoginUserID = 48
                ' AddNew returns False and the exact no-right message is expected.
                Assert.False(dw.AddNew())
                Assert.Contains("对不起，您没有此操作的权限！", d.Messages)
            End Using
        Finally
            ' The admin user is restored even if the assertions fail.
            eu.LoginUserID = 2
        End Try
    End Sub

    ' A command the designer gave the goods list (class 4, add an item of a class) opens the new item with the
    ' values its field pairs take from the chosen row (they were gathered and not handed on).
    <Fact>
    Public Sub ANewItemOpenedByADesignedCommandGetsTheValuesOfTheChosenRow()
        Dim ID = AddGoods("B1701", "锯条")
        Dim p As New EasyDBConnection.ParameterCollection
        ' The tab-separated definition names class "04" and the pair FName_Spell and FName; the
        ' test expects the new item's FName_Spell to take the chosen row's FName.
        p.Add("@Defined", "04" & vbTab & "1" & vbTab & "FName_Spell" & vbTab & "FName" & vbTab & "0" & vbTab & "0", SqlDbType.NVarChar)
        ' Command class 4, named cmdAddLike so Press can find it on the list's toolbar.
        Cnn.Execute("Insert into t_ItemCommand(FItemClassID,FForm,FIndex,FCommandName,FCommandText,FCommandClass,FCommandDefined,FShortCut,FUsed,FInMenuBar,FMenuText,FMenuIndex,FMenuDelimiter," &
            "FButtonText,FButtonIndex,FButtonIndexName,FButtonDelimiter,FToolTipText,FContextMenuText,FContextMenuIndex,FContextMenuIndexName,FContextMenuDelimiter,FEnabledExpress,FDisabledPrompt," &
            "FVisibleExpress,FBatchProcessable,FProtect,FDoableUsers,FFunctionID) Values('04',0,2,'cmdAddLike',N'同名新增',4,@Defined,0,1,0,'',0,0,N'同名新增',0,'',0,'','',0,'',0,'','','',0,0,'','')", p)
        Dim Preset As String = ""
        Using d As New FormDriver
            ' Questions are answered No, including any raised as the new editor is closed without
            ' saving.
            d.Answer = Function(t) DialogResult.No
            ' Every call reads nothing more and closes the editor; only the first call records the
            ' value of the FName_Spell row in the property grid.
            d.On("BasicItemEditorForm", Sub(f, n)
                                            Dim g = PropGrid(f)
                                            If n = 0 Then Preset = CStr(g.Item(g.FindRow("FName_Spell", 0, "SQLColumnName", False, True, True), "Value"))
                                            CloseForm(f)
                                        End Sub)
            d.On("BasicItemManagerForm", Sub(f, n)
                                             If n = 0 Then
                                                 ' Refresh first, then choose the known item and run
                                                 ' the designed command; later calls close the list.
                                                 Press(f, "cmdRefresh")
                                             ElseIf n = 1 Then
                                                 Choose(Find(Of EasyGrid)(f, "Grid"), ID)
                                                 Press(f, "cmdAddLike")
                                             Else
                                                 CloseForm(f)
                                             End If
                                         End Sub)
            Base.BaseManager("Base_Materiel", FormModal:=FormShowConstants.vbModal)
        End Using
        ' The new item's FName_Spell must hold the chosen row's name.
        Assert.Equal("锯条", Preset)
    End Sub

    ' An item of a class whose items make a tree (data style 1, saved by delete and insert) keeps its node key,
    ' in its table and in t_Item, when it is renamed in the editor (it was inserted again with an empty one).
    <Fact>
    Public Sub ARenamedItemOfATreeClassKeepsItsNodeKey()
        If CInt(Cnn.GetSingleValue("select count(*) from t_ItemClass where FItemClassID='49'")) = 0 Then
            ' Class 49's table carries its own node key and full name columns.
            Cnn.Execute("Create table Base_Dept49(FID int not null primary key,FParentID int,FCode nvarchar(50),FName nvarchar(255),FDisabled bit default 0,FNodeKey nvarchar(500),FFullName nvarchar(500))")
            AddClass("49", "部门49", "Base_Dept49")
            ' Both are hidden properties added after the five starting ones.
            AddProp("49", 6, "组查询码", "FNodeKey", "文本", "500", Visible:=False)
            AddProp("49", 7, "全路径名称", "FFullName", "文本", "500", Visible:=False)
            ' FDataStyle 1 makes the items a tree.
            Cnn.Execute("Update t_ItemClass set FDataStyle=1 where FItemClassID='49'")
            ' The parent is looked up in the class's own table instead of t_ItemGroup, so items
            ' are parents of items.
            Cnn.Execute("Update t_ItemPropDesc set FSrcTable='Base_Dept49' where FItemClassID='49' and FSQLColumnName='FParentID'")
        End If
        Dim ID = CInt(Cnn.GetSingleValue("select isnull(max(FID),0)+1 from t_Item"))
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ID, SqlDbType.Int)
        p.Add("@Name", "销售部", SqlDbType.NVarChar)
        ' The item is given node key '03' in t_Item and in its table; a rename must leave both
        ' unchanged.
        Cnn.Execute("Insert into t_Item(FItemClassID,FParentID,FNodeKey,FID,FCode,FName,FFullName,FDetail,FDisabled) Values('49',0,'03',@ID,'03',@Name,@Name,1,0)", p)
        Cnn.Execute("Insert into Base_Dept49(FID,FParentID,FCode,FName,FDisabled,FNodeKey,FFullName) Values(@ID,0,'03',@Name,0,'03',@Name)", p)
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n = 0 Then
                                                SetProp(f, "FName", "营销部")
                                                Press(f, "cmdSave")
                                            Else
                                                CloseForm(f)
                                            End If
                                        End Sub)
            ' Only the name is changed in the editor before saving.
            Assert.True(Base.BasicItemEdit("49", ID), String.Join("|", d.Messages))
        End Using
        Dim r = Cnn.GetSingleRow("select FName,FNodeKey from Base_Dept49 where FID=" & ID)
        Assert.Equal("营销部", CStr(r("FName")))
        ' The node key is checked in the class table and in t_Item, since both must keep '03'.
        Assert.Equal("03", CStr(r("FNodeKey")))
        Assert.Equal("03", CStr(Cnn.GetSingleValue("select FNodeKey from t_Item where FID=" & ID)))
    End Sub

    ' A data window on a template of its own for a class's table (its ID no class ID; the class is found by the
    ' table) saves a new item with the class's next code, under the class in t_Item, and tells the handlers that
    ' class (no code was made and the item and the handlers got the template ID).
    <Fact>
    Public Sub ADataWindowOnATemplateOfItsOwnSavesTheItemUnderItsClass()
        If CInt(Cnn.GetSingleValue("select count(*) from t_ItemClass where FItemClassID='50'")) = 0 Then
            Cnn.Execute("Create table Base_Tool50(FID int not null primary key,FParentID int,FCode nvarchar(50),FName nvarchar(255),FDisabled bit default 0)")
            AddClass("50", "工具50", "Base_Tool50")
            ' The template ID 'Card50' is not a class ID; the class is found through
            ' FUpdateTableName, Base_Tool50.
            Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FClass,FUpdateTableName,FSourceString,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) " &
                "Values('Card50',N'工具卡',1,'Base_Tool50','Select Base_Tool50.* From Base_Tool50',400,300,400,300," & Drawing.SystemColors.Control.ToArgb & ")")
            ' Each entry is "field|data type|default": for example, "FCode|1|自动" makes a text box
            ' for FCode with data type 1 and default 自动, and "FDisabled|2|0" one with data type 2
            ' and default 0.
            For Each c In {"FCode|1|自动", "FName|1|", "FParentID|2|0", "FDisabled|2|0"}
                Dim v = c.Split("|"c)
                Cnn.Execute("Insert into t_m_ctl_base(FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FFont,FLabelFont,FForeColor,FLabelForeColor," &
                    "FBackColor,FDataType,FDefaultValue,FVisible,FEditable,FEnabled,FUpdate,FValue1,FValue2) Values('Card50','TextBox','" & v(0) & "','" & v(0) & "','" & v(0) & "',1,10,10,215,21,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1," & v(1) & ",N'" & v(2) & "',1,1,1,1,'32767','0')")
            Next
            ' the designer's save leaves no column empty
            For Each t In {"t_m_form", "t_m_ctl_base"}
                ' The same null filling as for class 48, here limited to the Card50 rows.
                For Each c As DataColumn In Cnn.GetDataTable("select * from " & t & " where 1=0").Columns
                    If c.DataType Is GetType(String) OrElse c.DataType.IsPrimitive Then Cnn.Execute("Update " & t & " set " & c.ColumnName & "=" & If(c.DataType Is GetType(String), "''", "0") & " where FTemplateID='Card50' and " & c.ColumnName & " is null")
                Next
            Next
        End If
        ' one connection, as the program hands EasyUser's to the libraries (the codes are drawn inside the save's transaction)
        Dim One = m_Db.LoginAsAdmin().Connection
        ' Base and MiriBex are moved onto the session's own connection, so every library works on
        ' it.
        Base.ConnectionMain = One
        Base.ConnectionAccount = One
        Dim Bills As New Easy.Win.MiriBex.MiriBex With {.ConnectionMain = One, .ConnectionAccount = One, .UserID = 2}
        Dim Told As String = ""
        ' The handler records the class ID it is told on BasicBeforeSave, checked below against
        ' "50".
        Dim handler = Sub(s As Object, e As EventHandler.BasicSaveEventArgs) Told = e.ItemClassID
        AddHandler Base.EventHandler.BasicBeforeSave, handler
        Try
            Using d As New FormDriver
                Dim dw As New BasicDataWindow
                dw.LoadTemplate("Card50")
                ' AddNew must succeed; the name is then set through BaseItemValue before saving.
                Assert.True(dw.AddNew())
                dw.BaseItemValue("FName") = "羊角锤"
                ' Save returns True, with the driver's messages shown on failure.
                Assert.True(dw.Save(), String.Join("|", d.Messages))
            End Using
        Finally
            RemoveHandler Base.EventHandler.BasicBeforeSave, handler
        End Try
        Dim ID = CInt(Cnn.GetSingleValue("select FID from Base_Tool50 where FName=N'羊角锤'"))
        ' The first code of a fresh class is expected to be "00001", drawn from the t_DBKey row
        ' AddClass wrote for Base_Tool50.
        Assert.Equal("00001", CStr(Cnn.GetSingleValue("select FCode from Base_Tool50 where FID=" & ID)))
        ' t_Item must file the item under class 50, not under the template ID.
        Assert.Equal("50", CStr(Cnn.GetSingleValue("select FItemClassID from t_Item where FID=" & ID)))
        Assert.Equal("50", Told)
    End Sub

    ' An edited item given a code in use is refused, and saved once given a free one (the refusal emptied the
    ' modify date the editor had read, so the next save said the item had been changed by someone else).
    <Fact>
    Public Sub AnEditedItemRefusedACodeInUseIsSavedWithAFreeOne()
        If CInt(Cnn.GetSingleValue("select count(*) from t_ItemClass where FItemClassID='51'")) = 0 Then
            ' Class 51's table has an FModifyDate column, added as a property so the editor reads
            ' it.
            Cnn.Execute("Create table Base_Tool51(FID int not null primary key,FParentID int,FCode nvarchar(50),FName nvarchar(255),FDisabled bit default 0,FModifyDate datetime)")
            AddClass("51", "工具51", "Base_Tool51")
            AddProp("51", 6, "修改日期", "FModifyDate", "日期", "")
        End If
        Dim ID = 0
        ' Two items with codes T5101 and T5102 and a fixed modify date; ID ends up holding the
        ' second one, which is the item edited below.
        For Each Code In {"T5101", "T5102"}
            ID = CInt(Cnn.GetSingleValue("select isnull(max(FID),0)+1 from t_Item"))
            Cnn.Execute("Insert into t_Item(FItemClassID,FParentID,FID,FCode,FName,FFullName,FDetail,FDisabled) Values('51',0," & ID & ",'" & Code & "',N'钳" & Code & "',N'钳" & Code & "',1,0)")
            Cnn.Execute("Insert into Base_Tool51(FID,FParentID,FCode,FName,FDisabled,FModifyDate) Values(" & ID & ",0,'" & Code & "',N'钳" & Code & "',0,'2020-01-02 03:04:05')")
        Next
        Using d As New FormDriver
            ' Questions are answered No so the refused save ends without a retry.
            d.Answer = Function(t) DialogResult.No
            d.On("BasicItemEditorForm", Sub(f, n)
                                            If n < 2 Then
                                                ' The first save tries T5101, which the other item
                                                ' already uses, and is refused; the second tries the
                                                ' free T5103.
                                                SetProp(f, "FCode", If(n = 0, "T5101", "T5103"))
                                                Press(f, "cmdSave")
                                            Else
                                                CloseForm(f)
                                            End If
                                        End Sub)
            ' BasicItemEdit returns True once the second save goes through.
            Assert.True(Base.BasicItemEdit("51", ID), String.Join("|", d.Messages))
            Assert.Contains(d.Messages, Function(m) m.Contains("已使用"))
        End Using
        ' The item must now hold T5103.
        Assert.Equal("T5103", CStr(Cnn.GetSingleValue("select FCode from Base_Tool51 where FID=" & ID)))
    End Sub

End Class
