' Partial form class for processing a document pack: it holds Friend settings that other code in
' the assembly can assign (read-only flag, legend and files-center visibility, attachment title
' and filter parameters, task message, pack and function IDs, free-file share level), private
' tracking fields, and two user32 imports for ordering windows.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Easy.Win
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.Input
Imports ICSharpCode.SharpZipLib.Zip
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports office = Microsoft.Office.Core
Imports WordTable = Microsoft.Office.Interop.Word.Table
Imports WordDocument = Microsoft.Office.Interop.Word.Document
Imports Excel = Microsoft.Office.Interop.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend isReadOnly As Boolean
    ''' <summary>
    ''' Both display flags start as True, so they stay on unless something sets them False.
    ''' </summary>
    Friend ShowLegend As Boolean = True
    Friend ShowFilesCenter As Boolean = True
    Friend AttachTitle As String
    Friend AttachFilterParas As Easy.Win.EasyWhere.ParameterCollection
    '显示流程的任务加入的消息ID
    Friend TaskMsgID As String
    '文档包处理ID
    Friend DocPackID As String
    '文档包关联的功能
    Friend FuncID As String
    '文档包的自由文件的共享级别
    Friend FreeFileShareLevel As Short
    Private FileStorType As Short
#Region "已過濾參考代碼"

    Private CurUser_DeptID As Integer


    Private CurProcNode As System.Windows.Forms.TreeNode
    '是否当前单据包处理窗体正在关闭(主要控制多TAB激活、关闭的事件处理不能影响关闭流程)
    Private DocPackClosing As Boolean
    '锁定一个根窗体
    Private DefActiveForm As System.Windows.Forms.Form
    '锁定主窗体的激活功能，只有需要切换外部窗体的时候使用
    '为了锁定单据被编辑的时候，主窗体不能Active了
    Private WithEvents BillEvent As Easy.Win.MiriBex.EventHandler = ModMain.MiriBex.EventHandler

    '锁定报表
    Private WithEvents ReportEvent As Easy.Win.EasyReport.EventHandler = ModMain.EasyReport.EventHandler


    Private LastDragToNode As System.Windows.Forms.TreeNode

    ''' <summary>
    ''' Win32 call that raises the given window to the top of the Z order.
    ''' </summary>
    Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Win32 call that moves, sizes or reorders a window; hWndInsertAfter and wFlags decide the
    ''' placement.
    ''' </summary>
    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

#End Region

    ''' <summary>
    ''' InitializeComponent runs first, so the designer-created controls exist before any other code
    ''' uses the form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on explicit disposal and only if it was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is always disposed, even when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub
End Class
