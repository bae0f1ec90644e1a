' Holds process-wide state shared by the library's modules: the main and account connections,
' shared helper instances for permissions, query schemes, printing, events, documents and reports,
' and current user and UI references. The New fields are created when the module initializes. The
' connections start as Nothing and are not assigned here.
Option Strict Off
Option Explicit On

Imports System.Security
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports Microsoft.Win32

Module ModMain

    '主库数据库连接
    Public CnnMain As EasyDBConnection
    '帐套数据库连接
    Public CnnAccount As EasyDBConnection
    ''' <summary>
    ''' 任意窗体都可以直接访问f,主要用于计算运算
    ''' </summary>
    ''' <remarks></remarks>
    Public f As New EasyFC
    ''' <summary>
    ''' Read once, when the module initializes, from the folder holding the application's
    ''' executable.
    ''' </summary>
    Public AppPath As String = Application.StartupPath
    '权限管理
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    '查询方案管理
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    '打印实例
    Public EasyPrint As New Easy.Win.EasyPrint.EasyPrint
    'EventHandler
    Public IEventHandler As New EventHandler
    '单据管理器
    Public MiriBex As New Easy.Win.MiriBex.MiriBex
    '代码编写报表实例
    Public EasyReport As New Easy.Win.EasyReport.EasyReport

    Public EditItemID As Integer

    Public UserID As Integer
    Public StatusBarStatePanel As ToolStripStatusLabel
    Public MdiParent As Object

End Module

''枚举Retrieve At OpenVisual
Public Enum RetrieveAtOpenEnum As Integer
    None = 0                '无
    Retrieve = 1            '初始检索
    NoRetrieve = 2          '不初始检索
End Enum
