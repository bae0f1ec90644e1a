' Declares one part of a Windows Forms form class: a left panel with a node tree view, a right
' panel with a grid, a splitter between them, and a toolbar built from command objects. The fields
' hold the form's settings, such as main table, grouping table, audit flag, how data is loaded on
' open, and filter and sort text, plus the DataTable handed back to the caller. The constructor
' only calls InitializeComponent, and Dispose releases the component container before handing off
' to the base form.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Easy.Win.FC
Imports System.ComponentModel
Imports System.Resources
Imports C1.C1Excel
Imports Easy.Win.EasyReport
Imports RowState = Easy.Win.EasyGrid.RowState
Imports Easy.Win.EasyPrint
Imports System.Windows.Forms
Imports Easy.Win.DB

<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
Partial Public Class BasicItemManagerForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control and command field is declared WithEvents, so any handler written with a
    ''' Handles clause for it is attached when the field is assigned and moves to the new object if
    ''' the field is reassigned.
    ''' </summary>
    Friend WithEvents ImageList_tlb As System.Windows.Forms.ImageList
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As BasicNodeTreeView
    Friend WithEvents lblLeft As System.Windows.Forms.Label
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents lblRight As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the other controls, the grid is Public, so code outside the assembly can reach it and
    ''' change its rows directly.
    ''' </summary>
    Public WithEvents Grid As Easy.Win.EasyGrid
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    ''' <summary>
    ''' The dock, toolbar and command holder work together: commands live in the holder, and the
    ''' toolbar shows them through the C1CommandLink fields declared below.
    ''' </summary>
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSearch As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
    Friend WithEvents tlbPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEdit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelect As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents tlbPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbSearch As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbRefresh As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbEdit As C1.Win.C1Command.C1CommandLink

#Region "属性"

    Friend Manager As Boolean                                                       '是否管理
    Friend TableName As String                                                      '单据的主表名 
    Friend AllowGroup As Boolean                                                    '是否分组
    Friend GroupTableName As String                                                 '分组表名名
    Friend ItemClassID As String                                                    '单据类型，用于预置单据
    Friend ItemClassName As String                                                  '单据类型名称
    Friend CheckActive As Boolean                                                   '是否有审核
    Friend LocationCode As String                                                   '地点码
    ''' <summary>
    ''' This enum value and the RetrieveAtOpen flag are two separate fields, and nothing here keeps
    ''' them in step.
    ''' </summary>
    Friend RetrieveAtOpenType As RetrieveAtOpenEnum                                 '加载数据方式
    Friend RetrieveAtOpen As Boolean                                                '是否打开窗口时检索
    ''' <summary>
    ''' The fixed filter and the two temporary filters are plain strings. Nothing here checks or
    ''' escapes them before they are used.
    ''' </summary>
    Friend FixedAttachFilter As String                                              '显示条件
    Friend TempAttachFilter As String                                               '临时定位条件
    ''' <summary>
    ''' This is a private field separate from the Friend TempAttachFilter above, with no property
    ''' joining the two, so assigning one does not change the other.
    ''' </summary>
    Private m_TempAttachFilter As String                                            '临时定位条件
    Private ShowDisabled As Boolean                                                 '是否显示禁用单据
    Private ShowAllLever As Boolean                                                 '是否显示所有级别
    Private ShowNodeDataFullPath As Boolean                                         '是否组合定位显示结点
    Friend ManageEnable As Boolean                                                  '是否允许管理
    Friend MultiSelect As Boolean                                                   '是否允许多选
    Friend RecordViewProtect As Integer                                             '单据查看保护时间
    Friend CustomGroupTableName As String                                           '自定义分组表
    Private CurGridID As String                                                     '当前Grid的对应MenuName的值
    Private SourceString As String                                                  '数据源
    Private grouptablename_alias As String                                          '分组表名别名
    ''' <summary>
    ''' Public so that a caller can read the returned rows after the form closes. It stays Nothing
    ''' until some code assigns it.
    ''' </summary>
    Public ReturnDt As DataTable                                                    '返回单据DataTable

#End Region

#Region "事件"
#End Region

#Region "变量定义 (Define Variables)"
    Friend FilterProjID As String                                                   '检索ID
    ''' <summary>
    ''' Per its own note, this holds the filter for list queries when no advanced search is in use,
    ''' while FilterParameters holds a parameter collection instead.
    ''' </summary>
    Private AttachFilterSQL As String                                               ' FilterSQL 过滤条件,用于清单查询 没有高级检索的时候使用
    Private AttachFilterDesc As String                                              '描述搜索条件,用于状态栏显示 
    Private AttachOrderBy As String                                                 '排序方式
    Private FilterParameters As Easy.Win.EasyWhere.ParameterCollection              '检索条件
#End Region

    ''' <summary>
    ''' The constructor does nothing except call InitializeComponent, so the controls above stay
    ''' Nothing until that call returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container can be Nothing when the designer added no components that need
        ' it, so the check avoids a null reference. It is released only on an explicit dispose,
        ' not when called from finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Always called, whether or not the container existed, so the base Form still releases its
        ' own window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

End Class
