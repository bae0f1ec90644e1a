' Holds the form's state as fields only: display and permission flags, item and table names,
' filter, description and sort strings, a parameter collection and a DataTable.
Imports Easy.Win.DB.SqlDB
Imports Easy.Win.DB.CmdDB
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Imports System.Math

Partial Public Class frmBasicItemPublicSel
#Region "变量定义"
    ''' <summary>
    ''' LocationCode, RetrieveAtOpenType and FixedAttachFilter are Friend, so any code in the same
    ''' assembly can read or set them, unlike the Private fields.
    ''' </summary>
    Friend LocationCode As String '窗口定位Code
    Friend RetrieveAtOpenType As RetrieveAtOpenEnum '是否打开时加载数据
    Friend FixedAttachFilter As String

    Friend TempAttachFilter As String
#Region "新窗口流程设计"
    ''' <summary>
    ''' TempAttachFilter above is Friend, but this similarly named field is Private and reachable
    ''' only inside the class.
    ''' </summary>
    Private m_TempAttachFilter As String '用于控制不同搜索之间的切换
#End Region

    Private ShowDisabled As Boolean '是否显示禁用的记录
    Private ShowDisabledPubSimple As Boolean '设置公用平台传过来的值
    Private ShowAllLever As Boolean '是否显示所有层级
    Private ShowNodeDataFullPath As Boolean '节点数据是否全路径的
    Private ShowNodeDataFullPathPubSimple As Boolean '设置公用平台传过来的值
    Private ShowDetail As Boolean '是否显示子表（子窗口）
    Private PublicGridCols As Boolean '是否使用公用的列
    Friend ManageEnable As Boolean '是否有修改权限
    Friend MultiSelect As Boolean '是否多选

    ''' <summary>
    ''' Each String field here starts as Nothing, not an empty string, until something assigns it.
    ''' </summary>
    Private ItemClassID As String '基本项目ID
    Private ItemClassName As String '基本项目名称
    Private CurGridID As String
    Private SourceString As String '单据来源

    Private SQLTableName As String '主表表名
    Private GroupTableName As String '节点表表名
    Private CustomGroupTableName As String '自定义节点表表名

    Private grouptablename_alias As String '节点表表名(用于构建查询语句)
    Private ItemFilter As String '项目过滤器
    Private AttachFilterSQL As String '附加过滤器的SQL语句
    Private AttachFilterDesc As String '附加过滤器的描述
    Private AttachOrderBy As String '附加排序

    ''' <summary>
    ''' ReturnDt is the only Public field, so code in other assemblies can reach it too; it stays
    ''' Nothing until assigned.
    ''' </summary>
    Public ReturnDt As DataTable
    Private FilterParameters As ParameterCollection

#End Region

End Class
