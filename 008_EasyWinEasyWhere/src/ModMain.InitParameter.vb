' Builds a report's parameter collection from the parameter rows stored for one query, resolves
' each parameter's default into a stored value, an input value and a display description, and
' returns a readable filter description. Defaults come from a fixed value, from a "LIST:" string
' of code;text pairs, or from a lookup SQL whose row maps between the source, filter and display
' columns. Visible parameters with a default are first offered to the exclusion event; those not
' excluded are appended to the caller's ByRef WHERE or HAVING text. Finally a stored description
' format, when present, rebuilds the description, and the WHERE text is copied into
' "@CustomFilter" if that parameter exists.
Option Strict Off
Option Explicit On
Imports Easy.Win.FC

Partial Module ModMain

#Region "缺省和可供选择的值初始化操作"
    ''' <summary>
    ''' 初始化参数，规定SQL语句获得默认值的定义串，格式为
    '''     表达式;默认值代码1;默认值代码2;...|表达式;默认值代码1;默认值代码2|...，
    '''     表达式定义格式为select 列名1 as 含义或描述1 from 表名 [where ...] [order by ...]
    '''     如果默认值代码为列名，则以此列内容作为参数的默认值，多列内容将以指定的连接串来联结
    ''' </summary>
    Public Function SetInitParameter(ByVal QueryID As String, ByVal QueryType As ParameterTypeEnum, _
        ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, _
        Optional ByRef CustomFilterSQLWhere As String = Nothing, Optional ByRef CustomFilterSQLHaving As String = Nothing) As String
        '返回参数描述
        Dim ReturnDesc As String
        '其他参数作为条件描述
        Dim OtherDesc As String
        Dim rowPara As DataRow
        Dim dtbPara As DataTable
        Dim par As Parameter
        Dim i As Integer
        Dim str1 As String, str2 As String, strsql As String
        Dim FQuerySaveInfo_Drow As DataRow
        Dim ListCount As Integer
        Dim Drow As DataRow
        Dim SingleValue As Object
        Dim Drow1 As DataRow
        Dim j As Integer
        Dim Drow2 As DataRow
        Dim SingleValue1 As Object
        Dim e As EventHandler.SetParameterExcludeEventArgs
        Dim strLike As String, strQuote As String

        Try
            ' Rows come back ordered by FIndex, so parameters are added to the collection in that
            ' order; single quotes in the query ID are doubled before being embedded.
            dtbPara = CnnMain.GetDataTable("Select * from t_r_sql_para_field Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & QueryType & " Order by FIndex")

            For Each rowPara In dtbPara.Rows
                par = New Parameter

                par.Name = CType(rowPara("FParaName"), String)
                par.DataType = CType(rowPara("FDataType"), FieldType)
                par.Operator = rowPara("FOperator")
                par.Caption = rowPara("FCaption")
                par.Visible = rowPara("FVisible")
                par.MustInput = rowPara("FMustInput")

                ' A parameter with a blank default gets an empty value and skips all lookup,
                ' description and SQL building below.
                If Trim(rowPara("FDefaultValue")) = "" Then
                    par.Value = ""
                Else
                    If Trim(rowPara("FSourceString")) = "" Then
                        par.InputValue = GetDefaultValue(CnnMain, CStr(rowPara("FDefaultValue")), CType(rowPara("FDataType"), FieldType))
                        par.Value = par.InputValue

                        '默认描述直接采用缺省值
                        par.Descript = par.InputValue
                    ElseIf UCase(Left(Trim(rowPara("FSourceString")), 5)) = "LIST:" Then
                        ' Only when the first LIST entry splits into exactly two parts on ";" is
                        ' the list treated as code;text pairs whose text replaces the input value.
                        If GetSubStringN(GetSubString(Mid(Trim(rowPara("FSourceString")), 6), "|", 1), ";") = 2 Then
                            par.InputValue = GetDefaultValue(CnnMain, CStr(rowPara("FDefaultValue")), CType(rowPara("FDataType"), FieldType))
                            par.Value = par.InputValue

                            '默认描述直接采用缺省值
                            par.Descript = par.InputValue

                            ' Example: "LIST:1;Yes|0;No" leaves "1;Yes|0;No"; if the default
                            ' resolves to "0", the pair "0;No" matches, InputValue and Descript
                            ' become "No", and Value stays "0".
                            str1 = Mid(Trim(rowPara("FSourceString")), 6)
                            For i = 1 To GetSubStringN(str1, "|")
                                str2 = GetSubString(str1, "|", i)

                                If GetSubString(str2, ";", 1) = par.InputValue Then
                                    par.InputValue = GetSubString(str2, ";", 2)

                                    '默认描述直接采用缺省值
                                    par.Descript = GetSubString(str2, ";", 2)

                                    Exit For
                                End If
                            Next
                        Else
                            par.InputValue = GetDefaultValue(CnnMain, CStr(rowPara("FDefaultValue")), CType(rowPara("FDataType"), FieldType))
                            par.Value = par.InputValue

                            '默认描述直接采用缺省值
                            par.Descript = par.InputValue
                        End If
                    Else
                        ' The ORDER BY tail is cut off because the text is about to be nested as
                        ' the derived table "a" in a new select.
                        If InStrRev(UCase(rowPara("FSourceString")), " ORDER ") Then
                            strsql = Left(rowPara("FSourceString"), InStrRev(UCase(rowPara("FSourceString")), " ORDER "))
                        Else
                            strsql = rowPara("FSourceString")
                        End If

                        ' A default starting with "@" resolves to the source-column value, and the
                        ' lookup runs in that direction: FSrcField is matched and FFilterField
                        ' supplies the input value.
                        If Left(rowPara("FDefaultValue"), 1) = "@" Then
                            '为初始化合理日期
                            par.Value = GetDefaultValue(CnnMain, CStr(rowPara("FDefaultValue")), CType(rowPara("FDataType"), FieldType))

                            ' Operators containing 包括 hold comma-separated lists, so each item is
                            ' looked up on its own.
                            If InStr(rowPara("FOperator"), "包括") = 0 Then
                                '单值条件
                                strsql = "select a.* from (" & strsql & ") a" & " Where " & rowPara("FSrcField") & "='" & Replace(CStr(par.Value), "'", "''") & "'"
                                FQuerySaveInfo_Drow = CnnMain.GetSingleRow(strsql)
                                If Not FQuerySaveInfo_Drow Is Nothing Then
                                    par.InputValue = FQuerySaveInfo_Drow.Item(rowPara("FFilterField"))

                                    '参数描述
                                    par.Descript = FQuerySaveInfo_Drow.Item(rowPara("FDisplayField"))
                                End If
                            Else
                                '区间条件
                                For ListCount = 1 To GetSubStringN(par.Value, ",")
                                    SingleValue = "select a.* from (" & strsql & ") a" & " Where " & rowPara("FSrcField") & "='" & Replace(GetSubString(par.Value, ",", ListCount), "'", "''") & "'"
                                    Drow = CnnMain.GetSingleRow(SingleValue)
                                    If Not Drow Is Nothing Then
                                        ' Items with no matching row are dropped, so the input
                                        ' value and description can hold fewer items than Value.
                                        par.InputValue = par.InputValue & IIf(par.InputValue <> "", ",", "") & Drow.Item(rowPara("FFilterField"))

                                        par.Descript = par.Descript & IIf(par.Descript <> "", ",", "") & Drow.Item(rowPara("FDisplayField"))
                                    End If
                                Next
                            End If
                        Else
                            ' Any other default resolves to the input value, and the lookup runs
                            ' the other way: FFilterField is matched and FSrcField supplies Value.
                            par.InputValue = GetDefaultValue(CnnMain, CStr(rowPara("FDefaultValue")), CType(rowPara("FDataType"), FieldType))

                            If InStr(rowPara("FOperator"), "包括") = 0 Then
                                '单选初始化
                                strsql = "select a.* from (" & strsql & ") a" & " Where " & rowPara("FFilterField") & "='" & Replace(CStr(par.InputValue), "'", "''") & "'"
                                Drow1 = CnnMain.GetSingleRow(strsql)
                                If Not Drow1 Is Nothing Then
                                    par.Value = Drow1.Item(rowPara("FSrcField"))

                                    '参数描述
                                    par.Descript = Drow1.Item(rowPara("FDisplayField"))
                                End If
                            Else
                                '多选初始化
                                For j = 1 To GetSubStringN(par.InputValue, ",")
                                    SingleValue1 = "select a.* from (" & strsql & ") a" & " Where " & rowPara("FFilterField") & "='" & Replace(GetSubString(par.InputValue, ",", j), "'", "''") & "'"
                                    Drow2 = CnnMain.GetSingleRow(SingleValue1)
                                    If Not Drow2 Is Nothing Then
                                        ' Each found source value is joined with commas; unmatched
                                        ' items add nothing.
                                        par.Value = par.Value & IIf(par.Value <> "", ",", "") & Drow2.Item(rowPara("FSrcField"))

                                        par.Descript = par.Descript & IIf(par.Descript <> "", ",", "") & Drow2.Item(rowPara("FDisplayField"))
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Only visible parameters whose input value is non-empty can be excluded,
                    ' described or turned into SQL.
                    If rowPara("FVisible") AndAlso CStr(par.InputValue) <> "" Then
                        e = New EventHandler.SetParameterExcludeEventArgs
                        e._QueryID = QueryID
                        e._QueryType = QueryType
                        e._Parameters = Parameters
                        e._ParameterName = par.Name
                        e._ParameterValue = par.Value
                        ' The handler receives the collection as built so far; the current
                        ' parameter is added only after this step.
                        IEventHandler._SetParameterExclude(e)
                        If Not e.Exclude Then
                            '构造条件描述
                            ReturnDesc = ReturnDesc & IIf(ReturnDesc <> "", " " & GetLanguageText("Report.CustomFilter.Join.And", "并且") & " ", "") & Trim(rowPara("FCaption")) & " " _
                                & GetLanguageOperator(rowPara("FOperator")) & " " & IIf(InStr(rowPara("FOperator"), "包括") = 0, "", "(") & par.Descript & IIf(InStr(rowPara("FOperator"), "包括") = 0, "", ")")

                            ' Names beginning with "@" are placeholders, not column expressions,
                            ' so they never enter the custom WHERE or HAVING text.
                            If Left(par.Name, 1) <> "@" Then
                                '构造复杂查询组合条件条件
                                strQuote = ""
                                If InStr(rowPara("FOperator"), "包括") = 0 Then
                                    ' Only single-value conditions on data types 1 and 3 are
                                    ' quoted; list values go inside parentheses as they are.
                                    strQuote = IIf(rowPara("FDataType") = 1 Or rowPara("FDataType") = 3, "'", "")
                                End If
                                strLike = ""
                                If InStr(par.Operator, "相似") > 0 Then
                                    ' Example: operator containing 相似 with value "ab" gives
                                    ' '%ab%'; a value that already has "%" is left for the user's
                                    ' own pattern.
                                    If InStr(par.Value, "%") = 0 Then strLike = "%"
                                End If
                                ' Conditions on sum(, avg( or count( expressions go to HAVING,
                                ' since aggregates cannot be filtered in WHERE.
                                If InStr(LCase(par.Name), "sum(") > 0 Or InStr(LCase(par.Name), "avg(") > 0 Or InStr(LCase(par.Name), "count(") > 0 Then
                                    ' Each condition is joined with " And " onto whatever the
                                    ' caller passed in, so the ByRef text accumulates rather than
                                    ' restarts.
                                    CustomFilterSQLHaving = CustomFilterSQLHaving & IIf(CustomFilterSQLHaving <> "", " And ", "") & Trim(par.Name) & GetOperater(rowPara("FOperator")) & IIf(InStr(rowPara("FOperator"), "包括") = 0, "", "(") & strQuote & strLike & IIf(strQuote = "'", Replace(par.Value & "", "'", "''"), par.Value) & strLike & strQuote & IIf(InStr(rowPara("FOperator"), "包括") = 0, "", ")")
                                Else
                                    CustomFilterSQLWhere = CustomFilterSQLWhere & IIf(CustomFilterSQLWhere <> "", " And ", "") & Trim(par.Name) & GetOperater(rowPara("FOperator")) & IIf(InStr(rowPara("FOperator"), "包括") = 0, "", "(") & strQuote & strLike & IIf(strQuote = "'", Replace(par.Value & "", "'", "''"), par.Value) & strLike & strQuote & IIf(InStr(rowPara("FOperator"), "包括") = 0, "", ")")
                                End If
                            End If
                        End If
                        e = Nothing
                    End If
                End If

                '真正的实际值
                Select Case rowPara("FDataType")
                    ' The conversion runs after the description and SQL were built, so they used
                    ' the value before conversion.
                    Case FieldType.Char
                        par.Value = CType(par.Value, String)
                    Case FieldType.Number
                        ' A list value on a number parameter stays as its comma-separated string.
                        If InStr(rowPara("FOperator"), "包括") = 0 Then
                            par.Value = Val(par.Value)
                        End If
                    Case FieldType.Logical
                        ' Any value other than 1, including blank, becomes 0; the description is
                        ' replaced by the localized yes/no text.
                        par.Value = IIf(Val(par.Value) = 1, 1, 0)

                        If par.Value = 1 Then
                            par.Descript = GetLanguageText("Report.CustomFilter.Yes", "是")
                        Else
                            par.Descript = GetLanguageText("Report.CustomFilter.No", "否")
                        End If
                End Select

                Parameters.Add(par)
            Next
            dtbPara.Dispose()
            dtbPara = Nothing

            ' When no format is passed, the stored format for this query is read instead.
            If FilterParaDescFormat = "" Then
                FilterParaDescFormat = CnnMain.GetSingleValue("Select FParaDescFormat from t_r_sql_para Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & QueryType)
            End If

            If FilterParaDescFormat <> "" Then
                Dim BuildFilterList As Collection
                BuildFilterList = New Collection
                ' A stored format replaces the description built in the loop; the helper records
                ' in BuildFilterList which parameter names it used.
                ReturnDesc = ExplainParameterInDescString(FilterParaDescFormat, Parameters, False, QueryID, QueryType, BuildFilterList)

                Dim par1 As Parameter
                For Each par1 In Parameters
                    ' Visible parameters with input that the format did not mention are appended,
                    ' each prefixed with the localized "and".
                    If par1.Visible AndAlso Trim(par1.InputValue) <> "" AndAlso BuildFilterList.Contains(par1.Name) = False Then
                        OtherDesc = OtherDesc & " " & GetLanguageText("Report.CustomFilter.Join.And", "并且") & " " & Trim(par1.Caption) & " " & GetLanguageOperator(par1.Operator) & " " & IIf(InStr(par1.Operator, "包括") = 0, "", "(") & Trim(par1.Descript) & IIf(InStr(par1.Operator, "包括") = 0, "", ")")
                    End If
                Next
                ReturnDesc = ReturnDesc & OtherDesc
                BuildFilterList = Nothing
            End If

            '赋值给@CustomFilter
            If CustomFilterSQLWhere <> "" Then
                ' The WHERE text is placed on "@CustomFilter" only when such a parameter was
                ' loaded; the HAVING text reaches the caller only through its ByRef argument.
                If Parameters.IndexOf("@CustomFilter") <> -1 Then
                    Parameters.Item("@CustomFilter").Descript = ""
                    Parameters.Item("@CustomFilter").Value = CustomFilterSQLWhere
                End If
            End If

        Catch ex As Exception
            ' On any error the user is warned and the loop stops, leaving the parameters added so
            ' far in the collection and returning the description built up to that point.
            MsgBox(("初始化参数时错误，信息：" & ex.Message), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
        End Try

        Return ReturnDesc
    End Function
#End Region

End Module
