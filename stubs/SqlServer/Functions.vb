' Stand-in for SQL Server (not a database server): the T-SQL built-in functions that SQLite lacks, registered on every
' SQLite connection under tsql_* names (the translator rewrites calls to them), the "+" of T-SQL, user functions
' (tsql_udf) and the collations for text (case-insensitive) and datetime columns.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text

Namespace SqlServerStandIn

    ''' <summary>
    ''' Holds a table of tsql_* SQLite scalar functions, built once in the module constructor as a
    ''' name, an argument count (-1 for any number in SQLite) and a function over an object array.
    ''' Register wraps each entry in a native callback the first time it runs and keeps the wrappers
    ''' in m_Keep in the same order as m_Funcs, so index i of one list matches index i of the other.
    ''' It then installs them and two UTF-16 collations on the given connection. Invoke reads the
    ''' SQLite arguments through ValueOf, calls the function, and returns its value with SetResult,
    ''' or sends the exception text back as a SQLite error. Dates pass between the functions as
    ''' text: ParseDate reads them and DateText writes them.
    ''' </summary>
    Friend Module Functions
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private ReadOnly m_Keep As New List(Of [Delegate])
        Private ReadOnly m_Funcs As New List(Of Tuple(Of String, Integer, Func(Of Object(), Object)))
        Private m_CompareText As CompareCallback
        Private m_CompareDate As CompareCallback

        Private Sub Def(ByVal name As String, ByVal nArg As Integer, ByVal f As Func(Of Object(), Object))
            m_Funcs.Add(Tuple.Create(name, nArg, f))
        End Sub

        Sub New()
            Def("tsql_add", 2, AddressOf Add)
            Def("tsql_getdate", 0, Function(a) DateText(DateTime.Now))
            Def("tsql_getutcdate", 0, Function(a) DateText(DateTime.UtcNow))
            Def("tsql_len", 1, Function(a) If(a(0) Is Nothing, Nothing, CObj(CLng(ToText(a(0)).TrimEnd(" "c).Length))))
            ' Every non-binary value counts two bytes a character here, so the integer 5, read as
            ' the text "5", gives 2. SQL Server instead gives one byte a character for varchar
            ' under single-byte code pages, and the storage size of the type for numbers, such as
            ' 4 for an int.
            Def("tsql_datalength", 1, Function(a) If(a(0) Is Nothing, Nothing, CObj(CLng(If(TypeOf a(0) Is Byte(), CType(a(0), Byte()).Length, ToText(a(0)).Length * 2)))))
            Def("tsql_left", 2, Function(a) If(a(0) Is Nothing OrElse a(1) Is Nothing, Nothing, CObj(Left(ToText(a(0)), Num(a(1))))))
            Def("tsql_right", 2, Function(a) If(a(0) Is Nothing OrElse a(1) Is Nothing, Nothing, CObj(Right(ToText(a(0)), Num(a(1))))))
            Def("tsql_substring", 3, AddressOf Substring)
            Def("tsql_charindex", 2, Function(a) CharIndex(a(0), a(1), 1))
            Def("tsql_charindex", 3, Function(a) CharIndex(a(0), a(1), Num(a(2))))
            Def("tsql_convert", 2, Function(a) ConvertTo(ToText(a(0)), a(1), -1))
            Def("tsql_convert", 3, Function(a) ConvertTo(ToText(a(0)), a(1), If(a(2) Is Nothing, -1, Num(a(2)))))
            Def("tsql_dateadd", 3, AddressOf DateAdd)
            Def("tsql_datediff", 3, AddressOf DateDiff)
            Def("tsql_datepart", 2, Function(a) DatePart(ToText(a(0)), a(1)))
            Def("tsql_datename", 2, AddressOf DateName)
            Def("tsql_str", 1, Function(a) StrFn(a(0), 10, 0))
            Def("tsql_str", 2, Function(a) StrFn(a(0), Num(a(1)), 0))
            Def("tsql_str", 3, Function(a) StrFn(a(0), Num(a(1)), Num(a(2))))
            Def("tsql_newid", 0, Function(a) Guid.NewGuid().ToString().ToUpperInvariant())
            Def("tsql_space", 1, Function(a) If(a(0) Is Nothing, Nothing, New String(" "c, Math.Max(0, Num(a(0))))))
            Def("tsql_replicate", 2, Function(a) If(a(0) Is Nothing OrElse a(1) Is Nothing, Nothing, CObj(String.Concat(Enumerable.Repeat(ToText(a(0)), Math.Max(0, Num(a(1))))))))
            Def("tsql_reverse", 1, Function(a) If(a(0) Is Nothing, Nothing, CObj(StrReverse(ToText(a(0))))))
            Def("tsql_stuff", 4, AddressOf Stuff)
            Def("tsql_patindex", 2, AddressOf PatIndex)
            Def("tsql_isnumeric", 1, Function(a) If(a(0) IsNot Nothing AndAlso (TypeOf a(0) Is Long OrElse TypeOf a(0) Is Double OrElse IsNumberText(ToText(a(0)))), 1L, 0L))
            Def("tsql_isdate", 1, Function(a) If(a(0) IsNot Nothing AndAlso TypeOf a(0) Is String AndAlso CStr(a(0)).Trim() <> "" AndAlso ParseDate(a(0)).HasValue, 1L, 0L))
            ' Only the low byte of the code is kept here, so 300 gives code 44 (a comma) and -1
            ' gives code 255. SQL Server returns NULL for any argument outside 0 to 255.
            Def("tsql_char", 1, Function(a) If(a(0) Is Nothing, Nothing, CObj(ChrW(Num(a(0)) And &HFF).ToString())))
            Def("tsql_nchar", 1, Function(a) If(a(0) Is Nothing, Nothing, CObj(ChrW(Num(a(0))).ToString())))
            Def("tsql_ascii", 1, Function(a) If(a(0) Is Nothing OrElse ToText(a(0)) = "", Nothing, CObj(CLng(AscW(ToText(a(0))(0)) And &HFF))))
            Def("tsql_unicode", 1, Function(a) If(a(0) Is Nothing OrElse ToText(a(0)) = "", Nothing, CObj(CLng(AscW(ToText(a(0))(0))))))
            Def("tsql_round", 2, Function(a) RoundFn(a(0), Num(a(1)), 0))
            Def("tsql_round", 3, Function(a) RoundFn(a(0), Num(a(1)), Num(a(2))))
            Def("tsql_upper", 1, Function(a) If(a(0) Is Nothing, Nothing, CObj(ToText(a(0)).ToUpperInvariant())))
            Def("tsql_lower", 1, Function(a) If(a(0) Is Nothing, Nothing, CObj(ToText(a(0)).ToLowerInvariant())))
            Def("tsql_replace", 3, AddressOf ReplaceFn)
            Def("tsql_year", 1, Function(a) DatePart("year", a(0)))
            Def("tsql_month", 1, Function(a) DatePart("month", a(0)))
            Def("tsql_day", 1, Function(a) DatePart("day", a(0)))
            Def("tsql_object_id", 1, Function(a) If(a(0) Is Nothing, Nothing, Engine.Current.ObjectId(ToText(a(0)))))
            Def("tsql_object_name", 1, Function(a) If(a(0) Is Nothing, Nothing, Engine.Current.ObjectName(Num(a(0)))))
            Def("tsql_objectproperty", 2, Function(a) Engine.Current.ObjectProperty(a(0), ToText(a(1))))
            Def("tsql_db_name", 0, Function(a) Engine.Current.Session.Database)
            Def("tsql_db_id", 0, Function(a) CObj(CLng(Engine.Current.Server.DatabaseId(Engine.Current.Session.Database))))
            ' USER_NAME() always gives dbo in this stub. SQL Server returns the current database
            ' user's name, which is dbo only for the database owner or a sysadmin.
            Def("tsql_user_name", 0, Function(a) "dbo")
            Def("tsql_suser_name", 0, Function(a) Engine.Current.Session.User)
            Def("tsql_host_name", 0, Function(a) Engine.Current.Session.HostName)
            Def("tsql_app_name", 0, Function(a) Engine.Current.Session.AppName)
            Def("tsql_udf", -1, Function(a) Engine.Current.CallFunction(ToText(a(0)), a.Skip(1).ToArray()))
            Def("tsql_regexp_like", 3, AddressOf LikeBracket)
            Def("tsql_astypeof", 2, AddressOf AsTypeOf)
        End Sub

        Public Sub Register(ByVal db As SqliteDb)
            SyncLock m_Keep
                If m_Keep.Count = 0 Then
                    For Each fn In m_Funcs
                        Dim f = fn.Item3
                        m_Keep.Add(New FuncCallback(Sub(ctx, argc, argv) Invoke(f, ctx, argc, argv)))
                    Next
                End If
                For i = 0 To m_Funcs.Count - 1
                    Dim fn = m_Funcs(i)
                    ' SQLITE_UTF8 = 1; SQLITE_DETERMINISTIC = &H800 lets SQLite work out calls with constant arguments once per
                    ' statement (getdate() too, as in SQL Server); newid() and user functions stay per row.
                    Dim flags = If(fn.Item1 = "tsql_newid" OrElse fn.Item1 = "tsql_udf", 1, 1 Or &H800)
                    sqlite3_create_function_v2(db.Handle, Utf8Z(fn.Item1), fn.Item2, flags, IntPtr.Zero, CType(m_Keep(i), FuncCallback), IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
                Next
                If m_CompareText Is Nothing Then
                    m_CompareText = AddressOf CompareText
                    m_CompareDate = AddressOf CompareDate
                End If
            End SyncLock
            ' SQLITE_UTF16 (native byte order) = 4
            sqlite3_create_collation_v2(db.Handle, Utf8Z("TSQLTEXT"), 4, IntPtr.Zero, m_CompareText, IntPtr.Zero)
            sqlite3_create_collation_v2(db.Handle, Utf8Z("TSQLDATE"), 4, IntPtr.Zero, m_CompareDate, IntPtr.Zero)
        End Sub

        Private Sub Invoke(ByVal f As Func(Of Object(), Object), ByVal ctx As IntPtr, ByVal argc As Integer, ByVal argv As IntPtr)
            Try
                Dim args(argc - 1) As Object
                For i = 0 To argc - 1
                    args(i) = ValueOf(Marshal.ReadIntPtr(argv, i * IntPtr.Size))
                Next
                SetResult(ctx, f(args))
            Catch ex As Exception
                Dim msg = ex.Message
                If TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then msg = ex.InnerException.Message
                sqlite3_result_error16(ctx, msg, msg.Length * 2)
            End Try
        End Sub

        Private Function CompareText(ByVal arg As IntPtr, ByVal len1 As Integer, ByVal p1 As IntPtr, ByVal len2 As Integer, ByVal p2 As IntPtr) As Integer
            Dim a = Marshal.PtrToStringUni(p1, len1 \ 2).TrimEnd(" "c)
            Dim b = Marshal.PtrToStringUni(p2, len2 \ 2).TrimEnd(" "c)
            Return String.Compare(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function CompareDate(ByVal arg As IntPtr, ByVal len1 As Integer, ByVal p1 As IntPtr, ByVal len2 As Integer, ByVal p2 As IntPtr) As Integer
            Dim a = Marshal.PtrToStringUni(p1, len1 \ 2)
            Dim b = Marshal.PtrToStringUni(p2, len2 \ 2)
            Dim da = ParseDate(a), db = ParseDate(b)
            If da.HasValue AndAlso db.HasValue Then Return da.Value.CompareTo(db.Value)
            Return String.CompareOrdinal(a, b)
        End Function

        ''' <summary>A text compared with a number is converted to a number (int outranks varchar); other values stay.</summary>
        Private Function AsTypeOf(ByVal a As Object()) As Object
            If Not TypeOf a(0) Is String OrElse Not (TypeOf a(1) Is Long OrElse TypeOf a(1) Is Double) Then Return a(0)
            Dim ok As Boolean
            Dim d = ToDouble(a(0), ok)
            If Not ok Then Throw New Exception(If(TypeOf a(1) Is Long, "Conversion failed when converting the varchar value '" & CStr(a(0)) & "' to data type int.", "Error converting data type varchar to numeric."))
            Return d
        End Function

        Public Function Num(ByVal v As Object) As Integer
            Dim ok As Boolean
            Dim d = ToDouble(v, ok)
            If Not ok Then Throw New Exception("Conversion failed when converting the value '" & ToText(v) & "' to data type int.")
            Return CInt(Math.Truncate(d))
        End Function

        ''' <summary>T-SQL "+": text joins text, numbers add, a datetime plus a number adds days.</summary>
        Private Function Add(ByVal a As Object()) As Object
            Dim x = a(0), y = a(1)
            If x Is Nothing OrElse y Is Nothing Then Return Nothing
            Dim xs = TypeOf x Is String, ys = TypeOf y Is String
            If xs AndAlso ys Then Return CStr(x) & CStr(y)
            If TypeOf x Is Byte() AndAlso TypeOf y Is Byte() Then Return CType(x, Byte()).Concat(CType(y, Byte())).ToArray()
            If xs OrElse ys Then
                Dim s = CStr(If(xs, x, y))
                If IsNumberText(s) Then
                    Dim ok As Boolean
                    Dim r = ToDouble(x, ok) + ToDouble(y, ok)
                    If (TypeOf x Is Long OrElse TypeOf y Is Long) AndAlso r = Math.Floor(r) AndAlso Not s.Contains(".") AndAlso Math.Abs(r) < 9.0E+18 Then Return CLng(r)
                    Return r
                End If
                If LooksLikeDate(s) Then
                    Dim d = ParseDate(s)
                    Dim ok As Boolean
                    Dim n = ToDouble(If(xs, y, x), ok)
                    If d.HasValue Then Return DateText(d.Value.AddDays(n))
                End If
                ' Text that is neither numeric nor date-like is joined as text here, so 'abc' + 1
                ' gives 'abc1'. SQL Server converts the varchar to int by type precedence and
                ' fails with a conversion error.
                Return ToText(x) & ToText(y)
            End If
            If TypeOf x Is Long AndAlso TypeOf y Is Long Then Return CLng(x) + CLng(y)
            Dim ok2 As Boolean
            Return ToDouble(x, ok2) + ToDouble(y, ok2)
        End Function

        Private Function LooksLikeDate(ByVal s As String) As Boolean
            Return s.Length >= 8 AndAlso Char.IsDigit(s(0)) AndAlso Char.IsDigit(s(3)) AndAlso (s(4) = "-"c OrElse s(4) = "/"c)
        End Function

        Private Function Left(ByVal s As String, ByVal n As Integer) As String
            If n < 0 Then Throw New Exception("Invalid length parameter passed to the left function.")
            Return If(n >= s.Length, s, s.Substring(0, n))
        End Function

        Private Function Right(ByVal s As String, ByVal n As Integer) As String
            If n < 0 Then Throw New Exception("Invalid length parameter passed to the right function.")
            Return If(n >= s.Length, s, s.Substring(s.Length - n))
        End Function

        Private Function Substring(ByVal a As Object()) As Object
            If a(0) Is Nothing OrElse a(1) Is Nothing OrElse a(2) Is Nothing Then Return Nothing
            Dim s = ToText(a(0))
            Dim start = Num(a(1)), len = Num(a(2))
            If len < 0 Then Throw New Exception("Invalid length parameter passed to the substring function.")
            Dim fromIdx = Math.Max(start, 1)
            Dim toIdx = start + len                 ' exclusive, 1-based
            If toIdx <= fromIdx OrElse fromIdx > s.Length Then Return ""
            toIdx = Math.Min(toIdx, s.Length + 1)
            Return s.Substring(fromIdx - 1, toIdx - fromIdx)
        End Function

        Private Function CharIndex(ByVal find As Object, ByVal s As Object, ByVal start As Integer) As Object
            If find Is Nothing OrElse s Is Nothing Then Return Nothing
            Dim f = ToText(find), t = ToText(s)
            If f = "" Then Return 0L
            Dim st = Math.Max(start, 1) - 1
            If st >= t.Length Then Return 0L
            Return CLng(t.IndexOf(f, st, StringComparison.OrdinalIgnoreCase) + 1)
        End Function

        Private Function ReplaceFn(ByVal a As Object()) As Object
            If a(0) Is Nothing OrElse a(1) Is Nothing OrElse a(2) Is Nothing Then Return Nothing
            Dim s = ToText(a(0)), f = ToText(a(1)), r = ToText(a(2))
            If f = "" Then Return s
            Dim sb As New StringBuilder
            Dim i = 0
            Do
                Dim j = s.IndexOf(f, i, StringComparison.OrdinalIgnoreCase)
                If j < 0 Then Exit Do
                sb.Append(s, i, j - i).Append(r)
                i = j + f.Length
            Loop
            sb.Append(s, i, s.Length - i)
            Return sb.ToString()
        End Function

        Private Function Stuff(ByVal a As Object()) As Object
            If a(0) Is Nothing OrElse a(1) Is Nothing OrElse a(2) Is Nothing Then Return Nothing
            Dim s = ToText(a(0))
            Dim st = Num(a(1)), len = Num(a(2))
            If st < 1 OrElse st > s.Length OrElse len < 0 Then Return Nothing
            Dim rest = Math.Min(s.Length, st - 1 + len)
            Return s.Substring(0, st - 1) & If(ToText(a(3)), "") & s.Substring(rest)
        End Function

        ''' <summary>T-SQL LIKE pattern (with [] sets) as a .NET regular expression.</summary>
        Public Function LikeRegex(ByVal pattern As String) As String
            Dim sb As New StringBuilder("^")
            Dim i = 0
            While i < pattern.Length
                Dim ch = pattern(i)
                Select Case ch
                    Case "%"c : sb.Append(".*")
                    Case "_"c : sb.Append(".")
                    Case "["c
                        Dim j = pattern.IndexOf("]"c, i + 1)
                        If j < 0 Then
                            sb.Append("\[")
                        Else
                            Dim body = pattern.Substring(i + 1, j - i - 1)
                            If body.StartsWith("^") Then body = "^" & body.Substring(1).Replace("\", "\\") Else body = body.Replace("\", "\\")
                            sb.Append("[").Append(body).Append("]")
                            i = j
                        End If
                    Case Else : sb.Append(Text.RegularExpressions.Regex.Escape(ch.ToString()))
                End Select
                i += 1
            End While
            Return sb.Append("$").ToString()
        End Function

        Private Function LikeBracket(ByVal a As Object()) As Object
            If a(0) Is Nothing OrElse a(1) Is Nothing Then Return Nothing
            Dim re = LikeRegex(ToText(a(1)))
            Return If(Text.RegularExpressions.Regex.IsMatch(ToText(a(0)), re, Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline), 1L, 0L)
        End Function

        Private Function PatIndex(ByVal a As Object()) As Object
            If a(0) Is Nothing OrElse a(1) Is Nothing Then Return Nothing
            Dim re = LikeRegex(ToText(a(0)))
            ' Leading/trailing % mean "anywhere": search without the anchors.
            re = re.Substring(1, re.Length - 2)
            If re.StartsWith(".*") Then re = re.Substring(2)
            If re.EndsWith(".*") Then re = re.Substring(0, re.Length - 2)
            Dim m = Text.RegularExpressions.Regex.Match(ToText(a(1)), re, Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return If(m.Success, CLng(m.Index + 1), 0L)
        End Function

        Private Function StrFn(ByVal v As Object, ByVal len As Integer, ByVal dec As Integer) As Object
            If v Is Nothing Then Return Nothing
            Dim ok As Boolean
            Dim d = ToDouble(v, ok)
            Dim s = Math.Round(d, Math.Min(Math.Max(dec, 0), 15), MidpointRounding.AwayFromZero).ToString("F" & Math.Max(dec, 0), Inv)
            If s.Length > len Then Return New String("*"c, len)
            Return s.PadLeft(len)
        End Function

        Private Function RoundFn(ByVal v As Object, ByVal n As Integer, ByVal trunc As Integer) As Object
            If v Is Nothing Then Return Nothing
            Dim ok As Boolean
            Dim d = ToDouble(v, ok)
            Dim f = Math.Pow(10, n)
            Dim r = If(trunc <> 0, Math.Truncate(d * f) / f, Math.Round(d * f, MidpointRounding.AwayFromZero) / f)
            If TypeOf v Is Long Then Return CLng(r)
            Return r
        End Function

        ''' <summary>CONVERT(type, value, style) and CAST(value AS type).</summary>
        Public Function ConvertTo(ByVal typeName As String, ByVal v As Object, ByVal style As Integer) As Object
            If v Is Nothing Then Return Nothing
            Dim t = SqlType.Parse(typeName)
            If t.IsText Then
                Dim s As String
                Dim d As DateTime? = Nothing
                If style >= 0 AndAlso TypeOf v Is String Then d = ParseDate(v)
                If d.HasValue AndAlso style >= 0 Then
                    s = FormatDate(d.Value, style)
                ElseIf TypeOf v Is Double AndAlso style < 0 Then
                    s = ToText(v)
                Else
                    s = ToText(v)
                End If
                Dim max = If(t.Length = -2, If(t.Base = "text" OrElse t.Base = "ntext", -1, 30), t.Length)
                If max > 0 AndAlso s.Length > max Then s = s.Substring(0, max)
                Return s
            End If
            Select Case t.Base
                Case "int", "bigint", "smallint", "tinyint"
                    If TypeOf v Is Long Then Return v
                    If TypeOf v Is String Then
                        Dim s = CStr(v).Trim()
                        If s = "" Then Return 0L
                        Dim l As Long
                        If Long.TryParse(s, NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite, Inv, l) Then Return l
                        Throw New Exception("Conversion failed when converting the varchar value '" & s & "' to data type int.")
                    End If
                    Dim ok As Boolean
                    Return CLng(Math.Truncate(ToDouble(v, ok)))
                Case "decimal", "numeric", "money", "smallmoney"
                    Dim ok As Boolean
                    Dim d = ToDouble(v, ok)
                    If Not ok Then Throw New Exception("Error converting data type varchar to numeric.")
                    Dim sc = If(t.Base.EndsWith("money"), 4, Math.Max(t.Scale, 0))
                    Dim r = Math.Round(d, Math.Min(sc, 15), MidpointRounding.AwayFromZero)
                    If r = Math.Floor(r) AndAlso Math.Abs(r) < 9.0E+18 Then Return CLng(r)
                    Return r
                Case "float", "real"
                    Dim ok As Boolean
                    Dim d = ToDouble(v, ok)
                    If Not ok Then Throw New Exception("Error converting data type varchar to float.")
                    Return d
                Case "bit"
                    If TypeOf v Is String Then
                        Dim s = CStr(v).Trim().ToLowerInvariant()
                        If s = "true" Then Return 1L
                        If s = "false" Then Return 0L
                    End If
                    Dim ok As Boolean
                    Return If(ToDouble(v, ok) <> 0, 1L, 0L)
                Case "datetime", "smalldatetime", "date", "datetime2"
                    Dim d = ParseDate(v)
                    If Not d.HasValue Then Throw New Exception("Conversion failed when converting date and/or time from character string.")
                    If t.Base = "date" Then Return d.Value.ToString("yyyy-MM-dd", Inv)
                    Return DateText(d.Value)
                Case "image", "varbinary", "binary"
                    If TypeOf v Is String Then Return Encoding.UTF8.GetBytes(CStr(v))
                    Return v
                Case "uniqueidentifier"
                    Return New Guid(ToText(v).Trim()).ToString().ToUpperInvariant()
                Case Else
                    Return v
            End Select
        End Function

        Public Function FormatDate(ByVal d As DateTime, ByVal style As Integer) As String
            Select Case style
                Case 120, 20 : Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
                Case 121, 21, 25 : Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
                Case 126, 127 : Return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
                Case 23 : Return d.ToString("yyyy-MM-dd", Inv)
                Case 102, 2 : Return d.ToString(If(style = 2, "yy.MM.dd", "yyyy.MM.dd"), Inv)
                Case 111, 11 : Return d.ToString(If(style = 11, "yy/MM/dd", "yyyy/MM/dd"), Inv)
                Case 112, 12 : Return d.ToString(If(style = 12, "yyMMdd", "yyyyMMdd"), Inv)
                Case 108, 8, 24 : Return d.ToString("HH:mm:ss", Inv)
                Case 114, 14 : Return d.ToString("HH:mm:ss:fff", Inv)
                Case 101, 1 : Return d.ToString(If(style = 1, "MM/dd/yy", "MM/dd/yyyy"), Inv)
                Case 103, 3 : Return d.ToString(If(style = 3, "dd/MM/yy", "dd/MM/yyyy"), Inv)
                Case 104, 4 : Return d.ToString(If(style = 4, "dd.MM.yy", "dd.MM.yyyy"), Inv)
                Case 105, 5 : Return d.ToString(If(style = 5, "dd-MM-yy", "dd-MM-yyyy"), Inv)
                Case 110, 10 : Return d.ToString(If(style = 10, "MM-dd-yy", "MM-dd-yyyy"), Inv)
                Case Else
                    Dim s = d.ToString("MMM ", Inv) & d.Day.ToString(Inv).PadLeft(2) & d.ToString(" yyyy ", Inv) & d.ToString("h:mmtt", Inv).PadLeft(7)
                    Return s
            End Select
        End Function

        Private Function PartName(ByVal p As String) As String
            Select Case p.ToLowerInvariant()
                Case "year", "yy", "yyyy" : Return "year"
                Case "quarter", "qq", "q" : Return "quarter"
                Case "month", "mm", "m" : Return "month"
                Case "dayofyear", "dy", "y" : Return "dayofyear"
                Case "day", "dd", "d" : Return "day"
                Case "week", "wk", "ww" : Return "week"
                Case "weekday", "dw" : Return "weekday"
                Case "hour", "hh" : Return "hour"
                Case "minute", "mi", "n" : Return "minute"
                Case "second", "ss", "s" : Return "second"
                Case "millisecond", "ms" : Return "millisecond"
                Case Else : Throw New Exception("'" & p & "' is not a recognized datepart option.")
            End Select
        End Function

        Private Function DateOf(ByVal v As Object) As DateTime
            Dim d = ParseDate(v)
            If Not d.HasValue Then Throw New Exception("Conversion failed when converting date and/or time from character string.")
            Return d.Value
        End Function

        Private Function DateAdd(ByVal a As Object()) As Object
            If a(1) Is Nothing OrElse a(2) Is Nothing Then Return Nothing
            Dim d = DateOf(a(2))
            Dim ok As Boolean
            Dim n = ToDouble(a(1), ok)
            Dim k = CInt(Math.Truncate(n))
            Select Case PartName(ToText(a(0)))
                Case "year" : d = d.AddYears(k)
                Case "quarter" : d = d.AddMonths(3 * k)
                Case "month" : d = d.AddMonths(k)
                Case "dayofyear", "day", "weekday" : d = d.AddDays(k)
                Case "week" : d = d.AddDays(7 * k)
                Case "hour" : d = d.AddHours(k)
                Case "minute" : d = d.AddMinutes(k)
                Case "second" : d = d.AddSeconds(k)
                Case "millisecond" : d = d.AddMilliseconds(k)
            End Select
            Return DateText(d)
        End Function

        Private Function DateDiff(ByVal a As Object()) As Object
            If a(1) Is Nothing OrElse a(2) Is Nothing Then Return Nothing
            Dim x = DateOf(a(1)), y = DateOf(a(2))
            Select Case PartName(ToText(a(0)))
                Case "year" : Return CLng(y.Year - x.Year)
                Case "quarter" : Return CLng((y.Year * 4 + (y.Month - 1) \ 3) - (x.Year * 4 + (x.Month - 1) \ 3))
                Case "month" : Return CLng((y.Year * 12 + y.Month) - (x.Year * 12 + x.Month))
                Case "dayofyear", "day", "weekday" : Return CLng((y.Date - x.Date).TotalDays)
                Case "week" : Return CLng((y.Date.AddDays(-CInt(y.DayOfWeek)) - x.Date.AddDays(-CInt(x.DayOfWeek))).TotalDays / 7)
                Case "hour" : Return CLng(Math.Floor((y - x.Date.AddHours(x.Hour)).TotalHours - (y - y.Date.AddHours(y.Hour)).TotalHours + 0.0000001))
                Case "minute" : Return CLng(Math.Round((New DateTime(y.Year, y.Month, y.Day, y.Hour, y.Minute, 0) - New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0)).TotalMinutes))
                Case "second" : Return CLng(Math.Round((y.AddMilliseconds(-y.Millisecond) - x.AddMilliseconds(-x.Millisecond)).TotalSeconds))
                Case Else : Return CLng((y - x).TotalMilliseconds)
            End Select
        End Function

        Private Function DatePart(ByVal part As String, ByVal v As Object) As Object
            If v Is Nothing Then Return Nothing
            Dim d = DateOf(v)
            Select Case PartName(part)
                Case "year" : Return CLng(d.Year)
                Case "quarter" : Return CLng((d.Month - 1) \ 3 + 1)
                Case "month" : Return CLng(d.Month)
                Case "dayofyear" : Return CLng(d.DayOfYear)
                Case "day" : Return CLng(d.Day)
                Case "week" : Return CLng(CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday))
                ' Weekday is always numbered from Sunday = 1 in this stub. SQL Server numbers it
                ' from the SET DATEFIRST setting, which is 7 (Sunday) only by default under
                ' us_english.
                Case "weekday" : Return CLng(d.DayOfWeek) + 1
                Case "hour" : Return CLng(d.Hour)
                Case "minute" : Return CLng(d.Minute)
                Case "second" : Return CLng(d.Second)
                Case Else : Return CLng(d.Millisecond)
            End Select
        End Function

        Private Function DateName(ByVal a As Object()) As Object
            If a(1) Is Nothing Then Return Nothing
            Dim d = DateOf(a(1))
            Select Case PartName(ToText(a(0)))
                Case "month" : Return d.ToString("MMMM", Inv)
                Case "weekday" : Return d.ToString("dddd", Inv)
                Case Else : Return ToText(DatePart(ToText(a(0)), a(1)))
            End Select
        End Function
    End Module

End Namespace
