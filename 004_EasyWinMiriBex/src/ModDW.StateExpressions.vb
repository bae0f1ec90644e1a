' Recomputes each control's run-time state in a DataWindow from expressions stored on the control,
' evaluated by GetBaseItemExpressionValue against the window's current data. Depending on control
' type, it sets read-only, visibility, grid and column editing, Enter-key movement, dragging, and
' button enablement. A grid's DB_EditableExpress packs several vbTab-separated parts: part 1
' governs grid editing, part 2 the Enter behaviour, and part 4 dragging. A property is changed
' only when its design flag is on and its expression is non-empty. Otherwise the current value
' stays. Controls are late-bound Objects, so their members are resolved at run time.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1BarCode
Imports C1.Win.C1Input
Imports System.Data.SqlClient
Imports Easy.Win.Input

Partial Friend Module ModDW
#Region "SetStateWithExpress"
    ''' <summary>
    ''' Results reflect dw's values at the moment of the call, and each call re-evaluates from
    ''' scratch. Controls of types not listed below are left untouched.
    ''' </summary>
    Public Sub SetStateWithExpress(ByVal dw As DataWindow)
        For Each objControl As Object In dw.ControlsX
            ' For these input controls, ReadOnly is the inverse of the editable expression, so an
            ' expression that evaluates to True makes the control writable.
            If ((TypeOf objControl Is Input.EasyTextBox) Or _
                (TypeOf objControl Is Input.EasyComboBox) Or _
                (TypeOf objControl Is Input.EasyDatePicker) Or _
                (TypeOf objControl Is Input.EasyCheckBox) Or _
                (TypeOf objControl Is Input.EasyRadioButton) Or _
                (TypeOf objControl Is Input.EasyNumericBox) Or _
                (TypeOf objControl Is Input.EasyImage) Or _
                (TypeOf objControl Is Input.EasyDocument) Or _
                (TypeOf objControl Is Input.EasyColor)) Then
                '*******************************************************************************************************************************
                'ReadOnly
                '*******************************************************************************************************************************
                If objControl.DB_Editable AndAlso objControl.DB_EditableExpress <> "" Then
                    'Nếu có ReadOnlyExpress <> "" thì xét từng điều kiện trong Expression
                    objControl.ReadOnly = Not (GetBaseItemExpressionValue(dw, objControl.DB_EditableExpress))
                End If
                '*******************************************************************************************************************************
                'Visible
                '*******************************************************************************************************************************
                If (objControl.DB_Visible > 0) AndAlso (objControl.DB_VisibleExpress <> "") Then
                    'Nếu có VisibleExpression thì xét từng điều kiện trong Expression
                    objControl.Visible = GetBaseItemExpressionValue(dw, objControl.DB_VisibleExpress)
                End If
            ElseIf (TypeOf objControl Is EasyGrid) Then
                '*******************************************************************************************************************************
                'AllowEditing
                '*******************************************************************************************************************************
                Dim IndexCol As Integer
                Dim strEditableExpress As String
                ' Only the first tab-separated part decides grid-level editing; the other parts
                ' are read further down.
                strEditableExpress = EasyFC.GetSubString(objControl.DB_EditableExpress, vbTab, 1)
                ' A grid designed as non-editable is never switched to editable here. AllowEditing
                ' keeps whatever value it already had.
                If (objControl.DB_AllowEditing = True) AndAlso (strEditableExpress <> "") Then
                    'Nếu có ReadOnlyExpress thì xét điều kiện Readonly và AllowEditing của Grid
                    objControl.AllowEditing = GetBaseItemExpressionValue(dw, strEditableExpress)
                End If
                ' This test sees the value just evaluated above, so Enter handling, column rules
                ' and dragging all follow the expression result.
                If objControl.AllowEditing = True Then
                    ' Restoring the design-time value first keeps a downgrade made by an earlier
                    ' call from sticking once the row condition holds again.
                    objControl.KeyActionEnter = objControl.DB_KeyActionEnter
                    Dim strColumnAlreadyEnter As String = Trim$(EasyFC.GetSubString(objControl.DB_EditableExpress, vbTab, 2))
                    ' This overload evaluates against the grid's current row. When it is False,
                    ' Enter is downgraded one step: MoveAcross becomes None and MoveDown becomes
                    ' MoveAcross. Other values are kept.
                    If (strColumnAlreadyEnter <> "") AndAlso Not GetBaseItemExpressionValue(dw, objControl, objControl.Row, strColumnAlreadyEnter) Then
                        If objControl.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveAcross Then
                            objControl.KeyActionEnter = EasyGrid.KeyActionEnterEnum.None
                        ElseIf objControl.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveDown Then
                            objControl.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveAcross
                        End If
                    End If
                    For IndexCol = 0 To objControl.Cols.Count - 1
                        ' Column expressions containing "Row." are skipped because this call
                        ' passes no grid or row to evaluate against.
                        If objControl.Cols(IndexCol).DB_AllowEditing AndAlso (objControl.Cols(IndexCol).DB_EditableExpress <> "") AndAlso (InStr(objControl.Cols(IndexCol).DB_EditableExpress, "Row.") = 0) Then
                            ' Like the grid flag, a column's AllowEditing can only be set when the
                            ' column is designed editable.
                            objControl.Cols(IndexCol).AllowEditing = GetBaseItemExpressionValue(dw, objControl.Cols(IndexCol).DB_EditableExpress)
                        End If
                        ' Column visibility is evaluated only while the grid is editable, so a
                        ' read-only grid keeps its columns' current visibility.
                        If objControl.Cols(IndexCol).DB_Visible > 0 Then
                            If objControl.Cols(IndexCol).DB_VisibleExpress <> "" Then
                                objControl.Cols(IndexCol).Visible = GetBaseItemExpressionValue(dw, objControl.Cols(IndexCol).DB_VisibleExpress)
                            End If
                        End If
                    Next
                    'AllowDragging
                    '*******************************************************************************************************************************
                    Dim strAllowDragging As String
                    ' A True result allows dragging rows and columns, False allows columns only,
                    ' and an empty part defaults to both.
                    strAllowDragging = Trim$(EasyFC.GetSubString(objControl.DB_EditableExpress, vbTab, 4))
                    If strAllowDragging <> "" Then
                        If GetBaseItemExpressionValue(dw, objControl, objControl.Row, strAllowDragging) Then
                            objControl.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Both
                        Else
                            objControl.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Columns
                        End If
                    Else
                        objControl.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Both
                    End If
                Else
                    ' A non-editable grid gets no Enter movement and only column dragging,
                    ' whatever its design-time Enter setting.
                    objControl.KeyActionEnter = EasyGrid.KeyActionEnterEnum.None
                    objControl.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Columns
                End If
                'Visible
                '*******************************************************************************************************************************
                If (objControl.DB_Visible > 0) AndAlso (objControl.DB_VisibleExpress <> "") Then
                    ' Grid visibility is evaluated whether or not the grid is editable.
                    objControl.Visible = GetBaseItemExpressionValue(dw, objControl.DB_VisibleExpress)
                End If
            ElseIf ((TypeOf objControl Is Input.EasyLabel) Or _
                (TypeOf objControl Is Input.Line) Or _
                (TypeOf objControl Is Input.GroupBox) Or _
                (TypeOf objControl Is Input.Panel) Or _
                (TypeOf objControl Is Input.TabControl) Or _
                (TypeOf objControl Is Input.SplitContainer)) Then
                '*******************************************************************************************************************************
                'Visible
                '*******************************************************************************************************************************
                If (objControl.DB_Visible > 0) AndAlso (objControl.DB_VisibleExpress <> "") Then
                    ' Labels, lines and containers only have their visibility driven by an
                    ' expression.
                    objControl.Visible = GetBaseItemExpressionValue(dw, objControl.DB_VisibleExpress)
                End If
            ElseIf (TypeOf objControl Is Input.Button) Then
                '*******************************************************************************************************************************
                'Visible
                '*******************************************************************************************************************************
                Dim blnButtonVisible As Boolean = objControl.DB_Visible > 0
                ' blnButtonVisible starts from the design flag. So a button with DB_Visible > 0
                ' but no expression is treated as visible without its Visible property being set.
                If (objControl.DB_Visible > 0) AndAlso (objControl.DB_VisibleExpress <> "") Then
                    blnButtonVisible = GetBaseItemExpressionValue(dw, objControl.DB_VisibleExpress)
                    objControl.Visible = blnButtonVisible
                End If
                '*******************************************************************************************************************************
                'Enabled
                '*******************************************************************************************************************************
                If blnButtonVisible = True Then
                    ' Enabled is evaluated only for buttons considered visible, so a hidden button
                    ' keeps its previous Enabled value.
                    If (objControl.DB_Enabled > 0) AndAlso (objControl.DB_EnabledExpress <> "") Then
                        objControl.Enabled = GetBaseItemExpressionValue(dw, objControl.DB_EnabledExpress)
                    End If
                End If
            ElseIf (TypeOf objControl Is C1.Win.C1Command.C1DockingTab) Then
            End If
        Next
    End Sub
#End Region

End Module
