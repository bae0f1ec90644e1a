' Keeps the inner C1FlexGrid's key, focus, editing and drag/freeze events in step with EasyGrid's
' own zero-based data coordinates and state. Grid events are handled here and translated by
' subtracting Rows.Fixed from rows and one from columns, then re-raised from EasyGrid. Releasing
' Enter calls SetNextCellFocus, which picks the next editable cell according to m_KeyActionEnter
' and may insert a row. Entering a cell then runs EditCell, which opens either the grid's editor
' or EasyGrid's StartEditing, depending on the column's field type and whether it can be edited.
' LeaveCell and LeaveEdit close the edit and push custom editor text back through Item.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shadow the UserControl key events so subscribers receive the inner grid's keys with EasyGrid
    ''' as the sender.
    ''' </summary>
    Public Shadows Event KeyDown As KeyDownEventHandler
    Public Shadows Event KeyUp As KeyUpEventHandler

    Private Sub C1FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles C1FlexGrid.KeyDown
        ' Ctrl+C copies only when the grid's own AutoClipboard is off: the current cell's image
        ' for Image columns, its text otherwise. An empty text or a missing image copies nothing,
        ' and clipboard failures are swallowed so the key still reaches subscribers.
        If Not C1FlexGrid.AutoClipboard Then
            If e.Control AndAlso e.KeyCode = Keys.C Then
                If Row >= 0 AndAlso Col >= 0 Then
                    If m_Cols.Item(Col).FieldType = Column.FieldTypeEnum.Image Then
                        If C1FlexGrid.GetCellImage(C1FlexGrid.Row, C1FlexGrid.Col) IsNot Nothing Then
                            Try
                                Clipboard.SetImage(C1FlexGrid.GetCellImage(C1FlexGrid.Row, C1FlexGrid.Col))
                            Catch ex As Exception

                            End Try
                        End If
                    Else
                        If CStr(C1FlexGrid(C1FlexGrid.Row, C1FlexGrid.Col)) <> "" Then
                            Try
                                Clipboard.SetText(CStr(C1FlexGrid(C1FlexGrid.Row, C1FlexGrid.Col)))
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            End If
        End If

        ' For Boolean columns the check state before the key takes effect is saved. Enter stores
        ' it in the field that KeyUp restores, while Space goes through the BeforeEditCellValue
        ' property.
        If Col >= 0 AndAlso C1FlexGrid.Cols(C1FlexGrid.Col).DataType Is GetType(Boolean) Then
            If e.KeyCode = Keys.Enter Then
                _BeforeEditCellValue = C1FlexGrid.GetCellCheck(C1FlexGrid.Row, C1FlexGrid.Col)
            ElseIf e.KeyCode = Keys.Space Then
                BeforeEditCellValue = C1FlexGrid.GetCellCheck(C1FlexGrid.Row, C1FlexGrid.Col)
            End If
        End If
        ' ConrolPress tracks whether Ctrl is held; KeyUp clears it on any key release.
        ConrolPress = e.Control
        RaiseEvent KeyDown(Me, e)
    End Sub

    Private Sub C1FlexGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles C1FlexGrid.KeyUp
        ConrolPress = False
        ' Enter on a Boolean cell in a data row puts back the check state saved in KeyDown,
        ' undoing any toggle the grid made for Enter, before focus moves.
        If e.KeyCode = Keys.Enter Then
            If Col >= 0 Then
                If C1FlexGrid.Cols(C1FlexGrid.Col).DataType Is GetType(Boolean) Then
                    If C1FlexGrid.Row > C1FlexGrid.Rows.Fixed - 1 Then
                        _C1FlexGrid.SetCellCheck(C1FlexGrid.Row, C1FlexGrid.Col, _BeforeEditCellValue)
                        _BeforeEditCellValue = Nothing
                    End If
                End If
                ' Focus moves only after the restore, so the restored value lands in the cell
                ' being left.
                SetNextCellFocus()
            End If
        End If
        RaiseEvent KeyUp(Me, e)
    End Sub

    ''' <summary>
    ''' Moves the current cell as Enter dictates. MoveAcross steps right past read-only or hidden
    ''' columns and wraps to column 1 of the next usable row; MoveDown steps down past such rows in
    ''' the same column. Rows counted by m_Rows.TailRow at the bottom are never targets. Past the
    ''' end, the plain modes wrap to the first non-fixed row, and the AddNew modes call
    ''' m_Rows.Insert, wrapping only when it returns -1. Any exception is swallowed.
    ''' </summary>
    Public Sub SetNextCellFocus()
        Try

            Dim curCol As Integer
            Dim curRow As Integer
            With C1FlexGrid
                Select Case m_KeyActionEnter
                    Case KeyActionEnterEnum.MoveAcross, KeyActionEnterEnum.MoveAcrossAddNew
                        curRow = .Row
                        curCol = .Col + 1
                        Do While curCol < .Cols.Count AndAlso (.Cols(curCol).AllowEditing = False Or .Cols(curCol).Visible = False)
                            curCol = curCol + 1
                        Loop
                        ' Worked case: with 5 grid columns and nothing usable right of Col 2,
                        ' curCol runs to 5 = Cols.Count and wraps to column 1 of the next row;
                        ' column 0 is never chosen.
                        If curCol = .Cols.Count Then
                            curCol = 1
                            curRow = curRow + 1
                            Do While curRow < .Rows.Count - m_Rows.TailRow AndAlso (.Rows(curRow).AllowEditing = False Or .Rows(curRow).Visible = False)
                                curRow = curRow + 1
                            Loop
                            ' No usable row remains below, so wrap to the first non-fixed row, or
                            ' in MoveAcrossAddNew try to append one.
                            If curRow = .Rows.Count - m_Rows.TailRow Then
                                If m_KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveAcross Then
                                    curRow = .Rows.Fixed
                                Else
                                    If m_Rows.Insert() = -1 Then
                                        curRow = .Rows.Fixed
                                    End If
                                End If
                            End If
                            ' Column 1 and the chosen row may themselves be unusable, so both are
                            ' skipped again. If no column qualifies, column 1 is kept; if the row
                            ' scan runs off the end, it falls back to Rows.Fixed without
                            ' re-checking that row.
                            Do While curCol < .Cols.Count AndAlso (.Cols(curCol).AllowEditing = False Or .Cols(curCol).Visible = False)
                                curCol = curCol + 1
                            Loop
                            If curCol = .Cols.Count Then
                                curCol = 1
                            End If
                            Do While curRow < .Rows.Count - m_Rows.TailRow AndAlso (.Rows(curRow).AllowEditing = False Or .Rows(curRow).Visible = False)
                                curRow = curRow + 1
                            Loop
                            If curRow = .Rows.Count - m_Rows.TailRow Then
                                curRow = .Rows.Fixed
                            End If
                        End If
                    Case KeyActionEnterEnum.MoveDown, KeyActionEnterEnum.MoveDownAddNew
                        curRow = .Row + 1
                        curCol = .Col
                        Do While curRow < .Rows.Count - m_Rows.TailRow AndAlso (.Rows(curRow).AllowEditing = False Or .Rows(curRow).Visible = False)
                            curRow = curRow + 1
                        Loop
                        ' Same end-of-rows rule as MoveAcross: MoveDown wraps, and MoveDownAddNew
                        ' inserts and wraps only if Insert returns -1.
                        If curRow = .Rows.Count - m_Rows.TailRow Then
                            If m_KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveDown Then
                                curRow = .Rows.Fixed
                            Else
                                If m_Rows.Insert() = -1 Then
                                    curRow = .Rows.Fixed
                                End If
                            End If
                        End If
                        ' The skip runs again so the wrapped first row, or the position after an
                        ' insert grew Rows.Count, is checked once more.
                        Do While curRow < .Rows.Count - m_Rows.TailRow AndAlso (.Rows(curRow).AllowEditing = False Or .Rows(curRow).Visible = False)
                            curRow = curRow + 1
                        Loop
                        If curRow = .Rows.Count - m_Rows.TailRow Then
                            curRow = .Rows.Fixed
                        End If
                    ' Any other Enter action leaves the position unchanged.
                    Case Else
                        curRow = .Row
                        curCol = .Col
                End Select
                .Row = curRow
                .Col = curCol
                ' Editing starts only on a data row, converted to data coordinates. For example,
                ' grid cell (3, 2) with one fixed row becomes data cell (2, 1).
                If m_FocusAutoEdit Then
                    If curRow >= .Rows.Fixed Then
                        StartEditing(curRow - .Rows.Fixed, curCol - 1)
                    End If
                End If
            End With

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' When True, EditCell opens an editor on entering a plain cell, and SetNextCellFocus starts
    ''' editing after each Enter move.
    ''' </summary>
    <DefaultValue(False)> _
    <Category("数据")> _
    <Description("决定得到输入焦点时是否自动进入文本编辑状态。")> _
    Public Property FocusAutoEdit() As Boolean
        Get
            Return m_FocusAutoEdit
        End Get
        Set(ByVal Value As Boolean)
            m_FocusAutoEdit = Value
        End Set
    End Property

    ''' <summary>
    ''' Decides how the current cell opens when entered. Document and Image editors open through
    ''' StartEditing when the grid, column, row and cancel flag all allow editing. Otherwise they
    ''' are loaded with the cell's content and opened read-only through the grid, so the content can
    ''' still be viewed. Other columns open only under FocusAutoEdit, and nothing opens while
    ''' _C1Processing is set.
    ''' </summary>
    Private Sub EditCell()
        Dim cEditor As Object = m_Cols.Item(Col).Editor
        If TypeOf cEditor Is Input.EasyDocument Then
            If C1FlexGrid.AllowEditing AndAlso m_Cols(Col).AllowEditing AndAlso m_Cols(Col).Visible AndAlso m_Rows(Row).AllowEditing AndAlso _CancelEdit = False Then
                If _C1Processing = False Then
                    cEditor.ReadOnly = False
                    Call StartEditing(Row, Col)
                End If
            Else
                If _C1Processing = False Then
                    If m_Cols(Col).FieldType = Column.FieldTypeEnum.Document Then
                        cEditor.Text = ItemDisplay(Row, Col)
                        ' The cell's own UserData wins; without per-cell state or a value there,
                        ' the grid's user data at the matching grid coordinates is used.
                        If m_Rows.nRowState(Row).CellState Is Nothing OrElse Cell(Row, Col).UserData Is Nothing Then
                            cEditor.Value(False) = C1FlexGrid.GetUserData(Row + C1FlexGrid.Rows.Fixed, Col + 1)
                        Else
                            cEditor.Value(False) = Cell(Row, Col).UserData
                        End If
                        ' The user file name is read from the field named in
                        ' DB_UserFileNameStoreField, or left blank when none is configured.
                        If cEditor.DB_UserFileNameStoreField <> "" Then
                            cEditor.UserFileName = Item(Row, cEditor.DB_UserFileNameStoreField, BufferNameEnum.PrimaryBuffer, True)
                        Else
                            cEditor.UserFileName = ""
                        End If
                    End If
                    cEditor.ReadOnly = True

                    ' Clearing _UserEditorEditing makes LeaveEdit skip its write-back for this
                    ' read-only open.
                    Me._UserEditorEditing = False
                    C1FlexGrid.StartEditing()
                End If
            End If
        ElseIf m_Cols(Col).FieldType = Column.FieldTypeEnum.Image Then
            If cEditor IsNot Nothing Then
                If C1FlexGrid.AllowEditing AndAlso m_Cols(Col).AllowEditing AndAlso m_Cols(Col).Visible AndAlso m_Rows(Row).AllowEditing AndAlso _CancelEdit = False Then
                    If _C1Processing = False Then
                        ' The two command links are shown only while the image is editable, and
                        ' hidden when it is opened for viewing.
                        cEditor.CommandLinks(0).Command.Visible = True
                        cEditor.CommandLinks(1).Command.Visible = True
                        Call StartEditing(Row, Col)
                    End If
                Else
                    cEditor.CommandLinks(0).Command.Visible = False
                    cEditor.CommandLinks(1).Command.Visible = False
                    If _C1Processing = False Then
                        cEditor.BackgroundImage = C1FlexGrid.GetCellImage(Row + C1FlexGrid.Rows.Fixed, Col + 1)
                        Dim cs As C1.Win.C1FlexGrid.CellStyle = C1FlexGrid.GetCellStyle(Row + C1FlexGrid.Rows.Fixed, Col + 1)
                        Dim ia As C1.Win.C1FlexGrid.ImageAlignEnum
                        ' A cell style's alignment takes precedence over the column's. It is
                        ' mapped to the matching WinForms layout, and unmapped alignments are
                        ' shown unscaled.
                        If cs IsNot Nothing Then
                            ia = cs.ImageAlign
                        Else
                            ia = C1FlexGrid.Cols(Col + 1).ImageAlign
                        End If
                        Select Case ia
                            Case C1.Win.C1FlexGrid.ImageAlignEnum.Scale
                                cEditor.BackgroundImageLayout = ImageLayout.Zoom
                            Case C1.Win.C1FlexGrid.ImageAlignEnum.Stretch
                                cEditor.BackgroundImageLayout = ImageLayout.Stretch
                            Case C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
                                cEditor.BackgroundImageLayout = ImageLayout.Center
                            Case Else
                                cEditor.BackgroundImageLayout = ImageLayout.None
                        End Select
                        Me._UserEditorEditing = False
                        C1FlexGrid.StartEditing()
                    End If

                End If
            End If
        Else
            If C1FlexGrid.AllowEditing AndAlso m_FocusAutoEdit AndAlso _C1Processing = False AndAlso _CancelEdit = False Then
                Call StartEditing(Row, Col)
            End If
        End If
    End Sub

    Private Sub C1FlexGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGrid.EnterCell
        ' A negative Row or Col means no data cell. EnterCell is raised before EditCell, so
        ' handlers run before any editor opens.
        If Row >= 0 And Col >= 0 Then
            RaiseEvent EnterCell(Me, e)
            EditCell()
        End If
    End Sub

    Private Sub C1FlexGrid_AfterDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles C1FlexGrid.AfterDragColumn
        ' Grid coordinates become data indices, so dragging grid column 3 to position 1 is
        ' reported as data column 2 to position 0.
        Dim newE As New C1.Win.C1FlexGrid.DragRowColEventArgs(e.Row - C1FlexGrid.Rows.Fixed, e.Col - 1, e.Position - 1)
        RaiseEvent AfterDragColumn(Me, newE)
        e.Cancel = newE.Cancel
        ' Only an accepted move shifts the column state and the footer grid column, keeping both
        ' aligned with the main grid.
        If e.Cancel = False Then
            m_Cols.MoveColsState(e.Col - 1, e.Position - 1)
            C1FooterGrid.Cols.Move(e.Col, e.Position)
        End If
        newE = Nothing
    End Sub

    Private Sub C1FlexGrid_AfterDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles C1FlexGrid.AfterDragRow
        ' Row state is moved before the event is raised, whatever Cancel value the handlers
        ' return.
        m_Rows.MoveRowsState(e.Row - C1FlexGrid.Rows.Fixed, e.Position - C1FlexGrid.Rows.Fixed)
        Dim newE As New C1.Win.C1FlexGrid.DragRowColEventArgs(e.Row - C1FlexGrid.Rows.Fixed, e.Col - 1, e.Position - C1FlexGrid.Rows.Fixed)
        RaiseEvent AfterDragRow(Me, newE)
        e.Cancel = newE.Cancel
        newE = Nothing
    End Sub

    Private Sub C1FlexGrid_AfterFreezeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.AfterFreezeColumn
        Dim newE As New RowColEventArgs
        newE.m_Row = e.Row - C1FlexGrid.Rows.Fixed
        newE.m_Col = e.Col - 1
        RaiseEvent AfterFreezeColumn(Me, newE)
        e.Cancel = newE.Cancel
        If e.Cancel = False Then
            ' The footer keeps the same frozen column count, so its columns line up with the main
            ' grid.
            C1FooterGrid.Cols.Frozen = C1FlexGrid.Cols.Frozen
        End If
        newE = Nothing
        ' Clearing _C1Processing re-enables EditCell and the other code that tests it.
        _C1Processing = False
    End Sub

    Private Sub C1FlexGrid_AfterFreezeRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.AfterFreezeRow
        Dim newE As New RowColEventArgs
        newE.m_Row = e.Row - C1FlexGrid.Rows.Fixed
        newE.m_Col = e.Col - 1
        RaiseEvent AfterFreezeRow(Me, newE)
        e.Cancel = newE.Cancel
        newE = Nothing
        _C1Processing = False
    End Sub

    Private Sub C1FlexGrid_LeaveCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGrid.LeaveCell
        ' The edit is finished before LeaveCell is raised, so handlers see the cell after editing
        ' ends.
        If Row >= 0 And Col >= 0 Then
            FinishEditing()
            RaiseEvent LeaveCell(Me, e)
        End If
    End Sub

    Private Sub C1FlexGrid_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.LeaveEdit
        ' Only edits opened through a custom column editor are written back here.
        If _UserEditorEditing Then
            If Row >= 0 And Col >= 0 Then
                Dim cEditor As Object = m_Cols.Item(Col).Editor
                If Not cEditor Is Nothing Then
                    ' Only field types numbered below 6 write the editor text back into the cell.
                    If m_Cols.Item(Col).FieldType < 6 Then
                        ' The raw cell is first reset to the pre-edit value, so the write through
                        ' Item starts from that value instead of what the grid's editor left.
                        C1FlexGrid(e.Row, e.Col) = Me.BeforeEditCellValue
                        If TypeOf cEditor Is Input.EasyComboBox Then
                            ' UserInputed is read before Item is set, and the validation state is
                            ' reset only if the user typed into the combo.
                            Dim bolInputed As Boolean = cEditor.UserInputed
                            Me.BeforeEditCellValue = cEditor.Text
                            Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = cEditor.Text
                            If bolInputed Then
                                cEditor.ResetDataValidated()
                            End If
                        Else
                            Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = cEditor.Text
                        End If
                    End If
                    ' The flag is cleared before FinishEditing, so a LeaveEdit raised again during
                    ' that call skips this block.
                    _UserEditorEditing = False
                    C1FlexGrid.FinishEditing(True)
                End If
            End If
        End If
    End Sub
End Class
