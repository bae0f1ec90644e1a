Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyBase
Imports Easy.Win.FC
Imports Easy.Win.DB

Partial Friend Class FrmGetParameter
    Inherits System.Windows.Forms.Form
#Region "全局变量"
#End Region

    ''' <summary>
    ''' Rebuilds every where, having and description string from the current inputs and returns True
    ''' on success. A Boolean function left by Exit Function returns False, so a blank required grid
    ''' row or a failed ParasFilter1.GetValues gives False. Because every string is cleared first, a
    ''' failed call leaves them empty and not holding the previous result.
    ''' </summary>
    Private Function GetSqlWhere() As Boolean
        Dim iRow As Integer
        Dim strTag, strValue As String
        Dim SetParameterExcludeEventArgs As EventHandler.SetParameterExcludeEventArgs
        Dim iParameterIndex As Integer
        '清空原有条件内容
        WhereDepiction = ""
        WhereString = ""
        HavingString = ""
        WhereStringCustom = ""
        WhereDepictionCustom = ""
        WhereStringParameter = ""
        WhereDepictionParameter = ""
        HavingStringCustom = ""
        HavingStringParameter = ""

        ' The order-by strings are only cleared in this method and are not rebuilt below.
        OrderByString = ""
        OrderByDepiction = ""
        ' The two branches match SaveProject: the grid is read when it is visible, and the quick
        ' filter panel is read otherwise.
        If Grid.Visible = True Then
            '将输入行各单元格的数据赋到过滤条件函数及带@参数
            Grid.FinishEditing()
            Dim lRow As Integer
            For lRow = 0 To Me.Grid.Rows.Count - 1
                ' This required-value pass runs over all rows before any parameter is written, so
                ' a blank required row leaves Parameters unchanged. Only data types 0 to 3 are
                ' checked. For example, a row with MustInput 1, DataType 2 and InputValue "  "
                ' trims to "", shows the message, scrolls to the row and returns False.
                If Me.Grid.Item(lRow, "MustInput") = 1 Then
                    Select Case Me.Grid.Item(lRow, "DataType") '1字符串，2数字
                        Case 1, 2, 3, 0
                            If Trim(Me.Grid.Item(lRow, "InputValue")) = "" Then
                                MsgBox(Me.Grid.ItemDisplay(lRow, "Item") & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt13", "不可空！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Me.Grid.ScrollToRow(lRow)
                                Exit Function
                            End If
                            '其余类型字段暂不判断类型
                    End Select
                End If

            Next
            For iRow = 0 To Me.Grid.Rows.Count - 1
                ' The grid row index is also the parameter index, so the grid rows and Parameters
                ' must be in the same order, and Parameters needs at least as many items as the
                ' grid has rows.
                iParameterIndex = iRow
                Parameters.Item(iParameterIndex).Operator = CStr(Me.Grid.Item(iRow, "Operater"))
                Parameters.Item(iParameterIndex).InputValue = Me.Grid.Item(iRow, "InputValue")
                ' strTag is the quote placed around the SQL literal. With a list operator
                ' containing 包括, no quote is added and the value goes inside parentheses as
                ' entered. A non-list numeric value goes through Val, so "12abc" becomes 12 and an
                ' empty value becomes 0.
                Select Case Me.Grid.Item(iRow, "DataType") '1字符串，2数字
                    Case 1, 5 '字符串/null  
                        If InStr(Me.Grid.Item(iRow, "Operater"), "包括") = 0 Then
                            Parameters.Item(iParameterIndex).Value = Me.Grid.Item(iRow, "ReturnValue")
                            strTag = "'"
                        Else
                            Parameters.Item(iParameterIndex).Value = Me.Grid.Item(iRow, "ReturnValue")
                            strTag = ""
                        End If
                    Case 3  '日期
                        Parameters.Item(iParameterIndex).Value = Me.Grid.Item(iRow, "ReturnValue")
                        strTag = "'"
                    Case 2, 4  '数字
                        If InStr(Me.Grid.Item(iRow, "Operater"), "包括") = 0 Then
                            Parameters.Item(iParameterIndex).Value = Val(Me.Grid.Item(iRow, "ReturnValue"))
                        Else
                            Parameters.Item(iParameterIndex).Value = Me.Grid.Item(iRow, "ReturnValue")
                        End If
                        strTag = ""
                    Case Else '其它类型
                        If InStr(Me.Grid.Item(iRow, "Operater"), "包括") = 0 Then
                            Parameters.Item(iParameterIndex).Value = Me.Grid.Item(iRow, "ReturnValue")
                        Else
                            Parameters.Item(iParameterIndex).Value = Me.Grid.Item(iRow, "ReturnValue")
                        End If
                        strTag = ""
                End Select
                Parameters.Item(iParameterIndex).Descript = CStr(Me.Grid.Item(iRow, "DescriptValue"))

                'SetParameterExclude 过滤条件排除设置事件
                SetParameterExcludeEventArgs = New EventHandler.SetParameterExcludeEventArgs()
                ' The handler can mark this parameter as excluded. An excluded row adds no where,
                ' having or description text, but the Operator, InputValue, Value and Descript set
                ' above stay on the parameter.
                SetParameterExcludeEventArgs._QueryID = QueryID
                SetParameterExcludeEventArgs._QueryType = CType(QueryType, QueryTypeEnum)
                SetParameterExcludeEventArgs._Parameters = Me.Parameters
                SetParameterExcludeEventArgs._ParameterName = CStr(Me.Grid.Item(iRow, "ParaName"))
                SetParameterExcludeEventArgs._ParameterValue = Me.Parameters.Item(iParameterIndex).Value
                ModMain.IEventHandler._SetParameterExclude(SetParameterExcludeEventArgs)
                If SetParameterExcludeEventArgs.Exclude = True Then
                    SetParameterExcludeEventArgs = Nothing
                    GoTo NextParamter
                End If
                SetParameterExcludeEventArgs = Nothing


                '过滤输入值不为空字符串的记录
                If Trim(CStr(Me.Grid.Item(iRow, "InputValue"))) <> "" Then
                    ' Names that start with @ add no SQL text here. The description step further
                    ' down is outside this check, so such rows are still described when they are
                    ' visible.
                    If Strings.Left(Parameters.Item(iParameterIndex).Name, 1) <> "@" Then
                        '视图的每记录   And 语提后增空格
                        '跳过带@字符的变量
                        If strTag = "" Then
                            ' Quoted values go through SQLEncode. Unquoted numeric or list values
                            ' are inserted as they are.
                            strValue = CStr(Parameters.Item(iRow).Value)
                        Else
                            strValue = EasyFC.SQLEncode(CStr(Parameters.Item(iRow).Value))
                        End If

                        ' A ParaName that contains sum(, avg( or count( (in any case) is an
                        ' aggregate, so its condition goes to HAVING and not WHERE. For example,
                        ' "Sum(Amount)" with input 100 on a numeric row appends "Sum(Amount)" plus
                        ' the GetOperater text, then "100 And ".
                        Dim Sum As Boolean = InStr(LCase(Me.Grid.Item(iRow, "ParaName")), "sum(") > 0
                        Dim Arg As Boolean = Sum Or InStr(LCase(Me.Grid.Item(iRow, "ParaName")), "avg(") > 0

                        If Arg Or InStr(LCase(Me.Grid.Item(iRow, "ParaName")), "count(") > 0 Then
                            If InStr(Me.Grid.Item(iRow, "Operater"), "包括") = 0 Then
                                ' For a 相似 operator, the value is wrapped in % only when the user
                                ' typed no % of their own. For example, abc on a string row
                                ' becomes '%abc%', while ab% is kept as 'ab%'.
                                If InStr(Me.Grid.Item(iRow, "Operater"), "相似") > 0 AndAlso InStr(1, Me.Grid.Item(iRow, "InputValue"), "%") = 0 Then
                                    HavingStringParameter = HavingStringParameter & _
                                        Trim(Me.Grid.Item(iRow, "ParaName")) & _
                                        GetOperater(Me.Grid.Item(iRow, "Operater")) & _
                                        strTag & "%" & strValue & "%" & strTag & " And "
                                Else
                                    HavingStringParameter = HavingStringParameter & _
                                        Trim(Me.Grid.Item(iRow, "ParaName")) & _
                                        GetOperater(Me.Grid.Item(iRow, "Operater")) & _
                                        strTag & strValue & strTag & " And "
                                End If
                            Else
                                HavingStringParameter = HavingStringParameter & _
                                    Trim(Me.Grid.Item(iRow, "ParaName")) & _
                                    GetOperater(Me.Grid.Item(iRow, "Operater")) & _
                                    "(" & strTag & strValue & strTag & ") And "
                            End If
                        Else
                            If InStr(Me.Grid.Item(iRow, "Operater"), "包括") = 0 Then
                                If InStr(Me.Grid.Item(iRow, "Operater"), "相似") > 0 AndAlso InStr(1, Me.Grid.Item(iRow, "InputValue"), "%") = 0 Then
                                    WhereStringParameter = WhereStringParameter & _
                                        Trim(Me.Grid.Item(iRow, "ParaName")) & _
                                        GetOperater(Me.Grid.Item(iRow, "Operater")) & _
                                        strTag & "%" & strValue & "%" & strTag & " And "
                                Else
                                    WhereStringParameter = WhereStringParameter & _
                                        Trim(Me.Grid.Item(iRow, "ParaName")) & _
                                        GetOperater(Me.Grid.Item(iRow, "Operater")) & _
                                        strTag & strValue & strTag & " And "
                                End If
                            Else
                                WhereStringParameter = WhereStringParameter & _
                                    Trim(Me.Grid.Item(iRow, "ParaName")) & _
                                    GetOperater(Me.Grid.Item(iRow, "Operater")) & _
                                    "(" & strTag & strValue & strTag & ") And "
                            End If
                        End If
                    End If

                    ' Hidden rows can still filter, but they are left out of the description.
                    If Me.Grid.Rows(iRow).Visible Then
                        '过滤条件描述
                        If Trim(CStr(Me.Grid.Item(iRow, "InputValue"))) <> "" Then
                            WhereDepictionParameter = WhereDepictionParameter & _
                                Trim(Me.Grid.ItemDisplay(iRow, "Item")) & " " & Me.Grid.Item(iRow, "Operater") & " " & _
                                 IIf(InStr(CStr(Me.Grid.Item(iRow, "Operater")), "包括") = 0, "", "(") & _
                                 Trim(CStr(Me.Grid.Item(iRow, "DescriptValue"))) & _
                                 IIf(InStr(CStr(Me.Grid.Item(iRow, "Operater")), "包括") = 0, "", ")") & _
                                 " 并且 "
                        End If
                    End If
                End If

NextParamter:
            Next
            ' Each condition ends with " And ", which is five characters. For example, "A=1 And "
            ' becomes "A=1". The length check keeps an empty string from being cut.
            If Len(WhereStringParameter) >= 5 Then
                '去掉结尾的"and "空等5个字符，减5变c4
                WhereStringParameter = Strings.Left(WhereStringParameter, Len(WhereStringParameter) - 5)
            End If
            If Len(HavingStringParameter) >= 5 Then
                '去掉结尾的"and "空等5个字符，减5变c4
                HavingStringParameter = Strings.Left(HavingStringParameter, Len(HavingStringParameter) - 5)
            End If
            ' Each description part ends with " 并且 ", which is four characters: a space, two
            ' characters, then a space.
            If Len(WhereDepictionParameter) >= 4 Then
                '去掉结尾4个字符并且空
                WhereDepictionParameter = Strings.Left(WhereDepictionParameter, Len(WhereDepictionParameter) - 4)
            End If

            ' When a description format is set, the expanded format replaces the joined
            ' description. Visible, non-blank rows whose names the expansion did not report in
            ' ParaNameExplainSuccess are then appended, each with a leading " 并且 ". ReportDesc
            ' starts as Nothing, which joins as an empty string.
            If FilterParaDescFormat <> "" Then '用表达式定义报表描述
                Dim ParaNameExplainSuccess As Collection
                ParaNameExplainSuccess = New Collection
                WhereDepictionParameter = ExplainParameterInDescString(FilterParaDescFormat, Me.Parameters, False, QueryID, CType(QueryType, ParameterTypeEnum), ParaNameExplainSuccess)
                Dim ReportDesc As String
                For iRow = 0 To Me.Grid.Rows.Count - 1
                    Dim v As String
                    If Me.Grid.Rows(iRow).Visible AndAlso Trim(CStr(Me.Grid.Item(iRow, "InputValue"))) <> "" Then
                        v = CStr(Me.Grid.Item(iRow, "ParaName"))
                        If Not ParaNameExplainSuccess.Contains(v) Then
                            ReportDesc = ReportDesc & " 并且 " & _
                                        Trim(Me.Grid.ItemDisplay(iRow, "Item")) & " " & Me.Grid.Item(iRow, "Operater") & " " & _
                                         IIf(InStr(CStr(Me.Grid.Item(iRow, "Operater")), "包括") = 0, "", "(") & _
                                         Trim(CStr(Me.Grid.Item(iRow, "DescriptValue"))) & _
                                         IIf(InStr(CStr(Me.Grid.Item(iRow, "Operater")), "包括") = 0, "", ")")
                        End If
                    End If
                Next
                WhereDepictionParameter = WhereDepictionParameter & ReportDesc
                ParaNameExplainSuccess = Nothing
            End If

            ' In grid mode the combined strings equal the parameter-only ones. The custom strings
            ' keep the empty values from the reset.
            WhereString = WhereStringParameter
            WhereDepiction = WhereDepictionParameter
            HavingString = HavingStringParameter

            '将当前条件保存到Parameters("@CustomFilter")
            If Parameters.IndexOf("@CustomFilter") <> -1 Then
                Parameters.Item("@CustomFilter").Descript = WhereDepictionParameter
                Parameters.Item("@CustomFilter").Value = WhereStringParameter
            End If

            '将带变量过滤条件、过滤条件描述、Parameters、OrderBy条件、OrderBy描述传给主模块
            ModMain.Parameters = Parameters
        Else
            ' In panel mode, GetValues decides success. This method leaves the where and
            ' description strings as they were cleared above.
            If Not ParasFilter1.GetValues() Then
                Exit Function
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' GetSqlWhere runs first, so invalid input keeps the dialog open and saves nothing. On
    ''' success, the current inputs are saved as the 默认方案 project in the local SQLite configuration,
    ''' and then the dialog closes with OK.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim dbCon As EasyDBConnection
        '无法得到用户要求的数据信息
        If Me.GetSqlWhere() = False Then Exit Sub
        ' The project is saved only when the local configuration connection opens. The connection
        ' is disposed in either case.
        dbCon = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(dbCon) = True Then
            Me.SaveProject(dbCon, "默认方案")
        End If
        dbCon.Dispose()
        dbCon = Nothing
        ' Only a selected node that has a parent, meaning not a root node, sets FilterProjName.
        ' Otherwise FilterProjName keeps its current value.
        If Me.TreeView1.SelectedNode.Parent Is Nothing = False Then
            FilterProjName = Me.TreeView1.SelectedNode.Text
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
