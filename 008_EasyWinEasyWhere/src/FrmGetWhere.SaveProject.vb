' Persists the filter dialog's current conditions and sort order as a named project, as rows of
' t_filterprojDetail and t_filterprojSortFields on the given connection. SaveProject first deletes
' any rows stored under the same filter key and project name, so saving again replaces the project
' instead of adding to it. It then walks every tab of TabControlWhere. A tab holds either a single
' condition grid or a two-panel layout whose first panel is a parameter grid or a ParasFilter of
' fast filters and whose second panel is a condition grid. Sort rows come last, from
' gridOrderByFields.
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.Input
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyBase
Imports C1.Win.C1Command

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form
#Region "公有变量"
    '传入的表达式类型
    '传入的表达式所属的Query ID
    '过滤表达式类型
#End Region

#Region "定义组件"
#End Region

#Region "保存项目"
    '将构造语句存入指定数据库
    Private Sub SaveProject(ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        Dim i As Integer, SQL As String
        Dim Value As String, Descript As String, Operater As String                             '当前值,显示值,操作符
        Dim ProjectName As String                                                               '统一项目名称
        Dim CurrentValue As String

        ' Builds the filter key shared by every inserted row from the form's query type, query ID
        ' and optional attached filter ID; for example "R", "12" and "" give "w-R-12", while
        ' attached ID "5" gives "w-R-12-5".
        ProjectName = SQLEncode("w-" & QueryType & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, ""))
        ' ProjName is encoded once here and then concatenated unchanged into each delete and
        ' insert statement.
        ProjName = SQLEncode(ProjName)

        '0、先将原来该过滤ID和该项目名的记录删除
        '0.1、删除过滤器项目明细信息
        Cnn.Execute("Delete from t_filterprojDetail Where FFilterID='" & ProjectName & "' And FProjName='" & ProjName & "'")
        '0.2、删除排序字段项目明细信息
        Cnn.Execute("Delete from t_filterprojSortFields Where FFilterID='" & ProjectName & "' And FProjName='" & ProjName & "'")

        '1、插入过滤字段项目信息
        For i = 0 To Me.TabControlWhere.TabPages.Count - 1
            ' A tab whose Tag is itself an EasyGrid is a plain condition grid; any other tab is
            ' treated as a two-panel container reached through late-bound Panel1 and Panel2
            ' properties.
            If TypeOf Me.TabControlWhere.TabPages(i).Tag Is EasyGrid Then
                Dim SingleGrid As EasyGrid = CType(Me.TabControlWhere.TabPages(i).Tag, EasyGrid)
                Dim Index As Integer
                With SingleGrid
                    For Index = 0 To .Rows.Count - 1
                        ' A row is saved when it names a real field (not empty and not the "000-无"
                        ' placeholder), or when its Join text, after GetJoin, contains an opening
                        ' or closing parenthesis, so rows that only carry brackets keep the
                        ' grouping.
                        If (.Item(Index, "Item") <> "" And .Item(Index, "Item") <> "000-无") Or _
                            (InStr(GetJoin(.Item(Index, "Join")), "(") Or InStr(GetJoin(.Item(Index, "Join")), ")")) Then
                            ' FGridID comes from the grid's Tag (Val gives 0 for non-numeric
                            ' text), and FIndex is the row position. Mid(Item, 5) drops the
                            ' four-character prefix, so "003-Amount" is stored as "Amount".
                            SQL = "Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)" & _
                                    "values('" & ProjectName & "','" & ProjName & "'," & Val(SingleGrid.Tag) & "," & Index & _
                                    ",'" & SQLEncode(.Item(Index, "Join")) & "','" & SQLEncode(Mid(.Item(Index, "Item"), 5)) & "','" & SQLEncode(.Item(Index, "Operater")) & _
                                    "','" & SQLEncode(.Item(Index, "InputValue")) & "','" & SQLEncode(.Item(Index, "ReturnValue")) & "','" & SQLEncode(.Item(Index, "DescriptValue")) & "')"
                            Cnn.Execute(SQL)
                        End If
                    Next
                End With
                SingleGrid = Nothing
            Else
                ' A Panel1 grid holds parameter rows; every row is saved without the field filter
                ' used for condition grids.
                If TypeOf Me.TabControlWhere.TabPages(i).Tag.Panel1.Tag Is EasyGrid Then
                    Dim SingleGrid As EasyGrid = CType(Me.TabControlWhere.TabPages(i).Tag.Panel1.Tag, EasyGrid)
                    Dim Index As Integer
                    With SingleGrid
                        For Index = 0 To .Rows.Count - 1
                            ' Parameter rows are stored with FGridID -1 and no FJoin column, and
                            ' the ParaName column is used as the field alias.
                            SQL = "Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)" & _
                                  "values('" & ProjectName & "','" & ProjName & "',-1," & Index & _
                                  ",'" & SQLEncode(.Item(Index, "ParaName")) & "','" & SQLEncode(.Item(Index, "Operater")) & _
                                  "','" & SQLEncode(.Item(Index, "InputValue")) & "','" & SQLEncode(.Item(Index, "ReturnValue")) & "','" & SQLEncode(.Item(Index, "DescriptValue")) & "')"
                            Cnn.Execute(SQL)
                        Next
                    End With
                    SingleGrid = Nothing
                Else
                    ' If Panel1 does not hold a grid, its Tag is taken to be a ParasFilter, and
                    ' each fast filter's editor is read into three values: Value goes to
                    ' FInputValue, CurrentValue to FReturnValue and Descript to FDescriptValue.
                    Dim SinglePara As ParasFilter = Me.TabControlWhere.TabPages(i).Tag.Panel1.Tag
                    Dim Index As Integer
                    With SinglePara
                        For Index = 0 To .FastFilters.Length - 1
                            Select Case True
                                ' For text, date and EasyComboBox editors, FinishEditing is called
                                ' before any value is read, so pending input is included.
                                Case TypeOf .FastFilters(Index).ValueEditor Is EasyTextBox
                                    .FastFilters(Index).ValueEditor.FinishEditing()
                                    Value = .FastFilters(Index).ValueEditor.Value
                                    CurrentValue = Value
                                    Descript = Value
                                ' For dates the formatted Text is stored as the input and
                                ' description, while the editor's Value is stored as the return
                                ' value.
                                Case TypeOf .FastFilters(Index).ValueEditor Is EasyDatePicker
                                    .FastFilters(Index).ValueEditor.FinishEditing()
                                    Value = .FastFilters(Index).ValueEditor.Text
                                    CurrentValue = .FastFilters(Index).ValueEditor.Value
                                    Descript = Value
                                ' When Validation is on, the input value is the record field named
                                ' by TextField rather than the raw Value. The description Text is
                                ' read only after Refresh.
                                Case TypeOf .FastFilters(Index).ValueEditor Is EasyComboBox
                                    .FastFilters(Index).ValueEditor.FinishEditing()
                                    If .FastFilters(Index).ValueEditor.Validation Then
                                        Value = .FastFilters(Index).ValueEditor.Field(.FastFilters(Index).ValueEditor.TextField)
                                    Else
                                        Value = .FastFilters(Index).ValueEditor.Value
                                    End If
                                    CurrentValue = .FastFilters(Index).ValueEditor.Value
                                    .FastFilters(Index).ValueEditor.Refresh()
                                    Descript = .FastFilters(Index).ValueEditor.Text
                                Case TypeOf .FastFilters(Index).ValueEditor Is EasyCheckBox
                                    '是否判定
                                    Value = .FastFilters(Index).ValueEditor.Value
                                    CurrentValue = Value
                                    ' A checkbox value of 1 is described with the localized "Yes"
                                    ' text; any other value gets "No", with Chinese fallbacks.
                                    If CurrentValue = 1 Then
                                        Descript = EasyUser.GetLanguageText("Report.CustomFilter.Yes", "是")
                                    Else
                                        Descript = EasyUser.GetLanguageText("Report.CustomFilter.No", "否")
                                    End If
                                Case TypeOf .FastFilters(Index).ValueEditor Is Easy.Win.Input.ComboBox
                                    Select Case .FastFilters(Index).DataType
                                        ' For data types 2 and 4 the selected value is converted
                                        ' with Val, so non-numeric text becomes 0; other types
                                        ' keep the raw selected value.
                                        Case 2, 4
                                            CurrentValue = Val(.FastFilters(Index).ValueEditor.SelectedValue)
                                        Case Else
                                            CurrentValue = .FastFilters(Index).ValueEditor.SelectedValue
                                    End Select
                                    ' When the filter field and the source field match, ignoring
                                    ' case, the selected value itself is the input. Otherwise the
                                    ' input is either the selected text or a lookup.
                                    If LCase(.FastFilters(Index).FilterField) = LCase(.FastFilters(Index).SrcField) Then
                                        Value = .FastFilters(Index).ValueEditor.SelectedValue
                                    Else
                                        If .FastFilters(Index).SourceString = "" Then
                                            Value = .FastFilters(Index).ValueEditor.SelectedText
                                        Else
                                            Dim strMark As String
                                            ' The lookup selects FilterField from the SourceString
                                            ' subquery where SrcField equals CurrentValue. GetMark
                                            ' supplies the quote mark for the data type, and the
                                            ' query runs on CnnAccount rather than Cnn.
                                            strMark = EasyFC.GetMark(.FastFilters(Index).DataType)
                                            Value = CnnAccount.GetSingleValue("Select " & .FastFilters(Index).FilterField & " from (" & _
                                                                              .FastFilters(Index).SourceString & ") a Where " & _
                                                                              .FastFilters(Index).SrcField & "=" & strMark & _
                                                                              EasyFC.SQLEncode(CurrentValue) & strMark)
                                        End If
                                    End If
                                    Descript = .FastFilters(Index).ValueEditor.SelectedText
                                ' Radio buttons follow the same three-way rule as the combo box,
                                ' but they match on the editor's Value without numeric conversion.
                                Case TypeOf .FastFilters(Index).ValueEditor Is EasyRadioButton
                                    If LCase(.FastFilters(Index).FilterField) = LCase(.FastFilters(Index).SrcField) Then
                                        Value = .FastFilters(Index).ValueEditor.Value
                                    Else
                                        If .FastFilters(Index).SourceString = "" Then
                                            Value = .FastFilters(Index).ValueEditor.Text
                                        Else
                                            Dim strMark As String
                                            strMark = EasyFC.GetMark(.FastFilters(Index).DataType)
                                            Value = CnnAccount.GetSingleValue("Select " & .FastFilters(Index).FilterField & " from (" & _
                                                                              .FastFilters(Index).SourceString & ") a Where " & _
                                                                              .FastFilters(Index).SrcField & "=" & strMark & _
                                                                              EasyFC.SQLEncode(.FastFilters(Index).ValueEditor.Value) & strMark)
                                        End If
                                    End If
                                    CurrentValue = .FastFilters(Index).ValueEditor.Value
                                    Descript = .FastFilters(Index).ValueEditor.Text
                                Case TypeOf .FastFilters(Index).ValueEditor Is System.Windows.Forms.NumericUpDown
                                    Value = .FastFilters(Index).ValueEditor.Value
                                    CurrentValue = Value
                                    Descript = Value
                                ' For MultiSelector, Text, Value and Descript map directly to
                                ' input, return and description.
                                Case TypeOf .FastFilters(Index).ValueEditor Is MultiSelector
                                    Value = .FastFilters(Index).ValueEditor.Text
                                    CurrentValue = .FastFilters(Index).ValueEditor.Value
                                    Descript = .FastFilters(Index).ValueEditor.Descript
                            End Select
                            ' The operator is taken from SelectedValue when the operator editor is
                            ' a Windows Forms ComboBox, and from its Text for any other editor.
                            If TypeOf .FastFilters(Index).OperatorEditor Is System.Windows.Forms.ComboBox Then
                                Operater = .FastFilters(Index).OperatorEditor.SelectedValue
                            Else
                                Operater = .FastFilters(Index).OperatorEditor.Text
                            End If
                            ' Fast filters are stored like parameter rows: FGridID -1, FIndex as
                            ' the filter's position and ParaName as the alias.
                            SQL = "Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)" & _
                                    "values('" & ProjectName & "','" & ProjName & "',-1," & Index & _
                                    ",'" & EasyFC.SQLEncode(.FastFilters(Index).ParaName) & "','" & SQLEncode(Operater) & _
                                    "','" & SQLEncode(Value) & "','" & SQLEncode(CurrentValue) & "','" & SQLEncode(Descript) & "')"
                            Cnn.Execute(SQL)
                        Next
                    End With
                    SinglePara = Nothing
                End If
                ' Every two-panel tab also has its Panel2 grid saved, whatever Panel1 held. It is
                ' cast without a type check, so a Tag that is not an EasyGrid makes the cast fail.
                Dim Panel2Grid As EasyGrid = CType(Me.TabControlWhere.TabPages(i).Tag.Panel2.Tag, EasyGrid)
                Dim Panel2Index As Integer
                With Panel2Grid
                    For Panel2Index = 0 To .Rows.Count - 1
                        ' Uses the same keep rule as for plain condition grids: a real field, or a
                        ' bracket in the Join.
                        If (.Item(Panel2Index, "Item") <> "" And .Item(Panel2Index, "Item") <> "000-无") Or _
                            (InStr(GetJoin(.Item(Panel2Index, "Join")), "(") Or InStr(GetJoin(.Item(Panel2Index, "Join")), ")")) Then
                            SQL = "Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)" & _
                                    "values('" & ProjectName & "','" & ProjName & "'," & Val(Panel2Grid.Tag) & "," & Panel2Index & _
                                    ",'" & SQLEncode(.Item(Panel2Index, "Join")) & "','" & SQLEncode(Mid(.Item(Panel2Index, "Item"), 5)) & "','" & SQLEncode(.Item(Panel2Index, "Operater")) & _
                                    "','" & SQLEncode(.Item(Panel2Index, "InputValue")) & "','" & SQLEncode(.Item(Panel2Index, "ReturnValue")) & "','" & SQLEncode(.Item(Panel2Index, "DescriptValue")) & "')"
                            Cnn.Execute(SQL)
                        End If
                    Next
                End With
                Panel2Grid = Nothing
            End If
        Next

        '2、插入排序项目信息
        With gridOrderByFields
            ' Every sort row is saved, with FIndex recording its position in gridOrderByFields so
            ' the order of sort keys is kept.
            For i = 0 To .Rows.Count - 1
                ' FTableAlias, FFieldAlias and FSortType are copied from the grid cells, each
                ' passed through SQLEncode before being placed in quotes.
                SQL = "Insert Into t_filterprojSortFields(FFilterID,FProjName,FIndex,FTableAlias,FFieldAlias,FSortType)" & _
                        "values('" & ProjectName & "','" & ProjName & "'," & i & _
                        ",'" & SQLEncode(.Item(i, "FTableAlias")) & "','" & SQLEncode(.Item(i, "FFieldAlias")) & _
                        "','" & SQLEncode(.Item(i, "FSortType")) & "')"
                Cnn.Execute(SQL)
            Next
        End With
    End Sub
#End Region

End Class
