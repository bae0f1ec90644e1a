Imports System.CodeDom.Compiler
Imports System.Reflection
Imports MSScriptControl

Module EasyMod
    ''' <summary>
    ''' Created lazily by exeScript with VBScript as its language, then reused for every later
    ''' evaluation.
    ''' </summary>
    Private MSScript As ScriptControl
    ''' <summary>
    ''' provider and cp are built together by whichever of Evaluate or EvaluateExpressionRight
    ''' compiles first, then shared. cp asks for an in-memory library that references System and the
    ''' VB runtime.
    ''' </summary>
    Private provider As CodeDomProvider
    Private cp As CompilerParameters
    ''' <summary>
    ''' Returns the n-th field (1-based) of Expression split on Delimiter. It returns an empty
    ''' string when n is zero, negative or past the last field; for example ("a,b,c", ",", 2) gives
    ''' "b" and n = 4 gives "".
    ''' </summary>
    Public Function GetSubString(ByVal Expression As String, ByVal Delimiter As String, ByVal n As Short) As String
        Dim strArr() As String
        strArr = Split(Expression, Delimiter)
        If n > 0 And n <= strArr.Length Then
            GetSubString = strArr(n - 1)
        Else
            GetSubString = ""
        End If
    End Function
    ''' <summary>
    ''' Counts the fields Split would give, treating an empty expression or delimiter as zero
    ''' fields. "a,b,c" with "," gives 3, and text without the delimiter gives 1.
    ''' </summary>
    Public Function GetSubStringN(ByVal Expression As String, ByVal Delimiter As String) As Short
        If Expression = "" Or Delimiter = "" Then
            GetSubStringN = 0
        Else
            GetSubStringN = Split(Expression, Delimiter).Length
        End If
    End Function
    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal; for example
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Public Function SQLEncode(ByVal mString As String) As String
        Dim n As Integer
        n = InStr(1, mString, "'")
        While n <> 0
            ' The typographic quote written here is discarded by the next line, which rebuilds the
            ' string around position n without that character.
            Mid$(mString, n, 1) = "’"
            mString = Left$(mString, n - 1) & "''" & Mid$(mString, n + 1)
            ' Resumes two past n so the search starts after the inserted pair; finding them again
            ' would loop forever.
            n = InStr(n + 2, mString, "'")
        End While
        SQLEncode = mString
    End Function
    ''' <summary>
    ''' Makes text fit inside a double-quoted script string literal. Straight and curly double
    ''' quotes become a doubled straight quote, CR becomes a space, and LF becomes a concatenation
    ''' with Chr(10); for example say "hi" becomes say ""hi"".
    ''' </summary>
    Public Function ExprEncode(ByVal mString As String) As String
        Dim n As Integer
        '双引号
        n = InStr(1, mString, """")
        While n <> 0
            Mid$(mString, n, 1) = " "
            mString = Left$(mString, n - 1) & """""" & Mid$(mString, n + 1)
            ' Skips past both inserted quotes; restarting at n+1 would hit the second one and keep
            ' doubling.
            n = InStr(n + 2, mString, """")
        End While
        '左双引号
        n = InStr(1, mString, ChrW(8220))
        While n <> 0
            Mid$(mString, n, 1) = " "
            mString = Left$(mString, n - 1) & """""" & Mid$(mString, n + 1)
            n = InStr(n + 2, mString, ChrW(8220))
        End While
        '右双引号
        n = InStr(1, mString, ChrW(8221))
        While n <> 0
            Mid$(mString, n, 1) = " "
            mString = Left$(mString, n - 1) & """""" & Mid$(mString, n + 1)
            n = InStr(n + 2, mString, ChrW(8221))
        End While
        '回车
        n = InStr(1, mString, vbCr)
        While n <> 0
            ' Assigning an empty string through the Mid statement leaves the text unchanged; the
            ' actual replacement is done by the next line.
            Mid$(mString, n, 1) = ""
            mString = Left$(mString, n - 1) & " " & Mid$(mString, n + 1)
            ' n+1 is enough here because the CR was replaced by a single space.
            n = InStr(n + 1, mString, vbCr)
        End While
        '换行
        n = InStr(1, mString, vbLf)
        While n <> 0
            Mid$(mString, n, 1) = ""
            ' The LF is swapped for the text " + Chr(10) + ", which closes the surrounding
            ' literal, appends a line-feed character and reopens the literal, so the evaluated
            ' string keeps its line break.
            mString = Left$(mString, n - 1) & """ + Chr(10) + """ & Mid$(mString, n + 1)
            n = InStr(n + 2, mString, vbLf)
        End While
        ExprEncode = mString
    End Function


#Region "表达式解析主程序，需要使用 MICROSOFT SCRIPT CONTROL 脚本控件"
    ''' <summary>
    ''' Counts straight double quotes in the 1-based inclusive range startIndex..endIndex. An even
    ''' count means the character just after endIndex lies outside any string literal, which the IIf
    ''' parser uses to ignore parentheses and commas inside quotes.
    ''' </summary>
    Private Function IsQuotationMatching(ByVal text As String, ByVal startIndex As Integer, ByVal endIndex As Integer) As Boolean
        Dim num3 As Integer
        Dim index As Integer
        num3 = 0
        index = startIndex
        Do While (index <= endIndex)
            If (Mid(text, index, 1) = """") Then
                num3 += 1
            End If
            index += 1
        Loop
        Return ((num3 Mod 2) = 0)
    End Function


    ''' <summary>
    ''' Removes IIf calls one at a time by evaluating each condition and splicing the chosen branch
    ''' back into the text, recursing until none remain, then hands the plain expression to
    ''' exeScript. ScriptOK reports whether the final evaluation worked and is set False when an
    ''' exception escapes the parsing.
    ''' </summary>
    Private Function exeExpr(ByVal Expr As String, ByRef ScriptOK As Boolean) As Object
        Try
            Dim i, m, m2 As Integer
            ' The search is case-insensitive, and positions found in the lowered copy are used
            ' directly on Expr.
            i = InStr(LCase(Expr), "iif")
            While i <> 0
                ' Only an IIf at the start, or right after an operator, bracket, comma, space or
                ' line break, counts, so names that merely contain these letters are skipped.
                If i = 1 OrElse InStr(" +&-*/(=<>," & vbCrLf, Mid(Expr, (i - 1), 1)) > 0 Then
                    ' It must also be followed, after any spaces, by an opening parenthesis.
                    If Left(Trim(Mid(Expr, i + 3)), 1) = "(" Then
                        '若表达式为IIF(...)，判断"的个数
                        Dim m1 As Integer = 0
                        For m = 1 To i - 1
                            If Mid(Expr, m, 1) = """" Then
                                m1 = m1 + 1
                            End If
                        Next
                        ' An odd number of quotes before the match means this IIf sits inside a
                        ' string literal.
                        If (m1 Mod 2) > 0 Then
                            '如果前面有一个双引号没有结束,则寻找后面的双引号
                            m = InStr((i + 4), Expr, """")
                            ' With no quote after the match the literal never closes, so the whole
                            ' text goes to the script engine as it is.
                            If m = 0 Then
                                exeExpr = exeScript(Expr, ScriptOK)
                                Exit Function
                            Else
                                i = InStr(i + 1, LCase(Expr), "iif")
                                Continue While
                            End If
                        End If
                        ' Expr1 is the text before IIf, Expr2 the text after its closing
                        ' parenthesis, Expr3 the bracketed argument list, Expr4 the condition, and
                        ' Expr5 the position of the first top-level comma in Expr3.
                        Dim Expr1, Expr2, Expr3, Expr4 As String, Expr5 As Integer
                        Expr1 = Mid(Expr, 1, i - 1)
                        m1 = 0
                        ' Walks from the IIf's opening parenthesis, counting parentheses outside
                        ' quotes; the loop stops with m on the parenthesis that balances the first
                        ' one.
                        For m = (i + 3) To Len(Expr)
                            Select Case Mid(Expr, m, 1)
                                Case "("
                                    If IsQuotationMatching(Expr, 1, m - 1) Then
                                        m1 = m1 + 1
                                    End If
                                Case ")"
                                    If (IsQuotationMatching(Expr, 1, m - 1)) Then
                                        m2 = m2 + 1
                                    End If
                            End Select
                            If ((m1 > 0) AndAlso (m1 = m2)) Then
                                Exit For
                            End If
                        Next
                        Expr2 = Mid(Expr, m + 1)
                        ' Length m-i-2 takes everything from the opening to the closing
                        ' parenthesis inclusive. For 10+iif(3>2,5,7), i=4 and m=15, so Expr3 is
                        ' (3>2,5,7).
                        Expr3 = Trim(Mid(Expr, i + 3, m - i - 2))
                        m1 = 0
                        m2 = 0
                        i = Len(Expr3)
                        Expr5 = i
                        ' Starts at 2 to skip Expr3's own opening parenthesis, so depth is zero
                        ' (m1 = m2) only between arguments. If no such comma exists, Expr5 stays
                        ' at the full length.
                        For m = 2 To i
                            Select Case Mid(Expr3, m, 1)
                                Case "("
                                    If IsQuotationMatching(Expr3, 1, m - 1) Then
                                        m1 = m1 + 1
                                    End If
                                Case ")"
                                    If (IsQuotationMatching(Expr3, 1, m - 1)) Then
                                        m2 = m2 + 1
                                    End If
                                Case ","
                                    If m1 = m2 Then
                                        Expr5 = m
                                        Exit For
                                    End If
                            End Select
                        Next
                        ' Takes the condition text between the opening parenthesis and the first
                        ' comma; in the example Expr5 = 5 and Expr4 is 3>2.
                        Expr4 = Mid(Expr3, 2, Expr5 - 2)
                        m1 = 0
                        m2 = 0
                        ' Finds the second top-level comma, leaving m on it; in the example m = 7.
                        For m = Expr5 + 1 To i
                            Select Case Mid(Expr3, m, 1)
                                Case "("
                                    If IsQuotationMatching(Expr3, 1, m - 1) Then
                                        m1 = m1 + 1
                                    End If
                                Case ")"
                                    If (IsQuotationMatching(Expr3, 1, m - 1)) Then
                                        m2 = m2 + 1
                                    End If
                                Case ","
                                    If (m1 = m2) Then
                                        Exit For
                                    End If
                            End Select
                        Next
                        Dim Exe1 As String, Exe2 As String
                        '获取TRUE或FALSE 的计算结果
                        If exeExpr(Expr4, ScriptOK) Then
                            ' The true part lies between the two commas ("5" in the example). The
                            ' false part below runs from the second comma up to, but not
                            ' including, the final parenthesis ("7").
                            Exe1 = Trim(Mid(Expr3, Expr5 + 1, (m - Expr5 - 1)))
                        Else
                            Exe1 = Trim(Mid(Expr3, m + 1, Len(Expr3) - m - 1))
                        End If
                        ' A branch already written as a quoted literal is spliced back as it is.
                        If Left(Exe1, 1) = """" AndAlso Right(Exe1, 1) = """" Then
                            Exe2 = Exe1
                        Else
                            ' Other branches are evaluated, and a non-numeric result is wrapped in
                            ' quotes so it re-enters the expression as a string literal.
                            Exe2 = exeExpr(Exe1, ScriptOK)
                            If Not IsNumeric(Exe2) Then Exe2 = """" & Exe2 & """"
                        End If
                        '组合新的表达式并计算
                        Expr = Expr1 & Exe2 & Expr2
                        exeExpr = exeExpr(Expr, ScriptOK)
                        Exit Function
                    End If
                End If
                i = InStr(i + 1, LCase(Expr), "iif")
            End While
            ' Reached when no qualifying IIf is left.
            exeExpr = exeScript(Expr, ScriptOK)
        Catch
            ScriptOK = False
        End Try
    End Function
    ''' <summary>
    ''' Evaluates the text with the shared VBScript engine, creating it on first use. ScriptOK
    ''' becomes False if the engine cannot be created or Eval throws, and a Nothing result is
    ''' replaced by the expression text itself.
    ''' </summary>
    Private Function exeScript(ByVal Expression As String, ByRef ScriptOK As Boolean) As Object
        Dim r As Object
        ScriptOK = True
        If MSScript Is Nothing Then
            Try
                MSScript = New ScriptControl
                MSScript.Language = "VBScript"
            Catch
                ScriptOK = False
                Exit Function
            End Try
        End If
        Try
            r = MSScript.Eval(Expression)
            If r Is Nothing Then
                exeScript = Expression
            Else
                exeScript = r
            End If
        Catch
            ScriptOK = False
        End Try
    End Function
    ''' <summary>
    ''' Tries the script route first. Only when that fails and the text mentions iif does it compile
    ''' the expression as VB.NET code and run it; any compile or run failure returns the original
    ''' text instead of raising.
    ''' </summary>
    Public Function Evaluate(ByVal Expression As String) As Object
        Dim cr As CompilerResults
        Dim w As String
        Dim sw As Boolean
        Dim AppAss As Assembly, TypeInfo As Type, MethodInfo As MethodInfo
        Evaluate = exeExpr(Expression, sw)

        If Not sw Then

            ' Without an iif the failure is final, and the caller gets the input back unchanged.
            If (InStr(LCase(Expression), "iif") = 0) Then
                Evaluate = Expression
                Exit Function
            End If

            If provider Is Nothing Then
                provider = New Microsoft.VisualBasic.VBCodeProvider
                cp = New CompilerParameters
                cp.ReferencedAssemblies.Add("System.dll")
                cp.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")
                cp.GenerateExecutable = False
                cp.GenerateInMemory = True
            End If
            w = "Imports System" & vbLf
            w = w & "Imports System.Math" & vbLf
            w = w & "Imports Microsoft.VisualBasic" & vbLf
            w = w & "Public Module Mode" & vbLf
            w = w & "Public Function Func() As Object" & vbLf
            ' The expression becomes the body of Return in a generated module Mode, so it must be
            ' a single VB.NET expression. Thanks to the Imports above, it may use members of
            ' System.Math and the VB runtime unqualified.
            w = w & "Return " & Expression & vbLf
            w = w & "End Function" & vbLf
            w = w & "End Module" & vbLf
            ' Each call compiles and loads a fresh in-memory assembly.
            cr = provider.CompileAssemblyFromSource(cp, w)
            Try
                If cr.Errors.HasErrors Then Evaluate = Expression : Exit Function
                AppAss = cr.CompiledAssembly
                ' Mode and Func are looked up by name, so these strings must match the generated
                ' source above.
                TypeInfo = AppAss.GetType("Mode")
                MethodInfo = TypeInfo.GetMethod("Func", Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                Evaluate = MethodInfo.Invoke(Nothing, New Object() {})
            Catch
                Evaluate = Expression
            End Try
        End If
    End Function

    ''' <summary>
    ''' Checks whether an expression can be evaluated, using the same two routes as Evaluate but
    ''' returning only success. The compiled route actually runs the code, so any side effects of
    ''' the expression still happen.
    ''' </summary>
    Public Function EvaluateExpressionRight(ByVal Expression As String) As Boolean
        Dim cr As CompilerResults
        Dim w As String
        Dim sw As Boolean
        Dim AppAss As System.Reflection.Assembly
        Dim TypeInfo As System.Type
        Dim MethodInfo As System.Reflection.MethodInfo
        exeExpr(Expression, sw)
        If (sw = True) Then
            EvaluateExpressionRight = True
            Exit Function
        End If


        ' Here sw is False, so an expression without iif is reported as not evaluable.
        If (InStr(LCase(Expression), "iif") = 0) Then
            EvaluateExpressionRight = sw
            Exit Function
        End If

        If provider Is Nothing Then
            provider = New Microsoft.VisualBasic.VBCodeProvider
            cp = New CompilerParameters
            cp.ReferencedAssemblies.Add("System.dll")
            cp.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")
            cp.GenerateExecutable = False
            cp.GenerateInMemory = True
        End If
        w = "Imports System" & vbLf
        w = w & "Imports System.Math" & vbLf
        w = w & "Imports Microsoft.VisualBasic" & vbLf
        w = w & "Public Module Mode" & vbLf
        w = w & "Public Function Func() As Object" & vbLf
        w = w & "Return " & Expression & vbLf
        w = w & "End Function" & vbLf
        w = w & "End Module" & vbLf
        cr = provider.CompileAssemblyFromSource(cp, w)
        Try
            If cr.Errors.HasErrors Then EvaluateExpressionRight = False : Exit Function
            AppAss = cr.CompiledAssembly
            TypeInfo = AppAss.GetType("Mode")
            MethodInfo = TypeInfo.GetMethod("Func", Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            ' The returned value is ignored; only whether Invoke throws matters.
            MethodInfo.Invoke(Nothing, New Object() {})
            EvaluateExpressionRight = True
        Catch
            EvaluateExpressionRight = False
        End Try
    End Function
#End Region
#Region "数字至人民币的大小写"
    ''' <summary>
    ''' Gives the length of the number's text form after trimming the leading space Str adds to
    ''' non-negative values; 123.45 gives 6.
    ''' </summary>
    Private Function MoneyLength(ByRef a As Double) As Short
        Return Len(Trim(Str(a)))
    End Function

    ''' <summary>
    ''' Gives the 1-based position of the decimal point in that text, or 0 when there is none;
    ''' 123.45 gives 4.
    ''' </summary>
    Private Function TakePoint(ByRef a As Double) As Short
        Dim i As Short, m As Short
        m = 0
        For i = 1 To MoneyLength(a)
            If Mid(Trim(Str(a)), i, 1) = "." Then
                m = i
                Exit For
            End If
        Next
        TakePoint = m
    End Function

    ''' <summary>
    ''' Maps a single digit 0-9 to its financial numeral and anything else to an empty string.
    ''' </summary>
    Private Function ToChinese(ByVal a As Short) As String
        If a > 9 Or a < 0 Then
            ToChinese = ""
            Exit Function
        End If
        Select Case a
            Case 0
                ToChinese = "零"
            Case 1
                ToChinese = "壹"
            Case 2
                ToChinese = "贰"
            Case 3
                ToChinese = "叁"
            Case 4
                ToChinese = "肆"
            Case 5
                ToChinese = "伍"
            Case 6
                ToChinese = "陆"
            Case 7
                ToChinese = "柒"
            Case 8
                ToChinese = "捌"
            Case 9
                ToChinese = "玖"
        End Select
    End Function

    ''' <summary>
    ''' Converts an amount to capital Chinese currency wording, with at most ten integer digits and
    ''' two decimal digits; further digits are dropped, not rounded. JD replaces the minus sign with
    ''' a debit or credit prefix.
    ''' </summary>
    Public Function ToRMB(ByVal Number As Double, Optional ByVal JD As Boolean = False) As String
        Dim TheLast As Short, Yushu As Short, KL As String, i As Short, m As Short, Point As Short, n As Short, Mno As Short, j As Short
        Dim bol1 As Boolean = False
        Dim bol2 As Boolean = False
        ' The unit table is indexed so that the integer digit k places from the right (k = 1 for
        ' units) uses StrA(10 - k). Index 9 is the yuan unit, and 10 and 11 are the jiao and fen
        ' units.
        Dim StrA(11) As String
        Dim Num As String
        StrA(0) = "拾"
        StrA(1) = "亿"
        StrA(2) = "仟"
        StrA(3) = "佰"
        StrA(4) = "拾"
        StrA(5) = "万"
        StrA(6) = "仟"
        StrA(7) = "佰"
        StrA(8) = "拾"
        StrA(9) = "圆"
        StrA(10) = "角"
        StrA(11) = "分"
        If Number < 0 Then
            bol1 = True
            Number = Math.Abs(Number)
        End If

        If Number = 0 Then
            ToRMB = "零"
        Else
            ToRMB = ""
            ' Num is the decimal point position, or one past the last character for whole numbers,
            ' so Num - 1 is the count of integer digits.
            Num = TakePoint(Number)
            If Num = 0 Then Num = MoneyLength(Number) + 1
            If Num - 1 > 10 Then
                ToRMB = "****数据溢出****"
                Exit Function
            End If
            ' bol2 marks an amount below one, where Str writes no integer digits (0.5 becomes .5);
            ' the integer part is then left empty.
            If Num = 1 Or (Num = 2 And Mid(Trim(Str(Number)), Num - 1, 1) = "0") Then
                bol2 = True
            Else
                If Num = 0 Then Num = MoneyLength(Number) + 1
                TheLast = Num - 1
                Point = Num - 1
                ' Builds the integer wording right to left by prepending, in order: a unit when
                ' the digit is non-zero (yuan always), the wan and yi markers at their positions
                ' once, then the digit, unless it is a zero next to a zero or next to a group unit
                ' already at the front.
                For j = 9 To 10 - TheLast Step -1
                    n = Int(Val(Mid(Trim(Str(Number)), Point, 1)))
                    ' Trace for 105: units 5 gives 伍圆, tens 0 gives 零伍圆, hundreds 1 gives 壹佰零伍圆.
                    ' For 100 both zeros are skipped because 圆 stays at the front, giving 壹佰圆.
                    If n <> 0 Then ToRMB = StrA(j) & ToRMB Else If j = 9 Then ToRMB = StrA(j) & ToRMB
                    ' Group markers are added even for a zero digit, so 100000 still reads 壹拾万圆;
                    ' the front check keeps a marker from being added twice.
                    If (j = 5 Or j = 1) And Not (Mid(ToRMB, 1, 1) = "万" And StrA(j) = "万") And Not (Mid(ToRMB, 1, 1) = "亿" And StrA(j) = "亿") Then ToRMB = StrA(j) & ToRMB
                    KL = Mid(Trim(ToRMB), 1, 1)
                    If KL <> "零" And Not (KL = "圆" And n = 0) And Not (KL = "万" And n = 0) And Not (KL = "亿" And n = 0) Then
                        ToRMB = ToChinese(Int(n)) & ToRMB
                    End If
                    Point = Point - 1
                Next
                ' With more than eight integer digits, an all-zero wan group leaves a bare 万 after
                ' 亿, which is cut out here, so 100000000 gives 壹亿圆. The untrimmed Str text has a
                ' leading space, so Num - 7 in it addresses the four digits of the wan group.
                If Num > 9 AndAlso (Mid(Str(Number), Num - 7, 4) = "0000") Then
                    For i = 1 To Len(ToRMB)
                        If (Mid(ToRMB, CType(i, Integer), 1) = "万") Then
                            Mno = i
                            Exit For
                        End If
                    Next
                    ToRMB = Mid(ToRMB, 1, Mno - 1) & Mid(ToRMB, Mno + 1)
                End If
            End If
            ' i and Yushu are the first and second decimal digits, read just after the point.
            i = Int(Val(Mid(Trim(Str(Number)), Num + 1, 1)))
            Yushu = Int(Val(Mid(Trim(Str(Number)), Num + 2, 1)))
            If Num < MoneyLength(Number) Then

                ' Only two decimal places are used; further digits are ignored.
                m = MoneyLength(Number) - Num
                If m > 2 Then m = 2
                ' Str drops trailing zeros, so 00 here comes from a later non-zero digit (e.g.
                ' 5.001). The integer wording is then returned without 整, and an amount below one
                ' becomes 零.
                If m = 2 And Mid(Str(Number), Num + 2, 2) = "00" Then
                    If bol2 Then ToRMB = "零"
                    Exit Function
                End If
                If m = 1 Or m = 2 Then
                    If m = 1 Then
                        ' A zero jiao digit is written as 零 without its unit, so 12.05 gives
                        ' 壹拾贰圆零伍分.
                        ToRMB = ToRMB & ToChinese(Int(i))
                        If ToChinese(Int(i)) <> "零" Then ToRMB = ToRMB & "角"
                    Else
                        If m = 2 Then
                            ToRMB = ToRMB & ToChinese(Int(i))
                            If ToChinese(Int(i)) <> "零" Then ToRMB = ToRMB & "角"
                            ToRMB = ToRMB & ToChinese(Int(Yushu))
                            If ToChinese(Int(Yushu)) <> "零" Then ToRMB = ToRMB & "分"
                        End If
                    End If
                Else
                    ToRMB = ToRMB & "整"
                End If
            Else
                ' Whole numbers get the 整 suffix, e.g. 壹佰零伍圆整.
                ToRMB = ToRMB & "整"
            End If
            ' With JD, negatives are marked as debit (借) and others as credit (贷); otherwise only
            ' negatives get 负.
            If JD Then
                If bol1 Then
                    ToRMB = "借：" & ToRMB
                Else
                    ToRMB = "贷：" & ToRMB
                End If
            Else
                If bol1 Then ToRMB = "负" & ToRMB
            End If

        End If
    End Function

    ''' <summary>
    ''' Writes a number in capital Chinese numerals without currency units. The integer part uses
    ''' the same right-to-left build as ToRMB with an empty unit at the ones place, and every
    ''' fractional digit Str shows follows 点; 3.14 gives 叁点壹肆, 0.5 gives 零点伍, and negatives are
    ''' written by absolute value.
    ''' </summary>
    Public Function ToChineseNumber(ByVal Number As Double) As String
        Dim TheLast As Short, i As Short, KL As String, m As Short, Point As Short, n As Short, Mno As Short, j As Short, k As Short
        Dim bol1 As Boolean = False
        Dim bol2 As Boolean = False
        Dim StrA(9) As String
        Dim Num As String

        StrA(0) = "拾"
        StrA(1) = "亿"
        StrA(2) = "仟"
        StrA(3) = "佰"
        StrA(4) = "拾"
        StrA(5) = "万"
        StrA(6) = "仟"
        StrA(7) = "佰"
        StrA(8) = "拾"
        StrA(9) = ""
        If Number < 0 Then
            bol1 = True
            Number = Math.Abs(Number)
        End If

        If Number = 0 Then
            ToChineseNumber = "零"
        Else
            ToChineseNumber = ""
            Num = TakePoint(Number)
            If Num = 0 Then Num = MoneyLength(Number) + 1
            If Num - 1 > 10 Then
                ToChineseNumber = "****数据溢出****"
                Exit Function
            End If
            If Num = 1 Or (Num = 2 And Mid(Trim(Str(Number)), Num - 1, 1) = "0") Then
                bol2 = True
            Else
                If Num = 0 Then Num = MoneyLength(Number) + 1
                TheLast = Num - 1
                Point = Num - 1
                For j = 9 To 10 - TheLast Step -1
                    n = CType(Mid(Trim(Str(Number)), Point, 1), Short)
                    If n <> 0 Then ToChineseNumber = StrA(j) & ToChineseNumber Else If j = 9 Then ToChineseNumber = StrA(j) & ToChineseNumber
                    If (j = 5 Or j = 1) And Not (Mid(ToChineseNumber, 1, 1) = "万" And StrA(j) = "万") And Not (Mid(ToChineseNumber, 1, 1) = "亿" And StrA(j) = "亿") Then ToChineseNumber = StrA(j) & ToChineseNumber
                    KL = Mid(Trim(ToChineseNumber), 1, 1)
                    ' KL is empty when only the empty ones unit has been prepended, so a zero in
                    ' the units place is skipped; 10 gives 壹拾.
                    If KL <> "零" And Not (KL = "" And n = 0) And Not (KL = "万" And n = 0) And Not (KL = "亿" And n = 0) Then
                        ToChineseNumber = ToChinese(n) & ToChineseNumber
                    End If
                    Point = Point - 1
                Next
                If Num > 9 AndAlso (Mid(Str(Number), Num - 7, 4) = "0000") Then
                    For i = 1 To Len(ToChineseNumber)
                        If (Mid(ToChineseNumber, CType(i, Integer), 1) = "万") Then
                            Mno = i
                            Exit For
                        End If
                    Next
                    ToChineseNumber = Mid(ToChineseNumber, 1, Mno - 1) & Mid(ToChineseNumber, Mno + 1)
                End If
            End If
            ' k counts all digits after the point.
            k = MoneyLength(Number) - Num
            If k > 0 Then
                ToChineseNumber = IIf(ToChineseNumber = "", "零", ToChineseNumber) & "点"
                For i = 1 To k
                    m = CType(Mid(Trim(Str(Number)), Num + i, 1), Short)
                    ToChineseNumber = ToChineseNumber & ToChinese(m)
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Converts character by character: each digit becomes its numeral and every other character
    ''' becomes a dot, so 12-3 gives 壹贰.叁.
    ''' </summary>
    Public Function ToChineseNumeric(ByVal Number) As String
        Dim i As Integer
        ToChineseNumeric = ""
        For i = 1 To Len(Trim(Number))
            If IsNumeric(Mid(Number, i, 1)) Then
                ToChineseNumeric = ToChineseNumeric & ToChinese(Mid(Number, i, 1))
            Else
                ToChineseNumeric = ToChineseNumeric & "."
            End If
        Next

    End Function
#End Region
#Region "汉字拼音"
    ''' <summary>
    ''' Returns the initial letter for a character with a negative Asc code by comparing that code
    ''' with boundary characters that begin each initial. I, U and V have no range, codes before the
    ''' first boundary give 0, and characters with a non-negative Asc code are returned unchanged.
    ''' </summary>
    Private Function GetChineseCharSpell(ByVal ChineseChar As Char) As Char
        '获取汉字首字母
        'Parameters:
        '    ChineseChar - 单个汉字

        If Asc(ChineseChar) < 0 Then
            ' Each test reads the same Asc code; the ranges are half-open and consecutive, so the
            ' first match wins.
            If Asc(Left(CType(ChineseChar, String), 1)) < Asc("啊") Then Return "0"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("啊") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("芭") Then Return "A"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("芭") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("擦") Then Return "B"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("擦") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("搭") Then Return "C"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("搭") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("蛾") Then Return "D"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("蛾") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("发") Then Return "E"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("发") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("噶") Then Return "F"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("噶") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("哈") Then Return "G"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("哈") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("击") Then Return "H"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("击") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("喀") Then Return "J"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("喀") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("垃") Then Return "K"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("垃") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("妈") Then Return "L"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("妈") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("拿") Then Return "M"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("拿") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("哦") Then Return "N"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("哦") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("啪") Then Return "O"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("啪") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("期") Then Return "P"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("期") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("然") Then Return "Q"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("然") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("撒") Then Return "R"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("撒") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("塌") Then Return "S"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("塌") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("挖") Then Return "T"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("挖") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("昔") Then Return "W"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("昔") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("压") Then Return "X"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("压") And _
            Asc(Left(CType(ChineseChar, String), 1)) < Asc("匝") Then Return "Y"
            If Asc(Left(CType(ChineseChar, String), 1)) >= Asc("匝") Then Return "Z"
        Else
            If UCase(ChineseChar) <= "Z" And UCase(ChineseChar) >= "A" Then Return ChineseChar
            Return ChineseChar
        End If
    End Function

    ''' <summary>
    ''' Builds the result one character at a time, so its length equals the input's; characters
    ''' outside the double-byte range are copied as they are.
    ''' </summary>
    Public Function GetChineseSpell(ByVal ChineseString As String) As String
        '获取字符串中汉字的首字母，其他的字符不变，返回
        Dim i As Integer
        GetChineseSpell = ""
        For i = 0 To ChineseString.Length - 1
            GetChineseSpell = GetChineseSpell & GetChineseCharSpell(CType(ChineseString.Substring(i, 1), Char))
        Next
    End Function

#End Region
#Region "数据库IsNull处理函数，可以增加标识符，可以自动判断日期时间"
    ''' <summary>
    ''' Prepares a field value for SQL text or display. Without ChkDate, a DBNull becomes NullValue
    ''' and the result is optionally wrapped in Seperate; with ChkDate, empty values become the word
    ''' Null and dates are reformatted.
    ''' </summary>
    Function IsNull(ByVal ChkValue As Object, ByVal NullValue As Object, Optional ByVal Seperate As String = "", Optional ByVal ChkDate As Boolean = False)
        Dim WorkValue
        WorkValue = ChkValue
        If ChkDate Then
            '日期处理,如果是空值，赋值0
            If IsDBNull(WorkValue) Then
                IsNull = "Null"
                ' 00:00:00 marks that the source was DBNull, so the separator logic below can emit
                ' an unquoted Null.
                WorkValue = "00:00:00"
            Else
                ' Blank text and -  - (an empty masked date) are also treated as Null.
                IsNull = IIf(Trim(WorkValue) = "" Or Trim(WorkValue) = "-  -", "Null", WorkValue)
                If IsDate(IsNull) Then
                    '格式化日期字符串
                    With CType(IsNull, Date)
                        ' A non-zero time part keeps the time in the output, down to seconds;
                        ' midnight values print as date only.
                        If .Hour > 0 Or CType(IsNull, Date).Minute > 0 Or CType(IsNull, Date).Second > 0 Then
                            IsNull = Format(CType(IsNull, Date), "yyyy-MM-dd HH:mm:ss")
                        Else
                            IsNull = Format(CType(IsNull, Date), "yyyy-MM-dd")
                        End If
                    End With
                End If
            End If
            ' With a separator a real value is wrapped, so a single quote gives a quoted date
            ' literal, while any Null result stays the bare word Null.
            If Seperate <> "" And CType(IsNull, String) <> "Null" And WorkValue <> "00:00:00" Then
                IsNull = Seperate & CType(IsNull, String) & Seperate
            Else
                If Seperate <> "" And WorkValue = "00:00:00" Then
                    IsNull = "Null"
                Else
                    ' Without a separator, the word Null is replaced by NullValue when one is
                    ' given.
                    If CType(IsNull, String) = "Null" And Not IsNothing(NullValue) And Seperate = "" Then
                        IsNull = NullValue
                    End If
                End If
            End If
        Else
            IsNull = IIf(IsDBNull(ChkValue), NullValue, ChkValue)
            ' Wrapping happens even when NullValue was substituted.
            If Seperate <> "" Then IsNull = Seperate & IsNull & Seperate
        End If
    End Function
#End Region
#Region "将全角数字转换为半角"
    ''' <summary>
    ''' Replaces the ideographic full stop with a period, then StrConv Narrow turns full-width
    ''' characters into half-width ones, so １２。５ becomes 12.5.
    ''' </summary>
    Public Function GetAlabNumeric(ByVal strNumeric As String) As String
        GetAlabNumeric = StrConv(Replace(strNumeric, "。", ".", 1, -1, CompareMethod.Binary), VbStrConv.Narrow, 0)
    End Function
#End Region
#Region "判断字符串是否16进制"
    ''' <summary>
    ''' True when every character is 0-9, a-f or A-F; an empty string also gives True because the
    ''' loop never runs.
    ''' </summary>
    Public Function IsHex(ByVal strHex As String) As Boolean
        For i As Integer = 0 To Len(strHex) - 1
            If (Not System.Uri.IsHexDigit(CType(Mid(strHex, i + 1, 1), Char))) Then
                Return False
            End If
        Next
        Return True
    End Function
#End Region

End Module
