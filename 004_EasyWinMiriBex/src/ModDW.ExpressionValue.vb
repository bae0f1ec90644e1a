' Evaluates expressions attached to a data window and uses them to decide whether rows in its
' grids may be edited. GetBaseItemExpressionValue takes one of two paths. For an ordinary
' expression it splices grid footer values, grid cell values, base item values and the operate
' mode into the text as literals, then passes the text to EasyFC.Evaluate. For an expression
' prefixed "@DB:" it builds a SQL select with bracketed field references replaced by delimited
' values, then runs it on the main connection or on another system's source connection. CanAddRow,
' CanDelRow and CanMoveRow read tab-separated parts 2, 3 and 4 of a grid's DB_EditableExpress,
' evaluate a non-empty part against the grid's current row, and warn and refuse when the result is
' false.
Imports Easy.Win
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.EasyPrint
Imports Easy.Win.FC
Imports Easy.Win.EasyWhere

Partial Module ModDW

    Public Function GetBaseItemExpressionValue(ByVal dw As Easy.Win.MiriBex.DataWindow, ByVal Expression As String) As Object
        ' The prefix check is case-sensitive, so anything not starting with exactly "@DB:" is
        ' evaluated locally.
        If Strings.Left(Expression, 4) <> "@DB:" Then
            ' System parameters are expanded first so the later searches see the final text.
            Expression = EasyWhere.SetSysPara(Expression)
            Dim str, txt As String
            ' LCase keeps the string length, so positions found in the lower-cased copy are
            ' applied directly to the original text.
            Dim pos As Integer = InStr(LCase(Expression), "gridfooter")
            Do While pos > 0
                Dim col, avg As Integer
                ' Besides the grid, GetGridInExpression hands back through its arguments the
                ' matched text in str, the column index and a footer selector; a selector of 1
                ' reads Footer1Value and anything else reads Footer2Value.
                Dim Obj As Object = GetGridInExpression(dw, Expression, str, pos, col, avg)
                If Not Obj Is Nothing Then
                    If avg = 1 Then
                        txt = CStr(Obj.Cols(col).Footer1Value)
                    Else
                        txt = CStr(Obj.Cols(col).Footer2Value)
                    End If
                    ' The matched reference is cut out and the footer value put in its place. pos
                    ' then moves past the inserted text, so with pos 5 and txt "12.5" the next
                    ' search starts at 10 and skips over the value.
                    Expression = Strings.Left(Expression, pos - 1) & txt & Mid(Expression, pos + Len(str))
                    pos += Len(txt)
                End If
                ' When no grid is returned, pos is unchanged and the search simply continues from
                ' the next character.
                pos = InStr(pos + 1, LCase(Expression), "gridfooter")
            Loop
            pos = InStr(LCase(Expression), "griditem")
            Do While pos > 0
                Dim col As Integer
                Dim Obj As Object = GetGridInExpression(dw, Expression, str, pos, col, 1)
                If Not Obj Is Nothing Then
                    txt = Obj.Item(, col)
                    ' Empty cells become 0 for numeric columns and an empty string literal
                    ' otherwise, so the evaluated text stays well formed.
                    If IsNothing(txt) Then
                        Select Case Obj.Cols(col).FieldType
                            Case EasyFC.FieldType.Numeric, EasyFC.FieldType.Numeric
                                txt = "0"
                            Case Else
                                txt = """"""
                        End Select
                    Else
                        Select Case Obj.Cols(col).FieldType
                            Case EasyFC.FieldType.Date
                                ' Dates are wrapped in CDate("...") so they compare as dates;
                                ' other text is escaped by ExprEncode and double-quoted.
                                txt = "CDate(""" & txt & """)"
                            Case Else
                                txt = """" & EasyFC.ExprEncode(txt) & """"
                        End Select
                    End If
                    Expression = Strings.Left(Expression, pos - 1) & txt & Mid(Expression, pos + Len(str))
                    pos += Len(txt)
                End If
                pos = InStr(pos + 1, LCase(Expression), "griditem")
            Loop

            ' GetBaseItemInExpression advances pos and sets str through its arguments, and the
            ' loop ends when it returns Nothing.
            pos = 1
            Dim obj1 As Object = GetBaseItemInExpression(dw, Expression, str, pos)
            Do While Not obj1 Is Nothing
                ' Numeric values are inserted unquoted and dates as a CDate literal, with an empty
                ' date becoming "". Everything else is encoded and quoted.
                Select Case obj1.DataType
                    Case EasyFC.FieldType.Numeric, EasyFC.FieldType.Numeric
                        txt = CStr(obj1.Value)
                    Case EasyFC.FieldType.Date
                        If obj1.Value <> Nothing Then
                            txt = "CDate(""" & obj1.Value & """)"
                        Else
                            txt = """"""
                        End If
                    Case Else
                        txt = """" & EasyFC.ExprEncode(CStr(obj1.Value)) & """"
                End Select
                Expression = Strings.Left(Expression, pos - 1) & txt & Mid(Expression, pos + Len(str))
                ' The extra 1 starts the next lookup after the inserted literal.
                pos += Len(txt) + 1
                obj1 = Nothing
                obj1 = GetBaseItemInExpression(dw, Expression, str, pos)
            Loop
            '?operatemode在表达式中被用于dataname特征控制时，不需要两边加双引号，可直接用字符串比较
            Do While InStr(Expression, "@OperateMode") > 0
                Expression = Replace(Expression, "@OperateMode", CInt(dw.OperateMode), , , CompareMethod.Binary)
            Loop
            '在上面处理完成后的表达式，全部以100%的字符串形式来计算求值。
            '只要求值符合需要返回的逻辑型思想即可！
            '这一处理已经改变了DW中所有使用比较/逻辑运算符的求值方法，不需要全部修改过去.
            GetBaseItemExpressionValue = EasyFC.Evaluate(Expression)
        Else
            ' Drops the four-character "@DB:" prefix.
            Expression = Mid$(Expression, 5)

            Dim DBSysID As Integer
            ' When a second "$" exists, Mid takes the code between the two dollar signs. For
            ' "$BillDB$C_GetDW" the second "$" is at 8, which yields "BillDB" and leaves
            ' "C_GetDW". The code, with quotes doubled, looks up FSystemID in t_DBSource.
            If Strings.Left(Expression, 1) = "$" AndAlso InStr(2, Expression, "$") >= 2 Then
                '可以调用其它系统的数据库中的函数，格式如："DW,@DB:$BillDB$C_GetDW"
                DBSysID = CnnMain.GetSingleValue("Select FSystemID from t_DBSource Where FSystemCode='" & Replace(Mid(Expression, 2, InStr(2, Expression, "$") - 2), "'", "''") & "'")
                Expression = Mid(Expression, InStr(2, Expression, "$") + 1)
            End If

            Expression = EasyWhere.SetSysPara(Expression)
            Dim pos, endpos As Integer
            ' Each [name] is replaced by its value, delimited by the mark that GetMark returns for
            ' the type; an empty mark inserts the value raw, otherwise SQLEncode escapes it first.
            pos = InStr(Expression, "[")
            If pos > 0 Then
                Dim fieldname As String
                Dim d, str As String
                Dim ckdw As Object
                Dim ckGrid As EasyGrid
                Do While pos > 0
                    If pos > 0 Then
                        endpos = InStr(pos + 1, Expression, "]")
                        If endpos > 0 Then
                            fieldname = Mid(Expression, pos + 1, endpos - pos - 1)
                            ckdw = BaseItemEditor(dw, fieldname)
                            If Not ckdw Is Nothing Then
                                d = EasyFC.GetMark(ckdw.DataType)
                                If d = "" Then
                                    str = CStr(ckdw.Value)
                                Else
                                    str = EasyFC.SQLEncode(CStr(ckdw.Value))
                                End If
                                Expression = Strings.Left(Expression, pos - 1) & d & str & d & Mid(Expression, endpos + 1)
                            Else
                                ' When no base item editor matches, a dotted name is split at its
                                ' first dot into a grid name and a column name, and the grid's
                                ' current-row cell is used.
                                Dim p As Integer = InStr(fieldname, ".")
                                If p > 0 Then
                                    ckGrid = dw.Grid(Strings.Left(fieldname, p - 1))
                                    If Not ckGrid Is Nothing Then
                                        fieldname = Mid(fieldname, p + 1)
                                        p = ckGrid.Cols.IndexOf(fieldname)
                                        If p >= 0 Then
                                            d = EasyFC.GetMark(ckGrid.Cols(p).FieldType)
                                            If d = "" Then
                                                str = CStr(ckGrid.Item(Col:=p))
                                            Else
                                                str = EasyFC.SQLEncode(CStr(ckGrid.Item(Col:=p)))
                                            End If
                                            Expression = Strings.Left(Expression, pos - 1) & d & str & d & Mid(Expression, endpos + 1)
                                        Else
                                            ' An unknown column, grid or field shows a warning and
                                            ' leaves the function, which then returns Nothing.
                                            MsgBox("计算表达式内无效的表格列对象：[" & fieldname & "]！", MsgBoxStyle.Exclamation)
                                            Exit Function
                                        End If
                                    Else
                                        MsgBox("计算表达式内无效的表格列对象：[" & fieldname & "]！", MsgBoxStyle.Exclamation)
                                        Exit Function
                                    End If
                                Else
                                    MsgBox("计算表达式内无效的字段对象：[" & fieldname & "]！", MsgBoxStyle.Exclamation)
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    ' The next search starts past the inserted value, so brackets inside that
                    ' value are not processed again.
                    pos = InStr(pos + Len(str) + 1, Expression, "[")
                Loop
            End If
            Dim s1 As String
            s1 = Expression
            ' A bare function call becomes "Select dbo.<call>", so "C_GetDW(1)" runs as "Select
            ' dbo.C_GetDW(1)". Text already beginning with "select " in any case runs as written.
            If LCase(Strings.Left(s1, 7)) <> "select " Then
                s1 = "Select dbo." & s1
            End If
            '类库中的函数调用，用类库的数据库连接即可.
            '单据上的自定义函数,要用Master.....
            If DBSysID = 0 Then
                ' DBSysID stays 0 when no "$code$" prefix was given, so the main connection runs
                ' the query.
                GetBaseItemExpressionValue = CnnMain.GetSingleValue(s1)
            Else
                ' The Finally block closes and disposes the source connection unless
                ' BuildSrcConnection returned CnnMain itself, which has to stay open for other
                ' callers.
                Dim db = EasyUser.BuildSrcConnection(CnnMain, DBSysID)
                Try
                    GetBaseItemExpressionValue = db.GetSingleValue(s1)
                Finally
                    If db Is CnnMain Then
                    Else
                        db.Close()
                        db.Dispose()
                        db = Nothing
                    End If
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' An empty tab part 2 allows the add. Otherwise the expression is evaluated for the grid's
    ''' current row through the overload that takes the grid and row, and a false result shows a
    ''' localized warning and returns False.
    ''' </summary>
    Public Function CanAddRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        Dim Expression As String
        Expression = Trim(EasyFC.GetSubString(Grid.DB_EditableExpress, vbTab, 2))
        If Expression <> "" Then
            If Not GetBaseItemExpressionValue(dw, Grid, Grid.Row, Expression) Then
                MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.NotCanAddRow", "没有满足可增行表达式，不能增行！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Return False
            End If
        End If

        CanAddRow = True
    End Function

    ''' <summary>
    ''' Same rule as CanAddRow, using tab part 3 for deleting a row.
    ''' </summary>
    Public Function CanDelRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        Dim Expression As String
        Expression = Trim(EasyFC.GetSubString(Grid.DB_EditableExpress, vbTab, 3))
        If Expression <> "" Then
            If Not GetBaseItemExpressionValue(dw, Grid, Grid.Row, Expression) Then
                MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.NotCanDelRow", "没有满足可删行表达式，不能删行！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Return False
            End If
        End If

        CanDelRow = True
    End Function

    ''' <summary>
    ''' Same rule using tab part 4; its warning covers both moving and inserting rows.
    ''' </summary>
    Public Function CanMoveRow(ByVal dw As DataWindow, ByVal Grid As EasyGrid) As Boolean
        Dim Expression As String
        Expression = Trim(EasyFC.GetSubString(Grid.DB_EditableExpress, vbTab, 4))
        If Expression <> "" Then
            If Not GetBaseItemExpressionValue(dw, Grid, Grid.Row, Expression) Then
                MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.NotCanMoveRow", "没有满足可移动行表达式，不能移动或插行！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Return False
            End If
        End If

        CanMoveRow = True
    End Function

End Module
