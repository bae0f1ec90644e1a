' A tree-view navigation user control, built by the designer, with an image list, C1 context-menu
' commands, a C1 toolbar, three timers, labels and panels. The constructor builds every control
' through InitializeComponent, and Dispose releases the designer's component container before the
' base control. Private fields keep the item action style, references to a host form's toolbar and
' menu, a node path, a loaded flag and a navigation panel. The control also declares three public
' events for its host.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Easy.Win.DB
Imports Easy.Win.EasyUser

<ToolboxBitmap(GetType(MainMenu), "Easy.Win.MainMenu.EasyMainMenu.bmp")> _
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region " 组件设计器生成的代码 "

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents field below stays Nothing until
    ''' it assigns it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, so managed components are left
        ' alone and only the base cleanup runs.
        If disposing Then
            ' The container is Nothing when the designer never assigned one, so this check keeps
            ' Dispose from failing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs on both paths so the control's own handle and children are always
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    ' 注意: 以下过程是 Windows 窗体设计器所必需的
    ' 可以用 Windows 窗体设计器修改它。  
    ' 不要使用代码编辑器修改它。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new instance to one moves any
    ''' Handles-clause handlers to that new control.
    ''' </summary>
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddWorkGroup As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAddWorkItem As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDelWorkItem As C1.Win.C1Command.C1Command
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cmdEditWorkGroup As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDelWorkGroup As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdWorkItemMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdOption As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents TimerHide As System.Windows.Forms.Timer
    Friend WithEvents TimerAutoHidePause As System.Windows.Forms.Timer
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents LeftBar As System.Windows.Forms.Label

#End Region

    ''' <summary>
    ''' Until something changes it, the action style starts as DblClick.
    ''' </summary>
    Private m_ActionStyle As EasyMenu.ActionStyleEnum = EasyMenu.ActionStyleEnum.DblClick
    Private m_MainFormToolBar As C1.Win.C1Command.C1ToolBar '界面的工具条
    Private m_MainFormMenu As C1.Win.C1Command.C1MainMenu '界面的菜单

    Private NodeFullPath As String
    ''' <summary>
    ''' RaiseEvent on any of these events does nothing when no host has subscribed.
    ''' </summary>
    Public Event AutoHideChanged As AutoHideChangedEventHandler
    Public Event OptionChanged As OptionChangedEventHandler
    ''' <summary>
    ''' This flag starts as False.
    ''' </summary>
    Private m_Loaded As Boolean

    Public Event AfterSelect As AfterSelectEventHandler

    ''' <summary>
    ''' This field stays Nothing until code assigns a panel, so readers must check it first.
    ''' </summary>
    Private m_NavigationPanel As NavigationPanel
End Class
