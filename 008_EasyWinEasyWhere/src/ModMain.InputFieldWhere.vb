Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.InputCenter
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyDes
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid

Partial Module ModMain

    ''' <summary>
    ''' Builds the SQL filter for a parameter set into the module-level WhereStringParameter and
    ''' HavingStringParameter, and a readable summary into WhereDepictionParameter, so callers read
    ''' those three fields after the call. Each parameter is either skipped, added to HAVING, added
    ''' to the main WHERE, or grouped into an EXISTS subquery over a detail table. Clauses are
    ''' joined with And.
    ''' </summary>
    Public Function BuildParametersSQLWhere(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, ByVal Parameters As ParameterCollection, ByVal FilterParaDescFormat As String) As String
        ' All three outputs are reset first because every clause below is appended to them. Text
        ' left over from an earlier call would otherwise be joined into this filter.
        WhereStringParameter = ""
        WhereDepictionParameter = ""
        HavingStringParameter = ""
        Dim i, n As Integer
        Dim strTail As String
        Dim strOperator As String
        Dim strSubSQL As String
        ' Holds one entry per detail table and kind. Each entry is a key such as t_d.And or
        ' t_d.Where, then a tab, then an open EXISTS subquery that later conditions on that table
        ' are appended to. The array stays Nothing until the first detail-table condition is met.
        Dim strSubWhere() As String
        Dim lngFoundSubWhere As Integer

        For i = 0 To Parameters.Count - 1
            ' strTail is the quote put around the value. Text and combo values are quoted only for
            ' single-value operators, since a 包括 list goes inside parentheses as given. Numbers
            ' are quoted as well, while list-box and boolean values get no quote.
            Select Case Parameters(i).DataType
                Case FieldType.FieldText, FieldType.FieldCombo
                    If InStr(Parameters(i).Operator, "包括") = 0 Then
                        strTail = "'"
                    Else
                        strTail = ""
                    End If
                Case FieldType.FieldNumber
                    strTail = "'"
                Case FieldType.FieldListBox, FieldType.FieldBoolean
                    strTail = ""
                Case Else
                    strTail = ""
            End Select
            ' The exclude event is raised for every parameter, even one with no input. An excluded
            ' parameter is left out of the SQL and the description alike.
            Dim evtArgs As New EventHandler.SetParameterExcludeEventArgs()
            evtArgs._QueryID = QueryID
            evtArgs._QueryType = QueryType
            evtArgs._Parameters = Parameters
            evtArgs._ParameterName = Parameters(i).Name
            evtArgs._ParameterValue = Parameters(i).Value
            IEventHandler._SetParameterExclude(evtArgs)
            If evtArgs.Exclude = False Then
                ' A parameter whose trimmed input is empty adds nothing. Value is what goes into
                ' the SQL, while InputValue only decides whether the parameter counts and whether
                ' a 相似 value already has a %.
                If Trim(Parameters(i).InputValue) <> "" Then
                    Dim varValue As String
                    ' Names starting with @ are placeholders, not columns. They skip the SQL but
                    ' can still appear in the description below.
                    If Left(Parameters(i).Name, 1) <> "@" Then
                        ' Only quoted values pass through SQLEncode. Unquoted ones, such as 包括
                        ' lists or list-box values, are inserted as stored.
                        If strTail = "" Then
                            varValue = Parameters(i).Value
                        Else
                            varValue = SQLEncode(Parameters(i).Value)
                        End If
                        ' A name containing sum(, avg( or count( is an aggregate, which SQL allows
                        ' only in HAVING, so its condition goes there instead of WHERE. Each
                        ' clause ends with " And ", which is cut off after the loop.
                        If InStr(LCase(Parameters(i).Name), "sum(") > 0 Or InStr(LCase(Parameters(i).Name), "avg(") > 0 Or InStr(LCase(Parameters(i).Name), "count(") > 0 Then
                            If InStr(Parameters(i).Operator, "包括") = 0 Then
                                ' For 相似 the value is wrapped in %, so abc on a text field becomes
                                ' '%abc%'. This is skipped when the user already typed a % in the
                                ' input.
                                If InStr(Parameters(i).Operator, "相似") > 0 AndAlso InStr(1, Parameters(i).InputValue, "%") = 0 Then
                                    HavingStringParameter = HavingStringParameter & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & strTail & "%" & varValue & "%" & strTail & " And "
                                Else
                                    HavingStringParameter = HavingStringParameter & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & strTail & varValue & strTail & " And "
                                End If
                            Else
                                ' A 包括 condition puts the value inside parentheses. When strTail
                                ' is empty, the list 1,2 becomes (1,2).
                                HavingStringParameter = HavingStringParameter & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & "(" & strTail & varValue & strTail & ") And "
                            End If
                        Else
                            ' A value of -1 sends the condition to the main WHERE. Any other value
                            ' is the index of the strSubWhere entry the condition is appended to.
                            lngFoundSubWhere = -1
                            ' Only bill and basic-data queries redirect conditions, and only when
                            ' the name is qualified as table.column. For example, t_d.FQty gives
                            ' strSubTable t_d.
                            If QueryType = QueryTypeEnum.BillBase OrElse QueryType = QueryTypeEnum.Basic Then
                                Dim strSubTable As String
                                Dim strMainTable As String
                                Dim m As Integer
                                m = InStr(Parameters(i).Name, ".")
                                If m > 0 Then
                                    strSubTable = Left(Parameters(i).Name, m - 1)
                                    If QueryType = QueryTypeEnum.BillBase Then
                                        ' The main table is the form's update table for bills, or
                                        ' the item class's SQL table for basic data. A condition
                                        ' on that table stays in the main WHERE.
                                        strMainTable = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & Replace(QueryID, "'", "''") & "'")
                                    ElseIf QueryType = QueryTypeEnum.Basic Then
                                        strMainTable = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(QueryID, "'", "''") & "'")
                                    End If
                                    If LCase(strSubTable) <> LCase(strMainTable) Then
                                        ' The qualifier must also be a grid update table of this
                                        ' template, with FClass 0 for bills and 1 for basic data.
                                        ' Otherwise the condition stays in the main WHERE.
                                        If CnnMain.GetSingleValue("Select count(*) from t_m_ctl_grid a inner join t_m_form b on a.FTemplateID=b.FTemplateID Where a.FTemplateID='" & Replace(QueryID, "'", "''") & "' And b.FClass=" & IIf(QueryType = QueryTypeEnum.BillBase, 0, 1) & " And a.FUpdateTableName='" & Replace(strSubTable, "'", "''") & "'") > 0 Then
                                            If strSubWhere Is Nothing Then
                                                ReDim strSubWhere(0)
                                                ' When the column exists on the physical detail
                                                ' table, the subquery reads that table directly and
                                                ' is keyed .And. It is linked to the main row by
                                                ' FBillID for bills or FID for basic data.
                                                If CnnMain.FieldExists(strSubTable, Parameters(i).Name) = True Then
                                                    strSubWhere(0) = strSubTable & ".And" & vbTab & "exists (select " & Parameters(i).Name & " from " & strSubTable & " Where " & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & strMainTable & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & " And "
                                                Else
                                                    ' Otherwise the column is taken from the detail SQL.
                                                    ' That is the bill detail SQL of the grid updating
                                                    ' this table, cut just before its WHERE by
                                                    ' FindSQLWhere, or failing that the basic-data SQL
                                                    ' of the item class owning the table. This SQL is
                                                    ' wrapped as a derived table aliased by the detail
                                                    ' table name and keyed .Where.
                                                    Dim strFoundTableID As String
                                                    strSubSQL = ""
                                                    strFoundTableID = CnnMain.GetSingleValue("Select FTemplateID from t_m_ctl_Grid Where FUpdateTableName='" & Replace(strSubTable, "'", "''") & "'")
                                                    If strFoundTableID <> "" Then
                                                        strSubSQL = MiriBex.GetBillDetailSQL(strFoundTableID, strSubTable, True)
                                                        If strSubSQL <> "" Then
                                                            strSubSQL = Left(strSubSQL, FindSQLWhere(strSubSQL) - 1)
                                                        End If
                                                    Else
                                                        strFoundTableID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(strSubTable, "'", "''") & "'")
                                                        If strFoundTableID <> "" Then
                                                            strSubSQL = EasyBase.GetBasicSQL(strFoundTableID, True)
                                                        End If
                                                    End If

                                                    If strSubSQL <> "" Then
                                                        strSubWhere(0) = strSubTable & ".Where" & vbTab & "exists (select " & Parameters(i).Name & " from (" & strSubSQL & " Where " & strSubTable & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & strMainTable & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & ") " & strSubTable & " Where "
                                                    End If
                                                End If
                                                ' If no SQL was found, the slot stays empty and
                                                ' lngFoundSubWhere remains -1, so this condition
                                                ' falls back to the main WHERE.
                                                If strSubWhere(0) <> "" Then lngFoundSubWhere = 0
                                            Else
                                                ' Later conditions reuse the entry whose key matches
                                                ' this table and kind, compared case-insensitively.
                                                ' Two conditions on t_d.FQty and t_d.FPrice
                                                ' therefore share one EXISTS.
                                                If CnnMain.FieldExists(strSubTable, Parameters(i).Name) = True Then
                                                    For n = 0 To strSubWhere.Length - 1
                                                        If LCase(strSubTable) & ".and" = LCase(GetSubString(strSubWhere(n), vbTab, 1)) Then
                                                            lngFoundSubWhere = n
                                                            Exit For
                                                        End If
                                                    Next n
                                                Else
                                                    For n = 0 To strSubWhere.Length - 1
                                                        If LCase(strSubTable) & ".where" = LCase(GetSubString(strSubWhere(n), vbTab, 1)) Then
                                                            lngFoundSubWhere = n
                                                            Exit For
                                                        End If
                                                    Next n
                                                End If

                                                If lngFoundSubWhere = -1 Then
                                                    ' With no matching entry, the array grows by one and
                                                    ' the new last slot is filled the same way as the
                                                    ' first slot above.
                                                    ReDim Preserve strSubWhere(strSubWhere.Length)
                                                    lngFoundSubWhere = strSubWhere.Length - 1
                                                    If CnnMain.FieldExists(strSubTable, Parameters(i).Name) = True Then
                                                        strSubWhere(lngFoundSubWhere) = strSubTable & ".And" & vbTab & "exists (select " & Parameters(i).Name & " from " & strSubTable & " Where " & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & strMainTable & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & " And "
                                                    Else
                                                        Dim strFoundTableID As String
                                                        strSubSQL = ""
                                                        strFoundTableID = CnnMain.GetSingleValue("Select FTemplateID from t_m_ctl_Grid Where FUpdateTableName='" & Replace(strSubTable, "'", "''") & "'")
                                                        If strFoundTableID <> "" Then
                                                            strSubSQL = MiriBex.GetBillDetailSQL(strFoundTableID, strSubTable, True)
                                                            If strSubSQL <> "" Then
                                                                strSubSQL = Left(strSubSQL, FindSQLWhere(strSubSQL) - 1)
                                                            End If
                                                        Else
                                                            strFoundTableID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(strSubTable, "'", "''") & "'")
                                                            If strFoundTableID <> "" Then
                                                                strSubSQL = EasyBase.GetBasicSQL(strFoundTableID, True)
                                                            End If
                                                        End If

                                                        If strSubSQL <> "" Then
                                                            strSubWhere(lngFoundSubWhere) = strSubTable & ".Where" & vbTab & "exists (select " & Parameters(i).Name & " from (" & strSubSQL & " Where " & strSubTable & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & strMainTable & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & ") " & strSubTable & " Where "
                                                        Else
                                                            ' Without a detail SQL, the new slot is left empty
                                                            ' and the condition goes to the main WHERE instead.
                                                            lngFoundSubWhere = -1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' These are the same three shapes as the HAVING branch: plain, 相似
                            ' wrapped in %, or 包括 in parentheses. Each is sent either to the main
                            ' WHERE or to the chosen EXISTS entry.
                            If InStr(Parameters(i).Operator, "包括") = 0 Then
                                If InStr(Parameters(i).Operator, "相似") > 0 AndAlso InStr(1, Parameters(i).InputValue, "%") = 0 Then
                                    If lngFoundSubWhere = -1 Then
                                        WhereStringParameter = WhereStringParameter & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & strTail & "%" & varValue & "%" & strTail & " And "
                                    Else
                                        strSubWhere(lngFoundSubWhere) = strSubWhere(lngFoundSubWhere) & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & strTail & "%" & varValue & "%" & strTail & " And "
                                    End If
                                Else
                                    If lngFoundSubWhere = -1 Then
                                        WhereStringParameter = WhereStringParameter & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & strTail & varValue & strTail & " And "
                                    Else
                                        strSubWhere(lngFoundSubWhere) = strSubWhere(lngFoundSubWhere) & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & strTail & varValue & strTail & " And "
                                    End If
                                End If
                            Else
                                If lngFoundSubWhere = -1 Then
                                    WhereStringParameter = WhereStringParameter & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & "(" & strTail & varValue & strTail & ") And "
                                Else
                                    strSubWhere(lngFoundSubWhere) = strSubWhere(lngFoundSubWhere) & Trim(Parameters(i).Name) & GetOperater(Parameters(i).Operator) & "(" & strTail & varValue & strTail & ") And "
                                End If
                            End If
                        End If
                    End If
                    ' The description covers only visible parameters with input. @ placeholders
                    ' are included here, so a parameter can be described without filtering the
                    ' SQL.
                    If Parameters(i).Visible Then
                        If Trim(Parameters(i).InputValue) <> "" Then
                            WhereDepictionParameter = WhereDepictionParameter & Parameters(i).Caption & " " & GetLanguageOperator(Parameters(i).Operator) & " " & IIf(InStr(Parameters(i).Operator, "包括") = 0, "", "(") & Parameters(i).Descript & IIf(InStr(Parameters(i).Operator, "包括") = 0, "", ")") & " " & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " "
                        End If
                    End If
                End If
            End If
            evtArgs = Nothing
        Next i

        ' Cuts the final " And ", which is five characters long. A string shorter than that is
        ' left as it is.
        If Len(WhereStringParameter) >= 5 Then WhereStringParameter = Left(WhereStringParameter, Len(WhereStringParameter) - 5)
        ' Each EXISTS entry is read from after its tab, its trailing " And " is removed, and the
        ' subquery is closed with ")". It is then joined to the main WHERE. For example, "exists
        ' (select t_d.FQty from t_d Where FBillID=t_m.FBillID And <cond> And " becomes "exists
        ' (... And <cond>)". Parts shorter than five characters are skipped.
        If Not strSubWhere Is Nothing Then
            For i = 0 To strSubWhere.Length - 1
                strOperator = GetSubString(strSubWhere(i), vbTab, 2)
                If Len(strOperator) >= 5 Then WhereStringParameter = WhereStringParameter & IIf(WhereStringParameter <> "", " And ", "") & Left(strOperator, Len(strOperator) - 5) & ")"
            Next
        End If
        If Len(HavingStringParameter) >= 5 Then HavingStringParameter = Left(HavingStringParameter, Len(HavingStringParameter) - 5)
        Dim strAndText As String = " " & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " "
        ' The description is trimmed by the length of the localized join text plus its two spaces.
        ' That text need not be five characters long.
        If Len(WhereDepictionParameter) >= Len(strAndText) Then WhereDepictionParameter = Left(WhereDepictionParameter, Len(WhereDepictionParameter) - Len(strAndText))

        ' With a format string, the description built above is replaced by the formatted one.
        ' ExplainParameterInDescString records the names it used in objNameColl. Visible
        ' parameters with input that it did not use are then appended, each led by the join text.
        If FilterParaDescFormat <> "" Then
            Dim objNameColl As New Collection
            Dim Param As Parameter
            Dim strDescriptValue As String
            ' The query type is passed on as ParameterTypeEnum, the type the description routine
            ' takes.
            WhereDepictionParameter = ExplainParameterInDescString(FilterParaDescFormat, Parameters, False, (QueryID), CType(QueryType, ParameterTypeEnum), objNameColl)
            For Each Param In Parameters
                If Param.Visible Then
                    If Trim(Param.InputValue) <> "" Then
                        If objNameColl.Contains(Param.Name) = False Then
                            strDescriptValue = strDescriptValue & " " & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " " & Trim(Param.Caption) & " " & GetLanguageOperator(Param.Operator) & " " & IIf(InStr(Param.Operator, "包括") = 0, "", "(") & Trim(Param.Descript) & IIf(InStr(Param.Operator, "包括") = 0, "", ")")
                        End If
                    End If
                End If
            Next
            WhereDepictionParameter = WhereDepictionParameter & strDescriptValue
            objNameColl = Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the operator text for the current language. In the default language the stored
    ''' Chinese operator comes back unchanged. Otherwise each of the ten known operators is looked
    ''' up by a key built from its SQL symbol, with the Chinese text as fallback.
    ''' </summary>
    Public Function GetLanguageOperator(ByVal OperatorValue As String) As String
        If EasyUser.IsDefaultLanguage Then
            Return OperatorValue
        End If
        ' An operator not listed here falls through without a Return, so the function yields
        ' Nothing. Concatenating that adds an empty piece to the description.
        Select Case OperatorValue
            Case "等于"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于")
            Case "大于"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.>", "大于")
            Case "大于等于"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.>=", "大于等于")
            Case "小于"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.<", "小于")
            Case "小于等于"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.<=", "小于等于")
            Case "不等于"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于")
            Case "相似"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.Like", "相似")
            Case "不相似"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.NotLike", "不相似")
            Case "包括"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.In", "包括")
            Case "不包括"
                Return EasyUser.GetLanguageText("Report.CustomFilter.Operator.NotIn", "不包括")
        End Select
    End Function
    ''' <summary>
    ''' Loads the saved filter scheme named ProjName into Parameters. It returns the result of
    ''' GetParametersFilter, which also fills the WHERE and HAVING strings passed by reference.
    ''' </summary>
    Public Function SetParametersForProj(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal AttachFilterID As String, ByVal ProjName As String, ByRef Parameters As ParameterCollection, ByVal FilterParaDescFormat As String, ByRef ParaFilterSQLWhere As String, ByRef ParaFilterSQLHaving As String) As String
        Dim i As Integer

        ' Without a collection, one is built from the query's parameter definitions, so these
        ' parameters start with their defaults. Saved rows then overwrite them by position.
        If Parameters Is Nothing Then
            Parameters = New ParameterCollection()
            SetInitParameter(QueryID, CType(QueryType, ParameterTypeEnum), Parameters, Nothing, Nothing, Nothing)
            ' A query with no parameter definitions sets the caller's reference back to Nothing.
            ' The function then returns Nothing without reading any scheme.
            If Parameters.Count() = 0 Then
                Parameters = Nothing
                Exit Function
            End If
        Else
            ' An existing collection has its input, value and description cleared, so nothing from
            ' an earlier scheme survives. Operator is kept unless a saved row overwrites it.
            For i = 0 To Parameters.Count - 1
                Dim param As Parameter = Parameters.Item(i)
                param.InputValue = Nothing
                param.Value = Nothing
                param.Descript = Nothing
                param = Nothing
            Next
        End If
        ' The scheme key is "e-", the numeric query type, "-", the query ID, then "-" and the
        ' attach ID when one is given. With type 2, ID Q1 and no attach ID, the key is e-2-Q1.
        ' Only rows with FGridID -1 are read, in FIndex order.
        Dim dt As DataTable = CnnMain.GetDataTable("Select * from t_filterprojDetail Where FFilterID='" & "e-" & CType(QueryType, String) & "-" & Replace(QueryID, "'", "''") & IIf(AttachFilterID <> "", "-" & Replace(AttachFilterID, "'", "''"), "") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FGridID=-1 Order by FIndex")
        For i = 0 To dt.Rows.Count - 1
            ' Rows are matched to parameters by position, not by name. Surplus rows are ignored.
            ' Parameters past the last row keep what they had: defaults for a new collection, or
            ' cleared values otherwise.
            If i < Parameters.Count Then
                Parameters.Item(i).Value = dt.Rows(i).Item("FReturnValue")
                Parameters.Item(i).InputValue = dt.Rows(i).Item("FInputValue")
                Parameters.Item(i).Descript = dt.Rows(i).Item("FDescriptValue")
                Parameters.Item(i).Operator = dt.Rows(i).Item("FOperater")
            End If
        Next
        dt.Dispose()
        dt = Nothing
        ' The filter is built from the values just loaded, so the returned text and the
        ' by-reference strings reflect the saved scheme.
        Return GetParametersFilter(Parameters, FilterParaDescFormat, ParaFilterSQLWhere, ParaFilterSQLHaving)
    End Function
End Module
