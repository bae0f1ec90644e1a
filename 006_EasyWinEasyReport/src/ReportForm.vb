' Holds the layout-side state of a report window: C1 menus, toolbar and command links, a filter
' bar, a tree and a grid inside panels, a status strip, and a block of Friend fields that describe
' the report, its filter and its grid options. The constructor only calls InitializeComponent, so
' each settings field starts at its language default or its initializer when the form is created.
' Disposal releases the components container and clears two event fields, then lets the base Form
' dispose itself. The attributes mark the class as designer-generated and hide it from editor
' browsing.
Imports System.Resources
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.EasyWhere
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports System.Drawing.Printing
Imports Easy.Win.EasyPrint.DataPrint
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports Easy.Win.MiriBex
Imports System.ComponentModel
<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These are WithEvents fields, so assigning a new object to one moves any Handles-clause
    ''' handlers onto it, and a field that holds Nothing raises no events.
    ''' </summary>
    Friend WithEvents mniAbout As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAbout As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSepView_2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSepRelReportTool As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents mniFileMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniViewMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniOptionMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniHelpMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tlbLevelGroup As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbShowTree As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbRefresh As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbSearch As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents SepRelReportTool As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbGridSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tlbClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents FastFilter1 As Easy.Win.EasyWhere.FastFilter
    Friend WithEvents PanelBasic As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As Easy.Win.EasyBase.BasicTreeView
    Friend WithEvents lblNodeText As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsSum As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbClientName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbLoginUser As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbAccountName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbReportID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PanelData As System.Windows.Forms.Panel
    ''' <summary>
    ''' The type name is written without a namespace and resolves through the Easy.Win.EasyGrid
    ''' import.
    ''' </summary>
    Friend WithEvents Grid As EasyGrid
    Friend WithEvents lblFilterDesc As System.Windows.Forms.Label
    Friend WithEvents PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents lblHeaderMessage As System.Windows.Forms.Label
    Friend WithEvents lblReportTitle As System.Windows.Forms.Label
    Friend WithEvents GridDynStyleDescViewer1 As Easy.Win.EasyUser.GridDynStyleDescViewer
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowGridDynDescViewer As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSelAll As C1.Win.C1Command.C1Command

    '基本属性
    Friend SystemID As Integer
    ''' <summary>
    ''' No settings field here has an initializer, so each String starts as Nothing, each Boolean as
    ''' False and each numeric field as 0 until it is assigned. For example, a caller that reads
    ''' ReportID before it is set gets Nothing.
    ''' </summary>
    Friend ReportID As String
    Friend ReportStyle As Short
    Friend SourceString As String
    '筛选属性
    Friend AttachFilterDescribe As String
    Friend AttachFilterSQL As String
    Friend AttachFilterSQLHaving As String
    Friend AttachOrderBySQL As String
    Friend AttachOrderByDescribe As String
    Friend FilterBasicTableName As String
    Friend FilterBasicDataStyle As Short
    Friend FilterBasicTableAlias As String
    Friend FilterBasicGroupTableName As String
    Friend FilterBasicGroupTableAlias As String
    Friend FilterQueryID As String
    Friend FilterQueryIDAsAppendFilter As Boolean
    Friend FilterSQLInitFixed As String
    Friend FilterDescInitFixed As String
    Friend FilterSQLInitTemp As String
    Friend FilterDescInitTemp As String
    ''' <summary>
    ''' ParametersInit and Parameters are separate fields of the same type, and neither is created
    ''' here. Both stay Nothing until assigned, and assigning one leaves the other unchanged.
    ''' </summary>
    Friend ParametersInit As ParameterCollection
    Friend FilterProjID As String
    Friend FilterParaDescFormat As String
    '其他
    Friend ReportTitle As String
    Friend LeverGroupReport As Boolean
    Friend SubtotalFields As String
    Friend SubtotalTexts As String
    Friend ShowRowNumber As Boolean
    Friend ShowFooter As Boolean
    Friend AllowSort As Boolean
    Friend AllowDragColumn As Boolean
    Friend AllowSetGrid As Boolean
    Friend AllowSetGridColFooter As Boolean
    Friend AllowSetGridColCaption As Boolean
    Friend AllowSetGridColFormat As Boolean
    Friend HideZero As Boolean
    Friend Merging As Boolean
    Friend MergingColsName As String
    ''' <summary>
    ''' Without an initializer, this field starts at the enum's zero value.
    ''' </summary>
    Friend RetrieveAfterOpen As RetrieveAfterOpenEnum
    Friend RetrieveAtSelectedBasicNode As Boolean
    Friend DefCollapseLevel As Short
    '过程属性
    Friend Parameters As ParameterCollection
    Friend AttachDynID As String
    '图表相关属性
    Friend Chart As C1Chart
    ''' <summary>
    ''' Chart is Friend, but this field and the three after it are Private, so only code inside this
    ''' class can read or change them.
    ''' </summary>
    Private ChartSplit As Splitter
    Private ChartDataBindType As Integer
    Private HasFilterParas As Boolean
    Private RetrieveFromServer As Boolean
    ''' <summary>
    ''' These are the only fields here with explicit starting values: first begins True and recalc
    ''' begins False.
    ''' </summary>
    Private first As Boolean = True
    Friend recalc As Boolean = False

    ''' <summary>
    ''' Any assignment to the fields above has to come after construction, because the constructor
    ''' sets none of them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on the disposing path and only when it exists, so a form
        ' with no container skips this step without failing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The login and filter-scheme handlers are detached, so a later login does not refresh a closed report.
        If disposing Then
            UserEvent = Nothing
            WhereEvent = Nothing
        End If
        ' Base disposal runs last on both paths, including when disposing is False, after the
        ' form's own cleanup is done.
        MyBase.Dispose(disposing)
    End Sub

End Class
