' Stand-in for SQL Server (not a database server): the system procedures that the programs and SqlClient call:
' sp_executesql, sp_helptext, xp_fileexist, sp_attach_db, sp_procedure_params_* (SqlCommandBuilder.DeriveParameters),
' sp_databases, sp_tables, sp_rename, and the login/permission procedures, which change nothing here.
Imports System.IO

Namespace SqlServerStandIn

    Friend Module SystemProcedures
        Private ReadOnly Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "sp_executesql", "sp_helptext", "xp_fileexist", "sp_attach_db", "sp_attach_single_file_db", "sp_procedure_params_managed",
            "sp_procedure_params_100_managed", "sp_procedure_params_rowset", "sp_databases", "sp_tables", "sp_rename", "sp_addlogin",
            "sp_password", "sp_grantdbaccess", "sp_adduser", "sp_droplogin", "sp_dropuser", "sp_defaultdb", "sp_addsrvrolemember",
            "sp_addrolemember", "sp_dboption", "sp_addextendedproperty", "sp_configure", "sp_change_users_login", "sp_changedbowner",
            "sp_grantlogin", "sp_revokedbaccess", "sp_reset_connection", "sp_detach_db"}

        Public Function IsSystem(ByVal name As String) As Boolean
            Return Names.Contains(name)
        End Function

        ''' <summary>"@a int, @b nvarchar(50) output" as parameter definitions.</summary>
        Public Function ParseParamDecl(ByVal decl As String) As List(Of ParamDef)
            Dim list As New List(Of ParamDef)
            If String.IsNullOrWhiteSpace(decl) Then Return list
            Dim toks = Lexer.Tokenize(decl)
            Dim i = 0
            While i < toks.Count AndAlso toks(i).Kind <> TK.EOF
                If toks(i).Kind <> TK.Var Then i += 1 : Continue While
                Dim p As New ParamDef With {.Name = toks(i).Text}
                i += 1
                If toks(i).IsKw("AS") Then i += 1
                Dim ty = toks(i).Text.ToLowerInvariant()
                i += 1
                If toks(i).IsOp("(") Then
                    Dim a = toks(i + 1).Text
                    If a.Equals("max", StringComparison.OrdinalIgnoreCase) Then a = "-1"
                    i += 2
                    If toks(i).IsOp(",") Then a &= "," & toks(i + 1).Text : i += 2
                    ty &= "(" & a & ")"
                    i += 1
                End If
                p.Type = ty
                While toks(i).Kind = TK.Ident
                    If toks(i).IsKw("OUTPUT") OrElse toks(i).IsKw("OUT") Then p.IsOutput = True
                    i += 1
                End While
                list.Add(p)
            End While
            Return list
        End Function

        Private Function Arg(ByVal args As List(Of KeyValuePair(Of String, Object)), ByVal index As Integer, ByVal name As String) As Object
            For Each a In args
                If a.Key IsNot Nothing AndAlso a.Key.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return If(a.Value Is Engine.DefaultMarker, Nothing, a.Value)
            Next
            If index < args.Count AndAlso args(index).Key Is Nothing Then Return If(args(index).Value Is Engine.DefaultMarker, Nothing, args(index).Value)
            Return Nothing
        End Function

        Public Function Run(ByVal e As Engine, ByVal name As String, ByVal args As List(Of KeyValuePair(Of String, Object))) As Object
            Select Case name.ToLowerInvariant()
                Case "sp_executesql"
                    Dim stmt = Conv.ToText(Arg(args, 0, "@statement"))
                    Dim decl = ParseParamDecl(Conv.ToText(Arg(args, 1, "@params")))
                    Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For Each d In decl
                        vars(d.Name.ToLowerInvariant()) = Nothing
                    Next
                    For i = 2 To args.Count - 1
                        Dim n = If(args(i).Key, If(i - 2 < decl.Count, decl(i - 2).Name, Nothing))
                        If n IsNot Nothing Then vars(n.ToLowerInvariant()) = args(i).Value
                    Next
                    e.RunBatch(stmt, vars, Nothing)
                Case "sp_helptext"
                    Dim obj = Conv.ToText(Arg(args, 0, "@objname"))
                    Dim n = obj.Split("."c).Last().Trim("["c, "]"c)
                    Dim d = e.Db()
                    Dim def As String = Nothing
                    If d.Scalar("SELECT 1 FROM sqlite_master WHERE name='__routines'") IsNot Nothing Then
                        def = Conv.ToText(d.Scalar("SELECT definition FROM ""__routines"" WHERE name=@n", New Dictionary(Of String, Object) From {{"@n", n}}))
                    End If
                    If def Is Nothing Then Throw New SqlError("The object '" & obj & "' does not exist in database '" & e.Session.Database & "' or is invalid for this operation.", 15009)
                    Dim rows As New List(Of Object())
                    For Each line In def.Replace(vbCrLf, vbLf).Split(vbLf(0))
                        rows.Add(New Object() {line & vbCrLf})
                    Next
                    e.EmitTable({"Text"}, {"nvarchar(255)"}, rows)
                Case "xp_fileexist"
                    Dim p = e.Server.MapPath(Conv.ToText(Arg(args, 0, "@filename")))
                    Dim isFile = p IsNot Nothing AndAlso File.Exists(p)
                    Dim isDir = p IsNot Nothing AndAlso Directory.Exists(p)
                    Dim parent = p IsNot Nothing AndAlso Directory.Exists(Path.GetDirectoryName(p.TrimEnd("/"c) & If(isDir, "/", "")))
                    e.EmitTable({"File Exists", "File is a Directory", "Parent Directory Exists"}, {"int", "int", "int"},
                                New List(Of Object()) From {New Object() {If(isFile, 1L, 0L), If(isDir, 1L, 0L), If(parent OrElse isDir, 1L, 0L)}})
                Case "sp_attach_db", "sp_attach_single_file_db"
                    Dim db = Conv.ToText(Arg(args, 0, "@dbname"))
                    Dim f = Conv.ToText(Arg(args, 1, If(name.ToLowerInvariant() = "sp_attach_db", "@filename1", "@physname")))
                    e.Server.Restore(e.Session, db, e.Server.MapPath(f), True)
                Case "sp_detach_db"
                    ' SQL Server detaches the database here. This stub never does; it always
                    ' raises error 2812 instead.
                    Throw New SqlError("sp_detach_db is not supported by the stand-in (databases live in its data folder).", 2812)
                Case "sp_procedure_params_managed", "sp_procedure_params_100_managed", "sp_procedure_params_rowset"
                    ProcedureParams(e, Conv.ToText(Arg(args, 0, "@procedure_name")))
                Case "sp_databases"
                    Dim rows As New List(Of Object())
                    For Each db In e.Server.ListDatabases()
                        ' In this stub, DATABASE_SIZE is always 0 and REMARKS is always NULL. SQL
                        ' Server reports each database's size in kilobytes.
                        rows.Add(New Object() {db, 0L, Nothing})
                    Next
                    e.EmitTable({"DATABASE_NAME", "DATABASE_SIZE", "REMARKS"}, {"nvarchar(128)", "int", "varchar(254)"}, rows)
                Case "sp_tables"
                    Dim rows As New List(Of Object())
                    ' This stub ignores every argument of sp_tables, so no name, owner or type
                    ' filter applies. It lists only user tables and views, always with owner dbo.
                    ' SQL Server applies those filters, also returns system tables, and reports
                    ' each object's real schema.
                    For Each r In e.Db().Query("SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' AND name NOT LIKE '\_\_%' ESCAPE '\' ORDER BY name").Rows
                        rows.Add(New Object() {e.Session.Database, "dbo", r(0), If(CStr(r(1)) = "table", "TABLE", "VIEW"), Nothing})
                    Next
                    e.EmitTable({"TABLE_QUALIFIER", "TABLE_OWNER", "TABLE_NAME", "TABLE_TYPE", "REMARKS"}, {"nvarchar(128)", "nvarchar(128)", "nvarchar(128)", "varchar(32)", "varchar(254)"}, rows)
                Case "sp_rename"
                    Dim objName = Conv.ToText(Arg(args, 0, "@objname"))
                    Dim newName = Conv.ToText(Arg(args, 1, "@newname"))
                    Dim kind = Conv.ToText(Arg(args, 2, "@objtype"))
                    Dim parts = objName.Split("."c).Select(Function(x) x.Trim("["c, "]"c)).ToList()
                    Try
                        ' Any @objtype other than COLUMN is treated as a table rename here, and no
                        ' caution message is sent. SQL Server also renames indexes and other
                        ' object kinds, and it warns that renaming can break scripts.
                        If kind IsNot Nothing AndAlso kind.Equals("column", StringComparison.OrdinalIgnoreCase) Then
                            e.Db().Execute("ALTER TABLE " & Parser.Q(parts(parts.Count - 2)) & " RENAME COLUMN " & Parser.Q(parts(parts.Count - 1)) & " TO " & Parser.Q(newName))
                        Else
                            e.Db().Execute("ALTER TABLE " & Parser.Q(parts(parts.Count - 1)) & " RENAME TO " & Parser.Q(newName))
                        End If
                    Catch ex As SqliteException
                        Throw Engine.MapError(ex.Message)
                    End Try
                Case Else
                    ' logins, users, options: nothing to do in the stand-in
            End Select
            Return 0L
        End Function

        Private Function ManagedType(ByVal t As SqlType) As Integer
            Select Case t.Base
                Case "bigint" : Return 0
                Case "binary" : Return 1
                Case "bit" : Return 2
                Case "char" : Return 3
                Case "datetime", "datetime2" : Return 4
                Case "decimal", "numeric" : Return 5
                Case "float" : Return 6
                Case "image" : Return 7
                Case "int" : Return 8
                Case "money" : Return 9
                Case "nchar" : Return 10
                Case "ntext" : Return 11
                Case "nvarchar", "sysname" : Return 12
                Case "real" : Return 13
                Case "uniqueidentifier" : Return 14
                Case "smalldatetime" : Return 15
                Case "smallint" : Return 16
                Case "smallmoney" : Return 17
                Case "text" : Return 18
                Case "timestamp" : Return 19
                Case "tinyint" : Return 20
                Case "varbinary" : Return 21
                Case "varchar" : Return 22
                Case "date" : Return 31
                Case Else : Return 12
            End Select
        End Function

        Private Function OleDbType(ByVal t As SqlType) As Integer
            Select Case t.Base
                Case "int" : Return 3
                Case "smallint" : Return 2
                Case "tinyint" : Return 17
                Case "bigint" : Return 20
                Case "bit" : Return 11
                Case "decimal", "numeric" : Return 131
                Case "money", "smallmoney" : Return 6
                Case "float" : Return 5
                Case "real" : Return 4
                Case "datetime", "smalldatetime", "date", "datetime2" : Return 135
                Case "char", "varchar", "text" : Return 129
                Case "binary", "varbinary", "image", "timestamp" : Return 128
                Case "uniqueidentifier" : Return 72
                Case Else : Return 130
            End Select
        End Function

        ''' <summary>The parameter list of a procedure as SqlCommandBuilder.DeriveParameters reads it.</summary>
        Private Sub ProcedureParams(ByVal e As Engine, ByVal procName As String)
            Dim r = e.GetRoutine(procName)
            Dim rows As New List(Of Object())
            If r IsNot Nothing AndAlso r.Type = "P" Then
                rows.Add(ParamRow(e, r, "@RETURN_VALUE", "int", 0, 4))
                For i = 0 To r.Params.Count - 1
                    Dim p = r.Params(i)
                    rows.Add(ParamRow(e, r, p.Name, p.Type, i + 1, If(p.IsOutput, 2, 1)))
                Next
            End If
            e.EmitTable({"PROCEDURE_CATALOG", "PROCEDURE_SCHEMA", "PROCEDURE_NAME", "PARAMETER_NAME", "ORDINAL_POSITION", "PARAMETER_TYPE", "PARAMETER_HASDEFAULT",
                         "PARAMETER_DEFAULT", "IS_NULLABLE", "DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH", "CHARACTER_OCTET_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE",
                         "DESCRIPTION", "TYPE_NAME", "LOCAL_TYPE_NAME", "SS_DATA_TYPE", "MANAGED_DATA_TYPE", "TYPE_CATALOG_NAME", "TYPE_SCHEMA_NAME",
                         "XML_COLLECTION_CATALOG_NAME", "XML_COLLECTION_SCHEMA_NAME", "XML_COLLECTION_NAME", "SS_XML_SCHEMACOLLECTION_CATALOGNAME",
                         "SS_XML_SCHEMACOLLECTION_SCHEMANAME", "SS_XML_SCHEMACOLLECTIONNAME", "SS_UDT_CATALOGNAME", "SS_UDT_SCHEMANAME", "SS_UDT_NAME", "SS_UDT_ASSEMBLY_TYPENAME"},
                        {"nvarchar(128)", "nvarchar(128)", "nvarchar(134)", "nvarchar(128)", "smallint", "smallint", "bit", "nvarchar(1)", "bit", "smallint", "int", "int",
                         "smallint", "smallint", "nvarchar(1)", "nvarchar(128)", "nvarchar(128)", "tinyint", "smallint", "nvarchar(128)", "nvarchar(128)", "nvarchar(128)",
                         "nvarchar(128)", "nvarchar(128)", "nvarchar(128)", "nvarchar(128)", "nvarchar(128)", "nvarchar(128)", "nvarchar(128)", "nvarchar(128)", "nvarchar(1)"}, rows)
        End Sub

        Private Function ParamRow(ByVal e As Engine, ByVal r As Routine, ByVal pname As String, ByVal ptype As String, ByVal ordinal As Integer, ByVal direction As Integer) As Object()
            Dim t = SqlType.Parse(ptype)
            Dim maxLen As Object = Nothing
            If t.IsText OrElse t.Base.Contains("binary") OrElse t.Base = "image" Then
                maxLen = CLng(If(t.Length = -2, If(t.Base = "text" OrElse t.Base = "ntext" OrElse t.Base = "image", 2147483647, 1), If(t.Length = -1, 0, t.Length)))
            End If
            Dim prec As Object = Nothing, scale As Object = Nothing
            If t.Base = "decimal" OrElse t.Base = "numeric" Then
                prec = CLng(If(t.Length > 0, t.Length, 18))
                scale = CLng(Math.Max(t.Scale, 0))
            ElseIf t.Base = "money" Then
                prec = 19L : scale = 4L
            ElseIf t.Base = "int" Then
                prec = 10L
            End If
            Return New Object() {e.Session.Database, "dbo", r.Name & ";1", pname, CLng(ordinal), CLng(direction), 0L, Nothing, 1L, CLng(OleDbType(t)), maxLen, maxLen,
                                 prec, scale, Nothing, t.Base, t.Base, 0L, CLng(ManagedType(t)), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                 Nothing, Nothing, Nothing, Nothing}
        End Function
    End Module

End Namespace
