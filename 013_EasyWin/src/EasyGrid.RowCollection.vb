' Keeps EasyGrid's data rows and a parallel per-row state array, nRowState, in step, and logs
' every removed row in nDeletedRowState, counted by m_DeletedRows. Each state entry holds a row
' ModifiedState plus per-column CellState entries with ModifiedState, Data and Tag. Insert,
' Delete, Move and Clear change the C1FlexGrid rows, whose index is offset by Rows.Fixed, and
' shift the state array to match. They then renumber rows, recompute the footer and reorder data
' from the first affected row. BeginDelete and EndDelete defer that follow-up work across a batch
' of deletes, and the nested Row class wraps one C1 row.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Design
Imports C1.Win.C1FlexGrid.Util
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.Input


Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    Partial Public Class RowCollection


#Region "Events"
        '******************
        '* RowCollection
        '******************
        Friend Delegate Sub BeforeInsertRowEventHandler(ByRef Cancel As Boolean)
        Friend Delegate Sub AfterInsertRowEventHandler(ByVal Row As Integer)
        ''' <summary>
        ''' Cancel is passed ByRef, so a handler that sets it to True stops the delete or insert
        ''' before anything changes.
        ''' </summary>
        Friend Delegate Sub BeforeDeleteRowEventHandler(ByVal Row As Integer, ByRef Cancel As Boolean)
        Friend Delegate Sub AfterDeleteRowEventHandler(ByVal Row As Integer)

#End Region

#Region "Rows - Public"

