' Stand-in for the Microsoft Script Control MSScriptControl.ScriptControl (a COM object that is not
' available here), with only the members this project calls: Language and Eval. Eval evaluates one
' VBScript expression, the kind the project builds from grid values and settings: numbers, "strings"
' (with "" inside), #dates#, True/False/Empty/Null, the operators ^ - * / \ Mod + & = <> < > <= >= Not
' And Or Xor Eqv Imp with VBScript's precedence, parentheses, and calls of VBScript's built-in functions
' (string, conversion, math and date functions). The operators and functions hand on to Visual Basic's
' run-time library. A name that is no function is an undeclared variable and so Empty (Nothing), as in
' VBScript; an expression that is not valid raises an error, as Eval does.

Option Strict Off

Imports Microsoft.VisualBasic.CompilerServices

Namespace MSScriptControl

    ''' <summary>A script engine; here it evaluates VBScript expressions.</summary>
    Public Class ScriptControl

        ''' <summary>
        ''' Evaluates one VBScript expression string in place of the Script Control. Eval checks the
        ''' language and hands the text to a new ExpressionParser. The parser reads one token ahead
        ''' in NextToken and descends through one method per precedence level, from ParseImp down to
        ''' ParsePrimary. Each level calls the next tighter level for its operands and loops while
        ''' its own operator follows, so equal operators group from the left. Names go to
        ''' CallFunction, and a token left over at the end is a syntax error.
        ''' </summary>
        Private m_Language As String = "VBScript"

        ''' <summary>The script language; only VBScript is understood.</summary>
        Public Property Language() As String
            Get
                Return m_Language
            End Get
            Set(ByVal Value As String)
                m_Language = Value
            End Set
        End Property

        ''' <summary>Evaluates an expression and returns its value; Nothing stands for Empty.</summary>
        Public Function Eval(ByVal Expression As String) As Object
            ' The real control also runs JScript. This stub accepts any Language value but raises
            ' NotSupportedException from Eval for anything other than VBScript, with case ignored.
            If String.Compare(m_Language, "VBScript", StringComparison.OrdinalIgnoreCase) <> 0 Then
                Throw New NotSupportedException("Script language not supported: " & m_Language)
            End If
            Return New ExpressionParser(Expression).ParseAll()
        End Function
    End Class

    ''' <summary>A recursive-descent evaluator for one VBScript expression.</summary>
    Friend Class ExpressionParser

        Private Enum TokenKind
            [End]
            Number
            Text
            DateValue
            Name
            Op
        End Enum

        Private ReadOnly m_Text As String
        Private m_Pos As Integer
        Private m_Kind As TokenKind
        Private m_Token As String
        Private m_Value As Object

        Public Sub New(ByVal Text As String)
            m_Text = If(Text, "")
            NextToken()
        End Sub

        Public Function ParseAll() As Object
            Dim Result As Object = ParseImp()
            If m_Kind <> TokenKind.End Then Throw SyntaxError()
            Return Result
        End Function

        Private Function SyntaxError() As Exception
            Return New InvalidOperationException("Syntax error in expression at position " & (m_Pos + 1) & ": " & m_Text)
        End Function

