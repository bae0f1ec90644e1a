' Declares the controls and state of a Windows Forms dialog: three grids and a tree view laid out
' in tabbed pages and split panels, plus buttons, a toolbar, a context menu and toolbar commands.
' Alongside the controls, it keeps query, grid and parameter settings as fields. The constructor
' builds the controls through InitializeComponent, and Dispose releases the components container
' before handing off to the base form.
Imports Easy.Win.FC
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.Input
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.MainMenu

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods bind to their events through Handles clauses, and
    ''' rebinds those handlers whenever a field is assigned a new control.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tbpWhere As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents btnDeleteRow As System.Windows.Forms.Button
    Friend WithEvents tbpOrderBy As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents btnAddOrder As System.Windows.Forms.Button
    Friend WithEvents btnRemoveOrder As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GridWhere As Easy.Win.EasyGrid
    Friend WithEvents tlbSaveAs As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSaveAsProj As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDeleteProj As C1.Win.C1Command.C1Command
    Friend WithEvents tlbDeleteProj As C1.Win.C1Command.C1CommandLink
    Friend WithEvents TabControlWhere As C1.Win.C1Command.C1DockingTab
    Friend WithEvents TabPageWhere As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents tlbSave As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents btnInserRow As System.Windows.Forms.Button
    Friend WithEvents btnEmpty As System.Windows.Forms.Button
    Friend WithEvents gridOrderByFields As Easy.Win.EasyGrid
    Friend WithEvents gridFields As Easy.Win.EasyGrid
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEditProjName As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFilterExpandMgr As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSaveAsFilterExpand As C1.Win.C1Command.C1Command
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlEditbtn As System.Windows.Forms.Panel
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink

    ''' <summary>
    ''' These settings are Friend, so any code in the same assembly can read and write them directly
    ''' on a form instance.
    ''' </summary>
    Friend Type As String
    Friend QueryID As String
    Friend QueryType As QueryTypeEnum
    Friend GridID As Integer

    Friend Parameters As ParameterCollection
    Friend AppendQueryID As String
    ''' <summary>
    ''' AppendQueryType and the two Boolean flags below are Private, so only this class can change
    ''' them; the flags start as False.
    ''' </summary>
    Private AppendQueryType As ParameterTypeEnum
    Friend FilterParaDescFormat As String
    Friend HideSortList As Boolean
    Friend AttachFilterID As String
    Private ReadProj As Boolean
    Private InitSetParaGrid As Boolean

    ''' <summary>
    ''' InitializeComponent must run first, because until it does every control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing when no designer component was added to the container. When
        ' disposing is False, the call comes from finalization, and managed objects must not be
        ' touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths; it releases the window handle and the child controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
