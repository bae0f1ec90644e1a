' Declares the designer-built part of a Windows Form: a C1 docking tab with four pages, three
' EasyGrid grids, three tree views with splitters, many check boxes, buttons, image lists and a C1
' context menu made of commands and command links. The constructor builds all these controls
' through InitializeComponent, and Dispose releases them through the shared components container.
' The class also keeps a few fields of form state, which start at their default values.
Imports Easy.Win.MiriBex
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input

Partial Friend Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' The control fields below stay Nothing until InitializeComponent runs, so any setup that
    ''' touches a control must come after that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    'Windows 窗体重写 Dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose is called from code, not from the finalizer, so
        ' managed components are released only in that case.
        If disposing Then
            ' components is Nothing when the designer created no component that needs a container,
            ' so the check avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whatever disposing is, so the form's handle and child controls are
        ' released either way.
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  下列过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents TabControl1 As C1.Win.C1Command.C1DockingTab
    ''' <summary>
    ''' WithEvents lets any Handles clause in this class bind to these buttons' events.
    ''' </summary>
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnExpandAll As System.Windows.Forms.Button
    Friend WithEvents btnCollapseAll As System.Windows.Forms.Button
    ''' <summary>
    ''' These pages belong to TabControl1, and each page hosts its own set of controls.
    ''' </summary>
    Friend WithEvents tbpBase As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents tbpBill As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents tbpCustom As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents tbpReport As C1.Win.C1Command.C1DockingTabPage
    ''' <summary>
    ''' Each check box is a separate control, and nothing shown here links it to another check box.
    ''' </summary>
    Friend WithEvents chkBaseAllViewable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaseAllAddable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaseAllEditable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaseAllDelable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaseAllLogicDelable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBasePropAllViewable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBasePropAllEditable As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkGroupAllAddable As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroupAllEditable As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroupAllDelable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaseAllable As System.Windows.Forms.CheckBox
    Friend WithEvents tvwBillGroup As System.Windows.Forms.TreeView
    ''' <summary>
    ''' The three EasyGrid grids come from the Easy.Win.EasyGrid namespace imported above.
    ''' </summary>
    Friend WithEvents flxgrdBase As EasyGrid
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tvwReportGroup As System.Windows.Forms.TreeView
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tvwExtendPower As System.Windows.Forms.TreeView
    Friend WithEvents flxgrdReport As EasyGrid
    Friend WithEvents flxgrdBill As EasyGrid
    ''' <summary>
    ''' A C1Command only does something once C1CommandHolder1 holds it, and the mni links are what
    ''' place the commands on C1ContextMenu1.
    ''' </summary>
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdAddFunction As C1.Win.C1Command.C1Command
    Friend WithEvents mniAddGroupNode As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddGroupNode As C1.Win.C1Command.C1Command
    Friend WithEvents mniAddFunction As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExpand As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCollapse As C1.Win.C1Command.C1Command
    Friend WithEvents mniDeleteNode As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDeleteNode As C1.Win.C1Command.C1Command
    ''' <summary>
    ''' These image lists supply the icons that tree views or other controls show when they are
    ''' assigned to them.
    ''' </summary>
    Friend WithEvents ImageListFuntion As System.Windows.Forms.ImageList
    Friend WithEvents ImageListBill As System.Windows.Forms.ImageList
    Friend WithEvents ImageListReport As System.Windows.Forms.ImageList
    Friend WithEvents chkBillAllViewable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBillAllDoable As System.Windows.Forms.CheckBox
    Friend WithEvents chkReportAllViewable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBillAllable As System.Windows.Forms.CheckBox
    Friend WithEvents mniExpand As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniCollapse As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniModiNode As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdModiNode As C1.Win.C1Command.C1Command
    Friend WithEvents btnCopyFunctionID As System.Windows.Forms.Button
    Friend WithEvents mniCopyFunctionID As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCopyFunctionID As C1.Win.C1Command.C1Command
    Friend WithEvents chkBillAllFieldViewable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBillAllFieldEditable As System.Windows.Forms.CheckBox
    Friend WithEvents ImageListBasicNode As System.Windows.Forms.ImageList
    Friend WithEvents chkBaseAllCheckable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaseAllUnCheckable As System.Windows.Forms.CheckBox
    Friend WithEvents btnCustomPowerExport As System.Windows.Forms.Button
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFunctionMgr As C1.Win.C1Command.C1Command
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnCustomPowerImport As System.Windows.Forms.Button
#End Region

#Region " 成员变量 "
    ''' <summary>
    ''' Friend makes ID and Type readable and writable from anywhere in the assembly, and both start
    ''' at 0.
    ''' </summary>
    Friend ID As Integer
    Friend Type As Integer
    ''' <summary>
    ''' Inside this class, Name refers to this private field and shadows the form's own Name
    ''' property.
    ''' </summary>
    Private Name As String
    ''' <summary>
    ''' This field holds a reference to a TreeView and stays Nothing until something assigns one.
    ''' </summary>
    Private VisibleTvwBasicNode As TreeView
    ''' <summary>
    ''' It is False by default until code sets it.
    ''' </summary>
    Private m_SysSet As Boolean '是否正在进行系统设置
#End Region


End Class