#Region "Tokens"
        Private Sub NextToken()
            While m_Pos < m_Text.Length AndAlso Char.IsWhiteSpace(m_Text(m_Pos))
                m_Pos += 1
            End While
            m_Value = Nothing
            m_Token = ""
            If m_Pos >= m_Text.Length Then
                m_Kind = TokenKind.End
                Return
            End If
            Dim c As Char = m_Text(m_Pos)
            If Char.IsDigit(c) OrElse (c = "."c AndAlso m_Pos + 1 < m_Text.Length AndAlso Char.IsDigit(m_Text(m_Pos + 1))) Then
                ReadNumber()
            ElseIf c = "&"c AndAlso m_Pos + 1 < m_Text.Length AndAlso (Char.ToUpperInvariant(m_Text(m_Pos + 1)) = "H"c OrElse Char.ToUpperInvariant(m_Text(m_Pos + 1)) = "O"c) _
                AndAlso m_Pos + 2 < m_Text.Length AndAlso Uri.IsHexDigit(m_Text(m_Pos + 2)) Then
                ReadRadixNumber()
            ElseIf c = """"c Then
                ReadString()
            ElseIf c = "#"c Then
                Dim EndPos As Integer = m_Text.IndexOf("#"c, m_Pos + 1)
                If EndPos < 0 Then Throw SyntaxError()
                m_Kind = TokenKind.DateValue
                m_Value = Conversions.ToDate(m_Text.Substring(m_Pos + 1, EndPos - m_Pos - 1))
                m_Pos = EndPos + 1
            ElseIf (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c) Then
                Dim Start As Integer = m_Pos
                While m_Pos < m_Text.Length AndAlso (Char.IsLetterOrDigit(m_Text(m_Pos)) OrElse m_Text(m_Pos) = "_"c) AndAlso AscW(m_Text(m_Pos)) < 128
                    m_Pos += 1
                End While
                m_Kind = TokenKind.Name
                m_Token = m_Text.Substring(Start, m_Pos - Start).ToLowerInvariant()
            ElseIf c = "["c Then
                ' [name] is a variable name that may hold any character.
                Dim EndPos As Integer = m_Text.IndexOf("]"c, m_Pos + 1)
                If EndPos < 0 Then Throw SyntaxError()
                m_Kind = TokenKind.Name
                m_Token = "[" & m_Text.Substring(m_Pos + 1, EndPos - m_Pos - 1)
                m_Pos = EndPos + 1
            Else
                m_Kind = TokenKind.Op
                Dim Two As String = If(m_Pos + 1 < m_Text.Length, m_Text.Substring(m_Pos, 2), "")
                If Two = "<>" OrElse Two = "<=" OrElse Two = ">=" OrElse Two = "=<" OrElse Two = "=>" OrElse Two = "><" Then
                    m_Token = Two
                    m_Pos += 2
                ElseIf "+-*/\^&=<>(),".IndexOf(c) >= 0 Then
                    m_Token = c.ToString()
                    m_Pos += 1
                Else
                    Throw New InvalidOperationException("Invalid character '" & c & "' in expression: " & m_Text)
                End If
            End If
        End Sub

        Private Sub ReadNumber()
            Dim Start As Integer = m_Pos
            While m_Pos < m_Text.Length AndAlso Char.IsDigit(m_Text(m_Pos))
                m_Pos += 1
            End While
            Dim IsWhole As Boolean = True
            If m_Pos < m_Text.Length AndAlso m_Text(m_Pos) = "."c Then
                IsWhole = False
                m_Pos += 1
                While m_Pos < m_Text.Length AndAlso Char.IsDigit(m_Text(m_Pos))
                    m_Pos += 1
                End While
            End If
            If m_Pos < m_Text.Length AndAlso (m_Text(m_Pos) = "e"c OrElse m_Text(m_Pos) = "E"c) Then
                Dim p As Integer = m_Pos + 1
                If p < m_Text.Length AndAlso (m_Text(p) = "+"c OrElse m_Text(p) = "-"c) Then p += 1
                If p < m_Text.Length AndAlso Char.IsDigit(m_Text(p)) Then
                    IsWhole = False
                    m_Pos = p
                    While m_Pos < m_Text.Length AndAlso Char.IsDigit(m_Text(m_Pos))
                        m_Pos += 1
                    End While
                End If
            End If
            Dim Literal As String = m_Text.Substring(Start, m_Pos - Start)
            Dim d As Double = Double.Parse(Literal, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
            m_Kind = TokenKind.Number
            ' VBScript makes whole literals from -32768 to 32767 a 16-bit Integer and larger ones
            ' a Long. Here each whole literal up to Int32.MaxValue is a 32-bit Integer, so
            ' TypeName(40000) is "Integer" rather than "Long", and Hex(-1) is "FFFFFFFF" rather
            ' than "FFFF".
            If IsWhole AndAlso d <= Integer.MaxValue Then
                m_Value = CInt(d)
            Else
                m_Value = d
            End If
        End Sub

        Private Sub ReadRadixNumber()
            Dim IsHex As Boolean = Char.ToUpperInvariant(m_Text(m_Pos + 1)) = "H"c
            m_Pos += 2
            Dim Start As Integer = m_Pos
            While m_Pos < m_Text.Length AndAlso Uri.IsHexDigit(m_Text(m_Pos))
                m_Pos += 1
            End While
            If m_Pos < m_Text.Length AndAlso m_Text(m_Pos) = "&"c Then m_Pos += 1
            m_Kind = TokenKind.Number
            ' The trailing & is dropped and the digits are read as a 32-bit Integer, so &HFFFF
            ' gives 65535 here. VBScript reads it as the 16-bit Integer -1 and needs &HFFFF& for
            ' 65535.
            m_Value = Conversions.ToInteger(If(IsHex, "&H", "&O") & m_Text.Substring(Start, m_Pos - Start).TrimEnd("&"c))
        End Sub

        Private Sub ReadString()
            Dim sb As New System.Text.StringBuilder
            m_Pos += 1
            Do
                If m_Pos >= m_Text.Length Then Throw New InvalidOperationException("Unterminated string constant in expression: " & m_Text)
                Dim c As Char = m_Text(m_Pos)
                If c = """"c Then
                    If m_Pos + 1 < m_Text.Length AndAlso m_Text(m_Pos + 1) = """"c Then
                        sb.Append(""""c)
                        m_Pos += 2
                    Else
                        m_Pos += 1
                        Exit Do
                    End If
                Else
                    sb.Append(c)
                    m_Pos += 1
                End If
            Loop
            m_Kind = TokenKind.Text
            m_Value = sb.ToString()
        End Sub

        Private Function IsOp(ByVal Op As String) As Boolean
            Return m_Kind = TokenKind.Op AndAlso m_Token = Op
        End Function

        Private Function IsWord(ByVal Word As String) As Boolean
            Return m_Kind = TokenKind.Name AndAlso m_Token = Word
        End Function

        Private Sub Expect(ByVal Op As String)
            If Not IsOp(Op) Then Throw SyntaxError()
            NextToken()
        End Sub
