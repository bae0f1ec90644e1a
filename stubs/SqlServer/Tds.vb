' Stand-in for SQL Server (not a database server): the TDS wire format as Mono's System.Data.SqlClient uses it: packets,
' the tokens of a reply (LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE, ERROR, INFO, RETURNSTATUS, RETURNVALUE) and the
' values of RPC parameters.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Namespace SqlServerStandIn

    ''' <summary>Reads and writes TDS messages (one or more packets of up to PacketSize bytes) on a client's stream.</summary>
    Friend Class TdsChannel
        Private ReadOnly m_Stream As Stream
        Public PacketSize As Integer = 4096

        Public Sub New(ByVal s As Stream)
            m_Stream = s
        End Sub

        Private Function ReadFully(ByVal buf As Byte(), ByVal count As Integer) As Boolean
            Dim got = 0
            While got < count
                Dim n = m_Stream.Read(buf, got, count - got)
                If n <= 0 Then Return False
                got += n
            End While
            Return True
        End Function

        ''' <summary>Reads one message; returns Nothing when the client has gone. Status is the first packet's status.</summary>
        Public Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
            Dim ms As New MemoryStream
            Dim header(7) As Byte
            Dim first = True
            Do
                If Not ReadFully(header, 8) Then Return Nothing
                Dim len = header(2) * 256 + header(3)
                If first Then
                    type = header(0)
                    status = header(1)
                    first = False
                End If
                Dim body(len - 9) As Byte
                If len > 8 AndAlso Not ReadFully(body, len - 8) Then Return Nothing
                ms.Write(body, 0, len - 8)
                If (header(1) And 1) <> 0 Then Exit Do
            Loop
            Return ms.ToArray()
        End Function

        Public Sub WriteMessage(ByVal type As Byte, ByVal data As Byte())
            Dim max = PacketSize - 8
            Dim offset = 0
            Dim packetId As Byte = 1
            Do
                Dim n = Math.Min(max, data.Length - offset)
                Dim last = offset + n >= data.Length
                Dim packet(n + 7) As Byte
                packet(0) = type
                packet(1) = If(last, CByte(1), CByte(0))
                packet(2) = CByte((n + 8) >> 8)
                packet(3) = CByte((n + 8) And &HFF)
                ' Bytes 4 and 5 hold the SPID and stay zero in this stub, whereas SQL Server
                ' writes the session's process id there.
                packet(6) = packetId
                Buffer.BlockCopy(data, offset, packet, 8, n)
                m_Stream.Write(packet, 0, packet.Length)
                packetId = CByte((packetId + 1) And &HFF)
                offset += n
                If last Then Exit Do
            Loop
            m_Stream.Flush()
        End Sub
    End Class

    ''' <summary>Reads the little-endian fields of a request.</summary>
    Friend Class TdsReader
        Public ReadOnly Data As Byte()
        Public Pos As Integer

        Public Sub New(ByVal data As Byte(), Optional ByVal pos As Integer = 0)
            Me.Data = data
            Me.Pos = pos
        End Sub

        Public ReadOnly Property AtEnd As Boolean
            Get
                Return Pos >= Data.Length
            End Get
        End Property

        Public Function U8() As Byte
            Pos += 1
            Return Data(Pos - 1)
        End Function

        Public Function U16() As Integer
            Pos += 2
            Return BitConverter.ToUInt16(Data, Pos - 2)
        End Function

        Public Function I32() As Integer
            Pos += 4
            Return BitConverter.ToInt32(Data, Pos - 4)
        End Function

        Public Function U32() As Long
            Pos += 4
            Return BitConverter.ToUInt32(Data, Pos - 4)
        End Function

        Public Function I64() As Long
            Pos += 8
            Return BitConverter.ToInt64(Data, Pos - 8)
        End Function

        Public Function Bytes(ByVal n As Integer) As Byte()
            Dim b(n - 1) As Byte
            Buffer.BlockCopy(Data, Pos, b, 0, n)
            Pos += n
            Return b
        End Function

        Public Function Unicode(ByVal chars As Integer) As String
            Dim s = Encoding.Unicode.GetString(Data, Pos, chars * 2)
            Pos += chars * 2
            Return s
        End Function

        Public Function BVarChar() As String
            Return Unicode(U8())
        End Function

        Public Function UsVarChar() As String
            Return Unicode(U16())
        End Function

        ''' <summary>Skips ALL_HEADERS (TDS 7.2 and later) at the start of a batch, RPC or transaction request.</summary>
        Public Sub SkipAllHeaders()
            If Data.Length - Pos < 4 Then Return
            Dim total = BitConverter.ToInt32(Data, Pos)
            If total >= 4 AndAlso total <= Data.Length - Pos Then Pos += total
        End Sub

        ''' <summary>Reads a PLP value (varchar(max) and the like); Nothing for NULL.</summary>
        Public Function Plp() As Byte()
            Dim total = I64()
            If total = -1 Then Return Nothing
            Dim ms As New MemoryStream
            Do
                Dim chunk = I32()
                If chunk = 0 Then Exit Do
                ms.Write(Data, Pos, chunk)
                Pos += chunk
            Loop
            Return ms.ToArray()
        End Function

        ''' <summary>Reads TYPE_INFO and then the value of an RPC parameter, giving a .NET value (Nothing for NULL) and the
        ''' parameter's SQL Server type name.</summary>
        Public Function TypedValue(ByRef typeName As String) As Object
            Dim t = U8()
            Select Case t
                Case &H1F : typeName = "int" : Return Nothing                     ' NULLTYPE
                Case &H30 : typeName = "tinyint" : Return CLng(U8())
                Case &H34 : typeName = "smallint" : Return CLng(CShort(U16() And &HFFFF))
                Case &H38 : typeName = "int" : Return CLng(I32())
                Case &H7F : typeName = "bigint" : Return I64()
                Case &H32 : typeName = "bit" : Return CLng(U8())
                Case &H3B : typeName = "real" : Pos += 4 : Return CDbl(BitConverter.ToSingle(Data, Pos - 4))
                Case &H3E : typeName = "float" : Pos += 8 : Return BitConverter.ToDouble(Data, Pos - 8)
                Case &H3D : typeName = "datetime" : Return Conv.DateTimeFromTds(I32(), U32())
                Case &H3A : typeName = "smalldatetime" : Return New DateTime(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
                Case &H3C : typeName = "money" : Dim hi = I32() : Dim lo = U32() : Return CDec((CLng(hi) << 32) Or lo) / 10000D
                Case &H7A : typeName = "smallmoney" : Return CDec(I32()) / 10000D
                Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                    Dim maxLen = U8()
                    Dim len = U8()
                    Select Case t
                        Case &H26 : typeName = If(maxLen = 8, "bigint", If(maxLen = 2, "smallint", If(maxLen = 1, "tinyint", "int")))
                        Case &H68 : typeName = "bit"
                        Case &H6D : typeName = If(maxLen = 4, "real", "float")
                        Case &H6E : typeName = "money"
                        Case &H6F : typeName = "datetime"
                        Case &H24 : typeName = "uniqueidentifier"
                    End Select
                    If len = 0 Then Return Nothing
                    Select Case t
                        Case &H26
                            Select Case len
                                Case 1 : Return CLng(U8())
                                Case 2 : Return CLng(CShort(U16() And &HFFFF))
                                Case 4 : Return CLng(I32())
                                Case Else : Return I64()
                            End Select
                        Case &H68 : Return CLng(U8())
                        Case &H6D
                            If len = 4 Then Pos += 4 : Return CDbl(BitConverter.ToSingle(Data, Pos - 4))
                            Pos += 8 : Return BitConverter.ToDouble(Data, Pos - 8)
                        Case &H6E
                            If len = 4 Then Return CDec(I32()) / 10000D
                            Dim hi = I32() : Dim lo = U32()
                            Return CDec((CLng(hi) << 32) Or lo) / 10000D
                        Case &H6F
                            If len = 4 Then Return New DateTime(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
                            Return Conv.DateTimeFromTds(I32(), U32())
                        Case Else
                            Return New Guid(Bytes(16))
                    End Select
                Case &H6A, &H6C, &H37, &H3F                                     ' DECIMALN, NUMERICN
                    U8() : Dim prec = U8() : Dim scale = U8()
                    typeName = "decimal(" & prec & "," & scale & ")"
                    Dim len = U8()
                    If len = 0 Then Return Nothing
                    Dim sign = U8()
                    Dim mag As Decimal = 0
                    Dim words = (len - 1) \ 4
                    Dim parts(3) As Integer
                    For i = 0 To words - 1
                        parts(i) = I32()
                    Next
                    mag = New Decimal(parts(0), parts(1), parts(2), False, CByte(Math.Min(scale, 28)))
                    Return If(sign = 0, -mag, mag)
                Case &H28                                                        ' DATE
                    typeName = "date"
                    Dim len = U8()
                    If len = 0 Then Return Nothing
                    Dim days = Data(Pos) Or (CInt(Data(Pos + 1)) << 8) Or (CInt(Data(Pos + 2)) << 16)
                    Pos += 3
                    Return New DateTime(1, 1, 1).AddDays(days)
                Case &H29, &H2A, &H2B                                           ' TIME, DATETIME2, DATETIMEOFFSET
                    Dim scale = U8()
                    typeName = If(t = &H29, "time", "datetime")
                    Dim len = U8()
                    If len = 0 Then Return Nothing
                    Dim tlen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                    Dim ticks As Long = 0
                    For i = 0 To tlen - 1
                        ticks = ticks Or (CLng(Data(Pos + i)) << (8 * i))
                    Next
                    Pos += tlen
                    For i = scale To 6
                        ticks *= 10
                    Next
                    If t = &H29 Then Return New DateTime(1900, 1, 1).AddTicks(ticks)
                    Dim days = Data(Pos) Or (CInt(Data(Pos + 1)) << 8) Or (CInt(Data(Pos + 2)) << 16)
                    Pos += 3
                    ' The two offset bytes of a datetimeoffset are skipped, so the value comes
                    ' back without its offset and typed as datetime, as datetime2 also is. SQL
                    ' Server keeps the offset and the distinct type.
                    If t = &H2B Then Pos += 2
                    Return New DateTime(1, 1, 1).AddDays(days).AddTicks(ticks)
                Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD                         ' (n)varchar, (n)char, varbinary, binary
                    Dim maxLen = U16()
                    Dim codePage = 0
                    If t <> &HA5 AndAlso t <> &HAD Then codePage = Conv.CodePageOf(Bytes(5))
                    Select Case t
                        Case &HE7 : typeName = "nvarchar"
                        Case &HA7 : typeName = "varchar"
                        Case &HEF : typeName = "nchar"
                        Case &HAF : typeName = "char"
                        Case &HA5 : typeName = "varbinary"
                        Case Else : typeName = "binary"
                    End Select
                    Dim raw As Byte()
                    If maxLen = &HFFFF Then
                        raw = Plp()
                        typeName &= "(max)"
                    Else
                        Dim len = U16()
                        If len = &HFFFF Then Return Nothing
                        raw = Bytes(len)
                    End If
                    If raw Is Nothing Then Return Nothing
                    If t = &HA5 OrElse t = &HAD Then Return raw
                    If t = &HE7 OrElse t = &HEF Then Return Encoding.Unicode.GetString(raw)
                    Return Conv.GetEncoding(codePage).GetString(raw)
                Case &H23, &H63, &H22                                           ' text, ntext, image
                    Dim maxLen = U32()
                    Dim codePage = 0
                    If t <> &H22 Then codePage = Conv.CodePageOf(Bytes(5))
                    typeName = If(t = &H23, "text", If(t = &H63, "ntext", "image"))
                    Dim len = I32()
                    If len = -1 Then Return Nothing
                    Dim raw = Bytes(len)
                    If t = &H22 Then Return raw
                    If t = &H63 Then Return Encoding.Unicode.GetString(raw)
                    Return Conv.GetEncoding(codePage).GetString(raw)
                Case Else
                    ' Types not listed above, such as xml, sql_variant, user-defined types and
                    ' table-valued parameters, are rejected here, though SQL Server accepts them.
                    Throw New TdsException("The stand-in does not take parameters of TDS type 0x" & Hex(t) & ".")
            End Select
        End Function
    End Class

    Friend Class TdsException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>The kinds of column the stand-in sends.</summary>
    Friend Enum ColKind
        Int
        Bit
        [Decimal]
        Float
        DateTime
        NVarChar
        VarBinary
        Guid
    End Enum

    ''' <summary>One column of a result set as sent to the client.</summary>
    Friend Class TdsColumn
        Public Name As String = ""
        Public Kind As ColKind = ColKind.NVarChar
        Public Size As Integer = 4             ' Int: 1, 2, 4, 8; Float: 4, 8
        Public Precision As Integer = 18
        Public Scale As Integer = 0
        Public MaxChars As Integer = 4000      ' NVarChar / VarBinary: -1 = max
        Public TypeName As String = "nvarchar"
        Public Identity As Boolean
        Public BaseTable As String
        Public BaseColumn As String
        Public IsKey As Boolean
    End Class

    ''' <summary>Builds the token stream of one reply.</summary>
    Friend Class TdsWriter
        Private ReadOnly m_Ms As New MemoryStream
        ''' <summary>
        ''' A fixed name goes into every ERROR and INFO token, where SQL Server sends its own server
        ''' name.
        ''' </summary>
        Public ServerName As String = "STANDIN"
        ''' <summary>Collation sent with character columns and the login: Chinese (PRC), code page 936, case-insensitive.</summary>
        Public Shared ReadOnly Collation As Byte() = {&H4, &H8, &HD0, &H0, &H0}

        Public Function ToArray() As Byte()
            Return m_Ms.ToArray()
        End Function

        Public ReadOnly Property Length As Long
            Get
                Return m_Ms.Length
            End Get
        End Property

        Public Sub U8(ByVal v As Integer)
            m_Ms.WriteByte(CByte(v And &HFF))
        End Sub

        Public Sub U16(ByVal v As Integer)
            U8(v) : U8(v >> 8)
        End Sub

        Public Sub I32(ByVal v As Integer)
            Dim b = BitConverter.GetBytes(v)
            m_Ms.Write(b, 0, 4)
        End Sub

        Public Sub I64(ByVal v As Long)
            Dim b = BitConverter.GetBytes(v)
            m_Ms.Write(b, 0, 8)
        End Sub

        Public Sub Raw(ByVal b As Byte())
            m_Ms.Write(b, 0, b.Length)
        End Sub

        Public Sub BVarChar(ByVal s As String)
            s = If(s, "")
            If s.Length > 255 Then s = s.Substring(0, 255)
            U8(s.Length)
            Raw(Encoding.Unicode.GetBytes(s))
        End Sub

        Public Sub UsVarChar(ByVal s As String)
            s = If(s, "")
            If s.Length > 32767 Then s = s.Substring(0, 32767)
            U16(s.Length)
            Raw(Encoding.Unicode.GetBytes(s))
        End Sub

        ' ---- tokens ----

        Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
            Dim n = Encoding.Unicode.GetBytes(If(newValue, ""))
            Dim o = Encoding.Unicode.GetBytes(If(oldValue, ""))
            U8(&HE3) : U16(3 + n.Length + o.Length)
            U8(type)
            U8(n.Length \ 2) : Raw(n)
            U8(o.Length \ 2) : Raw(o)
        End Sub

        Public Sub EnvChangeBytes(ByVal type As Integer, ByVal newValue As Byte(), ByVal oldValue As Byte())
            U8(&HE3) : U16(3 + newValue.Length + oldValue.Length)
            U8(type)
            U8(newValue.Length) : Raw(newValue)
            U8(oldValue.Length) : Raw(oldValue)
        End Sub

        Public Sub LoginAck(ByVal tdsVersion As Integer)
            Dim prog = Encoding.Unicode.GetBytes("Microsoft SQL Server")
            U8(&HAD) : U16(1 + 4 + 1 + prog.Length + 4)
            U8(1)
            U8(tdsVersion >> 24) : U8(tdsVersion >> 16) : U8(tdsVersion >> 8) : U8(tdsVersion)
            U8(prog.Length \ 2) : Raw(prog)
            U8(11) : U8(0) : U8(&HC) : U8(&H1C)            ' 11.0.3100
        End Sub

        Private Sub Message(ByVal token As Integer, ByVal number As Integer, ByVal state As Integer, ByVal severity As Integer, ByVal text As String, ByVal proc As String, ByVal line As Integer)
            text = If(text, "")
            If text.Length > 4000 Then text = text.Substring(0, 4000)
            Dim body As New TdsWriter
            body.I32(number) : body.U8(state) : body.U8(severity)
            body.UsVarChar(text) : body.BVarChar(ServerName) : body.BVarChar(If(proc, ""))
            body.I32(line)
            Dim b = body.ToArray()
            U8(token) : U16(b.Length) : Raw(b)
        End Sub

        Public Sub [Error](ByVal number As Integer, ByVal text As String, Optional ByVal severity As Integer = 16, Optional ByVal state As Integer = 1, Optional ByVal proc As String = "", Optional ByVal line As Integer = 1)
            Message(&HAA, number, state, severity, text, proc, line)
        End Sub

        Public Sub Info(ByVal number As Integer, ByVal text As String)
            Message(&HAB, number, 1, 0, text, "", 1)
        End Sub

        ''' <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF). Status: 1 more, 2 error, 0x10 count, 0x20 attention.</summary>
        Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal curCmd As Integer, ByVal rowCount As Long)
            U8(token) : U16(status) : U16(curCmd) : I64(rowCount)
        End Sub

        Public Sub ReturnStatus(ByVal value As Integer)
            U8(&H79) : I32(value)
        End Sub

        Public Sub ReturnValue(ByVal ordinal As Integer, ByVal name As String, ByVal col As TdsColumn, ByVal v As Object)
            U8(&HAC) : U16(ordinal)
            BVarChar(name)
            U8(1)                      ' output parameter
            I32(0) : U16(1)            ' user type, flags (nullable)
            TypeInfo(col)
            Value(col, v)
        End Sub

        Private Sub TypeInfo(ByVal c As TdsColumn)
            Select Case c.Kind
                Case ColKind.Int : U8(&H26) : U8(c.Size)
                Case ColKind.Bit : U8(&H68) : U8(1)
                ' Decimal columns always declare the 17-byte maximum length whatever their
                ' precision, and Value writes 17 bytes for each decimal. SQL Server sends 5, 9, 13
                ' or 17 bytes according to the precision.
                Case ColKind.Decimal : U8(&H6A) : U8(17) : U8(c.Precision) : U8(c.Scale)
                Case ColKind.Float : U8(&H6D) : U8(c.Size)
                ' Date, time and datetime2 columns can only go out as the 8-byte datetime here,
                ' which holds time in 1/300-second steps. SQL Server sends them with their own
                ' types to clients of TDS 7.3 or later.
                Case ColKind.DateTime : U8(&H6F) : U8(8)
                Case ColKind.Guid : U8(&H24) : U8(16)
                ' Every text column goes out as nvarchar with the fixed collation, and VarBinary
                ' covers all binary types. SQL Server sends varchar, char, text and binary columns
                ' with their own type codes.
                Case ColKind.NVarChar
                    U8(&HE7)
                    U16(If(c.MaxChars < 0 OrElse c.MaxChars > 4000, &HFFFF, Math.Max(1, c.MaxChars) * 2))
                    Raw(Collation)
                Case ColKind.VarBinary
                    U8(&HA5)
                    U16(If(c.MaxChars < 0 OrElse c.MaxChars > 8000, &HFFFF, Math.Max(1, c.MaxChars)))
            End Select
        End Sub

        Public Sub ColMetadata(ByVal cols As IList(Of TdsColumn))
            U8(&H81) : U16(cols.Count)
            For Each c In cols
                I32(0)
                Dim flags = 1 Or 8                           ' nullable, updatable
                If c.Identity Then flags = 1 Or &H10
                U16(flags)
                TypeInfo(c)
                BVarChar(c.Name)
            Next
        End Sub

        ''' <summary>TABNAME and COLINFO tokens (browse mode, asked for by SqlCommandBuilder's key-info query).</summary>
        Public Sub BrowseInfo(ByVal cols As IList(Of TdsColumn))
            Dim tables As New List(Of String)
            For Each c In cols
                If c.BaseTable IsNot Nothing AndAlso Not tables.Contains(c.BaseTable) Then tables.Add(c.BaseTable)
            Next
            Dim t As New TdsWriter
            For Each name In tables
                t.U8(1) : t.UsVarChar(name)
            Next
            Dim tb = t.ToArray()
            U8(&HA4) : U16(tb.Length) : Raw(tb)
            Dim ci As New TdsWriter
            For i = 0 To cols.Count - 1
                Dim c = cols(i)
                ci.U8(i + 1)
                ci.U8(If(c.BaseTable Is Nothing, 0, tables.IndexOf(c.BaseTable) + 1))
                Dim status = 0
                If c.IsKey Then status = status Or 8
                If c.BaseTable Is Nothing Then status = status Or 4
                If c.BaseColumn IsNot Nothing AndAlso c.BaseColumn <> c.Name Then status = status Or &H20
                ci.U8(status)
                If (status And &H20) <> 0 Then ci.BVarChar(c.BaseColumn)
            Next
            Dim cb = ci.ToArray()
            U8(&HA5) : U16(cb.Length) : Raw(cb)
        End Sub

        Public Sub Row(ByVal cols As IList(Of TdsColumn), ByVal values As Object())
            U8(&HD1)
            For i = 0 To cols.Count - 1
                Value(cols(i), values(i))
            Next
        End Sub

        Private Sub Plp(ByVal b As Byte())
            If b Is Nothing Then
                I64(-1)
                Return
            End If
            I64(b.Length)
            If b.Length > 0 Then I32(b.Length) : Raw(b)
            I32(0)
        End Sub

        ''' <summary>Writes one value, already converted by Conv.ToColumn (Nothing for NULL).</summary>
        Public Sub Value(ByVal c As TdsColumn, ByVal v As Object)
            Select Case c.Kind
                Case ColKind.Int
                    If v Is Nothing Then U8(0) : Return
                    U8(c.Size)
                    Dim l = CLng(v)
                    Select Case c.Size
                        Case 1 : U8(CInt(l And &HFF))
                        Case 2 : U16(CInt(l And &HFFFF))
                        Case 4 : I32(CInt(l))
                        Case Else : I64(l)
                    End Select
                Case ColKind.Bit
                    If v Is Nothing Then U8(0) : Return
                    U8(1) : U8(If(CBool(v), 1, 0))
                Case ColKind.Decimal
                    If v Is Nothing Then U8(0) : Return
                    Dim d = CDec(v)
                    Dim scaled = Decimal.Round(Math.Abs(d) * Conv.Pow10(c.Scale), 0)
                    Dim bits = Decimal.GetBits(scaled)
                    U8(17) : U8(If(d < 0, 0, 1))
                    I32(bits(0)) : I32(bits(1)) : I32(bits(2)) : I32(0)
                Case ColKind.Float
                    If v Is Nothing Then U8(0) : Return
                    If c.Size = 4 Then
                        U8(4) : Raw(BitConverter.GetBytes(CSng(v)))
                    Else
                        U8(8) : Raw(BitConverter.GetBytes(CDbl(v)))
                    End If
                Case ColKind.DateTime
                    If v Is Nothing Then U8(0) : Return
                    Dim dt = CDate(v)
                    Dim days = CInt((dt.Date - New DateTime(1900, 1, 1)).TotalDays)
                    Dim ticks = CLng(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3))
                    If ticks >= 25920000L Then ticks = 25919999L
                    U8(8) : I32(days) : I32(CInt(ticks))
                Case ColKind.Guid
                    If v Is Nothing Then U8(0) : Return
                    U8(16) : Raw(CType(v, Guid).ToByteArray())
                Case ColKind.NVarChar
                    Dim b = If(v Is Nothing, Nothing, Encoding.Unicode.GetBytes(CStr(v)))
                    If c.MaxChars < 0 OrElse c.MaxChars > 4000 Then
                        Plp(b)
                    ElseIf b Is Nothing Then
                        U16(&HFFFF)
                    Else
                        U16(b.Length) : Raw(b)
                    End If
                Case ColKind.VarBinary
                    Dim b = CType(v, Byte())
                    If c.MaxChars < 0 OrElse c.MaxChars > 8000 Then
                        Plp(b)
                    ElseIf b Is Nothing Then
                        U16(&HFFFF)
                    Else
                        U16(b.Length) : Raw(b)
                    End If
            End Select
        End Sub
    End Class

End Namespace
