' Switches each data-bound input control and grid on a DataWindow between read-only and editable
' by combining the requested State with the control's own DB_Editable or DB_AllowEditing flag and
' its optional editable expression. Simple controls also have their current value or file name
' recorded as the original, so change tracking starts from this point. Grids get per-column
' editing, an Enter-key behaviour and a dragging mode, each derived from tab-separated parts of
' their expression. The image toolbar buttons are then shown or hidden to match the control held
' in the toolbar's Tag.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports C1.Win.C1BarCode
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports Easy.Win.Input

Partial Module ModDW
    Public Sub SetReadOnly(ByVal dw As DataWindow, ByVal State As Boolean)
        For Each Control As Object In dw.ControlsX
            Dim TN As String
            Dim TV As String
            Dim ColCount As Integer
            Select Case True
                Case TypeOf Control Is EasyTextBox, _
                     TypeOf Control Is EasyComboBox, TypeOf Control Is EasyDatePicker, _
                     TypeOf Control Is EasyCheckBox, TypeOf Control Is EasyRadioButton, _
                     TypeOf Control Is EasyNumericBox, _
                     TypeOf Control Is EasyImage, TypeOf Control Is EasyDocument, _
                     TypeOf Control Is EasyColor
                    ' An expression that mentions @OperateMode decides on its own and ignores
                    ' State, so it can keep a field editable while the rest of the window is
                    ' locked.
                    If Control.DB_Editable AndAlso InStr(Control.DB_EditableExpress, "@OperateMode") > 0 Then
                        Control.ReadOnly = Not GetBaseItemExpressionValue(dw, Control.DB_EditableExpress)
                    Else
                        ' Otherwise State wins. The expression is evaluated only while the control
                        ' is still editable, so it can only make the control read-only, never
                        ' editable.
                        Control.ReadOnly = State OrElse Not Control.DB_Editable
                        If Not Control.ReadOnly AndAlso Control.DB_EditableExpress <> "" Then Control.ReadOnly = State OrElse Not GetBaseItemExpressionValue(dw, Control.DB_EditableExpress)
                    End If
                    ' Clearing DataModified and copying the current location or value to the
                    ' original resets change tracking to the newly loaded data.
                    If TypeOf Control Is EasyImage Then
                        Control.OriginalFileName = Control.ImageLocation
                        Control.DataModified = False
                    ElseIf TypeOf Control Is EasyDocument Then
                        ' When Value holds an array, the original file name is left unchanged.
                        If Not TypeOf Control.Value Is Array Then
                            Control.OriginalFileName = Control.Value
                        End If
                        Control.DataModified = False
                    Else
                        ' The drop list is reloaded before the value is captured as the original.
                        If TypeOf Control Is EasyComboBox AndAlso Control.DB_AutoReloadData Then Control.ReloadDropList()
                        Control.OriginalValue = Control.Value
                    End If

                Case TypeOf Control Is EasyGrid
                    ' A grid's DB_EditableExpress is tab-separated: part 1 governs grid editing,
                    ' part 2 the Enter key and part 4 dragging.
                    TN = GetSubString(Control.DB_EditableExpress, vbTab, 1)
                    If Control.DB_AllowEditing AndAlso InStr(TN, "@OperateMode") > 0 Then
                        Control.AllowEditing = Not GetBaseItemExpressionValue(dw, TN)
                    Else
                        Control.AllowEditing = Not State AndAlso Control.DB_AllowEditing
                        If Control.AllowEditing AndAlso TN <> "" Then Control.AllowEditing = Not State AndAlso GetBaseItemExpressionValue(dw, TN)
                    End If
                    If Control.AllowEditing Then
                        Control.KeyActionEnter = Control.DB_KeyActionEnter
                        TV = Trim(GetSubString(Control.DB_EditableExpress, vbTab, 2))
                        ' Part 2 is evaluated against the current row. When it is false, Enter is
                        ' downgraded one step: MoveAcross becomes MoveDown and MoveAcrossAddNew
                        ' becomes MoveAcross.
                        If TV <> "" AndAlso Not GetBaseItemExpressionValue(dw, Control, Control.Row, TV) Then
                            If Control.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveAcross Then
                                Control.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveDown
                            ElseIf Control.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveAcrossAddNew Then
                                Control.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveAcross
                            End If
                        End If

                        For ColCount = 0 To Control.Cols.Count - 1
                            Control.Cols(ColCount).AllowEditing = Not State AndAlso Control.Cols(ColCount).DB_AllowEditing
                            ' Column expressions containing "Row." are not evaluated here, because
                            ' they depend on a particular row.
                            If Control.Cols(ColCount).AllowEditing AndAlso Control.Cols(ColCount).DB_EditableExpress <> "" AndAlso InStr(Control.Cols(ColCount).DB_EditableExpress, "Row.") = 0 Then
                                Control.Cols(ColCount).AllowEditing = Not State AndAlso GetBaseItemExpressionValue(dw, Control.Cols(ColCount).DB_EditableExpress)
                            End If
                            If TypeOf Control.Cols(ColCount).Editor Is EasyComboBox AndAlso Control.Cols(ColCount).DB_AutoReloadData Then Control.Cols(ColCount).Editor.ReloadDropList()
                        Next

                        ' When part 4 is true, rows and columns can both be dragged. When it is
                        ' false, only columns can be dragged. An empty part 4 allows both.
                        TV = Trim(GetSubString(Control.DB_EditableExpress, vbTab, 4))
                        If TV <> "" Then
                            If GetBaseItemExpressionValue(dw, Control, Control.Row, TV) Then
                                Control.AllowDragging = AllowDraggingEnum.Both
                            Else
                                Control.AllowDragging = AllowDraggingEnum.Columns
                            End If
                        Else
                            Control.AllowDragging = AllowDraggingEnum.Both
                        End If
                    Else
                        ' A grid that cannot be edited always moves down on Enter and only allows
                        ' column dragging.
                        Control.KeyActionEnter = EasyGrid.KeyActionEnterEnum.MoveDown
                        Control.AllowDragging = AllowDraggingEnum.Columns
                    End If
            End Select
        Next

        ' This runs after the loop, so the ReadOnly of the control in the Tag has already been
        ' updated.
        If dw.C1ToolBarImage.Visible Then
            dw.cmdImageGetFile.Visible = Not dw.C1ToolBarImage.Tag.ReadOnly
            dw.cmdImageClear.Visible = dw.cmdImageGetFile.Visible
        End If
    End Sub

End Module
