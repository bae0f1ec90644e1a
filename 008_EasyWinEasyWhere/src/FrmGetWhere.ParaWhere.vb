Option Strict Off
Option Explicit On

Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Turns the rows of a condition grid into three texts: a SQL WHERE fragment, a HAVING fragment
    ''' for aggregate columns, and a readable description. First it rejects a blank required row.
    ''' Then, for each row, it copies the grid values into the row's Parameters entry and asks
    ''' ModMain.IEventHandler whether to exclude it. Rows that are kept and have input add a
    ''' condition either to the main WHERE, to HAVING, or to a per-table exists subquery, and
    ''' visible ones also add a description clause. The ByRef outputs are appended to and never
    ''' cleared, so callers should pass them empty.
    ''' </summary>
    Public Function BuildSQLParaWhere(ByVal Grid As EasyGrid, ByRef WhereStringParameter As String, ByRef WhereDepictionParameter As String, ByRef HavingStringParameter As String) As Boolean
        '----------------------------------------------------------
        '生成SQL参数条件串
        '---------------------------------------------------------
        Dim TableNameString() As String
        ' TableNameString holds one entry per detail table, as "Table.And" or "Table.Where", a
        ' tab, then an open exists subquery that rows keep extending. IndeNo points at the entry
        ' that takes the current row, and is -1 for the main WHERE.
        Dim TableNameStringKeep, TableName, TableName1, KeyID As String
        Dim i, IndeNo, tableNameIndex As Integer
        Dim strValuePart As String
        Dim Str2 As String
        Dim StrParameter As String
        '调用回调 SetParameterExclude

        Dim TempSetParameterExcludeEventArgs As EventHandler.SetParameterExcludeEventArgs


        ' Required rows of DataType 1 to 4 with blank input stop the method before any output is
        ' touched. The user gets a message and the grid scrolls to the row. Required rows of other
        ' data types are not checked here.
        For i = 0 To Grid.Rows.Count - 1
            If Grid.Item(i, "MustInput") = 1 Then
                Select Case Grid.Item(i, "DataType")
                    Case 1, 2, 3, 4
                        If Trim(Grid.Item(i, "InputValue")) = "" Then
                            MsgBox(Grid.ItemDisplay(i, "Item") & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt13", "不可空！"), MsgBoxStyle.Information, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Grid.ScrollToRow(i)
                            Return False
                        End If
                    Case Else
                End Select
            End If
        Next i

        ' Parameters is indexed by grid row, so it must have at least as many entries as the grid
        ' has rows. Each entry is filled even if the event below later excludes the row.
        For i = 0 To Grid.Rows.Count - 1
            Parameters(i).Operator = Grid.Item(i, "Operater")
            Parameters(i).InputValue = Grid.Item(i, "InputValue")
            Select Case Grid.Item(i, "DataType")



                ' Types 1 and 3 keep ReturnValue as text and wrap it in single quotes. An operator
                ' containing "包括" leaves it unquoted, because the value is then put in parentheses
                ' as a list.
                Case 1, 3
                    Parameters(i).Value = Grid.Item(i, "ReturnValue")
                    If InStr(Grid.Item(i, "Operater"), "包括") = 0 Then StrParameter = "'" Else StrParameter = ""
                ' Types 2 and 4 are converted with Val, so non-numeric text becomes 0. With a "包括"
                ' operator the raw list text is kept instead. The value is never quoted.
                Case 2, 4
                    If InStr(Grid.Item(i, "Operater"), "包括") = 0 Then
                        Parameters(i).Value = Val(Grid.Item(i, "ReturnValue"))
                    Else
                        Parameters(i).Value = Grid.Item(i, "ReturnValue")
                    End If
                    StrParameter = ""
                ' Both branches store the same raw ReturnValue, unquoted.
                Case Else
                    If InStr(Grid.Item(i, "Operater"), "包括") = 0 Then
                        Parameters(i).Value = Grid.Item(i, "ReturnValue")
                    Else
                        Parameters(i).Value = Grid.Item(i, "ReturnValue")
                    End If
                    StrParameter = ""
            End Select


            Parameters(i).Descript = Grid.Item(i, "DescriptValue")
            '回调 OnSetParameterExclude
            TempSetParameterExcludeEventArgs = New EventHandler.SetParameterExcludeEventArgs

            ' The handler gets the query identity, the whole Parameters array and the current name
            ' and value. It may set Exclude to drop this row from the SQL and from the
            ' description.
            TempSetParameterExcludeEventArgs._QueryID = Me.AppendQueryID
            TempSetParameterExcludeEventArgs._QueryType = Me.AppendQueryType
            TempSetParameterExcludeEventArgs._Parameters = Me.Parameters
            TempSetParameterExcludeEventArgs._ParameterName = Grid.Item(i, "ParaName")
            TempSetParameterExcludeEventArgs._ParameterValue = Parameters(i).Value
            ModMain.IEventHandler._SetParameterExclude(TempSetParameterExcludeEventArgs)
            If TempSetParameterExcludeEventArgs.Exclude = False Then
                ' Only rows with input add SQL. Rows whose parameter name starts with "@" are
                ' skipped here but can still be described below.
                If Trim(Grid.Item(i, "InputValue")) <> "" AndAlso Microsoft.VisualBasic.Left(Parameters(i).Name, 1) <> "@" Then
                    ' Quoted values go through SQLEncode before being wrapped in quotes. Unquoted
                    ' numbers and lists are used as they are.
                    If StrParameter = "" Then
                        strValuePart = Parameters(i).Value
                    Else
                        strValuePart = SQLEncode(Parameters(i).Value)
                    End If
                    ' A column name that contains sum(, avg( or count(, in any case, is an
                    ' aggregate, so its condition goes to HAVING rather than WHERE.
                    If InStr(LCase(Grid.Item(i, "ParaName")), "sum(") > 0 Or _
                        InStr(LCase(Grid.Item(i, "ParaName")), "avg(") > 0 Or InStr(LCase(Grid.Item(i, "ParaName")), "count(") > 0 Then
                        If InStr(Grid.Item(i, "Operater"), "包括") = 0 Then
                            ' A "相似" operator whose input has no % gets % on both sides. For
                            ' example, input abc on a text row yields 'name' + operator + '%abc%'
                            ' + " And ".
                            If InStr(Grid.Item(i, "Operater"), "相似") > 0 AndAlso InStr(1, Grid.Item(i, "InputValue"), "%") = 0 Then
                                HavingStringParameter = HavingStringParameter & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & StrParameter & "%" & strValuePart & "%" & StrParameter & " And "
                            Else
                                HavingStringParameter = HavingStringParameter & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & StrParameter & strValuePart & StrParameter & " And "
                            End If
                        Else
                            HavingStringParameter = HavingStringParameter & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & "(" & StrParameter & strValuePart & StrParameter & ") And "
                        End If
                    Else
                        ' Nothing below this point uses the HAVING text. A row goes to the main
                        ' WHERE unless a detail-table entry is found or built for it.
                        IndeNo = -1
                        ' Only BillBase and Basic queries split qualified names. Here the table
                        ' part of "Table.Field" is compared with the main table read from t_m_form
                        ' or t_ItemClass.
                        If QueryType = QueryTypeEnum.BillBase OrElse QueryType = QueryTypeEnum.Basic Then
                            tableNameIndex = InStr(Grid.Item(i, "ParaName"), ".")
                            If tableNameIndex > 0 Then
                                TableName = Microsoft.VisualBasic.Left(Grid.Item(i, "ParaName"), tableNameIndex - 1)
                                If QueryType = QueryTypeEnum.BillBase Then
                                    TableName1 = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & Replace(QueryID, "'", "''") & "'")
                                ElseIf QueryType = QueryTypeEnum.Basic Then
                                    TableName1 = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(QueryID, "'", "''") & "'")
                                End If
                                If LCase(TableName) <> LCase(TableName1) Then
                                    ' Another table is treated as a detail table only when a grid
                                    ' on this template, with FClass 0 for BillBase and 1 for
                                    ' Basic, updates that table. Otherwise the condition stays in
                                    ' the main WHERE.
                                    If CnnMain.GetSingleValue("Select count(*) from t_m_ctl_grid a inner join t_m_form b on a.FTemplateID=b.FTemplateID Where a.FTemplateID='" & Replace(QueryID, "'", "''") & "' And b.FClass=" & IIf(QueryType = QueryTypeEnum.BillBase, 0, 1) & " And a.FUpdateTableName='" & Replace(TableName, "'", "''") & "'") > 0 Then
                                        If TableNameString Is Nothing Then
                                            ReDim TableNameString(0)
                                            ' If the field is found on the table, the subquery
                                            ' reads the table directly and joins it on FBillID or
                                            ' FID. This entry is tagged ".And".
                                            If CnnMain.FieldExists(TableName, Grid.Item(i, "ParaName")) Then
                                                TableNameString(0) = TableName & ".And" & vbTab & "exists (select " & Grid.Item(i, "ParaName") & " from " & TableName & " Where " & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & TableName1 & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & " And "

                                            Else
                                                TableNameStringKeep = ""
                                                ' Otherwise the table's own query is rebuilt: first
                                                ' as a bill detail, through its grid template, cut
                                                ' just before its WHERE by FindSQLWhere. Failing
                                                ' that, it is rebuilt as a basic item class through
                                                ' GetBasicSQL.
                                                KeyID = CnnMain.GetSingleValue("Select FTemplateID from t_m_ctl_Grid Where FUpdateTableName='" & Replace(TableName, "'", "''") & "'")
                                                If KeyID <> "" Then
                                                    TableNameStringKeep = ModMain.MiriBex.GetBillDetailSQL(KeyID, TableName, True)
                                                    If TableNameStringKeep <> "" Then
                                                        TableNameStringKeep = Microsoft.VisualBasic.Left(TableNameStringKeep, ModMain.FindSQLWhere(TableNameStringKeep) - 1)
                                                    End If
                                                Else
                                                    KeyID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
                                                    If KeyID <> "" Then
                                                        TableNameStringKeep = ModMain.EasyBase.GetBasicSQL(KeyID, True)
                                                    End If
                                                End If
                                                If TableNameStringKeep <> "" Then
                                                    ' The rebuilt query becomes a derived table aliased
                                                    ' with the table's name, linked to the main table by
                                                    ' key. It is tagged ".Where" so that later rows from
                                                    ' the same table reuse it.
                                                    TableNameString(0) = TableName & ".Where" & vbTab & "exists (select " & Grid.Item(i, "ParaName") & " from (" & TableNameStringKeep & " Where " & TableName & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & TableName1 & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & ") " & TableName & " Where "
                                                End If


                                            End If
                                            ' If no subquery could be built, the array is dropped
                                            ' again. This keeps the final loop from reading an
                                            ' empty entry, and the row falls back to the main
                                            ' WHERE.
                                            If TableNameString(0) <> "" Then
                                                IndeNo = 0
                                            Else
                                                TableNameString = Nothing
                                            End If
                                        Else
                                            If CnnMain.FieldExists(TableName, Grid.Item(i, "ParaName")) Then
                                                ' The same table can appear twice, once tagged
                                                ' ".And" and once ".Where". The tag is chosen by the
                                                ' same FieldExists test, and the match ignores case.
                                                For tableNameIndex = 0 To TableNameString.Length - 1
                                                    If LCase(TableName) & ".and" = LCase(GetSubString(TableNameString(tableNameIndex), vbTab, 1)) Then
                                                        IndeNo = tableNameIndex
                                                        Exit For
                                                    End If
                                                Next tableNameIndex
                                            Else
                                                For tableNameIndex = 0 To TableNameString.Length - 1
                                                    If LCase(TableName) & ".where" = LCase(GetSubString(TableNameString(tableNameIndex), vbTab, 1)) Then
                                                        IndeNo = tableNameIndex
                                                        Exit For
                                                    End If
                                                Next tableNameIndex

                                            End If
                                            If IndeNo = -1 Then
                                                ' This adds one empty slot at the end for a table
                                                ' not yet seen. For example, with 2 entries it grows
                                                ' to 3, and IndeNo becomes 2.
                                                ReDim Preserve TableNameString(TableNameString.Length)
                                                IndeNo = TableNameString.Length - 1
                                                If CnnMain.FieldExists(TableName, Grid.Item(i, "ParaName")) Then
                                                    TableNameString(IndeNo) = TableName & ".And" & vbTab & _
                                                    "exists (select " & Grid.Item(i, "ParaName") & " from " & TableName & " Where " & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & _
                                                    TableName1 & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & " And "
                                                Else
                                                    TableNameStringKeep = ""
                                                    KeyID = CnnMain.GetSingleValue("Select FTemplateID from t_m_ctl_Grid Where FUpdateTableName='" & Replace(TableName, "'", "''") & "'")
                                                    If KeyID <> "" Then
                                                        TableNameStringKeep = ModMain.MiriBex.GetBillDetailSQL(KeyID, TableName, True)
                                                        If TableNameStringKeep <> "" Then
                                                            TableNameStringKeep = Microsoft.VisualBasic.Left(TableNameStringKeep, ModMain.FindSQLWhere(TableNameStringKeep) - 1)
                                                        End If
                                                    Else
                                                        KeyID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
                                                        If KeyID <> "" Then
                                                            TableNameStringKeep = ModMain.EasyBase.GetBasicSQL(KeyID, True)
                                                        End If
                                                    End If
                                                    If TableNameStringKeep <> "" Then
                                                        TableNameString(IndeNo) = TableName & ".Where" & vbTab & _
                                                        "exists (select " & Grid.Item(i, "ParaName") & " from (" & TableNameStringKeep & " Where " & _
                                                        TableName & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & "=" & _
                                                        TableName1 & "." & IIf(QueryType = QueryTypeEnum.BillBase, "FBillID", "FID") & ") " & TableName & " Where "
                                                    Else
                                                        ' No subquery could be built, so the new slot is
                                                        ' removed. The array goes back to its previous
                                                        ' length, and the row uses the main WHERE.
                                                        ReDim Preserve TableNameString(IndeNo - 1)
                                                        IndeNo = -1
                                                    End If


                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The same three shapes used for HAVING apply here: a plain comparison, a
                        ' "相似" with added %, or a parenthesised list for "包括". The target is
                        ' either the main WHERE or the open subquery at IndeNo.
                        If InStr(Grid.Item(i, "Operater"), "包括") = 0 Then
                            If InStr(Grid.Item(i, "Operater"), "相似") > 0 AndAlso InStr(1, Grid.Item(i, "InputValue"), "%") = 0 Then
                                If IndeNo = -1 Then
                                    WhereStringParameter = WhereStringParameter & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & StrParameter & "%" & strValuePart & "%" & StrParameter & " And "
                                Else
                                    TableNameString(IndeNo) = TableNameString(IndeNo) & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & StrParameter & "%" & strValuePart & "%" & StrParameter & " And "
                                End If
                            Else
                                If IndeNo = -1 Then
                                    WhereStringParameter = WhereStringParameter & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & StrParameter & strValuePart & StrParameter & " And "
                                Else
                                    TableNameString(IndeNo) = TableNameString(IndeNo) & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & StrParameter & strValuePart & StrParameter & " And "

                                End If

                            End If
                        Else
                            If IndeNo = -1 Then
                                WhereStringParameter = WhereStringParameter & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & "(" & StrParameter & strValuePart & StrParameter & ") And "
                            Else
                                TableNameString(IndeNo) = TableNameString(IndeNo) & Trim(Grid.Item(i, "ParaName")) & ModMain.GetOperater(Grid.Item(i, "Operater")) & "(" & StrParameter & strValuePart & StrParameter & ") And "

                            End If

                        End If
                    End If

                End If

                ' Hidden rows still filter but are not described. Each clause ends with " 并且 ",
                ' which is trimmed after the loop.
                If Grid.Rows(i).Visible Then
                    If Trim(Grid.Item(i, "InputValue")) <> "" Then

                        WhereDepictionParameter = WhereDepictionParameter & Trim(Grid.ItemDisplay(i, "Item")) & " " _
                        & Grid.Item(i, "Operater") & " " _
                        & IIf(InStr(Grid.Item(i, "Operater"), "包括") = 0, "", "(") _
                        & Trim(Grid.Item(i, "DescriptValue")) _
                        & IIf(InStr(Grid.Item(i, "Operater"), "包括") = 0, "", ")") & " 并且 "
                    End If
                End If
            End If
            ' A fresh event argument is created for every row, so one row's Exclude never carries
            ' over to the next.
            TempSetParameterExcludeEventArgs = Nothing
        Next i


        ' This removes the trailing " And " (5 characters). For example, "a='1' And b=2 And "
        ' becomes "a='1' And b=2".
        If Len(WhereStringParameter) >= 5 Then WhereStringParameter = Microsoft.VisualBasic.Left(WhereStringParameter, Len(WhereStringParameter) - 5)
        If Not TableNameString Is Nothing Then
            For i = 0 To TableNameString.Length - 1
                ' Only the part after the tab is used, the open subquery. Its trailing " And " is
                ' removed and the subquery is closed with ")". Each entry always has at least one
                ' condition, because it is created only for a row that then appends one.
                Str2 = GetSubString(TableNameString(i), vbTab, 2)
                WhereStringParameter = WhereStringParameter & IIf(WhereStringParameter <> "", " And ", "") & Microsoft.VisualBasic.Left(Str2, Len(Str2) - 5) & ")"
            Next i
        End If
        ' HAVING is trimmed the same way and gets no subqueries.
        If Len(HavingStringParameter) >= 5 Then HavingStringParameter = Microsoft.VisualBasic.Left(HavingStringParameter, Len(HavingStringParameter) - 5)

        ' " 并且 " is 4 characters, so this removes exactly the last joiner.
        If Len(WhereDepictionParameter) >= 4 Then WhereDepictionParameter = Microsoft.VisualBasic.Left(WhereDepictionParameter, Len(WhereDepictionParameter) - 4)

        ' With a description format set, the text built above is discarded and replaced by the
        ' formatted one. ExplainParameterInDescString fills DescCol with the names it already
        ' used. Visible rows with input that are not in it are appended with the localized joiner,
        ' using the displayed operator text.
        If FilterParaDescFormat <> "" Then
            Dim DescCol As New Collection
            Dim DescString As String
            WhereDepictionParameter = ModMain.ExplainParameterInDescString(FilterParaDescFormat, Parameters, False, Me.AppendQueryID, Me.AppendQueryType, DescCol)
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Visible Then
                    If Trim(Grid.Item(i, "InputValue")) <> "" Then
                        If Not DescCol.Contains(Grid.Item(i, "ParaName")) Then
                            DescString = DescString & " " & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " " _
                            & Trim(Grid.ItemDisplay(i, "Item")) & " " _
                            & Grid.ItemDisplay(i, "Operater") & " " _
                            & IIf(InStr(Grid.Item(i, "Operater"), "包括") = 0, "", "(") _
                            & Trim(Grid.Item(i, "DescriptValue")) _
                            & IIf(InStr(Grid.Item(i, "Operater"), "包括") = 0, "", ")")
                        End If
                    End If
                End If
            Next i
            WhereDepictionParameter = WhereDepictionParameter & DescString
            DescCol = Nothing
        End If

        ' True only means the required-input check passed. Any of the outputs may still be empty.
        Return True
    End Function

End Class
