' Relays the inner C1FlexGrid's edit, sort, navigation, selection and key events to the EasyGrid's
' own events. Before raising each one, it turns grid coordinates into data coordinates by
' subtracting the fixed rows and the leading column. ValidateEdit sets m_ItemError when a value
' fails. BeforeRowColChange reads that flag to hold the cursor, and Escape in KeyDownEdit clears
' it. _C1Processing is set during validation and from BeforeSort until AfterSort, and
' AfterSelChange skips its ListBox border drawing while it is set. BeforeSort cuts the TailRow
' rows off the bottom so they stay out of the sort, and AfterSort adds that many rows back and
' renumbers.
Imports System.ComponentModel
Imports Easy.Win.EasyGrid.Column

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reads the editor text, converts it by column type and writes it into the cell. Then, when a
    ''' recheck is warranted, it applies the column rule and the ValidateEdit handler. Setting
    ''' e.Cancel keeps the editor open. The exits before _C1Processing is set leave that flag as it
    ''' was.
    ''' </summary>
    Private Sub C1FlexGrid_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles C1FlexGrid.ValidateEdit
        Dim NewValue As Object
        Dim PromptMsg As String

        If Me.Row < 0 Then Exit Sub

        ' CancelEdit skips exactly one validation, because it is reset here and the next edit is
        ' checked normally.
        If Me.CancelEdit = True Then
            Me.CancelEdit = False
            Exit Sub
        End If

        Dim ctl As Object
        ctl = C1FlexGrid.Editor
        ' With no editor, NewValue stays Nothing, and CStr turns that into an empty string for
        ' string and numeric columns.
        If Not ctl Is Nothing Then
            NewValue = ctl.Text
        End If

        ' Date and Object columns keep the editor text unchanged, and Image columns leave without
        ' writing the cell. For Boolean, Val gives 1 only for numeric text equal to 1, so "1"
        ' becomes 1 while "True" or "" become 0.
        Select Case m_Cols.Item(Me.Col).FieldType
            Case Column.FieldTypeEnum.String
                NewValue = CStr(NewValue)
            Case Column.FieldTypeEnum.Numeric
                NewValue = GetDigit(CStr(NewValue))
            Case Column.FieldTypeEnum.Date
            Case Column.FieldTypeEnum.Boolean
                NewValue = IIf(Val(NewValue) = 1, 1, 0)
            Case Column.FieldTypeEnum.Object
            Case Column.FieldTypeEnum.Image
                Exit Sub
        End Select

        ' The converted value is put into the cell before any rule is checked.
        Me.C1FlexGrid(e.Row, e.Col) = NewValue

        If Not (m_Rows.nRowState Is Nothing) Then

            ' An unchanged value on an existing row with no earlier error stops here. For example,
            ' old "5" and new "5" skip validation. New rows, and a cell that failed last time, are
            ' checked again even when unchanged. When nRowState is Nothing, checking always
            ' continues.
            If CStr(NewValue) <> CStr(BeforeEditCellValue) Or m_ItemError Or m_Rows.nRowState(Me.Row).ModifiedState = ModifiedStateEnum.NewModified Or _
    m_Rows.nRowState(Me.Row).ModifiedState = ModifiedStateEnum.NewNotModified Then
            Else
                Exit Sub
            End If
        End If

        ' Cleared so this validation decides the error afresh.
        m_ItemError = False

        _C1Processing = True

        Dim Prompt As Short
        ' PromptMsg is the text after the first colon of the expression. For example,
        ' "prompt1:qty>0" gives "qty>0" with Prompt 1, and "prompt2:" works the same with Prompt
        ' 2. An expression with no prompt marker is used whole with Prompt 0. One that matches
        ' "-prompt…:" but no listed form, such as "v-prompt3:x", gets Prompt -1 and is not checked
        ' at all.
        If Trim(m_Cols.Item(Me.Col).ValidationExpression) <> "" Then
            Select Case True
                Case LCase(Strings.Left(m_Cols.Item(Me.Col).ValidationExpression, 7)) = "prompt:", _
                LCase(m_Cols.Item(Me.Col).ValidationExpression) Like "*v*-prompt:*"
                    PromptMsg = Mid(m_Cols.Item(Me.Col).ValidationExpression, InStr(m_Cols.Item(Me.Col).ValidationExpression, ":") + 1)
                    Prompt = 0
                Case LCase(Strings.Left(m_Cols.Item(Me.Col).ValidationExpression, 8)) = "prompt1:", _
            LCase(m_Cols.Item(Me.Col).ValidationExpression) Like "*v*-prompt1:*"
                    PromptMsg = Mid(m_Cols.Item(Me.Col).ValidationExpression, InStr(m_Cols.Item(Me.Col).ValidationExpression, ":") + 1)
                    Prompt = 1
                Case LCase(Strings.Left(m_Cols.Item(Me.Col).ValidationExpression, 8)) = "prompt2:", _
            LCase(m_Cols.Item(Me.Col).ValidationExpression) Like "*v*-prompt2:*"
                    PromptMsg = Mid(m_Cols.Item(Me.Col).ValidationExpression, InStr(m_Cols.Item(Me.Col).ValidationExpression, ":") + 1)
                    Prompt = 2
                Case LCase(m_Cols.Item(Me.Col).ValidationExpression) Like "*-prompt*:*"
                    Prompt = -1
                Case Else
                    Prompt = 0
                    PromptMsg = m_Cols.Item(Me.Col).ValidationExpression
            End Select

            If Prompt >= 0 Then
                If PromptMsg <> "" Then
                    ' A False result from GetExpressionValue for this row means the rule failed.
                    If Not ModGrid.GetExpressionValue(Me, PromptMsg, Row) Then
                        ' With a blank ValidationMessage the failure shows no box, yet still pins
                        ' the cell and keeps the editor open.
                        If Trim(m_Cols.Item(Me.Col).ValidationMessage) <> "" Then
                            Select Case Prompt
                                Case 0
                                    MsgBox(m_Cols.Item(Me.Col).ValidationMessage, MsgBoxStyle.Information, "数据校验")
                                    m_ItemError = True
                                    e.Cancel = True
                                ' Prompt 1 and 2 let the user accept the value with Yes. No keeps
                                ' the editor open, but m_ItemError stays False either way, so once
                                ' the edit ends moves are not blocked. Prompt 2 only makes No the
                                ' default button.
                                Case 1
                                    If MsgBox(m_Cols.Item(Me.Col).ValidationMessage + "是否忽略？", _
                                            MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "数据校验") = MsgBoxResult.No Then
                                        e.Cancel = True
                                    End If
                                Case 2
                                    If MsgBox(m_Cols.Item(Me.Col).ValidationMessage + "是否忽略？", _
                                            MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "数据校验") = MsgBoxResult.No Then
                                        e.Cancel = True
                                    Else
                                    End If
                            End Select
                        Else
                            m_ItemError = True
                            e.Cancel = True
                        End If
                    End If
                End If

            End If
        End If

        ' The user handler runs only when the rule passed or the user chose to ignore its failure.
        If Not e.Cancel Then
            Dim ScriptArgs As ValidateEditEventArgs = New ValidateEditEventArgs

            ScriptArgs.m_Row = Me.Row
            ScriptArgs.m_Col = Me.Col
            ScriptArgs.m_OldValue = BeforeEditCellValue
            ScriptArgs.m_NewValue = NewValue

            RaiseEvent ValidateEdit(Me, ScriptArgs)
            ' When the handler cancels with AllowLostFocuse set, the editor closes and keeps the
            ' value. m_ItemError is still set, though, so BeforeRowColChange refuses moves until a
            ' later validation or Escape clears it.
            If ScriptArgs.Cancel Then
                m_ItemError = True
                e.Cancel = Not ScriptArgs.AllowLostFocuse
            End If

            ' A combo editor refuses typed text that matches no row (with its message) and shows the
            ' earlier value again: the cell is held like a failed rule.
            If TypeOf ctl Is Input.EasyComboBox AndAlso Not e.Cancel Then
                ctl.FinishEditing()
                If ctl.DataError Then m_ItemError = True : e.Cancel = True
            End If
        End If

        ' Reached on every path that set the flag at the top of the rule check.
        _C1Processing = False
    End Sub

    ''' <summary>
    ''' Sorting is allowed only while the grid is not editable, meaning editing is off or
    ''' m_AllowUpdate is False; otherwise the sort is cancelled. Handlers get the column minus one,
    ''' and their Cancel, Handled and Order are copied back.
    ''' </summary>
    Private Sub C1FlexGrid_BeforeSort(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles C1FlexGrid.BeforeSort
        If Not C1FlexGrid.AllowEditing Or Not m_AllowUpdate Then
            Dim UserEventArgs As C1.Win.C1FlexGrid.SortColEventArgs = New C1.Win.C1FlexGrid.SortColEventArgs(e.Col - 1, e.Order)
            RaiseEvent BeforeSort(Me, UserEventArgs)

            e.Cancel = UserEventArgs.Cancel
            e.Handled = UserEventArgs.Handled
            e.Order = UserEventArgs.Order
            UserEventArgs = Nothing

            If Not e.Cancel Then
                Me.FinishEditing()
                ' With 30 rows and TailRow 2, the grid shrinks to 28 rows so the tail rows are not
                ' sorted with the data.
                Me.C1FlexGrid.Rows.Count = Me.C1FlexGrid.Rows.Count - m_Rows.TailRow
                Me.C1FlexGrid.Col = e.Col

                ' Left set on purpose until AfterSort clears it, so selection changes during the
                ' sort skip the ListBox border work.
                _C1Processing = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the handler's Cancel, Handled and Order back even though the sort has already
    ''' happened.
    ''' </summary>
    Private Sub C1FlexGrid_AfterSort(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles C1FlexGrid.AfterSort
        Dim UserEventArgs As C1.Win.C1FlexGrid.SortColEventArgs = New C1.Win.C1FlexGrid.SortColEventArgs(e.Col - 1, e.Order)
        RaiseEvent AfterSort(Me, UserEventArgs)

        e.Cancel = UserEventArgs.Cancel
        e.Handled = UserEventArgs.Handled
        e.Order = UserEventArgs.Order
        UserEventArgs = Nothing

        ' Restores the count trimmed in BeforeSort, so 28 rows become 30 again, and SetRowNumber
        ' then renumbers the rows.
        Me.C1FlexGrid.Rows.Count = Me.C1FlexGrid.Rows.Count + m_Rows.TailRow
        Call SetRowNumber(Me.C1FlexGrid, m_Rows.TailRow, 0, -1)

        _C1Processing = False
    End Sub

    ''' <summary>
    ''' Refuses moves outside the data area, then a pinned cell, then lets the handler decide using
    ''' data coordinates.
    ''' </summary>
    Private Sub C1FlexGrid_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid.BeforeRowColChange
        Dim Args As BeforeRowColChangeEventArgs

        Dim cellRange As C1.Win.C1FlexGrid.CellRange
        cellRange = e.NewRange
        ' Column 0 is never a target. With Fixed = 2 and ShowFilterRow on, rows from 1 are
        ' allowed, so the last fixed row can be entered as the filter row.
        If cellRange.r1 < Me.C1FlexGrid.Rows.Fixed - IIf(Me.ShowFilterRow, 1, 0) Or _
        cellRange.r1 >= Me.C1FlexGrid.Rows.Count - m_Rows.TailRow Or _
        cellRange.c1 = 0 Then
            ' A target with a negative row means no cell and is let through.
            If e.NewRange.r1 >= 0 Then
                e.Cancel = True
            End If
            Exit Sub
        End If

        ' A failed validation pins the current cell: every move is refused until the edit is
        ' accepted or dropped with Escape.
        If m_ItemError Then
            e.Cancel = True
            Exit Sub
        End If

        Args = New BeforeRowColChangeEventArgs

        ' With Fixed = 1, grid cell (3, 2) is reported as row 2, column 1. A filter-row target
        ' gives NewRow -1.
        Args.m_NewRow = e.NewRange.r1 - Me.C1FlexGrid.Rows.Fixed
        Args.m_NewCol = e.NewRange.c1 - 1
        Args.m_OldRow = e.OldRange.r1 - Me.C1FlexGrid.Rows.Fixed
        Args.m_OldCol = e.OldRange.c1 - 1

        RaiseEvent BeforeRowColChange(Me, Args)
        e.Cancel = Args.Cancel
        Args = Nothing
    End Sub

    Private Sub C1FlexGrid_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid.AfterRowColChange
        Dim Args As AfterRowColChangeEventArgs

        ' Moves into fixed or tail rows, into column 0, or from no previous cell raise nothing.
        If e.NewRange.r1 < Me.C1FlexGrid.Rows.Fixed Then Exit Sub
        If e.NewRange.r1 >= Me.C1FlexGrid.Rows.Count - m_Rows.TailRow Then Exit Sub
        If e.NewRange.c1 < 1 Then Exit Sub
        If e.OldRange.r1 <= -1 Then Exit Sub
        If e.OldRange.c1 <= -1 Then Exit Sub

        ' ShowCell is called only when the row changes, not when moving within the row.
        If e.NewRange.r1 <> e.OldRange.r1 Then
            Me.ShowCell(Me.Row, Me.Col)
        End If

        Args = New AfterRowColChangeEventArgs

        Args.m_NewRow = e.NewRange.r1 - Me.C1FlexGrid.Rows.Fixed
        Args.m_NewCol = e.NewRange.c1 - 1
        Args.m_OldRow = e.OldRange.r1 - Me.C1FlexGrid.Rows.Fixed
        Args.m_OldCol = e.OldRange.c1 - 1

        RaiseEvent AfterRowColChange(Me, Args)

        ' The handler's Cancel is copied back, although the move has already happened.
        e.Cancel = Args.Cancel
        Args = Nothing

    End Sub



    ''' <summary>
    ''' Builds new ranges shifted into data coordinates so the handler can veto the selection
    ''' change. The grid's own ranges are left unchanged.
    ''' </summary>
    Private Sub C1FlexGrid_BeforeSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid.BeforeSelChange

        Dim args As C1.Win.C1FlexGrid.RangeEventArgs
        Dim old_Range As C1.Win.C1FlexGrid.CellRange
        Dim new_Range As C1.Win.C1FlexGrid.CellRange

        old_Range = New C1.Win.C1FlexGrid.CellRange
        old_Range.c1 = e.OldRange.c1 - 1
        old_Range.c2 = e.OldRange.c2 - 1
        old_Range.r1 = e.OldRange.r1 - Me.C1FlexGrid.Rows.Fixed
        old_Range.r2 = e.OldRange.r2 - Me.C1FlexGrid.Rows.Fixed

        new_Range = New C1.Win.C1FlexGrid.CellRange
        new_Range.c1 = e.NewRange.c1 - 1
        new_Range.c2 = e.NewRange.c2 - 1
        new_Range.r1 = e.NewRange.r1 - Me.C1FlexGrid.Rows.Fixed
        new_Range.r2 = e.NewRange.r2 - Me.C1FlexGrid.Rows.Fixed

        args = New C1.Win.C1FlexGrid.RangeEventArgs(old_Range, new_Range)

        RaiseEvent BeforeSelChange(Me, args)

        e.Cancel = args.Cancel
        old_Range = Nothing
        new_Range = Nothing
        args = Nothing

    End Sub


    ''' <summary>
    ''' In Transparent highlight mode, the selection is drawn as a double border in the highlight
    ''' color instead of a fill. The translated ranges are then raised in every mode.
    ''' </summary>
    Private Sub C1FlexGrid_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid.AfterSelChange

        Dim args As C1.Win.C1FlexGrid.RangeEventArgs
        Dim old_Range As C1.Win.C1FlexGrid.CellRange
        Dim new_Range As C1.Win.C1FlexGrid.CellRange
        Dim Row1 As Integer
        Dim Row2 As Integer
        Dim i As Integer

        If m_HighLight = HighLightEnum.Transparent Then
            Select Case Me.C1FlexGrid.SelectionMode
                Case C1.Win.C1FlexGrid.SelectionModeEnum.Row
                    If e.OldRange.IsValid = True Then
                        ' Row mode: the border moves from the old current row to the new one.
                        Me.C1FlexGrid.Rows.Item(e.OldRange.r1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Border)
                    End If
                    If e.NewRange.IsValid = True Then
                        With Me.C1FlexGrid.Rows.Item(e.NewRange.r1).StyleNew.Border
                            .Style = C1.Win.C1FlexGrid.BorderStyleEnum.[Double]
                            .Color = C1FlexGrid.Styles.Highlight.BackColor
                        End With
                    End If
                Case C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
                    ' ListBox mode: border drawing is skipped during validation and sorting.
                    If Not _C1Processing Then
                        ' After rows were selected in code, borders are cleared from every row
                        ' that is not Selected. The flag is then reset, so this happens once.
                        If _UserSetRowsSelected Then
                            For i = 0 To C1FlexGrid.Rows.Count - 1
                                If Not C1FlexGrid.Rows.Item(i).Selected Then
                                    C1FlexGrid.Rows.Item(i).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Border)
                                End If
                            Next
                            _UserSetRowsSelected = False
                        ElseIf ConrolPress = False Then
                            ' Without Ctrl, the old range loses its borders. A range may run
                            ' upward, so each loop starts from the smaller row.
                            If e.OldRange.IsValid Then
                                If e.OldRange.r1 <= e.OldRange.r2 Then
                                    For i = e.OldRange.r1 To e.OldRange.r2
                                        C1FlexGrid.Rows.Item(i).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Border)
                                    Next
                                Else
                                    For i = e.OldRange.r2 To e.OldRange.r1
                                        C1FlexGrid.Rows.Item(i).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Border)
                                    Next
                                End If
                            End If
                        End If

                        If e.NewRange.IsValid Then
                            If e.NewRange.r1 <= e.NewRange.r2 Then
                                Row1 = e.NewRange.r1
                                Row2 = e.NewRange.r2

                            Else
                                Row1 = e.NewRange.r2
                                Row2 = e.NewRange.r1
                            End If

                            ' With Ctrl, each row toggles: a row that already has a double border
                            ' loses it, and any other row gains one.
                            If ConrolPress Then
                                For i = Row1 To Row2
                                    With C1FlexGrid.Rows.Item(i).StyleNew.Border
                                        If .Style = C1.Win.C1FlexGrid.BorderStyleEnum.[Double] Then
                                            C1FlexGrid.Rows.Item(i).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Border)
                                        Else
                                            .Style = C1.Win.C1FlexGrid.BorderStyleEnum.[Double]
                                            .Color = C1FlexGrid.Styles.Highlight.BackColor
                                        End If
                                    End With
                                Next
                            Else
                                For i = Row1 To Row2
                                    With C1FlexGrid.Rows.Item(i).StyleNew.Border
                                        .Style = C1.Win.C1FlexGrid.BorderStyleEnum.[Double]
                                        .Color = C1FlexGrid.Styles.Highlight.BackColor
                                    End With
                                Next
                            End If
                        End If
                    End If
            End Select
        End If

        old_Range = New C1.Win.C1FlexGrid.CellRange
        old_Range.c1 = e.OldRange.c1 - 1
        old_Range.c2 = e.OldRange.c2 - 1
        old_Range.r1 = e.OldRange.r1 - Me.C1FlexGrid.Rows.Fixed
        old_Range.r2 = e.OldRange.r2 - Me.C1FlexGrid.Rows.Fixed

        new_Range = New C1.Win.C1FlexGrid.CellRange
        new_Range.c1 = e.NewRange.c1 - 1
        new_Range.c2 = e.NewRange.c2 - 1
        new_Range.r1 = e.NewRange.r1 - Me.C1FlexGrid.Rows.Fixed
        new_Range.r2 = e.NewRange.r2 - Me.C1FlexGrid.Rows.Fixed

        args = New C1.Win.C1FlexGrid.RangeEventArgs(old_Range, new_Range)

        RaiseEvent AfterSelChange(Me, args)

        e.Cancel = args.Cancel

        old_Range = Nothing
        new_Range = Nothing
        args = Nothing

    End Sub

    ''' <summary>
    ''' The forwarded KeyEventArgs is built from KeyCode alone, so handlers see no modifier flags.
    ''' Only Handled is copied back.
    ''' </summary>
    Private Sub C1FlexGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles C1FlexGrid.KeyDownEdit
        Dim Args As C1.Win.C1FlexGrid.KeyEditEventArgs

        Args = New C1.Win.C1FlexGrid.KeyEditEventArgs(e.Row - Me.C1FlexGrid.Rows.Fixed, e.Col - 1, New KeyEventArgs(e.KeyCode))

        RaiseEvent KeyDownEdit(Me, Args)

        e.Handled = Args.Handled
        ' Escape drops the edit and the cell keeps its earlier value, so an error of this edit no
        ' longer holds the grid.
        If e.KeyCode = Keys.Escape AndAlso Not e.Handled Then
            m_ItemError = False
            ' The combo editor's data check is reset along with the dropped edit.
            If TypeOf C1FlexGrid.Editor Is Input.EasyComboBox Then CType(C1FlexGrid.Editor, Input.EasyComboBox).ResetDataValidated()
        End If

        Args = Nothing

    End Sub
    ''' <summary>
    ''' A handler can replace the typed character by changing KeyChar, or suppress it with Handled.
    ''' </summary>
    Private Sub C1FlexGrid_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) Handles C1FlexGrid.KeyPressEdit
        Dim Args As C1.Win.C1FlexGrid.KeyPressEditEventArgs

        Args = New C1.Win.C1FlexGrid.KeyPressEditEventArgs(e.Row - Me.C1FlexGrid.Rows.Fixed, e.Col - 1, e.KeyChar)

        RaiseEvent KeyPressEdit(Me, Args)

        e.Handled = Args.Handled
        e.KeyChar = Args.KeyChar

        Args = Nothing

    End Sub

    ''' <summary>
    ''' Forwarded like KeyDownEdit, with only the key code and data coordinates.
    ''' </summary>
    Private Sub C1FlexGrid_KeyUpEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles C1FlexGrid.KeyUpEdit
        Dim Args As C1.Win.C1FlexGrid.KeyEditEventArgs

        Args = New C1.Win.C1FlexGrid.KeyEditEventArgs(e.Row - Me.C1FlexGrid.Rows.Fixed, e.Col - 1, New KeyEventArgs(e.KeyCode))

        RaiseEvent KeyUpEdit(Me, Args)

        e.Handled = Args.Handled

        Args = Nothing
    End Sub

    ''' <summary>
    ''' Passes the grid's own event args unchanged, so Handled set by a handler applies to the grid
    ''' directly.
    ''' </summary>
    Private Sub C1FlexGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles C1FlexGrid.KeyPress
        RaiseEvent KeyPress(Me, e)
    End Sub

#Region "属性或事件"

#End Region

End Class
