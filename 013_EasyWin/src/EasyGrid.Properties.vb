' Exposes the grid control's settings, most of which either keep a value in a private field or
' pass straight through to the embedded main C1FlexGrid and its companion footer grid. The footer
' grid's columns line up with the main grid's, so settings that change column layout or width are
' applied to both grids. Public row and column indexes are zero-based data positions: the fixed
' header rows and the leading column 0, which holds row numbers, are subtracted. Original cell
' values come from the row-state buffers kept by the Rows collection, with separate buffers for
' live rows and deleted rows.
Option Strict On
Option Explicit On 

Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Friend wrapper so code elsewhere in the assembly can raise GetDefaultValue with this control
    ''' as sender; whatever handlers set on e is on the same object the caller passed in.
    ''' </summary>
    Friend Sub _GetDefaultValue(ByVal e As GetDefaultValueEventArgs)
        RaiseEvent GetDefaultValue(Me, e)
    End Sub

#Region " 容器属性 "
    ''' <summary>
    ''' Hidden from the designer property grid; the value is only stored, and assigning it opens
    ''' nothing and checks nothing.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DefaultValue(GetType(EasyDBConnection), Nothing)> _
    Public Property Connection() As EasyDBConnection
        Get
            Return m_Connection
        End Get
        Set(ByVal Value As EasyDBConnection)
            m_Connection = Value
        End Set
    End Property

    <System.ComponentModel.Category("数据"), System.ComponentModel.DefaultValue(GetType(Object), Nothing), _
                System.ComponentModel.Editor(GetType(StringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
                System.ComponentModel.Description("填充表格的数据源语句。")> _
    Public Property SourceString() As String
        Get
            Return m_SourceString
        End Get
        Set(ByVal Value As String)
            m_SourceString = Value
        End Set
    End Property

    <System.ComponentModel.Category("数据"), System.ComponentModel.Description("更新的表名称。"), _
        System.ComponentModel.DefaultValue(GetType(Object), Nothing)> _
    Public Property UpdateTableName() As String
        Get
            Return m_UpdateTableName
        End Get
        Set(ByVal Value As String)
            m_UpdateTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue attribute pairs the enum type with a member name, which the designer
    ''' converts to the enum value when deciding whether to serialize the property.
    ''' </summary>
    <System.ComponentModel.Category("数据"), System.ComponentModel.Description("更新方式。"), _
        System.ComponentModel.DefaultValue(GetType(ModificationEnum), "DeleteThenInsert")> _
    Public Property Modification() As ModificationEnum
        Get
            Return m_Modification
        End Get
        Set(ByVal Value As ModificationEnum)
            m_Modification = Value
        End Set
    End Property

    <System.ComponentModel.Category("数据"), System.ComponentModel.Description("更新关键字生成方式。"), _
        System.ComponentModel.DefaultValue(GetType(WhereClauseEnum), "KeyColumns")> _
    Public Property WhereClause() As WhereClauseEnum
        Get
            Return m_WhereClause
        End Get
        Set(ByVal Value As WhereClauseEnum)
            m_WhereClause = Value
        End Set
    End Property

    <System.ComponentModel.Category("数据"), System.ComponentModel.DefaultValue(True), _
        System.ComponentModel.Description("决定是否允许表格将数据更新到数据库中。")> _
    Public Property AllowUpdate() As Boolean
        Get
            Return m_AllowUpdate
        End Get
        Set(ByVal Value As Boolean)
            m_AllowUpdate = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag; nothing is repainted here, so the change shows once the grid redraws
    ''' its cells.
    ''' </summary>
    <System.ComponentModel.Category("数据"), System.ComponentModel.DefaultValue(False), _
        System.ComponentModel.Description("决定表格中是否隐藏数据类型为零的数据。")> _
    Public Property HideZero() As Boolean
        Get
            Return Me.m_HideZero
        End Get
        Set(ByVal Value As Boolean)
            m_HideZero = Value
        End Set
    End Property

    <System.ComponentModel.Category("外观"), System.ComponentModel.DefaultValue(False), _
        System.ComponentModel.Description("决定表格是否显示行号。")> _
    Public Property ShowRowNumber() As Boolean
        Get
            ' There is no backing field: the visibility of main-grid column 0, the row-number
            ' column, is the stored state.
            Return Me.C1FlexGrid.Cols(0).Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning the current value does nothing, so cells are not cleared and footer text
            ' is not reapplied needlessly.
            If Value <> Me.C1FlexGrid.Cols(0).Visible Then
                If Value And Not Me.C1FlexGrid.Cols(0).Visible Then
                    ' Row numbers are written only when the column is being turned on, so a hidden
                    ' number column is never renumbered.
                    SetRowNumber(Me.C1FlexGrid, Me.m_Rows.TailRow, 1, -1)
                End If
                Me.C1FlexGrid.Cols(0).Visible = Value
                ' The footer grid's column 0 follows the main grid so footer cells stay under
                ' their data columns.
                Me.C1FooterGrid.Cols(0).Visible = Value
                ' Data column i sits in grid column i + 1 because of the number column; both
                ' footer rows are blanked for each visible column that has neither Footer1 nor
                ' Footer2 text.
                For i As Int32 = 0 To Me.m_Cols.Count - 1
                    If Me.m_Cols(i).Visible And Me.m_Cols(i).Footer1 = "" And Me.m_Cols(i).Footer2 = "" Then
                        Me.C1FooterGrid(0, i + 1) = ""
                        Me.C1FooterGrid(1, i + 1) = ""
                    End If
                Next
                ' Assigning the stored footer text back through the FooterText property makes its
                ' setter run again over the footer cells just cleared.
                Me.FooterText = Me.m_FooterText
            End If
        End Set
    End Property


#End Region

#Region " 布局属性 "
    <System.ComponentModel.Category("外观"), System.ComponentModel.Description("决定表格是否显示列标题。"), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property ShowCaption() As Boolean
        Get
            Return m_ShowCaption
        End Get
        Set(ByVal Value As Boolean)
            ' All fixed rows are shown or hidden together, and only on an actual change; the field
            ' is updated either way.
            If Me.m_ShowCaption <> Value Then
                For i As Int32 = 0 To Me.C1FlexGrid.Rows.Fixed - 1
                    Me.C1FlexGrid.Rows(i).Visible = Value
                Next
            End If
            m_ShowCaption = Value
        End Set
    End Property

    <System.ComponentModel.Category("外观"), System.ComponentModel.Description("决定表格是否显示脚注。"), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property ShowFooter() As Boolean
        Get
            Return m_ShowFooter
        End Get
        Set(ByVal Value As Boolean)
            ' SetTailRow runs on every assignment, even when the value is unchanged, and after
            ' both the footer visibility and the field have been set.
            Me.C1FooterGrid.Visible = Value
            m_ShowFooter = Value
            Me.m_Rows.SetTailRow()
        End Set
    End Property


#End Region

#Region " 行为属性 "

    <System.ComponentModel.Category("行为"), System.ComponentModel.Description("回车移动焦点方式。"), _
        System.ComponentModel.DefaultValue(GetType(KeyActionEnterEnum), "MoveAcross")> _
    Public Property KeyActionEnter() As KeyActionEnterEnum
        Get
            Return m_KeyActionEnter
        End Get
        Set(ByVal Value As KeyActionEnterEnum)
            m_KeyActionEnter = Value
        End Set
    End Property

    <System.ComponentModel.Category("行为"), System.ComponentModel.Description("决定表格内容是否可修改。"), _
        System.ComponentModel.DefaultValue(False)> _
    Public Property AllowEditing() As Boolean
        Get
            Return Me.C1FlexGrid.AllowEditing
        End Get
        Set(ByVal Value As Boolean)
            ' FinishEditing runs before editing is switched off, so a cell being edited is ended
            ' while editing is still allowed; turning editing on skips it.
            If Not Value Then FinishEditing()
            Me.C1FlexGrid.AllowEditing = Value
        End Set
    End Property

    ''' <summary>
    ''' This setting, and the dragging, resizing, sorting and scroll bar settings after it, go to
    ''' the main grid only; the footer grid is not changed.
    ''' </summary>
    <System.ComponentModel.Category("行为"), System.ComponentModel.DefaultValue(GetType(AllowFreezingEnum), "None")> _
    Public Property AllowFreezing() As AllowFreezingEnum
        Get
            Return Me.C1FlexGrid.AllowFreezing
        End Get
        Set(ByVal Value As AllowFreezingEnum)
            Me.C1FlexGrid.AllowFreezing = Value
        End Set
    End Property

    <System.ComponentModel.Category("行为"), System.ComponentModel.DefaultValue(GetType(AllowDraggingEnum), "Columns")> _
    Public Property AllowDragging() As AllowDraggingEnum
        Get
            Return Me.C1FlexGrid.AllowDragging
        End Get
        Set(ByVal Value As AllowDraggingEnum)
            Me.C1FlexGrid.AllowDragging = Value
        End Set
    End Property

    <System.ComponentModel.Category("行为"), System.ComponentModel.DefaultValue(GetType(AllowResizingEnum), "Columns")> _
    Public Property AllowResizing() As AllowResizingEnum
        Get
            Return Me.C1FlexGrid.AllowResizing
        End Get
        Set(ByVal Value As AllowResizingEnum)
            Me.C1FlexGrid.AllowResizing = Value
        End Set
    End Property

    <System.ComponentModel.Category("行为"), System.ComponentModel.DefaultValue(GetType(AllowSortingEnum), "SingleColumn")> _
    Public Property AllowSorting() As AllowSortingEnum
        Get
            Return Me.C1FlexGrid.AllowSorting
        End Get
        Set(ByVal Value As AllowSortingEnum)
            Me.C1FlexGrid.AllowSorting = Value
        End Set
    End Property

    <System.ComponentModel.Category("行为"), System.ComponentModel.DefaultValue(GetType(SelectionModeEnum), "Row")> _
    Public Property SelectionMode() As SelectionModeEnum
        Get
            Return Me.C1FlexGrid.SelectionMode
        End Get
        Set(ByVal Value As SelectionModeEnum)
            ' Only when switching from Row to ListBox mode with the Transparent highlight, and
            ' only if the cursor is on a data row, the border element of that row's style is
            ' cleared; its other style elements stay.
            If Me.m_HighLight = HighLightEnum.Transparent _
                AndAlso Me.C1FlexGrid.SelectionMode = SelectionModeEnum.Row _
                AndAlso Value = SelectionModeEnum.ListBox AndAlso Me.C1FlexGrid.Row >= Me.C1FlexGrid.Rows.Fixed Then
                Me.C1FlexGrid.Rows(Me.C1FlexGrid.Row).StyleNew.Clear(StyleElementFlags.Border)
            End If
            Me.C1FlexGrid.SelectionMode = Value
        End Set
    End Property

    <System.ComponentModel.Category("外观"), System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.ScrollBars), "Both")> _
    Public Property ScrollBars() As System.Windows.Forms.ScrollBars
        Get
            Return Me.C1FlexGrid.ScrollBars
        End Get
        Set(ByVal Value As System.Windows.Forms.ScrollBars)
            Me.C1FlexGrid.ScrollBars = Value
        End Set
    End Property

#End Region

#Region " 布局属性 "
    <System.ComponentModel.Category("布局"), System.ComponentModel.DefaultValue(False)> _
    Public Property ExtendLastCol() As Boolean
        Get
            Return Me.C1FlexGrid.ExtendLastCol
        End Get
        Set(ByVal Value As Boolean)
            ' Both grids get the same setting so the last footer column stretches exactly like the
            ' last data column.
            Me.C1FlexGrid.ExtendLastCol = Value
            Me.C1FooterGrid.ExtendLastCol = Value
        End Set
    End Property

#End Region

#Region " 特殊属性 "
    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(False)> Public Property ItemError() As Boolean
        Get
            Return m_ItemError
        End Get
        Set(ByVal Value As Boolean)
            m_ItemError = Value
        End Set
    End Property

    <System.ComponentModel.Category("数据"), System.ComponentModel.Description("设定表格数据的索引列，这列数据表格将自动按输入顺序编号。"), _
    System.ComponentModel.DefaultValue(GetType(Object), Nothing)> Public Property DataOrderColumn() As String
        Get
            Return m_DataOrderColumn
        End Get
        Set(ByVal Value As String)
            m_DataOrderColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the main grid only; the footer grid keeps redrawing.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(True)> _
    Public Property Redraw() As Boolean
        Get
            Return Me.C1FlexGrid.Redraw
        End Get
        Set(ByVal Value As Boolean)
            Me.C1FlexGrid.Redraw = Value
        End Set
    End Property

    ''' <summary>
    ''' Not shown in the designer; the value is a zero-based data row, or -1 when there is no data
    ''' row under the cursor.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(-1)> _
    Public Property Row() As Int32
        Get
            With Me.C1FlexGrid
                ' The checks run in order: with no data rows the answer is -1 whatever the cursor
                ' is on; a cursor past Rows.Count - TailRow is clamped to the last data row; a
                ' cursor on a header row gives -1. Example: with one fixed row and the cursor on
                ' grid row 3, the result is 2.
                If Me.m_Rows.Count = 0 Then
                    Return -1
                ElseIf .Row > .Rows.Count - Me.m_Rows.TailRow Then
                    Return Me.m_Rows.Count - 1
                ElseIf .Row < .Rows.Fixed Then
                    Return -1
                Else
                    Return .Row - .Rows.Fixed
                End If
            End With
        End Get
        Set(ByVal Value As Int32)
            ' Out-of-range values are ignored without error, e.g. 5 when there are five data rows;
            ' 2 with one fixed row moves the cursor to grid row 3.
            If Value >= 0 And Value <= Me.m_Rows.Count - 1 Then
                With Me.C1FlexGrid
                    .Row = Value + .Rows.Fixed
                End With
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property ColumnInfo() As String
        Get
            ' The column layout round-trips as text through ToString and FromString;
            ' EditorBrowsable Never also hides it from code completion.
            Return Me.m_Cols.ToString
        End Get
        Set(ByVal Value As String)
            Me.m_Cols.FromString(Value)
        End Set
    End Property

    <System.ComponentModel.Category("布局")> Public Property Cols() As ColumnCollection
        Get
            Return m_Cols
        End Get
        Set(ByVal Value As ColumnCollection)
            ' The existing collection is refilled from the assigned one's text form rather than
            ' replaced, so references to m_Cols held elsewhere stay valid; a Nothing value fails
            ' at Value.ToString.
            Me.m_Cols.FromString(Value.ToString)
        End Set
    End Property

    <System.ComponentModel.Category("布局"), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Rows() As RowCollection
        Get
            Return m_Rows
        End Get
    End Property


    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(0)> _
    Public Property Col() As Int32
        Get
            With Me.C1FlexGrid
                ' One grid column means only the number column exists, so -1; a cursor beyond the
                ' last column clamps, e.g. six grid columns give 4; otherwise grid column 3 gives
                ' 2.
                If .Cols.Count <= 1 Then
                    Return -1
                ElseIf .Col >= .Cols.Count Then
                    Return .Cols.Count - 2
                Else
                    Return .Col - 1
                End If
            End With
        End Get
        Set(ByVal Value As Int32)
            ' No range check is made; -1 puts the cursor on the number column.
            Me.C1FlexGrid.Col = Value + 1
        End Set
    End Property

    ''' <summary>
    ''' Returns the inner grid itself, so changes made through it skip the index offsets and footer
    ''' syncing done by this control.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> ReadOnly Public Property FlexGrid() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return Me.C1FlexGrid
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> ReadOnly Public Property FooterGrid() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return Me.C1FooterGrid
        End Get
    End Property

    Public Property [ItemOriginal](ByVal Row As Int32, ByVal Col As Int32, Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer) As Object
        Get
            ' For the live buffer, a cell marked DataModified or NewModified answers with the
            ' value saved in its cell state; any other cell answers with its current value from
            ' Item. Deleted rows always answer from the saved state.
            If Buffer = BufferNameEnum.PrimaryBuffer Then
                If Me.m_Rows.nRowState(Row).CellState(Col).ModifiedState = ModifiedStateEnum.DataModified _
                        Or Me.m_Rows.nRowState(Row).CellState(Col).ModifiedState = ModifiedStateEnum.NewModified Then
                    Return Me.m_Rows.nRowState(Row).CellState(Col).Data
                Else
                    Return Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                End If
            Else
                Return Me.m_Rows.nDeletedRowState(Row).CellState(Col).Data
            End If
        End Get
        Set(ByVal Value As Object)
            ' The setter writes the saved value directly without looking at or changing the cell's
            ' modified state.
            If Buffer = BufferNameEnum.PrimaryBuffer Then
                Me.m_Rows.nRowState(Row).CellState(Col).Data = Value
            Else
                Me.m_Rows.nDeletedRowState(Row).CellState(Col).Data = Value
            End If
        End Set
    End Property

    Public ReadOnly Property [ItemOriginal](ByVal Row As Int32, ByVal ColName As String, Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer) As Object
        Get
            ' Resolves the name with IndexOf and its True argument, then uses the numeric
            ' overload, so the buffer rules are the same.
            Dim Col As Int32 = Me.m_Cols.IndexOf(ColName, True)
            Return Me.[ItemOriginal](Row, Col, Buffer)
        End Get
    End Property
#End Region

End Class
