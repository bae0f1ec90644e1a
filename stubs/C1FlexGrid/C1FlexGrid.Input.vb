' Stand-in for the ComponentOne grid C1.Win.C1FlexGrid (not available here): a small working replacement on WinForms with only the members this project calls.
' This file: mouse and keyboard: selecting, check boxes, cell buttons, outline +/- boxes, sorting by a header click,
' resizing and dragging rows/columns at the headers, moving the cursor with the keys, starting an edit by typing.

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid

        ''' <summary>
        ''' Turns mouse and key input into grid actions: OnMouseDown picks an action from what lies
        ''' under the pointer and keeps it in m_Action with its index, start point and size;
        ''' OnMouseMove carries that action on, turning a header press into a drag only past 4
        ''' pixels; OnMouseUp clears it and completes resizes, header sorts and drags. The key
        ''' handlers move the cursor through MoveBy and DoKeyAction or start an edit through
        ''' BeginEdit.
        ''' </summary>
        Friend Const ButtonWidth As Integer = 16
        Private Const EdgeZone As Integer = 3

        Private Enum MouseAction
            None
            Selecting
            ResizeCol
            ResizeRow
            HeaderCol
            HeaderRow
            DragCol
            DragRow
        End Enum

        Private m_Action As MouseAction = MouseAction.None
        Private m_ActionIndex As Integer
        Private m_ActionStart As Point
        Private m_ActionSize As Integer
        Private m_DropIndex As Integer = -1

