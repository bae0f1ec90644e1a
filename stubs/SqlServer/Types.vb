' Stand-in for SQL Server (not a database server): SQL Server types on top of SQLite values. A column's declared type
' (kept verbatim in the SQLite schema, e.g. "decimal(18,2)" or "datetime") decides the type sent to the client; columns
' without one (expressions) take their type from a hint of the translator or from their values.
Imports System.Globalization
Imports System.Text

Namespace SqlServerStandIn

    ''' <summary>A SQL Server type name taken apart: base name, length/precision and scale.</summary>
    Friend Class SqlType
        Public Base As String = ""
        Public Length As Integer = -2          ' -2: not given, -1: max
        Public Scale As Integer = -1
        Public Identity As Boolean

        Public Shared Function Parse(ByVal decl As String) As SqlType
            Dim t As New SqlType
            If String.IsNullOrEmpty(decl) Then Return t
            Dim s = decl.Trim().ToLowerInvariant()
            t.Identity = s.Contains("identity")
            Dim i = 0
            While i < s.Length AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c)
                i += 1
            End While
            t.Base = s.Substring(0, i)
            If t.Base = "integer" Then t.Base = "int"
            If t.Base = "national" OrElse t.Base = "double" Then t.Base = If(t.Base = "double", "float", "nvarchar")
            Dim p = s.IndexOf("("c)
            Dim idp = s.IndexOf("identity")
            If p > 0 AndAlso (idp < 0 OrElse p < idp) Then
                Dim q = s.IndexOf(")"c, p)
                If q > p Then
                    Dim parts = s.Substring(p + 1, q - p - 1).Split(","c)
                    If parts(0).Trim() = "max" Then
                        t.Length = -1
                    Else
                        Integer.TryParse(parts(0).Trim(), t.Length)
                    End If
                    If parts.Length > 1 Then Integer.TryParse(parts(1).Trim(), t.Scale)
                End If
            End If
            Return t
        End Function

        Public ReadOnly Property IsText As Boolean
            Get
                Select Case Base
                    Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "longtext", "sysname", "xml", "sql_variant", "clob"
                        Return True
                End Select
                Return False
            End Get
        End Property

        Public ReadOnly Property IsDate As Boolean
            Get
                Return Base = "datetime" OrElse Base = "smalldatetime" OrElse Base = "date" OrElse Base = "datetime2" OrElse Base = "time"
            End Get
        End Property

        Public ReadOnly Property IsNumeric As Boolean
            Get
                Select Case Base
                    Case "int", "bigint", "smallint", "tinyint", "bit", "decimal", "numeric", "money", "smallmoney", "float", "real"
                        Return True
                End Select
                Return False
            End Get
        End Property

        ''' <summary>The column a value of this type is sent as; Nothing when the type is unknown.</summary>
        Public Function ToColumn() As TdsColumn
            Dim c As New TdsColumn
            Select Case Base
                Case "bigint" : c.Kind = ColKind.Int : c.Size = 8 : c.TypeName = "bigint"
                Case "int" : c.Kind = ColKind.Int : c.Size = 4 : c.TypeName = "int"
                Case "smallint" : c.Kind = ColKind.Int : c.Size = 2 : c.TypeName = "smallint"
                Case "tinyint" : c.Kind = ColKind.Int : c.Size = 1 : c.TypeName = "tinyint"
                Case "bit", "boolean" : c.Kind = ColKind.Bit : c.TypeName = "bit"
                Case "decimal", "numeric"
                    c.Kind = ColKind.Decimal
                    c.Precision = If(Length > 0, Math.Min(Length, 38), 18)
                    c.Scale = If(Scale >= 0, Math.Min(Scale, c.Precision), 0)
                    c.TypeName = "decimal"
                Case "money" : c.Kind = ColKind.Decimal : c.Precision = 19 : c.Scale = 4 : c.TypeName = "money"
                Case "smallmoney" : c.Kind = ColKind.Decimal : c.Precision = 10 : c.Scale = 4 : c.TypeName = "smallmoney"
                Case "float" : c.Kind = ColKind.Float : c.Size = If(Length > 0 AndAlso Length <= 24, 4, 8) : c.TypeName = "float"
                Case "real" : c.Kind = ColKind.Float : c.Size = 4 : c.TypeName = "real"
                ' date and datetime2 are sent as datetime here, unlike SQL Server, where date
                ' carries no time part and datetime2 is a type of its own with a wider range and
                ' more precision.
                Case "datetime", "smalldatetime", "date", "datetime2" : c.Kind = ColKind.DateTime : c.TypeName = "datetime"
                Case "uniqueidentifier" : c.Kind = ColKind.Guid : c.TypeName = "uniqueidentifier"
                ' time goes out as nvarchar text of at most 16 characters in this stub, whereas
                ' SQL Server sends it as a time type of its own.
                Case "char", "varchar", "nchar", "nvarchar", "sysname", "time"
                    c.Kind = ColKind.NVarChar
                    c.MaxChars = If(Length = -2, If(Base = "sysname", 128, If(Base = "time", 16, 4000)), Length)
                    c.TypeName = "nvarchar"
                Case "text", "ntext", "longtext", "xml", "sql_variant", "clob" : c.Kind = ColKind.NVarChar : c.MaxChars = -1 : c.TypeName = "ntext"
                Case "binary", "varbinary", "timestamp", "rowversion"
                    c.Kind = ColKind.VarBinary
                    c.MaxChars = If(Length = -2, 8000, Length)
                    c.TypeName = "varbinary"
                Case "image", "blob", "longbinary" : c.Kind = ColKind.VarBinary : c.MaxChars = -1 : c.TypeName = "image"
                Case Else : Return Nothing
            End Select
            c.Identity = Identity
            Return c
        End Function
    End Class

    Friend Module Conv
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private ReadOnly DateFormats As String() = {
            "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-M-d H:m:s.FFFFFFF", "yyyy-M-d H:m:s", "yyyy-M-d H:m", "yyyy-M-d",
            "yyyy/M/d H:m:s.FFFFFFF", "yyyy/M/d H:m:s", "yyyy/M/d H:m", "yyyy/M/d", "yyyy.M.d", "yyyy.M.d H:m:s", "yyyyMMdd", "yyyyMMdd H:m:s", "yyyyMMdd HH:mm:ss",
            "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "M/d/yyyy H:m:s", "M/d/yyyy h:m:s tt", "M/d/yyyy", "MMM d yyyy h:mmtt", "MMM d yyyy h:mm:ss:ffftt",
            "yyyy年M月d日", "yyyy年M月d日 H:m:s", "H:m:s", "H:m"}

        Public Function Pow10(ByVal n As Integer) As Decimal
            Dim d = 1D
            For i = 1 To n
                d *= 10D
            Next
            Return d
        End Function

        ''' <summary>The text form in which the stand-in keeps a datetime.</summary>
        Public Function DateText(ByVal d As DateTime) As String
            If d.Millisecond <> 0 Then Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
            Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
        End Function

        Public Function DateTimeFromTds(ByVal days As Integer, ByVal ticks As Long) As DateTime
            Return New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3))
        End Function

        ''' <summary>Reads a date from a stored value as SQL Server converts to datetime; Nothing when it is no date.</summary>
        Public Function ParseDate(ByVal v As Object) As DateTime?
            If v Is Nothing Then Return Nothing
            If TypeOf v Is DateTime Then Return CDate(v)
            If TypeOf v Is Long OrElse TypeOf v Is Integer Then
                Dim l = CLng(v)
                ' An eight-digit whole number in yyyyMMdd form is read as that date here, whereas
                ' SQL Server converts any int to datetime as a count of days from 1900-01-01, so
                ' such a value overflows there.
                If l >= 17530101 AndAlso l <= 99991231 Then
                    Dim r = ParseDate(l.ToString(Inv))
                    If r.HasValue Then Return r
                End If
                If Math.Abs(l) < 3000000 Then Return New DateTime(1900, 1, 1).AddDays(l)
                Return Nothing
            End If
            If TypeOf v Is Double Then
                Dim d = CDbl(v)
                If Math.Abs(d) < 3000000 Then Return New DateTime(1900, 1, 1).AddDays(d)
                Return Nothing
            End If
            If Not TypeOf v Is String Then Return Nothing
            Dim s = CStr(v).Trim()
            If s = "" Then Return New DateTime(1900, 1, 1)
            Dim r2 As DateTime
            If DateTime.TryParseExact(s, DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces, r2) Then Return r2
            If DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, r2) Then Return r2
            If DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, r2) Then Return r2
            Return Nothing
        End Function

        Public Function ToDouble(ByVal v As Object, ByRef ok As Boolean) As Double
            ok = True
            If v Is Nothing Then ok = False : Return 0
            If TypeOf v Is Long Then Return CLng(v)
            If TypeOf v Is Double Then Return CDbl(v)
            If TypeOf v Is String Then
                Dim d As Double
                Dim s = CStr(v).Trim()
                If s = "" Then Return 0
                If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return d
                If s.StartsWith("$") AndAlso Double.TryParse(s.Substring(1), NumberStyles.Float, Inv, d) Then Return d
            End If
            ok = False
            Return 0
        End Function

        Public Function IsNumberText(ByVal s As String) As Boolean
            Dim d As Double
            Return Double.TryParse(s.Trim(), NumberStyles.Float, Inv, d)
        End Function

        ''' <summary>Text of a stored value as SQL Server shows it when converted to varchar.</summary>
        Public Function ToText(ByVal v As Object) As String
            If v Is Nothing Then Return Nothing
            If TypeOf v Is String Then Return CStr(v)
            If TypeOf v Is Long Then Return CLng(v).ToString(Inv)
            If TypeOf v Is Double Then
                Dim d = CDbl(v)
                ' Floats become plain digits with up to 12 decimals here, unlike SQL Server's
                ' default float-to-varchar form, which keeps at most six significant digits and
                ' switches to exponent notation, for example for 1234567.
                If d = Math.Floor(d) AndAlso Math.Abs(d) < 1.0E+15 Then Return d.ToString("0", Inv)
                Return d.ToString("0.############", Inv)
            End If
            If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
            ' A datetime becomes yyyy-MM-dd HH:mm:ss text here, while SQL Server's default
            ' conversion to varchar gives the mon dd yyyy hh:miAM form.
            If TypeOf v Is DateTime Then Return DateText(CDate(v))
            Return Convert.ToString(v, Inv)
        End Function

        Public Function CodePageOf(ByVal collation As Byte()) As Integer
            Dim lcid = collation(0) Or (CInt(collation(1)) << 8) Or (CInt(collation(2) And &HF) << 16)
            Select Case lcid And &HFFFF
                Case &H804, &H1004 : Return 936
                Case &H404, &HC04, &H1404 : Return 950
                Case &H411 : Return 932
                Case &H412 : Return 949
                Case &H419 : Return 1251
                Case 0 : Return 1252
                Case Else : Return 1252
            End Select
        End Function

        Public Function GetEncoding(ByVal codePage As Integer) As Encoding
            Try
                Return Encoding.GetEncoding(codePage)
            Catch ex As Exception
                Return Encoding.UTF8
            End Try
        End Function

        ''' <summary>Converts a stored value to what the column sends; throws when it does not fit the column.</summary>
        Public Function ToColumn(ByVal c As TdsColumn, ByVal v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            Dim ok As Boolean
            Select Case c.Kind
                Case ColKind.Int
                    If TypeOf v Is Long Then Return v
                    If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
                    Dim d = ToDouble(v, ok)
                    If Not ok Then Throw New FormatException()
                    ' Text with a fraction, such as "1.5", becomes 1 here; SQL Server truncates a
                    ' float that is converted to int, but it rejects such text with a conversion
                    ' error.
                    Return CLng(Math.Truncate(d))
                Case ColKind.Bit
                    If TypeOf v Is String Then
                        Dim s = CStr(v).Trim().ToLowerInvariant()
                        If s = "true" Then Return True
                        If s = "false" OrElse s = "" Then Return False
                    End If
                    Dim d = ToDouble(v, ok)
                    If Not ok Then Throw New FormatException()
                    Return d <> 0
                Case ColKind.Decimal
                    Dim d = ToDouble(v, ok)
                    If Not ok Then Throw New FormatException()
                    If TypeOf v Is Long Then Return CDec(CLng(v))
                    If TypeOf v Is String Then
                        Dim m As Decimal
                        If Decimal.TryParse(CStr(v).Trim(), NumberStyles.Float, Inv, m) Then Return Decimal.Round(m, c.Scale)
                    End If
                    If Double.IsNaN(d) OrElse Math.Abs(d) > 7.9E+27 Then Throw New OverflowException()
                    Return Decimal.Round(CDec(d), c.Scale)
                Case ColKind.Float
                    Dim d = ToDouble(v, ok)
                    If Not ok Then Throw New FormatException()
                    Return d
                Case ColKind.DateTime
                    Dim r = ParseDate(v)
                    If Not r.HasValue Then Throw New FormatException()
                    Return r.Value
                Case ColKind.Guid
                    If TypeOf v Is Byte() AndAlso CType(v, Byte()).Length = 16 Then Return New Guid(CType(v, Byte()))
                    Return New Guid(ToText(v).Trim())
                Case ColKind.VarBinary
                    If TypeOf v Is Byte() Then Return v
                    ' Text becomes its UTF-8 bytes here, while SQL Server converts nvarchar to
                    ' varbinary as UTF-16 little-endian bytes.
                    If TypeOf v Is String Then Return Encoding.UTF8.GetBytes(CStr(v))
                    If TypeOf v Is Long Then
                        Dim b = BitConverter.GetBytes(CLng(v))
                        Array.Reverse(b)
                        Return b
                    End If
                    Throw New FormatException()
                Case Else
                    Return ToText(v)
            End Select
        End Function

        ''' <summary>Makes the columns and rows of a result set: declared types first, then the translator's hints, then the
        ''' values themselves. A column whose values do not fit its type falls back to text.</summary>
        Public Function BuildColumns(ByVal res As SqliteResult, ByVal hints As IList(Of String), ByVal names As IList(Of String)) As List(Of TdsColumn)
            Dim cols As New List(Of TdsColumn)
            For i = 0 To res.Names.Count - 1
                Dim c As TdsColumn = Nothing
                Dim decl = res.DeclTypes(i)
                If hints IsNot Nothing AndAlso i < hints.Count AndAlso hints(i) IsNot Nothing Then decl = hints(i)
                Dim st = SqlType.Parse(decl)
                If decl IsNot Nothing Then c = st.ToColumn()
                If c IsNot Nothing AndAlso st.Base = "int" AndAlso decl.Trim().ToUpperInvariant() = "INTEGER" Then c.Identity = res.Tables(i) IsNot Nothing
                If c Is Nothing Then c = Infer(res, i)
                c.Name = If(names IsNot Nothing AndAlso i < names.Count AndAlso names(i) IsNot Nothing, names(i), If(res.Names(i), ""))
                c.BaseTable = res.Tables(i)
                c.BaseColumn = res.Origins(i)
                ' Values that do not fit: ints too large for int, text in numeric columns and so on.
                For Each row In res.Rows
                    Dim v = row(i)
                    If v Is Nothing Then Continue For
                    Try
                        ' A fraction in a column declared int (a union of an int column and int+0.5): numeric, as SQL Server types it.
                        If c.Kind = ColKind.Int AndAlso TypeOf v Is Double AndAlso CDbl(v) <> Math.Truncate(CDbl(v)) Then c.Kind = ColKind.Float : c.Size = 8 : c.TypeName = "float"
                        Dim cv = ToColumn(c, v)
                        If c.Kind = ColKind.Int AndAlso c.Size < 8 Then
                            Dim l = CLng(cv)
                            Dim lim = If(c.Size = 4, Integer.MaxValue, If(c.Size = 2, 32767L, 255L))
                            If l > lim OrElse l < If(c.Size = 1, 0L, -lim - 1) Then c.Size = If(c.Size = 4, 8, 4) : c.TypeName = "bigint"
                        End If
                        If c.Kind = ColKind.NVarChar AndAlso c.MaxChars >= 0 AndAlso CStr(cv).Length > c.MaxChars Then c.MaxChars = -1
                        If c.Kind = ColKind.VarBinary AndAlso c.MaxChars >= 0 AndAlso CType(cv, Byte()).Length > c.MaxChars Then c.MaxChars = -1
                    Catch ex As Exception
                        ' A value that fails to convert turns the whole column into ntext here,
                        ' where SQL Server would stop the query with a conversion error instead.
                        c.Kind = ColKind.NVarChar : c.MaxChars = -1 : c.TypeName = "ntext"
                    End Try
                Next
                cols.Add(c)
            Next
            For Each row In res.Rows
                For i = 0 To cols.Count - 1
                    row(i) = ToColumn(cols(i), row(i))
                Next
            Next
            Return cols
        End Function

        Private Function Infer(ByVal res As SqliteResult, ByVal i As Integer) As TdsColumn
            Dim hasInt = False, hasReal = False, hasText = False, hasBlob = False
            Dim maxLen = 1
            For Each row In res.Rows
                Dim v = row(i)
                If v Is Nothing Then Continue For
                If TypeOf v Is Long Then
                    hasInt = True
                ElseIf TypeOf v Is Double Then
                    hasReal = True
                ElseIf TypeOf v Is String Then
                    hasText = True
                    maxLen = Math.Max(maxLen, CStr(v).Length)
                Else
                    hasBlob = True
                End If
            Next
            Dim c As New TdsColumn
            If hasBlob AndAlso Not hasText AndAlso Not hasInt AndAlso Not hasReal Then
                c.Kind = ColKind.VarBinary : c.MaxChars = -1 : c.TypeName = "varbinary"
            ElseIf hasText OrElse hasBlob Then
                c.Kind = ColKind.NVarChar : c.MaxChars = If(maxLen > 4000, -1, 4000) : c.TypeName = "nvarchar"
            ElseIf hasReal Then
                c.Kind = ColKind.Float : c.Size = 8 : c.TypeName = "float"
            Else
                c.Kind = ColKind.Int : c.Size = 4 : c.TypeName = "int"
            End If
            Return c
        End Function
    End Module

End Namespace
