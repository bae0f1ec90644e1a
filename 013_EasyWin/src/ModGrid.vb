Imports C1.Win.C1FlexGrid

Module ModGrid
    ''' <summary>
    ''' When this is 0, a matched column token is taken to be as long as the column's Name. Any
    ''' other value makes GetExpressionValue and GetFooterExpressionValue use the length of
    ''' FieldName when they cut the token out of the expression.
    ''' </summary>
    Public IndexOfType As Short
    Public EsyFc As New EasyFC

    ''' <summary>
    ''' FieldSum sets this to the triggering column for exactly one assignment, the one where two
    ''' columns' expressions name each other, and then puts it back to -1. Any FieldSum run reached
    ''' during that assignment leaves this column out of its list.
    ''' </summary>
    Private ActionCol As Integer = -1 '存储防止循环执行汇总的列

    ''' <summary>
    ''' 根据给出的Key:Value数组，返回某个key对应的value值(key区分大小写)
    ''' </summary>
    ''' <param name="Item">Key:Value数组</param>
    ''' <param name="Key">Key</param>
    ''' <returns>成功返回Key对应的Value值，失败返回Nothing</returns>
    ''' <remarks></remarks>
    Public Function GetKeyValue(ByVal item As String(), ByVal Key As String) As String
        Dim i As Integer, SplitPos As Integer

        ' Each entry is split at its first colon only, so the value may itself hold colons. For
        ' "Url:a:b" and Key "Url", SplitPos is 4, Left gives "Url:", and "a:b" is returned. The
        ' first matching entry wins. An entry with no colon gives SplitPos 0 and an empty Left,
        ' which never equals Key & ":". With no match the loop ends and the function returns
        ' Nothing.
        For i = 0 To item.Length - 1
            SplitPos = InStr(item(i), ":")
            If Left(item(i), SplitPos) = Key & ":" Then Return Mid(item(i), SplitPos + 1)
        Next
    End Function

    ''' <summary>
    ''' 还原ColumnInfo中被双写转义的分隔符：两个Tab还原为一个Tab，两个";"还原为一个";"
    ''' </summary>
    Public Function UnTranMark(ByVal Value As String) As String
        Dim i As Integer
        ' ColumnCollection.FromString hands the doubled marks over as ChrW(1) (Tab) and ChrW(2) (";").
        If Value IsNot Nothing Then Value = Replace(Replace(Value, ChrW(1), vbTab & vbTab), ChrW(2), ";;")
        ' Each doubled tab is collapsed to one tab. The next search starts one past the tab just
        ' kept, so that tab is not paired with the one after it. Four tabs in a row become two,
        ' and three become two. A Nothing value skips both loops, because InStr on Nothing gives
        ' 0, and it comes back as Nothing.
        i = InStr(1, Value, vbTab & vbTab)
        Do While i > 0
            Value = Left(Value, i - 1) & vbTab & Mid(Value, i + 2)
            i = InStr(i + 1, Value, vbTab & vbTab)
        Loop
        ' Semicolons follow the same collapse rule as the tab loop, so ";;;;" becomes ";;".
        i = InStr(1, Value, ";" & ";")
        Do While i > 0
            Value = Left(Value, i - 1) & ";" & Mid(Value, i + 2)
            i = InStr(i + 1, Value, ";" & ";")
        Loop
        Return Value
    End Function

    '-------------------------------------------------------------------
    '   从Exp表达式(字符串)中提取Locate位置处的"域/属性/列"名字
    '   并返回该list在Grid中的index数
    '   Locate将返回这个名字的开头位置
    '   这里对"域/属性/列"名(不区分大小写)超过Grid.Columns能匹配的的内容，不能正确处理
    '-------------------------------------------------------------------
    Private Function GetFieldIndexInExpression(ByVal Grid As EasyGrid, ByVal Expression As String, ByRef Locate As Integer) As Integer
        Dim Field As String
        Dim b As Integer, e As Integer
        Dim l As Integer, Index As Integer
        Index = -1
        ' Locate is both input and output. Scanning starts at it, and on a hit it is moved to the
        ' first character of the matched token, so the caller can splice a value in at that place.
        ' A token is a run of characters between the delimiters listed below: operators, round
        ' brackets, quote marks, comma and space. Here "." and square brackets are not delimiters.
        ' Numeric tokens and tokens that name no column are passed over, and -1 is returned when
        ' nothing in the rest of the expression matches.
        l = Locate
        While l <= Len(Expression)
            While l <= Len(Expression) And InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, l, 1)) <> 0
                l = l + 1
            End While
            b = l
            l = l + 1
            While (InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, l, 1)) = 0) And (l <= Len(Expression))
                l = l + 1
            End While
            e = l - 1
            Field = Mid(Expression, b, e - b + 1)
            If Field <> "" Then
                ' For "Qty*Price+1" scanned from 1, the token "Qty" (positions 1 to 3) is looked
                ' up first. If Qty is a column, Locate becomes 1 and its index is returned without
                ' looking at Price.
                If Not IsNumeric(Field) Then Index = Grid.Cols.IndexOf(Field, False)
            End If
            If Index <> -1 Then
                '对"域/属性/列"名的处理（比如ucID/ucIDName/prcUnit3/..）贪心
                Locate = b
                Exit While
            End If
        End While
        Return Index
    End Function

    '-------------------------------------------------------------------
    '   函数的执行体使用新的格式，以"@DB:"开头，剩下的部分是一个完整的select语句，只能select一列，
    '   语句中允许有[Row.列名]，取当前行该列的值，
    '   语句中允许有[ContainerControlName]，取DataWindow中该编辑控件的值，
    '   若剩下的部分不以select开头，则在前面加上"Select dbo."，然后执行并返回其值。
    '   其它表达式替换列名后交由表达式引擎计算，并返回其值。
    '-------------------------------------------------------------------
    Public Function GetExpressionValue(ByVal Grid As EasyGrid, ByVal Expression As String, ByVal Row As Integer) As Object
        Dim ii As Integer, Caption As String, iLeft As Integer, iRight As Integer
        Dim ia As Integer, Temp As String
        Dim EditMark As String, CP As Object, EditorValue As String, FieldName As String, ColName As String
        Dim Pos1 As Integer, Pos2 As Integer

        ' Substitution runs in a fixed order: column tokens first, then @ColIndex and @ColName,
        ' then bracketed references. Each step works on the text left by the step before it.
        If Left(Expression, 4) <> "@DB:" Then
            ia = 1
            ' ia starts at 1 and is moved past each inserted literal, so the loop walks left to
            ' right. It ends when GetFieldIndexInExpression finds no further column token.
            ii = GetFieldIndexInExpression(Grid, Expression, ia)
            Do Until ii = -1
                Select Case Grid.Cols(ii).FieldType
                    Case EasyGrid.Column.FieldTypeEnum.Numeric, EasyGrid.Column.FieldTypeEnum.Boolean
                        ' Val turns an empty or non-numeric cell into 0, so numeric and boolean
                        ' columns yield a bare number for the engine.
                        Temp = Val(Grid.Item(Row, ii, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                    Case EasyGrid.Column.FieldTypeEnum.Date
                        ' An empty date becomes an empty string literal. A filled date is wrapped
                        ' in CDate("...") for the engine to parse.
                        Temp = Grid.Item(Row, ii, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                        If Temp <> Nothing Then
                            Temp = "CDate(""" & Temp & """)"
                        Else
                            Temp = """"""
                        End If
                    Case Else
                        ' All other types become double-quoted strings, passed through
                        ' EasyFC.ExprEncode first.
                        Temp = """" & EasyFC.ExprEncode(Grid.Item(Row, ii, EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & """"
                End Select
                ' The token is cut using the length of the column's Name or FieldName, chosen by
                ' IndexOfType. Example: "Qty*2" with numeric Qty holding 5 gives Temp "5", and
                ' Expression becomes "5" & Mid("Qty*2", 4), which is "5*2".
                Expression = Left(Expression, ia - 1) & Temp & Mid(Expression, ia + Len(IIf(IndexOfType = 0, Grid.Cols(ii).Name, Grid.Cols(ii).FieldName)))
                ' The next scan starts one past the inserted literal, so a quoted value that
                ' spells a column name is not substituted again. Continuing the example: ia = 1 +
                ' 1 + 1 = 3, the scan sees only "2", which is numeric, and the loop ends.
                ia = ia + Len(Temp) + 1
                ii = GetFieldIndexInExpression(Grid, Expression, ia)
            Loop
            ' These markers are replaced only after the column pass. The value for @ColName is
            ' quoted so it reaches the engine as a string.
            Expression = Replace(Expression, "@ColIndex", Grid.Col) '@ColIndex是激发动作的网格的列号
            Expression = Replace(Expression, "@ColName", """" & Grid.Cols(Grid.Col).Name & """") '@ColName是激发动作的网格的列名，带上双引号

            ' Each [name] pair is replaced in place. Names starting with "Row." take the current
            ' row's value of that column. Other names take the value of the DataWindow editor with
            ' that name. A bracket whose name has no editor, or any bracket when there is no
            ' DataWindow, is left in the text unchanged.
            iLeft = InStr(Expression, "[")
            If iLeft > 0 Then
                Do While iLeft > 0
                    If iLeft > 0 Then
                        iRight = InStr(iLeft + 1, Expression, "]")
                        If iRight > 0 Then
                            Caption = Mid(Expression, iLeft + 1, iRight - iLeft - 1)
                            If Left(Caption, 4) = "Row." Then
                                Caption = Mid(Caption, 5)
                                ' GetMark picks the quote mark for the column's type, and the
                                ' value is wrapped in it. ExprEncode is applied only when that
                                ' mark ends up as a double quote. The "" & prefix below turns a
                                ' Nothing cell into an empty string.
                                EditMark = EasyFC.GetMark(Grid.Cols(Caption).FieldType)
                                If EditMark = "'" Then EditMark = """" '将单引号替换成双引号，以避免单引号的转义问题
                                Temp = "" & Grid.Item(Row, Caption, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                If EditMark = """" Then Temp = EasyFC.ExprEncode(Temp)
                                Expression = Left(Expression, iLeft - 1) & EditMark & Temp & EditMark & Mid(Expression, iRight + 1)
                            Else
                                If Grid.DataWindow IsNot Nothing Then
                                    CP = Grid.DataWindow.BaseItemEditor(Caption)
                                    If CP IsNot Nothing Then
                                        ' Editor values follow the same typing rules as the column
                                        ' pass. Numbers and booleans go in bare, dates in
                                        ' CDate(...) or as an empty literal, and everything else
                                        ' is encoded and double-quoted.
                                        If CP.DataType = EasyFC.FieldType.Numeric OrElse CP.DataType = EasyFC.FieldType.Boolean Then
                                            EditorValue = CP.Value '数值型、布尔型
                                        ElseIf CP.DataType = EasyFC.FieldType.Date Then
                                            '日期型
                                            If CP.Value <> Nothing Then
                                                EditorValue = "CDate(""" & CP.Value & """)"
                                            Else
                                                EditorValue = """"""
                                            End If
                                        Else
                                            EditorValue = """" & EasyFC.ExprEncode(CP.Value) & """" '字符串
                                        End If
                                        Expression = Left(Expression, iLeft - 1) & EditorValue & Mid(Expression, iRight + 1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The search resumes one past the bracket just handled, in the rewritten text.
                    iLeft = InStr(iLeft + 1, Expression, "[")
                Loop
            End If
            ' Whatever type the engine produces is returned as is.
            GetExpressionValue = EasyFC.Evaluate(Expression)
        Else
            '形如@DB:select ... from dbo.table ... where ... [List]... |Like
            Pos1 = InStr(Expression, "[")
            ' In the SQL form the same brackets are replaced with SQL literals. Text is wrapped in
            ' single quotes, with any single quote inside doubled, so it's becomes 'it''s'. An
            ' empty date editor becomes null.
            If Pos1 > 0 Then
                Do While Pos1 > 0
                    If Pos1 > 0 Then
                        Pos2 = InStr(Pos1 + 1, Expression, "]")
                        If Pos2 > 0 Then
                            ColName = Mid(Expression, Pos1 + 1, Pos2 - Pos1 - 1)
                            If Left(ColName, 4) = "Row." Then
                                ColName = Mid(ColName, 5)
                                '如果是本表的某列，直接拿过来
                                '如果是非当前行数据（一般是parent上的数据），则直接在grid中拿
                                FieldName = EasyFC.GetMark(Grid.Cols(ColName).FieldType)
                                Temp = "" & Grid.Item(Row, ColName, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                If FieldName = "'" Then Temp = Replace(Temp, "'", "''")
                                Expression = Left(Expression, Pos1 - 1) & FieldName & Temp & FieldName & Mid(Expression, Pos2 + 1)
                            Else
                                If Grid.DataWindow IsNot Nothing Then
                                    '此时要简单得使用DataWindow中的对象来处理复杂的对象结构
                                    CP = Grid.DataWindow.BaseItemEditor(ColName)
                                    If CP IsNot Nothing Then
                                        If CP.DataType = EasyFC.FieldType.Numeric OrElse CP.DataType = EasyFC.FieldType.Boolean Then
                                            '数值型、布尔型
                                            EditorValue = CP.Value
                                        ElseIf CP.DataType = EasyFC.FieldType.Date Then
                                            '日期型
                                            If CP.Value <> Nothing Then
                                                ' Dates are sent as quoted text for the database to
                                                ' convert.
                                                EditorValue = "'" & Replace("" & CP.Value, "'", "''") & "'"
                                            Else
                                                EditorValue = "null"
                                            End If
                                        Else
                                            '字符串
                                            EditorValue = "'" & Replace("" & CP.Value, "'", "''") & "'"
                                        End If
                                        Expression = Left(Expression, Pos1 - 1) & EditorValue & Mid(Expression, Pos2 + 1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Pos1 = InStr(Pos1 + 1, Expression, "[")
                Loop
            End If

            ' Dropping the four characters "@DB:" leaves the statement. Anything not beginning
            ' with "select " (checked without regard to case) is taken as a call to a scalar
            ' function in the dbo schema. For example, "@DB:fn_Price(3)" runs "Select
            ' dbo.fn_Price(3)".
            Dim SQL As String = Mid(Expression, 5)
            If LCase(Left(SQL, 7)) <> "select " Then
                SQL = "Select dbo." & SQL
            End If
            ' The single value from GetSingleValue is returned unchanged.
            GetExpressionValue = Grid.Connection.GetSingleValue(SQL)
        End If
    End Function

    ''' <summary>
    ''' Evaluates a footer formula that names columns. Each column token is replaced with that
    ''' column's Footer1Value when Footer is 0, or its Footer2Value otherwise. Example: "Amount/Qty"
    ''' with footer values 100 and 4 becomes "100/4" and evaluates to 25.
    ''' </summary>
    Public Function GetFooterExpressionValue(ByVal Grid As EasyGrid, ByVal Expression As String, ByVal Footer As Integer) As Object
        Dim Col As Integer, ii As Integer
        Dim Temp As String

        ii = 1
        Col = GetFieldIndexInExpression(Grid, Expression, ii)
        Do Until Col = -1
            Select Case Grid.Cols(Col).FieldType
                Case EasyGrid.Column.FieldTypeEnum.Numeric, EasyGrid.Column.FieldTypeEnum.Boolean
                    If Footer = 0 Then
                        Temp = Grid.Cols(Col).Footer1Value
                    Else
                        Temp = Grid.Cols(Col).Footer2Value
                    End If
                Case Else
                    If Footer = 0 Then
                        Temp = """" & Grid.Cols(Col).Footer1Value & """"
                    Else
                        Temp = """" & Grid.Cols(Col).Footer2Value & """"
                    End If
            End Select
            ' Token length comes from Name or FieldName according to IndexOfType, as in
            ' GetExpressionValue. Dates and all other non-numeric types fall into the quoted
            ' branch, where ExprEncode is not applied.
            Expression = Left(Expression, ii - 1) & Temp & Mid(Expression, ii + Len(IIf(IndexOfType = 0, Grid.Cols(Col).Name, Grid.Cols(Col).FieldName)))
            ii = ii + Len(Temp) + 1
            Col = GetFieldIndexInExpression(Grid, Expression, ii)
        Loop
        GetFooterExpressionValue = EasyFC.Evaluate(Expression)
    End Function

    ''' <summary>
    ''' 计算该列对汇总列不会送成重复统计，如果送成重复统计则不计算汇总
    ''' </summary>
    ''' <param name="EasyGrid"></param>
    ''' <param name="Row"></param>
    ''' <param name="Col"></param>
    ''' <remarks>
    ''' 应该处理网格的共享字段，同一行的该字段不能作汇总
    ''' </remarks>
    Public Sub FieldSum(ByVal EasyGrid As EasyGrid, ByVal Row As Integer, ByVal Col As Integer)
        Dim Express As String
        Dim Exps() As ExpList
        Dim i As Integer, ExpCount As Integer, Order As Integer
        ' Recomputes, for one row, every other column whose Expression references Col. An
        ' Expression may start with "<n>" to set its priority. Lower n is computed first, and
        ' expressions without a prefix count as 0.
        With EasyGrid
            For i = 0 To .Cols.Count - 1
                Express = .Cols(i).Expression
                If Express <> "" Then
                    '设置优先权(order)
                    If Left(Express, 1) = "<" Then
                        ' Val reads only the leading digits. So "<2>Qty*Price" gives Mid "2>Qt"
                        ' and Order 2, and Express becomes "Qty*Price". The search for ">" starts
                        ' at 3, so the priority needs at least one character.
                        Order = Val(Mid(Express, 2, InStr(3, Express, ">"))) '优先权
                        Express = Mid(Express, InStr(3, Express, ">") + 1)
                    Else
                        Order = 0
                    End If
                    ' Col itself and the column currently held in ActionCol are skipped.
                    ' FieldInExpress decides whether the expression mentions Col.
                    If (i <> Col) AndAlso (i <> ActionCol) AndAlso FieldInExpress(EasyGrid, Express, Col) Then
                        '不是自己，不是正在执行的汇总的列（这个列是防止汇总循环调用，不应该参与计算），并且该列的汇总表达式中有我
                        ReDim Preserve Exps(ExpCount)
                        Exps(ExpCount).Order = Order
                        Exps(ExpCount).Col = i
                        Exps(ExpCount).Express = Express
                        ExpCount = ExpCount + 1
                    End If
                End If
            Next
            If Not Exps Is Nothing Then
                '进行排序
                Dim j As Integer
                Dim Temp As ExpList
                ' This is an exchange sort in ascending Order: each slot i is compared with every
                ' later entry and swapped with any smaller one. Orders 2, 0, 1 become 0, 2, 1
                ' after slot 0, and 0, 1, 2 after slot 1. Entries with equal Order may change
                ' their relative place.
                For i = 0 To Exps.Length - 1
                    For j = i To Exps.Length - 2
                        If Exps(i).Order > Exps(j + 1).Order Then
                            Temp = Exps(i)
                            Exps(i) = Exps(j + 1)
                            Exps(j + 1) = Temp
                        End If
                    Next
                Next
                '进行汇总
                For i = 0 To Exps.Length - 1
                    ' ActionCol is set only when Col's own expression and the dependent column's
                    ' expression name each other. Then a FieldSum run reached through this
                    ' assignment will not write back into Col.
                    If FieldInExpress(EasyGrid, .Cols(Col).Expression, Exps(i).Col) AndAlso _
                        FieldInExpress(EasyGrid, .Cols(Exps(i).Col).Expression, Col) Then
                        ActionCol = Col
                    End If
                    ' The expression, with its prefix removed, is evaluated for the same row and
                    ' written to the dependent column's primary buffer. ActionCol is cleared
                    ' straight after, so the guard covers only this one write.
                    .Item(Row, Exps(i).Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = GetExpressionValue(EasyGrid, Exps(i).Express, Row)
                    ActionCol = -1
                Next
            End If
        End With
    End Sub

    '判断表达式中是否引用了第Col列，引用了返回True，否则返回False
    Private Function FieldInExpress(ByVal Grid As EasyGrid, ByVal Expression As String, ByVal Col As Integer) As Boolean
        Dim Field As String
        Dim i As Integer, pos1 As Integer, pos2 As Integer
        Dim ColName As String, pos3 As Integer, pos4 As Integer

        ' Plain expressions are split into tokens on the same delimiters as
        ' GetFieldIndexInExpression, plus "." here. Any non-numeric token whose column index
        ' equals Col counts as a match. For "@DB:" text only [Row.name] brackets count, so editor
        ' brackets and bare words in the SQL never match.
        If Left(Expression, 4) <> "@DB:" Then
            ' i is advanced inside the loop and Next adds one more, which skips the delimiter that
            ' ended the token. An empty expression runs no pass and returns False.
            For i = 1 To Len(Expression)
                '识别出单个字段
                While i <= Len(Expression) And InStr(1, "+&-*/()=<>^',."" ", Mid(Expression, i, 1)) <> 0
                    i += 1
                End While
                pos1 = i
                i += 1
                While (InStr(1, "+&-*/()=<>^',."" ", Mid(Expression, i, 1)) = 0) And (i <= Len(Expression))
                    i += 1
                End While
                pos2 = i - 1
                Field = Mid(Expression, pos1, pos2 - pos1 + 1)
                If Not IsNumeric(Field) Then
                    '对于不是数字的判断
                    If Grid.Cols.IndexOf(Field, False) = Col Then
                        Return True
                    End If
                End If
            Next
        Else
            pos3 = InStr(Expression, "[")
            If pos3 > 0 Then
                Do While pos3 > 0
                    If pos3 > 0 Then
                        pos4 = InStr(pos3 + 1, Expression, "]")
                        If pos4 > 0 Then
                            ColName = Mid(Expression, pos3 + 1, pos4 - pos3 - 1)
                            If Left(ColName, 4) = "Row." Then
                                ColName = Mid(ColName, 5)
                                If Grid.Cols.IndexOf(ColName, False) = Col Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                    pos3 = InStr(pos3 + 1, Expression, "[")
                Loop
            End If
        End If
        '没有我
        FieldInExpress = False
    End Function

    ''' <summary>
    ''' With no Col, all footers are filled in two passes. The first pass computes sum, avg and
    ''' count footers and skips formula footers. The second pass evaluates only formula footers,
    ''' which can then read the totals from the first pass. With a Col, only that column's two
    ''' footers are refreshed, including a formula footer. Nothing is done while BatchEditItemValue
    ''' is set.
    ''' </summary>
    Public Sub SetFooter(ByVal EasyGrid As EasyGrid, Optional ByVal Col As Integer = -1)
        Dim i As Integer
        With EasyGrid
            If Col = -1 Then
                For i = 0 To .Cols.Count - 1
                    ' In this pass a formula footer's cell receives Nothing, since SetColFooter
                    ' leaves Value unset when DoFooterExp is False.
                    If .Cols(i).Footer1 <> "" Then SetColFooter(EasyGrid, i, 0, .Cols(i).Footer1, False, False)
                    If .Cols(i).Footer2 <> "" Then SetColFooter(EasyGrid, i, 1, .Cols(i).Footer2, False, False)
                Next
                '再计算一遍表达式形式的汇总，此时可以用到前面已算出的汇总值
                For i = 0 To .Cols.Count - 1
                    ' DoFooterExpOnly makes SetColFooter return early for sum, avg and count
                    ' footers, so first-pass totals are not recomputed.
                    If .Cols(i).Footer1 <> "" Then SetColFooter(EasyGrid, i, 0, .Cols(i).Footer1, True, True)
                    If .Cols(i).Footer2 <> "" Then SetColFooter(EasyGrid, i, 1, .Cols(i).Footer2, True, True)
                Next
            Else
                If Not EasyGrid.BatchEditItemValue Then
                    If .Cols(Col).Footer1 <> "" Then SetColFooter(EasyGrid, Col, 0, .Cols(Col).Footer1, True, False)
                    If .Cols(Col).Footer2 <> "" Then SetColFooter(EasyGrid, Col, 1, .Cols(Col).Footer2, True, False)
                End If
            End If
        End With
    End Sub

    ' 设置行号标题(序号标题列需是第0列,第 nStartRow 行开始标记行号)
    ' TailRow是尾部非行号的行
    Public Sub SetRowNumber(ByVal FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal TailRow As Integer, ByVal nStartRow As Integer, Optional ByVal nEndRow As Integer = -1)
        Dim i As Integer, redraw As Boolean, RowSeq As Integer
        With FlexGrid
            ' The caller's Redraw setting is saved and restored at the end, so a grid the caller
            ' has already frozen stays frozen.
            redraw = .Redraw
            .Redraw = False
            ' The number is the row's position among data rows, not a count from nStartRow: with
            ' one fixed row, FlexGrid row i gets i. An nEndRow of -1 means up to the last row
            ' before the TailRow rows. Otherwise nEndRow is a data-row index and is shifted by
            ' Rows.Fixed.
            If .Tree.Column = -1 Then
                '普通的网格
                For i = nStartRow + .Rows.Fixed To CType(IIf(nEndRow = -1, .Rows.Count - TailRow - 1, nEndRow + .Rows.Fixed), Integer)
                    .Item(i, 0) = i - .Rows.Fixed + 1
                Next
            Else
                '树结构的网格
                RowSeq = nStartRow + .Rows.Fixed
                ' In a tree grid RowSeq advances only on non-node rows, so group rows get no
                ' number and do not use one up. With one fixed row and rows node, data, data, the
                ' two data rows get 1 and 2. Counting starts from nStartRow as if every row before
                ' it were a data row.
                For i = nStartRow + .Rows.Fixed To CType(IIf(nEndRow = -1, .Rows.Count - TailRow - 1, nEndRow + .Rows.Fixed), Integer)
                    '跳过分组行
                    If Not .Rows(i).IsNode Then
                        .Item(i, 0) = RowSeq - .Rows.Fixed + 1
                        RowSeq = RowSeq + 1
                    End If
                Next
            End If
            ' The TailRow rows at the bottom have their column 0 cleared.
            For i = .Rows.Count - TailRow To .Rows.Count - 1
                .Item(i, 0) = ""
            Next
            .Redraw = redraw
        End With
    End Sub

    Public Sub SetDataOrd(ByVal Grid As EasyGrid, ByVal nStartRow As Integer, Optional ByVal nEndRow As Integer = -1)
        Dim ColIndex As Integer, i As Integer, EndRow As Integer, Redraw As Boolean
        '设置顺序
        If Trim(Grid.DataOrderColumn) = "" Then Exit Sub
        ' Does nothing unless DataOrderColumn is set and names an existing column.
        ColIndex = Grid.Cols.IndexOf(Grid.DataOrderColumn, False)
        If ColIndex = -1 Then
            Exit Sub
        End If
        With Grid
            Redraw = .FlexGrid.Redraw
            .FlexGrid.Redraw = False
            ' Unlike SetRowNumber, rows here are EasyGrid data rows counted from 0 with no
            ' fixed-row offset. Each row gets its index plus one, so row 0 stores 1.
            If nEndRow = -1 Then
                EndRow = .Rows.Count - 1
            Else
                EndRow = nEndRow
            End If
            For i = nStartRow To EndRow
                ' Rows still in NewNotModified have that state written back after the order value
                ' is stored, so filling the order column leaves their state as it was. Other rows
                ' keep whatever state the write leaves.
                If .ItemState(i, EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.NewNotModified Then
                    .Item(i, ColIndex, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = i + 1
                    .ItemState(i, EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.NewNotModified
                Else
                    .Item(i, ColIndex, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = i + 1
                End If
            Next
            .FlexGrid.Redraw = Redraw
        End With
    End Sub

    Public Sub SetGrid(ByVal EasyGrid As EasyGrid, ByVal Col As Integer)
        ' FlexGrid and FooterGrid columns are addressed at Col + 1, because FlexGrid column 0
        ' holds the row numbers written by SetRowNumber. The back colour is applied only to
        ' editable columns and only when it is not white. The fore colour is applied only when it
        ' is not black, so default colours leave the column style untouched.
        With EasyGrid.FlexGrid.Cols(Col + 1)
            If EasyGrid.Cols(Col).AllowEditing Then
                If Not EasyGrid.Cols(Col).BackColor.Equals(System.Drawing.Color.White) Then .StyleNew.BackColor = EasyGrid.Cols(Col).BackColor
            End If
            If Not EasyGrid.Cols(Col).ForeColor.Equals(System.Drawing.Color.Black) Then .StyleNew.ForeColor = EasyGrid.Cols(Col).ForeColor
            ' Only boolean columns get a typed DataType. Every other column has its DataType
            ' cleared to Nothing.
            Select Case EasyGrid.Cols(Col).FieldType
                Case EasyGrid.Column.FieldTypeEnum.Boolean
                    .DataType = GetType(Boolean)
                Case Else
                    .DataType = Nothing
            End Select
            .Name = EasyGrid.Cols(Col).Name
            .Visible = EasyGrid.Cols(Col).Visible
            .Width = EasyGrid.Cols(Col).Width
            .Format = EasyGrid.Cols(Col).Format
            .EditMask = EasyGrid.Cols(Col).EditMask
            .AllowDragging = EasyGrid.Cols(Col).AllowDragging
            .AllowEditing = EasyGrid.Cols(Col).AllowEditing
            .AllowMerging = EasyGrid.Cols(Col).AllowMerging
            .AllowResizing = EasyGrid.Cols(Col).AllowResizing
            .AllowSorting = EasyGrid.Cols(Col).AllowSorting
            .TextAlignFixed = EasyGrid.Cols(Col).HeaderAlign
            .TextAlign = EasyGrid.Cols(Col).TextAlign
            .ImageAlign = EasyGrid.Cols(Col).TextAlign
            .ComboList = EasyGrid.Cols(Col).ComboList
        End With
        ' The footer column copies colours, visibility, width, format and alignment, so footer
        ' cells line up under their data columns.
        With EasyGrid.FooterGrid.Cols(Col + 1)
            If EasyGrid.Cols(Col).AllowEditing Then
                If Not EasyGrid.Cols(Col).BackColor.Equals(System.Drawing.Color.White) Then .StyleNew.BackColor = EasyGrid.Cols(Col).BackColor
            End If
            If Not EasyGrid.Cols(Col).ForeColor.Equals(System.Drawing.Color.Black) Then .StyleNew.ForeColor = EasyGrid.Cols(Col).ForeColor
            .Visible = EasyGrid.Cols(Col).Visible
            .Width = EasyGrid.Cols(Col).Width
            .Format = EasyGrid.Cols(Col).Format
            .TextAlign = EasyGrid.Cols(Col).TextAlign
        End With
    End Sub

    Public Sub SetCaption(ByVal EasyGrid As EasyGrid, ByVal Col As Integer, ByVal Caption As String)
        Dim FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim Row As Integer, i As Integer, ColCaption As String
        Dim NewCapTitle() As String '按"|"拆分的多行标题
        ' "|" splits the caption into one text per header row, so "Sales|^Qty" gives two parts.
        NewCapTitle = Split(Caption, "|")

        FlexGrid = EasyGrid.FlexGrid
        Row = NewCapTitle.Length
        ' When the new caption needs at least as many header rows as already exist, fixed rows are
        ' inserted until the counts match. Any open edit is finished before the rows change.
        If FlexGrid.Rows.Fixed <= Row Then
            EasyGrid.FinishEditing()
            For i = FlexGrid.Rows.Fixed To Row - 1
                FlexGrid.AddItem("", i)
            Next
            FlexGrid.Rows.Fixed = Row
        Else
            ' Otherwise, header rows are removed only when Rows.Fixed exceeds both the deepest
            ' caption among the other columns and the new part count, and then down to the new
            ' part count. Example: Fixed 3, other captions at most 2 deep, new caption "Qty": rows
            ' 2 and 1 are removed, leaving one header row.
            With EasyGrid.Cols
                Row = 0
                For i = 0 To .Count - 1
                    If i <> Col Then
                        ColCaption = .Item(i).Caption
                        If Split(ColCaption, "|").Length > Row Then Row = Split(ColCaption, "|").Length
                    End If
                Next '查出最大的标题行数
            End With
            If FlexGrid.Rows.Fixed > Row AndAlso FlexGrid.Rows.Fixed > NewCapTitle.Length Then '避免整个标题被删除掉
                EasyGrid.FinishEditing()
                ' Removal runs from the bottom header row upward, so the indexes still to be
                ' removed stay valid.
                For i = FlexGrid.Rows.Fixed - 1 To NewCapTitle.Length Step -1
                    FlexGrid.RemoveItem(i)
                Next
                FlexGrid.Rows.Fixed = NewCapTitle.Length
            End If
        End If
        ' Header rows past the last part get an empty caption. A leading "<", "^" or ">" is
        ' stripped and sets the column's HeaderAlign to left, centre or right. If several parts
        ' are marked, the last one sets HeaderAlign. For "Sales|^Qty", row 0 shows Sales, row 1
        ' shows Qty, and the column is centred.
        For i = 0 To FlexGrid.Rows.Fixed - 1
            Dim Temp As String
            If NewCapTitle.Length > i Then
                Temp = NewCapTitle(i)
            Else
                Temp = ""
            End If
            Select Case Left(Temp, 1) '处理标题的对齐
                Case "<"
                    FlexGrid.Item(i, Col + 1) = Mid(Temp, 2)
                    EasyGrid.Cols(Col).HeaderAlign = EasyGrid.Column.AlignEnum.Left
                Case "^"
                    FlexGrid.Item(i, Col + 1) = Mid(Temp, 2)
                    EasyGrid.Cols(Col).HeaderAlign = EasyGrid.Column.AlignEnum.Center
                Case ">"
                    FlexGrid.Item(i, Col + 1) = Mid(Temp, 2)
                    EasyGrid.Cols(Col).HeaderAlign = EasyGrid.Column.AlignEnum.Right
                Case Else
                    FlexGrid.Item(i, Col + 1) = Temp
            End Select
        Next
        ' AllowMerging is set on every header row each time, including rows just added.
        For i = 0 To FlexGrid.Rows.Fixed - 1
            '设置列标题可以合并
            FlexGrid.Rows.Item(i).AllowMerging = True
        Next
    End Sub

    Public Sub SetRowNumberCaption(ByVal EasyGrid As EasyGrid, ByVal Caption As String)
        Dim FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim Row As Integer, i As Integer, ColCaption As String
        Dim NewCapTitle() As String '按"|"拆分的多行标题
        NewCapTitle = Split(Caption, "|")

        FlexGrid = EasyGrid.FlexGrid
        Row = NewCapTitle.Length
        ' Header rows are handled the same way as in SetCaption, but for FlexGrid column 0. Here
        ' the deepest caption is taken over all EasyGrid columns with none excluded, and the
        ' alignment marker sets column 0's TextAlignFixed directly.
        If FlexGrid.Rows.Fixed <= Row Then
            EasyGrid.FinishEditing()
            For i = FlexGrid.Rows.Fixed To Row - 1
                FlexGrid.AddItem("", i)
            Next
            FlexGrid.Rows.Fixed = Row
        Else
            With EasyGrid.Cols
                Row = 0
                For i = 0 To .Count - 1
                    ColCaption = .Item(i).Caption
                    If Split(ColCaption, "|").Length > Row Then Row = Split(ColCaption, "|").Length
                Next '查出最大的标题行数
            End With
            If FlexGrid.Rows.Fixed > Row AndAlso FlexGrid.Rows.Fixed > NewCapTitle.Length Then '避免整个标题被删除掉
                EasyGrid.FinishEditing()
                For i = FlexGrid.Rows.Fixed - 1 To NewCapTitle.Length Step -1
                    FlexGrid.RemoveItem(i)
                Next
                FlexGrid.Rows.Fixed = NewCapTitle.Length
            End If
        End If
        For i = 0 To FlexGrid.Rows.Fixed - 1
            Dim Temp As String
            If NewCapTitle.Length > i Then
                Temp = NewCapTitle(i)
            Else
                Temp = ""
            End If
            Select Case Left(Temp, 1) '处理标题的对齐
                Case "<"
                    FlexGrid.Item(i, 0) = Mid(Temp, 2)
                    FlexGrid.Cols(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                Case "^"
                    FlexGrid.Item(i, 0) = Mid(Temp, 2)
                    FlexGrid.Cols(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                Case ">"
                    FlexGrid.Item(i, 0) = Mid(Temp, 2)
                    FlexGrid.Cols(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                Case Else
                    FlexGrid.Item(i, 0) = Temp
            End Select
        Next
        For i = 0 To FlexGrid.Rows.Fixed - 1
            FlexGrid.Rows.Item(i).AllowMerging = True
        Next
    End Sub

    Public Sub SetFooter2Visible(ByVal EasyGrid As EasyGrid)
        'show footer2 if any column has "footer2"
        Dim ShowFooter2 As Boolean, Col As Integer
        With EasyGrid
            With .Cols
                For Col = 0 To .Count - 1
                    If .Item(Col).Footer2 <> "" Then
                        ShowFooter2 = True
                        Exit For
                    End If
                Next
            End With
            With .FooterGrid
                ' SetTailRow runs only when the second footer row's visibility actually changes.
                If .Rows(1).Visible <> ShowFooter2 Then
                    .Rows(1).Visible = ShowFooter2
                    EasyGrid.Rows.SetTailRow()
                End If
                ' Footer rows are kept at least 22 high. The footer grid's height is one row, or
                ' two when Footer2 is shown.
                If .Rows.DefaultSize < 22 Then .Rows.DefaultSize = 22
                .Height = .Rows(0).HeightDisplay * IIf(ShowFooter2, 2, 1)
                ' Docking to None and then back to Bottom makes the new height take effect at the
                ' bottom edge.
                .Dock = DockStyle.None
                .Dock = DockStyle.Bottom
            End With
        End With
    End Sub

    ''' <summary>
    ''' Computes one footer cell (FooterN 0 or 1) of column Col from its footer text and writes it
    ''' at Col + 1 in the FooterGrid. The same value is copied to columns whose footer names Col
    ''' inside brackets. When Col is the FooterMerging column, the merged footer text is rendered
    ''' too. DoFooterExp allows formula footers to be evaluated. DoFooterExpOnly makes every
    ''' aggregate footer return before writing anything.
    ''' </summary>
    Public Sub SetColFooter(ByVal EasyGrid As EasyGrid, ByVal Col As Integer, ByVal FooterN As Integer, _
                            ByVal Footer As String, Optional ByVal DoFooterExp As Boolean = True, Optional ByVal DoFooterExpOnly As Boolean = False)
        Const Sum As String = "sum"
        Const Avg As String = "avg"
        Const Count As String = "count"
        Dim Value As Object, Row As Integer, lRow As Integer
        Dim SumV As Double, AvgV As Double, CountV As Integer
        Dim Col1 As Integer, pos1 As Integer, pos2 As Integer, Fieldname As String
        Dim Col2 As Integer, CountFieldname As String
        Dim Count4 As Double
        Dim v1 As String, v2 As String, i As Integer

        With EasyGrid
            If Footer <> "" Then
                ' The bare words sum, avg and count, in any case, aggregate this column over all
                ' rows. Avg divides by the row count and yields 0 for an empty grid. Cells are
                ' read with Val, so empty cells add 0.
                Select Case Footer.ToLower
                    Case Sum
                        If DoFooterExpOnly Then Exit Sub
                        For lRow = 0 To .Rows.Count - 1
                            SumV += Val(.Item(lRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                        Next
                        Value = SumV
                    Case Avg
                        If DoFooterExpOnly Then Exit Sub
                        For lRow = 0 To .Rows.Count - 1
                            AvgV += Val(.Item(lRow, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                        Next
                        If .Rows.Count > 0 Then
                            Value = AvgV / .Rows.Count
                        Else
                            Value = 0
                        End If
                    Case Count
                        If DoFooterExpOnly Then Exit Sub
                        Value = .Rows.Count
                    Case Else
                        pos1 = InStr(Footer, "(")
                        pos2 = InStrRev(Footer, ")")
                        ' The case key is the text up to "(" in lower case plus the last
                        ' character, so "Sum(Qty)" gives "sum()". Footer text without "(" leaves
                        ' only its last character: "Amount/Qty" gives "y" and goes to the formula
                        ' branch.
                        Select Case Left(Footer, pos1).ToLower & Right(Footer, 1)
                            Case "sum()"
                                If DoFooterExpOnly Then Exit Sub
                                ' The text inside the brackets decides the source. Nothing means
                                ' this column, and a column name means that column. Any other text
                                ' is a condition evaluated per row with GetExpressionValue, and
                                ' only rows where it is True add this column's value.
                                Fieldname = Mid(Footer, pos1 + 1, pos2 - pos1 - 1)
                                If Fieldname = "" Then
                                    For Row = 0 To .Rows.Count - 1
                                        SumV += Val(.Item(Row, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                    Next
                                Else
                                    Col1 = EasyGrid.Cols.IndexOf(Fieldname, False)
                                    If Col1 = -1 Then
                                        '按条件表达式汇总当前列
                                        For Row = 0 To .Rows.Count - 1
                                            '这里如果是非当前行数据，有可能是出错的，表达式中可能会有无法识别的字段或对象
                                            If GetExpressionValue(EasyGrid, Fieldname, Row) = True Then
                                                SumV += Val(.Item(Row, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                            End If
                                        Next
                                    Else
                                        '其它表转过来的列
                                        For Row = 0 To .Rows.Count - 1
                                            SumV += Val(.Item(Row, Col1, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                        Next
                                        '格式化
                                        If EasyGrid.Cols(Col1).Format <> "" Then
                                            ' A sum of another column takes that column's Format:
                                            ' the total is formatted and read back through
                                            ' GetDigit. With "#,##0", a total of 1234.6 becomes
                                            ' "1,235" and then 1235.
                                            SumV = GetDigit(Format(SumV, EasyGrid.Cols(Col1).Format))
                                        End If
                                    End If
                                End If
                                Value = SumV
                            Case "avg()"
                                If DoFooterExpOnly Then Exit Sub
                                Fieldname = Mid(Footer, pos1 + 1, pos2 - pos1 - 1)
                                If Fieldname = "" Then
                                    '如果没带字段，则该Avg对单元格的每行数据求平均值
                                    For Row = 0 To .Rows.Count - 1
                                        AvgV += Val(.Item(Row, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                        CountV += 1
                                    Next
                                Else
                                    ' avg of a named column counts every row. A condition counts
                                    ' only matching rows. With no counted rows the result is 0.
                                    Col2 = EasyGrid.Cols.IndexOf(Fieldname, False)
                                    If Col2 = -1 Then
                                        For Row = 0 To .Rows.Count - 1
                                            '这里如果是非当前行数据，有可能是出错的，表达式中可能会有无法识别的字段或对象
                                            If GetExpressionValue(EasyGrid, Fieldname, Row) = True Then
                                                AvgV += Val(.Item(Row, Col, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                                CountV += 1
                                            End If
                                        Next
                                    Else
                                        For Row = 0 To .Rows.Count - 1
                                            AvgV += Val(.Item(Row, Col2, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                            CountV += 1
                                        Next
                                    End If
                                End If
                                If CountV > 0 Then
                                    Value = AvgV / CountV
                                Else
                                    Value = 0
                                End If
                            Case "count()"
                                If DoFooterExpOnly Then Exit Sub
                                ' count() counts all rows. Any text in the brackets is always
                                ' treated as a per-row condition, never looked up as a column.
                                CountFieldname = Mid(Footer, pos1 + 1, pos2 - pos1 - 1)
                                If CountFieldname = "" Then
                                    '如果没带字段，则该Count等于结果的行数
                                    For Row = 0 To .Rows.Count - 1
                                        Count4 += 1
                                    Next
                                Else
                                    For Row = 0 To .Rows.Count - 1
                                        '这里如果是非当前行的数据，判断可能会出错
                                        If GetExpressionValue(EasyGrid, CountFieldname, Row) = True Then
                                            Count4 += 1
                                        End If
                                    Next
                                End If
                                Value = Count4
                            Case Else
                                ' This is a formula footer. When DoFooterExp is False, Value stays
                                ' Nothing, and that is what the cell receives.
                                If DoFooterExp Then Value = GetFooterExpressionValue(EasyGrid, Footer, FooterN)
                        End Select
                End Select
            Else
                Value = ""
            End If
            .FooterGrid.Item(FooterN, Col + 1) = Value
            ' Other columns whose footer on the same row has brackets naming Col get this same
            ' Value; lRow is a column index here. Example: when Col is Amount, a Total column with
            ' footer "sum(Amount)" receives Amount's computed value.
            For lRow = 0 To .Cols.Count - 1 '还要对所有Exp中有Sum/Avg/Count的表达式进行求值
                If lRow <> Col Then
                    If FooterN = 0 Then
                        v1 = .Cols(lRow).Footer1
                    Else
                        v1 = .Cols(lRow).Footer2
                    End If
                    If InStr(v1, "(") > 0 Then
                        pos1 = InStr(v1, "(")
                        pos2 = InStrRev(v1, ")")
                        v2 = Mid(v1, pos1 + 1, pos2 - pos1 - 1)
                        If .Cols.IndexOf(v2, False) = Col Then .FooterGrid.Item(FooterN, lRow + 1) = Value
                    End If
                End If
            Next
            '这是对连续的多列的处理
            If .FooterMerging.Col = Col AndAlso .FooterMerging.MergingStartCol >= 0 Then
                If FooterN = 0 Then
                    .FooterMerging.Value1 = Val(Value)
                Else
                    .FooterMerging.Value2 = Val(Value)
                End If
                ' The format used is the merge format, or the column's Format if that is empty. It
                ' may hold the marker 中文金额, which is replaced by the text from EasyFC.ToRMB. An
                ' optional "(fmt)" right after the marker formats the value first and is removed
                ' along with the marker. For "Total 中文金额(0.00)": i is 7, pos2 is 6, and the result
                ' is "Total " plus ToRMB's text. Nothing follows, since Mid starts at 17.
                If Footer <> "" Then
                    v1 = .FooterMerging.Format
                    If v1 = "" Then v1 = .Cols(Col).Format
                    If v1 <> "" Then
                        i = InStr(v1, "中文金额")
                        If i > 0 Then
                            v2 = Mid(v1, i + 4)
                            If Left(v2, 1) = "(" Then
                                pos2 = InStr(v2, ")")
                                If pos2 > 0 Then
                                    v2 = Mid(v2, 2, pos2 - 2)
                                    If v2 <> "" Then Value = Format(Value, v2)
                                End If
                            Else
                                '没有括弧，括弧长度为0
                                pos2 = 0
                            End If
                            Value = Mid(v1, 1, i - 1) & EasyFC.ToRMB(Val(Value), False) & Mid(v1, i + pos2 + 4)
                        Else
                            ' The marker 中文数字 works the same way with EasyFC.ToChineseNumber. A
                            ' format with neither marker is applied with Format directly.
                            i = InStr(v1, "中文数字")
                            If i > 0 Then
                                v2 = Mid(v1, i + 4)
                                If Left(v2, 1) = "(" Then
                                    pos2 = InStr(v2, ")")
                                    If pos2 > 0 Then
                                        v2 = Mid(v2, 2, pos2 - 2)
                                        If v2 <> "" Then Value = Format(Value, v2)
                                    End If
                                Else
                                    '没有括弧，括弧长度为0
                                    pos2 = 0
                                End If
                                Value = Mid(v1, 1, i - 1) & EasyFC.ToChineseNumber(Val(Value)) & Mid(v1, i + pos2 + 4)
                            Else
                                Value = Format(Value, v1)
                            End If
                        End If
                    End If
                End If
                '拉通所有的列，每列都写上相同的Value
                For i = .FooterMerging.MergingStartCol To .FooterMerging.MergingEndCol
                    .FooterGrid.Item(FooterN, i + 1) = Value
                Next
            End If
        End With
    End Sub

    Public Sub SetMergingFooter(ByVal EasyGrid As EasyGrid)
        '这是对连续的多列的处理
        Dim Value As String, v1 As String, v2 As String, v3 As String, pos As Integer, pos2 As Integer, i As Integer
        With EasyGrid
            ' Rebuilds the merged footer text from the stored Footer1Value and Footer2Value of the
            ' FooterMerging column rather than recomputing totals. It uses the same marker and
            ' format rules as SetColFooter. Each footer row is filled only when that column has a
            ' footer text for it.
            If .FooterMerging.Col >= 0 AndAlso .FooterMerging.MergingStartCol >= 0 Then
                v1 = .FooterMerging.Format
                If v1 = "" Then v1 = .Cols(.FooterMerging.Col).Format
                If .Cols(.FooterMerging.Col).Footer1 <> "" Then
                    .FooterMerging.Value1 = Val(.Cols(.FooterMerging.Col).Footer1Value)
                    Value = .FooterMerging.Value1
                    If v1 <> "" Then
                        pos = InStr(v1, "中文金额")
                        If pos > 0 Then
                            v2 = Mid(v1, pos + 4)
                            If Left(v2, 1) = "(" Then
                                pos2 = InStr(v2, ")")
                                If pos2 > 0 Then
                                    v2 = Mid(v2, 2, pos2 - 2)
                                    If v2 <> "" Then Value = Format(Value, v2)
                                End If
                            Else
                                '没有括弧，括弧长度为0
                                pos2 = 0
                            End If
                            Value = Mid(v1, 1, pos - 1) & EasyFC.ToRMB(Val(Value), False) & Mid(v1, pos + pos2 + 4)
                        Else
                            '中文数字的搜索
                            pos = InStr(v1, "中文数字")
                            If pos > 0 Then
                                v3 = Mid(v1, pos + 4)
                                If Left(v3, 1) = "(" Then
                                    pos2 = InStr(v3, ")")
                                    If pos2 > 0 Then
                                        v3 = Mid(v3, 2, pos2 - 2)
                                        If v3 <> "" Then Value = Format(Value, v3)
                                    End If
                                Else
                                    '没有括弧，括弧长度为0
                                    pos2 = 0
                                End If
                                Value = Mid(v1, 1, pos - 1) & EasyFC.ToChineseNumber(Val(Value)) & Mid(v1, pos + pos2 + 4)
                            Else
                                Value = Format(Value, v1)
                            End If
                        End If
                    End If
                    ' After formatting, a result of exactly "0" or an empty result is shown as a
                    ' single space.
                    If Value = "0" Or Value = "" Then
                        Value = " "
                    End If
                    For i = .FooterMerging.MergingStartCol To .FooterMerging.MergingEndCol
                        .FooterGrid.Item(0, i + 1) = Value
                    Next
                End If
                If .Cols(.FooterMerging.Col).Footer2 <> "" Then
                    .FooterMerging.Value2 = Val(.Cols(.FooterMerging.Col).Footer2Value)
                    Value = .FooterMerging.Value2
                    If v1 <> "" Then
                        pos = InStr(v1, "中文金额")
                        If pos > 0 Then
                            v2 = Mid(v1, pos + 4)
                            If Left(v2, 1) = "(" Then
                                pos2 = InStr(v2, ")")
                                If pos2 > 0 Then
                                    v2 = Mid(v2, 2, pos2 - 2)
                                    If v2 <> "" Then Value = Format(Value, v2)
                                End If
                            Else
                                '没有括弧，括弧长度为0
                                pos2 = 0
                            End If
                            Value = Mid(v1, 1, pos - 1) & EasyFC.ToRMB(Val(Value), False) & Mid(v1, pos + pos2 + 4)
                        Else
                            '中文数字的搜索
                            pos = InStr(v1, "中文数字")
                            If pos > 0 Then
                                v3 = Mid(v1, pos + 4)
                                If Left(v3, 1) = "(" Then
                                    pos2 = InStr(v3, ")")
                                    If pos2 > 0 Then
                                        v3 = Mid(v3, 2, pos2 - 2)
                                        If v3 <> "" Then Value = Format(Value, v3)
                                    End If
                                Else
                                    '没有括弧，括弧长度为0
                                    pos2 = 0
                                End If
                                Value = Mid(v1, 1, pos - 1) & EasyFC.ToChineseNumber(Val(Value)) & Mid(v1, pos + pos2 + 4)
                            Else
                                Value = Format(Value, v1)
                            End If
                        End If
                    End If
                    If Value = "0" Or Value = "" Then
                        Value = " "
                    End If
                    For i = .FooterMerging.MergingStartCol To .FooterMerging.MergingEndCol
                        .FooterGrid.Item(1, i + 1) = Value
                    Next
                End If
            End If
        End With
    End Sub

    Public Sub SetGridColFieldType(ByVal EasyGrid As EasyGrid, ByVal Col As Integer, ByVal FieldType As EasyGrid.Column.FieldTypeEnum)
        With EasyGrid.FlexGrid
            ' The FlexGrid column at Col + 1 gets its DataType from the EasyGrid field type.
            ' Boolean gets the Boolean type, while Object and all other types are cleared to
            ' Nothing. For Image the DataType is left as it was. The whole grid switches to owner
            ' drawing only when the column's DB_EditorType is 1 and SynLoadImage is on.
            Select Case FieldType
                Case EasyGrid.Column.FieldTypeEnum.Boolean
                    .Cols(Col + 1).DataType = GetType(Boolean)
                Case EasyGrid.Column.FieldTypeEnum.Image
                    If EasyGrid.Cols(Col).DB_EditorType = 1 AndAlso _
                        EasyGrid.SynLoadImage Then
                        EasyGrid.FlexGrid.DrawMode = DrawModeEnum.OwnerDraw
                    End If
                Case EasyGrid.Column.FieldTypeEnum.Object  'lookup数据类型处理
                    .Cols(Col + 1).DataType = Nothing
                Case Else
                    .Cols(Col + 1).DataType = Nothing
            End Select
        End With
    End Sub

    Public Function GetDigit(ByVal StrDigit As String) As Double
        Dim i As Integer, Temp As String = ""
        ' Strips a formatted number down to digits, ".", "-" and upper-case "E", then reads it
        ' with Val, so "1,234.50" gives 1234.5. A trailing "%" divides by 100, so "12.5%" gives
        ' 0.125.
        StrDigit = Trim(StrDigit)
        For i = 1 To Len(StrDigit)
            Temp = Temp & IIf((IsNumeric(Mid(StrDigit, i, 1))) Or (Mid(StrDigit, i, 1) = ".") Or (Mid(StrDigit, i, 1) = "-") Or (Mid(StrDigit, i, 1) = "E"), Mid(StrDigit, i, 1), "")
        Next
        GetDigit = IIf(Right(StrDigit, 1) <> "%", Val(Temp), (Val(Temp) / 100))
    End Function

    '取得域的Field Type 返回一个 1(string)/2(numeric)/3(Date)/4(Boolean) Integer
    Public Function GetFieldType(ByVal DbType As Type) As Integer
        ' Matching is on Type.Name, so only framework type names matter. Types such as Byte or
        ' Guid fall through to 0.
        Select Case DbType.Name
            Case "String", "Char"
                GetFieldType = 1
            Case "Double", "Decimal", "Short", "Single", "Long", "Integer", "Int16", "Int32", "Int64"
                GetFieldType = 2
            Case "DateTime"
                GetFieldType = 3
            Case "Boolean"
                GetFieldType = 4
            Case Else
                GetFieldType = 0
        End Select
    End Function

    Public Function GetDataType(ByVal FieldType As EasyGrid.Column.FieldTypeEnum) As Type
        ' Image, Object and any other field type map to String.
        Select Case FieldType
            Case EasyGrid.Column.FieldTypeEnum.Numeric
                Return GetType(Double)
            Case EasyGrid.Column.FieldTypeEnum.Date
                Return GetType(DateTime)
            Case EasyGrid.Column.FieldTypeEnum.Boolean
                Return GetType(Boolean)
            Case Else
                Return GetType(String)
        End Select
    End Function

    Private Function LocateWhere(ByVal strSQL As String, ByVal start As Integer) As Integer
        Dim iEndPos As Integer

        ' Finds the word where with a space or line feed on each side, starting from start.
        ' Matching is exact, so the caller lowercases first. The position returned is that of the
        ' leading space or line feed, one before the w, and 0 means not found. Text with CR LF
        ' line ends also matches, since the LF comes right before the word.
        iEndPos = InStr(start, strSQL, " where ")
        If iEndPos = 0 Then
            iEndPos = InStr(start, strSQL, vbLf & "where ")
        End If
        If iEndPos = 0 Then
            iEndPos = InStr(start, strSQL, " where" & vbLf)
        End If
        If iEndPos = 0 Then
            iEndPos = InStr(start, strSQL, vbLf & "where" & vbLf)
        End If
        LocateWhere = iEndPos
    End Function

    ' $$=================================================================$$
    ' @function：  找第一个不在括弧中的"where"的位置
    ' @argument:   strSQL....................SQL语句
    ' @return：    Integer...................where的位置，0--没找到
    ' $$=================================================================$$
    Public Function FindSQLWhere(ByVal strSQL As String) As Integer
        Dim iEndPos As Integer

        ' Lowercasing here is what lets LocateWhere match WHERE in any case.
        strSQL = LCase(strSQL)
        iEndPos = LocateWhere(strSQL, 1)
        ' A candidate is accepted only if the brackets before it and after it are balanced, which
        ' rejects a where inside a subquery. For "select a from (select b from t where c=1) x
        ' where d=2", the first where has one "(" and no ")" before it and is skipped. The second
        ' has one of each before it and is returned. With no match the result stays 0.
        Do While iEndPos <> 0
            '先检查一下strSQL中的括弧
            If BracketRight(strSQL, 1, iEndPos - 1) AndAlso _
               BracketRight(strSQL, iEndPos + 1, Len(strSQL)) Then
                '通过括号检查，前后的括弧是平衡的
                FindSQLWhere = iEndPos
                Exit Function
            End If
            ' The search resumes one past the rejected candidate.
            iEndPos = LocateWhere(strSQL, iEndPos + 1)
        Loop
    End Function

    Private Function BracketRight(ByVal strSQL As String, ByVal startIndex As Integer, ByVal endIndex As Integer) As Boolean
        Dim ss As String, i As Integer, LeftBracketCount As Integer, RightBracketCount As Integer
        ' Only the counts of "(" and ")" in the range are compared, not their order, so ")("
        ' counts as balanced. An empty range is balanced.
        For i = startIndex To endIndex
            ss = Mid(strSQL, i, 1)
            If ss = "(" Then
                LeftBracketCount += 1
            ElseIf ss = ")" Then
                RightBracketCount += 1
            End If
        Next
        BracketRight = (LeftBracketCount = RightBracketCount)
    End Function

    ''' <summary>
    ''' 公式列表
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure ExpList
        ''' <summary>
        ''' Each entry is one dependent column found by FieldSum. Order is its "&lt;n&gt;" priority
        ''' (0 if none), Col is its index, and Express is its expression with the prefix removed.
        ''' </summary>
        Dim Order As Integer
        Dim Col As Integer
        Dim Express As String
    End Structure

End Module
