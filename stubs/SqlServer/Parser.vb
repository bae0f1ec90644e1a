' Stand-in for SQL Server (not a database server): parses the T-SQL that the programs send and rewrites it into SQLite
' SQL: [names], N'..', isnull/getdate/len/left/right/charindex/convert/cast and the other built-ins, "+" between strings,
' top n, aliasNm=expr in select lists, system tables, update/delete with joins, and T-SQL statements (declare, set, if,
' while, exec, create/alter/drop, backup/restore ...) into Stmt objects that the Engine runs.
Imports System.Text

Namespace SqlServerStandIn

    ''' <summary>A translated expression: SQLite text, a SQL Server type hint and the column it is built on (for typing).</summary>
    Friend Class Ex
        Public Sql As String
        Public Hint As String
        Public IsStr As Boolean
        Public IsNumLit As Boolean
        Public RefQual As String
        Public RefCol As String
        Public IsColumn As Boolean

        Public Sub New(ByVal sql As String, Optional ByVal hint As String = Nothing)
            Me.Sql = sql
            Me.Hint = hint
        End Sub
    End Class

    ''' <summary>A table name as written: database (or Nothing) and name.</summary>
    Friend Class TableName
        Public Db As String
        Public Name As String
    End Class

    Friend Class SelectInfo
        Public Sql As String
        Public Hints As New List(Of String)
        Public Names As New List(Of String)
        Public RefQuals As New List(Of String)
        Public RefCols As New List(Of String)
        Public HasStar As Boolean
        Public Into As TableName
        Public Assigns As New List(Of String)
        Public Aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    End Class

    Friend Class ParamDef
        Public Name As String
        Public Type As String
        Public DefaultSql As String
        Public HasDefault As Boolean
        Public IsOutput As Boolean
    End Class

    Friend Class ColumnDef
        Public Name As String
        Public Type As String = ""            ' SQL Server type text, "(max)" written as "(-1)"
        Public Identity As Boolean
        Public NotNull As Boolean
        Public DefaultSql As String
        Public DefaultName As String
        Public Computed As String
        Public PrimaryKey As Boolean
        Public Unique As Boolean
    End Class

    Friend Class TableDef
        Public Name As String
        Public Columns As New List(Of ColumnDef)
        Public PkName As String
        Public PkColumns As New List(Of String)
        Public Uniques As New List(Of KeyValuePair(Of String, List(Of String)))
    End Class

    ''' <summary>One T-SQL statement, ready to run.</summary>
    Friend Class Stmt
        Public Kind As String
        Public Sql As String
        Public Sel As SelectInfo
        Public Cond As String
        Public Body As Stmt
        Public ElseBody As Stmt
        Public Items As New List(Of Stmt)
        Public Name As String
        Public Name2 As String
        Public Table As TableName
        Public Columns As New List(Of String)
        Public Values As New List(Of String)
        Public Vars As New List(Of String)
        Public Types As New List(Of String)
        Public Args As New List(Of KeyValuePair(Of String, String))
        Public ArgOut As New List(Of Boolean)
        Public Def As TableDef
        Public Col As ColumnDef
        Public Text As String
        Public Options As New List(Of String)
        Public SysTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Public Attach As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Public IsRowCount As Boolean
        Public Identity As String
    End Class

    Friend Class Parser
        Private ReadOnly m_Src As String
        Private ReadOnly m_T As List(Of Token)
        Private m_I As Integer
        Private m_Db As String
        Private m_Sys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private m_Att As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Looks up a user function for inlining: returns (parameter names, body expression) or Nothing.</summary>
        Public InlineLookup As Func(Of String, KeyValuePair(Of List(Of String), String)?)
        ''' <summary>Replaces a variable reference (used for trigger bodies and inlined functions).</summary>
        Public VarMap As Dictionary(Of String, String)
        ''' <summary>Replaces a table name (inserted/deleted in triggers).</summary>
        Public TableMap As Dictionary(Of String, String)

        Private Shared ReadOnly Reserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "FROM", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT", "INTO", "ON", "JOIN", "INNER", "LEFT", "RIGHT",
            "FULL", "OUTER", "CROSS", "AS", "AND", "OR", "NOT", "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "VALUES", "BEGIN", "END",
            "IF", "ELSE", "WHILE", "RETURN", "DECLARE", "EXEC", "EXECUTE", "CREATE", "ALTER", "DROP", "USE", "PRINT", "GO", "WITH", "OPTION",
            "FOR", "WHEN", "THEN", "CASE", "IS", "NULL", "LIKE", "IN", "BETWEEN", "EXISTS", "TOP", "DISTINCT", "ALL", "BY", "ASC", "DESC",
            "COMMIT", "ROLLBACK", "SAVE", "TRUNCATE", "BACKUP", "RESTORE", "GRANT", "REVOKE", "DENY", "RAISERROR", "BREAK", "CONTINUE",
            "GOTO", "WAITFOR", "DBCC", "CHECKPOINT", "COLLATE", "ESCAPE", "OUTPUT", "OUT", "OPEN", "FETCH", "CLOSE", "DEALLOCATE", "APPLY",
            "PIVOT", "UNPIVOT", "COMPUTE", "BROWSE"}

        Public Sub New(ByVal src As String, ByVal currentDb As String)
            m_Src = src
            m_T = Lexer.Tokenize(src)
            m_Db = currentDb
        End Sub

        ' ------------------------------------------------------------------ token helpers

        Private ReadOnly Property Tok As Token
            Get
                Return m_T(m_I)
            End Get
        End Property

        Private Function Peek(ByVal k As Integer) As Token
            Return m_T(Math.Min(m_I + k, m_T.Count - 1))
        End Function

        Private Function [Next]() As Token
            Dim t = m_T(m_I)
            If m_I < m_T.Count - 1 Then m_I += 1
            Return t
        End Function

        Private Function Kw(ByVal word As String) As Boolean
            Return Tok.IsKw(word)
        End Function

        Private Function AcceptKw(ByVal word As String) As Boolean
            If Tok.IsKw(word) Then [Next]() : Return True
            Return False
        End Function

        Private Sub ExpectKw(ByVal word As String)
            If Not AcceptKw(word) Then Throw Syntax()
        End Sub

        Private Function Op(ByVal s As String) As Boolean
            Return Tok.IsOp(s)
        End Function

        Private Function AcceptOp(ByVal s As String) As Boolean
            If Tok.IsOp(s) Then [Next]() : Return True
            Return False
        End Function

        Private Sub ExpectOp(ByVal s As String)
            If Not AcceptOp(s) Then Throw Syntax()
        End Sub

        Private Function Syntax() As SqlError
            If Tok.Kind = TK.EOF Then Return New SqlError("Incorrect syntax near the end of the statement.", 102, 15)
            Return New SqlError("Incorrect syntax near '" & Tok.Text & "'.", 102, 15)
        End Function

        Public ReadOnly Property AtEnd As Boolean
            Get
                Return Tok.Kind = TK.EOF
            End Get
        End Property

        ' Identifiers go to SQLite in back-quotes: a double-quoted name of a column that doesn't exist would be
        ' taken as a string literal instead of failing as SQL Server does.
        Public Shared Function Q(ByVal name As String) As String
            Return "`" & name.Replace("`", "``") & "`"
        End Function

        Public Shared Function Lit(ByVal s As String) As String
            Return "'" & s.Replace("'", "''") & "'"
        End Function

        Private Function Name() As String
            If Not Tok.IsName Then Throw Syntax()
            Return [Next]().Text
        End Function

        ''' <summary>A dotted name (db.schema.name, db..name, schema.name, name) as its parts, empty parts kept.</summary>
        Private Function DottedName() As List(Of String)
            Dim parts As New List(Of String)
            parts.Add(Name())
            While Op(".")
                [Next]()
                If Op(".") Then
                    parts.Add("")
                    Continue While
                End If
                parts.Add(Name())
            End While
            Return parts
        End Function

        Private Function ToTableName(ByVal parts As List(Of String)) As TableName
            Dim t As New TableName With {.Name = parts(parts.Count - 1)}
            If parts.Count >= 3 Then t.Db = parts(parts.Count - 3)
            If t.Db = "" Then t.Db = Nothing
            Return t
        End Function

        ' ------------------------------------------------------------------ batch and statements

        Public Function ParseBatch() As List(Of Stmt)
            Dim list As New List(Of Stmt)
            Dim first = True
            While Not AtEnd
                If AcceptOp(";") Then Continue While
                ' A batch may start with a procedure name and no EXEC.
                If first AndAlso Tok.IsName AndAlso (Tok.Kind = TK.QIdent OrElse Not IsStatementStart(Tok)) Then
                    list.Add(ParseExec(False))
                Else
                    list.Add(ParseStatement())
                End If
                first = False
            End While
            Return list
        End Function

        Private Shared ReadOnly StartWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "DECLARE", "IF", "WHILE", "BEGIN", "RETURN", "PRINT", "EXEC", "EXECUTE", "CREATE",
            "ALTER", "DROP", "USE", "TRUNCATE", "BACKUP", "RESTORE", "COMMIT", "ROLLBACK", "SAVE", "GRANT", "REVOKE", "DENY", "RAISERROR",
            "BREAK", "CONTINUE", "WAITFOR", "DBCC", "CHECKPOINT", "OPEN", "FETCH", "CLOSE", "DEALLOCATE", "WITH", "SETUSER", "GOTO", "KILL",
            "RECONFIGURE", "SHUTDOWN"}

        Private Shared Function IsStatementStart(ByVal t As Token) As Boolean
            Return t.Kind = TK.Ident AndAlso StartWords.Contains(t.Text)
        End Function

        Public Function ParseStatement() As Stmt
            Dim outerSys = m_Sys, outerAtt = m_Att
            m_Sys = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            m_Att = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim st = ParseStatementCore()
            st.SysTables.UnionWith(m_Sys)
            st.Attach.UnionWith(m_Att)
            outerSys.UnionWith(m_Sys)
            outerAtt.UnionWith(m_Att)
            m_Sys = outerSys
            m_Att = outerAtt
            AcceptOp(";")
            Return st
        End Function

        Private Function ParseStatementCore() As Stmt
            Dim t = Tok
            If t.Kind = TK.Op AndAlso t.Text = "(" Then
                ' (select ...) union ... at statement level
                Return SelectStmt()
            End If
            If t.Kind <> TK.Ident Then Throw Syntax()
            Select Case t.Text.ToUpperInvariant()
                Case "SELECT" : Return SelectStmt()
                Case "WITH" : Throw New SqlError("Common table expressions are not supported by the stand-in.", 102, 15)
                Case "INSERT" : Return ParseInsert()
                Case "UPDATE" : Return ParseUpdate()
                Case "DELETE" : Return ParseDelete()
                Case "BEGIN"
                    [Next]()
                    ' BEGIN DISTRIBUTED TRAN gives the same begintran statement as a local
                    ' transaction, and nothing marks it as distributed.
                    If AcceptKw("TRAN") OrElse AcceptKw("TRANSACTION") OrElse AcceptKw("DISTRIBUTED") Then
                        AcceptKw("TRAN") : AcceptKw("TRANSACTION")
                        Dim s As New Stmt With {.Kind = "begintran"}
                        If (Tok.IsName AndAlso Not IsStatementStart(Tok) AndAlso Not Kw("END")) OrElse Tok.Kind = TK.Var Then s.Name = [Next]().Text
                        Return s
                    End If
                    If AcceptKw("TRY") Then Throw New SqlError("TRY...CATCH is not supported by the stand-in.", 102, 15)
                    Dim b As New Stmt With {.Kind = "block"}
                    While Not Kw("END")
                        If AtEnd Then Throw Syntax()
                        If AcceptOp(";") Then Continue While
                        b.Items.Add(ParseStatement())
                    End While
                    [Next]()
                    Return b
                Case "COMMIT", "ROLLBACK"
                    [Next]()
                    Dim s As New Stmt With {.Kind = t.Text.ToLowerInvariant()}
                    If AcceptKw("TRAN") OrElse AcceptKw("TRANSACTION") OrElse AcceptKw("WORK") Then
                        If Tok.IsName AndAlso Not IsStatementStart(Tok) AndAlso Not Kw("END") AndAlso Not Kw("ELSE") OrElse Tok.Kind = TK.Var Then s.Name = [Next]().Text
                    End If
                    Return s
                Case "SAVE"
                    [Next]()
                    If Not (AcceptKw("TRAN") OrElse AcceptKw("TRANSACTION")) Then Throw Syntax()
                    Return New Stmt With {.Kind = "save", .Name = [Next]().Text}
                Case "SET" : Return ParseSet()
                Case "DECLARE" : Return ParseDeclare()
                Case "IF"
                    [Next]()
                    Dim s As New Stmt With {.Kind = "if"}
                    s.Cond = Expr().Sql
                    s.Body = ParseStatement()
                    If AcceptKw("ELSE") Then s.ElseBody = ParseStatement()
                    Return s
                Case "WHILE"
                    [Next]()
                    Dim s As New Stmt With {.Kind = "while"}
                    s.Cond = Expr().Sql
                    s.Body = ParseStatement()
                    Return s
                Case "BREAK", "CONTINUE"
                    [Next]()
                    Return New Stmt With {.Kind = t.Text.ToLowerInvariant()}
                Case "RETURN"
                    [Next]()
                    Dim s As New Stmt With {.Kind = "return"}
                    If Not AtEnd AndAlso Not IsStatementStart(Tok) AndAlso Not Kw("END") AndAlso Not Kw("ELSE") AndAlso Not Op(";") Then s.Sql = Expr().Sql
                    Return s
                Case "PRINT"
                    [Next]()
                    Return New Stmt With {.Kind = "print", .Sql = Expr().Sql}
                Case "RAISERROR"
                    [Next]()
                    Dim s As New Stmt With {.Kind = "raiserror"}
                    Dim paren = AcceptOp("(")
                    s.Values.Add(Expr().Sql)
                    While AcceptOp(",")
                        s.Values.Add(Expr().Sql)
                    End While
                    If paren Then ExpectOp(")")
                    ' The WITH options (LOG, NOWAIT, SETERROR) are read and dropped, so none of
                    ' their effects in SQL Server reach the statement.
                    If AcceptKw("WITH") Then
                        Name()
                        While AcceptOp(",")
                            Name()
                        End While
                    End If
                    Return s
                Case "EXEC", "EXECUTE"
                    [Next]()
                    Return ParseExec(True)
                Case "USE"
                    [Next]()
                    Dim s As New Stmt With {.Kind = "use", .Name = Name()}
                    m_Db = s.Name
                    Return s
                Case "CREATE" : Return ParseCreate(False)
                Case "ALTER"
                    If Peek(1).IsKw("TABLE") Then Return ParseAlterTable()
                    ' ALTER DATABASE becomes a noop statement, whereas SQL Server applies the
                    ' change.
                    If Peek(1).IsKw("DATABASE") Then SkipStatement() : Return New Stmt With {.Kind = "noop"}
                    Return ParseCreate(True)
                Case "DROP" : Return ParseDrop()
                Case "TRUNCATE"
                    [Next]()
                    ExpectKw("TABLE")
                    Dim tn = ToTableName(DottedName())
                    Return New Stmt With {.Kind = "truncate", .Table = tn, .Sql = "DELETE FROM " & TableSql(tn)}
                Case "BACKUP" : Return ParseBackupRestore()
                Case "RESTORE" : Return ParseBackupRestore()
                Case "GRANT", "REVOKE", "DENY", "DBCC", "CHECKPOINT", "WAITFOR", "SETUSER", "KILL", "RECONFIGURE"
                    ' These statements become noop. No permission is granted or denied, DBCC runs
                    ' no check, and WAITFOR yields nothing to wait on, while SQL Server carries
                    ' each of them out.
                    SkipStatement()
                    Return New Stmt With {.Kind = "noop"}
                Case Else
                    Throw Syntax()
            End Select
        End Function

        ''' <summary>Skips tokens up to the next statement keyword (for statements the stand-in accepts and ignores).</summary>
        Private Sub SkipStatement()
            [Next]()
            Dim depth = 0
            While Not AtEnd
                If Op("(") Then depth += 1
                If Op(")") Then depth -= 1
                If depth = 0 AndAlso (Op(";") OrElse (IsStatementStart(Tok) AndAlso Not Kw("WITH") AndAlso Not Kw("SET"))) Then Exit While
                [Next]()
            End While
        End Sub

        Private Function SelectStmt() As Stmt
            Dim sel = ParseSelect(True)
            Return New Stmt With {.Kind = "select", .Sel = sel, .Sql = sel.Sql}
        End Function

        ' ------------------------------------------------------------------ SET / DECLARE

        Private Function ParseSet() As Stmt
            [Next]()
            If Tok.Kind = TK.Var Then
                Dim s As New Stmt With {.Kind = "set"}
                s.Name = [Next]().Text
                Dim opText = Tok.Text
                If Op("=") OrElse Op("+=") OrElse Op("-=") OrElse Op("*=") OrElse Op("/=") Then
                    [Next]()
                Else
                    Throw Syntax()
                End If
                Dim e = Expr()
                If opText = "+=" Then
                    s.Sql = "tsql_add(" & VarRef(s.Name) & "," & e.Sql & ")"
                ElseIf opText.Length = 2 Then
                    s.Sql = "(" & VarRef(s.Name) & opText(0) & e.Sql & ")"
                Else
                    s.Sql = e.Sql
                End If
                Return s
            End If
            ' SET option ON|OFF and friends
            Dim o As New Stmt With {.Kind = "setopt"}
            Dim words As New List(Of String)
            While Not AtEnd AndAlso Not Op(";")
                If words.Count > 0 AndAlso IsStatementStart(Tok) AndAlso Not Kw("SET") Then Exit While
                If words.Count > 0 AndAlso (Kw("ON") OrElse Kw("OFF")) Then
                    words.Add([Next]().Text.ToUpperInvariant())
                    Exit While
                End If
                If Tok.Kind = TK.Num OrElse Tok.Kind = TK.Var Then
                    words.Add([Next]().Text)
                    If words(0).Equals("ROWCOUNT", StringComparison.OrdinalIgnoreCase) OrElse words(0).Equals("TEXTSIZE", StringComparison.OrdinalIgnoreCase) OrElse words(0).Equals("LOCK_TIMEOUT", StringComparison.OrdinalIgnoreCase) Then Exit While
                    Continue While
                End If
                If Op(",") Then [Next]() : Continue While
                words.Add([Next]().Text.ToUpperInvariant())
                If words(0) = "DATEFORMAT" OrElse words(0) = "LANGUAGE" OrElse words(0) = "DATEFIRST" OrElse words(0) = "DEADLOCK_PRIORITY" Then
                    If words.Count = 2 Then Exit While
                End If
                If words(0) = "TRANSACTION" AndAlso words.Count >= 4 AndAlso (words.Last() = "COMMITTED" OrElse words.Last() = "UNCOMMITTED" OrElse words.Last() = "READ" AndAlso words.Count = 5 OrElse words.Last() = "SERIALIZABLE" OrElse words.Last() = "SNAPSHOT") Then
                    If Not (words.Last() = "REPEATABLE") Then Exit While
                End If
            End While
            o.Options = words
            Return o
        End Function

        Private Function ParseDeclare() As Stmt
            [Next]()
            Dim s As New Stmt With {.Kind = "declare"}
            Do
                If Tok.Kind <> TK.Var Then Throw Syntax()
                Dim v = [Next]().Text
                AcceptKw("AS")
                If Kw("TABLE") OrElse Kw("CURSOR") Then Throw New SqlError("Table variables and cursors are not supported by the stand-in.", 102, 15)
                Dim ty = TypeName()
                s.Vars.Add(v)
                s.Types.Add(ty)
                If AcceptOp("=") Then
                    s.Values.Add(Expr().Sql)
                Else
                    s.Values.Add(Nothing)
                End If
            Loop While AcceptOp(",")
            Return s
        End Function

        ''' <summary>A type name: name [(n|max[, m])]; "max" is written as -1.</summary>
        Private Function TypeName() As String
            Dim parts = DottedName()
            Dim n = parts(parts.Count - 1)
            If n.Equals("double", StringComparison.OrdinalIgnoreCase) AndAlso Kw("PRECISION") Then [Next]()
            If (n.Equals("national", StringComparison.OrdinalIgnoreCase) OrElse n.Equals("char", StringComparison.OrdinalIgnoreCase) OrElse n.Equals("character", StringComparison.OrdinalIgnoreCase)) AndAlso (Kw("VARYING") OrElse Kw("CHAR") OrElse Kw("CHARACTER")) Then
                While Kw("VARYING") OrElse Kw("CHAR") OrElse Kw("CHARACTER")
                    [Next]()
                End While
                ' Every spelling that reaches here becomes nvarchar. That includes CHAR VARYING
                ' and CHARACTER VARYING, which SQL Server maps to varchar, and NATIONAL CHAR or
                ' NATIONAL CHARACTER without VARYING, which SQL Server maps to nchar.
                n = "nvarchar"
            End If
            If Op("(") Then
                [Next]()
                ' "(-1)" is max as a stored definition writes it back
                Dim a = If(AcceptKw("MAX"), "-1", If(AcceptOp("-"), "-" & [Next]().Text, [Next]().Text))
                If AcceptOp(",") Then a &= "," & [Next]().Text
                ExpectOp(")")
                n &= "(" & a & ")"
            End If
            Return n.ToLowerInvariant()
        End Function

        ' ------------------------------------------------------------------ EXEC

        Private Function ParseExec(ByVal hadKeyword As Boolean) As Stmt
            Dim s As New Stmt With {.Kind = "exec"}
            If Op("(") Then
                ' EXEC ('dynamic sql' + @x)
                [Next]()
                Dim e = Expr()
                While AcceptOp(",")
                    e = New Ex("tsql_add(" & e.Sql & "," & Expr().Sql & ")")
                End While
                ExpectOp(")")
                s.Kind = "execsql"
                s.Sql = e.Sql
                Return s
            End If
            If Tok.Kind = TK.Var AndAlso Peek(1).IsOp("=") Then
                s.Name2 = [Next]().Text
                [Next]()
            End If
            If Tok.Kind = TK.Var Then
                ' EXEC @procname or EXEC @sql (treated as a procedure name held in a variable)
                s.Kind = "execvar"
                s.Sql = VarRef([Next]().Text)
            Else
                Dim parts = DottedName()
                s.Name = parts(parts.Count - 1)
                If parts.Count >= 3 AndAlso parts(parts.Count - 3) <> "" Then s.Text = parts(parts.Count - 3)
            End If
            If Op(";") OrElse AtEnd OrElse (IsStatementStart(Tok) AndAlso Not Peek(1).IsOp("=")) OrElse Kw("END") OrElse Kw("ELSE") Then Return s
            Do
                Dim pname As String = Nothing
                If Tok.Kind = TK.Var AndAlso Peek(1).IsOp("=") Then
                    pname = [Next]().Text
                    [Next]()
                End If
                Dim v As String
                If AcceptKw("DEFAULT") Then
                    v = Nothing
                Else
                    v = Expr().Sql
                End If
                Dim isOut = AcceptKw("OUTPUT") OrElse AcceptKw("OUT")
                s.Args.Add(New KeyValuePair(Of String, String)(pname, v))
                s.ArgOut.Add(isOut)
                ' The variable that receives an OUTPUT value.
                s.Vars.Add(If(isOut, m_T(m_I - 2).Text, Nothing))
            Loop While AcceptOp(",")
            If AcceptKw("WITH") Then AcceptKw("RECOMPILE")
            Return s
        End Function

        ' ------------------------------------------------------------------ expressions

        Public Function Expr() As Ex
            Return OrExpr()
        End Function

        Private Function OrExpr() As Ex
            Dim l = AndExpr()
            While Kw("OR")
                [Next]()
                Dim r = AndExpr()
                l = New Ex("(" & l.Sql & " OR " & r.Sql & ")", "bit")
            End While
            Return l
        End Function

        Private Function AndExpr() As Ex
            Dim l = NotExpr()
            While Kw("AND")
                [Next]()
                Dim r = NotExpr()
                l = New Ex("(" & l.Sql & " AND " & r.Sql & ")", "bit")
            End While
            Return l
        End Function

        Private Function NotExpr() As Ex
            If Kw("NOT") Then
                [Next]()
                Return New Ex("(NOT " & NotExpr().Sql & ")", "bit")
            End If
            Return Predicate()
        End Function

        Private Function Predicate() As Ex
            If Kw("EXISTS") Then
                [Next]()
                ExpectOp("(")
                Dim sel = ParseSelect(False)
                ExpectOp(")")
                Return New Ex("EXISTS (" & sel.Sql & ")", "bit")
            End If
            Dim l = Additive()
            Dim negate = False
            If Kw("NOT") AndAlso (Peek(1).IsKw("LIKE") OrElse Peek(1).IsKw("IN") OrElse Peek(1).IsKw("BETWEEN")) Then
                [Next]()
                negate = True
            End If
            Dim nt = If(negate, "NOT ", "")
            If Tok.Kind = TK.Op Then
                Dim o = Tok.Text
                Select Case o
                    Case "=", "<>", "!=", "<", ">", "<=", ">=", "!<", "!>"
                        [Next]()
                        If Kw("ALL") OrElse Kw("ANY") OrElse Kw("SOME") Then
                            Dim quant = [Next]().Text.ToUpperInvariant()
                            ExpectOp("(")
                            Dim sel = ParseSelect(False)
                            ExpectOp(")")
                            Dim agg = If((o = ">" OrElse o = ">=" OrElse o = "!<") Xor quant = "ALL", "MIN", "MAX")
                            If o = "=" AndAlso quant <> "ALL" Then Return New Ex("(" & l.Sql & " IN (" & sel.Sql & "))", "bit")
                            If o = "<>" OrElse o = "!=" Then Return New Ex("(" & l.Sql & If(quant = "ALL", " NOT IN (", " IN (") & sel.Sql & "))", "bit")
                            Return New Ex("(" & l.Sql & " " & o & " (SELECT " & agg & "(x) FROM (" & sel.Sql & ") AS q(x)))", "bit")
                        End If
                        Dim r = Additive()
                        Dim so = If(o = "!=", "<>", If(o = "!<", ">=", If(o = "!>", "<=", o)))
                        ' A text against a number is converted to the number (T-SQL type precedence); an expression on a column
                        ' (isnull(intcol,'')) has no column affinity in SQLite, so the text is converted by the value's type.
                        If r.IsStr AndAlso l.RefCol IsNot Nothing AndAlso Not l.IsColumn AndAlso Not l.IsStr Then r = New Ex("tsql_astypeof(" & r.Sql & "," & l.Sql & ")")
                        If l.IsStr AndAlso r.RefCol IsNot Nothing AndAlso Not r.IsColumn AndAlso Not r.IsStr Then l = New Ex("tsql_astypeof(" & l.Sql & "," & r.Sql & ")")
                        Return New Ex("(" & l.Sql & " " & so & " " & r.Sql & ")", "bit")
                End Select
            End If
            If Kw("LIKE") Then
                [Next]()
                Dim p = Additive()
                Dim esc = ""
                If AcceptKw("ESCAPE") Then esc = " ESCAPE " & Additive().Sql
                If p.IsStr AndAlso p.Sql.Contains("[") AndAlso esc = "" Then
                    Return New Ex("(" & nt & "tsql_regexp_like(" & l.Sql & "," & p.Sql & ",0))", "bit")
                End If
                Return New Ex("(" & l.Sql & " " & nt & "LIKE " & p.Sql & esc & ")", "bit")
            End If
            If Kw("IN") Then
                [Next]()
                ExpectOp("(")
                If Kw("SELECT") Then
                    Dim sel = ParseSelect(False)
                    ExpectOp(")")
                    Return New Ex("(" & l.Sql & " " & nt & "IN (" & sel.Sql & "))", "bit")
                End If
                Dim items As New List(Of String)
                If Not Op(")") Then
                    Do
                        items.Add(Expr().Sql)
                    Loop While AcceptOp(",")
                End If
                ExpectOp(")")
                Return New Ex("(" & l.Sql & " " & nt & "IN (" & String.Join(",", items) & "))", "bit")
            End If
            If Kw("BETWEEN") Then
                [Next]()
                Dim a = Additive()
                ExpectKw("AND")
                Dim b = Additive()
                Return New Ex("(" & l.Sql & " " & nt & "BETWEEN " & a.Sql & " AND " & b.Sql & ")", "bit")
            End If
            If Kw("IS") Then
                [Next]()
                Dim n = AcceptKw("NOT")
                ExpectKw("NULL")
                Return New Ex("(" & l.Sql & If(n, " IS NOT NULL)", " IS NULL)"), "bit")
            End If
            Return l
        End Function

        Private Shared Function IsTextHint(ByVal h As String) As Boolean
            If h Is Nothing Then Return False
            Return SqlType.Parse(h).IsText
        End Function

        Private Shared Function IsNumHint(ByVal h As String) As Boolean
            If h Is Nothing Then Return False
            Return SqlType.Parse(h).IsNumeric
        End Function

        ''' <summary>The type of an arithmetic result: int when both sides are integers, else left to the values.</summary>
        Private Shared Function ArithHint(ByVal l As Ex, ByVal r As Ex) As String
            Dim isInt = Function(h As String) h IsNot Nothing AndAlso SqlType.Parse(h).Base.EndsWith("int")
            If isInt(l.Hint) AndAlso isInt(r.Hint) Then Return "int"
            If l.Hint IsNot Nothing AndAlso r.Hint IsNot Nothing AndAlso SqlType.Parse(l.Hint).Base = SqlType.Parse(r.Hint).Base Then Return l.Hint
            Return Nothing
        End Function

        Private Function Additive() As Ex
            Dim l = Multiplicative()
            While Tok.Kind = TK.Op AndAlso (Tok.Text = "+" OrElse Tok.Text = "-" OrElse Tok.Text = "&" OrElse Tok.Text = "|" OrElse Tok.Text = "^" OrElse Tok.Text = "||")
                Dim o = [Next]().Text
                Dim r = Multiplicative()
                If o = "+" Then
                    If l.IsStr OrElse r.IsStr OrElse IsTextHint(l.Hint) AndAlso Not IsNumHint(r.Hint) OrElse IsTextHint(r.Hint) AndAlso Not IsNumHint(l.Hint) Then
                        l = New Ex("(" & l.Sql & " || " & r.Sql & ")", "nvarchar") With {.IsStr = True}
                    ElseIf (l.IsNumLit OrElse IsNumHint(l.Hint)) AndAlso (r.IsNumLit OrElse IsNumHint(r.Hint)) Then
                        l = New Ex("(" & l.Sql & " + " & r.Sql & ")", ArithHint(l, r))
                    Else
                        l = New Ex("tsql_add(" & l.Sql & "," & r.Sql & ")")
                    End If
                ElseIf o = "||" Then
                    l = New Ex("(" & l.Sql & " || " & r.Sql & ")", "nvarchar")
                ElseIf o = "^" Then
                    l = New Ex("((" & l.Sql & " | " & r.Sql & ") - (" & l.Sql & " & " & r.Sql & "))", "int")
                Else
                    l = New Ex("(" & l.Sql & " " & o & " " & r.Sql & ")", If(o = "-", ArithHint(l, r), "int"))
                End If
            End While
            Return l
        End Function

        Private Function Multiplicative() As Ex
            Dim l = Unary()
            While Tok.Kind = TK.Op AndAlso (Tok.Text = "*" OrElse Tok.Text = "/" OrElse Tok.Text = "%")
                Dim o = [Next]().Text
                Dim r = Unary()
                l = New Ex("(" & l.Sql & " " & o & " " & r.Sql & ")", ArithHint(l, r))
            End While
            Return l
        End Function

        Private Function Unary() As Ex
            If Op("-") Then
                [Next]()
                Dim e = Unary()
                Return New Ex("(-" & e.Sql & ")", e.Hint) With {.IsNumLit = e.IsNumLit}
            End If
            If Op("+") Then [Next]() : Return Unary()
            If Op("~") Then
                [Next]()
                Dim e = Unary()
                Return New Ex("(~" & e.Sql & ")", "int")
            End If
            Dim p = Primary()
            ' expr COLLATE name
            If Kw("COLLATE") Then
                [Next]()
                ' The collation name is read and dropped, so comparisons and sorting do not follow
                ' the collation SQL Server would apply to the expression.
                Name()
            End If
            Return p
        End Function

        Public Function VarRef(ByVal v As String) As String
            Dim key = v.ToLowerInvariant()
            If VarMap IsNot Nothing AndAlso VarMap.ContainsKey(key) Then Return VarMap(key)
            Return key
        End Function

        Private Function Primary() As Ex
            Dim t = Tok
            Select Case t.Kind
                Case TK.Num
                    [Next]()
                    Return New Ex(t.Text, If(t.Text.Contains(".") OrElse t.Text.Contains("e") OrElse t.Text.Contains("E"), Nothing, "int")) With {.IsNumLit = True}
                Case TK.Str
                    [Next]()
                    Return New Ex(Lit(t.Text), "varchar") With {.IsStr = True}
                Case TK.Bin
                    [Next]()
                    Return New Ex("X'" & If(t.Text.Length Mod 2 = 1, "0", "") & t.Text & "'", "varbinary")
                Case TK.Var
                    [Next]()
                    Return New Ex(VarRef(t.Text))
                Case TK.SysVar
                    [Next]()
                    Dim n = t.Text.Substring(2).ToLowerInvariant()
                    Select Case n
                        Case "identity", "rowcount", "error", "trancount", "spid", "fetch_status", "servername", "version", "language", "procid", "langid", "nestlevel", "servicename", "dbts", "max_connections", "microsoftversion", "options", "textsize", "datefirst", "lock_timeout"
                            Return New Ex("@sys_" & n, If(n = "servername" OrElse n = "version" OrElse n = "language" OrElse n = "servicename", "nvarchar", "int"))
                        Case Else
                            ' Any @@ name outside the list above raises error 137, SQL Server's
                            ' undeclared-variable error, even for names such as @@CPU_BUSY and
                            ' @@CONNECTIONS that SQL Server defines.
                            Throw New SqlError("Must declare the scalar variable """ & t.Text & """.", 137, 15)
                    End Select
                Case TK.Op
                    If t.Text = "(" Then
                        [Next]()
                        If Kw("SELECT") Then
                            Dim sel = ParseSelect(False)
                            ExpectOp(")")
                            Dim e = New Ex("(" & sel.Sql & ")", If(sel.Hints.Count = 1, sel.Hints(0), Nothing))
                            If sel.RefCols.Count = 1 Then
                                ' A scalar subquery over one column keeps that column's type when it is a plain table column.
                                e.RefCol = sel.RefCols(0)
                                e.RefQual = If(sel.RefQuals(0) IsNot Nothing AndAlso sel.Aliases.ContainsKey(sel.RefQuals(0)), sel.Aliases(sel.RefQuals(0)), If(sel.Aliases.Count = 1, sel.Aliases.Values.First(), Nothing))
                                If e.RefQual IsNot Nothing Then e.RefQual = "=" & e.RefQual
                            End If
                            Return e
                        End If
                        Dim inner = Expr()
                        ExpectOp(")")
                        Return New Ex("(" & inner.Sql & ")", inner.Hint) With {.IsStr = inner.IsStr, .IsNumLit = inner.IsNumLit, .RefCol = inner.RefCol, .RefQual = inner.RefQual}
                    End If
                    If t.Text = "*" Then
                        [Next]()
                        Return New Ex("*")
                    End If
                    Throw Syntax()
                Case TK.Ident, TK.QIdent
                    If t.Kind = TK.Ident Then
                        Select Case t.Text.ToUpperInvariant()
                            Case "NULL" : [Next]() : Return New Ex("NULL")
                            Case "CASE" : Return CaseExpr()
                            Case "CURRENT_TIMESTAMP" : [Next]() : Return New Ex("tsql_getdate()", "datetime")
                            ' These four give the fixed text 'dbo', whereas SQL Server returns the
                            ' current database user or, for SYSTEM_USER, the login name.
                            Case "CURRENT_USER", "SESSION_USER", "SYSTEM_USER", "USER" : [Next]() : Return New Ex("'dbo'", "nvarchar")
                            Case "CAST"
                                If Peek(1).IsOp("(") Then
                                    [Next]() : [Next]()
                                    Dim e = Expr()
                                    ExpectKw("AS")
                                    Dim ty = TypeName()
                                    ExpectOp(")")
                                    Return New Ex("tsql_convert(" & Lit(ty) & "," & e.Sql & ")", ty)
                                End If
                            Case "CONVERT"
                                If Peek(1).IsOp("(") Then
                                    [Next]() : [Next]()
                                    Dim ty = TypeName()
                                    ExpectOp(",")
                                    Dim e = Expr()
                                    Dim style = ""
                                    If AcceptOp(",") Then style = "," & Expr().Sql
                                    ExpectOp(")")
                                    Return New Ex("tsql_convert(" & Lit(ty) & "," & e.Sql & style & ")", ty)
                                End If
                        End Select
                    End If
                    Dim parts = DottedName()
                    If Op("(") Then Return FunctionCall(parts)
                    ' column reference
                    Dim sb As New StringBuilder
                    Dim first = True
                    Dim qual As String = Nothing
                    If parts.Count >= 2 Then qual = parts(parts.Count - 2)
                    Dim shown = If(parts.Count > 2, parts.Skip(parts.Count - 2).ToList(), parts)
                    For Each p In shown
                        If Not first Then sb.Append(".")
                        sb.Append(Q(p))
                        first = False
                    Next
                    Return New Ex(sb.ToString()) With {.IsColumn = True, .RefQual = qual, .RefCol = parts(parts.Count - 1)}
            End Select
            Throw Syntax()
        End Function

        Private Function CaseExpr() As Ex
            [Next]()
            Dim sb As New StringBuilder("CASE")
            Dim hint As String = Nothing
            Dim isStr = False
            If Not Kw("WHEN") Then sb.Append(" ").Append(Expr().Sql)
            Dim refQual As String = Nothing, refCol As String = Nothing
            While AcceptKw("WHEN")
                sb.Append(" WHEN ").Append(Expr().Sql)
                ExpectKw("THEN")
                Dim e = Expr()
                sb.Append(" THEN ").Append(e.Sql)
                If hint Is Nothing Then hint = e.Hint
                If e.IsStr Then isStr = True
                If refCol Is Nothing Then refCol = e.RefCol : refQual = e.RefQual
            End While
            If AcceptKw("ELSE") Then
                Dim e = Expr()
                sb.Append(" ELSE ").Append(e.Sql)
                If hint Is Nothing Then hint = e.Hint
                If refCol Is Nothing Then refCol = e.RefCol : refQual = e.RefQual
            End If
            ExpectKw("END")
            sb.Append(" END")
            Return New Ex(sb.ToString(), hint) With {.RefCol = If(hint Is Nothing, refCol, Nothing), .RefQual = refQual}
        End Function

        Private Function Args() As List(Of Ex)
            Dim list As New List(Of Ex)
            ExpectOp("(")
            If AcceptOp(")") Then Return list
            Do
                list.Add(Expr())
            Loop While AcceptOp(",")
            ExpectOp(")")
            Return list
        End Function

        Private Function Call1(ByVal fn As String, ByVal a As List(Of Ex), ByVal hint As String) As Ex
            Return New Ex(fn & "(" & String.Join(",", a.Select(Function(x) x.Sql)) & ")", hint)
        End Function

        Private Function FunctionCall(ByVal parts As List(Of String)) As Ex
            Dim fname = parts(parts.Count - 1)
            Dim up = fname.ToUpperInvariant()
            If parts.Count = 1 Then
                Select Case up
                    ' COUNT_BIG gets the same int hint as COUNT, whereas SQL Server types its
                    ' result as bigint.
                    Case "COUNT", "COUNT_BIG"
                        [Next]()
                        If AcceptOp("*") Then
                            ExpectOp(")")
                            Return New Ex("count(*)", "int")
                        End If
                        Dim d = If(AcceptKw("DISTINCT"), "DISTINCT ", "")
                        AcceptKw("ALL")
                        Dim e = Expr()
                        ExpectOp(")")
                        Return New Ex("count(" & d & e.Sql & ")", "int")
                    Case "SUM", "AVG", "MIN", "MAX"
                        [Next]()
                        Dim d = If(AcceptKw("DISTINCT"), "DISTINCT ", "")
                        AcceptKw("ALL")
                        Dim e = Expr()
                        ExpectOp(")")
                        Dim r = New Ex(up.ToLowerInvariant() & "(" & d & e.Sql & ")", e.Hint) With {.RefCol = e.RefCol, .RefQual = e.RefQual}
                        If up = "AVG" AndAlso e.Hint IsNot Nothing AndAlso SqlType.Parse(e.Hint).Base.EndsWith("int") Then r.Sql = "CAST(avg(" & d & e.Sql & ") AS INTEGER)"
                        Return r
                    Case "DATEADD", "DATEDIFF", "DATEPART", "DATENAME"
                        [Next]()
                        Dim part = If(Tok.Kind = TK.Str, Tok.Text, Tok.Text)
                        [Next]()
                        Dim a As New List(Of Ex) From {New Ex(Lit(part))}
                        While AcceptOp(",")
                            a.Add(Expr())
                        End While
                        ExpectOp(")")
                        Dim h = If(up = "DATEADD", "datetime", If(up = "DATENAME", "nvarchar", "int"))
                        Return Call1("tsql_" & up.ToLowerInvariant(), a, h)
                End Select
            End If
            Dim args = Me.Args()
            If parts.Count = 1 OrElse (parts.Count = 2 AndAlso parts(0).Equals("sys", StringComparison.OrdinalIgnoreCase)) Then
                Select Case up
                    Case "ISNULL"
                        If args.Count <> 2 Then Throw New SqlError("The isnull function requires 2 argument(s).", 174, 15)
                        Return New Ex("ifnull(" & args(0).Sql & "," & args(1).Sql & ")", If(args(0).Hint, If(args(0).RefCol Is Nothing, args(1).Hint, Nothing))) With {.RefCol = args(0).RefCol, .RefQual = args(0).RefQual, .IsStr = args(0).IsStr}
                    Case "COALESCE"
                        Return New Ex("coalesce(" & String.Join(",", args.Select(Function(x) x.Sql)) & If(args.Count = 1, ",NULL", "") & ")", args(0).Hint) With {.RefCol = args(0).RefCol, .RefQual = args(0).RefQual}
                    Case "NULLIF" : Return New Ex("nullif(" & args(0).Sql & "," & args(1).Sql & ")", args(0).Hint) With {.RefCol = args(0).RefCol, .RefQual = args(0).RefQual}
                    ' SYSDATETIME, like SYSUTCDATETIME on the next line, shares GETDATE's function
                    ' and datetime hint. SQL Server instead returns datetime2 with finer
                    ' precision.
                    Case "GETDATE", "SYSDATETIME" : Return New Ex("tsql_getdate()", "datetime")
                    Case "GETUTCDATE", "SYSUTCDATETIME" : Return New Ex("tsql_getutcdate()", "datetime")
                    Case "LEN" : Return Call1("tsql_len", args, "int")
                    Case "DATALENGTH" : Return Call1("tsql_datalength", args, "int")
                    Case "LEFT" : Return Call1("tsql_left", args, "nvarchar")
                    Case "RIGHT" : Return Call1("tsql_right", args, "nvarchar")
                    Case "SUBSTRING" : Return Call1("tsql_substring", args, "nvarchar")
                    Case "CHARINDEX" : Return Call1("tsql_charindex", args, "int")
                    Case "PATINDEX" : Return Call1("tsql_patindex", args, "int")
                    Case "STR" : Return Call1("tsql_str", args, "nvarchar")
                    Case "NEWID" : Return New Ex("tsql_newid()", "uniqueidentifier")
                    Case "SPACE" : Return Call1("tsql_space", args, "nvarchar")
                    Case "REPLICATE" : Return Call1("tsql_replicate", args, "nvarchar")
                    Case "REVERSE" : Return Call1("tsql_reverse", args, "nvarchar")
                    Case "STUFF" : Return Call1("tsql_stuff", args, "nvarchar")
                    Case "ISNUMERIC" : Return Call1("tsql_isnumeric", args, "int")
                    Case "ISDATE" : Return Call1("tsql_isdate", args, "int")
                    Case "CHAR" : Return Call1("tsql_char", args, "nvarchar")
                    Case "NCHAR" : Return Call1("tsql_nchar", args, "nvarchar")
                    Case "ASCII" : Return Call1("tsql_ascii", args, "int")
                    Case "UNICODE" : Return Call1("tsql_unicode", args, "int")
                    Case "ROUND" : Return New Ex("tsql_round(" & String.Join(",", args.Select(Function(x) x.Sql)) & ")", args(0).Hint) With {.RefCol = args(0).RefCol, .RefQual = args(0).RefQual}
                    Case "ABS" : Return New Ex("abs(" & args(0).Sql & ")", args(0).Hint) With {.RefCol = args(0).RefCol, .RefQual = args(0).RefQual}
                    Case "UPPER" : Return Call1("tsql_upper", args, "nvarchar")
                    Case "LOWER" : Return Call1("tsql_lower", args, "nvarchar")
                    Case "LTRIM" : Return New Ex("ltrim(" & args(0).Sql & ",' ')", "nvarchar")
                    Case "RTRIM" : Return New Ex("rtrim(" & args(0).Sql & ",' ')", "nvarchar")
                    Case "REPLACE" : Return Call1("tsql_replace", args, "nvarchar")
                    Case "YEAR" : Return Call1("tsql_year", args, "int")
                    Case "MONTH" : Return Call1("tsql_month", args, "int")
                    Case "DAY" : Return Call1("tsql_day", args, "int")
                    Case "CEILING" : Return Call1("ceil", args, Nothing)
                    Case "FLOOR" : Return Call1("floor", args, Nothing)
                    Case "POWER" : Return Call1("pow", args, "float")
                    Case "SQRT", "EXP", "LOG", "LOG10", "SIN", "COS", "TAN", "PI" : Return Call1(up.ToLowerInvariant(), args, "float")
                    Case "SIGN" : Return Call1("sign", args, Nothing)
                    ' Any seed argument is ignored, so RAND(seed) does not give the repeatable
                    ' sequence that SQL Server produces for a seed.
                    Case "RAND" : Return New Ex("((random() / 18446744073709551616.0) + 0.5)", "float")
                    ' Only the first argument is used. The object-type argument that SQL Server's
                    ' OBJECT_ID takes as its second is dropped.
                    Case "OBJECT_ID" : Return New Ex("tsql_object_id(" & args(0).Sql & ")", "int")
                    Case "OBJECT_NAME" : Return New Ex("tsql_object_name(" & args(0).Sql & ")", "nvarchar")
                    ' DB_NAME and DB_ID drop any argument they are given. SQL Server instead looks
                    ' up the database whose id or name is passed.
                    Case "DB_NAME" : Return New Ex("tsql_db_name()", "nvarchar")
                    Case "DB_ID" : Return New Ex("tsql_db_id()", "int")
                    ' USER_NAME and SCHEMA_NAME drop their argument and share one function,
                    ' whereas SQL Server returns the user or schema for the id given.
                    Case "USER_NAME", "SCHEMA_NAME" : Return New Ex("tsql_user_name()", "nvarchar")
                    Case "SUSER_SNAME", "SUSER_NAME" : Return New Ex("tsql_suser_name()", "nvarchar")
                    Case "HOST_NAME" : Return New Ex("tsql_host_name()", "nvarchar")
                    Case "APP_NAME" : Return New Ex("tsql_app_name()", "nvarchar")
                    ' IDENT_CURRENT drops its table argument and reads the same value as
                    ' SCOPE_IDENTITY. SQL Server instead returns the last identity issued for that
                    ' table in any session.
                    Case "SCOPE_IDENTITY", "IDENT_CURRENT" : Return New Ex("@sys_identity", "numeric(38,0)")
                    Case "IIF" : Return New Ex("(CASE WHEN " & args(0).Sql & " THEN " & args(1).Sql & " ELSE " & args(2).Sql & " END)", If(args(1).Hint, args(2).Hint))
                    Case "CONCAT" : Return New Ex("(" & String.Join(" || ", args.Select(Function(x) "ifnull(" & x.Sql & ",'')")) & ")", "nvarchar") With {.IsStr = True}
                    ' The first argument is returned as it stands. SQL Server fills the message's
                    ' placeholders from the remaining arguments, which are dropped here.
                    Case "FORMATMESSAGE" : Return args(0)
                    ' This is always NULL, whereas SQL Server gives the column's defined length in
                    ' bytes and NULL only when the column or table is not found.
                    Case "COL_LENGTH" : Return New Ex("NULL", "int")
                    Case "OBJECTPROPERTY" : Return Call1("tsql_objectproperty", args, "int")
                    Case "UPDATE" : Throw New SqlError("IF UPDATE() is not supported by the stand-in in trigger bodies.", 102, 15)
                End Select
            End If
            If up.StartsWith("TSQL_") OrElse up = "IFNULL" OrElse up = "SUBSTR" OrElse up = "LENGTH" Then Return Call1(fname.ToLowerInvariant(), args, Nothing)
            ' A user function (dbo.Name(...) or Name(...)): inlined when its body is one expression, else called.
            If InlineLookup IsNot Nothing Then
                Dim def = InlineLookup(fname)
                If def.HasValue Then
                    Dim names = def.Value.Key
                    Dim map As New Dictionary(Of String, String)
                    For i = 0 To names.Count - 1
                        map(names(i).ToLowerInvariant()) = "(" & If(i < args.Count, args(i).Sql, "NULL") & ")"
                    Next
                    Dim p As New Parser(def.Value.Value, m_Db) With {.VarMap = map, .InlineLookup = InlineLookup}
                    Dim e = p.Expr()
                    Return New Ex("(" & e.Sql & ")", e.Hint)
                End If
            End If
            Return New Ex("tsql_udf(" & Lit(fname) & If(args.Count > 0, ",", "") & String.Join(",", args.Select(Function(x) x.Sql)) & ")")
        End Function

        ' ------------------------------------------------------------------ SELECT

        Private Shared ReadOnly SysTableNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "sysobjects", "syscolumns", "sysdatabases", "systypes", "sysindexes", "syscomments", "sysusers", "sysfiles", "sysprocesses", "syslogins"}

        ''' <summary>The SQLite text for a table name; notes system tables and other databases.</summary>
        Private Function TableSql(ByVal tn As TableName) As String
            Dim n = tn.Name
            If TableMap IsNot Nothing AndAlso TableMap.ContainsKey(n.ToLowerInvariant()) Then Return TableMap(n.ToLowerInvariant())
            If SysTableNames.Contains(n) Then
                m_Sys.Add(n.ToLowerInvariant())
                Return "temp." & Q(n.ToLowerInvariant())
            End If
            If tn.Db IsNot Nothing AndAlso Not tn.Db.Equals(m_Db, StringComparison.OrdinalIgnoreCase) AndAlso Not tn.Db.Equals("tempdb", StringComparison.OrdinalIgnoreCase) Then
                m_Att.Add(tn.Db)
                Return Q(tn.Db) & "." & Q(n)
            End If
            Return Q(n)
        End Function

        Private Function IsAliasToken(ByVal t As Token) As Boolean
            If t.Kind = TK.QIdent Then Return True
            If t.Kind = TK.Ident Then Return Not Reserved.Contains(t.Text)
            Return False
        End Function

        ''' <summary>SELECT ... [UNION ...] [ORDER BY ...]; allowInto for a statement-level select.</summary>
        Public Function ParseSelect(ByVal allowInto As Boolean) As SelectInfo
            Dim info As New SelectInfo
            Dim sb As New StringBuilder
            Dim limit As String = Nothing
            Dim firstCore = True
            Do
                Dim coreLimit As String = Nothing
                Dim core As String
                If Op("(") Then
                    [Next]()
                    Dim inner = ParseSelect(False)
                    ExpectOp(")")
                    core = "SELECT * FROM (" & inner.Sql & ")"
                    If firstCore Then
                        info.Hints = inner.Hints : info.Names = inner.Names : info.HasStar = inner.HasStar
                        info.RefCols = inner.RefCols : info.RefQuals = inner.RefQuals
                    End If
                Else
                    core = SelectCore(info, If(firstCore, info, New SelectInfo), allowInto AndAlso firstCore, coreLimit)
                End If
                If firstCore Then
                    limit = coreLimit
                ElseIf coreLimit IsNot Nothing Then
                    core = "SELECT * FROM (" & core & " LIMIT " & coreLimit & ")"
                End If
                sb.Append(core)
                If Kw("UNION") OrElse Kw("EXCEPT") OrElse Kw("INTERSECT") Then
                    If firstCore AndAlso limit IsNot Nothing Then
                        Dim c0 = sb.ToString()
                        sb.Clear().Append("SELECT * FROM (" & c0 & " LIMIT " & limit & ")")
                        limit = Nothing
                    End If
                    sb.Append(" ").Append([Next]().Text.ToUpperInvariant())
                    If AcceptKw("ALL") Then sb.Append(" ALL")
                    sb.Append(" ")
                    firstCore = False
                    Continue Do
                End If
                Exit Do
            Loop
            If Kw("ORDER") Then
                [Next]()
                ExpectKw("BY")
                sb.Append(" ORDER BY ")
                Dim firstItem = True
                Do
                    If Not firstItem Then sb.Append(",")
                    sb.Append(Expr().Sql)
                    If AcceptKw("DESC") Then
                        sb.Append(" DESC")
                    Else
                        AcceptKw("ASC")
                    End If
                    firstItem = False
                Loop While AcceptOp(",")
            End If
            If limit IsNot Nothing Then sb.Append(" LIMIT ").Append(limit)
            If AcceptKw("FOR") Then
                Throw New SqlError("FOR XML/BROWSE is not supported by the stand-in.", 102, 15)
            End If
            If Kw("OPTION") Then
                [Next]()
                ExpectOp("(")
                Dim depth = 1
                While depth > 0 AndAlso Not AtEnd
                    If Op("(") Then depth += 1
                    If Op(")") Then depth -= 1
                    [Next]()
                End While
            End If
            info.Sql = sb.ToString()
            Return info
        End Function

        Private Function SelectCore(ByVal root As SelectInfo, ByVal info As SelectInfo, ByVal allowInto As Boolean, ByRef limit As String) As String
            ExpectKw("SELECT")
            Dim sb As New StringBuilder("SELECT ")
            If AcceptKw("DISTINCT") Then
                sb.Append("DISTINCT ")
            Else
                AcceptKw("ALL")
            End If
            If AcceptKw("TOP") Then
                Dim n As String
                If AcceptOp("(") Then
                    n = Expr().Sql
                    ExpectOp(")")
                Else
                    If Tok.Kind = TK.Var Then n = VarRef([Next]().Text) Else n = [Next]().Text
                End If
                ' TOP n PERCENT clears the limit, so all rows come back instead of the given share
                ' of them.
                If AcceptKw("PERCENT") Then n = Nothing
                ' WITH TIES is accepted, but the limit stays at n, so rows that tie with the last
                ' row are not added as SQL Server adds them.
                If AcceptKw("WITH") Then ExpectKw("TIES")
                limit = n
            End If
            ' select list
            Dim first = True
            Do
                If Not first Then sb.Append(", ")
                first = False
                If Op("*") Then
                    [Next]()
                    sb.Append("*")
                    info.HasStar = True
                    info.Hints.Add(Nothing) : info.Names.Add(Nothing) : info.RefCols.Add(Nothing) : info.RefQuals.Add(Nothing)
                    Continue Do
                End If
                If Tok.IsName AndAlso Peek(1).IsOp(".") AndAlso Peek(2).IsOp("*") Then
                    sb.Append(Q([Next]().Text)).Append(".*")
                    [Next]() : [Next]()
                    info.HasStar = True
                    info.Hints.Add(Nothing) : info.Names.Add(Nothing) : info.RefCols.Add(Nothing) : info.RefQuals.Add(Nothing)
                    Continue Do
                End If
                Dim aliasNm As String = Nothing
                If Tok.Kind = TK.Var AndAlso Peek(1).IsOp("=") Then
                    info.Assigns.Add([Next]().Text)
                    [Next]()
                ElseIf (Tok.IsName OrElse Tok.Kind = TK.Str) AndAlso Peek(1).IsOp("=") AndAlso Not (Tok.Kind = TK.Ident AndAlso Reserved.Contains(Tok.Text)) Then
                    aliasNm = [Next]().Text
                    [Next]()
                End If
                Dim e = Expr()
                If aliasNm Is Nothing Then
                    If AcceptKw("AS") Then
                        aliasNm = [Next]().Text
                    ElseIf IsAliasToken(Tok) OrElse Tok.Kind = TK.Str Then
                        aliasNm = [Next]().Text
                    End If
                End If
                sb.Append(e.Sql)
                If aliasNm IsNot Nothing Then sb.Append(" AS ").Append(Q(aliasNm))
                info.Hints.Add(If(e.IsColumn, Nothing, e.Hint))
                info.Names.Add(If(aliasNm, If(e.IsColumn, Nothing, "")))
                info.RefCols.Add(If(e.Hint Is Nothing, e.RefCol, Nothing))
                info.RefQuals.Add(e.RefQual)
            Loop While AcceptOp(",")
            If Kw("INTO") Then
                If Not allowInto Then Throw Syntax()
                [Next]()
                root.Into = ToTableName(DottedName())
            End If
            If AcceptKw("FROM") Then
                sb.Append(" FROM ").Append(FromList(info.Aliases, Nothing))
            End If
            If AcceptKw("WHERE") Then sb.Append(" WHERE ").Append(Expr().Sql)
            If Kw("GROUP") Then
                [Next]()
                ExpectKw("BY")
                ' GROUP BY ALL is read and dropped. SQL Server would also return groups that the
                ' WHERE clause filters out, with NULL aggregates.
                AcceptKw("ALL")
                sb.Append(" GROUP BY ")
                Dim f2 = True
                Do
                    If Not f2 Then sb.Append(",")
                    sb.Append(Expr().Sql)
                    f2 = False
                Loop While AcceptOp(",")
                ' WITH ROLLUP or WITH CUBE is read and dropped, so the summary rows SQL Server
                ' adds are not produced.
                If AcceptKw("WITH") Then Name()
            End If
            If AcceptKw("HAVING") Then sb.Append(" HAVING ").Append(Expr().Sql)
            Return sb.ToString()
        End Function

        ''' <summary>A FROM list with joins; fills aliases (aliasNm or name → table name). entries receives the parts for
        ''' UPDATE/DELETE with joins: (sql of table, aliasNm, join keyword, on-condition).</summary>
        Private Function FromList(ByVal aliases As Dictionary(Of String, String), ByVal entries As List(Of String())) As String
            Dim sb As New StringBuilder
            Dim first = True
            Do
                If Not first Then sb.Append(", ")
                Dim ts = TableRef(aliases, entries, ",", Nothing)
                sb.Append(ts)
                first = False
                ' joins
                Do
                    Dim jk As String = Nothing
                    If Kw("JOIN") Then
                        jk = "INNER JOIN"
                    ElseIf Kw("INNER") AndAlso Peek(1).IsKw("JOIN") Then
                        [Next]() : jk = "INNER JOIN"
                    ElseIf (Kw("LEFT") OrElse Kw("RIGHT") OrElse Kw("FULL")) AndAlso (Peek(1).IsKw("JOIN") OrElse Peek(1).IsKw("OUTER")) Then
                        jk = [Next]().Text.ToUpperInvariant() & " JOIN"
                        AcceptKw("OUTER")
                    ElseIf Kw("CROSS") AndAlso Peek(1).IsKw("JOIN") Then
                        [Next]() : jk = "CROSS JOIN"
                    ElseIf (Kw("CROSS") OrElse Kw("OUTER")) AndAlso Peek(1).IsKw("APPLY") Then
                        Throw New SqlError("APPLY is not supported by the stand-in.", 102, 15)
                    End If
                    If jk Is Nothing Then Exit Do
                    ExpectKw("JOIN")
                    Dim entryCount = If(entries Is Nothing, 0, entries.Count)
                    Dim r = TableRef(aliases, entries, jk, Nothing)
                    Dim onSql As String = Nothing
                    If AcceptKw("ON") Then onSql = Expr().Sql
                    If entries IsNot Nothing AndAlso entries.Count > entryCount Then entries(entries.Count - 1)(3) = onSql
                    sb.Append(" ").Append(jk).Append(" ").Append(r)
                    If onSql IsNot Nothing Then sb.Append(" ON ").Append(onSql)
                Loop
            Loop While AcceptOp(",")
            Return sb.ToString()
        End Function

        Private Shared ReadOnly Hints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "NOLOCK", "READUNCOMMITTED", "UPDLOCK", "ROWLOCK", "TABLOCK", "TABLOCKX", "HOLDLOCK", "READPAST", "XLOCK", "PAGLOCK",
            "INDEX", "NOWAIT", "SERIALIZABLE", "REPEATABLEREAD", "READCOMMITTED", "FASTFIRSTROW", "NOEXPAND"}

        Private Function TableRef(ByVal aliases As Dictionary(Of String, String), ByVal entries As List(Of String()), ByVal joinKw As String, ByVal dummy As String) As String
            Dim sql As String
            Dim tname As String = Nothing
            If Op("(") Then
                [Next]()
                If Kw("SELECT") OrElse Op("(") Then
                    Dim sel = ParseSelect(False)
                    ExpectOp(")")
                    sql = "(" & sel.Sql & ")"
                Else
                    Dim inner = FromList(aliases, Nothing)
                    ExpectOp(")")
                    Return "(" & inner & ")"
                End If
            Else
                Dim parts = DottedName()
                If Op("(") Then Throw New SqlError("Table-valued functions are not supported by the stand-in.", 102, 15)
                Dim tn = ToTableName(parts)
                sql = TableSql(tn)
                tname = tn.Name
            End If
            Dim aliasNm As String = Nothing
            If AcceptKw("AS") Then
                aliasNm = Name()
            ElseIf IsAliasToken(Tok) AndAlso Not Kw("WITH") Then
                aliasNm = Name()
            End If
            If aliasNm Is Nothing AndAlso tname IsNot Nothing AndAlso TableMap IsNot Nothing AndAlso TableMap.ContainsKey(tname.ToLowerInvariant()) Then aliasNm = tname
            ' table hints: WITH (NOLOCK) or (NOLOCK)
            If (Kw("WITH") AndAlso Peek(1).IsOp("(")) OrElse (Op("(") AndAlso Peek(1).Kind = TK.Ident AndAlso Hints.Contains(Peek(1).Text)) Then
                AcceptKw("WITH")
                [Next]()
                Dim depth = 1
                While depth > 0 AndAlso Not AtEnd
                    If Op("(") Then depth += 1
                    If Op(")") Then depth -= 1
                    [Next]()
                End While
            End If
            If tname IsNot Nothing Then
                aliases(If(aliasNm, tname)) = tname
            ElseIf aliasNm IsNot Nothing Then
                aliases(aliasNm) = Nothing
            End If
            If entries IsNot Nothing Then entries.Add(New String() {sql, If(aliasNm, tname), joinKw, Nothing, tname})
            Return sql & If(aliasNm IsNot Nothing, " AS " & Q(aliasNm), "")
        End Function

        ' ------------------------------------------------------------------ INSERT / UPDATE / DELETE

        Private Function ParseInsert() As Stmt
            [Next]()
            AcceptKw("INTO")
            Dim tn = ToTableName(DottedName())
            Dim s As New Stmt With {.Kind = "insert", .Table = tn, .IsRowCount = True}
            Dim sb As New StringBuilder("INSERT INTO " & TableSql(tn))
            If Op("(") AndAlso Not Peek(1).IsKw("SELECT") Then
                [Next]()
                Do
                    Dim parts = DottedName()
                    s.Columns.Add(parts(parts.Count - 1))
                Loop While AcceptOp(",")
                ExpectOp(")")
                sb.Append(" (").Append(String.Join(",", s.Columns.Select(Function(c) Q(c)))).Append(")")
            End If
            If AcceptKw("VALUES") Then
                sb.Append(" VALUES ")
                Dim firstRow = True
                Do
                    ExpectOp("(")
                    If Not firstRow Then sb.Append(",")
                    sb.Append("(")
                    Dim f = True
                    Do
                        If Not f Then sb.Append(",")
                        If AcceptKw("DEFAULT") Then
                            ' DEFAULT in a VALUES list is written as NULL, whereas SQL Server
                            ' inserts the column's default value there.
                            sb.Append("NULL")
                        Else
                            sb.Append(Expr().Sql)
                        End If
                        f = False
                    Loop While AcceptOp(",")
                    ExpectOp(")")
                    sb.Append(")")
                    firstRow = False
                Loop While AcceptOp(",")
            ElseIf Kw("SELECT") OrElse Op("(") Then
                Dim sel = ParseSelect(False)
                sb.Append(" ").Append(sel.Sql)
            ElseIf Kw("EXEC") OrElse Kw("EXECUTE") Then
                [Next]()
                s.Kind = "insertexec"
                s.Body = ParseExec(True)
                s.Sql = sb.ToString()
                Return s
            ElseIf AcceptKw("DEFAULT") Then
                ExpectKw("VALUES")
                sb.Append(" DEFAULT VALUES")
            Else
                Throw Syntax()
            End If
            s.Sql = sb.ToString()
            Return s
        End Function

        Private Function SetList(ByVal sb As StringBuilder, ByVal s As Stmt) As Boolean
            Dim first = True
            Do
                If Not first Then sb.Append(", ")
                first = False
                If Tok.Kind = TK.Var Then
                    Throw New SqlError("Assigning variables in UPDATE is not supported by the stand-in.", 102, 15)
                End If
                Dim parts = DottedName()
                Dim col = parts(parts.Count - 1)
                Dim o = Tok.Text
                If Not (Op("=") OrElse Op("+=") OrElse Op("-=") OrElse Op("*=") OrElse Op("/=")) Then Throw Syntax()
                [Next]()
                Dim e = Expr()
                Dim v = e.Sql
                If o = "+=" Then
                    v = "tsql_add(" & Q(col) & "," & v & ")"
                ElseIf o.Length = 2 Then
                    v = "(" & Q(col) & o(0) & v & ")"
                End If
                sb.Append(Q(col)).Append(" = ").Append(v)
            Loop While AcceptOp(",")
            Return True
        End Function

        Private Function ParseUpdate() As Stmt
            [Next]()
            Dim tn = ToTableName(DottedName())
            If Kw("WITH") AndAlso Peek(1).IsOp("(") Then
                [Next]() : [Next]()
                While Not AcceptOp(")")
                    [Next]()
                End While
            End If
            ExpectKw("SET")
            Dim s As New Stmt With {.Kind = "update", .Table = tn, .IsRowCount = True}
            Dim setSb As New StringBuilder
            SetList(setSb, s)
            If AcceptKw("FROM") Then
                Dim aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim entries As New List(Of String())
                FromList(aliases, entries)
                Dim where As String = Nothing
                If AcceptKw("WHERE") Then where = Expr().Sql
                ' Find the target among the FROM entries (by aliasNm, then by table name).
                Dim idx = entries.FindIndex(Function(e) e(1) IsNot Nothing AndAlso e(1).Equals(tn.Name, StringComparison.OrdinalIgnoreCase))
                If idx < 0 Then idx = entries.FindIndex(Function(e) e(4) IsNot Nothing AndAlso e(4).Equals(tn.Name, StringComparison.OrdinalIgnoreCase))
                Dim conds As New List(Of String)
                Dim sb As New StringBuilder
                If idx < 0 Then
                    ' UPDATE t SET ... FROM other tables: the target is not repeated.
                    sb.Append("UPDATE ").Append(TableSql(tn)).Append(" SET ").Append(setSb.ToString()).Append(" FROM ")
                    AppendEntries(sb, entries, -1, conds)
                Else
                    Dim target = entries(idx)
                    Dim realName = target(4)
                    sb.Append("UPDATE ").Append(target(0)).Append(" AS ").Append(Q(target(1))).Append(" SET ").Append(setSb.ToString())
                    If entries.Count > 1 Then
                        sb.Append(" FROM ")
                        AppendEntries(sb, entries, idx, conds)
                    End If
                End If
                If where IsNot Nothing Then conds.Add(where)
                If conds.Count > 0 Then sb.Append(" WHERE ").Append(String.Join(" AND ", conds.Select(Function(c) "(" & c & ")")))
                s.Sql = sb.ToString()
                If TableMap IsNot Nothing AndAlso idx >= 0 Then
                    ' SQLite takes no alias for the target of an UPDATE inside a trigger: the alias becomes the table name.
                    Dim target = entries(idx)
                    Dim aliasQ = Q(target(1))
                    Dim realQ = target(0)
                    If aliasQ <> realQ Then s.Sql = s.Sql.Replace(realQ & " AS " & aliasQ & " SET", realQ & " SET").Replace(aliasQ & ".", realQ & ".")
                End If
                Return s
            End If
            Dim sql = "UPDATE " & TableSql(tn) & " SET " & setSb.ToString()
            If AcceptKw("WHERE") Then sql &= " WHERE " & Expr().Sql
            s.Sql = sql
            Return s
        End Function

        ''' <summary>Writes the FROM entries without the one at skip; join conditions that lose their join go to conds.</summary>
        Private Sub AppendEntries(ByVal sb As StringBuilder, ByVal entries As List(Of String()), ByVal skip As Integer, ByVal conds As List(Of String))
            Dim first = True
            For i = 0 To entries.Count - 1
                Dim e = entries(i)
                If i = skip Then
                    If e(3) IsNot Nothing Then conds.Add(e(3))
                    Continue For
                End If
                Dim text = e(0) & If(e(1) IsNot Nothing AndAlso e(1) <> e(4), " AS " & Q(e(1)), If(e(1) IsNot Nothing AndAlso e(0) <> Q(e(1)), " AS " & Q(e(1)), ""))
                If first Then
                    sb.Append(text)
                    If e(3) IsNot Nothing Then conds.Add(e(3))
                    first = False
                ElseIf e(2) = "," Then
                    sb.Append(", ").Append(text)
                Else
                    Dim jk = e(2)
                    ' In UPDATE or DELETE with joins, RIGHT and FULL joins are written as LEFT
                    ' JOIN. This keeps unmatched rows of the left side only, not those of the
                    ' right side as SQL Server's join would.
                    If jk = "RIGHT JOIN" OrElse jk = "FULL JOIN" Then jk = "LEFT JOIN"
                    sb.Append(" ").Append(jk).Append(" ").Append(text)
                    If e(3) IsNot Nothing Then
                        If jk = "INNER JOIN" Then
                            conds.Add(e(3))
                            sb.Append(" ON 1")
                        Else
                            sb.Append(" ON ").Append(e(3))
                        End If
                    End If
                End If
            Next
        End Sub

        Private Function ParseDelete() As Stmt
            [Next]()
            AcceptKw("FROM")
            Dim tn = ToTableName(DottedName())
            Dim s As New Stmt With {.Kind = "delete", .Table = tn, .IsRowCount = True}
            If Kw("WITH") AndAlso Peek(1).IsOp("(") Then
                [Next]() : [Next]()
                While Not AcceptOp(")")
                    [Next]()
                End While
            End If
            ' DELETE t FROM t a JOIN ... WHERE ...
            If AcceptKw("FROM") Then
                Dim aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim entries As New List(Of String())
                Dim fromSql = FromList(aliases, entries)
                Dim where = ""
                If AcceptKw("WHERE") Then where = " WHERE " & Expr().Sql
                Dim realName = tn.Name
                Dim aliasName = tn.Name
                If aliases.ContainsKey(tn.Name) AndAlso aliases(tn.Name) IsNot Nothing Then realName = aliases(tn.Name)
                s.Sql = "DELETE FROM " & TableSql(New TableName With {.Name = realName, .Db = tn.Db}) & " WHERE rowid IN (SELECT " & Q(aliasName) & ".rowid FROM " & fromSql & where & ")"
                Return s
            End If
            Dim sql = "DELETE FROM " & TableSql(tn)
            ' DELETE FROM t aliasNm WHERE ... (an aliasNm without FROM join)
            If IsAliasToken(Tok) AndAlso Not Kw("WHERE") Then
                Dim a = Name()
                sql = "DELETE FROM " & TableSql(tn) & " AS " & Q(a)
            End If
            If AcceptKw("WHERE") Then sql &= " WHERE " & Expr().Sql
            s.Sql = sql
            Return s
        End Function

        ' ------------------------------------------------------------------ CREATE / ALTER / DROP

        ''' <summary>The source text from the token at index tokenIndex to the end of the batch.</summary>
        Private Function RestOfBatch(ByVal tokenIndex As Integer) As String
            Return m_Src.Substring(m_T(tokenIndex).Pos).TrimEnd()
        End Function

        Private Sub SkipToEnd()
            m_I = m_T.Count - 1
        End Sub

        Private Function ParseCreate(ByVal isAlter As Boolean) As Stmt
            Dim startIdx = m_I
            [Next]()
            Dim unique = AcceptKw("UNIQUE")
            AcceptKw("CLUSTERED") : AcceptKw("NONCLUSTERED")
            Dim what = Name().ToUpperInvariant()
            Select Case what
                Case "TABLE"
                    Dim tn = ToTableName(DottedName())
                    Dim s As New Stmt With {.Kind = "createtable", .Table = tn}
                    s.Def = ParseTableDef(tn.Name)
                    While Kw("ON") OrElse Kw("TEXTIMAGE_ON") OrElse Kw("WITH")
                        [Next]()
                        If Op("(") Then
                            While Not AcceptOp(")")
                                [Next]()
                            End While
                        Else
                            Name()
                        End If
                    End While
                    Return s
                Case "INDEX"
                    Dim iname = Name()
                    ExpectKw("ON")
                    Dim tn = ToTableName(DottedName())
                    ExpectOp("(")
                    Dim cols As New List(Of String)
                    Do
                        Dim c = Name()
                        If AcceptKw("DESC") Then c &= " DESC" Else AcceptKw("ASC")
                        cols.Add(c)
                    Loop While AcceptOp(",")
                    ExpectOp(")")
                    If AcceptKw("INCLUDE") Then
                        ExpectOp("(")
                        While Not AcceptOp(")")
                            [Next]()
                        End While
                    End If
                    While Kw("WITH") OrElse Kw("ON")
                        [Next]()
                        If Op("(") Then
                            While Not AcceptOp(")")
                                [Next]()
                            End While
                        Else
                            Name()
                        End If
                    End While
                    Dim colSql = String.Join(",", cols.Select(Function(c) If(c.EndsWith(" DESC"), Q(c.Substring(0, c.Length - 5)) & " DESC", Q(c))))
                    Return New Stmt With {.Kind = "ddl", .Sql = "CREATE " & If(unique, "UNIQUE ", "") & "INDEX " & Q(tn.Name & "__" & iname) & " ON " & TableSql(tn) & " (" & colSql & ")"}
                Case "DATABASE"
                    Dim s As New Stmt With {.Kind = "createdb", .Name = Name()}
                    While Not AtEnd AndAlso Not Op(";") AndAlso Not (IsStatementStart(Tok) AndAlso Not Kw("ON"))
                        [Next]()
                    End While
                    Return s
                Case "VIEW", "FUNCTION", "PROCEDURE", "PROC", "TRIGGER"
                    Dim parts = DottedName()
                    Dim s As New Stmt With {.Kind = If(isAlter, "alter", "create") & If(what = "PROC", "procedure", what.ToLowerInvariant()), .Name = parts(parts.Count - 1)}
                    Dim text = RestOfBatch(startIdx)
                    If isAlter Then text = "CREATE" & text.Substring(5)
                    s.Text = text
                    SkipToEnd()
                    Return s
                ' None of these objects is created. SkipToEnd also consumes every statement after
                ' them in the batch, while SQL Server creates the object and goes on to run the
                ' statements that follow a CREATE LOGIN, USER or ROLE.
                Case "SCHEMA", "LOGIN", "USER", "ROLE", "DEFAULT", "RULE", "TYPE", "STATISTICS", "SYNONYM"
                    SkipToEnd()
                    Return New Stmt With {.Kind = "noop"}
                Case Else
                    Throw Syntax()
            End Select
        End Function

        Public Function ParseTableDef(ByVal tableName As String) As TableDef
            Dim def As New TableDef With {.Name = tableName}
            ExpectOp("(")
            Do
                If Op(")") Then Exit Do
                If Kw("CONSTRAINT") OrElse Kw("PRIMARY") OrElse Kw("UNIQUE") OrElse Kw("FOREIGN") OrElse Kw("CHECK") OrElse (Kw("INDEX") AndAlso Peek(1).IsName) Then
                    TableConstraint(def, Nothing)
                Else
                    def.Columns.Add(ColumnDefinition(def))
                End If
            Loop While AcceptOp(",")
            ExpectOp(")")
            Return def
        End Function

        ''' <summary>A table constraint; Nothing when it is one the stand-in drops (foreign keys, checks).</summary>
        Public Sub TableConstraint(ByVal def As TableDef, ByVal forAlterCol As List(Of String))
            Dim cname As String = Nothing
            If AcceptKw("CONSTRAINT") Then cname = Name()
            If AcceptKw("PRIMARY") Then
                ExpectKw("KEY")
                AcceptKw("CLUSTERED") : AcceptKw("NONCLUSTERED")
                def.PkName = If(cname, "PK_" & def.Name)
                def.PkColumns = ColumnList()
                SkipIndexOptions()
            ElseIf AcceptKw("UNIQUE") Then
                AcceptKw("CLUSTERED") : AcceptKw("NONCLUSTERED")
                def.Uniques.Add(New KeyValuePair(Of String, List(Of String))(If(cname, "UQ_" & def.Name & "_" & def.Uniques.Count), ColumnList()))
                SkipIndexOptions()
            ElseIf AcceptKw("FOREIGN") Then
                ExpectKw("KEY")
                ' Foreign keys are read and dropped, so no reference is checked, unlike SQL
                ' Server, which enforces the constraint.
                ColumnList()
                ExpectKw("REFERENCES")
                DottedName()
                If Op("(") Then ColumnList()
                SkipReferentialActions()
            ElseIf AcceptKw("CHECK") Then
                AcceptKw("NOT") : AcceptKw("FOR") : AcceptKw("REPLICATION")
                ExpectOp("(")
                ' The CHECK condition is parsed only to move past it and is not kept, so it is not
                ' enforced as SQL Server enforces it.
                Expr()
                ExpectOp(")")
            ElseIf AcceptKw("DEFAULT") Then
                ' ALTER TABLE ... ADD CONSTRAINT n DEFAULT v FOR col
                Dim d = DefaultExpr()
                ExpectKw("FOR")
                Dim col = Name()
                Dim cd = def.Columns.FirstOrDefault(Function(c) c.Name.Equals(col, StringComparison.OrdinalIgnoreCase))
                If cd Is Nothing Then Throw New SqlError("Invalid column name '" & col & "'.", 207)
                cd.DefaultSql = d
                cd.DefaultName = If(cname, "DF_" & def.Name & "_" & col)
            ElseIf AcceptKw("INDEX") Then
                Name()
                ColumnList()
            Else
                Throw Syntax()
            End If
        End Sub

        Private Sub SkipIndexOptions()
            While Kw("WITH") OrElse Kw("ON")
                [Next]()
                If Op("(") Then
                    While Not AcceptOp(")")
                        [Next]()
                    End While
                Else
                    Name()
                End If
            End While
        End Sub

        Private Sub SkipReferentialActions()
            While Kw("ON") OrElse Kw("NOT")
                If AcceptKw("NOT") Then
                    ExpectKw("FOR") : ExpectKw("REPLICATION")
                    Continue While
                End If
                [Next]()
                [Next]()   ' DELETE / UPDATE
                If AcceptKw("NO") Then
                    ExpectKw("ACTION")
                ElseIf AcceptKw("SET") Then
                    [Next]()
                Else
                    [Next]()  ' CASCADE
                End If
            End While
        End Sub

        Private Function ColumnList() As List(Of String)
            ExpectOp("(")
            Dim list As New List(Of String)
            Do
                list.Add(Name())
                If Not AcceptKw("ASC") Then AcceptKw("DESC")
            Loop While AcceptOp(",")
            ExpectOp(")")
            Return list
        End Function

        Private Function DefaultExpr() As String
            Return "(" & Expr().Sql & ")"
        End Function

        Public Function ColumnDefinition(ByVal def As TableDef) As ColumnDef
            Dim c As New ColumnDef With {.Name = Name()}
            If AcceptKw("AS") Then
                c.Computed = Expr().Sql
                AcceptKw("PERSISTED")
                Return c
            End If
            c.Type = TypeName()
            Do
                Dim cname As String = Nothing
                If AcceptKw("CONSTRAINT") Then cname = Name()
                If AcceptKw("NOT") Then
                    If AcceptKw("NULL") Then
                        c.NotNull = True
                    Else
                        ExpectKw("FOR") : ExpectKw("REPLICATION")
                    End If
                ElseIf AcceptKw("NULL") Then
                ElseIf AcceptKw("IDENTITY") Then
                    c.Identity = True
                    If AcceptOp("(") Then
                        ' The seed and increment inside IDENTITY(...) are skipped. A seed or step
                        ' other than SQL Server's default of 1 and 1 is therefore not recorded on
                        ' the column.
                        While Not AcceptOp(")")
                            [Next]()
                        End While
                    End If
                ElseIf AcceptKw("DEFAULT") Then
                    c.DefaultSql = DefaultExpr()
                    c.DefaultName = If(cname, "DF_" & def.Name & "_" & c.Name)
                ElseIf AcceptKw("PRIMARY") Then
                    ExpectKw("KEY")
                    AcceptKw("CLUSTERED") : AcceptKw("NONCLUSTERED")
                    c.PrimaryKey = True
                    def.PkName = If(cname, "PK_" & def.Name)
                    SkipIndexOptions()
                ElseIf AcceptKw("UNIQUE") Then
                    AcceptKw("CLUSTERED") : AcceptKw("NONCLUSTERED")
                    c.Unique = True
                ElseIf AcceptKw("REFERENCES") Then
                    ' A column-level REFERENCES clause, like FOREIGN KEY below it, is dropped and
                    ' not enforced.
                    DottedName()
                    If Op("(") Then ColumnList()
                    SkipReferentialActions()
                ElseIf AcceptKw("FOREIGN") Then
                    ExpectKw("KEY")
                    ExpectKw("REFERENCES")
                    DottedName()
                    If Op("(") Then ColumnList()
                    SkipReferentialActions()
                ElseIf AcceptKw("CHECK") Then
                    ' A column-level CHECK is parsed and dropped, just like a table-level one.
                    ExpectOp("(")
                    Expr()
                    ExpectOp(")")
                ElseIf AcceptKw("COLLATE") Then
                    ' A column collation is read and dropped, so the column does not compare or
                    ' sort by it as in SQL Server.
                    Name()
                ElseIf AcceptKw("ROWGUIDCOL") OrElse AcceptKw("SPARSE") OrElse AcceptKw("FILESTREAM") Then
                ElseIf Kw("PRIMARYKEYAUTOINCREMENT") Then
                    [Next]()
                    c.Identity = True
                    c.PrimaryKey = True
                ElseIf AcceptKw("AUTOINCREMENT") Then
                    c.Identity = True
                Else
                    Exit Do
                End If
            Loop
            Return c
        End Function

        Private Function ParseAlterTable() As Stmt
            [Next]() : [Next]()
            Dim tn = ToTableName(DottedName())
            Dim s As New Stmt With {.Kind = "altertable", .Table = tn}
            If Kw("WITH") AndAlso (Peek(1).IsKw("NOCHECK") OrElse Peek(1).IsKw("CHECK")) AndAlso Peek(2).IsKw("ADD") Then [Next]() : [Next]()
            If AcceptKw("ADD") Then
                s.Name = "add"
                s.Text = m_Src.Substring(Tok.Pos)
                ' The Engine reparses the rest against the table's definition (ParseAlterAdd).
                Dim startI = m_I
                Dim depth = 0
                While Not AtEnd
                    If Op("(") Then depth += 1
                    If Op(")") Then depth -= 1
                    If depth = 0 AndAlso (Op(";") OrElse (IsStatementStart(Tok) AndAlso Not Kw("WITH") AndAlso m_I > startI)) Then Exit While
                    [Next]()
                End While
                s.Text = m_Src.Substring(m_T(startI).Pos, Tok.Pos - m_T(startI).Pos)
                Return s
            End If
            If AcceptKw("DROP") Then
                If AcceptKw("CONSTRAINT") Then
                    s.Name = "dropconstraint"
                    Do
                        AcceptKw("CONSTRAINT")
                        s.Columns.Add(Name())
                    Loop While AcceptOp(",")
                Else
                    AcceptKw("COLUMN")
                    s.Name = "dropcolumn"
                    Do
                        AcceptKw("COLUMN")
                        s.Columns.Add(Name())
                    Loop While AcceptOp(",")
                End If
                Return s
            End If
            If AcceptKw("ALTER") Then
                ExpectKw("COLUMN")
                s.Name = "altercolumn"
                Dim dummy As New TableDef With {.Name = tn.Name}
                s.Col = ColumnDefinition(dummy)
                Return s
            End If
            If Kw("ENABLE") OrElse Kw("DISABLE") Then
                s.Name = [Next]().Text.ToLowerInvariant() & "trigger"
                ExpectKw("TRIGGER")
                If AcceptKw("ALL") Then
                    s.Columns.Add("*")
                Else
                    Do
                        s.Columns.Add(Name())
                    Loop While AcceptOp(",")
                End If
                Return s
            End If
            If Kw("NOCHECK") OrElse Kw("CHECK") OrElse Kw("WITH") OrElse Kw("SET") Then
                ' CHECK or NOCHECK CONSTRAINT, and SET options on a table, become noop. SQL Server
                ' instead enables or disables the constraints or changes the option.
                SkipStatement()
                Return New Stmt With {.Kind = "noop"}
            End If
            Throw Syntax()
        End Function

        ''' <summary>The part after ALTER TABLE t ADD: columns and constraints, applied to def.</summary>
        Public Function ParseAlterAdd(ByVal def As TableDef) As List(Of ColumnDef)
            Dim added As New List(Of ColumnDef)
            Do
                If Kw("CONSTRAINT") OrElse Kw("PRIMARY") OrElse Kw("UNIQUE") OrElse Kw("FOREIGN") OrElse Kw("CHECK") Then
                    TableConstraint(def, Nothing)
                Else
                    AcceptKw("COLUMN")
                    Dim c = ColumnDefinition(def)
                    def.Columns.Add(c)
                    added.Add(c)
                End If
            Loop While AcceptOp(",")
            Return added
        End Function

        Private Function ParseDrop() As Stmt
            [Next]()
            Dim what = Name().ToUpperInvariant()
            Dim s As New Stmt With {.Kind = "drop", .Name = what.ToLowerInvariant()}
            If what = "PROC" Then s.Name = "procedure"
            If AcceptKw("IF") Then ExpectKw("EXISTS") : s.Options.Add("ifexists")
            Do
                Dim parts = DottedName()
                If what = "INDEX" Then
                    If AcceptKw("ON") Then
                        Dim t = DottedName()
                        s.Columns.Add(t(t.Count - 1) & "__" & parts(parts.Count - 1))
                    Else
                        s.Columns.Add(parts(parts.Count - 2) & "__" & parts(parts.Count - 1))
                    End If
                Else
                    s.Columns.Add(parts(parts.Count - 1))
                    If what = "TABLE" AndAlso parts.Count >= 3 AndAlso parts(0) <> "" Then s.Text = parts(0)
                End If
            Loop While AcceptOp(",")
            Return s
        End Function

        Private Function ParseBackupRestore() As Stmt
            Dim kind = [Next]().Text.ToLowerInvariant()
            Dim s As New Stmt With {.Kind = kind}
            If AcceptKw("DATABASE") OrElse AcceptKw("LOG") Then
                s.Name = If(Tok.Kind = TK.Var, VarRef([Next]().Text), Name())
            ElseIf Kw("FILELISTONLY") OrElse Kw("HEADERONLY") OrElse Kw("VERIFYONLY") OrElse Kw("LABELONLY") Then
                s.Name2 = [Next]().Text.ToLowerInvariant()
            Else
                Throw Syntax()
            End If
            If Not (AcceptKw("TO") OrElse AcceptKw("FROM")) Then Throw Syntax()
            ExpectKw("DISK")
            ExpectOp("=")
            s.Sql = Expr().Sql
            While AcceptOp(",")
                ' Further DISK targets are parsed and dropped, and only the first path reaches
                ' Sql. SQL Server instead spreads the backup across all of the named devices.
                ExpectKw("DISK") : ExpectOp("=") : Expr()
            End While
            If AcceptKw("WITH") Then
                Do
                    Dim o = Name().ToUpperInvariant()
                    If o = "MOVE" Then
                        Dim a = Expr().Sql
                        ExpectKw("TO")
                        Dim b = Expr().Sql
                        s.Args.Add(New KeyValuePair(Of String, String)(a, b))
                    ElseIf AcceptOp("=") Then
                        Expr()
                    End If
                    s.Options.Add(o)
                Loop While AcceptOp(",")
            End If
            Return s
        End Function

        ''' <summary>Parses a CREATE PROCEDURE/FUNCTION header: parameters, and for functions the return type; leaves the
        ''' parser at the body (after AS).</summary>
        Public Function RoutineHeader(ByRef returns As String) As List(Of ParamDef)
            [Next]()   ' CREATE
            Dim what = Name().ToUpperInvariant()
            DottedName()
            If Tok.Kind = TK.Op AndAlso Tok.Text = ";" Then [Next]() : [Next]()   ' proc;1 numbering
            Dim ps As New List(Of ParamDef)
            Dim paren = AcceptOp("(")
            While Tok.Kind = TK.Var
                Dim p As New ParamDef With {.Name = [Next]().Text}
                AcceptKw("AS")
                p.Type = TypeName()
                If AcceptKw("VARYING") Then p.Type = p.Type
                If AcceptOp("=") Then
                    p.HasDefault = True
                    p.DefaultSql = Expr().Sql
                End If
                If AcceptKw("OUTPUT") OrElse AcceptKw("OUT") Then p.IsOutput = True
                AcceptKw("READONLY")
                ps.Add(p)
                If Not AcceptOp(",") Then Exit While
            End While
            If paren Then ExpectOp(")")
            If AcceptKw("RETURNS") Then
                If Tok.Kind = TK.Var Then Throw New SqlError("Table-valued functions are not supported by the stand-in.", 102, 15)
                returns = TypeName()
            End If
            If AcceptKw("WITH") Then
                Do
                    Name()
                Loop While AcceptOp(",")
            End If
            AcceptKw("FOR") : AcceptKw("REPLICATION")
            ExpectKw("AS")
            Return ps
        End Function

        ''' <summary>After RoutineHeader of a function: the expression when the body is just RETURN expr (or BEGIN RETURN expr
        ''' END), else Nothing.</summary>
        Public Function SimpleReturnBody() As String
            Dim save = m_I
            Dim hasBegin = AcceptKw("BEGIN")
            If AcceptKw("RETURN") Then
                Dim startPos = Tok.Pos
                Try
                    Expr()
                Catch ex As SqlError
                    m_I = save
                    Return Nothing
                End Try
                Dim endPos = m_T(m_I - 1).EndPos
                AcceptOp(";")
                If hasBegin AndAlso AcceptKw("END") Then AcceptOp(";")
                If AtEnd Then
                    Dim text = m_Src.Substring(startPos, endPos - startPos)
                    ' Only bodies without table access are inlined.
                    If Not Lexer.Tokenize(text).Any(Function(tk) tk.IsKw("SELECT")) Then
                        m_I = save
                        Return text
                    End If
                End If
            End If
            m_I = save
            Return Nothing
        End Function

        ''' <summary>The rest of the routine as statements.</summary>
        Public Function BodyStatements() As List(Of Stmt)
            Dim list As New List(Of Stmt)
            While Not AtEnd
                If AcceptOp(";") Then Continue While
                list.Add(ParseStatement())
            End While
            Return list
        End Function

        ''' <summary>Parses a CREATE TRIGGER header: table, events, kind (AFTER/INSTEAD OF); leaves the parser at the body.</summary>
        Public Function TriggerHeader(ByRef table As String, ByRef events As List(Of String), ByRef instead As Boolean) As Integer
            [Next]() : [Next]()
            DottedName()
            ExpectKw("ON")
            Dim parts = DottedName()
            table = parts(parts.Count - 1)
            If AcceptKw("WITH") Then Name()
            If AcceptKw("INSTEAD") Then
                ExpectKw("OF")
                instead = True
            ElseIf Not AcceptKw("FOR") Then
                ExpectKw("AFTER")
            End If
            events = New List(Of String)
            Do
                events.Add(Name().ToUpperInvariant())
            Loop While AcceptOp(",")
            If AcceptKw("NOT") Then ExpectKw("FOR") : ExpectKw("REPLICATION")
            ExpectKw("AS")
            Return m_I
        End Function

        Public Function CurrentIndex() As Integer
            Return m_I
        End Function
    End Class

End Namespace
