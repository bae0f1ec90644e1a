Option Strict Off
Option Explicit On

Imports Easy.Win.FC
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase

Partial Module ModMain

	Public UserID As Integer

    ''' <summary>
    ''' Builds two things in one pass over Parameters: the returned human-readable description, and,
    ''' through the ByRef arguments, the SQL WHERE and HAVING conditions joined by " And ". Any text
    ''' the caller already put in those arguments is kept and appended to.
    ''' </summary>
    Public Function GetParametersFilter(ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByRef CustomFilterSQLWhere As String = Nothing, Optional ByRef CustomFilterSQLHaving As String = Nothing) As String
        Dim Ret As String, CI As Parameter
        Dim RetuDescParas As Collection = Nothing
        Dim StrSuffix As String, StrQuoteFlag As String
        Dim CIValue As Object

        ' 拼将用来显示的参数描述部分
        If FilterParaDescFormat <> "" Then
            RetuDescParas = New Collection
            ' When a format is given, the description starts as that format with parameters filled
            ' in. RetuDescParas receives the names it consumed, so the loop below does not
            ' describe them twice.
            Ret = ExplainParameterInDescString(FilterParaDescFormat, Parameters, RetuDescParas:=RetuDescParas)
        End If

        ' 拼将用来筛选记录的参数条件部分
        For	Each CI In Parameters
            ' Parameters that are hidden or have no input are skipped entirely, in both the SQL
            ' and the description.
            If CI.Visible AndAlso CStr(CI.InputValue) <> "" Then
                ' Names starting with @ add nothing to the SQL conditions, but they can still be
                ' described below.
                If Left(CI.Name, 1) <> "@" Then
                    ' 先计算每一种数据类型公用的值
                    StrQuoteFlag = ""
                    ' "包括" operators get no quotes, and the value is wrapped in parentheses
                    ' instead. Otherwise only Date and String values are quoted.
                    If InStr(CI.Operator, "包括") = 0 Then
                        StrQuoteFlag = CStr(IIf(CI.DataType = FieldType.Date Or CI.DataType = FieldType.String, "'", ""))
                    End If
                    StrSuffix = ""
                    ' For example, operator 相似 with the string value ab gives '%ab%' after the
                    ' operator text. A value that already contains % is left as typed.
                    If InStr(CI.Operator, "相似") > 0 AndAlso InStr(CI.Value, "%") = 0 Then StrSuffix = "%"
                    CIValue = CI.Value
                    If StrQuoteFlag = "'" Then CIValue = Replace(CStr(CI.Value), "'", "''")
                    ' 把Order中参数的处理放在最前面，可以避免判定参数时出现错误，因为参数名可能重乎，如：
                    '   NO_ 出现在PK_BJTZXMLY_NO_中
                    If InStr(LCase(CI.Name), "sum(") > 0 Or InStr(LCase(CI.Name), "avg(") > 0 Or InStr(LCase(CI.Name), "count(") > 0 Then
                        CustomFilterSQLHaving = CustomFilterSQLHaving & IIf(CustomFilterSQLHaving <> "", " And ", "") & Trim(CI.Name) & GetOperater(CI.Operator) & IIf(InStr(CI.Operator, "包括") = 0, "", "(") & StrQuoteFlag & StrSuffix & CIValue & StrSuffix & StrQuoteFlag & IIf(InStr(CI.Operator, "包括") = 0, "", ")")
                    Else
                        ' Each condition is the trimmed name, GetOperater's text for the operator,
                        ' then the optional parenthesis, quote and % around the value.
                        CustomFilterSQLWhere = CustomFilterSQLWhere & IIf(CustomFilterSQLWhere <> "", " And ", "") & Trim(CI.Name) & GetOperater(CI.Operator) & IIf(InStr(CI.Operator, "包括") = 0, "", "(") & StrQuoteFlag & StrSuffix & CIValue & StrSuffix & StrQuoteFlag & IIf(InStr(CI.Operator, "包括") = 0, "", ")")
                    End If
                End If
                ' 对于存储过程参数的处理
                ' 检查是否需要拼将用来显示的参数描述部分
                If RetuDescParas Is Nothing OrElse (Not RetuDescParas Is Nothing AndAlso Not RetuDescParas.Contains(CI.Name)) Then
                    Ret = Ret & IIf(Ret <> "", " 并且 ", "") & Trim(CI.Caption) & " " & CI.Operator & " " & IIf(InStr(CI.Operator, "包括") = 0, "", "(") & Trim(CI.Descript) & IIf(InStr(CI.Operator, "包括") = 0, "", ")")
                End If
            End If
        Next
        RetuDescParas = Nothing
        Return Ret
    End Function

    ' 用途：显示默认初始筛选条件
    Public Function BuildInitFilter(ByVal Filter As String) As String
        Dim I As Integer, J As Integer
        Dim C As Char, VarName As String, VarValue As String
        I = InStr(Filter, "@")
        Do While I > 0
            ' A name runs from @ up to the first quote, space, ")" or ","; with none of these, it
            ' runs to the end of the text. For "FDate>=@Start and", the name is @Start.
            For J = I To Len(Filter)
                C = CChar(Mid(Filter, J, 1))
                If C = "'" Then
                    Exit For
                ElseIf C = " " Then
                    Exit For
                ElseIf C = ")" Then
                    '2004-1-10 使新增单据能识别JE3Level内的参数
                    Exit For
                ElseIf C = "," Then
                    '2004-12-2 使新增单据能继续解析后面的其它参数
                    Exit For
                End If
            Next
            J = J - 1
            If J = I Then
                ' 不是参数，而是@符号
                MsgBox("缺少变量名称，请在初始默认筛选条件语句中指定变量名称，如@VarName。", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "提示")
                VarValue = ""
                I = I + 1
            Else
                VarName = Mid(Filter, I, J - I + 1)
                Select Case LCase(VarName)
                    Case "@@loginuserid"
                        VarValue = CStr(UserID)
                    Case Else
                        VarValue = GetDefaultValue(CnnMain, VarName, FieldType.Date)
                End Select
                Filter = Left(Filter, I - 1) & VarValue & Mid(Filter, J + 1)
            End If
            ' Searching resumes just after the inserted value, so an @ inside a substituted value
            ' is not expanded again.
            I = InStr(I + Len(VarValue), Filter, "@")
        Loop
        Return Filter
    End Function

    ' 用途：解释SQL语句中的参数
    ' 参数：SQL - 中信单调制SQL查询语句
    '       Parameters - 中信单调制SQL查语句中的参数，过渡饥
    ' 返回：ExplainParameterInSQLString - 替换好的SQL语句
    Public Function ExplainParameterInSQLString(ByVal SQL As String, ByVal Parameters As ParameterCollection) As String
        Dim J As Integer
        Dim C As Char
        Dim StratIndex As Integer, ParameterName As String
        StratIndex = InStr(SQL, "@")
        Do While StratIndex > 0
            For J = StratIndex To Len(SQL)
                C = CChar(Mid(SQL, J, 1))
                If C = "'" Then
                    Exit For
                ElseIf C = " " Then
                    Exit For
                ElseIf C = ")" Then
                    '2004-1-10 使新增单据能识别JE3Level内的参数
                    Exit For
                ElseIf C = "," Then
                    '2004-12-2 使新增单据能继续解析后面的其它参数
                    Exit For
                End If
            Next
            J = J - 1
            If J > StratIndex Then
                ParameterName = Mid(SQL, StratIndex, J - StratIndex + 1)
                ' After a substitution StratIndex is not advanced, so the next pass reads from the
                ' start of the inserted text. Only when that text does not form a known name does
                ' the search move on to the next @.
                If Parameters.IndexOf(ParameterName) >= 0 Then
                    ' 2003-5-21 删除形成的01=01条件
                    Select Case LCase(ParameterName)
                        Case "@basicfilter", "@customfilter"
                            ' An empty basic or custom filter becomes 1=1, so "Where @BasicFilter
                            ' And x" still reads "Where 1=1 And x".
                            If Parameters(ParameterName).Value = "" Then
                                SQL = Left(SQL, StratIndex - 1) & "1=1" & Mid(SQL, J + 1)
                            Else
                                SQL = CStr(Left(SQL, StratIndex - 1) & Parameters(ParameterName).Value & Mid(SQL, J + 1))
                            End If
                        Case Else
                            ' @@ values are inserted as raw text, whatever their type.
                            If Left(ParameterName, 2) = "@@" Then
                                SQL = CStr(Left(SQL, StratIndex - 1) & Parameters(ParameterName).Value & Mid(SQL, J + 1))
                            Else
                                Select Case Parameters(ParameterName).DataType
                                    Case FieldType.Date, FieldType.String
                                        ' Dates and strings are quoted with inner quotes doubled,
                                        ' so O'Neil becomes 'O''Neil'. Numeric and boolean values
                                        ' go in unquoted.
                                        SQL = Left(SQL, StratIndex - 1) & "'" & Replace(CStr(Parameters(ParameterName).Value), "'", "''") & "'" & Mid(SQL, J + 1)
                                    Case FieldType.Numeric, FieldType.Numeric
                                        SQL = CStr(Left(SQL, StratIndex - 1) & Parameters(ParameterName).Value & Mid(SQL, J + 1))
                                    Case FieldType.Boolean  '布尔值的特殊处理
                                        SQL = CStr(Left(SQL, StratIndex - 1) & Parameters(ParameterName).Value & Mid(SQL, J + 1))
                                End Select
                            End If
                    End Select
                Else
                    StratIndex = InStr(StratIndex + 1, SQL, "@")
                End If
            Else
                StratIndex = InStr(StratIndex + 1, SQL, "@")
            End If
        Loop
        Return SQL
    End Function

    Public Function ExplainParameterInDescString(ByVal Text As String, ByVal Parameters As ParameterCollection, Optional ByVal DescOnly As Boolean = False, Optional ByVal QueryID As String = Nothing, Optional ByVal QueryType As ParameterTypeEnum = ParameterTypeEnum.Custom, Optional ByRef RetuDescParas As Collection = Nothing) As String
        Dim I As Short, J As Short, K As Short
        Dim C As Char, ParameterName As String
        Dim RetuDescParaArgs As Collection
        Dim Code As String, Description As String
        ' 2004-10-28 增加认定用户是否未使用参数时的判定
        '      增加[ParameterIndex]形式的中文描述的支持，用于易单帮的筛选报表的命令行菜单
        If Parameters Is Nothing Then Return Text
        RetuDescParaArgs = New Microsoft.VisualBasic.Collection
        ' 两种括号[]的处理
        I = InStr(Text, "[")
        Do While I > 0
            J = InStr(I + 1, Text, "]")
            ' An unclosed [ ends the bracket pass, and the rest of the text is left as it is.
            If J = 0 Then Exit Do
            ParameterName = Mid(Text, I + 1, J - I - 1)
            If Parameters.IndexOf(ParameterName) >= 0 Then
                Description = Parameters(ParameterName).Descript

                ' Bill经常用全部参数，为了界面上好看，默认是全部。
                If Parameters(ParameterName).DataType = FieldType.String AndAlso Description = "" Then
                    ' A string parameter with no description is shown as " 全部 ".
                    Description = " 全部 "
                End If

                Text = Left(Text, I - 1) & Description & Mid(Text, J + 1)
                I = InStr(I + Len(Parameters(ParameterName).Descript), Text, "[")
                If Not RetuDescParaArgs.Contains(ParameterName) Then RetuDescParaArgs.Add(ParameterName, ParameterName)
            ElseIf Trim(Str(Val(ParameterName))) = ParameterName Then
                ParameterName = CStr(Val(ParameterName) - 1)
                If CDbl(ParameterName) >= 0 AndAlso CDbl(ParameterName) < Parameters.Count Then
                    Code = Parameters(CInt(ParameterName)).Descript
                    ' Bill经常用全部参数，为了界面上好看，默认是全部。
                    If Parameters(CInt(ParameterName)).DataType = FieldType.String AndAlso Code = "" Then
                        Code = " 全部 "
                    End If
                    Text = Left(Text, I - 1) & Code & Mid(Text, J + 1)
                    I = InStr(I + Len(Parameters(CInt(ParameterName)).Descript), Text, "[")
                    ' The collection item here is the zero-based index text, but the key is the
                    ' parameter's name, which is what Contains checks.
                    If Not RetuDescParaArgs.Contains(Parameters(CInt(ParameterName)).Name) Then RetuDescParaArgs.Add(ParameterName, Parameters(CInt(ParameterName)).Name)
                Else
                    I = InStr(I + 1, Text, "[")
                End If
            Else
                I = InStr(I + 1, Text, "[")
            End If
        Loop
        ' 先处理类似@XX的
        I = InStr(Text, "@")
        Do While I > 0
            For J = I To Len(Text)
                C = CChar(Mid(Text, J, 1))
                If C = "'" Then
                    Exit For
                ElseIf C = " " Then
                    Exit For
                ElseIf C = ")" Then
                    '2004-1-10 使新增单据能识别JE3Level内的参数
                    Exit For
                ElseIf C = "," Then
                    '2004-12-2 使新增单据能继续解析后面的其它参数
                    Exit For
                End If
            Next
            J = J - 1
            If J > I Then
                ParameterName = Mid(Text, I, J - I + 1)
                If Parameters.IndexOf(ParameterName) >= 0 Then
                    Text = Left(Text, I - 1) & Parameters(ParameterName).Descript & Mid(Text, J + 1)
                    I = InStr(I + Len(Parameters(ParameterName).Descript), Text, "@")
                    If Not RetuDescParaArgs.Contains(ParameterName) Then RetuDescParaArgs.Add(ParameterName, ParameterName)
                Else
                    I = InStr(I + 1, Text, "@")
                End If
            Else
                I = InStr(I + 1, Text, "@")
            End If
        Loop
        ' 再处理Parameter.Name类似@XXX_DESCRIPT的
        For K = 0 To Parameters.Count - 1
            If Left(Parameters(K).Name, 1) = "@" Then
                ' Matching is case-insensitive, and only the first occurrence of each name is
                ' replaced.
                I = InStr(LCase(Text), LCase(Parameters(K).Name))
                If I > 0 Then
                    Text = Left(Text, I - 1) & Parameters(K).Descript & Mid(Text, I + Len(Parameters(K).Name))
                    If Not RetuDescParaArgs.Contains(Parameters(K).Name) Then RetuDescParaArgs.Add(Parameters(K).Name, Parameters(K).Name)
                End If
            End If
        Next
        If Not DescOnly Then
            For K = 0 To Parameters.Count - 1
                If Left(Parameters(K).Name, 1) = "@" AndAlso _
                    Parameters(K).Visible AndAlso CStr(Parameters(K).InputValue) <> "" Then   ' 如果没有显示，则也没有用，故不考虑
                    If Not RetuDescParaArgs.Contains(Parameters(K).Name) Then
                        Dim EventArgs_SetParameterExclude As New EventHandler.SetParameterExcludeEventArgs
                        EventArgs_SetParameterExclude._QueryID = QueryID
                        EventArgs_SetParameterExclude._QueryType = QueryType
                        EventArgs_SetParameterExclude._Parameters = Parameters
                        EventArgs_SetParameterExclude._ParameterName = Parameters(K).Name
                        EventArgs_SetParameterExclude._ParameterValue = Parameters(K).Value
                        ' Handlers may set Exclude to keep this parameter out of the description;
                        ' either way its name is recorded below.
                        IEventHandler._SetParameterExclude(EventArgs_SetParameterExclude)
                        If Not EventArgs_SetParameterExclude.Exclude Then
                            Text = Text & " " & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & " " & Parameters(K).Caption & " " & GetLanguageOperator(Parameters(K).Operator) & " " & Parameters(K).Descript
                        End If
                        EventArgs_SetParameterExclude = Nothing
                        If Not RetuDescParaArgs.Contains(Parameters(K).Name) Then
                            RetuDescParaArgs.Add(Parameters(K).Name, Parameters(K).Name)
                        End If
                    End If
                End If
            Next
        End If
        RetuDescParas = RetuDescParaArgs
        RetuDescParaArgs = Nothing
        ' Any @ variables still in the text are filled in by BuildInitFilter, which may show its
        ' missing-name warning.
        Return BuildInitFilter(Text)
    End Function

End Module
