' Stand-in for the ComponentOne grid C1.Win.C1FlexGrid (not available here): a small working replacement on WinForms with only the members this project calls.
' This file: in-place editing. Order of events: BeforeEdit (may cancel), StartEdit, SetupEditor (editor loaded),
' then while typing KeyDownEdit / KeyPressEdit / KeyUpEdit / ChangeEdit; on finishing ValidateEdit (may cancel),
' the value is stored, AfterEdit, LeaveEdit. Check-box cells toggle between BeforeEdit and AfterEdit without an editor.
' ComboList as the callers write it: "a|b|c" a fixed list, "|a|b" a list that also takes typing,
' "..." a button only (read-only cell), "|..." a text box with a button; the button raises CellButtonClick.

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid

        ''' <summary>
        ''' Runs in-place cell editing: BeginEdit picks the editor (the column's or row's own
        ''' control, else one shared combo box for data maps and lists, else one shared text box),
        ''' records the cell in m_Editing, m_EditRow and m_EditCol, and hooks the editor's key, text
        ''' and leave events; FinishEditing reads the value back and clears m_Editing, while
        ''' m_Finishing keeps a second finish from running inside the first.
        ''' </summary>
        Private m_Editing As Control
        Private m_EditRow As Integer = -1
        Private m_EditCol As Integer = -1
        Private m_EditMapKeys As List(Of Object)
        Private m_Finishing As Boolean
        Private m_TextEditor As TextBox
        Private m_ComboEditor As ComboBox
        Private m_Hooked As New List(Of Control)

        ''' <summary>The control editing the current cell, or Nothing when no cell is being edited.</summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Editor() As Control
            Get
                Return m_Editing
            End Get
        End Property

        ''' <summary>True when the user may edit the cell (grid, column and row allow it, and it is not a fixed cell).</summary>
        Friend Function CanEdit(ByVal row As Integer, ByVal col As Integer) As Boolean
            If Not m_AllowEditing Then Return False
            If row < m_Rows.Fixed OrElse col < m_Cols.Fixed OrElse row >= m_Rows.Count OrElse col >= m_Cols.Count Then Return False
            If Not m_Cols(col).AllowEditing OrElse Not m_Rows(row).AllowEditing Then Return False
            If m_Rows(row).IsNode Then Return False
            Return True
        End Function

        Public Function StartEditing() As Boolean
            Return StartEditing(m_Row, m_Col)
        End Function

        ''' <summary>Opens the editor on a cell (moving the cursor there first).</summary>
        Public Function StartEditing(ByVal row As Integer, ByVal col As Integer) As Boolean
            Return BeginEdit(row, col, Nothing)
        End Function

        ''' <summary>Opens the editor; firstChar (typed by the user) replaces the text.</summary>
        Friend Function BeginEdit(ByVal row As Integer, ByVal col As Integer, ByVal firstChar As String) As Boolean
            If row < 0 OrElse col < 0 OrElse row >= m_Rows.Count OrElse col >= m_Cols.Count Then Return False
            If m_Editing IsNot Nothing Then
                If m_EditRow = row AndAlso m_EditCol = col Then Return True
                If Not FinishEditing(False) Then Return False
            End If
            If row <> m_Row OrElse col <> m_Col Then
                If Not MoveCursor(row, col, row, col, True) Then Return False
            Else
                ShowCell(row, col)
            End If
            Dim list As String = ComboListOf(row, col)
            If list = "..." Then Return False
            Dim be As New RowColEventArgs(row, col)
            RaiseEvent BeforeEdit(Me, be)
            If be.Cancel Then Return False
            ' BeforeEdit may set the column's list (a picker filled as the cell opens).
            list = ComboListOf(row, col)
            If GetCellCheck(row, col) <> CheckEnum.None AndAlso m_Cols(col).Editor Is Nothing Then
                ToggleCheck(row, col)
                RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
                Return True
            End If

            Dim ed As Control = m_Cols(col).Editor
            If ed Is Nothing Then ed = m_Rows(row).Editor
            Dim value As Object = GetData(row, col)
            Dim text As String = If(value Is Nothing OrElse TypeOf value Is DBNull, "", Convert.ToString(value))
            m_EditMapKeys = Nothing
            If ed Is Nothing Then
                Dim map As IDictionary = DataMapOf(row, col)
                Dim items As New List(Of String)
                Dim typing As Boolean = True
                If map IsNot Nothing Then
                    m_EditMapKeys = New List(Of Object)
                    For Each k As Object In map.Keys
                        m_EditMapKeys.Add(k)
                        items.Add(If(map(k) Is Nothing, "", Convert.ToString(map(k))))
                    Next
                    typing = False
                ElseIf list <> "" AndAlso list <> "|..." Then
                    typing = list.StartsWith("|")
                    Dim parts() As String = list.Split("|"c)
                    For i As Integer = 0 To parts.Length - 1
                        If i = 0 AndAlso typing AndAlso parts(i) = "" Then Continue For
                        items.Add(parts(i))
                    Next
                End If
                If items.Count > 0 Then
                    If m_ComboEditor Is Nothing Then
                        m_ComboEditor = New ComboBox()
                        m_ComboEditor.Visible = False
                        m_ComboEditor.IntegralHeight = False
                        Controls.Add(m_ComboEditor)
                    End If
                    m_ComboEditor.Items.Clear()
                    m_ComboEditor.Items.AddRange(items.ToArray())
                    m_ComboEditor.DropDownStyle = If(typing, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                    If m_EditMapKeys IsNot Nothing Then
                        m_ComboEditor.SelectedIndex = IndexOfKey(m_EditMapKeys, value)
                    ElseIf typing Then
                        m_ComboEditor.Text = text
                    Else
                        m_ComboEditor.SelectedIndex = items.IndexOf(text)
                    End If
                    ed = m_ComboEditor
                Else
                    If m_TextEditor Is Nothing Then
                        m_TextEditor = New TextBox()
                        m_TextEditor.Visible = False
                        m_TextEditor.BorderStyle = Windows.Forms.BorderStyle.None
                        Controls.Add(m_TextEditor)
                    End If
                    m_TextEditor.Multiline = CellStyleDisplay(row, col).WordWrap
                    m_TextEditor.Text = text
                    ed = m_TextEditor
                End If
            Else
                If ed.Parent IsNot Me Then
                    If ed.Parent IsNot Nothing Then ed.Parent.Controls.Remove(ed)
                    Controls.Add(ed)
                End If
                Try
                    ed.Text = text
                Catch
                End Try
            End If
            HookEditor(ed)
            m_Editing = ed
            m_EditRow = row
            m_EditCol = col
            Dim st As CellStyle = CellStyleDisplay(row, col)
            If ed Is m_TextEditor OrElse ed Is m_ComboEditor Then
                ed.Font = st.Font
                ed.BackColor = st.BackColor
                ed.ForeColor = st.ForeColor
                If ed Is m_TextEditor Then
                    Select Case st.TextAlign
                        Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom
                            m_TextEditor.TextAlign = HorizontalAlignment.Right
                        Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom
                            m_TextEditor.TextAlign = HorizontalAlignment.Center
                        Case Else
                            m_TextEditor.TextAlign = HorizontalAlignment.Left
                    End Select
                End If
            End If
            RaiseEvent StartEdit(Me, New RowColEventArgs(row, col))
            If m_Editing Is Nothing Then Return False
            RaiseEvent SetupEditor(Me, New RowColEventArgs(row, col))
            If m_Editing Is Nothing Then Return False
            If firstChar IsNot Nothing AndAlso (ed Is m_TextEditor OrElse (ed Is m_ComboEditor AndAlso m_ComboEditor.DropDownStyle = ComboBoxStyle.DropDown)) Then
                ed.Text = firstChar
            End If
            PositionEditor()
            ed.Visible = True
            ed.BringToFront()
            ed.Focus()
            If ed Is m_TextEditor Then
                If firstChar IsNot Nothing Then
                    m_TextEditor.SelectionStart = m_TextEditor.Text.Length
                Else
                    m_TextEditor.SelectAll()
                End If
            ElseIf firstChar IsNot Nothing AndAlso ed IsNot m_ComboEditor Then
                ' The typed key is sent to a column's own editor: it lands in the text box the editor has focused.
                Dim tb As TextBoxBase = TryCast(If(TypeOf ed Is ContainerControl, CType(ed, ContainerControl).ActiveControl, ed), TextBoxBase)
                If tb IsNot Nothing Then tb.SelectedText = firstChar
            End If
            Invalidate()
            Return True
        End Function

        Private Shared Function IndexOfKey(ByVal keys As List(Of Object), ByVal value As Object) As Integer
            For i As Integer = 0 To keys.Count - 1
                If Object.Equals(keys(i), value) Then Return i
                If keys(i) IsNot Nothing AndAlso value IsNot Nothing AndAlso keys(i).ToString() = value.ToString() Then Return i
            Next
            Return -1
        End Function

        Public Function FinishEditing() As Boolean
            Return FinishEditing(False)
        End Function

        ''' <summary>Closes the editor: with cancel the edit is dropped, else ValidateEdit may keep it open, then the value is stored and AfterEdit follows.</summary>
        Public Function FinishEditing(ByVal cancel As Boolean) As Boolean
            If m_Editing Is Nothing Then Return True
            If m_Finishing Then Return False
            m_Finishing = True
            Try
                Dim ed As Control = m_Editing
                Dim row As Integer = m_EditRow, col As Integer = m_EditCol
                If Not cancel Then
                    Dim ve As New ValidateEditEventArgs(row, col)
                    RaiseEvent ValidateEdit(Me, ve)
                    If ve.Cancel Then
                        If m_Editing IsNot Nothing AndAlso m_Editing.Visible Then m_Editing.Focus()
                        Return False
                    End If
                    If m_Editing Is Nothing Then Return True
                    Dim v As Object
                    If ed Is m_ComboEditor AndAlso m_EditMapKeys IsNot Nothing Then
                        v = If(m_ComboEditor.SelectedIndex >= 0, m_EditMapKeys(m_ComboEditor.SelectedIndex), GetData(row, col))
                    Else
                        v = ed.Text
                    End If
                    ' Text that the column's DataType can't take leaves the cell as it is.
                    If row < m_Rows.Count AndAlso col < m_Cols.Count Then SetData(row, col, v)
                End If
                m_Editing = Nothing
                Dim hadFocus As Boolean = ed.ContainsFocus
                ed.Visible = False
                If hadFocus AndAlso Visible Then Me.Focus()
                Invalidate()
                If Not cancel Then RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
                RaiseEvent LeaveEdit(Me, New RowColEventArgs(row, col))
                Return True
            Finally
                m_Finishing = False
            End Try
        End Function

        ''' <summary>Flips a check-box cell (Checked and Unchecked; other states become Checked).</summary>
        Friend Sub ToggleCheck(ByVal row As Integer, ByVal col As Integer)
            If GetCellCheck(row, col) = CheckEnum.Checked Then
                SetCellCheck(row, col, CheckEnum.Unchecked)
            Else
                SetCellCheck(row, col, CheckEnum.Checked)
            End If
        End Sub

        ''' <summary>Keeps the editor over its cell (after scrolling or resizing).</summary>
        Friend Sub PositionEditor()
            If m_Editing Is Nothing Then Return
            If m_EditRow >= m_Rows.Count OrElse m_EditCol >= m_Cols.Count Then Return
            Dim r As Rectangle = CellRect(m_EditRow, m_EditCol)
            If ComboListOf(m_EditRow, m_EditCol) = "|..." Then r.Width = Math.Max(0, r.Width - ButtonWidth)
            If m_Editing Is m_ComboEditor Then
                m_Editing.SetBounds(r.X, r.Y, r.Width, r.Height)
            ElseIf m_Editing Is m_TextEditor Then
                m_Editing.SetBounds(r.X + 2, r.Y + 2, Math.Max(0, r.Width - 3), Math.Max(0, r.Height - 3))
            Else
                m_Editing.SetBounds(r.X, r.Y, r.Width, r.Height)
            End If
        End Sub

        Private Sub HookEditor(ByVal ed As Control)
            If m_Hooked.Contains(ed) Then Return
            m_Hooked.Add(ed)
            AddHandler ed.KeyDown, AddressOf Editor_KeyDown
            AddHandler ed.KeyPress, AddressOf Editor_KeyPress
            AddHandler ed.KeyUp, AddressOf Editor_KeyUp
            AddHandler ed.TextChanged, AddressOf Editor_TextChanged
            AddHandler ed.Leave, AddressOf Editor_Leave
            AddHandler ed.PreviewKeyDown, AddressOf Editor_PreviewKeyDown
        End Sub

        Private Sub Editor_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
            If sender Is m_Editing AndAlso (e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Enter) Then e.IsInputKey = True
        End Sub

        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If sender IsNot m_Editing Then Return
            Dim ke As New KeyEditEventArgs(m_EditRow, m_EditCol, e)
            RaiseEvent KeyDownEdit(Me, ke)
            If ke.Handled Then
                e.Handled = True
                Return
            End If
            If m_Editing Is Nothing Then Return
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True
                    FinishEditing(True)
                Case Keys.Enter
                    If sender Is m_TextEditor AndAlso m_TextEditor.Multiline AndAlso e.Modifiers <> Keys.None Then Return
                    e.Handled = True
                    e.SuppressKeyPress = True
                    If FinishEditing(False) Then DoKeyAction(m_KeyActionEnter, False)
                Case Keys.Tab
                    e.Handled = True
                    e.SuppressKeyPress = True
                    ' In this stub Tab in the editor always finishes the edit and moves across,
                    ' whereas the library grid takes the Tab behaviour from its KeyActionTab
                    ' property.
                    If FinishEditing(False) Then DoKeyAction(KeyActionEnum.MoveAcross, e.Shift)
                Case Keys.Up, Keys.Down
                    If sender Is m_ComboEditor Then Return
                    If sender Is m_TextEditor AndAlso m_TextEditor.Multiline Then Return
                    If sender IsNot m_TextEditor Then Return
                    e.Handled = True
                    If FinishEditing(False) Then MoveBy(If(e.KeyCode = Keys.Up, -1, 1), 0, False)
            End Select
        End Sub

        Private Sub Editor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If sender IsNot m_Editing Then Return
            If e.KeyChar = ControlChars.Cr OrElse e.KeyChar = ControlChars.Tab OrElse e.KeyChar = ChrW(27) Then
                e.Handled = True
                Return
            End If
            Dim ke As New KeyPressEditEventArgs(m_EditRow, m_EditCol, e.KeyChar)
            RaiseEvent KeyPressEdit(Me, ke)
            e.KeyChar = ke.KeyChar
            If ke.Handled Then e.Handled = True
        End Sub

        Private Sub Editor_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
            If sender IsNot m_Editing Then Return
            Dim ke As New KeyEditEventArgs(m_EditRow, m_EditCol, e)
            RaiseEvent KeyUpEdit(Me, ke)
            If ke.Handled Then e.Handled = True
        End Sub

        Private Sub Editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If sender IsNot m_Editing Then Return
            RaiseEvent ChangeEdit(Me, EventArgs.Empty)
        End Sub

        Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
            If sender IsNot m_Editing OrElse m_Finishing Then Return
            ' Focus left the editor: the edit is finished once the focus has settled elsewhere.
            BeginInvokeFinish()
        End Sub

        Private Sub BeginInvokeFinish()
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(AddressOf FinishIfFocusLeft))
            Else
                FinishEditing(False)
            End If
        End Sub

        Private Sub FinishIfFocusLeft()
            If m_Editing Is Nothing OrElse m_Finishing Then Return
            If m_Editing.ContainsFocus Then Return
            ' Focus in another window (an editor's drop-down, a message box): the edit stays open.
            Dim top As Form = FindForm()
            If top IsNot Nothing AndAlso Form.ActiveForm IsNot Nothing AndAlso Form.ActiveForm IsNot top Then Return
            FinishEditing(False)
        End Sub

    End Class

End Namespace