#End Region

#Region "Operators, lowest precedence first"
        Private Function ParseImp() As Object
            Dim Left As Object = ParseEqv()
            While IsWord("imp")
                NextToken()
                Dim Right As Object = ParseEqv()
                Left = Operators.OrObject(Operators.NotObject(Left), Right)
            End While
            Return Left
        End Function

        Private Function ParseEqv() As Object
            Dim Left As Object = ParseXor()
            While IsWord("eqv")
                NextToken()
                Dim Right As Object = ParseXor()
                Left = Operators.NotObject(Operators.XorObject(Left, Right))
            End While
            Return Left
        End Function

        Private Function ParseXor() As Object
            Dim Left As Object = ParseOr()
            While IsWord("xor")
                NextToken()
                Left = Operators.XorObject(Left, ParseOr())
            End While
            Return Left
        End Function

        Private Function ParseOr() As Object
            Dim Left As Object = ParseAnd()
            While IsWord("or")
                NextToken()
                Left = Operators.OrObject(Left, ParseAnd())
            End While
            Return Left
        End Function

        Private Function ParseAnd() As Object
            Dim Left As Object = ParseNot()
            While IsWord("and")
                NextToken()
                Left = Operators.AndObject(Left, ParseNot())
            End While
            Return Left
        End Function

        Private Function ParseNot() As Object
            If IsWord("not") Then
                NextToken()
                Return Operators.NotObject(ParseNot())
            End If
            Return ParseCompare()
        End Function

        Private Function ParseCompare() As Object
            Dim Left As Object = ParseConcat()
            Do
                If m_Kind = TokenKind.Op AndAlso (m_Token = "=" OrElse m_Token = "<>" OrElse m_Token = "><" OrElse m_Token = "<" OrElse m_Token = ">" _
                    OrElse m_Token = "<=" OrElse m_Token = "=<" OrElse m_Token = ">=" OrElse m_Token = "=>") Then
                    Dim Op As String = m_Token
                    NextToken()
                    Dim Right As Object = ParseConcat()
                    Select Case Op
                        Case "=" : Left = Operators.CompareObjectEqual(Left, Right, False)
                        Case "<>", "><" : Left = Operators.CompareObjectNotEqual(Left, Right, False)
                        Case "<" : Left = Operators.CompareObjectLess(Left, Right, False)
                        Case ">" : Left = Operators.CompareObjectGreater(Left, Right, False)
                        Case "<=", "=<" : Left = Operators.CompareObjectLessEqual(Left, Right, False)
                        Case Else : Left = Operators.CompareObjectGreaterEqual(Left, Right, False)
                    End Select
                ElseIf IsWord("is") Then
                    NextToken()
                    Dim Right As Object = ParseConcat()
                    Left = Left Is Right
                Else
                    Return Left
                End If
            Loop
        End Function

        Private Function ParseConcat() As Object
            Dim Left As Object = ParseAdd()
            While IsOp("&")
                NextToken()
                Left = Operators.ConcatenateObject(Left, ParseAdd())
            End While
            Return Left
        End Function

        Private Function ParseAdd() As Object
            Dim Left As Object = ParseMod()
            Do
                If IsOp("+") Then
                    NextToken()
                    Left = AddOrSubtract(Left, ParseMod(), False)
                ElseIf IsOp("-") Then
                    NextToken()
                    Left = AddOrSubtract(Left, ParseMod(), True)
                Else
                    Return Left
                End If
            Loop
        End Function

        ''' <summary>
        ''' + and -; as in VBScript a date plus or minus a number of days is a date, and a date minus
        ''' a date is the number of days between them.
        ''' </summary>
        Private Shared Function AddOrSubtract(ByVal Left As Object, ByVal Right As Object, ByVal Subtract As Boolean) As Object
            If TypeOf Left Is Date OrElse TypeOf Right Is Date Then
                Dim l As Double = If(TypeOf Left Is Date, CDate(Left).ToOADate(), Conversions.ToDouble(Left))
                Dim r As Double = If(TypeOf Right Is Date, CDate(Right).ToOADate(), Conversions.ToDouble(Right))
                If Subtract AndAlso TypeOf Left Is Date AndAlso TypeOf Right Is Date Then Return l - r
                Return Date.FromOADate(If(Subtract, l - r, l + r))
            End If
            If Subtract Then Return Operators.SubtractObject(Left, Right)
            Return Operators.AddObject(Left, Right)
        End Function

        Private Function ParseMod() As Object
            Dim Left As Object = ParseIntDivide()
            While IsWord("mod")
                NextToken()
                ' VBScript's Mod rounds both operands to integers first, so 5.5 Mod 2 is 0 there.
                ' ModObject keeps the fraction, so it gives 1.5 here.
                Left = Operators.ModObject(Left, ParseIntDivide())
            End While
            Return Left
        End Function

        Private Function ParseIntDivide() As Object
            Dim Left As Object = ParseMultiply()
            While IsOp("\")
                NextToken()
                Left = Operators.IntDivideObject(Left, ParseMultiply())
            End While
            Return Left
        End Function

        Private Function ParseMultiply() As Object
            Dim Left As Object = ParseNegate()
            Do
                If IsOp("*") Then
                    NextToken()
                    Left = Operators.MultiplyObject(Left, ParseNegate())
                ElseIf IsOp("/") Then
                    NextToken()
                    Left = Operators.DivideObject(Left, ParseNegate())
                Else
                    Return Left
                End If
            Loop
        End Function

        ''' <summary>Unary minus binds less tightly than ^, so -2^2 is -4.</summary>
        Private Function ParseNegate() As Object
            If IsOp("-") Then
                NextToken()
                Return Operators.NegateObject(ParseNegate())
            ElseIf IsOp("+") Then
                NextToken()
                Return Operators.PlusObject(ParseNegate())
            End If
            Return ParsePower()
        End Function

        Private Function ParsePower() As Object
            Dim Left As Object = ParsePrimary()
            While IsOp("^")
                NextToken()
                Dim Right As Object
                If IsOp("-") Then
                    NextToken()
                    Right = Operators.NegateObject(ParsePrimary())
                Else
                    Right = ParsePrimary()
                End If
                Left = Operators.ExponentObject(Left, Right)
            End While
            Return Left
        End Function

        Private Function ParsePrimary() As Object
            Select Case m_Kind
                Case TokenKind.Number, TokenKind.Text, TokenKind.DateValue
                    Dim v As Object = m_Value
                    NextToken()
                    Return v
                Case TokenKind.Op
                    If m_Token = "(" Then
                        NextToken()
                        Dim v As Object = ParseImp()
                        Expect(")")
                        Return v
                    End If
                    Throw SyntaxError()
                Case TokenKind.Name
                    Dim Name As String = m_Token
                    Select Case Name
                        Case "true" : NextToken() : Return True
                        Case "false" : NextToken() : Return False
                        ' Nothing evaluates to Empty here, so IsEmpty(Nothing) is True and
                        ' TypeName(Nothing) is "Empty". In VBScript, Nothing is an object
                        ' reference, so IsEmpty gives False and TypeName gives "Nothing".
                        Case "empty", "nothing" : NextToken() : Return Nothing
                        Case "null" : NextToken() : Return DBNull.Value
                        Case "and", "or", "not", "xor", "eqv", "imp", "mod", "is" : Throw SyntaxError()
                    End Select
                    NextToken()
                    Dim Args As New List(Of Object)
                    Dim HasParens As Boolean = False
                    If IsOp("(") Then
                        HasParens = True
                        NextToken()
                        If Not IsOp(")") Then
                            Do
                                Args.Add(ParseImp())
                                If IsOp(",") Then
                                    NextToken()
                                Else
                                    Exit Do
                                End If
                            Loop
                        End If
                        Expect(")")
                    End If
                    Return CallFunction(Name, Args.ToArray(), HasParens)
                Case Else
                    Throw SyntaxError()
            End Select
        End Function
#End Region

#Region "Built-in functions"
        Private Shared Sub ArgCount(ByVal Name As String, ByVal a() As Object, ByVal Min As Integer, ByVal Max As Integer)
            If a.Length < Min OrElse a.Length > Max Then
                Throw New ArgumentException("Wrong number of arguments or invalid property assignment: '" & Name & "'")
            End If
        End Sub

        Private Shared Function CompareArg(ByVal a() As Object, ByVal Index As Integer) As CompareMethod
            If a.Length > Index AndAlso Conversions.ToInteger(a(Index)) = 1 Then Return CompareMethod.Text
            Return CompareMethod.Binary
        End Function

        ''' <summary>
        ''' Calls a VBScript built-in function. A name that is none of them is an undeclared variable,
        ''' which is Empty; with arguments it is an unknown function, which is an error.
        ''' </summary>
        Private Function CallFunction(ByVal Name As String, ByVal a() As Object, ByVal HasParens As Boolean) As Object
            Select Case Name
                ' Conversions
                Case "cbool" : ArgCount(Name, a, 1, 1) : Return Conversions.ToBoolean(a(0))
                Case "cbyte" : ArgCount(Name, a, 1, 1) : Return Conversions.ToByte(a(0))
                Case "ccur" : ArgCount(Name, a, 1, 1) : Return Conversions.ToDecimal(a(0))
                Case "cdate" : ArgCount(Name, a, 1, 1) : Return Conversions.ToDate(a(0))
                Case "cdbl" : ArgCount(Name, a, 1, 1) : Return Conversions.ToDouble(a(0))
                Case "cint" : ArgCount(Name, a, 1, 1) : Return Conversions.ToShort(a(0))
                Case "clng" : ArgCount(Name, a, 1, 1) : Return Conversions.ToInteger(a(0))
                Case "csng" : ArgCount(Name, a, 1, 1) : Return Conversions.ToSingle(a(0))
                Case "cstr" : ArgCount(Name, a, 1, 1) : Return Conversions.ToString(a(0))
                Case "hex" : ArgCount(Name, a, 1, 1) : Return Conversion.Hex(a(0))
                Case "oct" : ArgCount(Name, a, 1, 1) : Return Conversion.Oct(a(0))
                ' Math
                Case "abs" : ArgCount(Name, a, 1, 1) : Return Math.Abs(Conversions.ToDouble(a(0)))
                Case "atn" : ArgCount(Name, a, 1, 1) : Return Math.Atan(Conversions.ToDouble(a(0)))
                Case "cos" : ArgCount(Name, a, 1, 1) : Return Math.Cos(Conversions.ToDouble(a(0)))
                Case "sin" : ArgCount(Name, a, 1, 1) : Return Math.Sin(Conversions.ToDouble(a(0)))
                Case "tan" : ArgCount(Name, a, 1, 1) : Return Math.Tan(Conversions.ToDouble(a(0)))
                Case "exp" : ArgCount(Name, a, 1, 1) : Return Math.Exp(Conversions.ToDouble(a(0)))
                Case "log" : ArgCount(Name, a, 1, 1) : Return Math.Log(Conversions.ToDouble(a(0)))
                Case "sqr" : ArgCount(Name, a, 1, 1) : Return Math.Sqrt(Conversions.ToDouble(a(0)))
                Case "sgn" : ArgCount(Name, a, 1, 1) : Return Math.Sign(Conversions.ToDouble(a(0)))
                Case "int" : ArgCount(Name, a, 1, 1) : Return Conversion.Int(a(0))
                Case "fix" : ArgCount(Name, a, 1, 1) : Return Conversion.Fix(a(0))
                Case "round"
                    ArgCount(Name, a, 1, 2)
                    Return Math.Round(Conversions.ToDouble(a(0)), If(a.Length > 1, Conversions.ToInteger(a(1)), 0), MidpointRounding.ToEven)
                ' The argument is counted but ignored. Unlike VBScript's Rnd, a negative number
                ' does not reseed and 0 does not repeat the last value.
                Case "rnd" : ArgCount(Name, a, 0, 1) : Return VBMath.Rnd()
                ' Strings
                Case "asc" : ArgCount(Name, a, 1, 1) : Return Strings.Asc(Conversions.ToString(a(0)))
                Case "ascw" : ArgCount(Name, a, 1, 1) : Return Strings.AscW(Conversions.ToString(a(0)))
                Case "chr" : ArgCount(Name, a, 1, 1) : Return Conversions.ToString(Strings.Chr(Conversions.ToInteger(a(0))))
                Case "chrw" : ArgCount(Name, a, 1, 1) : Return Conversions.ToString(Strings.ChrW(Conversions.ToInteger(a(0))))
                Case "len" : ArgCount(Name, a, 1, 1) : Return Conversions.ToString(a(0)).Length
                Case "left" : ArgCount(Name, a, 2, 2) : Return Strings.Left(Conversions.ToString(a(0)), Conversions.ToInteger(a(1)))
                Case "right" : ArgCount(Name, a, 2, 2) : Return Strings.Right(Conversions.ToString(a(0)), Conversions.ToInteger(a(1)))
                Case "mid"
                    ArgCount(Name, a, 2, 3)
                    If a.Length = 2 Then Return Strings.Mid(Conversions.ToString(a(0)), Conversions.ToInteger(a(1)))
                    Return Strings.Mid(Conversions.ToString(a(0)), Conversions.ToInteger(a(1)), Conversions.ToInteger(a(2)))
                Case "trim" : ArgCount(Name, a, 1, 1) : Return Strings.Trim(Conversions.ToString(a(0)))
                Case "ltrim" : ArgCount(Name, a, 1, 1) : Return Strings.LTrim(Conversions.ToString(a(0)))
                Case "rtrim" : ArgCount(Name, a, 1, 1) : Return Strings.RTrim(Conversions.ToString(a(0)))
                Case "lcase" : ArgCount(Name, a, 1, 1) : Return Strings.LCase(Conversions.ToString(a(0)))
                Case "ucase" : ArgCount(Name, a, 1, 1) : Return Strings.UCase(Conversions.ToString(a(0)))
                Case "space" : ArgCount(Name, a, 1, 1) : Return Strings.Space(Conversions.ToInteger(a(0)))
                Case "string"
                    ArgCount(Name, a, 2, 2)
                    Dim Fill As String = If(TypeOf a(1) Is String, Conversions.ToString(a(1)), Conversions.ToString(Strings.ChrW(Conversions.ToInteger(a(1)))))
                    Return New String(Fill(0), Conversions.ToInteger(a(0)))
                Case "strreverse" : ArgCount(Name, a, 1, 1) : Return Strings.StrReverse(Conversions.ToString(a(0)))
                Case "instr"
                    ArgCount(Name, a, 2, 4)
                    If a.Length = 2 Then Return Strings.InStr(Conversions.ToString(a(0)), Conversions.ToString(a(1)))
                    Return Strings.InStr(Conversions.ToInteger(a(0)), Conversions.ToString(a(1)), Conversions.ToString(a(2)), CompareArg(a, 3))
                Case "instrrev"
                    ArgCount(Name, a, 2, 4)
                    Return Strings.InStrRev(Conversions.ToString(a(0)), Conversions.ToString(a(1)), If(a.Length > 2, Conversions.ToInteger(a(2)), -1), CompareArg(a, 3))
                Case "replace"
                    ArgCount(Name, a, 3, 6)
                    Return Strings.Replace(Conversions.ToString(a(0)), Conversions.ToString(a(1)), Conversions.ToString(a(2)), If(a.Length > 3, Conversions.ToInteger(a(3)), 1), If(a.Length > 4, Conversions.ToInteger(a(4)), -1), CompareArg(a, 5))
                Case "strcomp" : ArgCount(Name, a, 2, 3) : Return Strings.StrComp(Conversions.ToString(a(0)), Conversions.ToString(a(1)), CompareArg(a, 2))
                Case "formatnumber"
                    ArgCount(Name, a, 1, 2)
                    ' VBScript's FormatNumber, FormatCurrency and FormatPercent take up to five
                    ' arguments. Here a third argument raises the wrong-number-of-arguments error.
                    Return Strings.FormatNumber(a(0), If(a.Length > 1, Conversions.ToInteger(a(1)), -1))
                Case "formatcurrency"
                    ArgCount(Name, a, 1, 2)
                    Return Strings.FormatCurrency(a(0), If(a.Length > 1, Conversions.ToInteger(a(1)), -1))
                Case "formatpercent"
                    ArgCount(Name, a, 1, 2)
                    Return Strings.FormatPercent(a(0), If(a.Length > 1, Conversions.ToInteger(a(1)), -1))
                Case "formatdatetime"
                    ArgCount(Name, a, 1, 2)
                    Return Strings.FormatDateTime(Conversions.ToDate(a(0)), CType(If(a.Length > 1, Conversions.ToInteger(a(1)), 0), DateFormat))
                ' Dates
                Case "now" : ArgCount(Name, a, 0, 0) : Return DateAndTime.Now
                Case "date" : ArgCount(Name, a, 0, 0) : Return DateAndTime.Today
                Case "time" : ArgCount(Name, a, 0, 0) : Return DateAndTime.TimeOfDay
                Case "timer" : ArgCount(Name, a, 0, 0) : Return CSng(DateAndTime.Timer)
                Case "year" : ArgCount(Name, a, 1, 1) : Return DateAndTime.Year(Conversions.ToDate(a(0)))
                Case "month" : ArgCount(Name, a, 1, 1) : Return DateAndTime.Month(Conversions.ToDate(a(0)))
                Case "day" : ArgCount(Name, a, 1, 1) : Return DateAndTime.Day(Conversions.ToDate(a(0)))
                Case "hour" : ArgCount(Name, a, 1, 1) : Return DateAndTime.Hour(Conversions.ToDate(a(0)))
                Case "minute" : ArgCount(Name, a, 1, 1) : Return DateAndTime.Minute(Conversions.ToDate(a(0)))
                Case "second" : ArgCount(Name, a, 1, 1) : Return DateAndTime.Second(Conversions.ToDate(a(0)))
                Case "weekday"
                    ArgCount(Name, a, 1, 2)
                    Return DateAndTime.Weekday(Conversions.ToDate(a(0)), CType(If(a.Length > 1, Conversions.ToInteger(a(1)), 1), FirstDayOfWeek))
                Case "weekdayname"
                    ArgCount(Name, a, 1, 3)
                    Return DateAndTime.WeekdayName(Conversions.ToInteger(a(0)), a.Length > 1 AndAlso Conversions.ToBoolean(a(1)), CType(If(a.Length > 2, Conversions.ToInteger(a(2)), 1), FirstDayOfWeek))
                Case "monthname"
                    ArgCount(Name, a, 1, 2)
                    Return DateAndTime.MonthName(Conversions.ToInteger(a(0)), a.Length > 1 AndAlso Conversions.ToBoolean(a(1)))
                Case "dateadd" : ArgCount(Name, a, 3, 3) : Return DateAndTime.DateAdd(Conversions.ToString(a(0)), Conversions.ToDouble(a(1)), a(2))
                ' DateDiff's firstdayofweek and firstweekofyear arguments are accepted but not
                ' passed on, so Sunday and the week of January 1 always apply. DatePart's third
                ' and fourth arguments are handled the same way.
                Case "datediff" : ArgCount(Name, a, 3, 5) : Return DateAndTime.DateDiff(Conversions.ToString(a(0)), a(1), a(2))
                Case "datepart" : ArgCount(Name, a, 2, 4) : Return DateAndTime.DatePart(Conversions.ToString(a(0)), a(1))
                Case "dateserial" : ArgCount(Name, a, 3, 3) : Return DateAndTime.DateSerial(Conversions.ToInteger(a(0)), Conversions.ToInteger(a(1)), Conversions.ToInteger(a(2)))
                Case "timeserial" : ArgCount(Name, a, 3, 3) : Return DateAndTime.TimeSerial(Conversions.ToInteger(a(0)), Conversions.ToInteger(a(1)), Conversions.ToInteger(a(2)))
                Case "datevalue" : ArgCount(Name, a, 1, 1) : Return DateAndTime.DateValue(Conversions.ToString(a(0)))
                Case "timevalue" : ArgCount(Name, a, 1, 1) : Return DateAndTime.TimeValue(Conversions.ToString(a(0)))
                ' Tests
                Case "isdate" : ArgCount(Name, a, 1, 1) : Return Information.IsDate(a(0))
                Case "isnumeric" : ArgCount(Name, a, 1, 1) : Return Information.IsNumeric(a(0))
                Case "isempty" : ArgCount(Name, a, 1, 1) : Return a(0) Is Nothing
                Case "isnull" : ArgCount(Name, a, 1, 1) : Return TypeOf a(0) Is DBNull
                Case "typename" : ArgCount(Name, a, 1, 1) : Return If(a(0) Is Nothing, "Empty", Information.TypeName(a(0)))
            End Select
            ' VBScript functions not listed above, such as Split, Join, UBound or VarType, end up
            ' here. With arguments they raise this error, and with none they give Empty.
            If HasParens AndAlso a.Length > 0 Then
                Throw New MissingMemberException("Type mismatch: '" & Name & "'")
            End If
            ' An undeclared variable: Empty.
            Return Nothing
        End Function
#End Region

    End Class

End Namespace
