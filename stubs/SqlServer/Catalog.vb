' Stand-in for SQL Server (not a database server): what a database defines, kept in its SQLite file: tables (with their
' SQL Server column types kept as declared types), views, and the procedures, functions and triggers in the table
' "__routines" (their T-SQL text, shown by sp_helptext); the system tables sysobjects, syscolumns, sysdatabases,
' systypes ... that the code reads, built as temporary tables when a statement names them; object_id().
Imports System.Text

Namespace SqlServerStandIn

    Partial Friend Class Engine
        Private Shared ReadOnly m_RoutineCache As New Dictionary(Of String, KeyValuePair(Of Integer, Routine))
        Private ReadOnly m_DefCache As New Dictionary(Of String, KeyValuePair(Of String, TableDef))

        Private Shared Function Q(ByVal s As String) As String
            Return Parser.Q(s)
        End Function

        Private Shared Function Bare(ByVal name As String) As String
            Dim n = name.Trim()
            Dim parts = n.Split("."c)
            n = parts(parts.Length - 1).Trim()
            If n.StartsWith("[") AndAlso n.EndsWith("]") Then n = n.Substring(1, n.Length - 2)
            If n.StartsWith("""") AndAlso n.EndsWith("""") Then n = n.Substring(1, n.Length - 2)
            Return n
        End Function

        ''' <summary>
        ''' Object ids here are computed from the lowercased name, while SQL Server assigns them
        ''' when an object is created. The same name therefore gets the same id in every database
        ''' and after a drop and re-create. Ids fall between 100 and 2147483647, and two different
        ''' names can share an id; ObjectName then returns the first match.
        ''' </summary>
        Public Shared Function ObjectHash(ByVal name As String) As Long
            Dim h As UInteger = 2166136261UI
            For Each ch In name.ToLowerInvariant()
                h = CUInt((CULng(h Xor CUInt(AscW(ch))) * 16777619UL) And &HFFFFFFFFUL)
            Next
            Dim r = CLng(h And &H7FFFFFFFUI)
            If r < 100 Then r += 100
            Return r
        End Function

        Private Sub EnsureRoutineTable(ByVal d As SqliteDb)
            d.Execute("CREATE TABLE IF NOT EXISTS ""__routines"" (name TEXT PRIMARY KEY COLLATE NOCASE, type TEXT, parent TEXT, definition TEXT, enabled INTEGER, crdate TEXT)")
        End Sub

        Private Function SchemaVersion(ByVal d As SqliteDb) As String
            Return Conv.ToText(d.Scalar("PRAGMA schema_version")) & "|" & d.Generation
        End Function

        ' ------------------------------------------------------------------ table definitions

        ''' <summary>The definition of a table as the stand-in created it (from its SQLite schema); Nothing if none.</summary>
        Public Function TableDefOf(ByVal name As String) As TableDef
            Dim d = Db()
            Dim key = d.Path & "|" & name.ToLowerInvariant()
            Dim ver = SchemaVersion(d)
            Dim hit As KeyValuePair(Of String, TableDef) = Nothing
            If m_DefCache.TryGetValue(key, hit) AndAlso hit.Key = ver Then Return hit.Value
            Dim sql = Conv.ToText(d.Scalar("SELECT sql FROM sqlite_master WHERE type='table' AND name=@n COLLATE NOCASE", New Dictionary(Of String, Object) From {{"@n", name}}))
            If sql Is Nothing Then sql = Conv.ToText(d.Scalar("SELECT sql FROM sqlite_temp_master WHERE type='table' AND name=@n COLLATE NOCASE", New Dictionary(Of String, Object) From {{"@n", name}}))
            Dim def As TableDef = Nothing
            If sql IsNot Nothing Then
                Try
                    Dim p As New Parser(sql, Session.Database)
                    Dim toks = Lexer.Tokenize(sql)
                    ' CREATE TABLE name ( ... ): start the definition at the first "(".
                    Dim open = toks.FindIndex(Function(t) t.IsOp("("))
                    Dim p2 As New Parser(sql.Substring(toks(open).Pos), Session.Database)
                    def = p2.ParseTableDef(name)
                    def.Name = Bare(toks(2).Text)
                    If toks(2).Kind = TK.QIdent Then def.Name = toks(2).Text
                    For Each c In def.Columns
                        If c.PrimaryKey AndAlso def.PkColumns.Count = 0 Then def.PkColumns.Add(c.Name)
                    Next
                Catch ex As Exception
                    def = Nothing
                End Try
            End If
            m_DefCache(key) = New KeyValuePair(Of String, TableDef)(ver, def)
            Return def
        End Function

        Private Shared Function IsRowidIdentity(ByVal def As TableDef, ByVal c As ColumnDef) As Boolean
            If Not c.Identity Then Return False
            If def.PkColumns.Count <> 1 OrElse Not def.PkColumns(0).Equals(c.Name, StringComparison.OrdinalIgnoreCase) Then Return False
            Dim b = SqlType.Parse(c.Type).Base
            Return b = "int" OrElse b = "bigint" OrElse b = "smallint" OrElse b = "tinyint" OrElse b = "decimal" OrElse b = "numeric"
        End Function

        ''' <summary>The SQLite CREATE TABLE statement for a definition (SQL Server types kept as declared types).</summary>
        Private Function TableSql(ByVal def As TableDef, ByVal asName As String) As String
            Dim parts As New List(Of String)
            Dim rowidPk = False
            For Each c In def.Columns
                Dim sb As New StringBuilder(Q(c.Name))
                If c.Computed IsNot Nothing Then
                    sb.Append(" AS (").Append(c.Computed).Append(")")
                    parts.Add(sb.ToString())
                    Continue For
                End If
                If IsRowidIdentity(def, c) Then
                    sb.Append(" INTEGER CONSTRAINT ").Append(Q(If(def.PkName, "PK_" & def.Name))).Append(" PRIMARY KEY AUTOINCREMENT")
                    rowidPk = True
                    parts.Add(sb.ToString())
                    Continue For
                End If
                sb.Append(" ").Append(If(c.Type = "", "nvarchar(255)", c.Type))
                If c.Identity Then sb.Append(" identity(1,1)")
                If c.NotNull AndAlso Not c.Identity Then sb.Append(" NOT NULL")
                If c.DefaultSql IsNot Nothing Then sb.Append(" CONSTRAINT ").Append(Q(If(c.DefaultName, "DF_" & def.Name & "_" & c.Name))).Append(" DEFAULT ").Append(c.DefaultSql)
                Dim st = SqlType.Parse(c.Type)
                If st.IsText Then sb.Append(" COLLATE TSQLTEXT")
                If st.IsDate Then sb.Append(" COLLATE TSQLDATE")
                If c.Unique Then sb.Append(" UNIQUE")
                parts.Add(sb.ToString())
            Next
            If Not rowidPk AndAlso def.PkColumns.Count > 0 Then
                parts.Add("CONSTRAINT " & Q(If(def.PkName, "PK_" & def.Name)) & " PRIMARY KEY (" & String.Join(",", def.PkColumns.Select(Function(x) Q(x))) & ")")
            End If
            For Each u In def.Uniques
                parts.Add("CONSTRAINT " & Q(u.Key) & " UNIQUE (" & String.Join(",", u.Value.Select(Function(x) Q(x))) & ")")
            Next
            Return "CREATE TABLE " & asName & " (" & String.Join(", ", parts) & ")"
        End Function

        ''' <summary>
        ''' Identity values for these columns come from an AFTER INSERT trigger that sets the column
        ''' to its current max plus 1, counting from 1 by 1 whatever the column declared. Unlike SQL
        ''' Server, deleting the highest row lets its value be given out again.
        ''' </summary>
        Private Sub IdentityTrigger(ByVal d As SqliteDb, ByVal def As TableDef, ByVal prefix As String)
            Dim c = def.Columns.FirstOrDefault(Function(x) x.Identity)
            If c Is Nothing OrElse IsRowidIdentity(def, c) Then Return
            d.Execute("CREATE TRIGGER " & prefix & Q("__identity_" & def.Name) & " AFTER INSERT ON " & Q(def.Name) & " FOR EACH ROW WHEN NEW." & Q(c.Name) & " IS NULL BEGIN UPDATE " & Q(def.Name) &
                      " SET " & Q(c.Name) & " = (SELECT ifnull(max(" & Q(c.Name) & "),0)+1 FROM " & Q(def.Name) & ") WHERE rowid = NEW.rowid; END")
        End Sub

        Private Sub CreateTable(ByVal st As Stmt)
            Dim d = Prepare(st)
            Dim def = st.Def
            def.Name = st.Table.Name
            For Each c In def.Columns
                If c.PrimaryKey AndAlso def.PkColumns.Count = 0 Then def.PkColumns.Add(c.Name)
            Next
            Dim isTemp = def.Name.StartsWith("#")
            Dim prefix = ""
            If isTemp Then
                prefix = "temp."
            ElseIf st.Table.Db IsNot Nothing AndAlso Not st.Table.Db.Equals(Session.Database, StringComparison.OrdinalIgnoreCase) Then
                Session.EnsureAttached(d, st.Table.Db)
                prefix = Q(st.Table.Db) & "."
            End If
            Try
                d.Execute(TableSql(def, prefix & Q(def.Name)))
                IdentityTrigger(d, def, prefix)
            Catch ex As SqliteException
                Throw MapError(ex.Message)
            End Try
        End Sub

        ''' <summary>Rebuilds a table with a new definition (SQLite cannot change columns in place): copies the columns both
        ''' have, keeps indexes and triggers.</summary>
        Private Sub Rebuild(ByVal oldDef As TableDef, ByVal newDef As TableDef)
            Dim d = Db()
            Dim vars As New Dictionary(Of String, Object) From {{"@t", oldDef.Name}}
            d.Execute("SAVEPOINT ""__rebuild""")
            Try
                Dim others = d.Query("SELECT type, name, sql FROM sqlite_master WHERE tbl_name=@t COLLATE NOCASE AND type IN ('index','trigger') AND sql IS NOT NULL", vars)
                d.Execute("DROP TABLE IF EXISTS ""__rebuild_new""")
                d.Execute(TableSql(newDef, Q("__rebuild_new")))
                Dim common = newDef.Columns.Where(Function(c) c.Computed Is Nothing AndAlso oldDef.Columns.Any(Function(o) o.Computed Is Nothing AndAlso o.Name.Equals(c.Name, StringComparison.OrdinalIgnoreCase))).Select(Function(c) Q(c.Name)).ToList()
                If common.Count > 0 Then
                    d.Execute("INSERT INTO ""__rebuild_new"" (" & String.Join(",", common) & ") SELECT " & String.Join(",", common) & " FROM " & Q(oldDef.Name))
                End If
                d.Execute("DROP TABLE " & Q(oldDef.Name))
                d.Execute("PRAGMA legacy_alter_table=ON")
                d.Execute("ALTER TABLE ""__rebuild_new"" RENAME TO " & Q(newDef.Name))
                d.Execute("PRAGMA legacy_alter_table=OFF")
                For Each r In others.Rows
                    If CStr(r(1)).StartsWith("__identity_") Then Continue For
                    Try
                        d.Execute(CStr(r(2)))
                    Catch ex As SqliteException
                        ' an index or trigger on a dropped column goes
                    End Try
                Next
                IdentityTrigger(d, newDef, "")
                d.Execute("RELEASE ""__rebuild""")
            Catch ex As SqliteException
                d.Execute("ROLLBACK TO ""__rebuild""")
                d.Execute("RELEASE ""__rebuild""")
                d.Execute("PRAGMA legacy_alter_table=OFF")
                Throw MapError(ex.Message.Replace("__rebuild_new", oldDef.Name))
            End Try
        End Sub

        Private Shared Function CloneDef(ByVal def As TableDef) As TableDef
            Dim n As New TableDef With {.Name = def.Name, .PkName = def.PkName, .PkColumns = New List(Of String)(def.PkColumns)}
            For Each c In def.Columns
                n.Columns.Add(New ColumnDef With {.Name = c.Name, .Type = c.Type, .Identity = c.Identity, .NotNull = c.NotNull, .DefaultSql = c.DefaultSql,
                                                  .DefaultName = c.DefaultName, .Computed = c.Computed, .PrimaryKey = c.PrimaryKey, .Unique = c.Unique})
            Next
            For Each u In def.Uniques
                n.Uniques.Add(New KeyValuePair(Of String, List(Of String))(u.Key, New List(Of String)(u.Value)))
            Next
            Return n
        End Function

        Private Sub AlterTable(ByVal st As Stmt)
            Prepare(st)
            Dim def = TableDefOf(st.Table.Name)
            If def Is Nothing Then Throw New SqlError("Invalid object name '" & st.Table.Name & "'.", 208)
            Dim nd = CloneDef(def)
            Select Case st.Name
                Case "add"
                    Dim p As New Parser(st.Text, Session.Database) With {.InlineLookup = AddressOf InlineLookup}
                    Dim added = p.ParseAlterAdd(nd)
                    For Each c In added
                        If def.Columns.Any(Function(o) o.Name.Equals(c.Name, StringComparison.OrdinalIgnoreCase)) Then
                            Throw New SqlError("Column names in each table must be unique. Column name '" & c.Name & "' in table '" & def.Name & "' is specified more than once.", 2705)
                        End If
                        If c.PrimaryKey AndAlso nd.PkColumns.Count = 0 Then nd.PkColumns.Add(c.Name)
                    Next
                    Dim simple = added.Count > 0 AndAlso nd.PkColumns.Count = def.PkColumns.Count AndAlso nd.Uniques.Count = def.Uniques.Count AndAlso
                                 added.All(Function(c) c.DefaultSql Is Nothing AndAlso Not c.NotNull AndAlso Not c.Identity AndAlso Not c.Unique AndAlso Not c.PrimaryKey AndAlso c.Computed Is Nothing) AndAlso
                                 nd.Columns.Where(Function(c) Not added.Contains(c)).All(Function(c) def.Columns.Any(Function(o) o.Name = c.Name AndAlso o.DefaultSql = c.DefaultSql))
                    If simple Then
                        For Each c In added
                            Dim st2 = SqlType.Parse(c.Type)
                            Db().Execute("ALTER TABLE " & Q(def.Name) & " ADD COLUMN " & Q(c.Name) & " " & c.Type & If(st2.IsText, " COLLATE TSQLTEXT", If(st2.IsDate, " COLLATE TSQLDATE", "")))
                        Next
                    Else
                        Rebuild(def, nd)
                    End If
                Case "dropcolumn"
                    For Each n In st.Columns
                        Dim c = nd.Columns.FirstOrDefault(Function(x) x.Name.Equals(n, StringComparison.OrdinalIgnoreCase))
                        If c Is Nothing Then Throw New SqlError("ALTER TABLE DROP COLUMN failed because column '" & n & "' does not exist in table '" & def.Name & "'.", 4924)
                        nd.Columns.Remove(c)
                        nd.PkColumns.RemoveAll(Function(x) x.Equals(n, StringComparison.OrdinalIgnoreCase))
                    Next
                    Rebuild(def, nd)
                Case "dropconstraint"
                    For Each n In st.Columns
                        Dim found = False
                        For Each c In nd.Columns
                            If c.DefaultName IsNot Nothing AndAlso c.DefaultName.Equals(n, StringComparison.OrdinalIgnoreCase) Then
                                c.DefaultSql = Nothing : c.DefaultName = Nothing : found = True
                            End If
                        Next
                        If nd.PkName IsNot Nothing AndAlso nd.PkName.Equals(n, StringComparison.OrdinalIgnoreCase) Then
                            nd.PkColumns.Clear() : nd.PkName = Nothing : found = True
                            For Each c In nd.Columns
                                c.PrimaryKey = False
                            Next
                        End If
                        If nd.Uniques.RemoveAll(Function(u) u.Key.Equals(n, StringComparison.OrdinalIgnoreCase)) > 0 Then found = True
                        ' A name that matches no default, primary key or unique constraint ends
                        ' the statement here without an error, where SQL Server reports that the
                        ' constraint does not exist.
                        If Not found Then Return ' foreign keys and checks are not kept by the stand-in
                    Next
                    Rebuild(def, nd)
                Case "altercolumn"
                    Dim c = nd.Columns.FirstOrDefault(Function(x) x.Name.Equals(st.Col.Name, StringComparison.OrdinalIgnoreCase))
                    If c Is Nothing Then Throw New SqlError("Invalid column name '" & st.Col.Name & "'.", 207)
                    ' Only the type and nullability change, and Rebuild copies the rows under
                    ' SQLite's rules. A value longer than a new character length, or one that
                    ' cannot convert to a new numeric type, is kept as it is, where SQL Server
                    ' would fail the statement.
                    c.Type = st.Col.Type
                    c.NotNull = st.Col.NotNull
                    Rebuild(def, nd)
                Case "enabletrigger", "disabletrigger"
                    Dim d = Db()
                    EnsureRoutineTable(d)
                    Dim names As New List(Of String)
                    If st.Columns.Contains("*") Then
                        For Each r In d.Query("SELECT name FROM ""__routines"" WHERE type='TR' AND parent=@t COLLATE NOCASE", New Dictionary(Of String, Object) From {{"@t", def.Name}}).Rows
                            names.Add(CStr(r(0)))
                        Next
                    Else
                        names.AddRange(st.Columns)
                    End If
                    For Each n In names
                        Dim def2 = Conv.ToText(d.Scalar("SELECT definition FROM ""__routines"" WHERE type='TR' AND name=@n", New Dictionary(Of String, Object) From {{"@n", n}}))
                        If def2 Is Nothing Then Throw New SqlError("Cannot find the object """ & n & """ because it does not exist or you do not have permissions.", 1088)
                        DropSqliteTriggers(d, n)
                        If st.Name = "enabletrigger" Then InstallTrigger(d, def2)
                        d.Execute("UPDATE ""__routines"" SET enabled=@e WHERE name=@n", New Dictionary(Of String, Object) From {{"@n", n}, {"@e", If(st.Name = "enabletrigger", 1L, 0L)}})
                    Next
            End Select
        End Sub

        Private Sub DropObjects(ByVal st As Stmt)
            Dim d = Prepare(st)
            For Each n In st.Columns
                Select Case st.Name
                    Case "table"
                        Dim prefix = ""
                        If st.Text IsNot Nothing AndAlso Not st.Text.Equals(Session.Database, StringComparison.OrdinalIgnoreCase) Then
                            Session.EnsureAttached(d, st.Text)
                            prefix = Q(st.Text) & "."
                        End If
                        Dim exists = n.StartsWith("#") OrElse prefix <> "" OrElse d.Scalar("SELECT 1 FROM sqlite_master WHERE type='table' AND name=@n COLLATE NOCASE", New Dictionary(Of String, Object) From {{"@n", n}}) IsNot Nothing
                        If Not exists Then
                            If st.Options.Contains("ifexists") Then Continue For
                            Throw New SqlError("Cannot drop the table '" & n & "', because it does not exist or you do not have permission.", 3701, 11)
                        End If
                        Try
                            d.Execute("DROP TABLE " & If(n.StartsWith("#"), "temp.", prefix) & Q(n))
                        Catch ex As SqliteException
                            Throw MapError(ex.Message)
                        End Try
                        If prefix = "" AndAlso Not n.StartsWith("#") Then
                            EnsureRoutineTable(d)
                            d.Execute("DELETE FROM ""__routines"" WHERE type='TR' AND parent=@n COLLATE NOCASE", New Dictionary(Of String, Object) From {{"@n", n}})
                            Server.BumpRoutines()
                        End If
                    Case "view"
                        Dim exists = d.Scalar("SELECT 1 FROM sqlite_master WHERE type='view' AND name=@n COLLATE NOCASE", New Dictionary(Of String, Object) From {{"@n", n}}) IsNot Nothing
                        If Not exists Then
                            If st.Options.Contains("ifexists") Then Continue For
                            Throw New SqlError("Cannot drop the view '" & n & "', because it does not exist or you do not have permission.", 3701, 11)
                        End If
                        d.Execute("DROP VIEW " & Q(n))
                        DeleteRoutine(d, n)
                    Case "procedure", "function", "trigger"
                        EnsureRoutineTable(d)
                        Dim ty = If(st.Name = "procedure", "P", If(st.Name = "function", "FN", "TR"))
                        Dim exists = d.Scalar("SELECT 1 FROM ""__routines"" WHERE type=@t AND name=@n", New Dictionary(Of String, Object) From {{"@n", n}, {"@t", ty}}) IsNot Nothing
                        If Not exists Then
                            If st.Options.Contains("ifexists") Then Continue For
                            Throw New SqlError("Cannot drop the " & st.Name & " '" & n & "', because it does not exist or you do not have permission.", 3701, 11)
                        End If
                        If ty = "TR" Then DropSqliteTriggers(d, n)
                        DeleteRoutine(d, n)
                    Case "index"
                        Try
                            d.Execute("DROP INDEX " & If(st.Options.Contains("ifexists"), "IF EXISTS ", "") & Q(n))
                        Catch ex As SqliteException
                            Throw New SqlError("Cannot drop the index '" & n.Replace("__", ".") & "', because it does not exist or you do not have permission.", 3701, 11)
                        End Try
                    Case "database"
                        Server.DropDatabase(Session, n, st.Options.Contains("ifexists"))
                    ' DROP DEFAULT, RULE, STATISTICS, LOGIN and similar statements succeed
                    ' silently here even when nothing by that name exists, where SQL Server raises
                    ' an error.
                    Case Else
                        ' defaults, rules, statistics, logins ...: nothing kept
                End Select
            Next
        End Sub

        Private Sub DeleteRoutine(ByVal d As SqliteDb, ByVal n As String)
            EnsureRoutineTable(d)
            d.Execute("DELETE FROM ""__routines"" WHERE name=@n", New Dictionary(Of String, Object) From {{"@n", n}})
            Server.BumpRoutines()
        End Sub

        Private Sub SaveRoutine(ByVal d As SqliteDb, ByVal name As String, ByVal type As String, ByVal parent As String, ByVal text As String, ByVal replace As Boolean)
            EnsureRoutineTable(d)
            Dim vars As New Dictionary(Of String, Object) From {{"@n", name}, {"@t", type}, {"@p", parent}, {"@d", text}, {"@c", Conv.DateText(DateTime.Now)}}
            Dim exists = d.Scalar("SELECT 1 FROM ""__routines"" WHERE name=@n", vars) IsNot Nothing
            If exists AndAlso Not replace Then Throw New SqlError("There is already an object named '" & name & "' in the database.", 2714)
            If Not exists AndAlso replace AndAlso type <> "V" Then Throw New SqlError("Invalid object name '" & name & "'.", 208)
            ' ALTER goes through INSERT OR REPLACE with crdate set to now and enabled set to 1.
            ' The catalog therefore shows the time of the alteration as the creation date, where
            ' SQL Server keeps the original creation date.
            d.Execute("INSERT OR REPLACE INTO ""__routines"" (name, type, parent, definition, enabled, crdate) VALUES (@n, @t, @p, @d, 1, @c)", vars)
            Server.BumpRoutines()
        End Sub

        Private Sub CreateView(ByVal st As Stmt)
            Dim d = Prepare(st)
            Dim p As New Parser(st.Text, Session.Database) With {.InlineLookup = AddressOf InlineLookup}
            Dim toks = Lexer.Tokenize(st.Text)
            Dim asIdx = toks.FindIndex(Function(t) t.IsKw("AS"))
            Dim header = st.Text.Substring(0, toks(asIdx).Pos)
            Dim colList = ""
            Dim po = header.IndexOf("("c)
            If po > 0 Then colList = " " & String.Join(",", header.Substring(po + 1, header.LastIndexOf(")"c) - po - 1).Split(","c).Select(Function(c) Q(Bare(c)))).Insert(0, "(") & ")"
            Dim body As New Parser(st.Text.Substring(toks(asIdx).EndPos), Session.Database) With {.InlineLookup = AddressOf InlineLookup}
            Dim sel = body.ParseSelect(False)
            ' ALTER VIEW on a view that does not exist creates it here, and SaveRoutine allows
            ' this for type V. SQL Server reports an invalid object name instead.
            Dim isAlter = st.Kind = "alterview"
            Dim exists = d.Scalar("SELECT 1 FROM sqlite_master WHERE type='view' AND name=@n COLLATE NOCASE", New Dictionary(Of String, Object) From {{"@n", st.Name}}) IsNot Nothing
            If exists AndAlso Not isAlter Then Throw New SqlError("There is already an object named '" & st.Name & "' in the database.", 2714)
            Try
                If exists Then d.Execute("DROP VIEW " & Q(st.Name))
                d.Execute("CREATE VIEW " & Q(st.Name) & colList & " AS " & sel.Sql)
                ' SQL Server checks the names of a view when it is created; SQLite when it is used.
                Try
                    d.Query("SELECT * FROM " & Q(st.Name) & " LIMIT 0")
                Catch ex As SqliteException
                    d.Execute("DROP VIEW " & Q(st.Name))
                    Throw
                End Try
            Catch ex As SqliteException
                Throw MapError(ex.Message)
            End Try
            SaveRoutine(d, st.Name, "V", Nothing, st.Text, True)
        End Sub

        Private Sub CreateRoutine(ByVal st As Stmt)
            Dim d = Prepare(st)
            Dim r = ParseRoutine(st.Text)
            SaveRoutine(d, st.Name, r.Type, Nothing, st.Text, st.Kind.StartsWith("alter"))
        End Sub

        Private Function ParseRoutine(ByVal text As String) As Routine
            Dim r As New Routine With {.Definition = text}
            Dim p As New Parser(text, Session.Database) With {.InlineLookup = AddressOf InlineLookup}
            Dim toks = Lexer.Tokenize(text)
            r.Type = If(toks(1).IsKw("FUNCTION"), "FN", "P")
            Dim parts = text
            r.Params = p.RoutineHeader(r.Returns)
            If r.Type = "FN" Then r.InlineExpr = p.SimpleReturnBody()
            r.Body = p.BodyStatements()
            Return r
        End Function

        ''' <summary>A procedure or function of the current database (cached until routines change).</summary>
        Public Function GetRoutine(ByVal name As String) As Routine
            Dim d = Db()
            Dim n = Bare(name)
            Dim key = d.Path & "|" & n.ToLowerInvariant()
            Dim gen = Server.RoutineGen
            SyncLock m_RoutineCache
                Dim hit As KeyValuePair(Of Integer, Routine) = Nothing
                If m_RoutineCache.TryGetValue(key, hit) AndAlso hit.Key = gen Then Return hit.Value
            End SyncLock
            Dim r As Routine = Nothing
            If d.Scalar("SELECT 1 FROM sqlite_master WHERE name='__routines'") IsNot Nothing Then
                Dim res = d.Query("SELECT type, definition, name FROM ""__routines"" WHERE name=@n AND type IN ('P','FN')", New Dictionary(Of String, Object) From {{"@n", n}})
                If res.Rows.Count > 0 Then
                    r = ParseRoutine(CStr(res.Rows(0)(1)))
                    r.Name = CStr(res.Rows(0)(2))
                End If
            End If
            SyncLock m_RoutineCache
                m_RoutineCache(key) = New KeyValuePair(Of Integer, Routine)(gen, r)
            End SyncLock
            Return r
        End Function

        ' ------------------------------------------------------------------ triggers

        Private Sub CreateTrigger(ByVal st As Stmt)
            Dim d = Prepare(st)
            Dim table As String = Nothing
            Dim events As List(Of String) = Nothing
            Dim instead As Boolean
            Dim hp As New Parser(st.Text, Session.Database)
            hp.TriggerHeader(table, events, instead)
            If st.Kind = "altertrigger" Then DropSqliteTriggers(d, st.Name)
            InstallTrigger(d, st.Text)
            SaveRoutine(d, st.Name, "TR", table, st.Text, st.Kind = "altertrigger")
        End Sub

        Private Sub DropSqliteTriggers(ByVal d As SqliteDb, ByVal name As String)
            For Each ev In {"ins", "upd", "del"}
                d.Execute("DROP TRIGGER IF EXISTS " & Q(name & "__" & ev))
            Next
        End Sub

        ''' <summary>Creates the SQLite triggers (one per event, row by row) for a T-SQL trigger whose body is made of INSERT,
        ''' UPDATE and DELETE statements; inserted and deleted become the row's NEW and OLD values.</summary>
        Private Sub InstallTrigger(ByVal d As SqliteDb, ByVal text As String)
            Dim table As String = Nothing
            Dim events As List(Of String) = Nothing
            Dim instead As Boolean
            Dim hp As New Parser(text, Session.Database)
            hp.TriggerHeader(table, events, instead)
            Dim toks = Lexer.Tokenize(text)
            Dim name = Bare(toks(2).Text)
            If toks(3).IsOp(".") Then name = toks(4).Text
            If instead Then Throw New SqlError("INSTEAD OF triggers are not supported by the stand-in.")
            Dim def = TableDefOf(table)
            If def Is Nothing Then Throw New SqlError("Invalid object name '" & table & "'.", 208)
            Dim bodyStart = toks(hp.CurrentIndex()).Pos
            Dim body = text.Substring(bodyStart)
            Dim cols = def.Columns.Select(Function(c) c.Name).ToList()
            ' Each T-SQL trigger becomes one SQLite FOR EACH ROW trigger per event, so inserted
            ' and deleted hold one row per firing. A statement that touches no rows fires nothing
            ' here, while SQL Server fires the trigger once even then. A body that aggregates over
            ' inserted sees one row at a time.
            For Each ev In events
                Dim rowOf = Function(prefix As String) As String
                                If prefix Is Nothing Then Return "(SELECT " & String.Join(", ", cols.Select(Function(c) "NULL AS " & Q(c))) & " LIMIT 0)"
                                Return "(SELECT " & String.Join(", ", cols.Select(Function(c) prefix & "." & Q(c) & " AS " & Q(c))) & ")"
                            End Function
                Dim map As New Dictionary(Of String, String)
                map("inserted") = rowOf(If(ev = "DELETE", Nothing, "NEW"))
                map("deleted") = rowOf(If(ev = "INSERT", Nothing, "OLD"))
                Dim p As New Parser(body, Session.Database) With {.TableMap = map, .InlineLookup = AddressOf InlineLookup}
                Dim stmts = p.BodyStatements()
                Dim sqls As New List(Of String)
                CollectTriggerSql(stmts, sqls)
                If sqls.Count = 0 Then Continue For
                Dim evName = If(ev = "INSERT", "ins", If(ev = "UPDATE", "upd", "del"))
                Try
                    d.Execute("CREATE TRIGGER " & Q(name & "__" & evName) & " AFTER " & ev & " ON " & Q(def.Name) & " FOR EACH ROW BEGIN " & String.Join("; ", sqls) & "; END")
                Catch ex As SqliteException
                    Throw MapError(ex.Message)
                End Try
            Next
        End Sub

        Private Sub CollectTriggerSql(ByVal stmts As List(Of Stmt), ByVal sqls As List(Of String))
            For Each s In stmts
                Select Case s.Kind
                    Case "insert", "update", "delete" : sqls.Add(s.Sql)
                    Case "select"
                        If s.Sel.Assigns.Count > 0 OrElse s.Sel.Into IsNot Nothing Then Throw New SqlError("The stand-in runs trigger bodies made of INSERT, UPDATE and DELETE statements only.")
                    Case "setopt", "noop", "declare"
                        If s.Kind = "declare" Then Throw New SqlError("The stand-in runs trigger bodies made of INSERT, UPDATE and DELETE statements only.")
                    Case "block" : CollectTriggerSql(s.Items, sqls)
                    Case "return"
                    Case Else
                        Throw New SqlError("The stand-in runs trigger bodies made of INSERT, UPDATE and DELETE statements only (found " & s.Kind & ").")
                End Select
            Next
        End Sub

        ' ------------------------------------------------------------------ object_id and system tables

        Public Function ObjectId(ByVal name As String) As Object
            Dim n = Bare(name)
            Dim d = Db()
            Dim vars As New Dictionary(Of String, Object) From {{"@n", n}}
            If n.StartsWith("#") Then
                If d.Scalar("SELECT 1 FROM sqlite_temp_master WHERE name=@n COLLATE NOCASE", vars) IsNot Nothing Then Return ObjectHash(n)
                Return Nothing
            End If
            If d.Scalar("SELECT 1 FROM sqlite_master WHERE type IN ('table','view') AND name=@n COLLATE NOCASE", vars) IsNot Nothing Then Return ObjectHash(n)
            If d.Scalar("SELECT 1 FROM sqlite_master WHERE name='__routines'") IsNot Nothing AndAlso d.Scalar("SELECT 1 FROM ""__routines"" WHERE name=@n", vars) IsNot Nothing Then Return ObjectHash(n)
            For Each o In ConstraintObjects()
                If CStr(o(0)).Equals(n, StringComparison.OrdinalIgnoreCase) Then Return ObjectHash(n)
            Next
            Return Nothing
        End Function

        Public Function ObjectName(ByVal id As Integer) As Object
            For Each r In AllObjects()
                If ObjectHash(CStr(r(0))) = id Then Return r(0)
            Next
            Return Nothing
        End Function

        ''' <summary>OBJECTPROPERTY(id, 'IsUserTable' | 'IsView' | 'IsProcedure' | 'IsTrigger' | 'IsScalarFunction' | ...).</summary>
        Public Function ObjectProperty(ByVal id As Object, ByVal prop As String) As Object
            If id Is Nothing OrElse prop Is Nothing Then Return Nothing
            Dim n = CLng(Functions.Num(id))
            For Each o In AllObjects()
                If ObjectHash(CStr(o(0))) <> n Then Continue For
                Dim xt = CStr(o(1))
                Select Case prop.ToLowerInvariant()
                    Case "isusertable", "istable" : Return If(xt = "U", 1L, 0L)
                    Case "isview" : Return If(xt = "V", 1L, 0L)
                    Case "isprocedure" : Return If(xt = "P", 1L, 0L)
                    Case "istrigger" : Return If(xt = "TR", 1L, 0L)
                    Case "isscalarfunction" : Return If(xt = "FN", 1L, 0L)
                    Case "isprimarykey" : Return If(xt = "PK", 1L, 0L)
                    Case "isdefaultcnst" : Return If(xt = "D", 1L, 0L)
                    Case "ownerid", "schemaid" : Return 1L
                    Case "ismsshipped", "isinlinefunction", "istablefunction" : Return 0L
                    Case Else : Return Nothing
                End Select
            Next
            Return Nothing
        End Function

        Private m_ConstraintVer As String
        Private m_Constraints As List(Of Object())

        ''' <summary>Default and primary-key constraints: (name, xtype, parent table).</summary>
        Private Function ConstraintObjects() As List(Of Object())
            Dim ver = Db().Path & "|" & SchemaVersion(Db())
            If m_ConstraintVer = ver Then Return m_Constraints
            Dim list As New List(Of Object())
            m_Constraints = list
            m_ConstraintVer = ver
            For Each r In Db().Query("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite_%' AND name NOT LIKE '\_\_%' ESCAPE '\'").Rows
                Dim def = TableDefOf(CStr(r(0)))
                If def Is Nothing Then Continue For
                For Each c In def.Columns
                    If c.DefaultName IsNot Nothing Then list.Add(New Object() {c.DefaultName, "D", def.Name, Nothing})
                Next
                If def.PkColumns.Count > 0 Then list.Add(New Object() {If(def.PkName, "PK_" & def.Name), "PK", def.Name, Nothing})
                For Each u In def.Uniques
                    list.Add(New Object() {u.Key, "UQ", def.Name, Nothing})
                Next
            Next
            Return list
        End Function

        ''' <summary>Every object: (name, xtype, parent or Nothing, crdate).</summary>
        Private Function AllObjects() As List(Of Object())
            Dim d = Db()
            Dim list As New List(Of Object())
            For Each r In d.Query("SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' AND name NOT LIKE '\_\_%' ESCAPE '\'").Rows
                list.Add(New Object() {r(0), If(CStr(r(1)) = "table", "U", "V"), Nothing, Nothing})
            Next
            If d.Scalar("SELECT 1 FROM sqlite_master WHERE name='__routines'") IsNot Nothing Then
                For Each r In d.Query("SELECT name, type, parent, crdate FROM ""__routines"" WHERE type<>'V'").Rows
                    list.Add(New Object() {r(0), r(1), r(2), r(3)})
                Next
            End If
            list.AddRange(ConstraintObjects())
            Return list
        End Function

        Private Shared Function TypeCode(ByVal t As SqlType) As Integer
            Select Case t.Base
                Case "image" : Return 34
                Case "text" : Return 35
                Case "uniqueidentifier" : Return 36
                Case "date" : Return 40
                Case "tinyint" : Return 48
                Case "smallint" : Return 52
                Case "int" : Return 56
                Case "smalldatetime" : Return 58
                Case "real" : Return 59
                Case "money" : Return 60
                Case "datetime", "datetime2" : Return 61
                Case "float" : Return 62
                Case "ntext" : Return 99
                Case "bit" : Return 104
                Case "decimal" : Return 106
                Case "numeric" : Return 108
                Case "smallmoney" : Return 122
                Case "bigint" : Return 127
                Case "varbinary" : Return 165
                Case "varchar" : Return 167
                Case "binary" : Return 173
                Case "char" : Return 175
                Case "timestamp" : Return 189
                Case "nchar" : Return 239
                Case "xml" : Return 241
                Case Else : Return 231
            End Select
        End Function

        Private Shared Function TypeLength(ByVal t As SqlType) As Integer
            Select Case t.Base
                Case "int", "real", "smallmoney", "smalldatetime" : Return 4
                Case "bigint", "float", "money", "datetime", "timestamp" : Return 8
                Case "smallint" : Return 2
                Case "tinyint", "bit" : Return 1
                Case "uniqueidentifier", "text", "ntext", "image" : Return 16
                Case "decimal", "numeric" : Return If(t.Length > 28, 17, If(t.Length > 19, 13, If(t.Length > 9, 9, 5)))
                Case "nvarchar", "nchar", "sysname" : Return If(t.Length = -1, -1, If(t.Length = -2, If(t.Base = "sysname", 256, 2), t.Length * 2))
                Case Else : Return If(t.Length = -2, 1, t.Length)
            End Select
        End Function

        Private Shared ReadOnly SysDefs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"sysobjects", "name nvarchar(128) COLLATE TSQLTEXT, id int, xtype char(2) COLLATE TSQLTEXT, uid smallint, info smallint, status int, base_schema_ver int, replinfo int, parent_obj int, crdate datetime COLLATE TSQLDATE, ftcatid smallint, schema_ver int, stats_schema_ver int, type char(2) COLLATE TSQLTEXT, userstat smallint, sysstat smallint, indexdel smallint, refdate datetime COLLATE TSQLDATE, version int, deltrig int, instrig int, updtrig int, seltrig int, category int, cache smallint"},
            {"syscolumns", "name nvarchar(128) COLLATE TSQLTEXT, id int, xtype tinyint, typestat tinyint, xusertype smallint, length smallint, xprec tinyint, xscale tinyint, colid smallint, xoffset smallint, bitpos tinyint, reserved tinyint, colstat smallint, cdefault int, domain int, number smallint, colorder smallint, autoval varbinary(255), offset smallint, collationid int, language int, status tinyint, type tinyint, usertype smallint, printfmt varchar(255), prec smallint, scale int, iscomputed int, isoutparam int, isnullable int, collation nvarchar(128)"},
            {"sysdatabases", "name nvarchar(128) COLLATE TSQLTEXT, dbid smallint, sid varbinary(85), mode smallint, status int, status2 int, crdate datetime COLLATE TSQLDATE, reserved datetime, category int, cmptlevel tinyint, filename nvarchar(260) COLLATE TSQLTEXT, version smallint"},
            {"systypes", "name nvarchar(128) COLLATE TSQLTEXT, xtype tinyint, status tinyint, xusertype smallint, length smallint, xprec tinyint, xscale tinyint, tdefault int, domain int, uid smallint, reserved smallint, collationid int, usertype smallint, variable bit, allownulls bit, type tinyint, printfmt varchar(255), prec smallint, scale tinyint, collation nvarchar(128)"},
            {"syscomments", "id int, number smallint, colid smallint, status smallint, ctext varbinary(8000), texttype smallint, language smallint, encrypted bit, compressed bit, text nvarchar(4000)"},
            {"sysindexes", "id int, status int, first binary(6), indid smallint, root binary(6), minlen smallint, keycnt smallint, groupid smallint, dpages int, reserved int, used int, rowcnt bigint, rowmodctr int, name nvarchar(128) COLLATE TSQLTEXT, rows int"},
            {"sysusers", "uid smallint, status smallint, name nvarchar(128) COLLATE TSQLTEXT, sid varbinary(85), createdate datetime, updatedate datetime, issqluser int, isntuser int, islogin int"},
            {"sysfiles", "fileid smallint, groupid smallint, size int, maxsize int, growth int, status int, perf int, name nchar(128) COLLATE TSQLTEXT, filename nchar(260)"},
            {"sysprocesses", "spid smallint, kpid smallint, blocked smallint, dbid smallint, uid smallint, status nchar(30), hostname nchar(128), program_name nchar(128), hostprocess nchar(10), cmd nchar(16), loginame nchar(128), login_time datetime, last_batch datetime"},
            {"syslogins", "sid varbinary(85), status smallint, createdate datetime, name nvarchar(128) COLLATE TSQLTEXT, dbname nvarchar(128), password nvarchar(128), language nvarchar(128), isntname int, sysadmin int"}}

        Private Shared ReadOnly TypeNames As String() = {"image", "text", "uniqueidentifier", "tinyint", "smallint", "int", "smalldatetime", "real", "money", "datetime", "float", "ntext", "bit", "decimal", "numeric", "smallmoney", "bigint", "varbinary", "varchar", "binary", "char", "timestamp", "nvarchar", "nchar", "sysname", "xml", "date"}

        ''' <summary>Builds the temporary system tables that a statement names, when the database has changed since.</summary>
        Private Sub RefreshSystemTables(ByVal d As SqliteDb, ByVal names As HashSet(Of String))
            Dim ver = SchemaVersion(d) & "|" & Server.RoutineGen & "|" & Server.DatabaseListGen
            For Each n In names
                If Not SysDefs.ContainsKey(n) Then Continue For
                Dim cached As String = Nothing
                If Not d.InTransaction AndAlso d.SysCache.TryGetValue(n, cached) AndAlso cached = ver Then Continue For
                Dim rows = SystemRows(d, n)
                d.Execute("DROP TABLE IF EXISTS temp." & Q(n))
                d.Execute("CREATE TEMP TABLE " & Q(n) & " (" & SysDefs(n) & ")")
                For Each ix In {"id", "name", "parent_obj"}
                    If SysDefs(n).StartsWith(ix & " ") OrElse SysDefs(n).Contains(", " & ix & " ") Then d.Execute("CREATE INDEX temp." & Q(n & "_" & ix) & " ON " & Q(n) & " (" & Q(ix) & ")")
                Next
                Dim ncols = SysDefs(n).Split(","c).Length
                Dim colNames = SysDefs(n).Split(","c).Select(Function(c) c.Trim().Split(" "c)(0)).ToList()
                For Each r In rows
                    Dim vars As New Dictionary(Of String, Object)
                    Dim used As New List(Of String)
                    For Each kv In r
                        vars("@" & kv.Key) = kv.Value
                        used.Add(kv.Key)
                    Next
                    d.Execute("INSERT INTO temp." & Q(n) & " (" & String.Join(",", used.Select(Function(u) Q(u))) & ") VALUES (" & String.Join(",", used.Select(Function(u) "@" & u)) & ")", vars)
                Next
                ' The temp tables are rebuilt after a schema change of their own; record the version after building them.
                d.SysCache(n) = SchemaVersion(d) & "|" & Server.RoutineGen & "|" & Server.DatabaseListGen
            Next
        End Sub

        Private Function SystemRows(ByVal d As SqliteDb, ByVal n As String) As List(Of Dictionary(Of String, Object))
            Dim rows As New List(Of Dictionary(Of String, Object))
            Dim now = Conv.DateText(DateTime.Now)
            Select Case n.ToLowerInvariant()
                Case "sysdatabases"
                    For Each dbn In Server.ListDatabases()
                        ' Every database reports the same mode, status, compatibility level and
                        ' version, whatever it was created with.
                        rows.Add(New Dictionary(Of String, Object) From {{"name", dbn}, {"dbid", CLng(Server.DatabaseId(dbn))}, {"mode", 0L}, {"status", 16L}, {"status2", 0L},
                                 {"crdate", Server.CreateDate(dbn)}, {"category", 0L}, {"cmptlevel", 80L}, {"filename", Server.DbPath(dbn)}, {"version", 539L}})
                    Next
                Case "sysobjects"
                    For Each o In AllObjects()
                        Dim name = CStr(o(0))
                        Dim xt = CStr(o(1))
                        ' Tables, views and constraints carry no recorded creation time, so their
                        ' crdate and refdate are the moment this temp table is built. SQL Server
                        ' gives the real creation date.
                        rows.Add(New Dictionary(Of String, Object) From {{"name", name}, {"id", ObjectHash(name)}, {"xtype", xt}, {"type", If(xt = "PK" OrElse xt = "UQ", "K", xt)},
                                 {"uid", 1L}, {"info", 0L}, {"status", If(xt = "U", 1610612736L, 0L)}, {"base_schema_ver", 0L}, {"replinfo", 0L},
                                 {"parent_obj", If(o(2) Is Nothing, 0L, ObjectHash(CStr(o(2))))}, {"crdate", If(o(3), now)}, {"ftcatid", 0L}, {"schema_ver", 0L},
                                 {"stats_schema_ver", 0L}, {"userstat", If(xt = "U", 1L, 0L)}, {"sysstat", 0L}, {"indexdel", 0L}, {"refdate", If(o(3), now)}, {"version", 0L},
                                 {"deltrig", 0L}, {"instrig", 0L}, {"updtrig", 0L}, {"seltrig", 0L}, {"category", 0L}, {"cache", 0L}})
                    Next
                Case "syscolumns"
                    For Each r In d.Query("SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' AND name NOT LIKE '\_\_%' ESCAPE '\'").Rows
                        Dim tname = CStr(r(0))
                        Dim def = If(CStr(r(1)) = "table", TableDefOf(tname), Nothing)
                        Dim info = d.Query("PRAGMA table_info(" & Q(tname) & ")")
                        For Each c In info.Rows
                            Dim cname = CStr(c(1))
                            Dim cd = If(def Is Nothing, Nothing, def.Columns.FirstOrDefault(Function(x) x.Name.Equals(cname, StringComparison.OrdinalIgnoreCase)))
                            Dim typeText = If(cd IsNot Nothing, cd.Type, Conv.ToText(c(2)))
                            Dim st = SqlType.Parse(typeText)
                            If st.Base = "" Then st = SqlType.Parse("nvarchar(255)")
                            Dim ident = cd IsNot Nothing AndAlso cd.Identity
                            Dim nullable = Not (ident OrElse CLng(c(3)) <> 0 OrElse (cd IsNot Nothing AndAlso (cd.NotNull OrElse def.PkColumns.Contains(cname))))
                            Dim code = TypeCode(st)
                            ' Every text column reports the same fixed collation, whatever
                            ' collation the database or column was declared with.
                            rows.Add(New Dictionary(Of String, Object) From {{"name", cname}, {"id", ObjectHash(tname)}, {"xtype", CLng(code)}, {"typestat", 0L}, {"xusertype", CLng(code)},
                                     {"length", CLng(TypeLength(st))}, {"xprec", CLng(If(st.Base = "decimal" OrElse st.Base = "numeric", Math.Max(st.Length, 18), 0))},
                                     {"xscale", CLng(Math.Max(st.Scale, 0))}, {"colid", CLng(c(0)) + 1}, {"xoffset", 0L}, {"bitpos", 0L}, {"reserved", 0L},
                                     {"colstat", If(ident, 1L, 0L)}, {"cdefault", If(cd IsNot Nothing AndAlso cd.DefaultName IsNot Nothing, ObjectHash(cd.DefaultName), 0L)},
                                     {"domain", 0L}, {"number", 0L}, {"colorder", CLng(c(0)) + 1}, {"offset", 0L}, {"collationid", 0L}, {"language", 0L},
                                     {"status", If(ident, 128L, 0L) + If(nullable, 8L, 0L)}, {"type", CLng(code)}, {"usertype", 0L},
                                     {"prec", CLng(If(st.Length > 0, st.Length, TypeLength(st)))}, {"scale", If(st.Scale >= 0, CLng(st.Scale), Nothing)},
                                     {"iscomputed", If(cd IsNot Nothing AndAlso cd.Computed IsNot Nothing, 1L, 0L)}, {"isoutparam", 0L}, {"isnullable", If(nullable, 1L, 0L)},
                                     {"collation", If(st.IsText, "Chinese_PRC_CI_AS", Nothing)}})
                        Next
                    Next
                    If d.Scalar("SELECT 1 FROM sqlite_master WHERE name='__routines'") IsNot Nothing Then
                        For Each r In d.Query("SELECT name, definition FROM ""__routines"" WHERE type IN ('P','FN')").Rows
                            Try
                                Dim rt = ParseRoutine(CStr(r(1)))
                                For i = 0 To rt.Params.Count - 1
                                    Dim st = SqlType.Parse(rt.Params(i).Type)
                                    rows.Add(New Dictionary(Of String, Object) From {{"name", rt.Params(i).Name}, {"id", ObjectHash(CStr(r(0)))}, {"xtype", CLng(TypeCode(st))},
                                             {"length", CLng(TypeLength(st))}, {"colid", CLng(i + 1)}, {"colorder", CLng(i + 1)}, {"isoutparam", If(rt.Params(i).IsOutput, 1L, 0L)},
                                             {"isnullable", 1L}, {"type", CLng(TypeCode(st))}, {"xusertype", CLng(TypeCode(st))}})
                                Next
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                Case "systypes"
                    For Each t In TypeNames
                        Dim st = SqlType.Parse(t)
                        rows.Add(New Dictionary(Of String, Object) From {{"name", t}, {"xtype", CLng(TypeCode(st))}, {"status", 0L}, {"xusertype", CLng(If(t = "sysname", 256, TypeCode(st)))},
                                 {"length", CLng(If(t = "sysname", 256, TypeLength(st)))}, {"variable", If(t.Contains("var"), 1L, 0L)}, {"allownulls", 1L}, {"type", CLng(TypeCode(st))},
                                 {"uid", 4L}})
                    Next
                Case "syscomments"
                    If d.Scalar("SELECT 1 FROM sqlite_master WHERE name='__routines'") IsNot Nothing Then
                        For Each r In d.Query("SELECT name, definition FROM ""__routines""").Rows
                            rows.Add(New Dictionary(Of String, Object) From {{"id", ObjectHash(CStr(r(0)))}, {"number", 1L}, {"colid", 1L}, {"status", 0L}, {"text", r(1)}})
                        Next
                    End If
                Case "sysindexes"
                    For Each r In d.Query("SELECT name, tbl_name FROM sqlite_master WHERE type='index' AND tbl_name NOT LIKE '\_\_%' ESCAPE '\'").Rows
                        Dim iname = CStr(r(0))
                        Dim p = iname.IndexOf("__")
                        ' rows and rowcnt are always 0 and indid is always 2. Code that reads
                        ' table sizes, or looks for a table's heap or clustered row (indid 0 or
                        ' 1), finds none here.
                        rows.Add(New Dictionary(Of String, Object) From {{"id", ObjectHash(CStr(r(1)))}, {"name", If(p > 0, iname.Substring(p + 2), iname)}, {"indid", 2L}, {"rows", 0L}, {"rowcnt", 0L}})
                    Next
                Case "sysusers"
                    ' Only a dbo user is listed, whatever users the database would have in SQL
                    ' Server.
                    rows.Add(New Dictionary(Of String, Object) From {{"uid", 1L}, {"status", 0L}, {"name", "dbo"}, {"issqluser", 1L}, {"isntuser", 0L}, {"islogin", 1L}})
                Case "sysfiles"
                    rows.Add(New Dictionary(Of String, Object) From {{"fileid", 1L}, {"groupid", 1L}, {"size", 128L}, {"name", Session.Database & "_Data"}, {"filename", d.Path}})
                Case "sysprocesses"
                    ' Only the current session's row exists, unlike SQL Server, which lists every
                    ' connection.
                    rows.Add(New Dictionary(Of String, Object) From {{"spid", CLng(Session.Spid)}, {"dbid", CLng(Server.DatabaseId(Session.Database))}, {"status", "runnable"},
                             {"hostname", Session.HostName}, {"program_name", Session.AppName}, {"loginame", Session.User}, {"login_time", now}, {"last_batch", now}})
                Case "syslogins"
                    ' Only one login is listed, the server's user, shown as sysadmin with master
                    ' as its default database.
                    rows.Add(New Dictionary(Of String, Object) From {{"name", Server.User}, {"dbname", "master"}, {"sysadmin", 1L}})
            End Select
            Return rows
        End Function

        ' ------------------------------------------------------------------ RESTORE

        Private Sub ExecRestore(ByVal st As Stmt)
            Dim path = Server.MapPath(Conv.ToText(Scalar(st.Sql)))
            If Not IO.File.Exists(path) Then Throw New SqlError("Cannot open backup device '" & Conv.ToText(Scalar(st.Sql)) & "'. Operating system error 2(The system cannot find the file specified.).", 3201)
            Dim logical = IO.Path.GetFileNameWithoutExtension(path)
            Select Case st.Name2
                Case "filelistonly"
                    ' The file list is not read from the backup. Logical names come from the
                    ' backup file's name, the physical paths are made up under a fixed folder, and
                    ' the data size is the backup file's size.
                    Dim rows As New List(Of Object()) From {
                        New Object() {logical & "_Data", "C:\Data\" & logical & ".mdf", "D", "PRIMARY", CLng(New IO.FileInfo(path).Length), 35184372080640L, 1L},
                        New Object() {logical & "_Log", "C:\Data\" & logical & "_log.ldf", "L", Nothing, 1048576L, 2199023255552L, 2L}}
                    EmitTable({"LogicalName", "PhysicalName", "Type", "FileGroupName", "Size", "MaxSize", "FileId"},
                              {"nvarchar(128)", "nvarchar(260)", "char(1)", "nvarchar(128)", "numeric(20,0)", "numeric(20,0)", "bigint"}, rows)
                Case "headeronly"
                    ' BackupStartDate is the backup file's last write time, and the database name
                    ' is taken from the file name, not read from the backup header.
                    Dim rows As New List(Of Object()) From {New Object() {logical, 1L, logical, Conv.DateText(IO.File.GetLastWriteTime(path)), Server.ServerName}}
                    EmitTable({"BackupName", "BackupType", "DatabaseName", "BackupStartDate", "ServerName"}, {"nvarchar(128)", "smallint", "nvarchar(128)", "datetime", "nvarchar(128)"}, rows)
                Case "verifyonly", "labelonly"
                    ' VERIFYONLY and LABELONLY check only that the file exists and report the
                    ' backup set as valid without reading its contents, where SQL Server reads the
                    ' backup.
                    If Out IsNot Nothing AndAlso Out.W IsNot Nothing Then Out.W.Info(3262, "The backup set on file 1 is valid.")
                Case Else
                    Server.Restore(Session, st.Name, path)
            End Select
        End Sub
    End Class

End Namespace
