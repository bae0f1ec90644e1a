' Reacts to edits in the filter-condition grid of the filter form. Choosing a field reloads that
' row's attributes, picks the operator list by data type, clears the old value and keeps one blank
' row at the bottom for the next condition. Choosing "000-无" on any row but the last deletes that
' row. Switching the operator into or out of the 包括/不包括 pair clears the value. Editing the value
' stores a return value and a display text, then raises a filter-changed event through
' ModMain.IEventHandler, and also a parameter-changed event on grids with a ParaName column.
Imports Easy.Win.Base
Imports Easy.Win.FC
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyUser
Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each Case looks up its column index by name on every call, so the first case whose index
    ''' equals e.Col wins.
    ''' </summary>
    Private Sub GridWhere_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs) Handles GridWhere.ItemChanged
        Dim i As Integer = e.Col
        Select Case i
            Case sender.Cols.IndexOf("Item") '第一列字符及Table Alias
                Dim ColIndex As Integer
                ' Any value except the literal "000-无" counts as a real field choice. Mid from
                ' position 5 drops a four-character prefix, so "012-Name" gives "Name".
                If Trim(e.NewValue) <> "000-无" Then
                    ' ReadFieldInfo must run first, because the DataType and ColumnInfo cells read
                    ' below come from it.
                    ReadFieldInfo(sender, e.Row, Mid(e.NewValue, 5)) '读取此栏目的属性值
                    ' The trimmed DataType is compared with 1 to 5. Any other value falls to Case
                    ' Else and gets the full operator list.
                    Select Case Trim(sender.Item(e.Row, "DataType"))
                        Case 1 '文本
                            ' An empty ColumnInfo allows the full comparison list. A non-empty one
                            ' limits the row to the shorter list from GetOperator2.
                            If sender.Item(e.Row, "ColumnInfo") = "" Then
                                sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator1(GridWhere) '"等于,不等于,为空,不为空,大于,小于,大于等于,小于等于"
                            Else
                                sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator2(GridWhere) '"等于,不等于,为空,不为空"
                            End If
                            ' The new style may not offer the operator the row already shows. If
                            ' it does not, the row resets to 等于, so it never keeps an operator
                            ' that cannot be picked.
                            Dim aItemMap As NoSortedList = sender.Cell(e.Row, "Operater").Style.DataMap
                            If Not aItemMap.ContainsValue(sender.ItemDisplay(e.Row, "Operater")) Then
                                sender.Item(e.Row, "Operater") = "等于"
                            End If

                        Case 2 '数字
                            If sender.Item(e.Row, "ColumnInfo") = "" Then
                                sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator3(GridWhere)
                            Else
                                sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator2(GridWhere)
                            End If
                            Dim aItemMap As NoSortedList = sender.Cell(e.Row, "Operater").Style.DataMap
                            If Not aItemMap.ContainsValue(sender.ItemDisplay(e.Row, "Operater")) Then
                                sender.Item(e.Row, "Operater") = "等于"
                            End If

                        Case 3 '日期
                            sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator3(GridWhere) '"等于,不等于,为空,不为空,大于,小于,大于等于,小于等于")
                            Dim aItemMap As NoSortedList = sender.Cell(e.Row, "Operater").Style.DataMap
                            If Not aItemMap.ContainsValue(sender.ItemDisplay(e.Row, "Operater")) Then
                                sender.Item(e.Row, "Operater") = "等于"
                            End If

                        Case 4 '布尔
                            sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator4(GridWhere) '"等于,不等于"
                            Dim aItemMap As NoSortedList = sender.Cell(e.Row, "Operater").Style.DataMap
                            If Not aItemMap.ContainsValue(sender.ItemDisplay(e.Row, "Operater")) Then
                                sender.Item(e.Row, "Operater") = "等于"
                            End If

                        ' Type 5 is the one case whose default operator is 相似 rather than 等于.
                        Case 5 ' 相似
                            sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator5(GridWhere)
                            Dim aItemMap As NoSortedList = sender.Cell(e.Row, "Operater").Style.DataMap
                            If Not aItemMap.ContainsValue(sender.ItemDisplay(e.Row, "Operater")) Then
                                sender.Item(e.Row, "Operater") = "相似"
                            End If

                        Case Else
                            sender.Cell(e.Row, "Operater").Style = ModMain.GetOperator1(GridWhere) '"等于,不等于,为空,不为空,大于,小于,大于等于,小于等于"
                            Dim aItemMap As NoSortedList = sender.Cell(e.Row, "Operater").Style.DataMap
                            If Not aItemMap.ContainsValue(sender.ItemDisplay(e.Row, "Operater")) Then
                                sender.Item(e.Row, "Operater") = "等于"
                            End If
                    End Select
                    ' The old value may not suit the new field, so it is cleared.
                    sender.Item(e.Row, "InputValue") = "" '重置输入值
                    ' Boolean rows (type 4) get a checkbox, and all other rows get none. The
                    ' InputValue branch below tells the two apart by this check state.
                    If sender.Item(e.Row, "DataType") = 4 Then
                        sender.SetCellCheck(e.Row, "InputValue", C1.Win.C1FlexGrid.CheckEnum.Unchecked)
                    Else
                        sender.SetCellCheck(e.Row, "InputValue", C1.Win.C1FlexGrid.CheckEnum.None)
                    End If
                    ' When ReadProj is True, the join and row bookkeeping below is skipped.
                    If Not ReadProj Then
                        ' Row 0 has no row before it, so only later rows get a default 并且 join.
                        If e.Row > 0 Then
                            If sender.Item(e.Row, "Join") = "" Then
                                sender.Cell(e.Row, "Join").Style = GetJoin2()
                                sender.Item(e.Row, "Join") = "并且"
                            End If
                        End If
                        ' Choosing a field on the last row appends a blank row, so one empty row
                        ' always stays at the bottom. ColIndex holds what Rows.Insert returns and
                        ' is used as the new row's index. sender.Row is set back to the edited row
                        ' after the insert.
                        If e.Row = sender.Rows.Count - 1 Then
                            ColIndex = sender.Rows.Insert() '增加一行
                            SetGridFilterMark(TabControlWhere.SelectedIndex) '设置过滤器是否有效的标记
                            sender.Row = e.Row
                            sender.Cell(ColIndex, "Join").Style = GetJoin3()
                            sender.Item(ColIndex, "Join") = "并且"
                            sender.Cell(ColIndex, "Operater").Style = ModMain.GetOperator1(GridWhere)
                            sender.Item(ColIndex, "Operater") = "等于"
                        Else
                            SetGridFilterMark(TabControlWhere.SelectedIndex) '设置过滤器是否有效的标记
                        End If
                    End If
                ElseIf e.Row >= 0 AndAlso e.Row < sender.Rows.Count - 1 Then
                    ' Only rows before the last can be deleted, so the trailing blank row
                    ' survives. For example, with three rows, choosing "000-无" on row 2 deletes
                    ' nothing.
                    sender.Rows.Delete(e.Row) '删除此行
                    ' After row 0 is deleted, the old row 1 becomes the first row, and its join is
                    ' cleared because a first row has nothing to join to.
                    If e.Row = 0 Then
                        sender.Cell(0, "Join").Style = GetJoin1()
                        sender.Item(0, "Join") = ""
                    End If
                    SetGridFilterMark(TabControlWhere.SelectedIndex) '设置过滤器是否有效的标记
                End If
            Case sender.Cols.IndexOf("Operater") '第二列关系运算符结果(等于,不等于,为空,不为空,大于,小于,大于等于,小于等于,),
                ' Leaving the 包括/不包括 pair clears the value only when it contains a comma. Entering
                ' the pair always clears it.
                If e.OldValue = "包括" Or e.OldValue = "不包括" Then
                    If e.NewValue <> "包括" And e.NewValue <> "不包括" Then
                        If InStr(sender.Item(e.Row, "InputValue"), ",") > 0 Then
                            sender.Item(e.Row, "InputValue") = ""
                        End If
                    End If
                ElseIf e.OldValue <> "包括" And e.OldValue <> "不包括" Then
                    If e.NewValue = "包括" Or e.NewValue = "不包括" Then
                        sender.Item(e.Row, "InputValue") = ""
                    End If
                End If
            Case sender.Cols.IndexOf("InputValue") '第三列输入值
                Dim aStrValue As String
                ' No checkbox means a non-boolean row, so the column editor's type decides how the
                ' value is read.
                If sender.GetCellCheck(e.Row, e.Col) = C1.Win.C1FlexGrid.CheckEnum.None Then
                    Dim aCtr As Object = sender.Cols(e.Col).Editor
                    If aCtr Is Nothing Then
                        ' With no editor, the typed text serves as both the stored value and the
                        ' display.
                        sender.Item(e.Row, "ReturnValue") = e.NewValue
                        sender.Item(e.Row, "DescriptValue") = e.NewValue
                    ElseIf TypeOf (aCtr) Is Easy.Win.Input.EasyComboBox Then
                        sender.Item(e.Row, "ReturnValue") = aCtr.Value
                        ' The DescriptValue cell's Tag is split on "+". Each piece that names a
                        ' combo column is replaced by that column's field, and other pieces are
                        ' kept as literal text. For example, Tag "Code+ - +Name" with Code=01 and
                        ' Name=Cash gives "01 - Cash".
                        Dim aFields() As String = Split(sender.Cell(e.Row, "DescriptValue").Tag, "+")
                        aStrValue = ""
                        For j As Integer = 0 To aFields.Length - 1
                            If Trim(aFields(j)) <> "" AndAlso aCtr.Cols.IndexOf(aFields(j), False) >= 0 Then
                                aStrValue &= aCtr.Field(aFields(j))
                            Else
                                aStrValue &= aFields(j)
                            End If
                        Next
                        sender.Item(e.Row, "DescriptValue") = aStrValue
                    ElseIf TypeOf (aCtr) Is Easy.Win.Input.EasyDatePicker Then
                        ' For a date picker, the control's value is stored and the edited text is
                        ' shown.
                        sender.Item(e.Row, "ReturnValue") = aCtr.Value
                        sender.Item(e.Row, "DescriptValue") = e.NewValue
                    End If
                Else
                    ' A checkbox row stores 1 or 0 and shows a localized yes or no, with 是 or 否 as
                    ' the fallback text.
                    If sender.GetCellCheck(e.Row, e.Col) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                        sender.Item(e.Row, "ReturnValue") = 1
                        sender.Item(e.Row, "DescriptValue") = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.Yes", "是")
                    Else
                        sender.Item(e.Row, "ReturnValue") = 0
                        sender.Item(e.Row, "DescriptValue") = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.No", "否")
                    End If
                End If

                ' The filter-changed event is raised after every value edit, for every editor
                ' type.
                Dim aFilterValueChanged As EventHandler.FilterValueChangedEventArgs = New EventHandler.FilterValueChangedEventArgs()
                aFilterValueChanged._QueryID = QueryID
                aFilterValueChanged._QueryType = QueryType
                If sender.Cols.IndexOf("ParaName", False) = -1 Then
                    ' On grids without a ParaName column, the field name is TableAlias.FieldAlias,
                    ' for example "a.Amount". It is FieldAlias alone when the alias is empty.
                    aFilterValueChanged._FieldName = IIf(sender.Item(e.Row, "TableAlias") <> "", sender.Item(e.Row, "TableAlias") & ".", "") & sender.Item(e.Row, "FieldAlias")
                Else
                    ' On parameter grids, the parameter-changed event goes out first, using
                    ' AppendQueryID and AppendQueryType. The filter-changed event that follows is
                    ' keyed by ParaName.
                    Dim aParaValueChanged As EventHandler.ParameterValueChangedEventArgs = New EventHandler.ParameterValueChangedEventArgs()
                    aParaValueChanged._QueryID = AppendQueryID
                    aParaValueChanged._QueryType = AppendQueryType
                    aParaValueChanged._Parameters = Parameters
                    aParaValueChanged._ParameterName = sender.Item(e.Row, "ParaName")
                    aParaValueChanged._ParameterValue = sender.Item(e.Row, "ReturnValue")
                    ModMain.IEventHandler._ParameterValueChanged(Me, aParaValueChanged)
                    aParaValueChanged = Nothing
                    aFilterValueChanged._FieldName = sender.Item(e.Row, "ParaName")
                End If
                ' Both events carry ReturnValue rather than the display text.
                aFilterValueChanged._Value = sender.Item(e.Row, "ReturnValue")
                ModMain.IEventHandler._FilterValueChanged(Me, aFilterValueChanged)
                aFilterValueChanged = Nothing
        End Select
    End Sub
End Class
