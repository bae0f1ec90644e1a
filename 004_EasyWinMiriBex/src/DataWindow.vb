' Declares the fields, events and lifetime code of the DataWindow user control. Designer-created
' C1 commands, menus and toolbars back an image context menu and toolbar, with commands for
' getting a file, pasting, camera, clearing and size modes. Hashtables and a collection index the
' input, grid and container controls by control name, bound field or update table, so other
' members can find a control without walking the control tree. Template, operate-mode, check-level
' and filter fields hold the state of the current record. Dispose reads the operate mode to raise
' AfterCancel and call UnLockData before components are released.
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.Input
Imports Easy.Win.EasyUser
Imports C1.Win.C1FlexGrid

Imports C1.Win.C1Command

<ToolboxBitmap(GetType(DataWindow), "Easy.Win.MiriBex.DataWindow.bmp")> _
Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Page As Easy.Win.Input.Panel
    ''' <summary>
    ''' The context menu and toolbar below hold their entries through C1CommandLink objects, and
    ''' each link points at one of the C1Command or C1CommandMenu fields declared after it.
    ''' </summary>
    Friend WithEvents C1ContextMenuImage As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' One command for each image size mode, so the context menu can offer every mode of the active
    ''' picture box.
    ''' </summary>
    Friend WithEvents cmdImageSizeMode_Normal As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageSizeMode_Center As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageSizeMode_Stretch As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageSizeMode_Zoom As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageSizeMode_AutoSize As C1.Win.C1Command.C1Command
    Friend WithEvents C1ToolBarImage As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents clImageClear As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdImageGetFile As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageClear As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageSizeMode As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageMgr As C1.Win.C1Command.C1Command
    ''' <summary>
    ''' A second set of get-file, clear and manager commands with a "2" suffix, kept apart from the
    ''' first set so the two sets can be wired to different handlers.
    ''' </summary>
    Friend WithEvents cmdImageGetFile2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageClear2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImageMgr2 As C1.Win.C1Command.C1Command
    Friend WithEvents clGetImageMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGetImageMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents clGetImageFile As C1.Win.C1Command.C1CommandLink
    Friend WithEvents clPaste As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPaste As C1.Win.C1Command.C1Command
    Friend WithEvents clCamera As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCamera As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGetImageMenu2 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents clGetImageFile2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents clPaste2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPaste2 As C1.Win.C1Command.C1Command
    Friend WithEvents clCamera2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCamera2 As C1.Win.C1Command.C1Command
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Shadows hides any inherited member with the same name, so callers see only this event on a
    ''' DataWindow reference.
    ''' </summary>
    Shadows Event AfterLoadTemplate As AfterLoadTemplateEventHandler
    ''' <summary>
    ''' A VB Collection is indexed from 1, unlike the zero-based hashtables that follow.
    ''' </summary>
    Friend ControlsX As New Collection
    ''' <summary>
    ''' A lookup into a Hashtable with a missing key returns Nothing rather than throwing, so
    ''' callers must check the result.
    ''' </summary>
    Friend ControlsBaseByFieldName As New Hashtable     '记录所有基本录入控件，index为用于绑定的数据域的名字
    Friend ControlsBaseByName As New Hashtable          '记录所有基本录入控件，index为控件的Name
    Friend ControlsGridByUpdateTableName As New Hashtable    '记录所有表格控件，index为控件的UpdateTableName
    Friend ControlsGridByName As New Hashtable    '记录所有表格控件，index为控件的Name
    Friend ControlsContainer As New Hashtable     '记录所有容器型控件

    Friend CodeFormat As String '编码格式

#Region " 公开（public）事件定义 "

    Event BaseItemSetDynamicFilter As BaseItemSetDynamicFilterEventHandler

    Event GridBeforeInsertRow As GridBeforeInsertRowEventHandler
    Event GridAfterInsertRow As GridAfterInsertRowEventHandler
    Event GridBeforeDeleteRow As GridBeforeDeleteRowEventHandler
    Event GridAfterDeleteRow As GridAfterDeleteRowEventHandler
    Event GridItemKeyDownEdit As GridItemKeyDownEditEventHandler
    Event GridItemKeyPressEdit As GridItemKeyPressEditEventHandler
    Event GridItemKeyUpEdit As GridItemKeyUpEditEventHandler
    Event GridCellButtonClick As GridCellButtonClickEventHandler
    Event GridRetrieve As GridRetrieveEventHandler
    Event GridItemSetDynamicFilter As GridItemSetDynamicFilterEventHandler
    Event GridMouseUp As GridMouseUpEventHandler
    Event GridFilling As GridFillingEventHandler
    Event GridFillEnd As GridFillEndEventHandler
    Event BuildPrimaryKey As BuildPrimaryKeyEventHandler
    Event GridFillRowEnd As GridFillRowEndEventHandler
#End Region

    Private WithEvents BaseEvent As Easy.Win.EasyBase.EventHandler

    Friend m_TemplateID As String
    Friend m_TemplateName As String
    Friend m_UpdateTableName As String  '所属模板的主表
    Friend m_SourceString As String     '数据来源
    ''' <summary>
    ''' Dispose reads this value. Any mode other than Brow raises AfterCancel, and Edit mode also
    ''' calls UnLockData.
    ''' </summary>
    Private m_OperateMode As OperateModeEnum
    Friend EditableAfterDisabled As Boolean '是否合同审核后禁止修改当前单据
    '下面定义4个标记，用于判断 是否可以修改 合同审核后禁止修改 属性。
    Friend EditableAfterCheck1 As Boolean
    Friend EditableAfterCheck2 As Boolean
    Friend EditableAfterCheck3 As Boolean
    Friend EditableAfterCheck4 As Boolean '本单据及其相关引用单据是否有审核后禁止修改
    '变更为可修改为 合同审核后禁止修改 的跨单元数据
    Friend EditableAfterCheckLevel As Integer ' 变更可修改的跨单元数据 模块级别
    Friend FinalCheckLevel As Short     ' 审核级别
    Friend ClosedChkLevel As Short      ' 监控级别
    Friend m_Modification As EasyGrid.ModificationEnum
    Friend ScaleControlStyle As Integer '不同显示比例的控件样式
    Friend DBFixedAttachFilter As String '数据增加或查询后的固定附加过滤条件
    Friend DBTempAttachFilter As String  '数据增加或查询后的临时附加过滤条件
    Friend m_CurDataID As Object '当前记录的主键值
    Private m_FixedAttachFilter As String '数据录入时的附加过滤条件
    Private m_TempAttachFilter As String
    ''' <summary>
    ''' These defaults stay in force unless other code changes them, so tables without FBillID and
    ''' FBillNo columns need them set.
    ''' </summary>
    Private m_DBPrimaryKey As String = "FBillID" '数据表的主键名
    Private m_UserPrimaryKey As String = "FBillNo" '操作员输入的单据编号

    Friend m_ActiveEditorBeginNew As String     'BeginAddNew是焦点所在的控件

    ''' <summary>
    ''' Hidden from the designer property grid and from IntelliSense, yet still public, so host code
    ''' can set it before Load runs.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public BeforeDataID As Object '传递数据到Load事件
    Dim _BeginAddNew As Boolean

    Friend LocationOrderByFieldName As String
    Friend ListDefOrderBy As String     '记录默认的排序

    Private nFormHeight As Integer
    Private nFormWidth As Integer
    Private nNumOfControls As Integer
    ''' <summary>
    ''' These arrays are declared without bounds, so they are Nothing until ReDim sizes them. Their
    ''' indexes line up with nNumOfControls.
    ''' </summary>
    Private nTop() As Integer
    Private nLeft() As Integer
    Private nHeight() As Integer
    Private nWidth() As Integer

    Private _EditRow, _EditCol As Integer

    '用于SetDynamicFiter
    Public Event ButtonClick As ButtonClickEventHandler

    '设置Dynamicfilter的按钮的反色
    Private ActiveObjBackColor As Color
    Private _RaiseEvent As Boolean      '表示是否发生监听的事件

    Private _ActiveC1ToolBarImage2 As C1ToolBar
    ''' <summary>
    ''' A Private event can be raised and handled only inside this class, so outside code cannot
    ''' subscribe to it.
    ''' </summary>
    Private Event GridAfterSelChange As GridAfterSelChangeEventHandler
    Dim ComboDataChanged As Boolean

    Dim _ActivePictureBox As EasyImage

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Me.BaseEvent = Nothing ' 这个必须放到最前面，否则可能报错
        ' This runs before the disposing check, so a finalizer call, where disposing is False, can
        ' also raise AfterCancel and unlock data.
        If Me.m_OperateMode <> OperateModeEnum.Brow Then
            Dim e As New EventArgs
            RaiseEvent AfterCancel(Me, e)
            e = Nothing
        End If
        If m_OperateMode = OperateModeEnum.Edit Then
            ' UnLockData gets the update table name and the current key as a string. This happens
            ' only in Edit mode, so a record that was never put into Edit mode is not passed to
            ' it.
            UnLockData(Me.UpdateTableName, CStr(Me.CurDataID))
        End If

        ' When disposing is False, the call comes from finalization. Managed components are
        ' skipped there, because they may already be finalized.
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        ' The base call comes last, so the cancel and unlock steps above still see a live control
        ' and its properties.
        MyBase.Dispose(disposing)
    End Sub

End Class
