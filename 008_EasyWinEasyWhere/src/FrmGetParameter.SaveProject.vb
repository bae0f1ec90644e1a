' Saves the current query parameters under a project name as rows in t_filterprojDetail. The
' filter id is built from QueryType and QueryID. Existing detail and sort-field rows for that
' filter and project are deleted first, but only detail rows are written back. If Grid is visible
' its rows are copied directly. Otherwise each fast filter in ParasFilter1 is turned, according to
' its editor type, into an operator and three strings (input, return and description) and inserted
' with its position as FIndex.
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.FC
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports C1.Win.C1Command

Partial Friend Class FrmGetParameter
    Inherits System.Windows.Forms.Form

    ' 以下 5 个成员是在调用之前必须建立与传递的参数
    ' 1、查询项目的列表

    Private Sub SaveProject(ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        Dim I As Integer, SqlD As String, ReturnValue As String, InputValue As String
        Dim ValueType As String, OperaterType As String
        Dim DescriptValue As String

        Dim FilterID As String

        ' For example, QueryType "R" and QueryID "12" give the filter id "w-R-12", which keys
        ' every row written below.
        FilterID = "w-" & QueryType & "-" & QueryID

        ' Deleting first makes a save replace the project instead of appending duplicate FIndex
        ' rows for the same filter and name.
        Cnn.Execute("Delete from t_filterprojDetail Where FFilterID='" & EasyFC.SQLEncode(FilterID) & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
        ' Sort-field rows for the same key are also cleared, so no sort fields stay after a
        ' re-save.
        Cnn.Execute("Delete from t_filterprojSortFields Where FFilterID='" & EasyFC.SQLEncode(FilterID) & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
        If Grid.Visible Then
            With Grid
                For I = 0 To .Rows.Count - 1

                    ' Grid rows are stored as they are: FGridID is always -1, FIndex is the row
                    ' number, and each column passes through SQLEncode before it is quoted.
                    SqlD = "Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)" & _
                           "values('" & EasyFC.SQLEncode(FilterID) & "','" & EasyFC.SQLEncode(ProjName) & "',-1," & I & ",'" & _
                                   EasyFC.SQLEncode(.Item(I, "ParaName")) & "','" & EasyFC.SQLEncode(CStr(.Item(I, "Operater"))) & "','" & _
                                   EasyFC.SQLEncode(.Item(I, "InputValue")) & _
                                   "','" & EasyFC.SQLEncode(.Item(I, "ReturnValue")) & "','" & EasyFC.SQLEncode(.Item(I, "DescriptValue")) & "')"
                    Cnn.Execute(SqlD)
                Next
            End With
        Else
            With ParasFilter1
                For I = 0 To .FastFilters.Length - 1
                    ' InputValue, ReturnValue and DescriptValue are declared outside the loop. If
                    ' an editor matches none of these types, the values from the previous filter
                    ' are inserted again.
                    Select Case True
                        Case TypeOf .FastFilters(I).ValueEditor Is EasyTextBox
                            ' FinishEditing commits any text still being typed, so Value reflects
                            ' it.
                            .FastFilters(I).ValueEditor.FinishEditing()
                            InputValue = CStr(.FastFilters(I).ValueEditor.Value)
                            ReturnValue = InputValue
                            DescriptValue = InputValue
                        Case TypeOf .FastFilters(I).ValueEditor Is EasyDatePicker
                            .FastFilters(I).ValueEditor.FinishEditing()
                            ' For dates, the shown text becomes the input and description, while
                            ' Value is the stored return value.
                            InputValue = CStr(.FastFilters(I).ValueEditor.Text)
                            ReturnValue = CStr(.FastFilters(I).ValueEditor.Value)
                            DescriptValue = InputValue
                        Case TypeOf .FastFilters(I).ValueEditor Is EasyComboBox
                            .FastFilters(I).ValueEditor.FinishEditing()
                            ' With Validation on, the input is read from the selected record's
                            ' TextField column rather than from the raw Value.
                            If .FastFilters(I).ValueEditor.Validation Then
                                InputValue = CStr(.FastFilters(I).ValueEditor.Field(.FastFilters(I).ValueEditor.TextField))
                            Else
                                InputValue = CStr(.FastFilters(I).ValueEditor.Value)
                            End If
                            ReturnValue = CStr(.FastFilters(I).ValueEditor.Value)   ' .Value允许存储值。同时这里也更新了Text和Value，从而保证后面的.Text和.Value一致
                            ' Refresh runs before Text is read, so the description matches the
                            ' value just taken.
                            .FastFilters(I).ValueEditor.Refresh()
                            DescriptValue = CStr(.FastFilters(I).ValueEditor.Text)
                        Case TypeOf .FastFilters(I).ValueEditor Is EasyCheckBox
                            InputValue = CStr(.FastFilters(I).ValueEditor.Value)
                            ReturnValue = InputValue
                            ' The string return value is compared with 1, so only a checked box
                            ' gives the localized Yes text, with the Chinese text as the default.
                            If ReturnValue = 1 Then
                                DescriptValue = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.Yes", "是")
                            Else
                                DescriptValue = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.No", "否")
                            End If
                        Case TypeOf .FastFilters(I).ValueEditor Is Easy.Win.Input.ComboBox   ' 传递的是关键字，未传递描述，不是此窗口中的固定串
                            Select Case .FastFilters(I).DataType
                                ' Boolean and numeric filters pass through Val, so a non-numeric
                                ' key such as "abc" is saved as "0".
                                Case EasyFC.FieldType.Boolean, EasyFC.FieldType.Numeric
                                    ReturnValue = CStr(Val(.FastFilters(I).ValueEditor.SelectedValue))
                                Case Else
                                    ReturnValue = .FastFilters(I).ValueEditor.SelectedValue
                            End Select
                            ' The input is the key itself when the filter and source fields match
                            ' (ignoring case). Without a source query, it is the shown text.
                            ' Otherwise FilterField is looked up in the source query for the row
                            ' whose SrcField equals the return value, quoted with the mark for its
                            ' data type.
                            If LCase(.FastFilters(I).FilterField) = LCase(.FastFilters(I).SrcField) Then
                                InputValue = .FastFilters(I).ValueEditor.SelectedValue
                            ElseIf .FastFilters(I).SourceString = "" Then
                                InputValue = .FastFilters(I).ValueEditor.SelectedText
                            Else
                                ValueType = EasyFC.GetMark(.FastFilters(I).DataType)
                                SqlD = "Select " & .FastFilters(I).FilterField & " from (" & .FastFilters(I).SourceString & ") a Where " & .FastFilters(I).SrcField & "=" & ValueType & EasyFC.SQLEncode(ReturnValue) & ValueType
                                ' The lookup runs on CnnAccount, not on the Cnn passed to this
                                ' method.
                                InputValue = CnnAccount.GetSingleValue(SqlD)
                            End If
                            DescriptValue = .FastFilters(I).ValueEditor.SelectedText
                        Case TypeOf .FastFilters(I).ValueEditor Is EasyRadioButton
                            ' Radio buttons follow the same three-way rule, using Value as the
                            ' key.
                            If LCase(.FastFilters(I).FilterField) = LCase(.FastFilters(I).SrcField) Then
                                InputValue = CStr(.FastFilters(I).ValueEditor.Value)
                            ElseIf .FastFilters(I).SourceString = "" Then
                                InputValue = .FastFilters(I).ValueEditor.Text
                            Else
                                ValueType = EasyFC.GetMark(.FastFilters(I).DataType)
                                SqlD = "Select " & .FastFilters(I).FilterField & " from (" & .FastFilters(I).SourceString & ") a Where " & .FastFilters(I).SrcField & "=" & ValueType & EasyFC.SQLEncode(CStr(.FastFilters(I).ValueEditor.Value)) & ValueType
                                InputValue = CnnAccount.GetSingleValue(SqlD)
                            End If
                            ReturnValue = CStr(.FastFilters(I).ValueEditor.Value)
                            DescriptValue = CStr(.FastFilters(I).ValueEditor.Text)
                        Case TypeOf .FastFilters(I).ValueEditor Is System.Windows.Forms.NumericUpDown
                            ' The numeric value is implicitly converted to a string and used for
                            ' all three columns.
                            InputValue = .FastFilters(I).ValueEditor.Value
                            ReturnValue = InputValue
                            DescriptValue = InputValue
                        Case TypeOf .FastFilters(I).ValueEditor Is MultiSelector
                            InputValue = .FastFilters(I).ValueEditor.Text
                            ReturnValue = .FastFilters(I).ValueEditor.Value
                            DescriptValue = .FastFilters(I).ValueEditor.Descript
                    End Select
                    ' A combo box operator saves its SelectedValue (the key), while any other
                    ' editor saves its visible Text.
                    If TypeOf .FastFilters(I).OperatorEditor Is System.Windows.Forms.ComboBox Then
                        OperaterType = .FastFilters(I).OperatorEditor.SelectedValue
                    Else
                        OperaterType = .FastFilters(I).OperatorEditor.Text
                    End If
                    ' Same row shape as the grid branch, with the filter's ParaName as the field
                    ' alias.
                    SqlD = "Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)" & _
                           "values('" & EasyFC.SQLEncode(FilterID) & "','" & EasyFC.SQLEncode(ProjName) & "',-1," & I & ",'" & _
                                   EasyFC.SQLEncode(.FastFilters(I).ParaName) & "','" & EasyFC.SQLEncode(OperaterType) & "','" & _
                                   EasyFC.SQLEncode(InputValue) & _
                                   "','" & EasyFC.SQLEncode(ReturnValue) & "','" & EasyFC.SQLEncode(DescriptValue) & "')"
                    Cnn.Execute(SqlD)
                Next
            End With
        End If
    End Sub

End Class