#Region "Rows - Public Props"

        ''' <summary>
        ''' Counts data rows only: fixed header rows and the tail row are not included. With 1 fixed
        ''' row, 11 grid rows and a tail row, the result is 9.
        ''' </summary>
        Public Property Count() As Integer
            Get
                With m_Grid.C1FlexGrid
                    Count = .Rows.Count - .Rows.Fixed - TailRow
                End With
            End Get
            Set(ByVal Value As Integer)
                Dim i As Integer
                ' TailRow is zeroed before the grid is resized, so the new count holds data rows
                ' only; SetTailRow below adds the tail row back if one is configured.
                TailRow = 0
                With m_Grid.C1FlexGrid
                    ReDim Preserve nRowState(Value - 1)
                    For i = 0 To Value - 1
                        ' The state array is resized first. With Preserve, existing row and cell
                        ' states survive and only new entries start empty.
                        ReDim Preserve nRowState(i).CellState(.Cols.Count - 2)
                    Next
                    .Rows.Count = Value + .Rows.Fixed
                End With
                ' After resizing, rows are renumbered from the top. Switching Dock to None and
                ' back to Bottom forces the footer grid to be laid out again against the new
                ' height.
                SetTailRow()
                SetRowNumber(m_Grid.C1FlexGrid, TailRow, 0, -1)
                With m_Grid.C1FooterGrid
                    .Dock = DockStyle.None
                    .Dock = DockStyle.Bottom
                End With
            End Set
        End Property

        Public Property Frozen() As Integer
            Get
                Return m_Grid.C1FlexGrid.Rows.Frozen
            End Get
            Set(ByVal Value As Integer)
                m_Grid.C1FlexGrid.Rows.Frozen = Value
            End Set
        End Property

        ''' <summary>
        ''' A new wrapper is built on each access; it is bound to the C1 row at that position when
        ''' it is created.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Row As Integer) As Row
            Get
                Return (New Row(m_Grid, Row))
            End Get
        End Property

        ''' <summary>
        ''' The getter passes Buffer and RaiseItemChanged through, but the setter always writes to
        ''' the primary buffer with change notification on, whatever those arguments are.
        ''' </summary>
        Default Public Property Item(ByVal Row As Integer, ByVal Col As Integer, Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer, Optional ByVal RaiseItemChanged As Boolean = True) As Object
            Get
                Return m_Grid.Item(Row, Col, Buffer, RaiseItemChanged)
            End Get
            Set(ByVal Value As Object)
                m_Grid.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = Value
            End Set
        End Property

        Default Public Property Item(ByVal Row As Integer, ByVal ColName As String, Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer, Optional ByVal RaiseItemChanged As Boolean = True) As Object
            Get
                Return m_Grid.Item(Row, ColName, Buffer, RaiseItemChanged)
            End Get
            Set(ByVal Value As Object)
                m_Grid.Item(Row, ColName, BufferNameEnum.PrimaryBuffer, True) = Value
            End Set
        End Property


#End Region

#Region "Rows - Public Methods"

        Public Function Remove(ByVal row As Integer) As Boolean
            Return Delete(row)
        End Function

        ''' <summary>
        ''' Deletes the grid's current row.
        ''' </summary>
        Public Function Delete() As Boolean
            Return Delete(m_Grid.Row)
        End Function


        ''' <summary>
        ''' Opens a batch: each Delete only records the lowest deleted index in minDelRow, which
        ''' starts at Count as an upper bound. Call EndDelete to finish the batch.
        ''' </summary>
        Public Sub BeginDelete()
            m_BeginDelete = True
            minDelRow = Count
        End Sub

        ''' <summary>
        ''' Runs the renumbering, footer and data-order work that Delete skipped during the batch,
        ''' once, from the lowest deleted row downward.
        ''' </summary>
        Public Sub EndDelete()
            m_BeginDelete = False
            If TailRow > 0 Then SetTailRow()
            SetRowNumber(m_Grid.C1FlexGrid, TailRow, minDelRow, -1)
            SetFooter(m_Grid, -1)

            SetDataOrd(m_Grid, minDelRow, -1)
            With m_Grid.C1FooterGrid
                .Dock = DockStyle.None
                .Dock = DockStyle.Bottom
            End With
        End Sub

        ''' <summary>
        ''' Returns False without changing anything when a BeforeDeleteRow handler cancels;
        ''' otherwise it logs the row as deleted, closes the gap in nRowState and removes the grid
        ''' row.
        ''' </summary>
        Public Function Delete(ByVal Row As Integer) As Boolean
            Dim i As Integer, j As Integer, Cancel As Boolean

            '// Antes de borrar la fila
            RaiseEvent BeforeDeleteRow(Row, Cancel)
            If Cancel Then Exit Function

            ' Editing is committed first so a value still being typed is part of the captured row.
            ' nRowState is then trimmed to the current count, which drops a stale last entry left
            ' by an earlier compaction, and one entry is appended to the deleted-row log.
            With m_Grid
                '// Completo la edición del grid
                .FinishEditing()

                '// Compactación de estado de las filas
                ReDim Preserve nRowState(Count - 1)

                '// RowState del registro de borrados
                ReDim Preserve nDeletedRowState(m_DeletedRows)
                ReDim Preserve nDeletedRowState(m_DeletedRows).CellState(.Cols.Count - 1)

                ' Rows that were loaded (NotModified or DataModified) are logged as DataDeleted;
                ' any other state, such as a row added in the grid, becomes NewDeleted.
                If .ItemState(Row, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NotModified Or .ItemState(Row, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Then
                    nDeletedRowState(m_DeletedRows).ModifiedState = ModifiedStateEnum.DataDeleted
                Else
                    nDeletedRowState(m_DeletedRows).ModifiedState = ModifiedStateEnum.NewDeleted
                End If

                ' The logged Data for each cell is its current value, except for an edited DBKey
                ' column. For that column the value held in the row's cell cache is kept instead
                ' of the edited one.
                For i = 0 To .m_Cols.Count - 1
                    If nRowState(Row).CellState(i).ModifiedState = ModifiedStateEnum.NotModified Then
                        nDeletedRowState(m_DeletedRows).CellState(i).Data = Me.Item(Row, i, BufferNameEnum.PrimaryBuffer, True)
                    Else
                        If .m_Cols(i).DBKey Then
                            nDeletedRowState(m_DeletedRows).CellState(i).Data = nRowState(Row).CellState(i).Data
                        Else
                            nDeletedRowState(m_DeletedRows).CellState(i).Data = Me.Item(Row, i, BufferNameEnum.PrimaryBuffer, True)
                        End If
                    End If
                    nDeletedRowState(m_DeletedRows).CellState(i).ModifiedState = nRowState(Row).CellState(i).ModifiedState
                Next

                '// Compactación de estado de las filas y celdas
                For i = Row To Count - 2
                    ' Each later entry moves up one place. For Count 5 and Row 2, entries 3 and 4
                    ' are copied into 2 and 3. Entry 4 stays as a duplicate until the next trim.
                    nRowState(i).ModifiedState = nRowState(i + 1).ModifiedState
                    For j = 0 To .m_Cols.Count - 1
                        nRowState(i).CellState(j).ModifiedState = nRowState(i + 1).CellState(j).ModifiedState
                        nRowState(i).CellState(j).Data = nRowState(i + 1).CellState(j).Data
                        nRowState(i).CellState(j).Tag = nRowState(i + 1).CellState(j).Tag
                    Next
                Next
                ' When the only row is deleted, entry 0 is left in place and reset to NotModified,
                ' so the array keeps one clean entry.
                If Count - 1 = 0 Then
                    For j = 0 To .m_Cols.Count - 1
                        nRowState(0).CellState(j).ModifiedState = ModifiedStateEnum.NotModified
                    Next
                    nRowState(0).ModifiedState = ModifiedStateEnum.NotModified
                End If

                m_DeletedRows += 1

                ' _C1Processing is raised only while the underlying grid row is removed.
                ._C1Processing = True
                .C1FlexGrid.RemoveItem(Row + .C1FlexGrid.Rows.Fixed)
                ._C1Processing = False
                ' Count has already dropped by one here, so the current row is pulled back if it
                ' now lies past the end.
                If m_Grid.Row > Count Then m_Grid.Row = Count
                If Row = ErrRow Then m_Grid.ItemError = False
            End With
            ' Inside a BeginDelete batch, only the lowest deleted index is tracked. Otherwise, row
            ' numbers, footer and data order are refreshed from the deleted position onward.
            If m_BeginDelete Then
                If Row < minDelRow Then minDelRow = Row
            Else
                If TailRow > 0 Then SetTailRow()
                SetRowNumber(m_Grid.C1FlexGrid, TailRow, Row, -1)
                SetFooter(m_Grid, -1)
                SetDataOrd(m_Grid, Row, -1)
                With m_Grid.C1FooterGrid
                    .Dock = DockStyle.None
                    .Dock = DockStyle.Bottom
                End With
            End If
            Delete = True '// Si llegamos hasta la línea, seguro que borré fila
            '// Lanzamos evento después de borrar la fila
            RaiseEvent AfterDeleteRow(Row)
        End Function

        ''' <summary>
        ''' Moves the grid row first, then the state entries, so both stay in the same order.
        ''' </summary>
        Public Sub Move(ByVal indexOld As Integer, ByVal indexNew As Integer)
            With m_Grid.C1FlexGrid
                .Rows.Move(indexOld + .Rows.Fixed, indexNew + .Rows.Fixed)
            End With
            MoveRowsState(indexOld, indexNew)
        End Sub

        ''' <summary>
        ''' Rotates the state entries between the two indexes by swapping adjacent pairs. Row and
        ''' cell ModifiedState, Data and Tag all move with the row, and row numbers and data order
        ''' are refreshed over the same range.
        ''' </summary>
        Friend Sub MoveRowsState(ByVal indexOld As Integer, ByVal indexNew As Integer)

            Dim i As Integer
            Dim j As Integer
            Dim Temp As Object

            '// Actualización de estado
            '// Decremento los otros
            If indexNew > indexOld Then
                ' Moving down shifts the rows in between up. For old 1 and new 3, swaps (1,2) then
                ' (2,3) carry entry 1 to 3, 2 to 1 and 3 to 2.
                SetRowNumber(m_Grid.C1FlexGrid, TailRow, indexOld, indexNew)
                For i = indexOld To indexNew - 1

                    Temp = nRowState(i).ModifiedState
                    nRowState(i).ModifiedState = nRowState(i + 1).ModifiedState
                    nRowState(i + 1).ModifiedState = Temp

                    For j = 0 To m_Grid.m_Cols.Count - 1
                        Temp = nRowState(i).CellState(j).ModifiedState
                        nRowState(i).CellState(j).ModifiedState = nRowState(i + 1).CellState(j).ModifiedState
                        nRowState(i + 1).CellState(j).ModifiedState = Temp
                        Temp = nRowState(i).CellState(j).Data
                        nRowState(i).CellState(j).Data = nRowState(i + 1).CellState(j).Data
                        nRowState(i + 1).CellState(j).Data = Temp
                        Temp = nRowState(i).CellState(j).Tag
                        nRowState(i).CellState(j).Tag = nRowState(i + 1).CellState(j).Tag
                        nRowState(i + 1).CellState(j).Tag = Temp
                    Next
                Next
                SetDataOrd(m_Grid, indexOld, indexNew)
            Else
                '// Incremento los otros
                SetRowNumber(m_Grid.C1FlexGrid, TailRow, indexNew, indexOld)
                ' Moving up runs the swaps from the bottom. For old 3 and new 1, swaps (2,3) then
                ' (1,2) carry entry 3 to 1. When the two indexes are equal, no swap runs.
                For i = indexOld - 1 To indexNew Step -1
                    Temp = nRowState(i).ModifiedState
                    nRowState(i).ModifiedState = nRowState(i + 1).ModifiedState
                    nRowState(i + 1).ModifiedState = Temp
                    For j = 0 To m_Grid.m_Cols.Count - 1
                        Temp = nRowState(i).CellState(j).ModifiedState
                        nRowState(i).CellState(j).ModifiedState = nRowState(i + 1).CellState(j).ModifiedState
                        nRowState(i + 1).CellState(j).ModifiedState = Temp
                        Temp = nRowState(i).CellState(j).Data
                        nRowState(i).CellState(j).Data = nRowState(i + 1).CellState(j).Data
                        nRowState(i + 1).CellState(j).Data = Temp
                        Temp = nRowState(i).CellState(j).Tag
                        nRowState(i).CellState(j).Tag = nRowState(i + 1).CellState(j).Tag
                        nRowState(i + 1).CellState(j).Tag = Temp
                    Next
                Next
                SetDataOrd(m_Grid, indexNew, indexOld)
            End If
        End Sub

        ''' <summary>
        ''' Deletes from the last row upward and returns how many rows went. The first cancelled
        ''' delete stops the loop, so the result can be less than the starting Count.
        ''' </summary>
        Public Function DeleteAll() As Integer
            Dim i As Integer
            ' The upper bound is read once, before any delete; each pass then reads Count again to
            ' target the current last row.
            For i = 0 To Count - 1
                If Not Delete(Count - 1) Then Exit For
                DeleteAll += 1
            Next
        End Function

        ''' <summary>
        ''' Removes every data row at once. Each row is logged the same way Delete logs it, but no
        ''' BeforeDeleteRow or AfterDeleteRow event is raised, so it cannot be cancelled.
        ''' </summary>
        Public Sub Clear()
            Dim Row As Integer, Col As Integer


            ' The deleted-row log grows by Count entries in one step. Each row then fills the
            ' entry at m_DeletedRows, which advances by one per row.
            With m_Grid
                '// Completo la edición del grid
                .FinishEditing()

                '// RowState del registro de borrados
                ReDim Preserve nDeletedRowState(m_DeletedRows + Count - 1)

                For Row = 0 To Count - 1
                    ReDim Preserve nDeletedRowState(m_DeletedRows).CellState(.Cols.Count - 1)
                    ' Each row gets the deleted state Delete gives it, so Update removes loaded rows.
                    If .ItemState(Row, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NotModified Or .ItemState(Row, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Then
                        nDeletedRowState(m_DeletedRows).ModifiedState = ModifiedStateEnum.DataDeleted
                    Else
                        nDeletedRowState(m_DeletedRows).ModifiedState = ModifiedStateEnum.NewDeleted
                    End If

                    For Col = 0 To .m_Cols.Count - 1
                        If nRowState(Row).CellState(Col).ModifiedState = ModifiedStateEnum.NotModified Then
                            nDeletedRowState(m_DeletedRows).CellState(Col).Data = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                        Else
                            If .m_Cols(Col).DBKey Then
                                nDeletedRowState(m_DeletedRows).CellState(Col).Data = nRowState(Row).CellState(Col).Data
                            Else
                                nDeletedRowState(m_DeletedRows).CellState(Col).Data = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                            End If
                        End If
                        nDeletedRowState(m_DeletedRows).CellState(Col).ModifiedState = nRowState(Row).CellState(Col).ModifiedState
                    Next
                    m_DeletedRows += 1
                Next

                ._C1Processing = True
                ' Cutting the grid to its fixed rows also removes the tail row, which SetTailRow
                ' below recreates if TailRow is set.
                .C1FlexGrid.Rows.Count = .FlexGrid.Rows.Fixed
                ._C1Processing = False
                .ItemError = False
            End With
            ' One empty state entry is kept, matching how Delete leaves the array when the last
            ' row goes.
            ReDim Preserve nRowState(0)
            If TailRow > 0 Then SetTailRow()
            SetFooter(m_Grid, -1)
            With m_Grid.C1FooterGrid
                .Dock = DockStyle.None
                .Dock = DockStyle.Bottom
            End With
        End Sub
        '================================ Rows Add ===============================================
        Public Function Add() As Row
            Dim index As Integer
            ' Appends at the end. Nothing is returned when Insert refuses the row (result -1).
            index = Me.Insert(m_Grid.m_Rows.Count)
            If index >= 0 Then Add = New Row(m_Grid, index)
        End Function

        Public Function Add(ByVal index As Integer) As Row
            index = Me.Insert(index)
            If index >= 0 Then Add = New Row(m_Grid, index)
        End Function
        '================================ Insert Rows ===============================================

        Public Function Insert() As Integer
            ' Passes the current row count, which places the new row at the end.
            Return Insert(m_Grid.m_Rows.Count)
        End Function

        ''' <summary>
        ''' Returns the new row's index, or -1 when a pending item error or a BeforeInsertRow
        ''' handler stops the insert.
        ''' </summary>
        Public Function Insert(ByVal index As Integer) As Integer

            Dim Row As Integer
            Dim i As Integer
            Dim j As Integer
            Dim Cancel As Boolean
            Dim TipoValor As String
            Dim e As GetDefaultValueEventArgs

            Insert = -1

            With m_Grid
                ' No row can be added while a cell is in error.
                If .m_ItemError Then Exit Function
                '// Lanzamos el evento BeforeInsertRow para permitir cancelar la inserción
                RaiseEvent BeforeInsertRow(Cancel)
                If Cancel Then Exit Function
                .FinishEditing()

                '// Compactación de estado de las filas
                ReDim Preserve nRowState(Count)
                ' One state entry is added and sized to the column count. Count still excludes the
                ' new row here, so for Count 3 entries 0 to 3 exist.
                ReDim Preserve nRowState(Count).CellState(.m_Cols.Count - 1)

                ' An index outside 0..Count, for example -1, appends the row instead of failing.
                If index < 0 Or index > Count Then
                    Row = Count
                Else
                    Row = index
                    ' Entries are shifted down from the end so none is overwritten before it is
                    ' copied. For Count 3 and index 1, entry 2 goes to 3, then 1 goes to 2.
                    For i = Count To index + 1 Step -1
                        nRowState(i).ModifiedState = nRowState(i - 1).ModifiedState
                        For j = 0 To .m_Cols.Count - 1
                            nRowState(i).CellState(j).ModifiedState = nRowState(i - 1).CellState(j).ModifiedState
                            nRowState(i).CellState(j).Data = nRowState(i - 1).CellState(j).Data
                            nRowState(i).CellState(j).Tag = nRowState(i - 1).CellState(j).Tag
                        Next
                    Next
                End If


                ._C1Processing = True
                .C1FlexGrid.AddItem("", Row + .C1FlexGrid.Rows.Fixed)
                ._C1Processing = False
                For j = 0 To .m_Cols.Count - 1
                    ' Each column's DefaultValue is trimmed; an empty value leaves the cell as
                    ' AddItem created it.
                    TipoValor = Trim(.m_Cols(j).DefaultValue)
                    If TipoValor <> "" Then
                        ' @PreviousRow copies the value from the row above; the first row gets
                        ' nothing.
                        If TipoValor = "@PreviousRow" Then
                            If Row > 0 Then .Item(Row, j, BufferNameEnum.PrimaryBuffer, True) = .Item(Row - 1, j, BufferNameEnum.PrimaryBuffer, True)
                        Else
                            ' Unless the value starts with @DB: or @KEY( (in any case), text and
                            ' object columns get it wrapped in double quotes, so abc becomes "abc"
                            ' for the expression evaluator. Numeric columns pass it unquoted.
                            If Strings.Left(UCase(TipoValor), 4) <> "@DB:" AndAlso Strings.Left(UCase(TipoValor), 5) <> "@KEY(" Then
                                Select Case .m_Cols(j).FieldType
                                    Case Column.FieldTypeEnum.Object, Column.FieldTypeEnum.String
                                        '// Es tipo texto
                                        TipoValor = Chr(34) & TipoValor & Chr(34)
                                End Select        '// Asigno el DefaultValue con o sin comillas
                            End If

                            e = New GetDefaultValueEventArgs
                            ' The expression is evaluated against .Row, which still points at the
                            ' row selected before the insert, since .Row moves only at the end. A
                            ' GetDefaultValue handler can then replace the result before it is
                            ' written.
                            e.DefaultValue = CStr(ModGrid.GetExpressionValue(m_Grid, TipoValor, .Row))
                            m_Grid._GetDefaultValue(e)
                            .Item(Row, j, BufferNameEnum.PrimaryBuffer, True) = e.DefaultValue
                            e = Nothing
                        End If
                    End If
                Next

                '// Asignar valores a las expresiones
                For j = 0 To .m_Cols.Count - 1
                    ' Computed columns are filled only where the cell state is NotModified. That
                    ' state is read before the reset below.
                    If .m_Cols(j).Expression <> "" Then
                        If nRowState(Row).CellState(j).ModifiedState = ModifiedStateEnum.NotModified Then
                            .Item(Row, j, BufferNameEnum.PrimaryBuffer, True) = ModGrid.GetExpressionValue(m_Grid, .m_Cols(j).Expression, Row)
                        End If
                    End If
                Next

                ' Footer, row numbers and data order are refreshed from the new row onward.
                SetFooter(m_Grid, -1)

                SetRowNumber(.C1FlexGrid, TailRow, Row, -1)
                SetDataOrd(m_Grid, Row, -1)

                ' The state is reset after all default and expression writes, so those writes do
                ' not count as edits: the row is NewNotModified and every cell is NotModified with
                ' empty Data and Tag.
                nRowState(Row).ModifiedState = ModifiedStateEnum.NewNotModified
                For j = 0 To .m_Cols.Count - 1
                    '// En la caché no debe haber cambios
                    nRowState(Row).CellState(j).Data = Nothing
                    nRowState(Row).CellState(j).Tag = Nothing
                    nRowState(Row).CellState(j).ModifiedState = ModifiedStateEnum.NotModified
                Next

                ' A tail row is created only if none exists yet.
                If TailRow = 0 Then SetTailRow()
                .Row = Row
            End With

            '// Lanzamos el evento AfterInsertRow para despues de insertar la fila
            RaiseEvent AfterInsertRow(Row)
            Insert = Row
        End Function

#End Region


#End Region

#Region "Rows - Public Class Row"

        ''' <summary>
        ''' Wraps one grid row. It keeps the C1 row object and a cached data index; State, Item and
        ''' Cell use that cached index.
        ''' </summary>
        Public Class Row
            Private m_Grid As EasyGrid
            Private m_Row As C1.Win.C1FlexGrid.Row
            Private m_index As Integer

            Sub New(ByVal EasyGrid As EasyGrid, ByVal index As Integer)
                m_Grid = EasyGrid
                ' The data index is shifted by Rows.Fixed to reach the matching C1 row object.
                m_Row = EasyGrid.FlexGrid.Rows(EasyGrid.FlexGrid.Rows.Fixed + index)
                m_index = index
            End Sub

            '***************************************
            '* Rows
            '***************************************

#Region "Rows - Properties"

            Public ReadOnly Property Parent() As EasyGrid
                Get
                    Parent = m_Grid
                End Get
            End Property
            Public ReadOnly Property Index() As Integer
                Get
                    ' Reading Index recomputes the position from the C1 row, which moves with the
                    ' grid, and refreshes the cached index used by the other members.
                    m_index = m_Row.Index - m_Grid.FlexGrid.Rows.Fixed
                    Index = m_index
                End Get
            End Property

            Public Property State() As ModifiedStateEnum
                Get
                    ' State reads and writes the collection's nRowState entry at the cached index.
                    State = m_Grid.Rows.nRowState(m_index).ModifiedState
                End Get
                Set(ByVal Value As ModifiedStateEnum)
                    m_Grid.Rows.nRowState(m_index).ModifiedState = Value
                End Set
            End Property

            Public Property [Selected]() As Boolean
                Get
                    Return m_Row.Selected
                End Get
                Set(ByVal Value As Boolean)
                    With m_Row
                        ' With Transparent highlight and ListBox selection, the row is selected
                        ' under _C1Processing, given a double border in the highlight back colour,
                        ' and flagged through _UserSetRowsSelected. Any other mode just sets
                        ' Selected.
                        If m_Grid.HighLight = HighLightEnum.Transparent AndAlso m_Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox Then
                            '// Caso especial de selección parcial de fila
                            m_Grid._C1Processing = True
                            .Selected = Value
                            m_Grid._C1Processing = False

                            .StyleNew.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Double
                            .StyleNew.Border.Color = m_Grid.HighlightBackColor
                            m_Grid._UserSetRowsSelected = True
                        Else
                            .Selected = Value
                        End If
                    End With
                End Set
            End Property

            Public Property AllowEditing() As Boolean
                Get
                    Return m_Row.AllowEditing
                End Get
                Set(ByVal Value As Boolean)
                    m_Row.AllowEditing = Value
                End Set
            End Property

            Public Property Tag() As [Object]
                Get
                    Return m_Row.UserData
                End Get
                Set(ByVal Value As [Object])
                    m_Row.UserData = Value
                End Set
            End Property

            Public Property Style() As C1.Win.C1FlexGrid.CellStyle
                Get
                    ' The getter goes through StyleNew, which gives back an editable style for
                    ' this row, while the setter assigns Style directly.
                    Return m_Row.StyleNew
                End Get
                Set(ByVal Value As C1.Win.C1FlexGrid.CellStyle)
                    m_Row.Style = Value
                End Set
            End Property

            Default Public Property Item(ByVal Col As Integer, Optional ByVal RaiseItemChanged As Boolean = True) As Object
                Get
                    ' Reads always pass True for change notification; only the setter honours
                    ' RaiseItemChanged.
                    Return m_Grid.Item(m_index, Col, BufferNameEnum.PrimaryBuffer, True)
                End Get
                Set(ByVal Value As Object)
                    m_Grid.Item(m_index, Col, BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Value
                End Set
            End Property

            Default Public Property Item(ByVal ColName As String, Optional ByVal RaiseItemChanged As Boolean = True) As Object
                Get
                    ' The column name is turned into an index with Cols.IndexOf before the grid
                    ' item is read.
                    Return m_Grid.Item(m_index, m_Grid.Cols.IndexOf(ColName, True), BufferNameEnum.PrimaryBuffer, True)
                End Get
                Set(ByVal Value As Object)
                    m_Grid.Item(m_index, m_Grid.Cols.IndexOf(ColName, True), BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Value
                End Set
            End Property

            Public ReadOnly Property Cell(ByVal Col As Integer) As EasyGridCell
                Get
                    Return m_Grid.Cell(m_index, Col)
                End Get
            End Property

            Public ReadOnly Property Cell(ByVal ColName As String) As EasyGridCell
                Get
                    Return m_Grid.Cell(m_index, m_Grid.Cols.IndexOf(ColName, True))
                End Get
            End Property

            Public Property Visible() As Boolean
                Get
                    Return m_Row.Visible
                End Get
                Set(ByVal Value As Boolean)
                    m_Row.Visible = Value
                End Set
            End Property

            Public Sub Move(ByVal indexNew As Integer)
                ' The C1 row is moved by its current grid position, while MoveRowsState receives
                ' the cached index from construction or the last Index read.
                m_Grid.C1FlexGrid.Rows(m_Row.Index).Move(indexNew + m_Grid.C1FlexGrid.Rows.Fixed)
                m_Grid.m_Rows.MoveRowsState(m_index, indexNew)
            End Sub

            Public Property Height() As Integer
                Get
                    Return m_Row.Height
                End Get
                Set(ByVal Value As Integer)
                    m_Row.Height = Value
                End Set
            End Property
#End Region
        End Class

#End Region

    End Class

End Class
