' Builds a Windows Forms user control around one C1FlexGrid, with a second C1FlexGrid docked
' inside it as a one-row footer. The fields hold the grid's display, editing, update and
' database-descriptor settings, and the class declares the public events it offers to host forms.
' The constructor sets up the footer to match the main grid's column count and first column, then
' places it in the main grid's own child controls. Dispose releases the designer's component
' container before the base control.
Imports System.ComponentModel

<DefaultEvent("ItemChanged"), ToolboxBitmap(GetType(EasyGrid), "Easy.Win.EasyGrid.bmp"), DefaultProperty("Item")> _
Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Main data grid; WithEvents lets handlers in this class attach to it through Handles clauses.
    ''' </summary>
    Private WithEvents C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Footer grid, which the constructor nests inside the main grid rather than placing beside it.
    ''' </summary>
    Private WithEvents C1FooterGrid As C1.Win.C1FlexGrid.C1FlexGrid

    Private m_ShowCaption As Boolean = True
    Private m_ShowFooter As Boolean
    Private m_HideZero As Boolean
    ''' <summary>
    ''' Defaults to KeyColumns, so until changed the update setting names key columns.
    ''' </summary>
    Private m_WhereClause As WhereClauseEnum = WhereClauseEnum.KeyColumns
    Private m_DataOrderColumn As String
    Private m_KeyActionEnter As KeyActionEnterEnum = KeyActionEnterEnum.MoveAcross
    ''' <summary>
    ''' Default modification mode is DeleteThenInsert.
    ''' </summary>
    Private m_Modification As ModificationEnum = ModificationEnum.DeleteThenInsert
    Private m_AllowUpdate As Boolean = True
    Private m_ItemError As Boolean
    Private m_UpdateTableName As String
    Private m_SourceString As String
    Private m_Connection As EasyDBConnection

    ''' <summary>
    ''' Both collections are given this control as their owner when the control is created.
    ''' </summary>
    Private m_Cols As New ColumnCollection(Me)
    ''' <summary>
    ''' WithEvents, so events raised by the row collection can be handled in this class.
    ''' </summary>
    Private WithEvents m_Rows As New RowCollection(Me)

    Private BeforeEditCellValue As Object

    Private m_DB_Descript As String
    Private m_DB_AllowEditing As Boolean
    Private m_DB_EditableExpress As String
    ''' <summary>
    ''' Starts as True, unlike most of the other DB settings, which start as False or Nothing.
    ''' </summary>
    Private m_DB_AllowEmpty As Boolean = True
    Private m_DB_SelActiveBy As String
    Private m_DB_RelField As String
    Private m_DB_SelSourceString As String
    Private m_DB_FilterField As String
    Private m_DB_SelSrcAttachFilter As String
    Private m_DB_SelSrcTempAttachFilter As String
    Private m_DB_SourceString As String
    Private m_DB_GridID As Short

    ''' <summary>
    ''' Browsable(False) hides the field from the property grid and EditorBrowsableState.Never hides
    ''' it from IntelliSense; the same pair appears on several public fields below.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never), Browsable(False), DefaultValue(GetType(Object), Nothing)> _
    Public DataWindow As Object

    <Browsable(False), DefaultValue(-1), EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    Public DB_CopyRow As Object

    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    Public Script As Object

    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    Public DynamicStyles As String

    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    Public C1ContextMenu As Object

    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    Public DynStyleDescViewer As Object

    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), Browsable(False), DefaultValue(GetType(Object), Nothing)> _
    Public DB_SubtotalFields As String

    Private m_DB_MustInputExpress As String
    Private m_DB_SourceFilter As String

    ''' <summary>
    ''' Top Or Left matches the usual Windows Forms anchor default.
    ''' </summary>
    Private m_DB_Anchor As AnchorStyles = (AnchorStyles.Top Or AnchorStyles.Left)
    Private m_PrintAutoWidth As Boolean = True
    Private m_PrintAutoHeight As Boolean = True
    Private m_DB_ActiveColBeginNew As String
    Private m_DB_IsCopy As Boolean
    ''' <summary>
    ''' An Integer starting at 1, not a Boolean, so values other than 0 and 1 can be stored.
    ''' </summary>
    Private m_DB_Visible As Integer = 1
    Private m_DB_VisibleExpress As String
    Private m_DB_Filter As Boolean = True
    Private m_DB_FilterIndex As Integer
    Private m_DB_Protect As Boolean

    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), Browsable(False), DefaultValue(GetType(Object), Nothing)> _
    Public DB_AbleUsers As String

    Private m_DB_Tag As String
    Private m_DB_EditDefaultRows As Integer
    ''' <summary>
    ''' Defaults to MoveAcrossAddNew, whereas m_KeyActionEnter above defaults to MoveAcross.
    ''' </summary>
    Private m_DB_KeyActionEnter As KeyActionEnterEnum = KeyActionEnterEnum.MoveAcrossAddNew

    ''' <summary>
    ''' Row selection mode by default.
    ''' </summary>
    Private m_DB_SelectionMode As C1.Win.C1FlexGrid.SelectionModeEnum = C1.Win.C1FlexGrid.SelectionModeEnum.Row

    ''' <summary>
    ''' Public events for consumers of the control.
    ''' </summary>
    Public Event RetrieveStart As RetrieveStartEventHandler
    Public Event RetrieveEnd As RetrieveEndEventHandler
    Public Event RetrieveRowEnd As RetrieveRowEndEventHandler
    Public Event BeforeInsertRow As BeforeInsertRowEventHandler
    Public Event AfterInsertRow As AfterInsertRowEventHandler
    Public Event BeforeDeleteRow As BeforeDeleteRowEventHandler
    Public Event AfterDeleteRow As AfterDeleteRowEventHandler
    Public Event EnterCell As EnterCellEventHandler
    Public Event LeaveCell As LeaveCellEventHandler
    Public Event CellButtonClick As CellButtonClickEventHandler
    Public Event BeforeSort As BeforeSortEventHandler
    Public Event AfterSort As AfterSortEventHandler
    Public Event AfterDragColumn As AfterDragColumnEventHandler
    Public Event AfterDragRow As AfterDragRowEventHandler
    Public Event AfterFreezeColumn As AfterFreezeColumnEventHandler
    Public Event AfterFreezeRow As AfterFreezeRowEventHandler
    Public Event BeforeDragColumn As BeforeDragColumnEventHandler
    Public Event BeforeDragRow As BeforeDragRowEventHandler
    Public Event BeforeFreezeColumn As BeforeFreezeColumnEventHandler
    Public Event BeforeFreezeRow As BeforeFreezeRowEventHandler
    Public Event BeforeResizeColumn As BeforeResizeColumnEventHandler
    Public Event AfterResizeColumn As AfterResizeColumnEventHandler
    Public Event BeforeResizeRow As BeforeResizeRowEventHandler
    Public Event AfterResizeRow As AfterResizeRowEventHandler
    Public Event AfterRowColChange As AfterRowColChangeEventHandler
    Public Event BeforeRowColChange As BeforeRowColChangeEventHandler
    Public Event ShowScrollTip As ShowScrollTipEventHandler
    Public Event BeforeEdit As BeforeEditEventHandler
    Public Event AfterEdit As AfterEditEventHandler
    Public Event ValidateEdit As ValidateEditEventHandler
    Public Event UpdateStart As UpdateStartEventHandler
    Public Event UpdateEnd As UpdateEndEventHandler
    Public Event ChangeEdit As ChangeEditEventHandler

    Public Event ItemChanged As ItemChangedEventHandler
    Public Event Click As ClickEventHandler
    Public Event DoubleClick As DoubleClickEventHandler
    Public Event KeyDownEdit As KeyDownEditEventHandler
    Public Event KeyPress As KeyPressEventHandler
    Public Event KeyPressEdit As KeyPressEditEventHandler
    Public Event KeyUpEdit As KeyUpEditEventHandler
    Public Event MouseDown As MouseDownEventHandler
    Public Event MouseMove As MouseMoveEventHandler
    Public Event MouseUp As MouseUpEventHandler
    Public Event FooterClick As FooterClickEventHandler
    Public Event GetDefaultValue As GetDefaultValueEventHandler

    Public BatchEditItemValue As Boolean

    Private _UserEditorEditing As Boolean

    Private m_ExtendCols As Boolean
    Private m_ExtendColName As String
    Private BeforeResizeColWidth As Integer
    Private AutosizeColumn As Boolean
    Private m_AutoSizeRowsHeight As Boolean

    Friend _C1Processing As Boolean
    ''' <summary>
    ''' Same text the constructor writes into footer cell (0,0).
    ''' </summary>
    Private m_FooterText As String = "合计"
    Private m_RowNumberCaption As String
    Private _CancelEdit As Boolean

    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Public CancelEdit As Boolean

    Public Event BeforeSelChange As BeforeSelChangeEventHandler
    Public Event AfterSelChange As AfterSelChangeEventHandler

    Private _UserSetRowsSelected As Boolean
    Private _BeforeEditCellValue As C1.Win.C1FlexGrid.CheckEnum
    Private ConrolPress As Boolean
    Private m_FocusAutoEdit As Boolean
    Private GridSourceString As String
    Private m_DataSource As DataTable
    Friend _FilterRowFill As Boolean
    Private m_HighLight As HighLightEnum = HighLightEnum.Always
    Public Event SetupEditor As SetupEditorEventHandler
    Private m_FooterMerging As New FooterMergingCls(Me)
    Private _filterRow As FilterRow
    Private m_ShowFilterRow As Boolean

    Public SynLoadImage As Boolean

    ''' <summary>
    ''' Runs InitializeComponent first, because the footer setup below reads C1FlexGrid's columns
    ''' and needs both grids to exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Read-only footer with no highlight, focus rectangle or border, so it looks like a
        ' summary line and not like an editable grid.
        With C1FooterGrid
            .Visible = False
            .AllowEditing = False
            .HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
            .Styles.EmptyArea.BackColor = Color.White
            .FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
            ' The column count and the first column's visibility and width are copied once, at
            ' construction; later column changes on the main grid are not copied by this code.
            .Cols.Count = C1FlexGrid.Cols.Count
            .Cols(0).Visible = C1FlexGrid.Cols(0).Visible
            .Cols(0).Width = C1FlexGrid.Cols(0).Width
            ' Two rows, none fixed, with row 1 hidden, so row 0 is the only row shown.
            .Rows.Count = 2
            .Rows.Fixed = 0
            .Rows(1).Visible = False
            ' No scroll bars, and the height set to row 0's display height, so exactly one row
            ' fits in the footer.
            .ScrollBars = System.Windows.Forms.ScrollBars.None
            .BackColor = Color.FloralWhite
            .Height = .Rows(0).HeightDisplay
            .Item(0, 0) = "合计"
            ' Docking at the bottom applies within the main grid, because the footer is added to
            ' C1FlexGrid.Controls below.
            .Dock = DockStyle.Bottom
        End With
        ' Making the footer a child of the main grid keeps it at the grid's bottom edge when the
        ' grid resizes.
        C1FlexGrid.Controls.Add(C1FooterGrid)
    End Sub

    ''' <summary>
    ''' Standard designer Dispose pattern: managed components are released only when disposing is
    ''' True.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components can be Nothing when no designer components were created, so it is checked
            ' before Dispose is called.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose is called on both paths, including when disposing is False.
        MyBase.Dispose(disposing)
    End Sub

End Class
