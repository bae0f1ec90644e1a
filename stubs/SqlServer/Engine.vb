' Stand-in for SQL Server (not a database server): runs the statements of a batch for one client session on its SQLite
' files: queries and changes, variables and control flow, transactions, procedures and functions that the database
' defines, and the answers it sends (result sets, row counts, messages, errors).
Imports System.IO

Namespace SqlServerStandIn

    ''' <summary>Where the answers of statements go: the TDS reply of the request, or a capture (INSERT ... EXEC).</summary>
    Friend Class Sink
        Public W As TdsWriter
        Public InProc As Boolean
        Public Captured As List(Of KeyValuePair(Of List(Of TdsColumn), List(Of Object())))
        Public Browse As Boolean
    End Class

    Friend Class Routine
        Public Name As String
        Public Type As String
        Public Params As New List(Of ParamDef)
        Public Returns As String
        Public Body As List(Of Stmt)
        Public Definition As String
        Public InlineExpr As String
        Public Parent As String
    End Class

    Friend Enum Flow
        Normal
        Break
        [Continue]
        [Return]
    End Enum

    Partial Friend Class Engine
        <ThreadStatic> Public Shared Current As Engine

        Public ReadOnly Session As Session
        Public ReadOnly Server As Server
        Public Out As Sink
        Private m_Vars As Dictionary(Of String, Object)
        Private m_VarTypes As Dictionary(Of String, String)
        Private m_ReturnValue As Object
        Private m_Depth As Integer

        Public Sub New(ByVal s As Session)
            Session = s
            Server = s.Server
            m_Vars = NewScope()
            m_VarTypes = New Dictionary(Of String, String)
        End Sub

        Private Function NewScope() As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        End Function

        ' ------------------------------------------------------------------ entry points

        ''' <summary>Runs a batch (text from a SQL batch request or sp_executesql) with the given variables.</summary>
        Public Sub RunBatch(ByVal text As String, ByVal vars As Dictionary(Of String, Object), ByVal types As Dictionary(Of String, String))
            Dim saveVars = m_Vars, saveTypes = m_VarTypes
            m_Vars = If(vars, NewScope())
            m_VarTypes = If(types, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
            Current = Me
            Try
                For Each batch In Lexer.SplitGo(text)
                    Dim stmts = Parse(batch)
                    For Each st In stmts
                        Dim f = Exec(st)
                        If f = Flow.Return Then Exit For
                    Next
                Next
            Finally
                m_Vars = saveVars
                m_VarTypes = saveTypes
            End Try
        End Sub

        Public Function Parse(ByVal text As String) As List(Of Stmt)
            Dim p As New Parser(text, Session.Database) With {.InlineLookup = AddressOf InlineLookup}
            Return p.ParseBatch()
        End Function

        Private Function InlineLookup(ByVal name As String) As KeyValuePair(Of List(Of String), String)?
            Dim r = GetRoutine(name)
            If r Is Nothing OrElse r.Type <> "FN" OrElse r.InlineExpr Is Nothing Then Return Nothing
            Return New KeyValuePair(Of List(Of String), String)(r.Params.Select(Function(p) p.Name).ToList(), r.InlineExpr)
        End Function

        ' ------------------------------------------------------------------ helpers

        Public Function Db() As SqliteDb
            Return Session.Conn(Session.Database)
        End Function

        Private Sub UpdateSysVars()
            m_Vars("@sys_identity") = Session.Identity
            m_Vars("@sys_rowcount") = Session.RowCount
            ' @@ERROR is always 0 here, while SQL Server gives the error number of the statement
            ' just run.
            m_Vars("@sys_error") = 0L
            m_Vars("@sys_trancount") = CLng(Session.TranCount)
            m_Vars("@sys_spid") = CLng(Session.Spid)
            ' @@FETCH_STATUS is fixed at -1 here, while SQL Server reports the outcome of the
            ' session's last cursor FETCH, which is 0 on success.
            m_Vars("@sys_fetch_status") = -1L
            m_Vars("@sys_servername") = Server.ServerName
            m_Vars("@sys_servicename") = "MSSQLSERVER"
            m_Vars("@sys_version") = "Microsoft SQL Server 2012 - 11.0.3100 (stand-in on SQLite)"
            m_Vars("@sys_language") = "us_english"
            m_Vars("@sys_nestlevel") = CLng(m_Depth)
            ' @@PROCID is always 0 here, while SQL Server returns the object ID of the running
            ' module.
            m_Vars("@sys_procid") = 0L
            m_Vars("@sys_langid") = 0L
            ' @@DBTS is fixed at 0 here, while SQL Server returns the database's current
            ' rowversion value.
            m_Vars("@sys_dbts") = 0L
            m_Vars("@sys_max_connections") = 32767L
            m_Vars("@sys_microsoftversion") = 184552476L
            ' @@OPTIONS stays 0 even after SET NOCOUNT ON, while SQL Server sets the matching
            ' option bit.
            m_Vars("@sys_options") = 0L
            m_Vars("@sys_textsize") = 2147483647L
            ' @@DATEFIRST stays 7 here, because SetOption ignores SET DATEFIRST; SQL Server
            ' changes it.
            m_Vars("@sys_datefirst") = 7L
            m_Vars("@sys_lock_timeout") = -1L
        End Sub

        Private Function Prepare(ByVal st As Stmt) As SqliteDb
            Dim d = Db()
            For Each a In st.Attach
                Session.EnsureAttached(d, a)
            Next
            If st.SysTables.Count > 0 Then RefreshSystemTables(d, st.SysTables)
            UpdateSysVars()
            Return d
        End Function

        Public Function Query(ByVal sql As String, Optional ByVal maxRows As Integer = Integer.MaxValue) As SqliteResult
            UpdateSysVars()
            Try
                Return Db().Query(sql, m_Vars, maxRows)
            Catch ex As SqliteException
                Throw MapError(ex.Message)
            End Try
        End Function

        Public Function Scalar(ByVal exprSql As String) As Object
            Dim r = Query("SELECT " & exprSql, 1)
            If r.Rows.Count = 0 Then Return Nothing
            Return r.Rows(0)(0)
        End Function

        Private Function IsTrue(ByVal cond As String) As Boolean
            Dim v = Scalar("CASE WHEN " & cond & " THEN 1 ELSE 0 END")
            Return v IsNot Nothing AndAlso CLng(v) = 1
        End Function

        ''' <summary>Turns a SQLite message into the SQL Server error that the code expects.</summary>
        Public Shared Function MapError(ByVal msg As String) As SqlError
            If msg Is Nothing Then msg = "error"
            If msg.StartsWith("no such table: ") Then
                Dim n = msg.Substring(15)
                If n.StartsWith("main.") Then n = n.Substring(5)
                Return New SqlError("Invalid object name '" & n & "'.", 208, 16)
            End If
            If msg.StartsWith("no such column: ") Then Return New SqlError("Invalid column name '" & msg.Substring(16).Split("."c).Last() & "'.", 207, 16)
            If msg.StartsWith("UNIQUE constraint failed: ") Then
                Dim t = msg.Substring(26).Split("."c)(0)
                ' Every SQLite UNIQUE failure is reported as error 2627 on a constraint named PK_
                ' plus the table name. SQL Server names the real constraint, and it raises 2601
                ' for a duplicate in a unique index.
                Return New SqlError("Violation of PRIMARY KEY constraint 'PK_" & t & "'. Cannot insert duplicate key in object 'dbo." & t & "'.", 2627, 14)
            End If
            If msg.StartsWith("NOT NULL constraint failed: ") Then
                Dim p = msg.Substring(28).Split("."c)
                Return New SqlError("Cannot insert the value NULL into column '" & p.Last() & "', table '" & p(0) & "'; column does not allow nulls. INSERT fails.", 515, 16)
            End If
            If msg.StartsWith("table ") AndAlso msg.EndsWith(" already exists") Then
                Return New SqlError("There is already an object named '" & msg.Substring(6, msg.Length - 21).Trim(""""c, "`"c) & "' in the database.", 2714, 16)
            End If
            If msg.Contains("syntax error") Then Return New SqlError("Incorrect syntax: " & msg, 102, 15)
            If msg.StartsWith("ambiguous column name: ") Then Return New SqlError("Ambiguous column name '" & msg.Substring(23) & "'.", 209, 16)
            Return New SqlError(msg, 50000, 16)
        End Function

        Private Sub Done(ByVal curCmd As Integer, ByVal count As Long, ByVal withCount As Boolean)
            If Out Is Nothing OrElse Out.W Is Nothing Then Return
            Dim status = 1
            If withCount AndAlso Not Session.NoCount Then status = status Or &H10
            Out.W.Done(If(Out.InProc, &HFF, &HFD), status, curCmd, count)
        End Sub

        ''' <summary>Sends (or captures) a result set.</summary>
        Public Sub EmitResult(ByVal cols As List(Of TdsColumn), ByVal rows As List(Of Object()))
            Session.RowCount = rows.Count
            If Out Is Nothing Then Return
            If Out.Captured IsNot Nothing Then
                Out.Captured.Add(New KeyValuePair(Of List(Of TdsColumn), List(Of Object()))(cols, rows))
                Return
            End If
            Out.W.ColMetadata(cols)
            If Session.Browse Then Out.W.BrowseInfo(cols)
            If Not Session.FmtOnly Then
                For Each r In rows
                    Out.W.Row(cols, r)
                Next
            End If
            Done(&HC1, rows.Count, True)
        End Sub

        ''' <summary>Sends a result built here (system procedures) with the given column types.</summary>
        Public Sub EmitTable(ByVal names As String(), ByVal types As String(), ByVal rows As List(Of Object()))
            Dim cols As New List(Of TdsColumn)
            For i = 0 To names.Length - 1
                Dim c = SqlType.Parse(types(i)).ToColumn()
                c.Name = names(i)
                cols.Add(c)
            Next
            For Each r In rows
                For i = 0 To cols.Count - 1
                    r(i) = Conv.ToColumn(cols(i), r(i))
                Next
            Next
            EmitResult(cols, rows)
        End Sub

        ' ------------------------------------------------------------------ statements

        Public Function Exec(ByVal st As Stmt) As Flow
            Select Case st.Kind
                Case "select" : ExecSelect(st)
                Case "insert", "update", "delete", "truncate"
                    Dim d = Prepare(st)
                    If Session.FmtOnly Then Return Flow.Normal
                    Try
                        d.Execute(st.Sql, m_Vars)
                    Catch ex As SqliteException
                        Throw MapError(ex.Message)
                    End Try
                    Session.RowCount = d.Changes
                    If st.Kind = "insert" Then NoteIdentity(d, st.Table)
                    If st.Kind = "truncate" Then
                        Try
                            d.Execute("DELETE FROM sqlite_sequence WHERE name=@n", New Dictionary(Of String, Object) From {{"@n", st.Table.Name}})
                        Catch ex As SqliteException
                        End Try
                    End If
                    Done(If(st.Kind = "insert", &HC3, If(st.Kind = "update", &HC5, &HC4)), Session.RowCount, st.Kind <> "truncate")
                Case "insertexec" : ExecInsertExec(st)
                Case "exec" : ExecProcStmt(st)
                Case "execvar"
                    Dim n = Conv.ToText(Scalar(st.Sql))
                    Dim c As New Stmt With {.Kind = "exec", .Name = n, .Args = st.Args, .ArgOut = st.ArgOut, .Vars = st.Vars}
                    ' A name from EXEC @var that contains a space is run as a batch of statements.
                    ' SQL Server treats EXEC @var only as the name of a procedure; text runs only
                    ' through EXEC (@var).
                    If n IsNot Nothing AndAlso n.Trim().Contains(" ") Then
                        RunDynamic(n)
                    Else
                        ExecProcStmt(c)
                    End If
                Case "execsql" : RunDynamic(Conv.ToText(Scalar(st.Sql)))
                Case "declare"
                    For i = 0 To st.Vars.Count - 1
                        Dim key = st.Vars(i).ToLowerInvariant()
                        m_VarTypes(key) = st.Types(i)
                        m_Vars(key) = Nothing
                        If st.Values(i) IsNot Nothing Then AssignVar(key, Scalar(st.Values(i)))
                    Next
                Case "set"
                    Dim key = st.Name.ToLowerInvariant()
                    If Not m_Vars.ContainsKey(key) Then Throw New SqlError("Must declare the scalar variable """ & st.Name & """.", 137, 15)
                    AssignVar(key, Scalar(st.Sql))
                Case "setopt" : SetOption(st.Options)
                Case "if"
                    Prepare(st)
                    If IsTrue(st.Cond) Then
                        Return Exec(st.Body)
                    ElseIf st.ElseBody IsNot Nothing Then
                        Return Exec(st.ElseBody)
                    End If
                Case "while"
                    Dim guard = 0
                    While True
                        Prepare(st)
                        If Not IsTrue(st.Cond) Then Exit While
                        guard += 1
                        ' SQL Server puts no limit on WHILE iterations. Here the loop fails after
                        ' ten million passes.
                        If guard > 10000000 Then Throw New SqlError("WHILE loop ran too long in the stand-in.")
                        Dim f = Exec(st.Body)
                        If f = Flow.Break Then Exit While
                        If f = Flow.Return Then Return f
                    End While
                Case "block"
                    For Each s In st.Items
                        Dim f = Exec(s)
                        If f <> Flow.Normal Then Return f
                    Next
                Case "break" : Return Flow.Break
                Case "continue" : Return Flow.Continue
                Case "return"
                    m_ReturnValue = If(st.Sql Is Nothing, Nothing, Scalar(st.Sql))
                    Return Flow.Return
                Case "print"
                    Dim v = Conv.ToText(Scalar(st.Sql))
                    If Out IsNot Nothing AndAlso Out.W IsNot Nothing Then Out.W.Info(0, If(v, ""))
                Case "raiserror" : RaiseError(st)
                Case "use" : Session.UseDatabase(st.Name, Out)
                Case "begintran" : Session.BeginTran(Out)
                Case "commit" : Session.CommitTran(Out)
                Case "rollback" : Session.RollbackTran(st.Name, Out)
                Case "save"
                    If Session.TranCount = 0 Then Throw New SqlError("The SAVE TRANSACTION request has no corresponding BEGIN TRANSACTION.", 628)
                    Db().Execute("SAVEPOINT " & Parser.Q(st.Name))
                    Session.Savepoints.Add(st.Name)
                Case "noop"
                Case "ddl"
                    Dim d = Prepare(st)
                    Try
                        d.Execute(st.Sql, m_Vars)
                    Catch ex As SqliteException
                        Throw MapError(ex.Message)
                    End Try
                Case "createtable" : CreateTable(st)
                Case "altertable" : AlterTable(st)
                Case "drop" : DropObjects(st)
                Case "createview", "alterview" : CreateView(st)
                Case "createfunction", "alterfunction", "createprocedure", "alterprocedure" : CreateRoutine(st)
                Case "createtrigger", "altertrigger" : CreateTrigger(st)
                Case "createdb" : Server.CreateDatabase(st.Name)
                Case "backup" : Server.Backup(Session, st.Name, Conv.ToText(Scalar(st.Sql)))
                Case "restore" : ExecRestore(st)
                Case Else
                    Throw New SqlError("The stand-in does not run '" & st.Kind & "' statements.")
            End Select
            Return Flow.Normal
        End Function

        Private Sub RunDynamic(ByVal text As String)
            If text Is Nothing Then Return
            Dim saveVars = m_Vars, saveTypes = m_VarTypes
            m_Vars = NewScope()
            m_VarTypes = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Try
                For Each s In Parse(text)
                    If Exec(s) = Flow.Return Then Exit For
                Next
            Finally
                m_Vars = saveVars
                m_VarTypes = saveTypes
            End Try
        End Sub

        Private Sub AssignVar(ByVal key As String, ByVal v As Object)
            Dim t As String = Nothing
            If m_VarTypes.TryGetValue(key, t) AndAlso t IsNot Nothing AndAlso v IsNot Nothing Then
                Try
                    v = Functions.ConvertTo(t, v, -1)
                Catch ex As Exception
                    Throw New SqlError(ex.Message, 245)
                End Try
            End If
            m_Vars(key) = v
        End Sub

        Private Sub SetOption(ByVal words As List(Of String))
            If words.Count = 0 Then Return
            Dim onOff = words.Last() = "ON"
            ' Only NOCOUNT, FMTONLY and NO_BROWSETABLE have any effect. Every other SET option is
            ' silently ignored, while SQL Server applies it.
            Select Case words(0)
                Case "NOCOUNT" : Session.NoCount = onOff
                Case "FMTONLY" : Session.FmtOnly = onOff
                Case "NO_BROWSETABLE" : Session.Browse = onOff
            End Select
        End Sub

        Private Sub RaiseError(ByVal st As Stmt)
            Dim first = Scalar(st.Values(0))
            Dim sev = If(st.Values.Count > 1, CInt(Functions.Num(Scalar(st.Values(1)))), 16)
            Dim state = If(st.Values.Count > 2, CInt(Functions.Num(Scalar(st.Values(2)))), 1)
            Dim msg As String
            Dim number = 50000
            If TypeOf first Is Long Then
                ' A numeric first argument gives the text "Error N" here. SQL Server looks the
                ' number up in sys.messages and uses the text stored there.
                number = CInt(first)
                msg = "Error " & number
            Else
                msg = Conv.ToText(first)
                Dim argIdx = 3
                Dim sb As New Text.StringBuilder
                Dim i = 0
                While i < msg.Length
                    If msg(i) = "%"c AndAlso i + 1 < msg.Length Then
                        Dim j = i + 1
                        While j < msg.Length AndAlso "-+ #0123456789.lhI6".IndexOf(msg(j)) >= 0
                            j += 1
                        End While
                        If j < msg.Length AndAlso "sdiuxXo".IndexOf(msg(j)) >= 0 Then
                            sb.Append(If(argIdx < st.Values.Count, Conv.ToText(Scalar(st.Values(argIdx))), "(null)"))
                            argIdx += 1
                            i = j + 1
                            Continue While
                        End If
                        If msg(i + 1) = "%"c Then sb.Append("%"c) : i += 2 : Continue While
                    End If
                    sb.Append(msg(i))
                    i += 1
                End While
                msg = sb.ToString()
            End If
            If sev <= 10 Then
                If Out IsNot Nothing AndAlso Out.W IsNot Nothing Then Out.W.Info(number, msg)
                Return
            End If
            ' Severities above 18 are lowered to 18 here. SQL Server keeps severities 19 to 25
            ' when they are raised WITH LOG.
            Throw New SqlError(msg, number, Math.Min(sev, 18), state)
        End Sub

        Private Sub NoteIdentity(ByVal d As SqliteDb, ByVal tn As TableName)
            ' An INSERT into a table named with another database, or into a table without an
            ' identity column, leaves Session.Identity unchanged. In SQL Server, @@IDENTITY
            ' follows any identity insert in the session.
            If tn Is Nothing OrElse tn.Db IsNot Nothing Then Return
            Dim def = TableDefOf(tn.Name)
            If def Is Nothing Then Return
            Dim idc = def.Columns.FirstOrDefault(Function(c) c.Identity)
            If idc Is Nothing Then Return
            If Session.RowCount = 0 Then Return
            Dim v = d.Scalar("SELECT " & Parser.Q(idc.Name) & " FROM " & Parser.Q(tn.Name) & " WHERE rowid=last_insert_rowid()")
            If v IsNot Nothing Then Session.Identity = v
        End Sub

        ' ------------------------------------------------------------------ SELECT

        Private Sub ExecSelect(ByVal st As Stmt)
            Dim d = Prepare(st)
            Dim sel = st.Sel
            Dim res As SqliteResult
            Try
                res = d.Query(sel.Sql, m_Vars)
            Catch ex As SqliteException
                Throw MapError(ex.Message)
            End Try
            If sel.Assigns.Count > 0 Then
                If res.Rows.Count > 0 Then
                    Dim last = res.Rows(res.Rows.Count - 1)
                    For i = 0 To sel.Assigns.Count - 1
                        Dim key = sel.Assigns(i).ToLowerInvariant()
                        If Not m_Vars.ContainsKey(key) Then Throw New SqlError("Must declare the scalar variable """ & sel.Assigns(i) & """.", 137, 15)
                        AssignVar(key, last(i))
                    Next
                End If
                Session.RowCount = res.Rows.Count
                Return
            End If
            Dim hints = ResolveHints(sel, res)
            Dim cols = Conv.BuildColumns(res, hints, If(sel.HasStar, Nothing, sel.Names))
            If sel.Into IsNot Nothing Then
                SelectInto(sel.Into, cols, res.Rows)
                Return
            End If
            MarkKeys(cols)
            EmitResult(cols, res.Rows)
        End Sub

        ''' <summary>Type hints for result columns without a declared type that are built on a table column (isnull(a.x, 0),
        ''' sum(x), ...): the declared type of that column.</summary>
        Private Function ResolveHints(ByVal sel As SelectInfo, ByVal res As SqliteResult) As List(Of String)
            If sel.HasStar Then Return Nothing
            Dim hints As New List(Of String)(sel.Hints)
            For i = 0 To Math.Min(hints.Count, res.DeclTypes.Count) - 1
                If hints(i) IsNot Nothing OrElse res.DeclTypes(i) IsNot Nothing OrElse sel.RefCols(i) Is Nothing Then Continue For
                Dim col = sel.RefCols(i)
                Dim qual = sel.RefQuals(i)
                Dim tables As New List(Of String)
                If qual IsNot Nothing AndAlso qual.StartsWith("=") Then
                    tables.Add(qual.Substring(1))
                ElseIf qual IsNot Nothing Then
                    If sel.Aliases.ContainsKey(qual) AndAlso sel.Aliases(qual) IsNot Nothing Then tables.Add(sel.Aliases(qual))
                Else
                    tables.AddRange(sel.Aliases.Values.Where(Function(v) v IsNot Nothing).Distinct(StringComparer.OrdinalIgnoreCase))
                End If
                For Each t In tables
                    Dim def = TableDefOf(t)
                    If def Is Nothing Then Continue For
                    Dim c = def.Columns.FirstOrDefault(Function(x) x.Name.Equals(col, StringComparison.OrdinalIgnoreCase))
                    If c IsNot Nothing AndAlso c.Type <> "" Then
                        hints(i) = c.Type.Replace("identity", "")
                        Exit For
                    End If
                Next
            Next
            Return hints
        End Function

        ''' <summary>In browse mode (SqlCommandBuilder) the key columns of the base table are marked.</summary>
        Private Sub MarkKeys(ByVal cols As List(Of TdsColumn))
            If Not Session.Browse Then Return
            For Each c In cols
                If c.BaseTable Is Nothing OrElse c.BaseColumn Is Nothing Then Continue For
                Dim def = TableDefOf(c.BaseTable)
                If def Is Nothing Then Continue For
                If def.PkColumns.Any(Function(k) k.Equals(c.BaseColumn, StringComparison.OrdinalIgnoreCase)) Then c.IsKey = True
            Next
        End Sub

        Private Sub SelectInto(ByVal target As TableName, ByVal cols As List(Of TdsColumn), ByVal rows As List(Of Object()))
            Dim d = Db()
            Dim prefix = ""
            If target.Db IsNot Nothing AndAlso Not target.Db.Equals(Session.Database, StringComparison.OrdinalIgnoreCase) Then
                Session.EnsureAttached(d, target.Db)
                prefix = Parser.Q(target.Db) & "."
            End If
            Dim isTemp = target.Name.StartsWith("#")
            Dim defs As New List(Of String)
            For Each c In cols
                Dim ty As String
                Select Case c.Kind
                    Case ColKind.Int : ty = c.TypeName
                    Case ColKind.Bit : ty = "bit"
                    Case ColKind.Decimal : ty = If(c.TypeName = "money", "money", "decimal(" & c.Precision & "," & c.Scale & ")")
                    Case ColKind.Float : ty = If(c.Size = 4, "real", "float")
                    Case ColKind.DateTime : ty = "datetime COLLATE TSQLDATE"
                    Case ColKind.Guid : ty = "uniqueidentifier"
                    Case ColKind.VarBinary : ty = If(c.MaxChars < 0, "image", "varbinary(" & c.MaxChars & ")")
                    Case Else : ty = If(c.MaxChars < 0, "ntext", "nvarchar(" & c.MaxChars & ")") & " COLLATE TSQLTEXT"
                End Select
                defs.Add(Parser.Q(c.Name) & " " & ty)
            Next
            Dim tname = If(isTemp, "temp.", prefix) & Parser.Q(target.Name)
            Try
                d.Execute("CREATE TABLE " & tname & " (" & String.Join(", ", defs) & ")")
                Dim ps = String.Join(",", cols.Select(Function(c, i) "@c" & i))
                For Each r In rows
                    Dim vars As New Dictionary(Of String, Object)
                    For i = 0 To cols.Count - 1
                        vars("@c" & i) = r(i)
                    Next
                    d.Execute("INSERT INTO " & tname & " VALUES (" & ps & ")", vars)
                Next
            Catch ex As SqliteException
                Throw MapError(ex.Message)
            End Try
            Session.RowCount = rows.Count
            Done(&HC1, rows.Count, True)
        End Sub

        Private Sub ExecInsertExec(ByVal st As Stmt)
            Dim saveOut = Out
            Dim cap As New Sink With {.Captured = New List(Of KeyValuePair(Of List(Of TdsColumn), List(Of Object())))}
            Out = cap
            Try
                Exec(st.Body)
            Finally
                Out = saveOut
            End Try
            Dim total = 0
            Dim d = Db()
            For Each rs In cap.Captured
                Dim ps = String.Join(",", rs.Key.Select(Function(c, i) "@c" & i))
                For Each r In rs.Value
                    Dim vars As New Dictionary(Of String, Object)
                    For i = 0 To rs.Key.Count - 1
                        Dim v = r(i)
                        If TypeOf v Is Boolean Then v = If(CBool(v), 1L, 0L)
                        If TypeOf v Is Guid Then v = v.ToString().ToUpperInvariant()
                        vars("@c" & i) = v
                    Next
                    Try
                        d.Execute(st.Sql & " VALUES (" & ps & ")", vars)
                    Catch ex As SqliteException
                        Throw MapError(ex.Message)
                    End Try
                    total += 1
                Next
            Next
            Session.RowCount = total
            Done(&HC3, total, True)
        End Sub

        ' ------------------------------------------------------------------ procedures and functions

        Private Sub ExecProcStmt(ByVal st As Stmt)
            Dim args As New List(Of KeyValuePair(Of String, Object))
            For Each a In st.Args
                args.Add(New KeyValuePair(Of String, Object)(a.Key, If(a.Value Is Nothing, DefaultMarker, Scalar(a.Value))))
            Next
            Dim outs As Dictionary(Of String, Object) = Nothing
            Dim ret = CallProcedure(st.Name, args, st.ArgOut, outs, st.Text)
            If st.Name2 IsNot Nothing Then AssignVar(st.Name2.ToLowerInvariant(), ret)
            If outs IsNot Nothing Then
                For i = 0 To st.Args.Count - 1
                    If st.ArgOut(i) AndAlso st.Vars(i) IsNot Nothing Then
                        Dim key = If(st.Args(i).Key, "#" & i)
                        If outs.ContainsKey(key.ToLowerInvariant()) Then AssignVar(st.Vars(i).ToLowerInvariant(), outs(key.ToLowerInvariant()))
                    End If
                Next
            End If
        End Sub

        Public Shared ReadOnly DefaultMarker As New Object

        ''' <summary>Calls a system or user procedure. args: (name or Nothing, value); outs receives the OUTPUT values by
        ''' parameter name (and "#i" by position). Returns the return status.</summary>
        Public Function CallProcedure(ByVal name As String, ByVal args As List(Of KeyValuePair(Of String, Object)), ByVal isOut As List(Of Boolean), ByRef outs As Dictionary(Of String, Object), Optional ByVal dbName As String = Nothing) As Object
            Dim saveDb As String = Nothing
            If dbName IsNot Nothing AndAlso Not dbName.Equals(Session.Database, StringComparison.OrdinalIgnoreCase) AndAlso Server.Exists(dbName) Then
                saveDb = Session.Database
                Session.Database = Server.CanonicalName(dbName)
            End If
            Try
                If SystemProcedures.IsSystem(name) Then Return SystemProcedures.Run(Me, name, args)
                Dim r = GetRoutine(name)
                If r Is Nothing OrElse r.Type <> "P" Then Throw New SqlError("Could not find stored procedure '" & name & "'.", 2812, 16)
                Dim scope = NewScope()
                Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim given As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i = 0 To args.Count - 1
                    Dim a = args(i)
                    If a.Key IsNot Nothing Then
                        If Not r.Params.Any(Function(p) p.Name.Equals(a.Key, StringComparison.OrdinalIgnoreCase)) Then
                            ' A named argument that matches no parameter raises 8144 here. SQL
                            ' Server raises 8145 ("is not a parameter for procedure").
                            Throw New SqlError("Procedure or function " & r.Name & " has too many arguments specified.", 8144)
                        End If
                        given(a.Key) = a.Value
                    ElseIf i < r.Params.Count Then
                        given(r.Params(i).Name) = a.Value
                    Else
                        Throw New SqlError("Procedure or function " & r.Name & " has too many arguments specified.", 8144)
                    End If
                Next
                UpdateSysVars()
                For Each p In r.Params
                    Dim key = p.Name.ToLowerInvariant()
                    types(key) = p.Type
                    Dim v As Object = Nothing
                    If given.ContainsKey(p.Name) AndAlso given(p.Name) IsNot DefaultMarker Then
                        v = given(p.Name)
                    ElseIf p.HasDefault Then
                        v = Db().Scalar("SELECT " & p.DefaultSql, m_Vars)
                    ElseIf Not p.IsOutput Then
                        ' An OUTPUT parameter with no default may be left out here and starts as
                        ' NULL. SQL Server raises error 201 for it as well.
                        Throw New SqlError("Procedure or function '" & r.Name & "' expects parameter '" & p.Name & "', which was not supplied.", 201)
                    End If
                    If TypeOf v Is DateTime Then v = Conv.DateText(CDate(v))
                    If TypeOf v Is Boolean Then v = If(CBool(v), 1L, 0L)
                    If TypeOf v Is Guid Then v = v.ToString().ToUpperInvariant()
                    If v IsNot Nothing Then
                        Try
                            v = Functions.ConvertTo(p.Type, v, -1)
                        Catch ex As Exception
                            Throw New SqlError("Error converting parameter " & p.Name & ": " & ex.Message, 8114)
                        End Try
                    End If
                    scope(key) = v
                Next
                Dim ret = RunBody(r, scope, types)
                outs = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i = 0 To r.Params.Count - 1
                    Dim p = r.Params(i)
                    If p.IsOutput Then
                        outs(p.Name.ToLowerInvariant()) = scope(p.Name.ToLowerInvariant())
                        outs("#" & i) = scope(p.Name.ToLowerInvariant())
                    End If
                Next
                Return If(ret, CObj(0L))
            Finally
                If saveDb IsNot Nothing Then Session.Database = saveDb
            End Try
        End Function

        Private Function RunBody(ByVal r As Routine, ByVal scope As Dictionary(Of String, Object), ByVal types As Dictionary(Of String, String)) As Object
            Dim saveVars = m_Vars, saveTypes = m_VarTypes, saveRet = m_ReturnValue
            Dim saveNoCount = Session.NoCount
            m_Vars = scope
            m_VarTypes = types
            m_ReturnValue = Nothing
            m_Depth += 1
            If m_Depth > 32 Then m_Depth -= 1 : Throw New SqlError("Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).", 217)
            Dim saveInProc = If(Out IsNot Nothing, Out.InProc, False)
            If Out IsNot Nothing Then Out.InProc = True
            Try
                For Each s In r.Body
                    If Exec(s) = Flow.Return Then Exit For
                Next
                Return m_ReturnValue
            Finally
                If Out IsNot Nothing Then Out.InProc = saveInProc
                m_Depth -= 1
                m_Vars = saveVars
                m_VarTypes = saveTypes
                m_ReturnValue = saveRet
                Session.NoCount = saveNoCount
            End Try
        End Function

        ''' <summary>A user function called from SQL (tsql_udf).</summary>
        Public Function CallFunction(ByVal name As String, ByVal args As Object()) As Object
            Dim r = GetRoutine(name)
            If r Is Nothing OrElse r.Type <> "FN" Then Throw New SqlError("'" & name & "' is not a recognized built-in function name.", 195, 15)
            Dim scope = NewScope()
            Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For i = 0 To r.Params.Count - 1
                Dim p = r.Params(i)
                ' Missing arguments become NULL and extra arguments are ignored. SQL Server
                ' rejects a function call with the wrong number of arguments.
                Dim v = If(i < args.Length, args(i), Nothing)
                types(p.Name.ToLowerInvariant()) = p.Type
                If v IsNot Nothing Then v = Functions.ConvertTo(p.Type, v, -1)
                scope(p.Name.ToLowerInvariant()) = v
            Next
            Dim saveOut = Out
            Out = Nothing
            Try
                Dim v = RunBody(r, scope, types)
                If v IsNot Nothing AndAlso r.Returns IsNot Nothing Then v = Functions.ConvertTo(r.Returns, v, -1)
                Return v
            Finally
                Out = saveOut
            End Try
        End Function
    End Class

End Namespace
