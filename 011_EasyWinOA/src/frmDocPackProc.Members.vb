' Declares part of a dialog form: it binds two event sources from shared handlers in ModMain,
' exposes Win32 calls for raising windows, and frees designer components on dispose.
Imports Easy.Win.EasyFileShare
Imports Easy.Win.EasyReport
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的

    '供外部调用者设定的变量
    '    FreeFileShareLevel '可编辑的附件，分享范围，当0表示仅仅自己可见。正数 表示 同子公司的，
    '而且大于等于此level部门可见。小于0表示仅仅批准人可见

    Private WithEvents BillEvent As MiriBex.EventHandler = ModMain.MiriBex.EventHandler
    ''' <summary>
    ''' Assigned at construction, so Handles clauses in this class receive events raised by these
    ''' shared handlers.
    ''' </summary>
    Private WithEvents ReportEvent As EasyReport.EventHandler = ModMain.EasyReport.EventHandler

    Public Declare Function BringWindowToTop Lib "user32" Alias "BringWindowToTop" (ByVal hwnd As Integer) As Integer
    Public Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing when the designer added none; the check avoids a null reference.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
