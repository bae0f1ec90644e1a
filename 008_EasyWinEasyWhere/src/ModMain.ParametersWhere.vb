Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.FC
Imports Easy.Win.MainMenu

Partial Module ModMain

    ''' <summary>
    ''' Turns a collection of filter parameters into SQL Where and Having text plus a readable
    ''' description, and reloads saved parameter values from a stored filter project.
    ''' BuildParametersSQLWhere walks the parameters in order and asks IEventHandler whether to skip
    ''' each one. It sends each condition to the Having text when the name holds an aggregate, to a
    ''' shared exists subquery for a detail table, or to the plain Where text, and callers read the
    ''' three module fields it fills. GetLanguageOperator supplies the operator words for the
    ''' description. SetParametersForProj refills the parameters from t_filterprojDetail and passes
    ''' them to GetParametersFilter. CnnMain must be set before either path runs, since both query
    ''' through it.
    ''' </summary>
    Public CnnMain As EasyDBConnection
    ''' <summary>
    ''' BuildParametersSQLWhere resets these three fields to empty at its start and fills them, so
    ''' each call overwrites the previous result and callers must read them before building again.
    ''' </summary>
    Public WhereStringParameter As String
    Public WhereDepictionParameter As String
    Public HavingStringParameter As String
    Public Parameters As ParameterCollection
    Private b As String
    ''' <summary>
    ''' Its _SetParameterExclude gets each parameter's event args before any text is built, and an
    ''' Exclude of True drops that parameter from both the SQL and the description.
    ''' </summary>
    Public IEventHandler As New EventHandler
    ''' <summary>
    ''' These shared instances supply the language texts and operator names (EasyUser) and the
    ''' detail SQL for bill tables (MiriBex) and basic item classes (EasyBase) used when building
    ''' subqueries.
    ''' </summary>
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public MiriBex As New Easy.Win.MiriBex.MiriBex
    Public EasyBase As New Easy.Win.EasyBase.EasyBase

    ''' <summary>
    ''' Builds the three module fields in one pass over Parameters, then trims trailing joiners and
    ''' closes the grouped exists subqueries. FilterParaDescFormat, when not empty, replaces the
    ''' built description with one explained from that format.
    ''' </summary>
    Public Function BuildParametersSQLWhere(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, ByVal Parameters As ParameterCollection, ByVal FilterParaDescFormat As String) As String
        WhereStringParameter = ""
        WhereDepictionParameter = ""
        HavingStringParameter = ""
        Dim ParameterGroup() As String
        Dim I As Integer
        Dim ParaSplit As String
        Dim ParaValue As String
        Dim e As EventHandler.SetParameterExcludeEventArgs
        Dim P1 As Integer
        Dim TableName As String
        Dim TemplateID As String
        Dim TempStr As String
        Dim TempDetailSql As String
        Dim MinF As Integer
        Dim tFilterParaDesc As String
        Dim tParameter As Parameter

        For I = 0 To Parameters.Count - 1
            ' A string is quoted unless its operator contains 包括, which GetLanguageOperator maps
            ' to In, because an In list carries its own quoting; dates are quoted and every other
            ' type goes in bare.
            Select Case Parameters(I).DataType
                Case FieldType.String, FieldType.String
                    If InStr(Parameters(I).Operator, "包括") = 0 Then
                        ParaSplit = "'"
                    Else
                        ParaSplit = ""
                    End If
                Case FieldType.Date
                    ParaSplit = "'"
                Case FieldType.Numeric, FieldType.Numeric
                    ParaSplit = ""
                Case Else
                    ParaSplit = ""
            End Select
            ' Fresh args per parameter carry the query context and this parameter's name and value
            ' to the exclusion handler.
            e = New EventHandler.SetParameterExcludeEventArgs
            e._QueryID = QueryID
            e._QueryType = QueryType
            e._Parameters = Parameters
            e._ParameterName = Parameters.Item(I).Name
            e._ParameterValue = Parameters.Item(I).Value
            IEventHandler._SetParameterExclude(e)
            If e.Exclude = True Then
            Else
                ' A blank InputValue adds no SQL, and the check at the description step leaves it
                ' out there as well.
                If Trim(CType(Parameters(I).InputValue, String)) <> "" Then
                    ' Names starting with "@" add no SQL condition but still reach the description
                    ' below.
                    If Left(Parameters(I).Name, 1) <> "@" Then
                        ' Unquoted values are copied as they are, while quoted ones pass through
                        ' SQLEncode first.
                        If ParaSplit = "" Then
                            ParaValue = Parameters(I).Value
                        Else
                            ParaValue = SQLEncode(Parameters(I).Value)
                        End If
                        ' Aggregate expressions cannot stand in a SQL Where clause, so names
                        ' containing sum(, avg( or count( go to the Having text.
                        If InStr(LCase(Parameters(I).Name), "sum(") > 0 Or InStr(LCase(Parameters(I).Name), "avg(") > 0 Or InStr(LCase(Parameters(I).Name), "count(") > 0 Then
                            If InStr(Parameters(I).Operator, "包括") = 0 Then
                                ' A Like operator whose InputValue has no % is wrapped on both
                                ' sides, so a Value of abc becomes '%abc%'. The % test reads
                                ' InputValue while the text written comes from Value.
                                If InStr(Parameters(I).Operator, "相似") > 0 AndAlso InStr(1, Parameters(I).InputValue, "%") = 0 Then
                                    HavingStringParameter = HavingStringParameter & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & ParaSplit & "%" & ParaValue & "%" & ParaSplit & " And "
                                Else
                                    HavingStringParameter = HavingStringParameter & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & ParaSplit & ParaValue & ParaSplit & " And "
                                End If
                            Else
                                ' For In, ParaSplit is empty and the value is put inside
                                ' parentheses, so 'A','B' becomes ('A','B').
                                HavingStringParameter = HavingStringParameter & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & "(" & ParaSplit & ParaValue & ParaSplit & ") And "
                            End If
                        Else
                            ' P1 of -1 sends the condition to the main Where; any other value is
                            ' the index of the ParameterGroup entry that takes it.
                            P1 = -1
                            ' Only BillBase and Basic queries look for a table prefix; every other
                            ' query type keeps all conditions in the main Where.
                            If QueryType = QueryTypeEnum.BillBase Or QueryType = QueryTypeEnum.Basic Then
                                ' MinF first holds the position of the first dot, so
                                ' "t_Detail.FQty" yields the table name "t_Detail"; it is reused
                                ' later as a loop index.
                                MinF = InStr(Parameters(I).Name, ".")
                                If MinF > 0 Then
                                    TableName = Left(Parameters(I).Name, MinF - 1)
                                    If QueryType = QueryTypeEnum.BillBase Then
                                        ' Despite its name, TemplateID receives the query's main
                                        ' table: FUpdateTableName of the bill form or
                                        ' FSQLTableName of the item class.
                                        TemplateID = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & Replace(QueryID, "'", "''") & "'")
                                    ElseIf QueryType = QueryTypeEnum.Basic Then
                                        TemplateID = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(QueryID, "'", "''") & "'")
                                    End If
                                    If LCase(TableName) <> LCase(TemplateID) Then
                                        ' Only a prefix registered as a grid table of this
                                        ' template, with FClass 0 for BillBase and 1 for Basic, is
                                        ' moved into a subquery; any other prefix stays in the
                                        ' main Where.
                                        If CnnMain.GetSingleValue("Select count(*) from t_m_ctl_grid a inner join t_m_form b on a.FTemplateID=b.FTemplateID Where a.FTemplateID='" & Replace(QueryID, "'", "''") & "' And b.FClass=" & IIf(QueryType = QueryTypeEnum.BillBase, 0, 1) & " And a.FUpdateTableName='" & Replace(TableName, "'", "''") & "'") > 0 Then
                                            ' Each entry is a key, a tab, then an open exists
                                            ' clause. The key ends in .And when the field is a
                                            ' real column of the table and in .Where when it comes
                                            ' from derived detail SQL, so conditions on the same
                                            ' table and kind share one exists.
                                            If ParameterGroup Is Nothing Then
                                                ReDim ParameterGroup(0)
                                                If CnnMain.FieldExists(TableName, Parameters(I).Name) Then
                                                    ' The direct form links the detail table to the main
                                                    ' table by FBillID for bills or FID for basic items
                                                    ' and ends in " And ", ready for conditions to be
                                                    ' appended.
                                                    ParameterGroup(0) = TableName & ".And" & vbTab & "exists (select " & Parameters(I).Name & " from " & TableName & " Where " & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & TemplateID & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & " And "
                                                Else
                                                    TempStr = ""
                                                    ' Otherwise the detail SQL comes from the grid
                                                    ' template that updates this table, or failing that
                                                    ' from the item class using it as its SQL table;
                                                    ' bill detail SQL is cut just before the position
                                                    ' FindSQLWhere gives.
                                                    TempDetailSql = CnnMain.GetSingleValue("Select FTemplateID from t_m_ctl_Grid Where FUpdateTableName='" & Replace(TableName, "'", "''") & "'")
                                                    If TempDetailSql <> "" Then
                                                        TempStr = MiriBex.GetBillDetailSQL(TempDetailSql, TableName, True)
                                                        If TempStr <> "" Then
                                                            TempStr = Left(TempStr, FindSQLWhere(TempStr) - 1)
                                                        End If
                                                    Else
                                                        TempDetailSql = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
                                                        If TempDetailSql <> "" Then
                                                            TempStr = EasyBase.GetBasicSQL(TempDetailSql, True)
                                                        End If
                                                    End If
                                                    If TempStr <> "" Then
                                                        ' The link condition sits inside the derived query,
                                                        ' which is aliased by the table name so that
                                                        ' appended conditions can use the same prefix.
                                                        ParameterGroup(0) = TableName & ".Where" & vbTab & "exists (select " & Parameters(I).Name & " from (" & TempStr & " Where " & _
                                                            TableName & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & TemplateID & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & ") " & TableName & " Where "
                                                    End If
                                                End If
                                                ' When no detail SQL was found, entry 0 stays empty,
                                                ' P1 stays -1 and this condition falls back to the
                                                ' main Where.
                                                If ParameterGroup(0) <> "" Then P1 = 0
                                            Else
                                                ' Later parameters search for an existing entry with
                                                ' the matching key kind, chosen by FieldExists just
                                                ' as for the first entry.
                                                If CnnMain.FieldExists(TableName, Parameters(I).Name) Then
                                                    For MinF = 0 To ParameterGroup.Length - 1
                                                        If LCase(TableName) & ".and" = LCase(GetSubString(ParameterGroup(MinF), vbTab, 1)) Then
                                                            P1 = MinF
                                                            Exit For
                                                        End If
                                                    Next
                                                Else
                                                    For MinF = 0 To ParameterGroup.Length - 1
                                                        If LCase(TableName) & ".where" = LCase(GetSubString(ParameterGroup(MinF), vbTab, 1)) Then
                                                            P1 = MinF
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                ' With no matching entry the array grows by one; if
                                                ' no detail SQL is found, P1 goes back to -1 and the
                                                ' new slot stays empty.
                                                If P1 = -1 Then
                                                    ReDim Preserve ParameterGroup(ParameterGroup.Length)
                                                    P1 = ParameterGroup.Length - 1
                                                    If CnnMain.FieldExists(TableName, Parameters(I).Name) Then
                                                        ParameterGroup(P1) = TableName & ".And" & vbTab & "exists (select " & Parameters(I).Name & " from " & TableName & " Where " & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & TemplateID & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & " And "
                                                    Else
                                                        TempStr = ""
                                                        TempDetailSql = CnnMain.GetSingleValue("Select FTemplateID from t_m_ctl_Grid Where FUpdateTableName='" & Replace(TableName, "'", "''") & "'")
                                                        If TempDetailSql <> "" Then
                                                            TempStr = MiriBex.GetBillDetailSQL(TempDetailSql, TableName, True)
                                                            If TempStr <> "" Then
                                                                TempStr = Left(TempStr, FindSQLWhere(TempStr) - 1)
                                                            End If
                                                        Else
                                                            TempDetailSql = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
                                                            If TempDetailSql <> "" Then
                                                                TempStr = EasyBase.GetBasicSQL(TempDetailSql, True)
                                                            End If
                                                        End If
                                                        If TempStr <> "" Then
                                                            ParameterGroup(P1) = TableName & ".Where" & vbTab & "exists (select " & Parameters(I).Name & " from (" & TempStr & " Where " & _
                                                                TableName & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & TemplateID & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & ") " & TableName & " Where "
                                                        Else
                                                            P1 = -1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' The same three text forms as the Having path are written, either to
                            ' the main Where or appended to the chosen group entry.
                            If InStr(Parameters(I).Operator, "包括") = 0 Then
                                If InStr(Parameters(I).Operator, "相似") > 0 AndAlso InStr(1, Parameters(I).InputValue, "%") = 0 Then
                                    If P1 = -1 Then
                                        WhereStringParameter = WhereStringParameter & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & ParaSplit & "%" & ParaValue & "%" & ParaSplit & " And "
                                    Else
                                        ParameterGroup(P1) = ParameterGroup(P1) & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & ParaSplit & "%" & ParaValue & "%" & ParaSplit & " And "
                                    End If
                                Else
                                    If P1 = -1 Then
                                        WhereStringParameter = WhereStringParameter & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & ParaSplit & ParaValue & ParaSplit & " And "
                                    Else
                                        ParameterGroup(P1) = ParameterGroup(P1) & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & ParaSplit & ParaValue & ParaSplit & " And "
                                    End If
                                End If
                            Else
                                If P1 = -1 Then
                                    WhereStringParameter = WhereStringParameter & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & "(" & ParaSplit & ParaValue & ParaSplit & ") And "
                                Else
                                    ParameterGroup(P1) = ParameterGroup(P1) & Trim(Parameters(I).Name) & GetOperater(Parameters(I).Operator) & "(" & ParaSplit & ParaValue & ParaSplit & ") And "
                                End If
                            End If
                        End If
                    End If
                End If
                ' The description lists visible, non-blank parameters as caption, localized
                ' operator and Descript, with Descript in parentheses for In, each followed by the
                ' localized joiner.
                If Parameters(I).Visible = True Then
                    If Not Trim(CType(Parameters(I).InputValue, String)) = "" Then
                        WhereDepictionParameter = WhereDepictionParameter & Parameters(I).Caption & " " & GetLanguageOperator(Parameters(I).Operator) & " " & IIf(InStr(Parameters(I).Operator, "包括") = 0, "", "(") & Parameters(I).Descript & IIf(InStr(Parameters(I).Operator, "包括") = 0, "", ")") & " " & _
                                EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " "
                    End If
                End If
            End If
            e = Nothing
        Next I
        ' Each condition ends in " And ", which is five characters, so "A=1 And B=2 And " becomes
        ' "A=1 And B=2".
        If Len(WhereStringParameter) >= 5 Then
            WhereStringParameter = Left(WhereStringParameter, Len(WhereStringParameter) - 5)
        End If
        If ParameterGroup Is Nothing = False Then
            ' Each group's text after the tab loses its trailing " And " and gains ")" to close
            ' the exists, so "exists (select F from T Where FBillID=M.FBillID And T.F=1 And " ends
            ' as "...And T.F=1)". Groups join the main Where with " And ".
            For I = 0 To ParameterGroup.Length - 1
                TempStr = GetSubString(ParameterGroup(I), vbTab, 2)
                If Len(TempStr) >= 5 Then WhereStringParameter = WhereStringParameter & IIf(WhereStringParameter <> "", " And ", "") & Left(TempStr, Len(TempStr) - 5) & ")"
            Next
        End If
        If Len(HavingStringParameter) >= 5 Then
            HavingStringParameter = Left(HavingStringParameter, Len(HavingStringParameter) - 5)
        End If
        ' The trailing joiner is its length plus the two spaces around it, so with the default 并且
        ' four characters are removed.
        If Len(WhereDepictionParameter) >= Len(EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且")) + 2 Then
            WhereDepictionParameter = Left(WhereDepictionParameter, Len(WhereDepictionParameter) - Len(EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且")) - 2)
        End If
        ' When a format is given, the built description is replaced. Visible, non-blank parameters
        ' that the format did not explain, as recorded in ExplainedDescParameter, are appended,
        ' each preceded by the joiner.
        If FilterParaDescFormat <> "" Then
            Dim ExplainedDescParameter As Collection = New Collection
            WhereDepictionParameter = ExplainParameterInDescString(FilterParaDescFormat, Parameters, False, QueryID, QueryType, ExplainedDescParameter)
            For Each tParameter In Parameters
                If tParameter.Visible = True Then
                    If Not Trim(CType(tParameter.InputValue, String)) = "" Then
                        If ExplainedDescParameter.Contains(tParameter.Name) = False Then
                            tFilterParaDesc = tFilterParaDesc & " " & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " " & Trim(tParameter.Caption) & " " & GetLanguageOperator(tParameter.Operator) & " " & IIf(InStr(tParameter.Operator, "包括") = 0, "", "(") & Trim(tParameter.Descript) & IIf(InStr(tParameter.Operator, "包括") = 0, "", ")")
                        End If
                    End If
                End If
            Next
            WhereDepictionParameter = WhereDepictionParameter & tFilterParaDesc
            ExplainedDescParameter = Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the stored Chinese operator unchanged in the default language and otherwise looks up
    ''' the localized text by key; outside the default language, an operator not listed here gives
    ''' Nothing.
    ''' </summary>
    Public Function GetLanguageOperator(ByVal OperatorValue As String) As String
        If EasyUser.IsDefaultLanguage Then
            Return OperatorValue
        Else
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
        End If
    End Function

    ''' <summary>
    ''' Loads the values saved under project ProjName into Parameters and returns whatever
    ''' GetParametersFilter builds from them, which also fills the ByRef Where and Having outputs.
    ''' </summary>
    Public Function SetParametersForProj(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal AttachFilterID As String, ByVal ProjName As String, ByRef Parameters As ParameterCollection, ByVal FilterParaDescFormat As String, ByRef ParaFilterSQLWhere As String, ByRef ParaFilterSQLHaving As String) As String
        Dim I As Integer
        Dim tDT As DataTable
        ' A Nothing collection is built by SetInitParameter; if that yields no parameters,
        ' Parameters becomes Nothing and the function returns Nothing without touching the ByRef
        ' SQL outputs.
        If Parameters Is Nothing Then
            Parameters = New ParameterCollection
            SetInitParameter(QueryID, QueryType, Parameters, Nothing, Nothing, Nothing, Nothing, ParameterTypeEnum.Report)
            If Parameters.Count = 0 Then
                Parameters = Nothing
                Exit Function
            End If
        Else
            ' Existing parameters are cleared first, so any parameter without a saved row ends up
            ' empty rather than keeping old input.
            For I = 0 To Parameters.Count - 1
                With Parameters.Item(I)
                    .InputValue = Nothing
                    .Value = Nothing
                    .Descript = Nothing
                End With
            Next
        End If
        ' The filter key is "e-", the numeric QueryType, "-" and QueryID, plus "-" and
        ' AttachFilterID when one is given; only rows with FGridID -1 are read, in FIndex order.
        tDT = CnnMain.GetDataTable("Select * from t_filterprojDetail Where FFilterID='e-" & CType(QueryType, Integer) & "-" & Replace(QueryID, "'", "''") & IIf(AttachFilterID = "", "", "-" & Replace(AttachFilterID, "'", "''")) & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FGridID=-1 Order by FIndex")
        For I = 0 To tDT.Rows.Count - 1
            ' Rows match parameters by position, so row k fills parameter k and any rows beyond
            ' the parameter count are ignored.
            If I < Parameters.Count Then
                Parameters(I).Value = tDT.Rows(I).Item("FReturnValue")
                Parameters(I).InputValue = tDT.Rows(I).Item("FInputValue")
                Parameters(I).Descript = tDT.Rows(I).Item("FDescriptValue")
                Parameters(I).Operator = tDT.Rows(I).Item("FOperater")
            End If
        Next
        tDT.Dispose()
        tDT = Nothing
        Return GetParametersFilter(Parameters, FilterParaDescFormat, ParaFilterSQLWhere, ParaFilterSQLHaving)
    End Function

End Module
