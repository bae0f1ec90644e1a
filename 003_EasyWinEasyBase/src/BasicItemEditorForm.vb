' Declares the fields of an item editor form: C1 command toolbar and docking-tab controls, plus
' editing state such as item and parent IDs, table names and mode flags. The constructor builds
' the controls through InitializeComponent, and Dispose releases the components container before
' the base form cleans up.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB.DBModule
Imports Easy.Win.Input.Edit
Imports Easy.Win.EasyGrid
Imports System.Data.SqlClient
Imports Easy.Win.FC
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint

<System.ComponentModel.EditorBrowsable(EditorBrowsableState.Never)> _
Partial Public Class BasicItemEditorForm
	Inherits System.Windows.Forms.Form
	Private Const SizeAsComment As Integer = 500
	''' <summary>
	''' WithEvents lets Handles clauses bind to these commands, so assigning a new object to a field
	''' moves its handlers to that object.
	''' </summary>
	Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents cmdDownloadAllDoc As C1.Win.C1Command.C1Command
	Friend WithEvents cmdGetImageMenu As C1.Win.C1Command.C1CommandMenu
	Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents cmdPaste As C1.Win.C1Command.C1Command
	Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents cmdCamera As C1.Win.C1Command.C1Command
	Private Const CommentMinHeight As Integer = 50
#Region " Windows Form Designer generated code "


	''' <summary>
	''' The base form is constructed first, then InitializeComponent assigns the WithEvents
	''' controls, so any later setup must follow that call or the fields are still Nothing.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Contained components are released only when disposing is True, meaning an explicit
		' Dispose rather than finalization; the Nothing check covers a form whose container was
		' never created.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		' The base Dispose runs in both cases, after the container, so the form's own resources
		' are always released.
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents TabControl1 As C1.Win.C1Command.C1DockingTab
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents TabPage1 As C1.Win.C1Command.C1DockingTabPage
	Friend WithEvents tpgPara As C1.Win.C1Command.C1DockingTabPage
	Friend WithEvents PropPage1 As C1.Win.C1Command.C1DockingTabPage
	Friend WithEvents PropPage As C1.Win.C1Command.C1DockingTab
	Friend WithEvents btnSetColor As System.Windows.Forms.Button
	Friend WithEvents chkAutoAddNew As System.Windows.Forms.CheckBox
	Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
	Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
	Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
	Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
	Friend WithEvents cmdNewCopy As C1.Win.C1Command.C1Command
	Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
	Friend WithEvents cmdAdd As C1.Win.C1Command.C1ContextMenu
	Friend WithEvents tlbNew As C1.Win.C1Command.C1CommandLink
	Friend WithEvents cmdMoveTop As C1.Win.C1Command.C1Command
	Friend WithEvents cmdMovePrior As C1.Win.C1Command.C1Command
#End Region


#Region "定义私有属性"
       ''' <summary>
       ''' 该窗体的使用前景(多数状态),NEW及修改 删除-需借助多一级窗体
       ''' </summary>
       ''' <remarks>窗体编辑颜色在LoadProperty设置 </remarks>
       Public EditMode As OperateModeEnum
	''' <summary>
	''' These public fields are plain values with no change notification, so callers set them before
	''' the form uses them.
	''' </summary>
	Public ItemClassID As String
	Public ParentID As Integer
	Public ItemID As Integer
	Private SQLString As String
	Friend SQLTableName As String
	Private GroupTableName As String
	Public RecLocateGrid As EasyGrid
	Private StartKey As String
	Private IsReadData As Boolean = True
       Private UpdateType As Integer
       Private CodeType As Integer
       Private DataMustAtLeaf As Boolean
       Private GroupLevels As Integer
       Private NodeKeyLength As Integer
       Private DataStyle As Integer
       Private Format As String
       Private Editable As Boolean = True
       Private CheckActive As Boolean
       Private EditableAfterCheck As Boolean
       Private RecordViewProtect As Short
	Private ClassName As String
       Private CancelEdit As Boolean
       Private MouseMoveing As Boolean
       Private DefCursor As Cursor
       Private SetupEditor As Boolean
#End Region
       Private _NewRow As Integer
       Private ComboDataChanged As Boolean
       ''' <summary>
       ''' FilterParameters stays Nothing until assigned, so code reading it must handle that case.
       ''' </summary>
       Private FilterParameters As ParameterCollection
   End Class
