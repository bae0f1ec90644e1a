''' <summary>
''' Gives callers one object through which they set connection, user and window-hosting settings and
''' then open, add, edit, delete, restore, check, uncheck, select and export basic data records.
''' Nearly every method forwards straight to ModBase with some arguments fixed, so the real work
''' happens there; this class mainly decides how the manager form is shown and hosted. AppPath,
''' UserID, StatusBarStatePanel, MdiParent and the batch flags are read from and written to ModMain
''' or ModBase rather than held by the instance, and the Show methods consult MdiParent and
''' StatusBarStatePanel at the moment they run. GetItemClassID queries CnnMain directly, so a
''' connection must be assigned before it is called. The file also holds XlsBook, which reads
''' sheets, rows and cells from a spreadsheet through either the C1 Excel library or Excel
''' automation.
''' </summary>
Public Class EasyBase
    Public Sub New()

    End Sub
    ''' <summary>
    ''' 访问的数据库连接（可以是和系统主库的连接,也可以是和账套库的连接）
    ''' </summary>
    Public Property Connection() As Easy.Win.EasyDBConnection
        Get
            ' Reads back only CnnMain; once ConnectionAccount has been set to a different
            ' connection, this getter no longer reflects the account side.
            Return CnnMain
        End Get
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            ' Assigning here points both the main and the account connection at the same object;
            ' to use two different databases, set Connection first and then ConnectionAccount,
            ' because a later Connection assignment overwrites both.
            CnnMain = Value
            CnnAccount = Value
        End Set
    End Property
    Public Property ConnectionMain() As Easy.Win.EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            ' Changes only the main connection and leaves CnnAccount as it was; GetItemClassID
            ' below queries CnnMain.
            CnnMain = Value
        End Set
    End Property
    Public Property ConnectionAccount() As Easy.Win.EasyDBConnection
        Get
            Return CnnAccount
        End Get
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            ' Sets only the account connection; the Connection getter never returns this value.
            CnnAccount = Value
        End Set
    End Property

    Public Property EventHandler() As EventHandler
        Get
            Return IEventHandler
        End Get
        Set(ByVal Value As EventHandler)
            IEventHandler = Value
        End Set
    End Property
    Public Property AppPath() As String
        Get
            ' Both accessors go straight to ModMain.AppPath, so the value is not stored by this
            ' property and a change made elsewhere through ModMain is seen here.
            Return ModMain.AppPath
        End Get
        Set(ByVal Value As String)
            ModMain.AppPath = Value
        End Set
    End Property
    Public Property UserID() As Integer
        Get
            ' Backed by ModMain.UserID in the same way as AppPath.
            Return ModMain.UserID
        End Get
        Set(ByVal Value As Integer)
            ModMain.UserID = Value
        End Set
    End Property
    Public ReadOnly Property BatchProcessing() As Boolean
        Get
            ' Read-only view of ModBase's batch state; of the three batch members only
            ' CancelBatchProcess can be written from here.
            Return ModBase.BatchProcessing
        End Get
    End Property
    ''' <summary>
    ''' 判断在批处理中，是否正在处理批处理中的第一笔
    ''' </summary>
    Public ReadOnly Property BatchProcessFirst() As Boolean
        Get
            Return ModBase.BatchProcessFirst
        End Get
    End Property
    ''' <summary>
    ''' 设置是否取消批处理
    ''' </summary>
    Public Property CancelBatchProcess() As Boolean
        Get
            Return ModBase.CancelBatchProcess
        End Get
        Set(ByVal Value As Boolean)
            ' Writing True sets the flag in ModBase; nothing here clears it again, so resetting it
            ' is left to the caller or to ModBase.
            ModBase.CancelBatchProcess = Value
        End Set
    End Property
#Region "基础服务"
    ''' <summary>
    ''' 打开基础资料管理界面(系统的开放接口)
    ''' </summary>
    Public Sub Show(Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless)
        ' When ClientSN is empty and CheckEnabled returns zero or more, an FrmAbout dialog is
        ' shown modally and disposed before the manager form is created; a negative result skips
        ' the dialog.
        If EasyUser.ClientSN = "" Then
            If EasyUser.CheckEnabled >= 0 Then
                Dim frm As New FrmAbout
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            End If
        End If
        Dim frm1 As New BaseManagerForm
        ' Modeless path: a Form held in MdiParent becomes the MDI parent of the new window; any
        ' other non-Nothing MdiParent is handed to the Show(Object) overload, which can embed the
        ' form, and this call returns early.
        If Modal = FormShowConstants.vbModeless Then
            If Not Me.MdiParent Is Nothing Then
                If TypeOf Me.MdiParent Is Form Then
                    frm1.MdiParent = CType(Me.MdiParent, Form)
                Else
                    ' MdiParent is typed Object, so this binds to Show(Owner As Object) rather
                    ' than to this overload; that overload repeats the ClientSN check and creates
                    ' its own BaseManagerForm.
                    Me.Show(Me.MdiParent)
                    Exit Sub
                End If
            End If
            frm1.Show()
        Else
            ' The modal path ignores MdiParent; ShowDialog blocks until the window closes, and the
            ' form is disposed here because a form shown with ShowDialog is not disposed
            ' automatically on close.
            frm1.ShowDialog()
            frm1.Dispose()
            frm1 = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 打开基础资料管理界面(系统的开放接口)
    ''' </summary>
    Public Sub Show(ByVal Owner As Object)
        If EasyUser.ClientSN = "" Then
            If EasyUser.CheckEnabled >= 0 Then
                Dim frm As New FrmAbout
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            End If
        End If
        Dim frm1 As New BaseManagerForm
        ' With no owner the form opens as an ordinary top-level window.
        If Owner Is Nothing Then
            frm1.Show()
        Else
            ' Kept off the taskbar because every branch below attaches the form to the owner or
            ' embeds it.
            frm1.ShowInTaskbar = False
            If TypeOf (Owner) Is Form Then
                ' A Form owner makes frm1 an owned window, which stays above its owner and is
                ' minimised and closed along with it.
                frm1.Show(CType(Owner, Form))
            ElseIf TypeOf (Owner) Is Panel Then
                ' Windows Forms refuses to add a top-level Form to another control's Controls
                ' collection, so TopLevel must be cleared before the Add below; Dock Fill makes it
                ' take the whole panel, and Controls is resolved late-bound because Owner is typed
                ' Object.
                frm1.TopLevel = False
                frm1.Dock = DockStyle.Fill
                frm1.Show()
                Owner.Controls.Add(frm1)
            Else
                ' Any other owner is assumed to expose a TabPages collection and is called
                ' late-bound, so a type without one fails at run time. When StatusBarStatePanel is
                ' configured the form's whole status strip is hidden; otherwise only the client,
                ' account and user labels are hidden.
                If Not Me.StatusBarStatePanel Is Nothing Then
                    frm1.StatusStrip1.Visible = False
                Else
                    frm1.stbClientName.Visible = False
                    frm1.stbAccountName.Visible = False
                    frm1.stbUserName.Visible = False
                End If
                Owner.TabPages.Add(frm1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 新增一个节点类别,比如:商品类别，客户类别...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ParentID">上级编号,如果在根节点下新增ParentID为0</param>
    ''' <returns>返回新增后的节点ItemID</returns>
    Public Function BasicNodeAdd(ByVal ItemClassID As String, ByVal ParentID As Integer) As Integer
        Return ModBase.BasicNodeAdd(ItemClassID, ParentID)
    End Function
    ''' <summary>
    ''' 编辑一个节点类别,比如:商品类别，客户类别...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">节点编号</param>
    ''' <returns>是否编辑成功</returns>
    Public Function BasicNodeEdit(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        Return ModBase.BasicNodeEdit(ItemClassID, ItemID)
    End Function
    ''' <summary>
    ''' 删除一个节点类别(只能单个删除,不能批量删除),比如:商品类别，客户类别...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">节点编号</param>
    Public Function BasicNodeDelete(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        ' The trailing True is fixed, so callers of this class cannot pass any other value for it.
        Return ModBase.BasicNodeDelete(ItemClassID, ItemID, True)
    End Function
    ''' <summary>
    ''' 新增一个基础资料项,比如:商品资料，客户资料...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ParentID">上级编号,如果在根节点下新增ParentID为0</param>
    ''' <param name="RecLocateGrid">新增完后自动定位到的表格,需配合ModBase.RecLocateAtEditAdd使用,该参数可以为Nothing</param>
    ''' <returns>返回新增后的基础资料项ItemID</returns>
    Public Function BasicItemAdd(ByVal ItemClassID As String, ByVal ParentID As Integer, Optional ByVal RecLocateGrid As EasyGrid = Nothing, Optional ByVal InitParas As Easy.Win.EasyWhere.InitParas = Nothing) As Integer
        ' Forwards the optional grid and InitParas unchanged and always adds True as the fourth
        ' argument; a Nothing grid is allowed.
        Return ModBase.BasicItemAdd(ItemClassID, ParentID, RecLocateGrid, True, InitParas)
    End Function
    Public Function BasicItemAdd(ByVal ItemClassID As String, ByVal ParentID As Integer, ByVal FormBound As Object) As Integer
        ' Makes the same call as the first overload with no grid and no InitParas.
        Return ModBase.BasicItemAdd(ItemClassID, ParentID, Nothing, True, Nothing)
    End Function
    ''' <summary>
    ''' 编辑一个基础资料项,比如:商品资料，客户资料...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">编辑的记录编号</param>
    ''' <param name="SingleRecord">是否单笔的编辑窗口,Default False</param>
    ''' <param name="RecLocateGrid">新增完后自动定位到的表格,需配合ModBase.RecLocateAtEditAdd使用,如果为单笔的编辑窗口该参数可以省略,该参数可以为Nothing</param>
    Public Function BasicItemEdit(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal RecLocateGrid As EasyGrid = Nothing, Optional ByVal SingleRecord As Boolean = False) As Boolean
        Return ModBase.BasicItemEdit(ItemClassID, ItemID, RecLocateGrid, SingleRecord, True)
    End Function
    Public Function BasicItemEdit(ByVal ItemClassID As String, ByVal ItemID As Integer, ByVal FormBound As Object, Optional ByVal SingleRecord As Boolean = False) As Boolean
        ' Same call as the grid overload with Nothing in place of the grid, so no table is given
        ' for relocation after the edit.
        Return ModBase.BasicItemEdit(ItemClassID, ItemID, Nothing, SingleRecord, True)
    End Function
    ''' <summary>
    ''' 查看报表（基础资料模板报表）内容
    ''' </summary>
    Public Sub BasicItemShow(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal TemplateID As String = Nothing, Optional ByVal AllowShowDetail As Boolean = True, Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless, Optional ByVal Owner As Form = Nothing)
        ' Always passes Nothing for the bounds and a sizable border; the caller's Modal value and
        ' Owner are forwarded.
        ModBase.BasicItemShow(ItemClassID, ItemID, TemplateID, AllowShowDetail, Modal, Owner, Nothing, System.Windows.Forms.FormBorderStyle.Sizable)
    End Sub
    Public Function BasicItemShow(ByVal ItemClassID As String, ByVal ItemID As Integer, ByVal FormBound As Object, ByVal FormBorderStyle As System.Windows.Forms.FormBorderStyle, ByVal Owner As Form, Optional ByVal TemplateID As String = Nothing, Optional ByVal AllowShowDetail As Boolean = True) As Form
        ' Forces modal display, forwards the caller's FormBound and FormBorderStyle, and returns
        ' the Form that ModBase produces.
        Return ModBase.BasicItemShow(ItemClassID, ItemID, TemplateID, AllowShowDetail, FormShowConstants.vbModal, Owner, FormBound, FormBorderStyle)
    End Function
    ''' <summary>
    ''' 删除一个基础资料项,比如:商品资料，客户资料...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">删除的记录编号</param>
    ''' <param name="LogicDelete">是否逻辑删除,一般单个资料删除都是逻辑删除和ModBase.BasicItemDelete(ByVal ItemClassID As String, ByVal LogicDelete As Boolean, ByVal Grid As EasyGrid, ByVal OnlySelectRow As Boolean) As Integer不同:指删除后用ModBase.BasicItemUnDelete还能恢复,物理删除彻底删除</param>
    ''' <param name="Prompt">是否显示提示信息,Default 为 True</param>
    ''' <returns>是否删除成功</returns>
    Public Function BasicItemDelete(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal LogicDelete As Boolean = False, Optional ByVal Prompt As Boolean = True) As Boolean
        ' LogicDelete defaults to False, so a call that omits it asks for a physical delete;
        ' callers wanting a delete that BasicItemUnDelete can restore must pass True explicitly.
        Return ModBase.BasicItemDelete(ItemClassID, ItemID, LogicDelete, Prompt, True)
    End Function
    ''' <summary>
    ''' 删除一个或多个基础资料项(只能指定表格删除),比如:商品资料，客户资料...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="LogicDelete">是否逻辑删除,一般单个资料删除都是逻辑删除和方法BasicItemDelete(ByVal ItemClassID As String, ByVal ItemID As Integer, ByVal Prompt As Boolean) As Boolean不同:指删除后用BasicItemUnDelete还能恢复,物理删除彻底删除</param>
    ''' <param name="Grid">表格,即从此表格删除资料</param>
    ''' <param name="OnlySelectRow">是否只有选中行才算删除行,如果为False所有表格行都有效</param>
    ''' <returns>删除记录数</returns>
    Public Function BasicItemDelete(ByVal ItemClassID As String, ByVal LogicDelete As Boolean, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModBase.BasicItemDelete(ItemClassID, LogicDelete, Grid, OnlySelectRow)
    End Function
    ''' <summary>
    ''' 删除一个或多个基础资料项(不通过表格而直接传参数要删除的记录DataTable),比如:商品资料，客户资料...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="LogicDelete">是否逻辑删除,一般单个资料删除都是逻辑删除和方法BasicItemDelete(ByVal ItemClassID As String, ByVal ItemID As Integer, ByVal Prompt As Boolean) As Boolean不同:指删除后用BasicItemUnDelete还能恢复,物理删除彻底删除</param>
    ''' <param name="dt">必须至少包含一个列：FItemID(Primary Key)和其他列至少包含要删除的数据表里面的列,如果包含FLock则不删除加锁,各条数据版本不一致的行</param>
    ''' <returns>删除记录数</returns>
    Public Function BasicItemDelete(ByVal ItemClassID As String, ByVal LogicDelete As Boolean, ByVal dt As DataTable) As Integer
        ' Rows are taken from dt directly, so the grid selection rules of the previous overload do
        ' not apply; dt must carry the FItemID column.
        Return ModBase.BasicItemDelete(ItemClassID, LogicDelete, dt)
    End Function
    ''' <summary>
    ''' 恢复一个删除的基础资料项
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">删除的记录编号</param>
    ''' <returns>是否恢复成功</returns>
    Public Function BasicItemUnDelete(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        Return ModBase.BasicItemUnDelete(ItemClassID, ItemID)
    End Function
    ''' <summary>
    ''' 恢复多个删除的基础资料项
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="Grid">表格,即从此表格恢复删除的基础资料项</param>
    ''' <param name="OnlySelectRow">是否只有选中行才算删除行,如果为False所有表格行都有效</param>
    ''' <returns>恢复的记录数</returns>
    Public Function BasicItemUnDelete(ByVal ItemClassID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModBase.BasicItemUnDelete(ItemClassID, Grid, OnlySelectRow)
    End Function
    ''' <summary>
    ''' 恢复多个删除的基础资料项(不通过表格而直接传参数要恢复的记录DataTable)
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="dt">必须至少包含一个列：FItemID(Primary Key)和其他列至少包含要删除的数据表里面的列,如果包含FLock则不删除加锁,各条数据版本不一致的行</param>
    ''' <returns>恢复的记录数</returns>
    Public Function BasicItemUnDelete(ByVal ItemClassID As String, ByVal dt As DataTable) As Integer
        Return ModBase.BasicItemUnDelete(ItemClassID, dt)
    End Function
    ''' <summary>
    ''' 传入审核一个基础资料项
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">审核的记录编号</param>
    ''' <returns>是否审核成功</returns>
    Public Function BasicItemCheck(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        ' Like the single-record add, edit and delete wrappers, this adds a fixed True; the grid
        ' and DataTable overloads of BasicItemCheck pass no such flag.
        Return ModBase.BasicItemCheck(ItemClassID, ItemID, True)
    End Function
    ''' <summary>
    ''' 传入审核多个基础资料项
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="Grid">表格,即从此表格审核基础资料项</param>
    ''' <param name="OnlySelectRow">是否只有选中行才算审核行,如果为False所有表格行都有效</param>
    ''' <returns>审核的记录数</returns>
    Public Function BasicItemCheck(ByVal ItemClassID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModBase.BasicItemCheck(ItemClassID, Grid, OnlySelectRow)
    End Function
    ''' <summary>
    ''' 传入审核多个基础资料项(不通过表格而直接传参数要审核的记录DataTable),比如:商品资料，客户资料...
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="dt">必须至少包含一个列：FItemID(Primary Key)和其他列至少包含要审核的数据表里面的列,如果包含FLock则不删除加锁,各条数据版本不一致的行</param>
    ''' <returns>审核的记录数</returns>
    Public Function BasicItemCheck(ByVal ItemClassID As String, ByVal dt As DataTable) As Integer
        Return ModBase.BasicItemCheck(ItemClassID, dt)
    End Function
    ''' <summary>
    ''' 反审核一个基础资料项
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">反审核的记录编号</param>
    ''' <returns>是否反审核成功</returns>
    Public Function BasicItemUnCheck(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        ' Unlike BasicItemCheck, the single-record uncheck sends no extra flag to ModBase.
        Return ModBase.BasicItemUnCheck(ItemClassID, ItemID)
    End Function
    ''' <summary>
    ''' 反审核多个基础资料项
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="Grid">表格,即从此表格反审核基础资料项</param>
    ''' <param name="OnlySelectRow">是否只有选中行才算反审核行,如果为False所有表格行都有效</param>
    ''' <returns>反审核的记录数</returns>
    Public Function BasicItemUnCheck(ByVal ItemClassID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectRow As Boolean = True) As Integer
        Return ModBase.BasicItemUnCheck(ItemClassID, Grid, OnlySelectRow)
    End Function
    ''' <summary>
    ''' 反审核多个基础资料项(不通过表格而直接传参数要反审核的记录DataTable)
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="dt">必须至少包含一个列：FItemID(Primary Key)和其他列至少包含要反审核的数据表里面的列,如果包含FLock则不删除加锁,各条数据版本不一致的行</param>
    ''' <returns>反审核的记录数</returns>
    Public Function BasicItemUnCheck(ByVal ItemClassID As String, ByVal dt As DataTable) As Integer
        Return ModBase.BasicItemUnCheck(ItemClassID, dt)
    End Function
    ''' <summary>
    ''' 导出基础资料模板报表到PDF
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ItemID">基础资料编号</param>
    ''' <param name="FormatID">模板格式名称</param>
    ''' <param name="FileName">文件名</param>
    Public Sub ExportToPDF(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal FormatID As String = "", Optional ByVal ShowSaveAsDialog As Boolean = True, Optional ByVal FileName As String = "")
        ' Routes through ModBase's print routine with the PDF export type; empty FormatID and
        ' FileName are passed on as they are.
        ModBase.PrintBasicItem(ItemClassID, ItemID, FormatID, Easy.Win.EasyPrint.ExportTypeEnum.PDF, ShowSaveAsDialog, FileName)
    End Sub
    Public Function AssistantItemAdd(ByVal TypeID As String) As Integer
        Return ModBase.AssistantItemAdd(TypeID)
    End Function
    Public Function AssistantItemEdit(ByVal ItemID As Integer) As Boolean
        Return ModBase.AssistantItemEdit(ItemID)
    End Function
    Public Function AssistantItemDelete(ByVal ItemID As Integer, Optional ByVal LogicDelete As Boolean = False) As Boolean
        ' As with BasicItemDelete, LogicDelete defaults to False, so omitting it requests a
        ' physical delete.
        Return ModBase.AssistantItemDelete(ItemID, LogicDelete, True)
    End Function
    Public Function AssistantItemUnDelete(ByVal ItemID As Integer) As Boolean
        Return ModBase.AssistantItemUnDelete(ItemID, True)
    End Function
#End Region
#Region "基础资料管理"
    ''' <summary>
    ''' 开启一个新的基础管理窗口，以标签一样的方式显示
    ''' </summary>
    ''' <param name="FixedAttachFilter">固定的附件过滤表达式，多个比如:[CustomerLevel]=1 and [Discount]>10 or [CustomerSaleID]=1</param>
    ''' <param name="TempAttachFilter">临时附件，类似Access查询方式</param>
    ''' <param name="LocationCode">表格定位的字段名称，多个用逗号</param>
    Public Sub BaseManager(ByVal TableName As String, Optional ByVal FixedAttachFilter As String = "", Optional ByVal TempAttachFilter As String = "", Optional ByVal LocationCode As String = "", Optional ByVal FormModal As FormShowConstants = FormShowConstants.vbModal, Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.None)
        ' Passes Nothing for the owner, project filter and bounds, a sizable border and True for
        ' the last two flags; FormModal defaults to vbModal.
        ModBase.BaseManager(TableName, FixedAttachFilter, TempAttachFilter, LocationCode, FormModal, Nothing, RetrieveAtOpen, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True)
    End Sub
    ''' <summary>
    ''' 在制定的容器控件中开起一个新的基础管理窗口
    ''' </summary>
    ''' <param name="FixedAttachFilter">固定的附件过滤表达式，多个比如:[CustomerLevel]=1 and [Discount]>10 or [CustomerSaleID]=1</param>
    ''' <param name="TempAttachFilter">临时附件，类似Access查询方式</param>
    ''' <param name="LocationCode">表格定位的字段名称，多个用逗号</param>
    Public Sub BaseManager(ByVal Owner As Object, ByVal TableName As String, Optional ByVal FixedAttachFilter As String = "", Optional ByVal TempAttachFilter As String = "", Optional ByVal LocationCode As String = "", Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.None)
        ' Same call as the overload above but with the caller's Owner and vbModal fixed.
        ModBase.BaseManager(TableName, FixedAttachFilter, TempAttachFilter, LocationCode, FormShowConstants.vbModal, Owner, RetrieveAtOpen, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True)
    End Sub
    Public Sub BaseManager(ByVal Owner As Object, ByVal FormModal As FormShowConstants, ByVal TableName As String, ByVal FilterProjID As String, Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.None)
        ' The only overload that forwards a FilterProjID; the two filter strings and the location
        ' string are sent empty.
        ModBase.BaseManager(TableName, "", "", "", FormModal, Owner, RetrieveAtOpen, FilterProjID, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True)
    End Sub
    Public Function BaseManager(ByVal Owner As Object, ByVal TableName As String, ByVal FormBound As Object, Optional ByVal Closable As Boolean = True, Optional ByVal ShowToolBar As Boolean = True, Optional ByVal ShowStatusBar As Boolean = True, Optional ByVal FixedAttachFilter As String = "", Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.Retrieve) As Form
        ' Returns the Form from ModBase and, unlike the other overloads, defaults RetrieveAtOpen
        ' to Retrieve and lets the caller choose Closable, toolbar and status bar visibility.
        Return ModBase.BaseManager(TableName, FixedAttachFilter, "", "", FormShowConstants.vbModal, Owner, RetrieveAtOpen, Nothing, FormBound, Closable, ShowToolBar, ShowStatusBar)
    End Function
    ''' <summary>
    ''' 选择基础资料列表
    ''' </summary>
    ''' <param name="FixedAttachFilter">固定的附件过滤表达式</param>
    ''' <param name="TempAttachFilter">比如:[FName] like '办公%'</param>
    Public Function BaseSelect(ByVal TableName As String, Optional ByVal FixedAttachFilter As String = "", Optional ByVal TempAttachFilter As String = "", Optional ByVal MultiSelect As Boolean = False, Optional ByVal LocationCode As String = "", Optional ByVal ManageEnable As Boolean = True, Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.None) As DataTable
        ' The final True is the CheckVisible value; the next overload differs only in letting the
        ' caller supply it.
        Return ModBase.BaseSelect(TableName, FixedAttachFilter, TempAttachFilter, MultiSelect, LocationCode, ManageEnable, FormShowConstants.vbModal, Nothing, RetrieveAtOpen, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True, Nothing, True)
    End Function
    Public Function BaseSelect(ByVal TableName As String, ByVal CheckVisible As Boolean, Optional ByVal FixedAttachFilter As String = "", Optional ByVal TempAttachFilter As String = "", Optional ByVal MultiSelect As Boolean = False, Optional ByVal LocationCode As String = "", Optional ByVal ManageEnable As Boolean = True, Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.None) As DataTable
        Return ModBase.BaseSelect(TableName, FixedAttachFilter, TempAttachFilter, MultiSelect, LocationCode, ManageEnable, FormShowConstants.vbModal, Nothing, RetrieveAtOpen, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True, Nothing, CheckVisible)
    End Function
    ''' <summary>
    ''' 弹出一个选择下拉列表
    ''' </summary>
    ''' <param name="FixedAttachFilter">固定的附件过滤表达式</param>
    ''' <param name="TempAttachFilter">比如:[FName] like '办公%'</param>
    ''' <param name="DefaultValue">默认值,缺省值的ItemID</param>
    ''' <param name="ColumnInfo">用回车隔开的多行文本，每行中|前面是名称，后面是宽度</param>
    Public Function BaseSelectSingle(ByVal TableName As String, Optional ByVal FixedAttachFilter As String = "", Optional ByVal TempAttachFilter As String = "", Optional ByVal DefaultValue As Integer = 0, Optional ByVal DataName As String = Nothing, Optional ByVal ManageEnable As Boolean = True, Optional ByVal ColumnInfo As String = "") As Integer
        Return ModBase.BaseSelectSingle(TableName, FixedAttachFilter, TempAttachFilter, DefaultValue, DataName, ManageEnable, ColumnInfo)
    End Function
#End Region
#Region "节点字典资料的处理"
    ''' <summary>
    ''' 节点字典资料的管理
    ''' </summary>
    ''' <param name="TableName">表名称</param>
    Public Sub NodeKeyManager(ByVal TableName As String, Optional ByVal Multi As Boolean = False)
        ModBase.NodeKeyManager(TableName, Multi)
    End Sub
    ''' <summary>
    ''' 选择节点数据返回一个包含FNodekey的ADO数据表
    ''' </summary>
    ''' <param name="TableName">表名称</param>
    ''' <remarks>缺省情况下不可选上级节点，必须选明细数据</remarks>
    Public Function NodeKeySelect(ByVal TableName As String, Optional ByVal MustSelLeaf As Boolean = False, Optional ByVal ManageEnable As Boolean = True) As DataTable
        ' A fixed False is sent as the fourth argument; MustSelLeaf defaults to False, so unless
        ' the caller passes True the selection is not limited to leaf nodes.
        Return ModBase.NodeKeySelect(TableName, MustSelLeaf, ManageEnable, False)
    End Function
#End Region
    Public Function GetBasicSQL(ByVal ItemClassID As String, Optional ByVal ExceptImageColumn As Boolean = True) As String
        ' Has no connection argument, while the next overload lets the caller name the connection;
        ' both send False for the two trailing options.
        Return ModBase.GetBasicSQL(ItemClassID, ExceptImageColumn, False, False)
    End Function
    Public Function GetBasicSQL(ByVal Cnn As Win.EasyDBConnection, ByVal ItemClassID As String, Optional ByVal ExceptImageColumn As Boolean = True) As String
        Return ModBase.GetBasicSQL(Cnn, ItemClassID, ExceptImageColumn, False, False)
    End Function
    ''' <summary>
    ''' 取缺省值实际数据
    ''' </summary>
    ''' <param name="DefaultValue">缺省值</param>
    ''' <returns>返回取得缺省值的实际数据</returns>
    Public Function GetDefaultValue(ByVal DefaultValue As String) As Object
        Return ModBase.GetDefaultValue(DefaultValue)
    End Function
    ''' <summary>
    ''' 取得基础资料类型的类型ID
    ''' </summary>
    ''' <param name="TableName">基础资料类型对应数据库表名称</param>
    ''' <returns>返回ItemClass的ItemID</returns>
    Public Function GetItemClassID(ByVal TableName As String) As Integer
        ' The table name is placed inside the SQL literal with each single quote doubled, so a
        ' name like O'Brien becomes 'O''Brien' and does not end the literal early. The query runs
        ' on CnnMain, so the main connection must be set first.
        Dim ItemClassID As Integer = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
        ' A result of 0 counts as not found: a warning box is shown, but 0 is still returned, so
        ' callers must test for 0 themselves.
        If ItemClassID = 0 Then
            MsgBox("无效的基础资料存储表名称！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
        Return ItemClassID
    End Function
    ''' <summary>
    ''' 快捷菜单的处理
    ''' </summary>
    Public ReadOnly Property [Commands](ByVal Form As Object) As Commands
        Get
            ' A new Commands object bound to the given form is built on every read; it is not
            ' cached, so settings made on one returned object are not seen through a later read.
            Dim m_Command As New Easy.Win.EasyBase.Commands
            m_Command.Form = Form
            Return m_Command
        End Get
    End Property
    ''' <summary>
    ''' 取基础资料编码
    ''' </summary>
    ''' <param name="TableName">基础资料类型对应数据库表名称</param>
    Public Function GetBasicDataCode(ByVal TableName As String, ByVal ParentID As Integer) As String
        Return ModBase.GetBasicDataCode(TableName, ParentID)
    End Function
    ''' <summary>
    ''' 取节点编码
    ''' </summary>
    ''' <param name="ItemClassID">基础资料类型编号</param>
    ''' <param name="ParentID">父级编号</param>
    Public Function GetGroupCode(ByVal ItemClassID As String, ByVal ParentID As Integer) As String
        Return ModBase.GetGroupCode(ItemClassID, ParentID)
    End Function
    Public Function GetGroupNodeKey(ByVal ItemClassID As String, ByVal ParentID As Integer) As String
        Return ModBase.GetGroupNodeKey(ItemClassID, ParentID)
    End Function
    ''' <summary>
    ''' 取基础管理窗体中选中节点的类型ID
    ''' </summary>
    Public Function GetManagerFormSelGroupID(ByVal ManagerForm As Object) As Integer
        Return ModBase.GetManagerFormSelGroupID(ManagerForm)
    End Function
    ''' <summary>检查某条数据是否被引用了或有下级数据等不能被删除</summary>
    ''' <param name="TableName">表名</param>
    ''' <param name="ItemID">FItemID编号</param>
    ''' <param name="Prompt">提示开关 true提示 false不提示</param>
    ''' <returns>true可以删除 false不可删除</returns>
    Public Function AllowDelete(ByVal TableName As String, ByVal ItemID As Integer, Optional ByVal Prompt As Boolean = True) As Boolean
        Return ModBase.AllowDelete(TableName, ItemID, Prompt)
    End Function
#Region "缺省设置"
    Public Property StatusBarStatePanel() As System.Windows.Forms.ToolStripStatusLabel
        Get
            ' Held in ModMain; Show(Object) checks it to decide whether to hide the form's whole
            ' status strip or only three labels.
            Return ModMain.StatusBarStatePanel
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripStatusLabel)
            ModMain.StatusBarStatePanel = Value
        End Set
    End Property
    Public Property MdiParent() As Object
        Get
            ' Typed Object so it can hold a Form or another host; Show(Modal) makes a Form the MDI
            ' parent and hands anything else to Show(Object).
            Return ModMain.MdiParent
        End Get
        Set(ByVal Value As Object)
            ModMain.MdiParent = Value
        End Set
    End Property
#End Region
End Class
''' <summary>
''' Reads a workbook through one of two late-bound back ends: C1XLBook for .xls files it can load,
''' and Excel automation otherwise. XlsVersion records which one is active (0 for C1, 1 for Excel)
''' and doubles as the index offset, because C1 sheets and rows are zero-based while Excel's
''' collections are one-based, so callers always pass zero-based indexes.
''' </summary>
Public Class XlsBook
    ''' <summary>
    ''' Untyped, so every member access on it is late-bound and works for either back end; a
    ''' misspelled member fails only at run time.
    ''' </summary>
    Private Book
    Private XlsVersion As Short
    Sub New(ByVal FileName As String)
        ' The extension is lower-cased before the comparison, so .XLS also takes the C1 path;
        ' .xlsx and any other extension go straight to Excel.
        If IO.Path.GetExtension(FileName).ToLower = ".xls" Then
            Try
                Book = New C1.C1Excel.C1XLBook
                Book.Load(FileName)
            Catch ex As Exception
                ' If C1 cannot load the file, the same file is opened through Excel and XlsVersion
                ' switches to 1.
                Dim xlsApp As New Microsoft.Office.Interop.Excel.Application
                Book = xlsApp.Workbooks.Open(FileName)
                xlsApp = Nothing
                XlsVersion = 1
            End Try
        Else
            Dim xlsApp As New Microsoft.Office.Interop.Excel.Application
            Book = xlsApp.Workbooks.Open(FileName)
            xlsApp = Nothing
            XlsVersion = 1
        End If
    End Sub
    Public ReadOnly Property SheetsCount()
        Get
            ' Sheets.Count exists on both back ends and does not depend on the indexing base, so
            ' no offset is applied.
            Return Book.Sheets.Count
        End Get
    End Property
    Public ReadOnly Property SheetName(ByVal index As Integer)
        Get
            ' index is zero-based; adding XlsVersion turns 0 into 1 for Excel's first sheet.
            Return Book.Sheets(index + XlsVersion).Name
        End Get
    End Property
    Public ReadOnly Property ColumnsCount(ByVal SheetIndex As Integer) As Integer
        Get
            If XlsVersion = 0 Then
                Return Book.Sheets(SheetIndex + XlsVersion).Columns.Count
            Else
                ' The Excel path counts only the columns of the used range and caps the result at
                ' 256; a used range 300 columns wide reports 256.
                Dim ColumnCount As Integer = Book.Sheets(SheetIndex + XlsVersion).UsedRange.Columns.Count
                If ColumnCount > 256 Then
                    Return 256
                Else
                    Return ColumnCount
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property RowsCount(ByVal SheetIndex As Integer) As Integer
        Get
            If XlsVersion = 0 Then
                Return Book.Sheets(SheetIndex + XlsVersion).Rows.Count
            Else
                ' The Excel path counts the rows of the used range rather than every row the sheet
                ' could hold.
                Return Book.Sheets(SheetIndex + XlsVersion).UsedRange.Rows.Count
            End If
        End Get
    End Property
    Public ReadOnly Property RowsVisible(ByVal SheetIndex As Integer, ByVal r As Integer) As Boolean
        Get
            If XlsVersion = 0 Then
                ' XlsVersion is 0 on this branch, so SheetIndex and r are used as zero-based C1
                ' indexes without adjustment.
                Return Book.Sheets(SheetIndex).Rows(r).Visible
            Else
                ' Excel exposes Hidden rather than Visible, so the result is negated; row r
                ' becomes r + 1 for one-based indexing.
                Return Not Book.Sheets(SheetIndex + XlsVersion).Rows(r + XlsVersion).Hidden
            End If
        End Get
    End Property
    Public ReadOnly Property CellText(ByVal SheetIndex As Integer, ByVal r As Integer, ByVal c As Integer)
        Get
            If XlsVersion = 0 Then
                ' C1 returns the cell's stored value while the Excel branch returns its displayed
                ' Text, so the two back ends can differ: a cell holding 0.5 formatted as a
                ' percentage gives 0.5 here and "50%" from Excel.
                Return Book.Sheets(SheetIndex).Item(r, c).Value
            Else
                ' The literal + 1 equals XlsVersion on this branch; sheet, row and column all
                ' shift from zero-based to one-based, so cell (0, 0) reads Excel's A1.
                Return Book.Sheets(SheetIndex + 1).Cells(r + 1, c + 1).Text
            End If
        End Get
    End Property
    Public Sub Dispose()
        If XlsVersion = 1 Then
            ' Marking the workbook as saved lets Close proceed without a save prompt and without
            ' writing changes back to the file.
            Book.Saved = True
            Book.Close()
            ' Releases the COM wrapper (when it is one) so the workbook object is not held until
            ' garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(Book) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Book)
        End If
        ' Runs for both back ends; after Dispose every property access hits a Nothing reference
        ' and fails.
        Book = Nothing
    End Sub
End Class
