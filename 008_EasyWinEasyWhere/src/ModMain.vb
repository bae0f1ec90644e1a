' Builds a query's filter parameters from its rows in t_r_sql_para_field, optionally followed by
' the rows of a second query. Each row's default is resolved through GetDefaultValue and, where a
' source query is configured, looked up to get the matching filter and display values. Each
' visible parameter with a non-empty input value that the SetParameterExclude event does not
' exclude adds to a readable filter description. If its name does not start with "@", it also adds
' to the caller's ByRef WHERE or HAVING text. A description format, passed in or read from
' t_r_sql_para, replaces the built description through ExplainParameterInDescString, and the WHERE
' text is copied into an "@CustomFilter" parameter when one exists.
Imports EasyFC
Imports System, System.Object
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports Easy.Win.EasyUser
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyFC

Partial Friend Module ModMain

    ''' <summary>
    ''' Returns the filter description. On any exception it shows a message box and returns Nothing,
    ''' and Parameters keeps whatever was added before the failure. CustomFilterSQLWhere and
    ''' CustomFilterSQLHaving are appended to, not reset, so text the caller passes in is kept and
    ''' joined to the new conditions with " And ".
    ''' </summary>
    Public Function SetInitParameter(ByVal QueryID As String, ByVal QueryType As ParameterTypeEnum, ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByRef CustomFilterSQLWhere As String = Nothing, Optional ByRef CustomFilterSQLHaving As String = Nothing, Optional ByVal QueryID2 As String = Nothing, Optional ByVal QueryType2 As ParameterTypeEnum = ParameterTypeEnum.Report) As String
        Dim rCustomFilterDesc As String
        Try
            Dim rDataRow As DataRow
            Dim rDataTable As DataTable
            Dim rSQLString As String
            Dim rParameter As Parameter
            Dim i As Integer
            Dim rSQLParaFieldEntity As String
            Dim rSQLParaFieldCode As String
            Dim rSQLRow As DataRow
            Dim j As Integer
            Dim rSQLRow2 As DataRow
            Dim rSQLString2 As Object

            ' FIndex2 orders the rows by FIndex, and rows of the second query get FIndex+100.
            ' While the first query's indices stay below 100, the second query's rows come after
            ' all of the first's; e.g. FIndex 1 of the second query sorts as 101, after FIndex 3
            ' of the first. Quotes in the IDs are doubled to keep them inside the SQL literals.
            rSQLString = "Select FIndex2=FIndex,* from t_r_sql_para_field" _
                & " Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & CType(QueryType, Integer)
            If QueryID2 <> "" Then
                rSQLString = rSQLString & " Union All Select FIndex2=FIndex+100,* from t_r_sql_para_field" _
                & " Where FQueryID='" & Replace(QueryID2, "'", "''") & "' And FQueryType=" & CType(QueryType2, Integer)
            End If
            rSQLString = rSQLString & " Order by FIndex2"

            ' Each row becomes one Parameter added to Parameters in FIndex2 order; entries already
            ' in Parameters are kept.
            rDataTable = CnnMain.GetDataTable(rSQLString)
            For Each rDataRow In rDataTable.Rows
                rParameter = New Parameter
                rParameter.Name = rDataRow("FParaName")
                rParameter.DataType = CType(rDataRow("FDataType"), FieldType)
                rParameter.Operator = rDataRow("FOperator")
                rParameter.Caption = rDataRow("FCaption")
                rParameter.Visible = rDataRow("FVisible")
                rParameter.MustInput = rDataRow("FMustInput")
                ' An empty default skips all the lookups and the description and SQL building
                ' below; only the type conversion after them still runs.
                If Trim(rDataRow("FDefaultValue")) = "" Then
                    rParameter.Value = ""
                Else
                    ' Without a source string, the resolved default serves as input value, value
                    ' and description alike.
                    If Trim(rDataRow("FSourceString")) = "" Then
                        rParameter.InputValue = GetDefaultValue(CnnMain, rDataRow("FDefaultValue"), CType(rDataRow("FDataType"), FieldType))
                        rParameter.Value = rParameter.InputValue
                        rParameter.Descript = CStr(rParameter.InputValue)
                    ElseIf UCase(Strings.Left(Trim(rDataRow("FSourceString")), 5)) = "LIST:" Then
                        If GetSubStringN(GetSubString(Mid(Trim(rDataRow("FSourceString")), 6), "|", 1), ";") = 2 Then
                            rParameter.InputValue = GetDefaultValue(CnnMain, rDataRow("FDefaultValue"), CType(rDataRow("FDataType"), FieldType))
                            rParameter.Value = rParameter.InputValue
                            rParameter.Descript = CStr(rParameter.InputValue)

                            Dim rSourceString As String
                            Dim rStr As String
                            rSourceString = Mid(Trim(rDataRow("FSourceString")), 6)
                            ' The entry whose first part equals the default replaces InputValue
                            ' and Descript with its second part, while Value keeps the default.
                            ' E.g. LIST:1;A|2;B with default 2 gives Value 2 and InputValue and
                            ' Descript B. With no match, all three stay the default.
                            For i = 1 To GetSubStringN(rSourceString, "|")
                                rStr = GetSubString(rSourceString, "|", i)
                                If GetSubString(rStr, ";", 1) = rParameter.InputValue Then
                                    rParameter.InputValue = GetSubString(rStr, ";", 2)
                                    rParameter.Descript = GetSubString(rStr, ";", 2)
                                    Exit For
                                End If
                            Next
                        Else
                            rParameter.InputValue = GetDefaultValue(CnnMain, rDataRow("FDefaultValue"), CType(rDataRow("FDataType"), FieldType))
                            rParameter.Value = rParameter.InputValue
                            rParameter.Descript = CStr(rParameter.InputValue)
                        End If
                    Else
                        ' A trailing ORDER clause is cut off because the source query is wrapped
                        ' as a derived table below; the text is kept up to and including the space
                        ' before ORDER.
                        If InStrRev(UCase(rDataRow("FSourceString")), " ORDER ") <> 0 Then
                            rSQLString = Strings.Left(rDataRow("FSourceString"), InStrRev(UCase(rDataRow("FSourceString")), " ORDER "))
                        Else
                            rSQLString = rDataRow("FSourceString")
                        End If
                        ' A default starting with @ resolves to the stored value, which is matched
                        ' on FSrcField; the found row then supplies InputValue from FFilterField
                        ' and Descript from FDisplayField.
                        If Strings.Left(CStr(rDataRow("FDefaultValue")), 1) = "@" Then
                            rParameter.Value = GetDefaultValue(CnnMain, rDataRow("FDefaultValue"), CType(rDataRow("FDataType"), FieldType))
                            ' Without 包括 a single row is looked up. If none matches, InputValue
                            ' stays unset and the parameter is left out of the description and the
                            ' SQL.
                            If InStr(rDataRow("FOperator"), "包括") = 0 Then
                                rSQLString = "select a.* from (" & rSQLString & ") a Where " & rDataRow("FSrcField") & "='" & Replace(rParameter.Value & "", "'", "''") & "'"
                                rSQLRow = CnnMain.GetSingleRow(rSQLString)
                                If Not rSQLRow Is Nothing Then
                                    rParameter.InputValue = rSQLRow.Item(rDataRow("FFilterField"))
                                    rParameter.Descript = rSQLRow.Item(rDataRow("FDisplayField"))
                                End If
                            Else
                                ' With 包括 the value is a comma-separated list, and each item is
                                ' looked up on its own. Found fields are joined with commas, so an
                                ' item with no row is dropped from InputValue and Descript; e.g.
                                ' A,B,C with no row for B yields two items.
                                For j = 1 To GetSubStringN(rParameter.Value, ",")
                                    rSQLString2 = "select a.* from (" & rSQLString & ") a Where " & rDataRow("FSrcField") & "='" & Replace(GetSubString(rParameter.Value, ",", j), "'", "''") & "'"
                                    rSQLRow2 = CnnMain.GetSingleRow(rSQLString2)
                                    If Not rSQLRow2 Is Nothing Then
                                        rParameter.InputValue = rParameter.InputValue & IIf(rParameter.InputValue <> "", ",", "") & rSQLRow2.Item(rDataRow("FFilterField"))
                                        rParameter.Descript = rParameter.Descript & IIf(rParameter.Descript <> "", ",", "") & rSQLRow2.Item(rDataRow("FDisplayField"))
                                    End If
                                Next
                            End If
                        Else
                            ' Otherwise the default is an input value, matched on FFilterField,
                            ' and the found row supplies Value from FSrcField and Descript from
                            ' FDisplayField.
                            rParameter.InputValue = GetDefaultValue(CnnMain, rDataRow("FDefaultValue"), CType(rDataRow("FDataType"), FieldType))
                            If InStr(rDataRow("FOperator"), "包括") = 0 Then
                                rSQLString = "select a.* from (" & rSQLString & ") a Where " & rDataRow("FFilterField") & "='" & Replace(rParameter.InputValue & "", "'", "''") & "'"
                                rSQLRow = CnnMain.GetSingleRow(rSQLString)
                                If Not rSQLRow Is Nothing Then
                                    rParameter.Value = rSQLRow.Item(rDataRow("FSrcField"))
                                    rParameter.Descript = rSQLRow.Item(rDataRow("FDisplayField"))
                                End If
                            Else
                                ' Same per-item lookup for 包括 lists, here building Value and
                                ' Descript from the rows that match each input item.
                                For j = 1 To GetSubStringN(rParameter.InputValue, ",")
                                    rSQLString2 = "select a.* from (" & rSQLString & ") a Where " & rDataRow("FFilterField") & "='" & Replace(GetSubString(rParameter.InputValue, ",", j), "'", "''") & "'"
                                    rSQLRow2 = CnnMain.GetSingleRow(rSQLString2)
                                    If Not rSQLRow2 Is Nothing Then
                                        rParameter.Value = rParameter.Value & IIf(rParameter.Value <> "", ",", "") & rSQLRow2.Item(rDataRow("FSrcField"))
                                        rParameter.Descript = rParameter.Descript & IIf(rParameter.Descript <> "", ",", "") & rSQLRow2.Item(rDataRow("FDisplayField"))
                                    End If
                                Next
                            End If
                        End If
                    End If
                    ' Only visible parameters with a non-empty input value are described. The
                    ' SetParameterExclude handler can set Exclude to keep one out of both the
                    ' description and the SQL filters.
                    If rDataRow("FVisible") AndAlso CStr(rParameter.InputValue) <> "" Then
                        Dim rSetParameterExcludeEventArgs As New EventHandler.SetParameterExcludeEventArgs
                        rSetParameterExcludeEventArgs._QueryID = QueryID
                        rSetParameterExcludeEventArgs._QueryType = CType(QueryType, QueryTypeEnum)
                        rSetParameterExcludeEventArgs._Parameters = Parameters
                        rSetParameterExcludeEventArgs._ParameterName = rParameter.Name
                        rSetParameterExcludeEventArgs._ParameterValue = rParameter.Value
                        IEventHandler._SetParameterExclude(rSetParameterExcludeEventArgs)
                        If Not rSetParameterExcludeEventArgs.Exclude Then
                            ' Pieces are joined with the localized And text, and 包括 operators wrap
                            ' the description in parentheses, giving e.g. Caption op (A,B).
                            rCustomFilterDesc = rCustomFilterDesc _
                                & IIf(rCustomFilterDesc <> "", " " & GetLanguageText("Report.CustomFilter.Join.And", "并且") & " ", "") _
                                & Trim(rDataRow("FCaption")) & " " & GetLanguageOperator(rDataRow("FOperator")) & " " _
                                & IIf(InStr(rDataRow("FOperator"), "包括") = 0, "", "(") & rParameter.Descript & IIf(InStr(rDataRow("FOperator"), "包括") = 0, "", ")")
                            ' Names starting with @ only add to the description; other names are
                            ' used verbatim as the left side of a SQL condition.
                            If Strings.Left(rParameter.Name, 1) <> "@" Then
                                Dim rLeftSQLWhereText As String = ""
                                ' Data types 1 and 3 are quoted, except for 包括 operators, whose
                                ' value list goes inside the parentheses without added quotes.
                                If InStr(rDataRow("FOperator"), "包括") = 0 Then rLeftSQLWhereText = IIf((rDataRow("FDataType") = 1 Or rDataRow("FDataType") = 3), "'", "")
                                Dim rRightSQLWhereText As String = ""
                                ' For 相似 operators whose value has no % of its own, the value is
                                ' wrapped in %; e.g. ab of a quoted type becomes '%ab%'.
                                If InStr(rParameter.Operator, "相似") > 0 AndAlso InStr(rParameter.Value, "%") = 0 Then
                                    rRightSQLWhereText = "%"
                                End If
                                Dim rSQLValueText As String = rParameter.Value & ""
                                ' Single quotes are doubled only when the value is placed inside
                                ' quotes.
                                If rLeftSQLWhereText <> "" Then rSQLValueText = Replace(rSQLValueText, "'", "''")
                                ' Names containing sum(, avg( or count(, in any letter case, go to
                                ' the HAVING text because aggregates cannot be filtered in a WHERE
                                ' clause; all other names go to WHERE.
                                If InStr(LCase(rParameter.Name), "sum(") > 0 Or InStr(LCase(rParameter.Name), "avg(") > 0 Or InStr(LCase(rParameter.Name), "count(") > 0 Then
                                    CustomFilterSQLHaving = CustomFilterSQLHaving _
                                    & IIf(CustomFilterSQLHaving <> "", " And ", "") _
                                    & Trim(rParameter.Name) & GetOperater(rDataRow("FOperator")) _
                                    & IIf(InStr(rDataRow("FOperator"), "包括") = 0, "", "(") & rLeftSQLWhereText & rRightSQLWhereText & rSQLValueText & rRightSQLWhereText & rLeftSQLWhereText & IIf(InStr(rDataRow("FOperator"), "包括") = 0, "", ")")
                                Else
                                    CustomFilterSQLWhere = CustomFilterSQLWhere _
                                    & IIf(CustomFilterSQLWhere <> "", " And ", "") _
                                    & Trim(rParameter.Name) & GetOperater(rDataRow("FOperator")) _
                                    & IIf(InStr(rDataRow("FOperator"), "包括") = 0, "", "(") & rLeftSQLWhereText & rRightSQLWhereText & rSQLValueText & rRightSQLWhereText & rLeftSQLWhereText & IIf(InStr(rDataRow("FOperator"), "包括") = 0, "", ")")
                                End If
                            End If
                        End If
                        rSetParameterExcludeEventArgs = Nothing
                    End If
                End If

                ' This conversion runs for every row, including those with an empty default. Type
                ' 2 becomes numeric through Val unless it is a 包括 list, so an empty value becomes
                ' 0. Type 4 is forced to 1 or 0, e.g. "" gives 0, and gets the
                ' Report.CustomFilter.Yes or .No text as its description.
                Select Case rDataRow.Item("FDataType")
                    Case 1
                        rParameter.Value = CType(rParameter.Value, String)
                    Case 2
                        If InStr(rDataRow("FOperator"), "包括") = 0 Then
                            rParameter.Value = Val(rParameter.Value)
                        End If
                    Case 4
                        rParameter.Value = IIf(Val(rParameter.Value) = 1, 1, 0)
                        If rParameter.Value = 1 Then
                            rParameter.Descript = GetLanguageText("Report.CustomFilter.Yes", "是")
                        Else
                            rParameter.Descript = GetLanguageText("Report.CustomFilter.No", "否")
                        End If
                End Select
                ' The parameter is added even when it was excluded or left out of the description.
                Parameters.Add(rParameter)
            Next
            rDataTable.Dispose()
            rDataTable = Nothing
            ' An explicit format takes precedence; otherwise the format stored in t_r_sql_para for
            ' the first query is read.
            If FilterParaDescFormat = "" Then
                rSQLString = "Select FParaDescFormat from t_r_sql_para Where FQueryID='" & Replace(QueryID, "'", "''") & "'" _
                & " And FQueryType=" & CType(QueryType, Integer)
                FilterParaDescFormat = CnnMain.GetSingleValue(rSQLString)
            End If
            If FilterParaDescFormat <> "" Then
                Dim rCustomFilterDesc2 As String = ""
                Dim rParameterExcludeList As Collection
                rParameterExcludeList = New Microsoft.VisualBasic.Collection
                ' With a format, the description built in the loop is replaced.
                ' ExplainParameterInDescString fills it from the format and records in
                ' rParameterExcludeList the names it handled, which the loop below skips.
                rCustomFilterDesc = ExplainParameterInDescString(FilterParaDescFormat, Parameters, False, QueryID, QueryType, rParameterExcludeList)
                Dim rParameter2 As Parameter
                For Each rParameter2 In Parameters
                    ' This pass covers every entry in Parameters, including entries the caller
                    ' added beforehand. It checks Visible and InputValue, and each appended piece
                    ' starts with the And text because it follows the format's text.
                    If rParameter2.Visible AndAlso Trim(rParameter2.InputValue) <> "" _
                    AndAlso (Not rParameterExcludeList.Contains(rParameter2.Name)) Then
                        rCustomFilterDesc2 = rCustomFilterDesc2 _
                            & " " & GetLanguageText("Report.CustomFilter.Join.And", "并且") & " " _
                            & Trim(rParameter2.Caption) & " " & GetLanguageOperator(rParameter2.Operator) & " " _
                            & IIf(InStr(rParameter2.Operator, "包括") = 0, "", "(") & Trim(rParameter2.Descript) & IIf(InStr(rParameter2.Operator, "包括") = 0, "", ")")
                    End If
                Next
                rCustomFilterDesc = rCustomFilterDesc & rCustomFilterDesc2
                rParameterExcludeList = Nothing
            End If
            ' Only the WHERE text, including any the caller passed in, is copied into
            ' @CustomFilter, whose description is cleared; the HAVING text reaches the caller only
            ' through its ByRef argument.
            If CustomFilterSQLWhere <> "" Then
                If Parameters.IndexOf("@CustomFilter") <> -1 Then
                    Parameters("@CustomFilter").Descript = ""
                    Parameters("@CustomFilter").Value = CustomFilterSQLWhere
                End If
            End If
            SetInitParameter = rCustomFilterDesc
        Catch ex As Exception
            ' Errors are shown to the user instead of being thrown, so callers get Nothing back.
            MsgBox("初始化参数时错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function

End Module
