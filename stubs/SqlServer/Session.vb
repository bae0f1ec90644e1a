' Stand-in for SQL Server (not a database server): one client connection: PRELOGIN (no encryption), LOGIN7 with SQL
' Server authentication, then SQL batches, RPC calls (sp_executesql, procedures by name, the parameter look-up of
' SqlCommandBuilder.DeriveParameters), transaction manager requests and attentions; the session's state (database,
' transaction, options) and its SQLite connections.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Namespace SqlServerStandIn

    ''' <summary>
    ''' Serves one TCP connection on its own thread. After the handshake, each request message is
    ''' answered in full before the next one is read. State such as the current database,
    ''' transaction count and savepoints lives in the session. Each database gets its own cached
    ''' SQLite connection, which is reopened once the server's generation for that name has changed.
    ''' </summary>
    Friend Class Session
        Public ReadOnly Server As Server
        Public ReadOnly Spid As Integer
        Public User As String = ""
        Public HostName As String = ""
        Public AppName As String = ""
        Public Database As String = "master"
        Public InitialDb As String = "master"
        Public NoCount As Boolean
        Public FmtOnly As Boolean
        Public Browse As Boolean
        Public Identity As Object
        Public RowCount As Long
        Public TranCount As Integer
        Public ReadOnly Savepoints As New List(Of String)
        Private m_TranDb As SqliteDb
        Private m_TranId As Long
        Private ReadOnly m_Conns As New Dictionary(Of String, SqliteDb)(StringComparer.OrdinalIgnoreCase)
        Private m_Chan As TdsChannel
        Private m_Engine As Engine

        Public Sub New(ByVal server As Server, ByVal spid As Integer)
            Me.Server = server
            Me.Spid = spid
        End Sub

        ' ------------------------------------------------------------------ connections

        Public Function Conn(ByVal name As String) As SqliteDb
            Dim d As SqliteDb = Nothing
            Dim gen = Server.Generation(name)
            If m_Conns.TryGetValue(name, d) Then
                If d.Generation = gen AndAlso File.Exists(d.Path) Then Return d
                ' A transaction on a connection that is replaced because its database was dropped
                ' or restored is forgotten without an error, whereas SQL Server would not let a
                ' database in use be dropped or restored.
                If d Is m_TranDb Then m_TranDb = Nothing : TranCount = 0
                d.Dispose()
                m_Conns.Remove(name)
            End If
            If Not Server.Exists(name) Then Throw New SqlError("Database '" & name & "' does not exist. Make sure that the name is entered correctly.", 911)
            d = New SqliteDb(Server.DbPath(name)) With {.Generation = gen}
            m_Conns(name) = d
            Return d
        End Function

        Public Sub EnsureAttached(ByVal d As SqliteDb, ByVal name As String)
            If d.Attached.Contains(name) Then Return
            If Not Server.Exists(name) Then Throw New SqlError("Database '" & name & "' does not exist. Make sure that the name is entered correctly.", 911)
            Try
                d.Execute("ATTACH DATABASE @p AS " & Parser.Q(name), New Dictionary(Of String, Object) From {{"@p", Server.DbPath(name)}})
            Catch ex As SqliteException
                Throw New SqlError("Database '" & name & "' cannot be used here: " & ex.Message)
            End Try
            d.Attached.Add(name)
        End Sub

        ''' <summary>Closes this session's connections to a database (before it is restored or dropped); other sessions reopen
        ''' theirs when they next use it.</summary>
        Public Sub CloseConnections(ByVal name As String)
            For Each k In m_Conns.Keys.ToList()
                Dim d = m_Conns(k)
                If k.Equals(name, StringComparison.OrdinalIgnoreCase) OrElse d.Attached.Contains(name) Then
                    If d Is m_TranDb Then m_TranDb = Nothing : TranCount = 0
                    d.Dispose()
                    m_Conns.Remove(k)
                End If
            Next
        End Sub

        Private Sub CloseAll()
            For Each d In m_Conns.Values
                d.Dispose()
            Next
            m_Conns.Clear()
            m_TranDb = Nothing
            TranCount = 0
        End Sub

        Public Sub UseDatabase(ByVal name As String, ByVal out As Sink)
            If Not Server.Exists(name) Then Throw New SqlError("Database '" & name & "' does not exist. Make sure that the name is entered correctly.", 911)
            Dim old = Database
            Database = Server.CanonicalName(name)
            Conn(Database)
            If out IsNot Nothing AndAlso out.W IsNot Nothing Then
                out.W.EnvChange(1, Database, old)
                out.W.Info(5701, "Changed database context to '" & Database & "'.")
            End If
        End Sub

        ' ------------------------------------------------------------------ transactions

        Private Function Descriptor(ByVal id As Long) As Byte()
            Return BitConverter.GetBytes(id)
        End Function

        Public Sub BeginTran(ByVal out As Sink)
            If TranCount > 0 AndAlso m_TranDb IsNot Nothing AndAlso m_TranDb.InTransaction Then
                TranCount += 1
                Return
            End If
            Dim d = Conn(Database)
            d.Execute("BEGIN")
            m_TranDb = d
            TranCount = 1
            Savepoints.Clear()
            m_TranId += 1
            If out IsNot Nothing AndAlso out.W IsNot Nothing Then out.W.EnvChangeBytes(8, Descriptor(m_TranId), New Byte() {})
        End Sub

        Private Sub SyncTran()
            If TranCount > 0 AndAlso (m_TranDb Is Nothing OrElse m_TranDb.Handle = IntPtr.Zero OrElse Not m_TranDb.InTransaction) Then
                TranCount = 0
                m_TranDb = Nothing
            End If
        End Sub

        Public Sub CommitTran(ByVal out As Sink)
            SyncTran()
            If TranCount = 0 Then Throw New SqlError("The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3902)
            TranCount -= 1
            If TranCount > 0 Then Return
            Try
                m_TranDb.Execute("COMMIT")
            Catch ex As SqliteException
                TranCount = 1
                Throw Engine.MapError(ex.Message)
            End Try
            m_TranDb = Nothing
            If out IsNot Nothing AndAlso out.W IsNot Nothing Then out.W.EnvChangeBytes(9, New Byte() {}, Descriptor(m_TranId))
        End Sub

        Public Sub RollbackTran(ByVal name As String, ByVal out As Sink)
            SyncTran()
            If name IsNot Nothing AndAlso Savepoints.Contains(name) AndAlso m_TranDb IsNot Nothing Then
                m_TranDb.Execute("ROLLBACK TO " & Parser.Q(name))
                Return
            End If
            If TranCount = 0 Then Throw New SqlError("The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3903)
            Try
                m_TranDb.Execute("ROLLBACK")
            Catch ex As SqliteException
            End Try
            TranCount = 0
            m_TranDb = Nothing
            Savepoints.Clear()
            If out IsNot Nothing AndAlso out.W IsNot Nothing Then out.W.EnvChangeBytes(10, New Byte() {}, Descriptor(m_TranId))
        End Sub

        ' ------------------------------------------------------------------ the conversation

        Public Sub Run(ByVal client As TcpClient)
            SyncLock Server.Sessions
                Server.Sessions.Add(Me)
            End SyncLock
            Try
                Using client
                    Dim stream = client.GetStream()
                    m_Chan = New TdsChannel(stream)
                    m_Engine = New Engine(Me)
                    If Not Handshake() Then Return
                    Loop_()
                End Using
            Catch ex As IOException
            Catch ex As ObjectDisposedException
            Catch ex As Exception
                Console.Error.WriteLine("session " & Spid & ": " & ex.ToString())
            Finally
                Try
                    SyncTran()
                    If TranCount > 0 Then m_TranDb.Execute("ROLLBACK")
                Catch ex As Exception
                End Try
                CloseAll()
                SyncLock Server.Sessions
                    Server.Sessions.Remove(Me)
                End SyncLock
            End Try
        End Sub

        Private Function Handshake() As Boolean
            Dim type As Byte, status As Byte
            Dim data = m_Chan.ReadMessage(type, status)
            If data Is Nothing Then Return False
            If type = &H12 Then
                ' PRELOGIN answer: version 11.0.3100, encryption not supported, no instance, no MARS.
                Dim opts As New MemoryStream
                Dim payload As New MemoryStream
                Dim entries = {New Object() {0, New Byte() {11, 0, &HC, &H1C, 0, 0}}, New Object() {1, New Byte() {2}}, New Object() {2, New Byte() {0}},
                               New Object() {3, New Byte() {}}, New Object() {4, New Byte() {0}}}
                Dim offset = entries.Length * 5 + 1
                For Each e In entries
                    Dim b = CType(e(1), Byte())
                    opts.WriteByte(CByte(e(0)))
                    opts.WriteByte(CByte(offset >> 8)) : opts.WriteByte(CByte(offset And &HFF))
                    opts.WriteByte(CByte(b.Length >> 8)) : opts.WriteByte(CByte(b.Length And &HFF))
                    payload.Write(b, 0, b.Length)
                    offset += b.Length
                Next
                opts.WriteByte(&HFF)
                payload.WriteTo(opts)
                m_Chan.WriteMessage(4, opts.ToArray())
                data = m_Chan.ReadMessage(type, status)
                If data Is Nothing Then Return False
            End If
            If type <> &H10 Then Return False
            Return Login(data)
        End Function

        Private Shared Function Field(ByVal data As Byte(), ByVal at As Integer) As String
            Dim off = BitConverter.ToUInt16(data, at)
            Dim len = BitConverter.ToUInt16(data, at + 2)
            If len = 0 OrElse off + len * 2 > data.Length Then Return ""
            Return Encoding.Unicode.GetString(data, off, len * 2)
        End Function

        Private Function Login(ByVal data As Byte()) As Boolean
            ' The client's TDS version is read but not checked, and the acknowledgement below
            ' names the same version whatever the client asked for, whereas SQL Server negotiates
            ' it.
            Dim tdsVersion = BitConverter.ToInt32(data, 4)
            Dim packetSize = BitConverter.ToInt32(data, 8)
            Dim flags2 = data(25)
            HostName = Field(data, 36)
            User = Field(data, 40)
            Dim pwOff = BitConverter.ToUInt16(data, 44), pwLen = BitConverter.ToUInt16(data, 46)
            Dim pw(pwLen * 2 - 1) As Byte
            For i = 0 To pwLen * 2 - 1
                Dim b = data(pwOff + i) Xor &HA5
                pw(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
            Next
            Dim password = Encoding.Unicode.GetString(pw)
            AppName = Field(data, 48)
            Dim dbName = Field(data, 68)
            Dim w As New TdsWriter With {.ServerName = Server.ServerName}
            Dim integrated = (flags2 And &H80) <> 0
            If packetSize >= 512 AndAlso packetSize <= 32767 Then m_Chan.PacketSize = packetSize
            ' Only the one configured login is accepted, and Windows authentication is always
            ' refused, whereas SQL Server offers both kinds of login and many accounts.
            If integrated OrElse Not String.Equals(User, Server.User, StringComparison.OrdinalIgnoreCase) OrElse password <> Server.Password Then
                If integrated Then
                    w.Error(18452, "Login failed. The login is from an untrusted domain and cannot be used with Windows authentication.", 14, 1)
                Else
                    w.Error(18456, "Login failed for user '" & User & "'.", 14, 1)
                End If
                w.Done(&HFD, 2, 0, 0)
                m_Chan.WriteMessage(4, w.ToArray())
                Return False
            End If
            If dbName = "" Then dbName = "master"
            If Not Server.Exists(dbName) Then
                w.Error(4060, "Cannot open database """ & dbName & """ requested by the login. The login failed.", 11, 1)
                w.Error(18456, "Login failed for user '" & User & "'.", 14, 1)
                w.Done(&HFD, 2, 0, 0)
                m_Chan.WriteMessage(4, w.ToArray())
                Return False
            End If
            Database = Server.CanonicalName(dbName)
            InitialDb = Database
            Try
                Conn(Database)
            Catch ex As Exception
                w.Error(4060, "Cannot open database """ & dbName & """ requested by the login. The login failed.", 11, 1)
                w.Done(&HFD, 2, 0, 0)
                m_Chan.WriteMessage(4, w.ToArray())
                Return False
            End Try
            ' The login's language field is not read, and us_english and a fixed collation are
            ' always reported, unlike SQL Server, which honours the requested language.
            w.EnvChange(1, Database, "master")
            w.Info(5701, "Changed database context to '" & Database & "'.")
            w.EnvChangeBytes(7, TdsWriter.Collation, New Byte() {})
            w.EnvChange(2, "us_english", "")
            w.Info(5703, "Changed language setting to us_english.")
            w.LoginAck(&H74000004)
            w.EnvChange(4, m_Chan.PacketSize.ToString(), m_Chan.PacketSize.ToString())
            w.Done(&HFD, 0, 0, 0)
            m_Chan.WriteMessage(4, w.ToArray())
            Return True
        End Function

        Private Sub Loop_()
            While True
                Dim type As Byte, status As Byte
                Dim data = m_Chan.ReadMessage(type, status)
                If data Is Nothing Then Return
                If (status And &H18) <> 0 Then ResetSession((status And &H10) <> 0)
                Dim w As New TdsWriter With {.ServerName = Server.ServerName}
                Select Case type
                    Case 1 : SqlBatch(data, w)
                    Case 3 : Rpc(data, w)
                    Case &HE : TransactionRequest(data, w)
                    ' An attention cannot cancel anything, because it is read only after the
                    ' previous request has finished. It only gets the acknowledging DONE, whereas
                    ' SQL Server stops the running request.
                    Case 6
                        w.Done(&HFD, &H20, 0, 0)
                    Case Else
                        ' Other message types, such as bulk load, get an error here, unlike SQL
                        ' Server.
                        w.Error(50000, "The stand-in does not take TDS requests of type " & type & ".")
                        w.Done(&HFD, 2, 0, 0)
                End Select
                m_Chan.WriteMessage(4, w.ToArray())
            End While
        End Sub

        ''' <summary>sp_reset_connection, asked for by a pooled connection's next request.</summary>
        Private Sub ResetSession(ByVal keepTran As Boolean)
            If Not keepTran Then
                SyncTran()
                If TranCount > 0 Then
                    Try
                        m_TranDb.Execute("ROLLBACK")
                    Catch ex As Exception
                    End Try
                    TranCount = 0
                    m_TranDb = Nothing
                End If
                ' The session's temporary tables go; the stand-in's own (system tables) stay.
                For Each d In m_Conns.Values
                    Try
                        ' Temporary tables live in each SQLite connection's own temp schema rather
                        ' than in tempdb, so they are dropped one connection at a time.
                        For Each r In d.Query("SELECT name FROM sqlite_temp_master WHERE type='table' AND name LIKE '#%'").Rows
                            d.Execute("DROP TABLE temp." & Parser.Q(CStr(r(0))))
                        Next
                    Catch ex As SqliteException
                    End Try
                Next
            End If
            Database = InitialDb
            NoCount = False
            FmtOnly = False
            Browse = False
            Identity = Nothing
        End Sub

        Private Sub WriteError(ByVal w As TdsWriter, ByVal ex As Exception)
            Dim se = TryCast(ex, SqlError)
            If se Is Nothing AndAlso TypeOf ex Is SqliteException Then se = Engine.MapError(ex.Message)
            If se IsNot Nothing Then
                w.Error(se.Number, se.Message, se.Severity, se.State)
            Else
                Console.Error.WriteLine("session " & Spid & ": " & ex.ToString())
                w.Error(50000, ex.Message)
            End If
        End Sub

        Private Sub SqlBatch(ByVal data As Byte(), ByVal w As TdsWriter)
            Dim r As New TdsReader(data)
            r.SkipAllHeaders()
            Dim text = Encoding.Unicode.GetString(data, r.Pos, data.Length - r.Pos)
            Dim failed = False
            m_Engine.Out = New Sink With {.W = w}
            Engine.Current = m_Engine
            Try
                m_Engine.RunBatch(text, Nothing, Nothing)
            Catch ex As Exception
                WriteError(w, ex)
                failed = True
                FmtOnly = False
            End Try
            w.Done(&HFD, If(failed, 2, 0), 0, 0)
        End Sub

        Private Sub TransactionRequest(ByVal data As Byte(), ByVal w As TdsWriter)
            Dim r As New TdsReader(data)
            r.SkipAllHeaders()
            Dim req = r.U16()
            Dim out As New Sink With {.W = w}
            Try
                Select Case req
                    Case 5                                   ' begin
                        r.U8()
                        BeginTran(out)
                    Case 7                                   ' commit
                        SyncTran()
                        If TranCount > 0 Then TranCount = 1
                        CommitTran(out)
                        If Not r.AtEnd Then
                            Dim name = r.BVarChar()
                            If Not r.AtEnd AndAlso (r.U8() And 1) <> 0 Then BeginTran(out)
                        End If
                    Case 8                                   ' rollback
                        Dim name = If(r.AtEnd, "", r.BVarChar())
                        Dim again = Not r.AtEnd AndAlso (r.U8() And 1) <> 0
                        RollbackTran(If(name = "", Nothing, name), out)
                        If again Then BeginTran(out)
                    Case 9                                   ' save
                        Dim name = r.BVarChar()
                        m_Engine.Out = out
                        If TranCount = 0 Then Throw New SqlError("The SAVE TRANSACTION request has no corresponding BEGIN TRANSACTION.", 628)
                        m_TranDb.Execute("SAVEPOINT " & Parser.Q(name))
                        Savepoints.Add(name)
                    Case Else
                        ' Other requests, such as getting the DTC address or propagating or
                        ' promoting a transaction, fail here, whereas SQL Server serves them
                        ' through its distributed transaction coordinator.
                        Throw New SqlError("Distributed transactions are not supported by the stand-in.", 8501)
                End Select
                w.Done(&HFD, 0, 0, 0)
            Catch ex As Exception
                WriteError(w, ex)
                w.Done(&HFD, 2, 0, 0)
            End Try
        End Sub

        Private Class RpcParam
            Public Name As String
            Public Value As Object
            Public IsOutput As Boolean
            Public TypeName As String
        End Class

        Private Sub Rpc(ByVal data As Byte(), ByVal w As TdsWriter)
            Dim r As New TdsReader(data)
            r.SkipAllHeaders()
            Dim first = True
            While Not r.AtEnd
                If Not first Then
                    Dim sep = r.U8()
                    If sep <> &H80 AndAlso sep <> &HFF AndAlso sep <> &HFE Then Exit While
                    If r.AtEnd Then Exit While
                End If
                first = False
                Dim procName As String
                Dim nameLen = r.U16()
                If nameLen = &HFFFF Then
                    Dim id = r.U16()
                    procName = If(id = 10, "sp_executesql", "#" & id)
                Else
                    procName = r.Unicode(nameLen)
                End If
                r.U16()                                 ' option flags
                Dim ps As New List(Of RpcParam)
                Dim err As Exception = Nothing
                Try
                    While Not r.AtEnd AndAlso r.Data(r.Pos) <> &H80 AndAlso r.Data(r.Pos) <> &HFF AndAlso r.Data(r.Pos) <> &HFE
                        Dim p As New RpcParam
                        p.Name = r.BVarChar()
                        Dim st = r.U8()
                        p.IsOutput = (st And 1) <> 0
                        p.Value = r.TypedValue(p.TypeName)
                        If (st And 2) <> 0 Then p.Value = Engine.DefaultMarker
                        ps.Add(p)
                    End While
                Catch ex As Exception
                    err = ex
                    r.Pos = r.Data.Length
                End Try
                Dim failed = False
                Dim out As New Sink With {.W = w, .InProc = True}
                m_Engine.Out = out
                Engine.Current = m_Engine
                Try
                    If err IsNot Nothing Then Throw err
                    RunRpc(procName, ps, w)
                Catch ex As Exception
                    WriteError(w, ex)
                    failed = True
                    FmtOnly = False
                End Try
                w.Done(&HFE, If(failed, 2, 0) Or If(r.AtEnd, 0, 1), 0, 0)
            End While
        End Sub

        Private Shared Function BareName(ByVal n As String) As String
            Dim parts = n.Split("."c)
            Dim last = parts(parts.Length - 1).Trim()
            If last.StartsWith("[") AndAlso last.EndsWith("]") Then last = last.Substring(1, last.Length - 2)
            Dim semi = last.IndexOf(";"c)
            If semi > 0 Then last = last.Substring(0, semi)
            Return last
        End Function

        Private Shared Function ForEngine(ByVal v As Object) As Object
            If v Is Nothing Then Return Nothing
            If TypeOf v Is DateTime Then Return Conv.DateText(CDate(v))
            If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
            If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
            Return v
        End Function

        Private Sub RunRpc(ByVal procName As String, ByVal ps As List(Of RpcParam), ByVal w As TdsWriter)
            Dim name = BareName(procName)
            ' Procedure ids other than the one for sp_executesql, such as those of sp_prepare or
            ' the cursor procedures, are refused here, though SQL Server takes them.
            If name.StartsWith("#") Then Throw New SqlError("The stand-in does not take the RPC procedure id " & name.Substring(1) & ".", 2812)
            If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                If ps.Count = 0 Then Throw New SqlError("Procedure expects parameter '@statement', which was not supplied.", 201)
                Dim stmt = Conv.ToText(ps(0).Value)
                Dim decl = If(ps.Count > 1, Conv.ToText(ps(1).Value), Nothing)
                Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim declared = SystemProcedures.ParseParamDecl(decl)
                For Each d In declared
                    vars(d.Name.ToLowerInvariant()) = Nothing
                    types(d.Name.ToLowerInvariant()) = d.Type
                Next
                For i = 2 To ps.Count - 1
                    Dim p = ps(i)
                    Dim pname = If(p.Name <> "", p.Name, If(i - 2 < declared.Count, declared(i - 2).Name, "@p" & (i - 2)))
                    Dim v = If(p.Value Is Engine.DefaultMarker, Nothing, ForEngine(p.Value))
                    vars(pname.ToLowerInvariant()) = v
                    If Not types.ContainsKey(pname.ToLowerInvariant()) Then types(pname.ToLowerInvariant()) = Nothing
                Next
                ' Declared types convert the values only where the value is text and the type is not (as SQL Server does).
                For Each d In declared
                    types(d.Name.ToLowerInvariant()) = Nothing
                Next
                m_Engine.RunBatch(stmt, vars, types)
                w.ReturnStatus(0)
                For i = 2 To ps.Count - 1
                    Dim p = ps(i)
                    If Not p.IsOutput Then Continue For
                    Dim pname = If(p.Name <> "", p.Name, declared(i - 2).Name)
                    WriteReturnValue(w, i, p, vars(pname.ToLowerInvariant()))
                Next
                Return
            End If
            Dim args As New List(Of KeyValuePair(Of String, Object))
            Dim outFlags As New List(Of Boolean)
            For Each p In ps
                args.Add(New KeyValuePair(Of String, Object)(If(p.Name = "", Nothing, p.Name), ForEngine(p.Value)))
                outFlags.Add(p.IsOutput)
            Next
            Dim outs As Dictionary(Of String, Object) = Nothing
            Dim ret = m_Engine.CallProcedure(name, args, outFlags, outs)
            w.ReturnStatus(CInt(Functions.Num(If(ret, 0L))))
            For i = 0 To ps.Count - 1
                If Not ps(i).IsOutput OrElse outs Is Nothing Then Continue For
                Dim v As Object = Nothing
                If ps(i).Name <> "" Then outs.TryGetValue(ps(i).Name.ToLowerInvariant(), v) Else outs.TryGetValue("#" & i, v)
                WriteReturnValue(w, i, ps(i), v)
            Next
        End Sub

        Private Sub WriteReturnValue(ByVal w As TdsWriter, ByVal ordinal As Integer, ByVal p As RpcParam, ByVal v As Object)
            Dim c = SqlType.Parse(p.TypeName).ToColumn()
            If c Is Nothing Then c = New TdsColumn
            Dim cv As Object
            Try
                cv = Conv.ToColumn(c, v)
            Catch ex As Exception
                cv = Nothing
            End Try
            w.ReturnValue(ordinal, p.Name, c, cv)
        End Sub
    End Class

End Namespace
