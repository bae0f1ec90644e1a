' Reads and writes the values of named query parameters on four kinds of input form. Two of these
' forms keep parameters as rows of an EasyGrid, and the other two keep them as a FastFilters array
' whose entries each own a value editor control. GetParameterValue chooses the storage from the
' form's runtime type and looks the name up; failing that, it treats a numeric name as a 1-based
' position. SetParameterValue writes in the other direction, and for grid rows backed by a SQL
' source it looks the value up through the shared CnnAccount connection to fill in the display
' text, using GetNumericLiteral to build numeric comparisons.
Imports Easy.Win.EasyUser
Imports Easy.Win.FC
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports Easy.Win.WhereTypes
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex

Partial Module ModMain
    ''' <summary>
    ''' Shared by the whole module; SetParameterValue queries through it, so it must be assigned
    ''' before a query-backed grid parameter is set, or GetSingleRow is called on Nothing.
    ''' </summary>
    Public CnnAccount As EasyDBConnection 'Single Instance For Application

    ''' <summary>
    ''' Returns Nothing when the form is none of the four handled types, or when neither the name
    ''' nor a position matches, because the function then ends without a Return.
    ''' </summary>
    Public Function GetParameterValue(ByVal Form As Object, ByVal ParameterName As String) As Object
        If TypeOf Form Is FrmGetParameter Then
            Dim Grid As EasyGrid = CType(Form, FrmGetParameter).Grid
            ' Searches the ParaName column starting at row 0; a negative result means no row
            ' carries this name.
            Dim Index As Integer = Grid.FindRow(ParameterName, 0, "ParaName", , True, True)
            If Index >= 0 Then 'Maybe found the parameter
                Return Grid.Item(Index, "ReturnValue")
            ElseIf Trim(Str(Val(ParameterName))) = ParameterName Then 'Maybe Get Value By OrderIndex
                ' Reached only when the name survives a round trip through Val and Str unchanged,
                ' so "3" counts as a position but "03" or "x3" do not; "3" is rewritten to "2"
                ' here and converted back to row index 2 by the comparison and by Grid.Item.
                ParameterName = Val(ParameterName) - 1
                If ParameterName >= 0 AndAlso ParameterName < Grid.Rows.Count Then
                    Return Grid.Item(ParameterName, "ReturnValue")
                End If
            End If
        ElseIf TypeOf Form Is FrmGetWhere Then
            ' The where tab's Tag holds an object whose Panel1.Tag is the parameter grid; every
            ' step is late bound, so a different Tag layout fails only at run time.
            Dim Grid As EasyGrid = CType(Form, FrmGetWhere).TabPageWhere.Tag.Panel1.Tag
            Dim Index As Integer = Grid.FindRow(ParameterName, 0, "ParaName", , True, True)
            If Index >= 0 Then 'Maybe found the parameter
                Return Grid.Item(Index, "ReturnValue")
            ElseIf Trim(Str(Val(ParameterName))) = ParameterName Then  'Maybe Get Value By OrderIndex
                ParameterName = Val(ParameterName) - 1
                If ParameterName >= 0 AndAlso ParameterName < Grid.Rows.Count Then
                    Return Grid.Item(ParameterName, "ReturnValue")
                End If
            End If
        ElseIf TypeOf Form Is FastFilter Then
            With CType(Form, FastFilter)
                ' Filter names are compared lowercased, so matching ignores case and the first
                ' match wins.
                For Index As Integer = 0 To .FastFilters.Length - 1 'Maybe Get value By ParaName
                    If LCase(.FastFilters(Index).ParaName) = LCase(ParameterName) Then
                        Return GetFastFilterValue(.FastFilters(Index))
                    End If
                Next
                ' Uses the same position rule as the grid branches, but against the FastFilters
                ' array, so "1" is the first filter.
                If Trim(Str(Val(ParameterName))) = ParameterName Then 'Maybe Get Value By OrderIndex
                    ParameterName = Val(ParameterName) - 1
                    If ParameterName >= 0 AndAlso ParameterName < .FastFilters.Length Then
                        Return GetFastFilterValue(.FastFilters(ParameterName))
                    End If
                Else
                    ' A non-numeric name that matches no filter falls back to the form's
                    ' Parameters collection and returns the matching item's Value.
                    Dim Index As Integer = .Parameters.IndexOf(ParameterName)
                    If Index >= 0 Then
                        Return .Parameters.Item(Index).Value
                    End If
                End If
            End With
        ElseIf TypeOf Form Is ParasFilter Then
            With CType(Form, ParasFilter)
                For Index As Integer = 0 To .FastFilters.Length - 1
                    If LCase(.FastFilters(Index).ParaName) = LCase(ParameterName) Then
                        Return GetFastFilterValue(.FastFilters(Index))
                    End If
                Next
                If Trim(Str(Val(ParameterName))) = ParameterName Then
                    ParameterName = Val(ParameterName) - 1
                    If ParameterName >= 0 AndAlso ParameterName < .FastFilters.Length Then
                        Return GetFastFilterValue(.FastFilters(ParameterName))
                    End If
                Else
                    Dim Index As Integer = .Parameters.IndexOf(ParameterName)
                    If Index >= 0 Then
                        Return .Parameters.Item(Index).Value
                    End If
                End If
            End With
        End If
    End Function

    ''' <summary>
    ''' Reads one filter's editor through late binding; an editor of a type not listed here yields
    ''' Nothing, and only the Input.ComboBox is read through SelectedValue rather than Value.
    ''' </summary>
    Private Function GetFastFilterValue(ByVal FastFilter As Object)
        If TypeOf FastFilter.ValueEditor Is EasyTextBox Then
            Return FastFilter.ValueEditor.Value
        ElseIf TypeOf FastFilter.ValueEditor Is EasyDatePicker Then
            Return FastFilter.ValueEditor.Value
        ElseIf TypeOf FastFilter.ValueEditor Is EasyComboBox Then
            Return FastFilter.ValueEditor.Value
        ElseIf TypeOf FastFilter.ValueEditor Is EasyCheckBox Then
            Return FastFilter.ValueEditor.Value
        ElseIf TypeOf FastFilter.ValueEditor Is Easy.Win.Input.ComboBox Then
            Dim DataType As Object = FastFilter.DataType
            ' For DataType 2 or 4 the selection goes through Val, so "12" comes back as the number
            ' 12 and non-numeric text as 0.
            If DataType = 2 OrElse DataType = 4 Then
                Return Val(FastFilter.ValueEditor.SelectedValue)
            Else
                Return FastFilter.ValueEditor.SelectedValue
            End If
        ElseIf TypeOf FastFilter.ValueEditor Is EasyRadioButton Then
            Return FastFilter.ValueEditor.Value
        ElseIf TypeOf FastFilter.ValueEditor Is NumericUpDown Then
            Return FastFilter.ValueEditor.Value
        End If
    End Function

    ''' <summary>
    ''' Parses the value in the current culture, accepting signs, exponents and group separators,
    ''' and writes it back in the invariant culture; under a culture with comma decimals "1.234,5"
    ''' becomes "1234.5", and text that does not parse gives Nothing.
    ''' </summary>
    Private Function GetNumericLiteral(ByVal Value As Object) As String
        Dim Number As Decimal
        Dim Styles As Globalization.NumberStyles = Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands
        If Decimal.TryParse(Convert.ToString(Value, Globalization.CultureInfo.CurrentCulture), Styles, Globalization.CultureInfo.CurrentCulture, Number) Then
            Return Number.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return Nothing
    End Function

    '设置参数的输入值,RaiseItemChanged=True,表示调程序设置时,要引发OnItemChanged事件
    Public Sub SetParameterValue(ByVal Form As Object, ByVal ParameterName As String, ByVal Value As Object, Optional ByVal RaiseItemChanged As Boolean = False)
        Dim Index As Integer
        Dim Grid As EasyGrid
        ' Only the first filter whose name matches, ignoring case, is written, and the Sub exits
        ' there even if its editor type is unhandled; no position or Parameters fallback is tried,
        ' so an unknown name changes nothing.
        If TypeOf Form Is FastFilter OrElse TypeOf Form Is ParasFilter Then
            With CType(Form, ParasFilter)
                For Index = 0 To .FastFilters.Length - 1
                    If LCase(.FastFilters(Index).ParaName) = LCase(ParameterName) Then
                        Select Case True
                            Case TypeOf .FastFilters(Index).ValueEditor Is EasyTextBox
                                ' Value(RaiseItemChanged) is an indexed property setter, so the
                                ' flag decides whether the editor raises its change event; the
                                ' ComboBox and NumericUpDown cases are set without it.
                                .FastFilters(Index).ValueEditor.Value(RaiseItemChanged) = Value
                                Exit Sub
                            Case TypeOf .FastFilters(Index).ValueEditor Is EasyDatePicker
                                .FastFilters(Index).ValueEditor.Value(RaiseItemChanged) = Value
                                Exit Sub
                            Case TypeOf .FastFilters(Index).ValueEditor Is EasyComboBox
                                .FastFilters(Index).ValueEditor.Value(RaiseItemChanged) = Value
                                Exit Sub
                            Case TypeOf .FastFilters(Index).ValueEditor Is EasyCheckBox
                                .FastFilters(Index).ValueEditor.Value(RaiseItemChanged) = Value
                                Exit Sub
                            Case TypeOf .FastFilters(Index).ValueEditor Is Easy.Win.Input.ComboBox
                                .FastFilters(Index).ValueEditor.SelectedValue = Value
                                Exit Sub
                            Case TypeOf .FastFilters(Index).ValueEditor Is EasyRadioButton
                                .FastFilters(Index).ValueEditor.Value(RaiseItemChanged) = Value
                                Exit Sub
                            Case TypeOf .FastFilters(Index).ValueEditor Is NumericUpDown
                                .FastFilters(Index).ValueEditor.Value() = Value
                                Exit Sub
                        End Select
                        Exit Sub
                    End If
                Next
            End With
        Else
            If TypeOf Form Is FrmGetParameter Then
                Grid = CType(Form, FrmGetParameter).Grid
            Else
                ' Any form other than FastFilter, ParasFilter or FrmGetParameter must be FrmGetWhere, or
                ' this cast throws.
                Grid = CType(Form, FrmGetWhere).TabPageWhere.Tag.Panel1.Tag
            End If
            ' A name not found in the grid leaves the grid untouched.
            Index = Grid.FindRow(ParameterName, 0, "ParaName", , True, True)
            If Index >= 0 Then
                ' A cell without a checkbox holds a typed value; checkbox parameters go to the
                ' Else branch.
                If Grid.GetCellCheck(Index, "InputValue") = C1.Win.C1FlexGrid.CheckEnum.None Then
                    Dim SourceString As Object = Trim(Grid.Item(Index, "SourceString"))
                    ' Rows with no source, or with a "list:" source (prefix checked ignoring
                    ' case), store the value as given in all three columns without any lookup.
                    If SourceString = "" Then
                        Grid.Item(Index, "InputValue", , RaiseItemChanged) = Value
                        Grid.Item(Index, "ReturnValue", , True) = Value
                        Grid.Item(Index, "DescriptValue", , True) = Value
                    ElseIf LCase(Strings.Left(SourceString, 5)) = "list:" Then
                        Grid.Item(Index, "InputValue", , RaiseItemChanged) = Value
                        Grid.Item(Index, "ReturnValue", , True) = Value
                        Grid.Item(Index, "DescriptValue", , True) = Value
                    Else
                        Dim Mark As String
                        Dim DescriptMark As String = Grid.Cell(Index, "InputValue").Tag
                        ' The ReturnValue cell's Tag names the source column that the value is
                        ' matched against.
                        Dim ReturnMark As String = Grid.Cell(Index, "ReturnValue").Tag
                        ' When FindSQLWhere reports a position, only the text before it is kept,
                        ' and the result is wrapped below as a subquery that the lookup filters
                        ' itself.
                        Dim SQLWhere As Integer = FindSQLWhere(SourceString)
                        If SQLWhere > 0 Then
                            SourceString = Strings.Left(SourceString, SQLWhere - 1)
                        End If
                        ' GetMark gives the quote for this DataType; an empty mark means a numeric
                        ' literal normalised by GetNumericLiteral, while text values get their
                        ' single quotes doubled, so a'b becomes 'a''b'.
                        Mark = EasyFC.GetMark(Grid.Item(Index, "DataType"))
                        Dim ValueText As String
                        If Mark & "" = "" Then
                            ValueText = GetNumericLiteral(Value)
                        Else
                            ValueText = Replace(Value & "", "'", "''")
                        End If
                        Dim Row As DataRow = Nothing
                        If ValueText IsNot Nothing Then
                            ' Example: source "select Code, Name TextField from T", ReturnMark
                            ' "Code", Mark "'" and value "A1" give Select * from (select Code,
                            ' Name TextField from T) a Where a.Code='A1'.
                            SourceString = "Select * from (" & SourceString & ") a Where a." & ReturnMark & "=" & Mark & ValueText & Mark
                            Row = CnnAccount.GetSingleRow(SourceString)
                        End If
                        ' With no matching row, or a numeric value that failed to parse, the grid
                        ' keeps its previous values; a found row supplies TextField as the display
                        ' text and, as the description, the column named by the DescriptValue
                        ' cell's Tag.
                        If Not Row Is Nothing Then
                            Grid.Item(Index, "InputValue", , RaiseItemChanged) = Row.Item("TextField")
                            Grid.Item(Index, "ReturnValue", , True) = Value
                            Grid.Item(Index, "DescriptValue", , True) = Row.Item(Grid.Cell(Index, "DescriptValue").Tag)
                        End If
                    End If
                Else
                    Grid.Item(Index, "InputValue", , RaiseItemChanged) = Value
                    Grid.Item(Index, "ReturnValue", , True) = Value
                    ' For checkbox parameters only a value whose Val is 1 is described as 是 (yes);
                    ' anything else, including text such as "True" that Val reads as 0, becomes 否
                    ' (no).
                    Grid.Item(Index, "DescriptValue", , True) = IIf(Val(Value) = 1, "是", "否")
                End If
            End If
        End If
    End Sub

End Module
