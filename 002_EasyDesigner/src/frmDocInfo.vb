' Declares the designer-maintained half of a Windows Forms dialog class: its controls, a few
' private fields, the constructor and disposal. The constructor runs InitializeComponent, so the
' control fields are only set up after it returns. Dispose releases the components container
' first, then lets the base Form clean up.
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.Base
Imports Easy.Win.EasyWhere
Imports Easy.Common
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Customization

'''<summary>
'''文档信息设置窗体
'''</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDocInfo
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method in the class attach to these controls with a Handles clause.
    ''' Assigning a new object to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents SplitContainerStep As System.Windows.Forms.SplitContainer
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbCheckStateInto As Easy.Win.Input.EasyComboBox
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSortRoot As C1.Win.C1Command.C1Command
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents btnSetDocModel As System.Windows.Forms.Button
    Friend WithEvents cmbDocType As Easy.Win.Input.ComboBox
    Friend WithEvents chkDirectlyLeader As System.Windows.Forms.CheckBox
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExportAndImportMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdImport As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command
    Friend WithEvents btnSetMustProcCondition As System.Windows.Forms.Button
    Friend WithEvents lblMustProcConditionDesc As System.Windows.Forms.Label
    Friend WithEvents lblFinalStateInto As System.Windows.Forms.Label
    Friend WithEvents cmbFinalStateInto As Easy.Win.Input.EasyComboBox
    Friend WithEvents chkOptional As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbFilterFieldType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbFilterFieldName As Easy.Win.Input.EasyComboBox
    Friend WithEvents txtAttachFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbBasic As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmbFinalCheckerIDInto As Easy.Win.Input.EasyComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbFinalCheckDateInto As Easy.Win.Input.EasyComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbFinalCheckerInto As Easy.Win.Input.EasyComboBox
    Friend WithEvents chkFinalIntoDoc As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDocFilter As System.Windows.Forms.Panel
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink

    ''' <summary>
    ''' Untyped list that stays Nothing until code assigns it, so it must be created before items
    ''' are added.
    ''' </summary>
    Private DeleteInfo As ArrayList
    ''' <summary>
    ''' Defaults to False when the form is constructed.
    ''' </summary>
    Private IsLoading As Boolean

    ''' <summary>
    ''' Holds the tree node most recently recorded during a drag. It is Nothing until the first
    ''' assignment, so readers must check for Nothing.
    ''' </summary>
    Private LastDragToNode As TreeNode

    ''' <summary>
    ''' The DebuggerNonUserCode attribute makes the debugger step over this constructor unless it is
    ''' set to step into non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False on the finalizer path, where managed objects must not be touched.
        ' components can be Nothing when no control needed a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so the Form base releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
