' Keeps each parameter row's stored values in step with what the user edits in the grid. A change
' in the Operater column may clear the row's InputValue. A change in InputValue fills ReturnValue
' and DescriptValue according to the column's editor or the cell's checkbox state. Two change
' notifications are then raised, carrying the row's ParaName and the new ReturnValue. Both
' notifications read ReturnValue, so it must be written before they are raised.
Imports Easy.Win.DB
Imports Easy.Win.FC
Imports Easy.Win.Input
Imports Easy.Win.MainMenu
Imports System.Drawing.Color
Imports C1.Win.C1Input
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Partial Friend Class FrmGetParameter
    Inherits Form

#Region " Declare "

#End Region

#Region " Grid "
    Private Sub Grid_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs) Handles Grid.ItemChanged

        If e.Col = sender.Cols.IndexOf("Operater") Then

            ' Leaving the "包括"/"不包括" operators clears InputValue only when it holds a
            ' comma-separated list; a single value is kept for the new operator.
            If (e.OldValue = "包括" Or e.OldValue = "不包括") And e.NewValue <> "包括" And e.NewValue <> "不包括" Then
                If InStr(Grid.Item(e.Row, "InputValue"), ",") > 0 Then
                    Grid.Item(e.Row, "InputValue") = ""
                End If
            ElseIf e.OldValue <> "包括" And e.OldValue <> "不包括" And (e.NewValue = "包括" Or e.NewValue = "不包括") Then
                ' Switching into "包括"/"不包括" from any other operator always clears InputValue,
                ' whatever it held.
                sender.Item(e.Row, "InputValue") = ""
            End If

        ElseIf e.Col = sender.Cols.IndexOf("InputValue") Then

            ' Cells without a checkbox take their values from the column editor; a column whose
            ' editor is none of the three shown cases leaves both fields unchanged.
            If sender.GetCellCheck(e.Row, e.Col) = CheckEnum.None Then
                Dim Ctrl As Object = sender.Cols(e.Col).Editor
                If Ctrl Is Nothing Then
                    sender.Item(e.Row, "ReturnValue") = e.NewValue
                    sender.Item(e.Row, "DescriptValue") = e.NewValue

                ElseIf TypeOf Ctrl Is EasyComboBox Then
                    sender.Item(e.Row, "ReturnValue") = Ctrl.Value
                    ' The DescriptValue cell's Tag is a "+"-separated template. A piece that names
                    ' a combo column becomes that column's value for the chosen entry, and any
                    ' other piece is copied literally. For example, Tag "Code+ - +Name" yields the
                    ' code, then " - ", then the name.
                    Dim ComboFields() As String = Split(sender.Cell(e.Row, "DescriptValue").Tag, "+")
                    Dim ComboTag As String = ""
                    For Index As Integer = 0 To ComboFields.Length - 1
                        If Not Trim(ComboFields(Index)) = "" Then
                            If Ctrl.Cols.IndexOf(ComboFields(Index), False) >= 0 Then
                                ComboTag &= Ctrl.Field(ComboFields(Index))
                                Continue For
                            End If
                        End If
                        ComboTag &= ComboFields(Index)
                    Next
                    sender.Item(e.Row, "DescriptValue") = ComboTag

                ElseIf TypeOf Ctrl Is EasyDatePicker Then
                    ' ReturnValue takes the picker's value, while DescriptValue keeps the edited
                    ' cell value.
                    sender.Item(e.Row, "ReturnValue") = Ctrl.Value
                    sender.Item(e.Row, "DescriptValue") = e.NewValue

                End If

            ElseIf sender.GetCellCheck(e.Row, e.Col) = CheckEnum.Checked Then

                ' Checkbox cells store 1 or 0, with localized yes/no text as the description.
                sender.Item(e.Row, "ReturnValue") = 1
                sender.Item(e.Row, "DescriptValue") = EasyUser.GetLanguageText("Report.CustomFilter.Yes", "是")
            Else
                sender.Item(e.Row, "ReturnValue") = 0
                sender.Item(e.Row, "DescriptValue") = EasyUser.GetLanguageText("Report.CustomFilter.No", "否")

            End If

            Dim ParameterValueChangedEventArgs As New EventHandler.ParameterValueChangedEventArgs
            With ParameterValueChangedEventArgs
                ._QueryID = QueryID
                ._QueryType = QueryType
                ._Parameters = Parameters
                ._ParameterName = sender.Item(e.Row, "ParaName")
                ._ParameterValue = sender.Item(e.Row, "ReturnValue")
            End With
            ' The parameter notification also passes the whole Parameters collection; the filter
            ' notification below does not.
            IEventHandler._ParameterValueChanged(Me, ParameterValueChangedEventArgs)
            ParameterValueChangedEventArgs = Nothing

            Dim FilterValueChangedEventArgs As New EventHandler.FilterValueChangedEventArgs
            With FilterValueChangedEventArgs
                ._QueryID = QueryID
                ._QueryType = QueryType
                ._FieldName = sender.Item(e.Row, "ParaName")
                ._Value = sender.Item(e.Row, "ReturnValue")
            End With
            IEventHandler._FilterValueChanged(Me, FilterValueChangedEventArgs)
            FilterValueChangedEventArgs = Nothing

        End If

    End Sub

#End Region

End Class
