' Reads and writes single cells of the wrapped C1FlexGrid, turning raw cell contents into typed
' values according to each column's FieldType and keeping per-cell and per-row modification state
' in step. Logical indices are zero-based: a logical row maps to grid row Row + Rows.Fixed and a
' logical column to grid column Col + 1. The integer Item overload does all the work, and the name
' and Object overloads only resolve indices and delegate to it. Its setter reads the old value
' through the getter and marks the cell modified through ItemState before it writes the grid. It
' then updates sums and footers and raises ItemChanged. The DeletedBuffer bypasses the grid and
' reads or writes the stored cell data of deleted rows.
#Region " Imports "

Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input

#End Region

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

#Region " Variables "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Core typed accessor. In the primary buffer the getter reads the grid, and the setter
    ''' normalizes the value, detects a change, updates state, writes the grid and notifies
    ''' listeners.
    ''' </summary>
    Public Property Item(ByVal Row As Integer, ByVal Col As Integer, _
                         Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer, _
                         Optional ByVal RaiseItemChanged As Boolean = True) As Object
        'Get
        Get
            If Buffer = BufferNameEnum.PrimaryBuffer Then
                With C1FlexGrid
                    ' A negative logical row or column gives Nothing instead of reaching the grid.
                    If Row < 0 Or Col < 0 Then
                        Return Nothing
                    End If
                    ' Converts to a grid row. For example, with one fixed row, logical cell (0, 0)
                    ' is grid cell (1, 1).
                    Row = Row + .Rows.Fixed
                    Select Case m_Cols.Item(Col).FieldType
                        Case Column.FieldTypeEnum.String
                            If IsDBNull(.Item(Row, Col + 1)) Then
                                Return ""
                            End If
                            Return CStr(.Item(Row, Col + 1))
                        Case Column.FieldTypeEnum.Numeric
                            If .Cols(Col + 1).DataMap Is Nothing Then
                                If .Cols(Col + 1).Format = "" Then
                                    ' An unformatted, unmapped numeric cell is turned into a
                                    ' number from its raw stored value.
                                    Return GetDigit(EasyFC.IsNull(.Item(Row, Col + 1), "", "", False))
                                Else
                                    ' A formatted column is read from its display text instead, so
                                    ' the result follows what the user sees.
                                    Dim v As Object = GetDigit(.GetDataDisplay(Row, Col + 1))
                                    ' A percent mask whose display text lacks the trailing "%"
                                    ' holds the value scaled by 100. If GetDigit yields 12.5, the
                                    ' result is 0.125.
                                    If m_Cols.Item(Col).EditMask = "%" AndAlso Strings.Right(.GetDataDisplay(Row, Col + 1), 1) <> "%" Then
                                        v = v / 100
                                    End If
                                    Return v
                                End If
                            Else
                                ' A column with a DataMap stores the map key, so the raw value is
                                ' converted with Val and the display text is ignored.
                                Return Val(.Item(Row, Col + 1))
                            End If
                        Case Column.FieldTypeEnum.Date
                            Dim d As Object
                            If IsDate(.Item(Row, Col + 1)) Then
                                d = .Item(Row, Col + 1)
                                ' Only values whose text has a space or comma are reformatted into
                                ' an ISO-style string. Other date values are returned as stored.
                                If InStr(d, " ") > 0 OrElse InStr(d, ",") > 0 Then
                                    ' A column format without an "H" has no hour part, so the time
                                    ' is dropped. An empty format keeps the full timestamp.
                                    If .Cols(Col + 1).Format <> "" AndAlso InStr(.Cols(Col + 1).Format, "H") = 0 Then
                                        d = Format(CDate(d), "yyyy-MM-dd")
                                    Else
                                        d = Format(CDate(d), "yyyy-MM-dd HH:mm:ss")
                                    End If
                                End If
                                Return d
                            Else
                                Return Nothing
                            End If
                        Case Column.FieldTypeEnum.Boolean
                            ' Booleans are returned as 1 or 0, which matches the numeric
                            ' comparison the setter makes.
                            Return IIf(CBool(.Item(Row, Col + 1)), 1, 0)
                        Case Column.FieldTypeEnum.Object
                            ' A checkbox cell reports its check state as the strings "1" or "0",
                            ' not its stored value.
                            If .GetCellCheck(Row, Col + 1) = CheckEnum.None Then
                                Return .Item(Row, Col + 1)
                            Else
                                Return IIf(.GetCellCheck(Row, Col + 1) = CheckEnum.Checked, "1", "0")
                            End If
                        Case Column.FieldTypeEnum.Document
                            Return .GetUserData(Row, Col + 1)
                        Case Column.FieldTypeEnum.Image
                            ' A Standard editor keeps the picture as the cell image. Other editors
                            ' keep it in the cell's user data.
                            If m_Cols.Item(Col).DB_EditorType = Column.EditorTypeEnum.Standard Then
                                Return .GetCellImage(Row, Col + 1)
                            Else
                                Return EasyFC.IsNull(.GetUserData(Row, Col + 1), "", "", False)
                            End If
                        Case Column.FieldTypeEnum.Color
                            Dim CellStyle As CellStyle = .GetCellStyle(Row, Col + 1)
                            ' A cell with no style of its own reads as 0.
                            If CellStyle Is Nothing Then
                                Return 0
                            Else
                                Return CellStyle.BackColor.ToArgb()
                            End If
                        Case Else
                            If IsDBNull(.Item(Row, Col + 1)) Then
                                Return ""
                            End If
                            Return CStr(.Item(Row, Col + 1))
                    End Select
                End With
            Else
                ' A deleted-buffer row indexes the deleted-row state list directly, with no
                ' fixed-row offset.
                Return m_Rows.nDeletedRowState(Row).CellState(Col).Data
            End If
        End Get

        'Set
        Set(ByVal Value As Object)
            If Buffer = BufferNameEnum.PrimaryBuffer Then
                With C1FlexGrid
                    Dim d As Object, v2 As Object, v1 As Object, ns As Boolean
                    Dim CS As CellStyle, ActualRow As Integer

                    ' Negative indices are ignored silently, which mirrors the getter.
                    If Row < 0 Or Col < 0 Then Exit Property
                    ActualRow = Row + .Rows.Fixed
                    ' Captures the current typed value before normalizing. This value becomes
                    ' OldValue in ItemChanged and decides whether anything changed.
                    v1 = Item(Row, Col)
                    Select Case m_Cols.Item(Col).FieldType
                        Case Column.FieldTypeEnum.String, Column.FieldTypeEnum.Object
                            If IsDBNull(Value) Then
                                Value = ""
                            Else
                                Value = CStr(Value)
                            End If
                            ' String and Object cells are compared as text, so 5 and "5" count as
                            ' unchanged.
                            ns = CStr(v1) <> CStr(Value)
                        Case Column.FieldTypeEnum.Numeric
                            If .Cols(Col + 1).DataMap Is Nothing Then
                                If IsDBNull(Value) Then
                                    Value = 0
                                Else
                                    Value = Val(Value)
                                End If
                            Else
                                ' Mapped numeric columns store integer keys, so a value of 3.7
                                ' becomes 4.
                                Value = CInt(Val(Value))
                            End If
                            ns = v1 <> Value
                        Case Column.FieldTypeEnum.Date
                            If IsDBNull(Value) Then
                                Value = ""
                            Else
                                Value = CStr(Value)
                            End If
                            ns = CStr(v1) <> Value
                        Case Column.FieldTypeEnum.Boolean
                            If IsDBNull(Value) Then
                                Value = 0
                            ElseIf TypeOf Value Is Boolean Then
                                Value = IIf(CBool(Value), 1, 0)
                            Else
                                If TypeOf Value Is String Then
                                    ' Only the string "1" counts as true, so "yes" or "2" become
                                    ' 0.
                                    Value = IIf(Val(Value) = 1, 1, 0)
                                Else
                                    Value = Val(Value)
                                End If
                            End If
                            ns = v1 <> Value
                        Case Column.FieldTypeEnum.Image, Column.FieldTypeEnum.Document
                            ' Images and documents are compared by reference. The same instance
                            ' exits at once, with no grid rewrite and no event.
                            ns = v1 IsNot Value
                            If ns = False Then Exit Property
                        Case Column.FieldTypeEnum.Color
                            ns = v1 <> Value
                            ' Color marks the cell modified here and always re-applies the style,
                            ' even when the color is unchanged.
                            If ns Then ItemState(Row, Col, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified
                            CS = .GetCellStyle(ActualRow, Col + 1)
                            If CS Is Nothing Then
                                ' Each colored cell gets its own named style, for example
                                ' "Color3_2" for grid row 3 and grid column 2, so changing one
                                ' cell does not recolor others.
                                CS = .Styles.Add("Color" & ActualRow & "_" & (Col + 1))
                            End If
                            CS.BackColor = System.Drawing.Color.FromArgb(CInt(Value))
                            .SetCellStyle(ActualRow, Col + 1, CS)
                        Case Else
                            If IsDBNull(Value) Then
                                Value = ""
                            Else
                                Value = CStr(Value)
                            End If
                            ns = CStr(v1) <> CStr(Value)
                    End Select

                    If ns Then
                        ' v2 is the value to display. For a numeric column with hide-zero enabled,
                        ' 0 is shown as an empty cell while Value stays 0 for the event.
                        If m_Cols.Item(Col).FieldType = Column.FieldTypeEnum.Numeric AndAlso (m_HideZero Or m_Cols.Item(Col).HideZero) Then v2 = IIf(Value <> 0, Value, "") Else v2 = Value
                        ' Must run before the grid is written. On the cell's first change,
                        ' ItemState copies the still-unchanged grid value into the cell state as
                        ' the original data.
                        ItemState(Row, Col, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified
                        ' Checkbox cells are written through their check state further down, not
                        ' through Item.
                        If .GetCellCheck(ActualRow, Col + 1) = CheckEnum.None Then
                            If .Cols(Col + 1).Editor Is Nothing Then
                                If m_Cols.Item(Col).FieldType = Column.FieldTypeEnum.Image Then
                                    If m_Cols.Item(Col).DB_EditorType = Column.EditorTypeEnum.Standard Then
                                        .SetCellImage(ActualRow, Col + 1, v2)
                                    Else
                                        .SetUserData(ActualRow, Col + 1, v2)
                                    End If
                                ElseIf m_Cols.Item(Col).FieldType <> Column.FieldTypeEnum.Color Then
                                    ' Color cells were already styled above, so they get no cell
                                    ' value.
                                    .Item(ActualRow, Col + 1) = v2
                                End If
                            Else
                                d = .Cols(Col + 1).Editor
                                ' When a visible Easy input editor owns the column, its text is
                                ' updated too, so the editor and the cell show the same value.
                                If d.Visible AndAlso (TypeOf d Is EasyComboBox Or TypeOf d Is EasyDatePicker Or TypeOf d Is EasyTextBox) Then
                                    d.Text = v2
                                    .Item(ActualRow, Col + 1) = v2
                                ElseIf m_Cols.Item(Col).FieldType = Column.FieldTypeEnum.Document Then
                                    .SetUserData(ActualRow, Col + 1, v2)
                                ElseIf m_Cols.Item(Col).FieldType = Column.FieldTypeEnum.Image Then
                                    If m_Cols.Item(Col).DB_EditorType = Column.EditorTypeEnum.Standard Then
                                        .SetCellImage(ActualRow, Col + 1, v2)
                                    Else
                                        .SetUserData(ActualRow, Col + 1, v2)
                                    End If
                                ElseIf m_Cols.Item(Col).FieldType <> Column.FieldTypeEnum.Color Then
                                    .Item(ActualRow, Col + 1) = v2
                                End If
                            End If
                        Else
                            ' Value is compared with "1", so the normalized Boolean 1 or the text
                            ' "1" checks the box and anything else clears it.
                            .SetCellCheck(ActualRow, Col + 1, IIf(Value = "1", CheckEnum.Checked, CheckEnum.Unchecked))
                        End If
                        If RaiseItemChanged Then
                            ' Running totals are refreshed before listeners see the change. The
                            ' footer is skipped while BatchEditItemValue is set.
                            Call FieldSum(Me, Row, Col)
                            If BatchEditItemValue = False Then Call SetFooter(Me, Col)
                            Dim ChangedArgs As New ItemChangedEventArgs()
                            With ChangedArgs
                                .m_Row = Row
                                .m_Col = Col
                                .m_NewValue = Value
                                .m_OldValue = v1
                                ' OriginalValue is the data captured when the cell was first
                                ' marked modified, so it can differ from OldValue after several
                                ' edits.
                                .m_OriginalValue = m_Rows.nRowState(Row).CellState(Col).Data
                            End With
                            RaiseEvent ItemChanged(Me, ChangedArgs)
                        ElseIf BatchEditItemValue = False Then
                            Call SetFooter(Me, Col)
                        End If
                        If m_AutoSizeRowsHeight Then Call AutoSizeRow(Row)
                    ' An unchanged value is still written back to plain cells, which re-applies
                    ' the hide-zero display without marking state or raising events.
                    ElseIf .GetCellCheck(ActualRow, Col + 1) = CheckEnum.None AndAlso m_Cols.Item(Col).FieldType <> Column.FieldTypeEnum.Color Then
                        If m_Cols.Item(Col).FieldType = Column.FieldTypeEnum.Numeric And (m_HideZero Or m_Cols.Item(Col).HideZero) Then Value = IIf(Value <> 0, Value, "")
                        .Item(ActualRow, Col + 1) = Value
                    End If
                End With
            Else
                ' Deleted-buffer writes only replace the stored data. They update no state, grid
                ' or events.
                m_Rows.nDeletedRowState(Row).CellState(Col).Data = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column name is resolved through IndexOf and then handled like the integer overload;
    ''' a row of Nothing is the current row, as in the overload below.
    ''' </summary>
    Public Property Item(ByVal Row As Object, ByVal ColName As String, _
            Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer, _
            Optional ByVal RaiseItemChanged As Boolean = True) As Object
        Get
            Return Me.Item(Row, m_Cols.IndexOf(ColName, True), Buffer, RaiseItemChanged)
        End Get
        Set(ByVal Value As Object)
            Me.Item(Row, m_Cols.IndexOf(ColName, True), Buffer, RaiseItemChanged) = Value
        End Set
    End Property

    ''' <summary>
    ''' Flexible accessor. Each argument may be an index, a column name or missing, and missing
    ''' parts default to the current cell.
    ''' </summary>
    Public Property Item(Optional ByVal Row As Object = Nothing, _
                Optional ByVal Col As Object = Nothing, _
                                 Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer, _
                                 Optional ByVal RaiseItemChanged As Boolean = True) As Object
        Get
            ' A missing row or column means the current cell; a single name is a column of the current row.
            If IsNothing(Col) AndAlso Not IsNumeric(Row) AndAlso CStr(Row) <> "" Then Col = Row : Row = Nothing
            ' A non-numeric row, including Nothing, means the current row. Numeric strings such as
            ' "3" are used as row indexes.
            If Not IsNumeric(Row) Then Row = Me.Row
            If IsNothing(Col) Then
                Col = Me.Col
            ElseIf Not IsNumeric(Col) Then
                ' A column given by name is resolved through IndexOf. For example, Item("Qty")
                ' reads column Qty of the current row, and Item(3) reads row 3 in the current
                ' column.
                Col = Me.m_Cols.IndexOf(CStr(Col), True)
            End If
            Return Me.Item(CInt(Row), CInt(Col), Buffer, RaiseItemChanged)
        End Get
        Set(ByVal Value As Object)
            ' The setter resolves row and column exactly as the getter does, so Item("Qty") = 5
            ' writes the current row.
            If IsNothing(Col) AndAlso Not IsNumeric(Row) AndAlso CStr(Row) <> "" Then Col = Row : Row = Nothing
            If Not IsNumeric(Row) Then Row = Me.Row
            If IsNothing(Col) Then
                Col = Me.Col
            ElseIf Not IsNumeric(Col) Then
                Col = Me.m_Cols.IndexOf(CStr(Col), True)
            End If
            Me.Item(CInt(Row), CInt(Col), Buffer, RaiseItemChanged) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the formatted text the grid shows, using the same row and column offsets as Item but
    ''' with no negative-index guard or buffer choice.
    ''' </summary>
    Public ReadOnly Property ItemDisplay(ByVal Row As Integer, ByVal Col As Integer) As String
        Get
            With C1FlexGrid
                Return .GetDataDisplay(Row + .Rows.Fixed, Col + 1)
            End With
        End Get
    End Property

    Public ReadOnly Property ItemDisplay(ByVal Row As Integer, ByVal ColName As String) As String
        Get
            ' The name is resolved with IndexOf, as in the Item overloads.
            Return ItemDisplay(Row, m_Cols.IndexOf(ColName, True))
        End Get
    End Property

#Region " ItemState "

    ''' <summary>
    ''' Row-level modification state, kept separately for the primary and deleted buffers.
    ''' </summary>
    Public Property ItemState(ByVal Row As Integer, _
                 Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer) As _
                 ModifiedStateEnum
        Get
            Select Case Buffer
                Case BufferNameEnum.PrimaryBuffer
                    Return m_Rows.nRowState(Row).ModifiedState
                Case BufferNameEnum.DeletedBuffer
                    Return m_Rows.nDeletedRowState(Row).ModifiedState
            End Select
        End Get
        Set(ByVal Value As ModifiedStateEnum)
            Select Case Buffer
                Case BufferNameEnum.PrimaryBuffer
                    m_Rows.nRowState(Row).ModifiedState = Value
                Case BufferNameEnum.DeletedBuffer
                    ' The deleted buffer only accepts the two deleted states. Any other value is
                    ' ignored.
                    If Value = ModifiedStateEnum.DataDeleted _
                    Or Value = ModifiedStateEnum.NewDeleted Then
                        m_Rows.nDeletedRowState(Row).ModifiedState = Value
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Cell-level modification state. In the primary buffer, setting it also records original data
    ''' and promotes the row's State.
    ''' </summary>
    Public Property ItemState(ByVal Row As Integer, ByVal Col As Integer, _
                              Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer) As ModifiedStateEnum
        Get
            Select Case Buffer
                Case BufferNameEnum.PrimaryBuffer
                    Return m_Rows.nRowState(Row).CellState(Col).ModifiedState
                Case BufferNameEnum.DeletedBuffer
                    Return m_Rows.nDeletedRowState(Row).CellState(Col).ModifiedState
            End Select
        End Get
        Set(ByVal Value As ModifiedStateEnum)
            Select Case Buffer
                Case BufferNameEnum.PrimaryBuffer
                    ' The original value is captured only on the first change away from an
                    ' unmodified state, so later edits keep the very first value. Item's setter
                    ' relies on this by calling here before it writes the grid.
                    If m_Rows.nRowState(Row).CellState(Col).ModifiedState = ModifiedStateEnum.NotModified _
                    Or m_Rows.nRowState(Row).CellState(Col).ModifiedState = ModifiedStateEnum.NewNotModified Then
                        m_Rows.nRowState(Row).CellState(Col).Data = Me.Item(Row, Col)
                    End If
                    m_Rows.nRowState(Row).CellState(Col).ModifiedState = Value
                    ' Any state other than a deleted one promotes an unmodified row:
                    ' NewNotModified becomes NewModified and NotModified becomes DataModified.
                    ' Rows that are already modified keep their state.
                    If Value <> ModifiedStateEnum.DataDeleted And Value <> ModifiedStateEnum.NewDeleted Then
                        Select Case m_Rows.Item(Row).State
                            Case ModifiedStateEnum.NewNotModified
                                m_Rows.Item(Row).State = ModifiedStateEnum.NewModified
                            Case ModifiedStateEnum.NotModified
                                m_Rows.Item(Row).State = ModifiedStateEnum.DataModified
                        End Select
                    End If
                Case BufferNameEnum.DeletedBuffer
                    ' Here the deleted buffer accepts every state except the two deleted ones,
                    ' unlike the row-level setter.
                    If Value <> ModifiedStateEnum.DataDeleted And Value <> ModifiedStateEnum.NewDeleted Then
                        m_Rows.nDeletedRowState(Row).CellState(Col).ModifiedState = Value
                    End If
            End Select
        End Set
    End Property

    Public Property ItemState(ByVal Row As Integer, ByVal ColName As String, _
            Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer) As ModifiedStateEnum
        Get
            ' The name is resolved with IndexOf, and the call is passed to the integer overload
            ' with the same buffer.
            Return Me.ItemState(Row, m_Cols.IndexOf(ColName, True), Buffer)
        End Get
        Set(ByVal Value As ModifiedStateEnum)
            Me.ItemState(Row, m_Cols.IndexOf(ColName, True), Buffer) = Value
        End Set
    End Property

#End Region

#End Region

End Class
