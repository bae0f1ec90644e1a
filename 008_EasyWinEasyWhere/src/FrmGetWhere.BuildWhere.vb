' Turns the rows of a filter-condition grid into SQL WHERE and HAVING fragments plus a readable
' description of the same filter. BuildSQLWhere walks the rows in order. For each row it checks
' the connector, the data type and the value, then builds one SQL piece and one description piece.
' A piece goes to HAVING when its field expression contains an aggregate call, and to WHERE
' otherwise. Two shared helpers check the comma-separated lists used by the 包括 operators. Results
' come back through the ByRef strings, which are only appended to, and any failed check shows a
' localized message box and makes the function return False.
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyUser.ModAllSystemSetting
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex.FrmGetBillTableStruct
Imports System.Data.SqlClient
Imports Easy.Win.FC
Imports C1.Win.C1FlexGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports C1.Win.C1Input
Imports C1.Win.C1Command

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

#Region "按照定制规则分析出合法的SQL语句的Where 部分"
    '函数功能：按照定制规则分析出合法的SQL语句的Where 部分
    '参数说明：BuildWhereString 分析后生成的Where语句
    '返回值 :一个布尔值，表明分析是否成功。值: True 分析成功 False 分析失败
    Private Function BuildSQLWhere(ByVal Grid As EasyGrid, ByRef BuildWhereString As String, ByRef BuildHavingString As String, ByRef BuildWhereDepiction As String) As Boolean
        Dim I As Integer
        Dim StrTemp As String, StrTemp1 As String
        Dim IsExitHaving As Boolean, IsExitWhere As Boolean
        ' The first counter counts rows whose connector opens a bracket and the second counts rows
        ' whose connector closes one; after the loop the two are compared to find unbalanced
        ' brackets.
        Dim GroupOperaterCount As Integer, GroupOperaterCount1 As Integer '处理括弧组数

        GroupOperaterCount = 0 '初始化括弧数
        GroupOperaterCount1 = 0
        ' Rows are handled strictly top to bottom, because each piece is appended to the text
        ' built so far and the connectors and brackets only make sense in grid order.
        For I = 0 To Grid.Rows.Count - 1
            ' A row counts as a condition only when it has a field chosen and that field is not
            ' the 000-无 placeholder; every other row can only add a bracket to the output.
            If Not Trim(Grid.ItemDisplay(I, "Item")) = "" And Not Trim(Grid.Item(I, "Item", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "000-无" Then
                ' The first and last rows are exempt from the connector check, so only condition
                ' rows strictly between them must carry a real connector.
                If I > 0 And I < Grid.Rows.Count - 1 Then  '循环至倒数第二行如果Join为空，或只有“(”，则提示操作员输入错误
                    ' A middle condition row whose connector is empty or a bare bracket has
                    ' nothing to join it to the previous condition, so the whole build stops here.
                    If Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "" Or Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "(" _
                        Or Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = ")" Then
                        MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt1", "输入时缺少连接符") + Chr(13) & _
                               EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt2", "请重输入条件！"), _
                               MsgBoxStyle.Exclamation, _
                               EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        ' Exit Function leaves the Boolean result at its default of False, and any
                        ' text already appended to the ByRef strings stays there.
                        Exit Function
                    End If
                End If
                StrTemp = ""
                StrTemp1 = ""
                '生成Where语名及描述
                Select Case Grid.Item(I, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                    ' Date fields: a filled-in value becomes a quoted comparison, while an empty
                    ' value is allowed only for the equal and not-equal operators, which become
                    ' null tests.
                    Case 3  '如果为日期型
                        If Trim(Grid.Item(I, "InputValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) <> "" Then  '当条件值不为空，构造条件语句
                            ' The check is made on ReturnValue, which is the text that goes into
                            ' the SQL, even though the branch was chosen by looking at InputValue.
                            If Not IsDate(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) Then
                                MsgBox(Grid.ItemDisplay(I, "Item") & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt3", "必须为日期！"), _
                                       MsgBoxStyle.Exclamation, _
                                       EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                ' Moving the grid's current row to the failing row lets the user
                                ' see which condition was rejected.
                                Grid.Row = I
                                Exit Function
                            End If
                            ' The field expression is TableAlias plus a dot when an alias is set,
                            ' then the FieldAlias cell's Tag when it is not empty, else the
                            ' FieldAlias value; for example alias b with value BillDate and an
                            ' empty Tag gives b.BillDate.
                            StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " " & _
                                      IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                      IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & _
                                      GetOperater(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & _
                                      "'" & EasyFC.SQLEncode(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'"
                            ' The description uses the grid's display texts and DescriptValue, so
                            ' it reads in the user's terms rather than as SQL.
                            StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & Grid.ItemDisplay(I, "Operater") & " " & Grid.Item(I, "DescriptValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                        ElseIf Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "等于" Then  '当条件值为空，且操作符为等于，构造条件语句
                            ' With no value and the equal operator, the condition becomes a null
                            ' test such as b.BillDate Is Null.
                            StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " " & _
                                      IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                      IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & " Is Null"
                            StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于") & " " & EasyUser.GetLanguageText("Report.CustomFilter.Null", "空")
                        ElseIf Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "不等于" Then  '当条件值为空，且操作符为不等于，构造条件语句
                            ' For not-equal, Not is placed right after the connector, giving a
                            ' form such as Not b.BillDate Is Null.
                            StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " Not " & _
                                      IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                      IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & " Is Null"
                            StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于") & " " & EasyUser.GetLanguageText("Report.CustomFilter.Null", "空")
                        Else
                            ' An empty date value with any other operator cannot be turned into a
                            ' condition, so the build stops.
                            MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt4", "请输入条件值！如要查询空值，请将操作符设为等于或不等于！"), _
                                   MsgBoxStyle.Exclamation, _
                                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Exit Function
                        End If
                    ' Numeric fields use an ordinary comparison unless the operator text contains
                    ' 包括, in which case the value is a comma-separated list.
                    Case 2  '如果为数值型
                        If InStr(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True), "包括") = 0 Then  '处理一般操作符
                            ' An empty value is allowed here and is compared as 0; only non-empty
                            ' text that is not numeric is rejected.
                            If Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "" And Not IsNumeric(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) Then
                                MsgBox(Grid.ItemDisplay(I, "Item") & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt5", "必须为数字！"), _
                                       MsgBoxStyle.Information, _
                                       EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Grid.Row = I
                                Exit Function
                            Else
                                ' Wrapping the field in IsNull(...,0) makes null rows compare as
                                ' zero. CDbl followed by Str and Trim rewrites the number, so for
                                ' example 5.50 becomes 5.5 and an empty value becomes 0.
                                StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " IsNull(" & _
                                          IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                          IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & ",0)" & _
                                          GetOperater(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & _
                                          Trim(Str(If(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "", 0, CDbl(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)))))
                                ' When InputValue is blank, the description shows the localized
                                ' word for empty instead of DescriptValue.
                                StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & Grid.ItemDisplay(I, "Operater") & " " & _
                                           IIf(Not Trim(Grid.Item(I, "InputValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "", Grid.Item(I, "DescriptValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True), EasyUser.GetLanguageText("Report.CustomFilter.Null", "空"))
                            End If
                        Else
                            ' An inclusion operator needs at least one list item, so an empty
                            ' value stops the build.
                            If Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "" Then
                                MsgBox(Grid.ItemDisplay(I, "Item") & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt6", "的操作符为包括(不包括)时，条件值不能空！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Grid.Row = I
                                Exit Function
                            ElseIf Not IsNumericList(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) Then
                                ' IsNumericList has already rejected the list at this point, for
                                ' example 1,,2 or 1,a.
                                MsgBox(Grid.ItemDisplay(I, "Item") & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt5", "必须为数字！"), _
                                       MsgBoxStyle.Information, _
                                       EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Grid.Row = I
                                Exit Function
                            Else  '处理包括 操作符
                                ' The list text is placed between parentheses exactly as entered,
                                ' after IsNumericList has accepted it, for example a.Qty followed
                                ' by the operator and (1,2,3).
                                StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " " & _
                                          IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                          IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & _
                                          GetOperater(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & _
                                          "(" & Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ")"
                                StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & Grid.ItemDisplay(I, "Operater") & " (" & Grid.Item(I, "DescriptValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ")"
                            End If
                        End If
                    ' Types 1 and 5 both take the text path. Any '@' in the value is rejected
                    ' before any SQL is built for the row.
                    Case 1, 5  '如果为字符型
                        If InStr(1, Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True), "@") > 0 Then
                            MsgBox(Grid.ItemDisplay(I, "FieldAlias") & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt7", "条件内容中不能具有'@'符号！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Grid.Row = I
                            Exit Function
                        End If

                        If InStr(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True), "包括") = 0 Then  '处理一般操作符
                            ' For the 相似 operator, a value whose InputValue has no % is wrapped as
                            ' '%value%'. A value that already contains % falls to the next branch
                            ' and is used as typed.
                            If InStr(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True), "相似") > 0 AndAlso InStr(1, Grid.Item(I, "InputValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True), "%") = 0 Then '如果操作符为相似，且条件值中没有 "%"符号，则前后自动加%号
                                StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " " & _
                                          IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                          IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & _
                                          GetOperater(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'%" & EasyFC.SQLEncode(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "%'"
                                ' The description shows the same %…% wrapping, so it matches the
                                ' SQL that was built.
                                StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & Grid.ItemDisplay(I, "Operater") & " " & "%" & Grid.Item(I, "DescriptValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "%"
                            Else  '其他情况，直接生成语句
                                ' IsNull(field,'') makes null text compare as an empty string, and
                                ' SQLEncode is applied to the value before it is quoted.
                                StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " IsNull(" & _
                                          IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                          IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & ",'')" & _
                                          GetOperater(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'" & EasyFC.SQLEncode(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & "'"
                                StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & Grid.ItemDisplay(I, "Operater") & " " & _
                                           IIf(Not Trim(Grid.Item(I, "InputValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "", Grid.Item(I, "DescriptValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True), EasyUser.GetLanguageText("Report.CustomFilter.Null", "空"))
                            End If
                        Else
                            ' A text inclusion list must not be empty; after that, IsLiteralList
                            ' decides whether the list is well formed.
                            If Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "" Then
                                MsgBox(Grid.ItemDisplay(I, "Item") & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt6", "的操作符为包括(不包括)时，条件值不能空！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Grid.Row = I
                                Exit Function
                            ElseIf Not IsLiteralList(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) Then
                                ' This is the same syntax message used for the final structural
                                ' check, raised here because the list is malformed, for example an
                                ' unclosed quote.
                                MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt11", "查询条件语法不正确") & Chr(13) & _
                                       EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt12", "请重输入！"), _
                                       MsgBoxStyle.Exclamation, _
                                       EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Grid.Row = I
                                Exit Function
                            Else  '处理包括 (不包括) 操作符
                                ' The checked list is inserted as typed inside parentheses, so its
                                ' items keep their own quotes, for example ('A','B').
                                StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " IsNull(" & _
                                          IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                          IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & ",'')" & _
                                          GetOperater(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " (" & _
                                      Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ")"
                                StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & Grid.ItemDisplay(I, "Operater") & " (" & _
                                           Grid.Item(I, "DescriptValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ")"
                            End If
                        End If
                    ' Boolean fields compare IsNull(field,0) against 1 when ReturnValue is exactly
                    ' 1 and against 0 for anything else, including an empty value.
                    Case 4  '如果为布尔型或逻辑型
                        StrTemp = GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " IsNull(" & _
                                          IIf(Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "", Grid.Item(I, "TableAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ".", "") & _
                                          IIf(Grid.Cell(I, "FieldAlias").Tag = "", Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True), Grid.Cell(I, "FieldAlias").Tag) & ",0)" & _
                                          GetOperater(Grid.Item(I, "Operater", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & _
                                          IIf(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "1", 1, 0)
                        ' The description shows the localized yes or no under the same rule: yes
                        ' for 1, no for anything else.
                        StrTemp1 = Grid.ItemDisplay(I, "Join") & " " & Grid.ItemDisplay(I, "Item") & " " & Grid.ItemDisplay(I, "Operater") & " " & IIf(Grid.Item(I, "ReturnValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "1", EasyUser.GetLanguageText("Report.CustomFilter.Yes", "是"), EasyUser.GetLanguageText("Report.CustomFilter.No", "否"))
                End Select

                '赋值给Having 或 Where 语名
                If InStr(LCase(Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "sum(") > 0 Or _
                   InStr(LCase(Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "avg(") > 0 Or _
                   InStr(LCase(Grid.Item(I, "FieldAlias", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "count(") > 0 Then  '计算字段
                    ' The check looks at the FieldAlias value, not the Tag that may replace it in
                    ' the SQL. A field such as SUM(Amt) matches in any letter case because the
                    ' text is lowercased first.
                    BuildHavingString = BuildHavingString & " " & StrTemp
                    ' The unused string gets the connector plus 1=1 as a placeholder, so WHERE and
                    ' HAVING keep the same connectors and brackets as the grid and both stay valid
                    ' on their own.
                    BuildWhereString = BuildWhereString & " " & GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " 1=1"
                    ' These flags record whether any real condition went to HAVING or to WHERE;
                    ' the final step uses them to drop a string that holds only placeholders.
                    IsExitHaving = True
                Else  '条件字段
                    BuildWhereString = BuildWhereString & " " & StrTemp
                    BuildHavingString = BuildHavingString & " " & GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & " 1=1"
                    IsExitWhere = True
                End If

                ' Every condition row adds to the description, whichever SQL string received its
                ' piece.
                BuildWhereDepiction = BuildWhereDepiction & " " & StrTemp1 '构造条件描述

            Else
                ' A row with no field only contributes its bracket. That bracket goes into the
                ' WHERE text, the HAVING text and the description.
                If InStr(1, GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "(") <> 0 Then
                    ' The bracket is added to all three outputs so they keep the same nesting as
                    ' the grid.
                    BuildWhereString = BuildWhereString & "("
                    BuildHavingString = BuildHavingString & "("
                    BuildWhereDepiction = BuildWhereDepiction & "("
                ElseIf InStr(1, GetJoin(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), ")") <> 0 Then
                    BuildWhereString = BuildWhereString & ")"
                    BuildHavingString = BuildHavingString & ")"
                    BuildWhereDepiction = BuildWhereDepiction & ")"
                End If
            End If

            ' Bracket counting uses the raw connector value for every row, including condition
            ' rows whose connector also carries a bracket, such as 并且(.
            If Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "(" Or Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "或者(" Or _
                Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "并且(" Then
                GroupOperaterCount = GroupOperaterCount + 1
            ElseIf Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = ")" Or Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = ")或者" Or _
                   Trim(Grid.Item(I, "Join", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = ")并且" Then
                GroupOperaterCount1 = GroupOperaterCount1 + 1
            End If
        Next

        ' Example: two opening connectors and one closing connector give the message that 1 ')' is
        ' missing. No Exit Function is needed, because the result has not been set and stays
        ' False.
        If GroupOperaterCount > GroupOperaterCount1 Then
            MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt8-1", "输入时缺少了") & GroupOperaterCount - GroupOperaterCount1 & _
                      EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt8-2", "个 ')'") & "," & Chr(13) & _
                      EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt9", "请重输入条件！"), _
                      MsgBoxStyle.Exclamation, _
                      EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        ElseIf GroupOperaterCount < GroupOperaterCount1 Then
            ' The opposite case reports how many extra closing brackets were entered; the result
            ' again stays False.
            MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt10-1", "输入时多了") & GroupOperaterCount1 - GroupOperaterCount & _
                   EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt8-2", "个 ')'") & "," & Chr(13) & _
                   EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt9", "请重输入条件！"), _
                   MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        Else
            '进行最后处理，并检查语法否合法
            If Strings.Left(BuildWhereString, 5) = " And " Then
                ' The first appended piece may still carry its connector. Removing a leading And
                ' or Or, five or four characters, stops the fragment from starting with a dangling
                ' operator.
                BuildWhereString = Mid(BuildWhereString, 6)
            ElseIf Strings.Left(BuildWhereString, 4) = " Or " Then
                BuildWhereString = Mid(BuildWhereString, 5)
            End If

            ' HAVING gets the same trimming, since its first piece can be a real condition or a
            ' connector with the 1=1 placeholder.
            If Strings.Left(BuildHavingString, 5) = " And " Then
                BuildHavingString = Mid(BuildHavingString, 6)
            ElseIf Strings.Left(BuildHavingString, 4) = " Or " Then
                BuildHavingString = Mid(BuildHavingString, 5)
            End If

            ' What is left is rejected if it still starts with a connector or a closing bracket,
            ' is an empty pair of brackets, or has a connector straight after an opening bracket,
            ' as in ( And, which happens when a bracket row comes before the first condition's
            ' connector.
            If Strings.Left(BuildWhereString, 5) = "And " Or Strings.Left(BuildWhereString, 4) = " Or " Or _
               Strings.Left(Trim(BuildWhereString), 1) = ")" Or Trim(BuildWhereString) = "()" Or _
               Strings.Left(BuildWhereString, 5) = "( And" Or Strings.Left(Trim(BuildWhereString), 4) = "( Or" Or _
               Strings.Left(BuildHavingString, 5) = " And " Or Strings.Left(BuildHavingString, 4) = " Or " Or _
               Strings.Left(Trim(BuildHavingString), 1) = ")" Or Trim(BuildHavingString) = "()" Or _
               Strings.Left(Trim(BuildHavingString), 5) = "( And" Or Strings.Left(Trim(BuildHavingString), 4) = "( Or" Then
                MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt11", "查询条件语法不正确") & Chr(13) & _
                       EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt12", "请重输入！"), _
                       MsgBoxStyle.Exclamation, _
                       EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Exit Function
            Else
                '输出Where Sql语句
                If IsExitWhere = True Then
                    ' When at least one real condition went to WHERE, the fragment is trimmed and
                    ' wrapped in one outer pair of brackets, so the caller can join it to other
                    ' conditions safely.
                    BuildWhereString = Trim(BuildWhereString)
                    If Not BuildWhereString = "" Then
                        BuildWhereString = "(" & BuildWhereString & ")"
                    End If
                Else
                    ' When no condition went to WHERE, the string would hold only 1=1 placeholders
                    ' and brackets, so it is cleared.
                    BuildWhereString = ""
                End If

                ' HAVING follows the same rule: it is wrapped when it holds a real aggregate
                ' condition and cleared when it holds only placeholders.
                If IsExitHaving = True Then
                    BuildHavingString = Trim(BuildHavingString)
                    If Not BuildHavingString = "" Then
                        BuildHavingString = "(" & BuildHavingString & ")"
                    End If
                Else
                    BuildHavingString = ""
                End If

                ' Only the outer spaces are removed from the description; it gets no brackets
                ' added.
                BuildWhereDepiction = Trim(BuildWhereDepiction)

                ' This is the only place where the function returns True, and only after every row
                ' and structural check has passed.
                BuildSQLWhere = True
            End If
        End If

    End Function
#End Region '结束 按照定制规则分析出合法的SQL语句的Where 部分

    '判断以逗号分隔的列表中每一项是否都为数字
    Private Shared Function IsNumericList(ByVal Value As String) As Boolean
        ' Each comma-separated part is trimmed and must be numeric; for example 1, 2.5,3 gives
        ' True.
        For Each Part As String In Value.Split(","c)
            ' An empty part, as in 1,,2 or a trailing comma, fails IsNumeric, so the whole list is
            ' rejected.
            If Not IsNumeric(Trim(Part)) Then Return False
        Next
        Return True
    End Function

    '判断以逗号分隔的列表中每一项是否为带引号的字符常量或数字
    Private Shared Function IsLiteralList(ByVal Value As String) As Boolean
        ' A small scanner reads items one after another. Each item is either a single-quoted
        ' string, optionally with an N prefix, or a numeric run up to the next comma, and items
        ' are separated by commas with optional spaces.
        Dim Text As String = Trim(Value)
        Dim Pos As Integer = 0
        Do
            While Pos < Text.Length AndAlso Char.IsWhiteSpace(Text(Pos))
                Pos += 1
            End While
            ' N or n counts as a prefix only when a quote follows it directly, so N'abc' is a
            ' string item while a bare N goes to the numeric branch and fails there.
            If Pos < Text.Length - 1 AndAlso (Text(Pos) = "N"c Or Text(Pos) = "n"c) AndAlso Text(Pos + 1) = "'"c Then Pos += 1
            If Pos < Text.Length AndAlso Text(Pos) = "'"c Then
                Pos += 1
                Do
                    ' Reaching the end of the text inside a quoted item means the closing quote is
                    ' missing, as in 'abc, so the list is invalid.
                    If Pos >= Text.Length Then Return False
                    If Text(Pos) = "'"c Then
                        ' Two quotes in a row are an escaped quote inside the literal, so 'a''b'
                        ' is read as one item.
                        If Pos + 1 < Text.Length AndAlso Text(Pos + 1) = "'"c Then
                            Pos += 2
                        Else
                            Exit Do
                        End If
                    Else
                        Pos += 1
                    End If
                Loop
                ' This steps over the closing quote, so the scan continues right after the
                ' literal.
                Pos += 1
            Else
                ' A non-quoted item runs up to the next comma or to the end of the text, and the
                ' whole run must be numeric after trimming.
                Dim NextComma As Integer = Text.IndexOf(","c, Pos)
                If NextComma < 0 Then NextComma = Text.Length
                ' An empty run, such as the one after a trailing comma in 1, or in an empty list,
                ' fails IsNumeric and gives False.
                If Not IsNumeric(Trim(Text.Substring(Pos, NextComma - Pos))) Then Return False
                Pos = NextComma
            End If
            ' Spaces after an item are skipped, so 'a' , 'b' is accepted.
            While Pos < Text.Length AndAlso Char.IsWhiteSpace(Text(Pos))
                Pos += 1
            End While
            ' The text may only end right after a complete item. Example: 'A', N'B', 3 is read as
            ' three items and gives True.
            If Pos >= Text.Length Then Return True
            ' Anything other than a comma after an item is rejected, for example 'a' 'b', which
            ' has no separator.
            If Text(Pos) <> ","c Then Return False
            Pos += 1
        Loop
    End Function
End Class
