' Declares the parts of a Windows Forms dialog: the on-screen controls (text boxes, check boxes,
' radio buttons, a numeric spinner, a field grid, tabs) and a C1 toolbar with its commands, each
' held in a WithEvents field. It also declares a few plain state fields, a constructor that builds
' the controls, and a Dispose override. The constructor must finish before any control field is
' read, because every control field stays Nothing until InitializeComponent assigns it. Dispose
' releases the component container only on an explicit dispose, then always defers to the base
' form.
Imports Easy.Win.EasyGrid
Imports Easy.DB
Imports Easy.Win.Input
Imports Easy.Print
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy
Imports Easy.Addon.FC
Imports Easy.Win.EasyWhere
Imports Easy.Win.MainMenu

Partial Public Class FrmBasicClassEdit
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets Handles clauses bind to them; assigning a new object to
    ''' one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents GridFields As Easy.Win.EasyGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents NumNodeLevels As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtNumFormat As System.Windows.Forms.TextBox
    Friend WithEvents chkNumFormatWithNodeCode As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents chkaloneProtect As System.Windows.Forms.CheckBox
    Friend WithEvents rdoDataStyle1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDataStyle2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtGroupCodeRule As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblGroupCodeRule As System.Windows.Forms.Label
    Friend WithEvents lblCodeRule As System.Windows.Forms.Label
    Friend WithEvents chkUseFreeEditForm As System.Windows.Forms.CheckBox
    Friend WithEvents lblNodeLevels As System.Windows.Forms.Label
    Friend WithEvents chkAllowGroup As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataMustAtLeaf As System.Windows.Forms.CheckBox
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmbGroupTableName As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupTableName As System.Windows.Forms.Label
    Friend WithEvents chkCheckActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkEditableAfterCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chkDelableAfterCheck As System.Windows.Forms.CheckBox
    Friend WithEvents lblAfterCheck As System.Windows.Forms.Label
    Friend WithEvents chkRecordViewProtect_Team As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Despite its txt prefix this field is an EasyComboBox, not a TextBox, so code that treats it
    ''' as a plain text box will not compile.
    ''' </summary>
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblGroupNodeFormat As System.Windows.Forms.Label
    Friend WithEvents cmbGroupNodeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents chkRetrieveAtOpen As System.Windows.Forms.CheckBox
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ImageList_tlb As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The toolbar and the context menus show C1CommandLink entries, and each link points at a
    ''' C1Command kept by the command holder, so the same command can appear on both the toolbar and
    ''' a menu.
    ''' </summary>
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSearch As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEdit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelect As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGridSetMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents mniSelect As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniSelAll As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniEdit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdBatchModi As C1.Win.C1Command.C1Command
    Friend WithEvents mniDelete As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniDisable As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDisable As C1.Win.C1Command.C1Command
    Friend WithEvents mniUnDisable As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUnDisable As C1.Win.C1Command.C1Command

    Friend WithEvents mniCheck As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCheck As C1.Win.C1Command.C1Command

    Friend WithEvents mniUnCheck As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUnCheck As C1.Win.C1Command.C1Command

    Friend WithEvents cmdOption As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImport As C1.Win.C1Command.C1Command
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink24 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents lblCommandName1 As System.Windows.Forms.Label
    Friend WithEvents lblCommandName2 As System.Windows.Forms.Label
    Friend WithEvents chkProtect As System.Windows.Forms.CheckBox
    Friend WithEvents chkRecordViewProtect As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Friend, so code elsewhere in this assembly can set it; it holds 0 until someone assigns it.
    ''' </summary>
    Friend ParentID As Integer
    ''' <summary>
    ''' Public, so a caller can set it before showing the form.
    ''' </summary>
    Public EditMode As DBKeyAddOrEdit

    ''' <summary>
    ''' Public and Nothing until assigned, so code reading it must allow for Nothing.
    ''' </summary>
    Public ItemClassID As String
    ''' <summary>
    ''' Private, so only this class can change it, unlike the public ItemClassID; it starts as
    ''' Nothing.
    ''' </summary>
    Private OldItemClassID As String
    ''' <summary>
    ''' Private Integer that starts at 0 until this class assigns it.
    ''' </summary>
    Private UpdateType As Integer
    ''' <summary>
    ''' Friend Boolean that starts False, so the form begins in the unlocked state unless code in
    ''' this assembly sets it.
    ''' </summary>
    Friend DataLocked As Boolean

    ''' <summary>
    ''' InitializeComponent must run first here; before it runs, every control field above is
    ''' Nothing and any use of one throws a NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are freed only when disposing is True, which happens on an explicit
        ' Dispose call and not during finalization, when other managed objects may already be
        ' gone.
        If disposing Then
            ' The null check guards the case where the container field was never assigned, so
            ' Dispose does not throw.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths so the Form can release its window handle and child
        ' controls even when disposing is False.
        MyBase.Dispose(disposing)
    End Sub

End Class
