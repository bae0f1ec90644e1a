Imports System.ComponentModel
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input
Partial Friend Class FrmGetParameter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every cell entry. The row's DataType and source decide which operator list or which
    ''' value editor the cell gets. Only InputValue cells are put straight into edit mode.
    ''' </summary>
    Private Sub Grid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.EnterCell
        Dim strSourceString As String
        Dim strOrderBy As String
        Dim nPos As Integer
        Dim bRestrict As Boolean
        Dim e1 As EventHandler.SetDynamicAttachFilterEventArgs
        Dim params As ParameterCollection

        If sender.Col = sender.Cols.IndexOf("Operater") Then
            ' A True Tag marks a locked operator, as Grid_BeforeEdit also cancels editing for it.
            ' Locked cells keep their current operator list.
            If Not Grid.Cell(Grid.Row, Grid.Col).Tag Then
                ' Types 1 and 2 switch to GetOperator2 when the row has ColumnInfo, that is, a
                ' lookup. Types 3, 4 and 5 have fixed lists. Any other value falls back to
                ' GetOperator1.
                Select Case sender.Item(sender.Row, "DataType")
                    Case 1
                        If Grid.Item(sender.Row, "ColumnInfo") = "" Then
                            sender.Cell(sender.Row, "Operater").Style = GetOperator1(Grid)
                        Else
                            sender.Cell(sender.Row, "Operater").Style = GetOperator2(Grid)
                        End If
                    Case 2
                        If Grid.Item(sender.Row, "ColumnInfo") = "" Then
                            sender.Cell(sender.Row, "Operater").Style = GetOperator3(Grid)
                        Else
                            sender.Cell(sender.Row, "Operater").Style = GetOperator2(Grid)
                        End If
                    Case 3
                        sender.Cell(sender.Row, "Operater").Style = GetOperator3(Grid)
                    Case 4
                        sender.Cell(sender.Row, "Operater").Style = GetOperator4(Grid)
                    Case 5
                        sender.Cell(sender.Row, "Operater").Style = GetOperator5(Grid)
                    Case Else
                        sender.Cell(sender.Row, "Operater").Style = GetOperator1(Grid)
                End Select
            End If
        ElseIf sender.Col = sender.Cols.IndexOf("InputValue") Then
            strSourceString = Trim(sender.Item(sender.Row, "SourceString"))

            ' The shared column's combo list, editor and mask are reset so that settings made for
            ' the previous row do not carry over.
            sender.Cols("InputValue").ComboList = ""
            sender.Cols("InputValue").Editor = Nothing
            sender.Cols(sender.Col).EditMask = ""

            Select Case sender.Item(sender.Row, "DataType")
                Case 3
                    ' Date rows use the picker, with the display format kept in the DataType
                    ' cell's Tag.
                    EasyDatePicker1.Format = sender.Cell(sender.Row, "DataType").Tag
                    sender.Cols("InputValue").Editor = EasyDatePicker1
                Case Else
                    If strSourceString <> "" Then
                        ' A "list:" source is a fixed list. When GetSubStringN gives 1 for the
                        ' first "|" entry split on ";", the name is both stored and shown.
                        ' Otherwise a hidden FID is stored and FName is shown.
                        If LCase(Microsoft.VisualBasic.Left(strSourceString, 5)) = "list:" Then
                            With EasyComboBox1
                                .SourceString = strSourceString
                                .ValidationString = ""
                                If GetSubStringN(GetSubString(Mid(strSourceString, 6), "|", 1), ";") = 1 Then
                                    sender.Cell(sender.Row, "ReturnValue").Tag = "FName"
                                    sender.Cell(sender.Row, "DescriptValue").Tag = "FName"
                                    .TextField = "FName"
                                    .ValueField = "FName"
                                    .ColumnInfo = "Name:FName"
                                Else
                                    sender.Cell(sender.Row, "ReturnValue").Tag = "FID"
                                    sender.Cell(sender.Row, "DescriptValue").Tag = "FName"
                                    .TextField = "FName"
                                    .ValueField = "FID"
                                    .ColumnInfo = "Name:FID;Visible:False" & vbTab & "Name:FName"
                                End If
                                .Fill()
                            End With
                        ElseIf Grid.Item(Grid.Row, "Operater") <> "包括" And Grid.Item(Grid.Row, "Operater") <> "不包括" Then

                            With EasyComboBox1
                                ' Handlers of _SetDynamicAttachFilter receive the query, source
                                ' table, field and current grid parameters. They may fill
                                ' DynamicFixedFilter and DynamicTempFilter.
                                e1 = New EventHandler.SetDynamicAttachFilterEventArgs
                                e1._QueryID = QueryID
                                e1._QueryType = QueryType
                                e1._SrcTable = Grid.Cell(Grid.Row, "ColumnInfo").Tag
                                e1._FieldName = Grid.Item(Grid.Row, "ParaName")


                                params = New ParameterCollection
                                BuildParametersForGrid(params, Grid)
                                e1.m_Parameters = params

                                IEventHandler._SetDynamicAttachFilter(Me, e1)
                                params = Nothing
                                ' A source that already has a where clause gets the later filters
                                ' appended with " And " instead of " Where ".
                                If FindSQLWhere(strSourceString) > 0 Then bRestrict = True
                                ' The order by is split off so that filters can be placed before
                                ' it, and it is put back on the final source. "Select * from t
                                ' Order by FName" with fixed filter A=1 becomes "Select * from t
                                ' Where (A=1) Order by FName".
                                nPos = InStr(LCase(strSourceString), " order by ")
                                If nPos > 0 Then
                                    strOrderBy = Mid(strSourceString, nPos)
                                    strSourceString = Microsoft.VisualBasic.Left(strSourceString, nPos - 1)
                                End If

                                ' The MustInput Tag holds a filter template that SetDynFilter
                                ' resolves. It is placed ahead of any handler filter, and both are
                                ' wrapped in parentheses.
                                If Grid.Cell(Grid.Row, "MustInput").Tag <> "" Then
                                    e1.DynamicFixedFilter = "(" & SetDynFilter(Me, Grid.Cell(Grid.Row, "MustInput").Tag) & ")" & _
                                        IIf(e1.DynamicFixedFilter <> "", " And (" & e1.DynamicFixedFilter & ")", "")
                                End If
                                ' The fixed filter goes into the current row's DynamicFilter cell
                                ' and the temporary one into that cell's Tag. The F2 lookup in
                                ' EasyComboBox1_KeyDown reads both from there.
                                Grid.Item(, "DynamicFilter") = e1.DynamicFixedFilter

                                If Grid.Cell(Grid.Row, "Comment").Tag <> "" Then
                                    e1.DynamicTempFilter = "(" & SetDynFilter(Me, Grid.Cell(Grid.Row, "Comment").Tag) & ")" & _
                                        IIf(e1.DynamicTempFilter <> "", " And (" & e1.DynamicTempFilter & ")", "")
                                End If
                                Grid.Cell(Grid.Row, "DynamicFilter").Tag = e1.DynamicTempFilter

                                If e1.DynamicFixedFilter <> "" Then
                                    strSourceString = strSourceString & IIf(bRestrict, " And ", " Where ") & "(" & e1.DynamicFixedFilter & ")"
                                    bRestrict = True
                                End If

                                ' Validation wraps the source with only the fixed filter applied.
                                ' The temporary filter is appended afterwards, so it narrows the
                                ' dropdown but not which typed values validate.
                                .ValidationString = "Select a.* from (" & strSourceString & ") a Where " & sender.Cell(sender.Row, "InputValue").Tag & "='@'"
                                If e1.DynamicTempFilter <> "" Then
                                    strSourceString = strSourceString & IIf(bRestrict, " And ", " Where ") & "(" & e1.DynamicTempFilter & ")"
                                End If
                                e1 = Nothing
                                .SourceString = strSourceString & strOrderBy
                                .TextField = sender.Cell(sender.Row, "InputValue").Tag
                                .ValueField = sender.Cell(sender.Row, "ReturnValue").Tag
                                ' Validation is switched on only when the shown field differs from
                                ' the stored field.
                                .Validation = .TextField <> .ValueField
                                .ColumnInfo = sender.Item(sender.Row, "ColumnInfo")

                            End With
                        Else
                            ' The "包括" and "不包括" operators take several values, so the
                            ' multi-selector is set up from the cell Tags and the FixedFilter
                            ' column. No dynamic filters are applied to it.
                            With MultiSelector1
                                .SrcField = sender.Cell(sender.Row, "ReturnValue").Tag
                                .FilterField = sender.Cell(sender.Row, "InputValue").Tag
                                .DisplayField = sender.Cell(sender.Row, "DescriptValue").Tag
                                .SrcTable = sender.Cell(sender.Row, "ColumnInfo").Tag
                                .FixedFilter = sender.Item(sender.Row, "FixedFilter")
                            End With
                        End If

                        ' Types 2 and 4 make the combo numeric. This runs even when the
                        ' multi-selector becomes the editor.
                        Select Case sender.Item(sender.Row, "DataType")
                            Case 2, 4
                                EasyComboBox1.DataType = EasyComboBox.FieldTypeEnum.Numeric
                            Case Else
                                EasyComboBox1.DataType = EasyComboBox.FieldTypeEnum.String
                        End Select

                        If Grid.Item(Grid.Row, "Operater") <> "包括" And Grid.Item(Grid.Row, "Operater") <> "不包括" Then
                            sender.Cols("InputValue").Editor = EasyComboBox1
                        Else
                            sender.Cols("InputValue").Editor = MultiSelector1
                        End If
                    Else
                        ' A row with no source gets plain text entry, using the edit mask kept in
                        ' the DataType cell's Tag.
                        sender.Cols(sender.Col).EditMask = sender.Cell(sender.Row, "DataType").Tag
                    End If
            End Select
            ' Editing starts for every InputValue entry, whichever editor was chosen.
            sender.StartEditing()
        End If

    End Sub

End Class
