' Exposes bill handling to callers as a single object: opening bill forms and lists, building
' query SQL, setting and clearing check levels, disabling, deleting, printing, filling grids,
' importing data and storing default values. Almost every member is a one-line pass-through. The
' overloads differ mainly in which arguments they fix before forwarding, such as modal or modeless
' display, a form border of Sizable, a check level of 1 to 4, or the connection to use. The
' connection members store CnnMain and CnnAccount, and the GetQuerySQL overloads and
' GetServerFileBytes read CnnMain at the moment of each call. Forms are handed in per call for
' status text, commands and data windows.
Imports Easy.Win.EasyDB
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyReport
''' <summary>
''' This is a facade over the Win.MiriBex module and the ModCheck, ModBillList and
''' ModFunctionLibs routines. Properties such as UserID, AppPath, MdiParent and the status
''' panels read and write namespace-level members, not instance fields. A value set through one
''' instance is therefore seen through every other instance.
''' </summary>
Public Class MiriBex
    ''' <summary>
    ''' Setting this one property points both the main and the account connection at the same
    ''' object. If ConnectionAccount is assigned first and Connection is assigned after it, the
    ''' earlier account connection is overwritten. Reading it returns only CnnMain, even after
    ''' CnnAccount has been changed on its own.
    ''' </summary>
    Public Property Connection() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
            CnnAccount = Value
        End Set
    End Property
    ''' <summary>
    ''' This changes only CnnMain and leaves CnnAccount alone. Use it, together with
    ''' ConnectionAccount, when the two must point at different databases.
    ''' </summary>
    Public Property ConnectionMain() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
        End Set
    End Property
    ''' <summary>
    ''' This changes only CnnAccount. A later assignment to Connection replaces whatever is set
    ''' here.
    ''' </summary>
    Public Property ConnectionAccount() As EasyDBConnection
        Get
            Return CnnAccount
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnAccount = Value
        End Set
    End Property
    ''' <summary>
    ''' Because the value is held by Win.MiriBex, a user ID set here is the one seen by every module
    ''' that reads Win.MiriBex.UserID.
    ''' </summary>
    Public Property UserID() As Integer
        Get
            Return Win.MiriBex.UserID
        End Get
        Set(ByVal Value As Integer)
            Win.MiriBex.UserID = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns IEventHandler as it stands at the time of the read. This class has no setter for it,
    ''' so it must be assigned elsewhere.
    ''' </summary>
    Public ReadOnly Property EventHandler() As EventHandler
        Get
            Return IEventHandler
        End Get
    End Property
    Public Property AppPath() As String
        Get
            Return Win.MiriBex.AppPath
        End Get
        Set(ByVal Value As String)
            Win.MiriBex.AppPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Always passes True for CheckViewable, no bounds and no owner, and a Sizable border. The form
    ''' returned by ModFunctionLibs.ShowBill is dropped here. Use the Function overload below when
    ''' the caller needs that form.
    ''' </summary>
    Public Sub ShowBill(ByVal TemplateID As String, Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless, Optional ByVal OperateMode As OperateModeEnum = OperateModeEnum.Brow, Optional ByVal BillID As Integer = 0, Optional ByVal RecLocateGrid As EasyGrid = Nothing, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal TempAttachFilter As String = Nothing, Optional ByVal InitParas As Win.EasyWhere.InitParas = Nothing)
        ModFunctionLibs.ShowBill(TemplateID, Modal, OperateMode, BillID, RecLocateGrid, FixedAttachFilter, TempAttachFilter, Nothing, Nothing, True, InitParas, Windows.Forms.FormBorderStyle.Sizable)
    End Sub
    ''' <summary>
    ''' This is the only ShowBill overload that returns the form, and the only one that passes
    ''' FormBound, Owner and the border style through. It suits callers that embed or position the
    ''' bill form themselves.
    ''' </summary>
    Public Function ShowBill(ByVal TemplateID As String, ByVal CheckViewable As Boolean, ByVal FormBound As Object, ByVal FormBorderStyle As Windows.Forms.FormBorderStyle, Optional ByVal Owner As Object = Nothing, Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless, Optional ByVal OperateMode As OperateModeEnum = OperateModeEnum.Brow, Optional ByVal BillID As Integer = 0, Optional ByVal RecLocateGrid As EasyGrid = Nothing, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal TempAttachFilter As String = Nothing, Optional ByVal InitParas As Win.EasyWhere.InitParas = Nothing) As Windows.Forms.Form
        Return ModFunctionLibs.ShowBill(TemplateID, Modal, OperateMode, BillID, RecLocateGrid, FixedAttachFilter, TempAttachFilter, FormBound, Owner, CheckViewable, InitParas, FormBorderStyle)
    End Function
    ''' <summary>
    ''' Same as the first ShowBill overload, except that CheckViewable comes from the caller rather
    ''' than being fixed at True. Modal and OperateMode are required here, so a second argument of
    ''' type Boolean selects this overload.
    ''' </summary>
    Public Sub ShowBill(ByVal TemplateID As String, ByVal CheckViewable As Boolean, ByVal Modal As FormShowConstants, ByVal OperateMode As OperateModeEnum, Optional ByVal BillID As Integer = 0, Optional ByVal RecLocateGrid As EasyGrid = Nothing, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal TempAttachFilter As String = Nothing, Optional ByVal InitParas As Win.EasyWhere.InitParas = Nothing)
        ModFunctionLibs.ShowBill(TemplateID, Modal, OperateMode, BillID, RecLocateGrid, FixedAttachFilter, TempAttachFilter, Nothing, Nothing, CheckViewable, InitParas, Windows.Forms.FormBorderStyle.Sizable)
    End Sub

    ''' <summary>
    ''' Opens the centre without an owner. The second overload takes an owner and is always
    ''' modeless. Both use the same default caption unless FormText is given.
    ''' </summary>
    Public Sub BillMgrCenter(Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless, _
        Optional ByVal FormText As String = "单据管理中心")
        Win.MiriBex.BillMgrCenter(Modal, Nothing, FormText)
    End Sub
    Public Sub BillMgrCenter(ByVal Owner As Object, Optional ByVal FormText As String = "单据管理中心")
        Win.MiriBex.BillMgrCenter(FormShowConstants.vbModeless, Owner, FormText)
    End Sub

    ''' <summary>
    ''' Unlike the Owner overloads, this form opens modal (vbModal) and has no owner. The menu,
    ''' toolbar and status bar are all shown, and by default the filter dialog appears first.
    ''' </summary>
    Public Sub BillList(ByVal TemplateID As String, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal FormText As String = "列表", Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        ModBillList.BillList(FormShowConstants.vbModal, Nothing, TemplateID, FixedAttachFilter, FormText, RetrieveAfterOpen, Nothing, Nothing, Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub
    Public Sub BillList(ByVal Modal As FormShowConstants, ByVal TemplateID As String, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal FormText As String = "列表", Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        ModBillList.BillList(Modal, Nothing, TemplateID, FixedAttachFilter, FormText, RetrieveAfterOpen, Nothing, Nothing, Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub

    ''' <summary>
    ''' With an owner the list is always opened modeless, whatever the caller might expect from the
    ''' overload without an owner, which is modal.
    ''' </summary>
    Public Sub BillList(ByVal Owner As Object, ByVal TemplateID As String, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal FormText As String = "列表", Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        ModBillList.BillList(FormShowConstants.vbModeless, Owner, TemplateID, FixedAttachFilter, FormText, RetrieveAfterOpen, Nothing, Nothing, Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub
    ''' <summary>
    ''' Passing FilterProjID forces NotShowFilterDialog, and no FixedAttachFilter is sent. The list
    ''' therefore opens with whatever the given filter scheme selects instead of asking the user.
    ''' </summary>
    Public Sub BillList(ByVal Owner As Object, ByVal Modal As FormShowConstants, ByVal TemplateID As String, ByVal FilterProjID As String, Optional ByVal FormText As String = "列表")
        ModBillList.BillList(Modal, Owner, TemplateID, Nothing, FormText, RetrieveAfterOpenEnum.NotShowFilterDialog, FilterProjID, Nothing, Windows.Forms.FormBorderStyle.Sizable, True, True, True)

    End Sub
    ''' <summary>
    ''' Returns the list form and lets the caller set its bounds, border and bars. It is fixed at
    ''' modeless and at NotShowFilterDialog, so an embedded list never pops up a filter dialog.
    ''' </summary>
    Public Function BillList(ByVal Owner As Object, ByVal TemplateID As String, ByVal FormBound As Object, Optional ByVal FormBorderStyle As Windows.Forms.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable, Optional ByVal ShowMenu As Boolean = True, Optional ByVal ShowToolBar As Boolean = True, Optional ByVal ShowStatusBar As Boolean = True, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal FormText As String = "列表") As Windows.Forms.Form
        Return ModBillList.BillList(FormShowConstants.vbModeless, Owner, TemplateID, FixedAttachFilter, FormText, RetrieveAfterOpenEnum.NotShowFilterDialog, Nothing, FormBound, FormBorderStyle, ShowMenu, ShowToolBar, ShowStatusBar)
    End Function

    ''' <summary>
    ''' The DataTable returned by Win.MiriBex.SelBill is handed straight back. By default only one
    ''' bill is selected, because MultiSel defaults to False.
    ''' </summary>
    Public Function SelBill(ByVal TemplateID As String, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal TempAttachFilter As String = Nothing, Optional ByVal MultiSel As Boolean = False) As DataTable
        Return Win.MiriBex.SelBill(TemplateID, FixedAttachFilter, TempAttachFilter, MultiSel)
    End Function
    ''' <summary>
    ''' Unlike SelBill, multi-select is on by default, since MultiSel defaults to True. A DetailID
    ''' of 0 is forwarded as it is.
    ''' </summary>
    Public Function SelBillDetail(ByVal TemplateID As String, Optional ByVal DetailID As Integer = 0, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal TempAttachFilter As String = Nothing, Optional ByVal MultiSel As Boolean = True) As DataTable
        Return Win.MiriBex.SelBillDetail(TemplateID, DetailID, FixedAttachFilter, TempAttachFilter, MultiSel)
    End Function

    ''' <summary>
    ''' Opens modal with no owner and no bounds, with all three bars shown. The filter dialog
    ''' appears by default.
    ''' </summary>
    Public Sub CustomDataList(ByVal QueryID As String, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal FormText As String = Nothing, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        ModBillList.CustomDataList(FormShowConstants.vbModal, Nothing, QueryID, FixedAttachFilterWhere, FixedAttachFilterHaving, FormText, RetrieveAfterOpen, Nothing, Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub
    Public Sub CustomDataList(ByVal Modal As FormShowConstants, ByVal QueryID As String, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal FormText As String = Nothing, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        ModBillList.CustomDataList(Modal, Nothing, QueryID, FixedAttachFilterWhere, FixedAttachFilterHaving, FormText, RetrieveAfterOpen, Nothing, Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub
    ''' <summary>
    ''' Returns the form and takes FormBound and the bar flags. It is fixed at modeless and at
    ''' NotShowFilterDialog, like the embeddable BillList overload.
    ''' </summary>
    Public Function CustomDataList(ByVal Owner As Object, ByVal QueryID As String, ByVal FormBound As Object, Optional ByVal FormBorderStyle As Windows.Forms.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable, Optional ByVal ShowMenu As Boolean = True, Optional ByVal ShowToolBar As Boolean = True, Optional ByVal ShowStatusBar As Boolean = True, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal FormText As String = Nothing) As Windows.Forms.Form
        Return ModBillList.CustomDataList(FormShowConstants.vbModeless, Owner, QueryID, FixedAttachFilterWhere, FixedAttachFilterHaving, FormText, RetrieveAfterOpenEnum.NotShowFilterDialog, FormBound, FormBorderStyle, ShowMenu, ShowToolBar, ShowStatusBar)
    End Function

    ''' <summary>
    ''' Owner given, so it opens modeless. The RetrieveAfterOpen argument is still passed through,
    ''' so the filter dialog is shown by default.
    ''' </summary>
    Public Sub CustomDataList(ByVal Owner As Object, ByVal QueryID As String, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal FormText As String = Nothing, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        ModBillList.CustomDataList(FormShowConstants.vbModeless, Owner, QueryID, FixedAttachFilterWhere, FixedAttachFilterHaving, FormText, RetrieveAfterOpen, Nothing, Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub
    ''' <summary>
    ''' Forwards to a different ModBillList.CustomDataList overload, which takes SourceStyle and has
    ''' no bounds, border or bar flags. Owner is typed as Form here, where the other overloads take
    ''' Object.
    ''' </summary>
    Public Sub CustomDataList(ByVal Modal As FormShowConstants, ByVal Owner As Windows.Forms.Form, ByVal QueryID As String, ByVal SourceStyle As Win.EasyWhere.QueryTypeEnum, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal FormText As String = Nothing, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog)
        ModBillList.CustomDataList(Modal, Owner, QueryID, SourceStyle, FixedAttachFilterWhere, FixedAttachFilterHaving, FormText, RetrieveAfterOpen)
    End Sub
    ''' <summary>
    ''' By default it retrieves without a filter dialog (NotShowFilterDialog), the reverse of the
    ''' CustomDataList default. The Where and Having filters are kept apart, each with a fixed part
    ''' and a temporary part.
    ''' </summary>
    Public Function SelCustomData(ByVal QueryID As String, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal TempAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal TempAttachFilterHaving As String = Nothing, Optional ByVal MultiSel As Boolean = False, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.NotShowFilterDialog) As DataTable
        Return ModBillList.SelCustomData(QueryID, FixedAttachFilterWhere, TempAttachFilterWhere, FixedAttachFilterHaving, TempAttachFilterHaving, MultiSel, RetrieveAfterOpen)
    End Function
    Public Function SelCustomData(ByVal QueryID As String, ByVal SourceStyle As Win.EasyWhere.QueryTypeEnum, Optional ByVal FixedAttachFilterWhere As String = Nothing, Optional ByVal TempAttachFilterWhere As String = Nothing, Optional ByVal FixedAttachFilterHaving As String = Nothing, Optional ByVal TempAttachFilterHaving As String = Nothing, Optional ByVal MultiSel As Boolean = False, Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.NotShowFilterDialog) As DataTable
        Return ModBillList.SelCustomData(QueryID, SourceStyle, FixedAttachFilterWhere, TempAttachFilterWhere, FixedAttachFilterHaving, TempAttachFilterHaving, MultiSel, RetrieveAfterOpen)
    End Function

    Public Function GetGridID(ByVal TemplateID As String, ByVal GridName As String) As Integer
        Return Win.MiriBex.GetGridID(TemplateID, GridName)
    End Function

    ''' <summary>
    ''' The name is spelled ContructGrid in both this class and Win.MiriBex, so callers must use
    ''' that spelling. A GridID of 0 is forwarded unchanged.
    ''' </summary>
    Public Sub ContructGrid(ByVal QueryID As String, ByVal Grid As EasyGrid, ByVal SourceStyle As Win.EasyWhere.QueryTypeEnum, Optional ByVal GridID As Integer = 0)
        Win.MiriBex.ContructGrid(QueryID, Grid, SourceStyle, GridID)
    End Sub

    ''' <summary>
    ''' Fills in the defaults for the shared call: connection CnnMain, query type 1 and SetSysPara
    ''' True. For example, GetQuerySQL("Q1") forwards as (CnnMain, "Q1", 1, True).
    ''' </summary>
    Public Function GetQuerySQL(ByVal QueryID As String) As String
        Return Win.MiriBex.GetQuerySQL(CnnMain, QueryID, 1, True)
    End Function
    ''' <summary>
    ''' Same as the overload above, but on an explicit connection. Use it when the SQL must come
    ''' from somewhere other than CnnMain.
    ''' </summary>
    Public Function GetQuerySQL(ByVal Cnn As EasyDBConnection, ByVal QueryID As String) As String
        Return Win.MiriBex.GetQuerySQL(Cnn, QueryID, 1, True)
    End Function
    Public Function GetQuerySQL(ByVal QueryID As String, ByVal QueryType As Integer) As String
        Return Win.MiriBex.GetQuerySQL(CnnMain, QueryID, QueryType, True)
    End Function
    ''' <summary>
    ''' This is the only overload that lets SetSysPara be False. Every other GetQuerySQL overload
    ''' passes True.
    ''' </summary>
    Public Function GetQuerySQL(ByVal QueryID As String, ByVal QueryType As Integer, _
        ByVal SetSysPara As Boolean) As String
        Return Win.MiriBex.GetQuerySQL(CnnMain, QueryID, QueryType, SetSysPara)
    End Function

    Public Function GetQuerySQL(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Return Win.MiriBex.GetQuerySQL(Cnn, QueryID, QueryType, True)
    End Function

    ''' <summary>
    ''' When no connection is given, Nothing is forwarded as the connection argument, and image
    ''' columns are kept because RemoveImageColumns is False.
    ''' </summary>
    Public Function GetBillBaseSQL(ByVal TemplateID As String) As String
        Return Win.MiriBex.GetBillBaseSQL(TemplateID, False, Nothing)
    End Function
    Public Function GetBillBaseSQL(ByVal TemplateID As String, _
        ByVal RemoveImageColumns As Boolean) As String
        Return Win.MiriBex.GetBillBaseSQL(TemplateID, RemoveImageColumns, Nothing)
    End Function
    ''' <summary>
    ''' The connection is the last argument of Win.MiriBex.GetBillBaseSQL but the first argument
    ''' here, so this overload reorders the arguments when it forwards.
    ''' </summary>
    Public Function GetBillBaseSQL(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, _
        ByVal RemoveImageColumns As Boolean) As String
        Return Win.MiriBex.GetBillBaseSQL(TemplateID, RemoveImageColumns, Cnn)
    End Function

    ''' <summary>
    ''' Details are looked up by GridID here and by TableName in the next overload. A GridID of 0 is
    ''' passed as it is.
    ''' </summary>
    Public Function GetBillDetailSQL(ByVal TemplateID As String, Optional ByVal GridID As Integer = 0, Optional ByVal RemoveImageColumns As Boolean = False) As String
        Return Win.MiriBex.GetBillDetailSQL(TemplateID, GridID, RemoveImageColumns)
    End Function
    Public Function GetBillDetailSQL(ByVal TemplateID As String, ByVal TableName As String, Optional ByVal RemoveImageColumns As Boolean = False) As String
        Return Win.MiriBex.GetBillDetailSQL(TemplateID, TableName, RemoveImageColumns)
    End Function

    ''' <summary>
    ''' Builds SQL that joins the bill's base data to the named detail table. Image columns are kept
    ''' unless the caller asks for their removal.
    ''' </summary>
    Public Function GetBillBaseJoinDetailSQL(ByVal TemplateID As String, ByVal DetailTableName As String, Optional ByVal RemoveImageColumns As Boolean = False) As String
        Return Win.MiriBex.GetBillBaseJoinDetailSQL(TemplateID, DetailTableName, RemoveImageColumns)
    End Function

    ''' <summary>
    ''' This is read-only here. Its value is kept in the Win.MiriBex module.
    ''' </summary>
    Public ReadOnly Property BatchProcessing() As Boolean
        Get
            Return Win.MiriBex.BatchProcessing
        End Get
    End Property

    ''' <summary>
    ''' The value is held in Win.MiriBex, so whatever an operation last wrote there is what is read
    ''' here, and a value set here is seen by every other reader of it.
    ''' </summary>
    Public Property ExecuteSucceed() As Boolean
        Get
            Return Win.MiriBex.ExecuteSucceed
        End Get
        Set(ByVal Value As Boolean)
            Win.MiriBex.ExecuteSucceed = Value
        End Set
    End Property

    ''' <summary>
    ''' Fixes the three trailing arguments of Win.MiriBex.DisableBill at True, True and Nothing.
    ''' Returns Boolean for a single bill, while the Grid and DataTable overloads return Integer.
    ''' </summary>
    Public Function DisableBill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True) As Boolean
        Return Win.MiriBex.DisableBill(TemplateID, BillID, Prompt, True, True, Nothing)
    End Function
    ''' <summary>
    ''' By default only the selected grid rows are processed, because OnlySelectRow defaults to
    ''' True.
    ''' </summary>
    Public Function DisableBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return Win.MiriBex.DisableBill(TemplateID, Grid, OnlySelectRow)
    End Function

    Public Function DisableBill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return Win.MiriBex.DisableBill(TemplateID, dt)
    End Function

    ''' <summary>
    ''' Mirrors the single-bill DisableBill, with the same fixed True, True and Nothing arguments.
    ''' </summary>
    Public Function UnDisableBill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True) As Boolean
        Return Win.MiriBex.UnDisableBill(TemplateID, BillID, Prompt, True, True, Nothing)
    End Function

    Public Function UnDisableBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return Win.MiriBex.UnDisableBill(TemplateID, Grid, OnlySelectRow)
    End Function
    Public Function UnDisableBill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return Win.MiriBex.UnDisableBill(TemplateID, dt)
    End Function

    ''' <summary>
    ''' The number in the method name becomes the level argument. Here it is 1, so Check1Bill("T",
    ''' 5) forwards as ModCheck.CheckBill("T", 1, 5, Prompt, Nothing, AutoCommitTrans, True).
    ''' Check2Bill to Check4Bill differ only in that number.
    ''' </summary>
    Public Function Check1Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.CheckBill(TemplateID, 1, BillID, Prompt, Nothing, AutoCommitTrans, True)
    End Function

    ''' <summary>
    ''' Grid form, at level 1. The Integer result is whatever ModCheck.CheckBill returns for the
    ''' grid rows.
    ''' </summary>
    Public Function Check1Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.CheckBill(TemplateID, 1, Grid, OnlySelectRow)
    End Function

    Public Function Check1Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.CheckBill(TemplateID, 1, dt)
    End Function

    ''' <summary>
    ''' ModCheck.UnCheckBill takes AutoCommitTrans straight after Prompt, with Nothing last.
    ''' ModCheck.CheckBill puts Nothing before AutoCommitTrans. Keep these orders apart when editing
    ''' any numbered overload.
    ''' </summary>
    Public Function UnCheck1Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.UnCheckBill(TemplateID, 1, BillID, Prompt, AutoCommitTrans, True, Nothing)
    End Function

    Public Function UnCheck1Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 1, Grid, OnlySelectRow)
    End Function

    Public Function UnCheck1Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 1, dt)
    End Function

    ''' <summary>
    ''' Level 2 version of Check1Bill. The arguments forwarded are otherwise the same.
    ''' </summary>
    Public Function Check2Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.CheckBill(TemplateID, 2, BillID, Prompt, Nothing, AutoCommitTrans, True)
    End Function

    Public Function Check2Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.CheckBill(TemplateID, 2, Grid, OnlySelectRow)
    End Function

    Public Function Check2Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.CheckBill(TemplateID, 2, dt)
    End Function

    ''' <summary>
    ''' Level 2 uncheck, using the same argument order as UnCheck1Bill.
    ''' </summary>
    Public Function UnCheck2Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.UnCheckBill(TemplateID, 2, BillID, Prompt, AutoCommitTrans, True, Nothing)
    End Function

    Public Function UnCheck2Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 2, Grid, OnlySelectRow)
    End Function

    Public Function UnCheck2Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 2, dt)
    End Function

    ''' <summary>
    ''' Level 3 version, forwarded exactly as at levels 1 and 2.
    ''' </summary>
    Public Function Check3Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.CheckBill(TemplateID, 3, BillID, Prompt, Nothing, AutoCommitTrans, True)
    End Function

    Public Function Check3Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.CheckBill(TemplateID, 3, Grid, OnlySelectRow)
    End Function

    Public Function Check3Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.CheckBill(TemplateID, 3, dt)
    End Function

    ''' <summary>
    ''' Level 3 uncheck.
    ''' </summary>
    Public Function UnCheck3Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.UnCheckBill(TemplateID, 3, BillID, Prompt, AutoCommitTrans, True, Nothing)
    End Function

    Public Function UnCheck3Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 3, Grid, OnlySelectRow)
    End Function

    Public Function UnCheck3Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 3, dt)
    End Function

    ''' <summary>
    ''' Level 4 version. No numbered overload exists above level 4, so higher levels must go through
    ''' CheckBill with an explicit Level.
    ''' </summary>
    Public Function Check4Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.CheckBill(TemplateID, 4, BillID, Prompt, Nothing, AutoCommitTrans, True)
    End Function

    Public Function Check4Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.CheckBill(TemplateID, 4, Grid, OnlySelectRow)
    End Function

    Public Function Check4Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.CheckBill(TemplateID, 4, dt)
    End Function

    ''' <summary>
    ''' Level 4 uncheck.
    ''' </summary>
    Public Function UnCheck4Bill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.UnCheckBill(TemplateID, 4, BillID, Prompt, AutoCommitTrans, True, Nothing)
    End Function

    Public Function UnCheck4Bill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 4, Grid, OnlySelectRow)
    End Function

    Public Function UnCheck4Bill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return ModCheck.UnCheckBill(TemplateID, 4, dt)
    End Function

    ''' <summary>
    ''' Works from an open bill form rather than a TemplateID and BillID. An empty string and False
    ''' are passed in the positions after Level and after Nothing, and True is passed twice at the
    ''' end.
    ''' </summary>
    Public Function CheckBill(ByVal Form As BillManagerForm, ByVal Level As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.CheckBill(Form, Level, "", Prompt, Nothing, False, AutoCommitTrans, True, True)
    End Function

    ''' <summary>
    ''' Same as CheckNBill, but the level comes from the caller. For example, CheckBill("T", 2, 5)
    ''' forwards exactly as Check2Bill("T", 5) does.
    ''' </summary>
    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.CheckBill(TemplateID, Level, BillID, Prompt, Nothing, AutoCommitTrans, True)
    End Function

    ''' <summary>
    ''' The level-parameter Grid and DataTable overloads forward to Win.MiriBex.CheckBill. The
    ''' numbered Check1Bill to Check4Bill Grid and DataTable overloads forward to
    ''' ModCheck.CheckBill instead, so the two routes are separate calls.
    ''' </summary>
    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return Win.MiriBex.CheckBill(TemplateID, Level, Grid, OnlySelectRow)
    End Function

    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal dt As DataTable) As Integer
        Return Win.MiriBex.CheckBill(TemplateID, Level, dt)
    End Function

    ''' <summary>
    ''' PromptMsg is passed on as the caller's own variable. If Win.MiriBex.CheckBill writes a
    ''' message through a ByRef parameter, that message reaches the caller.
    ''' </summary>
    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal BillID As Integer, ByVal CheckComment As String, ByVal IsReturn As Boolean, ByRef PromptMsg As String) As Boolean
        Return Win.MiriBex.CheckBill(TemplateID, Level, BillID, CheckComment, IsReturn, PromptMsg)
    End Function

    ''' <summary>
    ''' The form overload has a different argument shape from the form CheckBill. After Level come
    ''' Prompt, True, AutoCommitTrans, True and Nothing.
    ''' </summary>
    Public Function UnCheckBill(ByVal Form As BillManagerForm, ByVal Level As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.UnCheckBill(Form, Level, Prompt, True, AutoCommitTrans, True, Nothing)
    End Function

    ''' <summary>
    ''' Same argument order as the numbered UnCheck overloads, with the level supplied by the
    ''' caller.
    ''' </summary>
    Public Function UnCheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True) As Boolean
        Return ModCheck.UnCheckBill(TemplateID, Level, BillID, Prompt, AutoCommitTrans, True, Nothing)
    End Function
    ''' <summary>
    ''' Like CheckBill, the level-parameter Grid and DataTable forms use
    ''' Win.MiriBex.UnCheckBill. The numbered UnCheck overloads use ModCheck.UnCheckBill.
    ''' </summary>
    Public Function UnCheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return Win.MiriBex.UnCheckBill(TemplateID, Level, Grid, OnlySelectRow)
    End Function
    Public Function UnCheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal dt As DataTable) As Integer
        Return Win.MiriBex.UnCheckBill(TemplateID, Level, dt)
    End Function

    ''' <summary>
    ''' Fixes True, True and Nothing as the trailing arguments, as the single-bill DisableBill does.
    ''' </summary>
    Public Function DeleteBill(ByVal TemplateID As String, ByVal BillID As Integer, _
        Optional ByVal Prompt As Boolean = True) As Boolean
        Return Win.MiriBex.DeleteBill(TemplateID, BillID, Prompt, True, True, Nothing)
    End Function

    Public Function DeleteBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return Win.MiriBex.DeleteBill(TemplateID, Grid, OnlySelectRow)
    End Function

    Public Function DeleteBill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Return Win.MiriBex.DeleteBill(TemplateID, dt)
    End Function

    ''' <summary>
    ''' Each PrintBill overload first asks EasyUser.CheckEnabledBillCommand whether cmdPrint is
    ''' enabled for the template, and stops if it is not. A Form of Nothing fails on Form.TemplateID
    ''' before that check can run.
    ''' </summary>
    Public Sub PrintBill(ByVal Form As BillManagerForm, ByVal Preview As Boolean, Optional ByVal DefaultFormatID As String = Nothing)
        If Not EasyUser.CheckEnabledBillCommand(Form.TemplateID, "cmdPrint", True, Nothing, 0) Then Exit Sub
        Win.MiriBex.PrintBill(Form, Preview, DefaultFormatID, True, True)
    End Sub
    ''' <summary>
    ''' IIf maps Preview to an export type: True gives ExportTypeEnum.Preview and False gives
    ''' ExportTypeEnum.Print. It is followed by True and an empty file name.
    ''' </summary>
    Public Sub PrintBill(ByVal Form As BillManagerForm, ByVal FormatID As String, ByVal Preview As Boolean)
        If Not EasyUser.CheckEnabledBillCommand(Form.TemplateID, "cmdPrint", True, Nothing, 0) Then Exit Sub
        Win.MiriBex.PrintBill(Form, FormatID, IIf(Preview, ExportTypeEnum.Preview, ExportTypeEnum.Print), True, "")
    End Sub
    ''' <summary>
    ''' When the cmdPrint check fails, Exit Function returns the Integer default, so the caller gets
    ''' 0 without anything being printed.
    ''' </summary>
    Public Function PrintBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True, Optional ByVal DefaultFormatID As String = Nothing, Optional ByVal FastReturnDefaultFormat As Boolean = True) As Integer
        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdPrint", True, Nothing, 0) Then Exit Function
        Return Win.MiriBex.PrintBill(TemplateID, Grid, OnlySelectedRow, DefaultFormatID, FastReturnDefaultFormat)
    End Function
    ''' <summary>
    ''' As in the Grid overload, a cmdPrint refusal returns 0.
    ''' </summary>
    Public Function PrintBill(ByVal TemplateID As String, ByVal dt As DataTable, Optional ByVal DefaultFormatID As String = Nothing, Optional ByVal FastReturnDefaultFormat As Boolean = True) As Integer
        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdPrint", True, Nothing, 0) Then Exit Function
        Return Win.MiriBex.PrintBill(TemplateID, dt, DefaultFormatID, FastReturnDefaultFormat)
    End Function

    ''' <summary>
    ''' Passes False and an empty file name in the positions that the ExportType overload below
    ''' fills from ShowSaveAsDialog and FileName.
    ''' </summary>
    Public Sub PrintBill(ByVal TemplateID As String, ByVal BillID As Integer, ByVal Preview As Boolean, Optional ByVal FormatID As String = Nothing)
        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdPrint", True, Nothing, 0) Then Exit Sub
        Win.MiriBex.PrintBill(TemplateID, BillID, FormatID, IIf(Preview, ExportTypeEnum.Preview, ExportTypeEnum.Print), _
        False, "")
    End Sub

    ''' <summary>
    ''' The general form lets the caller choose the export type, whether a save dialog is shown and
    ''' the target file name. It still requires cmdPrint to be enabled.
    ''' </summary>
    Public Sub PrintBill(ByVal TemplateID As String, ByVal BillID As Integer, ByVal ExportType As ExportTypeEnum, Optional ByVal FormatID As String = Nothing, Optional ByVal ShowSaveAsDialog As Boolean = True, Optional ByVal FileName As String = "")
        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdPrint", True, Nothing, 0) Then Exit Sub
        Win.MiriBex.PrintBill(TemplateID, BillID, FormatID, ExportType, ShowSaveAsDialog, FileName)
    End Sub
    Public Function ExportToPDF(ByVal Form As BillManagerForm, Optional ByVal FormatID As String = "", Optional ByVal ShowSaveAsDialog As Boolean = True, Optional ByVal FileName As String = "") As Boolean
        Return Win.MiriBex.ExportToPDF(Form, FormatID, ShowSaveAsDialog, FileName)
    End Function
    ''' <summary>
    ''' RelationTemplateID and RelationDataName are ByRef. A caller that passes its own variables
    ''' gets back whatever Win.MiriBex.IsHaveRelationBill writes into them. Disabled bills are left
    ''' out by default.
    ''' </summary>
    Public Function IsHaveRelationBill(ByVal TemplateID As String, ByVal BillID As Integer, _
        Optional ByRef RelationTemplateID As String = "", _
        Optional ByRef RelationDataName As String = "", _
        Optional ByVal IncludeDisabled As Boolean = False, _
        Optional ByVal ExcludeBillType() As String = Nothing) As Boolean
        Return Win.MiriBex.IsHaveRelationBill(TemplateID, BillID, RelationTemplateID, RelationDataName, IncludeDisabled, ExcludeBillType)
    End Function

    ''' <summary>
    ''' This is the default property, so an instance indexed by a form, such as obj(frm), yields a
    ''' Commands object. Each read builds a new Commands object with only Form set, so nothing
    ''' stored on one result carries over to the next read.
    ''' </summary>
    Default Public ReadOnly Property Commands(ByVal Form As BillManagerForm) As Commands
        Get
            Dim objCommands As New Commands
            objCommands.Form = Form
            Return objCommands
        End Get
    End Property
    ''' <summary>
    ''' As with Commands, each read returns a fresh wrapper bound only to the given list form.
    ''' </summary>
    Public ReadOnly Property BillListCommands(ByVal Form As BillListForm) As BillListCommands
        Get
            Dim objBillListCommands As New BillListCommands
            objBillListCommands.Form = Form
            Return objBillListCommands
        End Get
    End Property
    Public ReadOnly Property CustomDataListCommands(ByVal Form As CustomDataListForm) As CustomDataListCommands
        Get
            Dim objCustomDataListCommands As New CustomDataListCommands
            objCustomDataListCommands.Form = Form
            Return objCustomDataListCommands
        End Get
    End Property

    ''' <summary>
    ''' The getter reads the stbHelp control's text directly. The setter goes through the form's
    ''' StatusBarHelpText property, so any logic in that property runs only on writes.
    ''' </summary>
    Public Property StatusBarHelpText(ByVal Form As BillManagerForm) As String
        Get
            Return Form.stbHelp.Text
        End Get
        Set(ByVal Value As String)
            Form.StatusBarHelpText = Value
        End Set
    End Property
    ''' <summary>
    ''' Same split as the help text: reads come from stbState.Text and writes go through
    ''' StatusBarStateText. Which StatusBarStatusText overload runs depends on the static type of
    ''' the form argument.
    ''' </summary>
    Public Property StatusBarStatusText(ByVal Form As BillManagerForm) As String
        Get
            Return Form.stbState.Text
        End Get
        Set(ByVal Value As String)
            Form.StatusBarStateText = Value
        End Set
    End Property
    ''' <summary>
    ''' For the selection forms, both read and write act directly on stbState.Text.
    ''' </summary>
    Public Property StatusBarStatusText(ByVal Form As frmSelBill) As String
        Get
            Return Form.stbState.Text
        End Get
        Set(ByVal Value As String)
            Form.stbState.Text = Value
        End Set
    End Property

    Public Property StatusBarStatusText(ByVal Form As frmSelBillDetail) As String
        Get
            Return Form.stbState.Text
        End Get
        Set(ByVal Value As String)
            Form.stbState.Text = Value
        End Set
    End Property
    Public Property StatusBarStatusText(ByVal Form As frmSelCustomData) As String
        Get
            Return Form.stbState.Text
        End Get
        Set(ByVal Value As String)
            Form.stbState.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The DataTable overloads insert an extra False before RaiseItemChanged when they forward. The
    ''' SourceString overloads pass RaiseItemChanged directly after OverWriterExists.
    ''' </summary>
    Public Sub FillGrid(ByVal dw As BillDataWindow, ByVal Grid As EasyGrid, ByVal dt As DataTable, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Win.MiriBex.FillGrid(dw, Grid, dt, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, False, RaiseItemChanged)
    End Sub
    Public Sub FillGrid(ByVal dw As BillDataWindow, ByVal Grid As EasyGrid, ByVal SourceString As String, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Win.MiriBex.FillGrid(dw, Grid, SourceString, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, RaiseItemChanged)
    End Sub
    ''' <summary>
    ''' Loads the source rows by query ID and SourceStyle, optionally narrowed by AttachFilter, then
    ''' fills the grid. A GridID of 0 is forwarded unchanged.
    ''' </summary>
    Public Sub FillGrid(ByVal dw As BillDataWindow, ByVal Grid As EasyGrid, ByVal QueryID As String, ByVal SourceStyle As Win.EasyWhere.QueryTypeEnum, Optional ByVal GridID As Integer = 0, Optional ByVal AttachFilter As String = Nothing, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Win.MiriBex.FillGrid(dw, Grid, QueryID, SourceStyle, GridID, AttachFilter, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, RaiseItemChanged)
    End Sub
    ''' <summary>
    ''' Same as the data-window overload above but without a BillDataWindow, forwarded to the
    ''' matching grid-only Win.MiriBex.FillGrid.
    ''' </summary>
    Public Sub FillGrid(ByVal Grid As EasyGrid, ByVal dt As DataTable, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Win.MiriBex.FillGrid(Grid, dt, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, False, RaiseItemChanged)
    End Sub
    Public Sub FillGrid(ByVal Grid As EasyGrid, ByVal SourceString As String, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Win.MiriBex.FillGrid(Grid, SourceString, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, RaiseItemChanged)
    End Sub
    Public Sub FillGrid(ByVal Grid As EasyGrid, ByVal QueryID As String, ByVal SourceStyle As Win.EasyWhere.QueryTypeEnum, Optional ByVal GridID As Integer = 0, Optional ByVal AttachFilter As String = Nothing, Optional ByVal NotFillCols As String = Nothing, Optional ByVal FillByRelSrcField As Boolean = True, Optional ByVal CheckExistsByUnique As Boolean = False, Optional ByVal OverWriterExists As Boolean = False, Optional ByVal RaiseItemChanged As Boolean = True)
        Win.MiriBex.FillGrid(Grid, QueryID, SourceStyle, GridID, AttachFilter, NotFillCols, FillByRelSrcField, CheckExistsByUnique, OverWriterExists, RaiseItemChanged)
    End Sub
    ''' <summary>
    ''' Typed as Object, so any value is accepted here. It is stored in Win.MiriBex rather than in
    ''' this instance.
    ''' </summary>
    Public Property MdiParent() As Object
        Get
            Return Win.MiriBex.MdiParent
        End Get
        Set(ByVal Value As Object)
            Win.MiriBex.MdiParent = Value
        End Set
    End Property
    ''' <summary>
    ''' The label set here is held in Win.MiriBex. Code that reads Win.MiriBex.StatusBarStatePanel
    ''' therefore gets the label set through any instance.
    ''' </summary>
    Public Property StatusBarStatePanel() As System.Windows.Forms.ToolStripStatusLabel
        Get
            Return Win.MiriBex.StatusBarStatePanel
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripStatusLabel)
            Win.MiriBex.StatusBarStatePanel = Value
        End Set
    End Property

    Public Property StatusBarHelpPanel() As System.Windows.Forms.ToolStripStatusLabel
        Get
            Return Win.MiriBex.StatusBarHelpPanel
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripStatusLabel)
            Win.MiriBex.StatusBarHelpPanel = Value
        End Set
    End Property

    Public Function GetCustomPrintDataWindow(ByVal FormatID As String) As DataWindow
        Return Win.MiriBex.GetCustomPrintDataWindow(FormatID)
    End Function
    ''' <summary>
    ''' Forwards to the same Win.MiriBex.GetPrintDataWindow as GetPrintDataWindow below, but takes
    ''' the class as a raw Int16 instead of PrintTemplateClassEnum.
    ''' </summary>
    Public Function GetCustomPrintDataWindow(ByVal [Class] As Int16, ByVal ParentID As String, ByVal FormatID As String) As DataWindow
        Return Win.MiriBex.GetPrintDataWindow([Class], ParentID, FormatID)
    End Function
    Public Function GetPrintDataWindow(ByVal [Class] As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String) As DataWindow
        Return Win.MiriBex.GetPrintDataWindow([Class], ParentID, FormatID)
    End Function
    ''' <summary>
    ''' Passes Nothing as the manager-form data window, so only the print data window is supplied.
    ''' </summary>
    Public Sub SetFormatPrintData(ByVal dw As DataWindow)
        Win.MiriBex.SetPrintData(Nothing, dw)
    End Sub
    Public Sub SetFormatPrintData(ByVal ManagerForm_dw As DataWindow, ByVal Print_dw As DataWindow)
        Win.MiriBex.SetPrintData(ManagerForm_dw, Print_dw)
    End Sub
    ''' <summary>
    ''' Takes its data from a single DataRow and forwards to SetPrintDataForDataRow rather than
    ''' SetPrintData.
    ''' </summary>
    Public Sub SetFormatPrintData(ByVal drSrc As DataRow, ByVal dw As DataWindow)
        Win.MiriBex.SetPrintDataForDataRow(drSrc, dw)
    End Sub

    Public Sub PrintMultiColumnPrintData(ByVal [Class] As PrintTemplateClassEnum, ByVal QueryID As String, ByVal FormatID As String, ByVal SrcGrid As EasyGrid, ByVal DataColumns As Integer, ByVal PreviewPrompt As Boolean)
        Win.MiriBex.PrintMultiColumnPrintData([Class], QueryID, FormatID, SrcGrid, DataColumns, PreviewPrompt)
    End Sub

    ''' <summary>
    ''' Write-only: the class can set the form's CommandPrompt flag but never reads it back.
    ''' </summary>
    Public WriteOnly Property CommandPrompt(ByVal Form As BillManagerForm) As Boolean
        Set(ByVal Value As Boolean)
            Form.CommandPrompt = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared, so it can be called without an instance. It reads whatever CnnMain holds at call
    ''' time, for example a connection assigned earlier through Connection or ConnectionMain on any
    ''' instance.
    ''' </summary>
    Public Shared Function GetServerFileBytes(ByVal FileName As String) As Byte()
        Return EasyFC.GetServerFileBytes(CnnMain, FileName)
    End Function
    ''' <summary>
    ''' Reads a stored default for a base field, keyed by template and field name.
    ''' SaveBaseDefaultValue below writes the same kind of value.
    ''' </summary>
    Public Function ReadBaseDefaultValue(ByVal TemplateID As String, ByVal FieldName As String) As String
        Return Win.MiriBex.ReadBaseDefaultValue(TemplateID, FieldName)
    End Function
    Public Sub SaveBaseDefaultValue(ByVal TemplateID As String, ByVal FieldName As String, ByVal DefaultValue As String)
        Win.MiriBex.SaveBaseDefaultValue(TemplateID, FieldName, DefaultValue)
    End Sub

    ''' <summary>
    ''' Grid-column defaults are keyed by GridID as well as by template and field.
    ''' </summary>
    Public Function ReadGridColDefaultValue(ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String) As String
        Return Win.MiriBex.ReadGridColDefaultValue(TemplateID, GridID, FieldName)
    End Function
    Public Sub SaveGridColDefaultValue(ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String, ByVal DefaultValue As String)
        Win.MiriBex.SaveGridColDefaultValue(TemplateID, GridID, FieldName, DefaultValue)
    End Sub

    ''' <summary>
    ''' No As clause is given, so the function returns Object with whatever
    ''' Win.MiriBex.GetBaseDefaultSaveValue produces.
    ''' </summary>
    Public Function GetBaseDefaultSaveValue(ByVal TemplateID As String, ByVal FieldName As String)
        Return Win.MiriBex.GetBaseDefaultSaveValue(TemplateID, FieldName)
    End Function
    Public Sub ImportData(ByVal TemplateID As String)
        Win.MiriBex.ImportData(TemplateID)
    End Sub
    Public Sub ImportData(ByVal TemplateID As String, ByVal DefaultGridName As String)
        Win.MiriBex.ImportData(TemplateID, DefaultGridName)
    End Sub
    ''' <summary>
    ''' Passes an empty string for the target column names, so only the captions are supplied.
    ''' </summary>
    Public Sub ImportGridData(ByVal Grid As EasyGrid, ByVal TargetColCaptions As String)
        Win.MiriBex.ImportGridData(Grid, TargetColCaptions, "")
    End Sub
    Public Sub ImportGridData(ByVal Grid As EasyGrid, ByVal TargetColCaptions As String, ByVal TargetColNames As String)
        Win.MiriBex.ImportGridData(Grid, TargetColCaptions, TargetColNames)
    End Sub
    ''' <summary>
    ''' Runs the named command on the given form itself. It does not go through the Commands
    ''' wrapper.
    ''' </summary>
    Public Sub DoCommand(ByVal Form As BillManagerForm, ByVal CommandName As String)
        Form.DoCommand(CommandName)
    End Sub
    ''' <summary>
    ''' Returns the form's DataWindow1 object itself, so changes made through the result act on the
    ''' live form.
    ''' </summary>
    Public ReadOnly Property DataWindow(ByVal Form As BillManagerForm) As BillDataWindow
        Get
            Return Form.DataWindow1
        End Get
    End Property


End Class