#Region "Mouse"

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If m_Editing IsNot Nothing AndAlso Not m_Editing.Bounds.Contains(e.Location) Then
                If Not FinishEditing(False) Then Return
            End If
            If CanFocus AndAlso Not ContainsFocus Then Focus()
            Dim bm As New BeforeMouseDownEventArgs(e.Button, e.Clicks, e.X, e.Y)
            RaiseEvent BeforeMouseDown(Me, bm)
            MyBase.OnMouseDown(e)
            If bm.Cancel Then Return
            If e.Button <> MouseButtons.Left Then
                Dim rr As Integer = RowAt(e.Y), cc As Integer = ColAt(e.X)
                If e.Button = MouseButtons.Right AndAlso rr >= m_Rows.Fixed AndAlso cc >= m_Cols.Fixed AndAlso Not Selection.Contains(rr, cc) Then
                    MoveCursor(rr, cc, rr, cc, False)
                End If
                Return
            End If
            Dim row As Integer = RowAt(e.Y)
            Dim col As Integer = ColAt(e.X)

            ' Resizing at a header edge.
            Dim edgeCol As Integer = ColEdgeAt(e.X, e.Y)
            If edgeCol >= 0 Then
                Dim re As New RowColEventArgs(-1, edgeCol)
                RaiseEvent BeforeResizeColumn(Me, re)
                If Not re.Cancel Then
                    m_Action = MouseAction.ResizeCol
                    m_ActionIndex = edgeCol
                    m_ActionStart = e.Location
                    m_ActionSize = ColDrawWidth(edgeCol)
                    Capture = True
                End If
                Return
            End If
            Dim edgeRow As Integer = RowEdgeAt(e.X, e.Y)
            If edgeRow >= 0 Then
                Dim re As New RowColEventArgs(edgeRow, -1)
                RaiseEvent BeforeResizeRow(Me, re)
                If Not re.Cancel Then
                    m_Action = MouseAction.ResizeRow
                    m_ActionIndex = edgeRow
                    m_ActionStart = e.Location
                    m_ActionSize = m_Rows(edgeRow).HeightDisplay
                    Capture = True
                End If
                Return
            End If
            If row < 0 OrElse col < 0 Then Return

            ' Column header: sort on click, drag to move.
            If row < m_Rows.Fixed AndAlso col >= m_Cols.Fixed Then
                m_Action = MouseAction.HeaderCol
                m_ActionIndex = col
                m_ActionStart = e.Location
                Capture = True
                Return
            End If
            ' Row header: select the row, drag to move.
            If col < m_Cols.Fixed AndAlso row >= m_Rows.Fixed Then
                SelectByMouse(row, Math.Max(m_Cols.Fixed, Math.Min(m_Col, m_Cols.Count - 1)), e)
                m_Action = MouseAction.HeaderRow
                m_ActionIndex = row
                m_ActionStart = e.Location
                Capture = True
                Return
            End If
            If row < m_Rows.Fixed OrElse col < m_Cols.Fixed Then Return

            ' Outline box of a node row.
            If m_Rows(row).IsNode AndAlso col = m_Tree.Column AndAlso OnTreeGlyph(row, col, e.X) Then
                m_Rows(row).Node.Collapsed = Not m_Rows(row).Node.Collapsed
                Return
            End If

            Dim wasCursor As Boolean = (row = m_Row AndAlso col = m_Col)
            ' Cell button of "..." / "|..." lists.
            If wasCursor AndAlso OnCellButton(row, col, e.X) Then
                RaiseEvent CellButtonClick(Me, New RowColEventArgs(row, col))
                Return
            End If
            If Not SelectByMouse(row, col, e) Then Return
            If GetCellCheck(row, col) <> CheckEnum.None Then
                If CanEdit(row, col) AndAlso OnCheckBox(row, col, e.X) Then BeginEdit(row, col, Nothing)
                Return
            End If
            If wasCursor AndAlso CanEdit(row, col) AndAlso (Control.ModifierKeys And (Keys.Shift Or Keys.Control)) = Keys.None Then
                Dim list As String = ComboListOf(row, col)
                If list <> "" AndAlso list <> "..." AndAlso list <> "|..." OrElse DataMapOf(row, col) IsNot Nothing Then
                    If BeginEdit(row, col, Nothing) AndAlso m_Editing Is m_ComboEditor Then m_ComboEditor.DroppedDown = True
                    Return
                End If
            End If
            m_Action = MouseAction.Selecting
            Capture = True
        End Sub

        ''' <summary>Moves the cursor for a click: Shift extends, Ctrl toggles ListBox rows.</summary>
        Private Function SelectByMouse(ByVal row As Integer, ByVal col As Integer, ByVal e As MouseEventArgs) As Boolean
            Dim mods As Keys = Control.ModifierKeys
            If m_SelectionMode = SelectionModeEnum.ListBox Then
                If (mods And Keys.Control) <> 0 Then
                    m_Rows(row).Selected = Not m_Rows(row).Selected
                ElseIf (mods And Keys.Shift) <> 0 AndAlso m_Row >= m_Rows.Fixed Then
                    For i As Integer = m_Rows.Fixed To m_Rows.Count - 1
                        m_Rows(i).Selected = (i >= Math.Min(m_Row, row) AndAlso i <= Math.Max(m_Row, row))
                    Next
                    Return MoveCursor(row, col, row, col, True)
                Else
                    For i As Integer = m_Rows.Fixed To m_Rows.Count - 1
                        If i <> row Then m_Rows(i).Selected = False
                    Next
                    m_Rows(row).Selected = True
                End If
                Return MoveCursor(row, col, row, col, True)
            End If
            If (mods And Keys.Shift) <> 0 AndAlso m_Row >= 0 AndAlso m_Col >= 0 Then
                Return MoveCursor(m_Row, m_Col, row, col, True)
            End If
            Return MoveCursor(row, col, row, col, True)
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Select Case m_Action
                Case MouseAction.ResizeCol
                    Dim w As Integer = Math.Max(0, m_ActionSize + e.X - m_ActionStart.X)
                    m_Cols(m_ActionIndex).Width = w
                    Return
                Case MouseAction.ResizeRow
                    Dim h As Integer = Math.Max(0, m_ActionSize + e.Y - m_ActionStart.Y)
                    If m_Rows.MinSize > 0 Then h = Math.Max(h, m_Rows.MinSize)
                    If m_Rows.MaxSize > 0 Then h = Math.Min(h, m_Rows.MaxSize)
                    m_Rows(m_ActionIndex).Height = h
                    Return
                Case MouseAction.HeaderCol
                    If Math.Abs(e.X - m_ActionStart.X) > 4 AndAlso CanDragCols() AndAlso m_Cols(m_ActionIndex).AllowDragging Then m_Action = MouseAction.DragCol
                    Return
                Case MouseAction.HeaderRow
                    If Math.Abs(e.Y - m_ActionStart.Y) > 4 AndAlso CanDragRows() Then m_Action = MouseAction.DragRow
                    Return
                Case MouseAction.DragCol
                    Dim c As Integer = ColAt(e.X)
                    If c >= m_Cols.Fixed AndAlso c <> m_DropIndex Then
                        m_DropIndex = c
                        Invalidate()
                    End If
                    Cursor = Cursors.Hand
                    Return
                Case MouseAction.DragRow
                    Dim r As Integer = RowAt(e.Y)
                    If r >= m_Rows.Fixed AndAlso r <> m_DropIndex Then
                        m_DropIndex = r
                        Invalidate()
                    End If
                    Cursor = Cursors.Hand
                    Return
                Case MouseAction.Selecting
                    Dim r As Integer = RowAt(e.Y), c As Integer = ColAt(e.X)
                    If r >= m_Rows.Fixed AndAlso c >= m_Cols.Fixed AndAlso (r <> m_RowSel OrElse c <> m_ColSel) Then
                        Select Case m_SelectionMode
                            Case SelectionModeEnum.Default
                                MoveCursor(m_Row, m_Col, r, c, False)
                            Case SelectionModeEnum.ListBox
                                For i As Integer = m_Rows.Fixed To m_Rows.Count - 1
                                    m_Rows(i).Selected = (i >= Math.Min(m_Row, r) AndAlso i <= Math.Max(m_Row, r))
                                Next
                                MoveCursor(m_Row, m_Col, r, c, False)
                        End Select
                    End If
                    Return
            End Select
            ' Hover: show the sizing cursor at header edges.
            If ColEdgeAt(e.X, e.Y) >= 0 Then
                Cursor = Cursors.VSplit
            ElseIf RowEdgeAt(e.X, e.Y) >= 0 Then
                Cursor = Cursors.HSplit
            ElseIf Cursor Is Cursors.VSplit OrElse Cursor Is Cursors.HSplit Then
                Cursor = Cursors.Default
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Dim action As MouseAction = m_Action
            m_Action = MouseAction.None
            Capture = False
            Select Case action
                Case MouseAction.ResizeCol
                    RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, m_ActionIndex))
                Case MouseAction.ResizeRow
                    RaiseEvent AfterResizeRow(Me, New RowColEventArgs(m_ActionIndex, -1))
                Case MouseAction.HeaderCol
                    If m_AllowSorting <> AllowSortingEnum.None AndAlso m_Cols(m_ActionIndex).AllowSorting Then SortByHeader(m_ActionIndex)
                Case MouseAction.DragCol
                    Cursor = Cursors.Default
                    Dim target As Integer = m_DropIndex
                    m_DropIndex = -1
                    Invalidate()
                    If target >= m_Cols.Fixed AndAlso target <> m_ActionIndex Then
                        Dim de As New DragRowColEventArgs(-1, m_ActionIndex, target)
                        RaiseEvent BeforeDragColumn(Me, de)
                        If Not de.Cancel Then
                            Dim wasCur As Boolean = (m_Col = m_ActionIndex)
                            m_Cols.Move(m_ActionIndex, target)
                            If wasCur Then m_Col = target : m_ColSel = target
                            RaiseEvent AfterDragColumn(Me, New DragRowColEventArgs(-1, m_ActionIndex, target))
                        End If
                    End If
                Case MouseAction.DragRow
                    Cursor = Cursors.Default
                    Dim target As Integer = m_DropIndex
                    m_DropIndex = -1
                    Invalidate()
                    If target >= m_Rows.Fixed AndAlso target <> m_ActionIndex Then
                        Dim de As New DragRowColEventArgs(m_ActionIndex, -1, target)
                        RaiseEvent BeforeDragRow(Me, de)
                        If Not de.Cancel Then
                            Dim wasCur As Boolean = (m_Row = m_ActionIndex)
                            m_Rows.Move(m_ActionIndex, target)
                            If wasCur Then m_Row = target : m_RowSel = target
                            RaiseEvent AfterDragRow(Me, New DragRowColEventArgs(m_ActionIndex, -1, target))
                        End If
                    End If
            End Select
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            Dim p As Point = PointToClient(Control.MousePosition)
            Dim edgeCol As Integer = ColEdgeAt(p.X, p.Y)
            If edgeCol >= 0 Then
                Dim ae As New RowColEventArgs(-1, edgeCol)
                RaiseEvent BeforeAutosizeColumn(Me, ae)
                If Not ae.Cancel Then AutoSizeCol(edgeCol)
                MyBase.OnDoubleClick(e)
                Return
            End If
            MyBase.OnDoubleClick(e)
            Dim row As Integer = RowAt(p.Y), col As Integer = ColAt(p.X)
            If row = m_Row AndAlso col = m_Col AndAlso m_Editing Is Nothing AndAlso CanEdit(row, col) AndAlso GetCellCheck(row, col) = CheckEnum.None Then
                BeginEdit(row, col, Nothing)
            End If
        End Sub

        Private Function CanDragCols() As Boolean
            Return m_AllowDragging = AllowDraggingEnum.Columns OrElse m_AllowDragging = AllowDraggingEnum.Both
        End Function

        Private Function CanDragRows() As Boolean
            Return m_AllowDragging = AllowDraggingEnum.Rows OrElse m_AllowDragging = AllowDraggingEnum.Both
        End Function

        ''' <summary>The column whose right edge (in a fixed row) is under the point, when columns may be resized.</summary>
        Private Function ColEdgeAt(ByVal x As Integer, ByVal y As Integer) As Integer
            If m_AllowResizing <> AllowResizingEnum.Columns AndAlso m_AllowResizing <> AllowResizingEnum.Both Then Return -1
            Dim row As Integer = RowAt(y)
            If row < 0 OrElse row >= m_Rows.Fixed Then Return -1
            For c As Integer = 0 To m_Cols.Count - 1
                If Not m_Cols(c).Visible OrElse Not m_Cols(c).AllowResizing Then Continue For
                Dim right As Integer = ColX(c) + ColDrawWidth(c)
                If Math.Abs(x - right) <= EdgeZone Then
                    If c >= m_Cols.Fixed + m_Cols.Frozen AndAlso right < CellArea.Left + m_FixedWidth Then Continue For
                    Return c
                End If
            Next
            Return -1
        End Function

        ''' <summary>The row whose bottom edge (in a fixed column) is under the point, when rows may be resized.</summary>
        Private Function RowEdgeAt(ByVal x As Integer, ByVal y As Integer) As Integer
            If m_AllowResizing <> AllowResizingEnum.Rows AndAlso m_AllowResizing <> AllowResizingEnum.Both Then Return -1
            If m_Cols.Fixed = 0 Then Return -1
            Dim col As Integer = ColAt(x)
            If col < 0 OrElse col >= m_Cols.Fixed Then Return -1
            Dim r As Integer = RowAt(y)
            If r < 0 Then Return -1
            Dim top As Integer = RowY(r)
            If y - top <= EdgeZone Then
                For i As Integer = r - 1 To 0 Step -1
                    If m_Rows(i).HeightDisplay > 0 Then Return i
                Next
                Return -1
            End If
            If top + m_Rows(r).HeightDisplay - y <= EdgeZone Then Return r
            Return -1
        End Function

        Private Function OnCellButton(ByVal row As Integer, ByVal col As Integer, ByVal x As Integer) As Boolean
            Dim list As String = ComboListOf(row, col)
            If list <> "..." AndAlso list <> "|..." Then Return False
            Dim r As Rectangle = CellRect(row, col)
            Return x >= r.Right - ButtonWidth
        End Function

        Private Function OnCheckBox(ByVal row As Integer, ByVal col As Integer, ByVal x As Integer) As Boolean
            Return True
        End Function

        Private Function OnTreeGlyph(ByVal row As Integer, ByVal col As Integer, ByVal x As Integer) As Boolean
            Dim r As Rectangle = CellRect(row, col)
            Dim level As Integer = m_Rows(row).Node.Level
            Dim gx As Integer = r.Left + level * m_Tree.Indent
            Return x >= gx AndAlso x < gx + m_Tree.Indent
        End Function

#End Region

#Region "Keyboard"

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown, Keys.Enter
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ' Typed characters start editing the cell (OnKeyPress); without this, Mono hands them to the form's menu
        ' mnemonics first.
        Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean
            Return Not Char.IsControl(charCode) OrElse MyBase.IsInputChar(charCode)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim shift As Boolean = e.Shift
            Select Case e.KeyCode
                Case Keys.Up : MoveBy(-1, 0, shift) : e.Handled = True
                Case Keys.Down : MoveBy(1, 0, shift) : e.Handled = True
                Case Keys.Left : MoveBy(0, -1, shift) : e.Handled = True
                Case Keys.Right : MoveBy(0, 1, shift) : e.Handled = True
                Case Keys.PageUp : MoveBy(-PageRows(), 0, shift) : e.Handled = True
                Case Keys.PageDown : MoveBy(PageRows(), 0, shift) : e.Handled = True
                Case Keys.Home
                    If e.Control Then MoveBy(-m_Rows.Count, -m_Cols.Count, shift) Else MoveBy(0, -m_Cols.Count, shift)
                    e.Handled = True
                Case Keys.End
                    If e.Control Then MoveBy(m_Rows.Count, m_Cols.Count, shift) Else MoveBy(0, m_Cols.Count, shift)
                    e.Handled = True
                Case Keys.Enter
                    DoKeyAction(m_KeyActionEnter, shift)
                    e.Handled = True
                Case Keys.F2
                    If CanEdit(m_Row, m_Col) Then BeginEdit(m_Row, m_Col, Nothing)
                    e.Handled = True
                Case Keys.Space
                    If m_Row >= 0 AndAlso m_Col >= 0 AndAlso GetCellCheck(m_Row, m_Col) <> CheckEnum.None AndAlso CanEdit(m_Row, m_Col) Then
                        BeginEdit(m_Row, m_Col, Nothing)
                        e.Handled = True
                        e.SuppressKeyPress = True
                    End If
                Case Keys.Delete
                    If m_AutoClipboard Then
                        ClearSelection()
                        e.Handled = True
                    End If
                Case Keys.C, Keys.Insert
                    If m_AutoClipboard AndAlso e.Control Then
                        CopySelection()
                        e.Handled = True
                    End If
                Case Keys.X
                    If m_AutoClipboard AndAlso e.Control Then
                        CopySelection()
                        ClearSelection()
                        e.Handled = True
                    End If
                Case Keys.V
                    If m_AutoClipboard AndAlso e.Control Then
                        PasteSelection()
                        e.Handled = True
                    End If
            End Select
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled Then Return
            If Char.IsControl(e.KeyChar) Then Return
            If m_Row < 0 OrElse m_Col < 0 Then Return
            If GetCellCheck(m_Row, m_Col) <> CheckEnum.None Then Return
            If Not CanEdit(m_Row, m_Col) Then Return
            Dim list As String = ComboListOf(m_Row, m_Col)
            If list = "..." Then Return
            e.Handled = True
            BeginEdit(m_Row, m_Col, e.KeyChar.ToString())
        End Sub

        Private Function PageRows() As Integer
            Return Math.Max(1, (CellArea.Height - m_FixedHeight) \ Math.Max(1, m_Rows.DefaultSize) - 1)
        End Function

        ''' <summary>Enter/Tab: move down, or across (wrapping to the next row).</summary>
        Friend Sub DoKeyAction(ByVal action As KeyActionEnum, ByVal back As Boolean)
            Select Case action
                Case KeyActionEnum.MoveDown
                    MoveBy(If(back, -1, 1), 0, False)
                Case KeyActionEnum.MoveAcross
                    Dim c As Integer = NextVisibleCol(m_Col, If(back, -1, 1))
                    If c = m_Col OrElse c < 0 Then
                        Dim r As Integer = NextVisibleRow(m_Row, If(back, -1, 1))
                        If r <> m_Row AndAlso r >= 0 Then
                            Dim c2 As Integer = If(back, NextVisibleCol(m_Cols.Count, -1), NextVisibleCol(m_Cols.Fixed - 1, 1))
                            MoveCursor(r, c2, r, c2, True)
                        End If
                    Else
                        MoveCursor(m_Row, c, m_Row, c, True)
                    End If
            End Select
        End Sub

        ''' <summary>Moves the cursor over shown scrollable rows/columns; with extend only the selection's far corner moves.</summary>
        Friend Sub MoveBy(ByVal dr As Integer, ByVal dc As Integer, ByVal extend As Boolean)
            If m_Rows.Count <= m_Rows.Fixed OrElse m_Cols.Count <= m_Cols.Fixed Then Return
            Dim fromRow As Integer = If(extend, m_RowSel, m_Row)
            Dim fromCol As Integer = If(extend, m_ColSel, m_Col)
            Dim r As Integer = fromRow, c As Integer = fromCol
            If r < m_Rows.Fixed Then
                If dr > 0 Then
                    r = NextVisibleRow(m_Rows.Fixed - 1, 1) : dr -= 1
                Else
                    dr = 0
                End If
            End If
            If c < m_Cols.Fixed Then c = NextVisibleCol(m_Cols.Fixed - 1, 1)
            Dim stepR As Integer = Math.Sign(dr)
            For i As Integer = 1 To Math.Abs(dr)
                Dim n As Integer = NextVisibleRow(r, stepR)
                If n = r OrElse n < 0 Then Exit For
                r = n
            Next
            Dim stepC As Integer = Math.Sign(dc)
            For i As Integer = 1 To Math.Abs(dc)
                Dim n As Integer = NextVisibleCol(c, stepC)
                If n = c OrElse n < 0 Then Exit For
                c = n
            Next
            If extend Then
                MoveCursor(m_Row, m_Col, r, c, False)
                ShowCell(r, c)
            Else
                MoveCursor(r, c, r, c, True)
            End If
            If m_SelectionMode = SelectionModeEnum.ListBox AndAlso m_Row >= 0 Then
                Dim lo As Integer = Math.Min(m_Row, m_RowSel), hi As Integer = Math.Max(m_Row, m_RowSel)
                For i As Integer = m_Rows.Fixed To m_Rows.Count - 1
                    m_Rows(i).Selected = (i >= lo AndAlso i <= hi)
                Next
            End If
        End Sub

        ''' <summary>The next shown scrollable row in a direction, or the same row at the end.</summary>
        Private Function NextVisibleRow(ByVal row As Integer, ByVal dir As Integer) As Integer
            Dim r As Integer = row + dir
            Do While r >= m_Rows.Fixed AndAlso r < m_Rows.Count
                If m_Rows(r).IsShown Then Return r
                r += dir
            Loop
            Return row
        End Function

        Private Function NextVisibleCol(ByVal col As Integer, ByVal dir As Integer) As Integer
            Dim c As Integer = col + dir
            Do While c >= m_Cols.Fixed AndAlso c < m_Cols.Count
                If m_Cols(c).Visible Then Return c
                c += dir
            Loop
            Return col
        End Function

        Private Sub CopySelection()
            Dim sel As CellRange = Selection
            If sel.r1 < 0 OrElse sel.c1 < 0 Then Return
            Dim s As String = sel.Clip
            If s = "" Then Return
            Try
                Clipboard.SetText(s)
            Catch
            End Try
        End Sub

        Private Sub ClearSelection()
            Dim sel As CellRange = Selection
            If sel.r1 < 0 OrElse sel.c1 < 0 Then Return
            For r As Integer = sel.TopRow To sel.BottomRow
                For c As Integer = sel.LeftCol To sel.RightCol
                    If CanEdit(r, c) Then SetData(r, c, Nothing)
                Next
            Next
        End Sub

        Private Sub PasteSelection()
            If m_Row < 0 OrElse m_Col < 0 Then Return
            Dim s As String = Nothing
            Try
                s = Clipboard.GetText()
            Catch
            End Try
            If s Is Nothing OrElse s = "" Then Return
            Dim lines() As String = s.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).TrimEnd(CChar(vbCr)).Split(CChar(vbCr))
            For i As Integer = 0 To lines.Length - 1
                Dim r As Integer = m_Row + i
                If r >= m_Rows.Count Then Exit For
                Dim parts() As String = lines(i).Split(ControlChars.Tab)
                For j As Integer = 0 To parts.Length - 1
                    Dim c As Integer = m_Col + j
                    If c >= m_Cols.Count Then Exit For
                    If CanEdit(r, c) Then SetData(r, c, parts(j))
                Next
            Next
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

#End Region

    End Class

End Namespace
