' Stand-in for SQL Server (not a database server): the listener on 127.0.0.1 and the databases of the data folder (one
' SQLite file "<name>.sqlite" per database): create, drop, backup (a copy of the file), restore and attach (file
' copies into the data folder; a backup file that is a T-SQL script is run into the new database), and the mapping
' of the Windows paths that the programs send to this machine's paths.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace SqlServerStandIn

    ''' <summary>
    ''' Keeps each database as one SQLite file named after it, and keeps a generation counter per
    ''' database name that sessions compare to notice a drop or restore. Unlike SQL Server, it
    ''' starts one background thread for every accepted connection, with no limit on connections.
    ''' </summary>
    Friend Class Server
        Public DataDir As String
        Public User As String = "sa"
        Public Password As String = "sa"
        Public Port As Integer = 1433
        Public ServerName As String = "(local)"
        Public RoutineGen As Integer
        Public DatabaseListGen As Integer
        Private ReadOnly m_Gens As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private m_NextSpid As Integer = 51
        Public ReadOnly Lock As New Object
        Public ReadOnly Sessions As New List(Of Session)
        Private Shared ReadOnly SystemDbs As String() = {"master", "tempdb", "model", "msdb"}

        Public Sub Start()
            Directory.CreateDirectory(DataDir)
            Using m As New SqliteDb(DbPath("master"))
            End Using
            Dim listener As New TcpListener(IPAddress.Loopback, Port)
            listener.Start()
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & Port & ", data folder " & DataDir)
            While True
                Dim client = listener.AcceptTcpClient()
                client.NoDelay = True
                Dim s As New Session(Me, Interlocked.Increment(m_NextSpid))
                Dim t As New Thread(Sub() s.Run(client)) With {.IsBackground = True}
                t.Start()
            End While
        End Sub

        Public Sub BumpRoutines()
            Interlocked.Increment(RoutineGen)
        End Sub

        Public Function Generation(ByVal name As String) As Integer
            SyncLock m_Gens
                Dim g = 0
                m_Gens.TryGetValue(name, g)
                Return g
            End SyncLock
        End Function

        Private Sub BumpDb(ByVal name As String)
            SyncLock m_Gens
                m_Gens(name) = Generation(name) + 1
            End SyncLock
            Interlocked.Increment(DatabaseListGen)
        End Sub

        ''' <summary>The name of an existing database as its file spells it (names are case-insensitive).</summary>
        Public Function CanonicalName(ByVal name As String) As String
            For Each s In SystemDbs
                If s.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            If Directory.Exists(DataDir) Then
                For Each f In Directory.GetFiles(DataDir, "*.sqlite")
                    Dim n = Path.GetFileNameWithoutExtension(f)
                    If n.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return n
                Next
            End If
            Return name
        End Function

        Public Function DbPath(ByVal name As String) As String
            Return Path.Combine(DataDir, CanonicalName(name) & ".sqlite")
        End Function

        Public Function Exists(ByVal name As String) As Boolean
            If SystemDbs.Any(Function(s) s.Equals(name, StringComparison.OrdinalIgnoreCase)) Then Return True
            Return File.Exists(DbPath(name))
        End Function

        Public Function ListDatabases() As List(Of String)
            Dim list As New List(Of String)(SystemDbs)
            For Each f In Directory.GetFiles(DataDir, "*.sqlite").OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
                Dim n = Path.GetFileNameWithoutExtension(f)
                If Not list.Any(Function(x) x.Equals(n, StringComparison.OrdinalIgnoreCase)) Then list.Add(n)
            Next
            Return list
        End Function

        ''' <summary>
        ''' Ids are positions in the alphabetical list, so a user database's id changes when another
        ''' database is created or dropped, unlike SQL Server's fixed database_id.
        ''' </summary>
        Public Function DatabaseId(ByVal name As String) As Integer
            Dim i = ListDatabases().FindIndex(Function(x) x.Equals(name, StringComparison.OrdinalIgnoreCase))
            Return If(i < 0, 0, i + 1)
        End Function

        Public Function CreateDate(ByVal name As String) As String
            Dim p = DbPath(name)
            ' The date comes from the file's creation time, or the present time when there is no
            ' file, rather than from a stored creation date as in SQL Server.
            Return Conv.DateText(If(File.Exists(p), File.GetCreationTime(p), DateTime.Now))
        End Function

        ''' <summary>A path as the programs write it (C:\Data\x.bak) as a path here: the drive letter goes, backslashes become
        ''' slashes (as MONO_IOMAP does for the programs); a relative path lies in the data folder.</summary>
        Public Function MapPath(ByVal p As String) As String
            If p Is Nothing Then Return Nothing
            Dim s = p.Trim().Replace("\"c, "/"c)
            If s.Length >= 2 AndAlso s(1) = ":"c AndAlso Char.IsLetter(s(0)) Then s = s.Substring(2)
            If s = "" Then s = "/"
            If Not s.StartsWith("/") Then s = Path.Combine(DataDir, s)
            Return s
        End Function

        Private Shared Sub CheckName(ByVal name As String)
            If name Is Nothing OrElse name.Trim() = "" OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.Contains("/") Then
                Throw New SqlError("Incorrect database name '" & name & "'.", 102, 15)
            End If
        End Sub

        Public Sub CreateDatabase(ByVal name As String)
            CheckName(name)
            SyncLock Lock
                If Exists(name) AndAlso File.Exists(DbPath(name)) Then Throw New SqlError("Database '" & name & "' already exists. Choose a different database name.", 1801)
                Using d As New SqliteDb(Path.Combine(DataDir, name & ".sqlite"))
                End Using
                BumpDb(name)
            End SyncLock
        End Sub

        Public Sub DropDatabase(ByVal s As Session, ByVal name As String, ByVal ifExists As Boolean)
            SyncLock Lock
                If Not File.Exists(DbPath(name)) OrElse SystemDbs.Contains(CanonicalName(name)) Then
                    If ifExists Then Return
                    Throw New SqlError("Cannot drop the database '" & name & "', because it does not exist or you do not have permission.", 3701, 11)
                End If
                ' Only the calling session's use blocks the drop. Other sessions using the
                ' database do not, unlike SQL Server, which refuses while any session is connected
                ' to it.
                If s.Database.Equals(name, StringComparison.OrdinalIgnoreCase) Then Throw New SqlError("Cannot drop database """ & name & """ because it is currently in use.", 3702)
                s.CloseConnections(name)
                Dim p = DbPath(name)
                File.Delete(p)
                If File.Exists(p & "-journal") Then File.Delete(p & "-journal")
                BumpDb(name)
            End SyncLock
        End Sub

        Public Sub Backup(ByVal s As Session, ByVal name As String, ByVal target As String)
            If Not Exists(name) Then Throw New SqlError("Database '" & name & "' does not exist. Make sure that the name is entered correctly.", 911)
            Dim t = MapPath(target)
            Try
                Dim dir = Path.GetDirectoryName(t)
                If Not Directory.Exists(dir) Then Throw New SqlError("Cannot open backup device '" & target & "'. Operating system error 3(The system cannot find the path specified.).", 3201)
                If File.Exists(t) Then File.Delete(t)
                Using d As New SqliteDb(DbPath(name))
                    ' The backup is a compacted SQLite database file, not SQL Server's backup
                    ' media format, so a real SQL Server cannot restore it.
                    d.Execute("VACUUM INTO @p", New Dictionary(Of String, Object) From {{"@p", t}})
                End Using
            Catch ex As SqliteException
                Throw New SqlError("BACKUP DATABASE is terminating abnormally. " & ex.Message, 3013)
            Catch ex As IOException
                Throw New SqlError("Cannot open backup device '" & target & "'. " & ex.Message, 3201)
            Catch ex As UnauthorizedAccessException
                Throw New SqlError("Cannot open backup device '" & target & "'. Operating system error 5(Access is denied.).", 3201)
            End Try
        End Sub

        Private Shared Function IsSqliteFile(ByVal p As String) As Boolean
            Try
                Using f = File.OpenRead(p)
                    Dim b(15) As Byte
                    If f.Read(b, 0, 16) < 16 Then Return False
                    Return Text.Encoding.ASCII.GetString(b, 0, 15) = "SQLite format 3"
                End Using
            Catch ex As IOException
                Return False
            End Try
        End Function

        ''' <summary>A backup file that is a T-SQL script (text, not a SQLite file): it is run into a new database file, which
        ''' is then restored as a backup. Returns that file's path (the caller deletes it).</summary>
        Private Function BuildFromScript(ByVal name As String, ByVal source As String) As String
            Dim script = File.ReadAllText(source, System.Text.Encoding.UTF8)
            If script.IndexOf(ChrW(0)) >= 0 Then Throw New SqlError("The media family on device '" & source & "' is incorrectly formed. SQL Server cannot process this media family.", 3241)
            Dim tmpName = "__restore_" & name & "_" & Interlocked.Increment(m_NextSpid)
            Dim tmpPath = Path.Combine(DataDir, tmpName & ".sqlite")
            Using d As New SqliteDb(tmpPath)
            End Using
            Dim saveCurrent = Engine.Current
            Dim runner As New Session(Me, 0) With {.Database = tmpName}
            Try
                Dim e As New Engine(runner)
                e.RunBatch(script, Nothing, Nothing)
            Catch ex As Exception
                runner.CloseConnections(tmpName)
                File.Delete(tmpPath)
                Dim msg = If(TypeOf ex Is SqliteException, Engine.MapError(ex.Message).Message, ex.Message)
                Throw New SqlError("RESTORE DATABASE is terminating abnormally. The script '" & source & "' failed: " & msg, 3013)
            Finally
                runner.CloseConnections(tmpName)
                Engine.Current = saveCurrent
            End Try
            Return tmpPath
        End Function

        ''' <summary>RESTORE DATABASE and sp_attach_db: the file becomes the database (a copy in the data folder); a file that
        ''' is a T-SQL script is run into the new database.</summary>
        Public Sub Restore(ByVal s As Session, ByVal name As String, ByVal source As String, Optional ByVal attach As Boolean = False)
            CheckName(name)
            If Not File.Exists(source) Then Throw New SqlError("Cannot open backup device '" & source & "'. Operating system error 2(The system cannot find the file specified.).", 3201)
            If Not IsSqliteFile(source) Then
                If attach AndAlso File.Exists(DbPath(name)) Then Throw New SqlError("Database '" & name & "' already exists. Choose a different database name.", 1801)
                Dim built = BuildFromScript(name, source)
                Try
                    Restore(s, name, built, attach)
                Finally
                    File.Delete(built)
                End Try
                Return
            End If
            SyncLock Lock
                If attach AndAlso File.Exists(DbPath(name)) Then Throw New SqlError("Database '" & name & "' already exists. Choose a different database name.", 1801)
                Dim target = If(File.Exists(DbPath(name)), DbPath(name), Path.Combine(DataDir, name & ".sqlite"))
                ' Restoring a file onto the database's own file does nothing.
                If Path.GetFullPath(target) = Path.GetFullPath(source) Then Return
                s.CloseConnections(name)
                Dim tmp = target & ".restoring"
                File.Copy(source, tmp, True)
                If File.Exists(target & "-journal") Then File.Delete(target & "-journal")
                If File.Exists(target) Then File.Delete(target)
                File.Move(tmp, target)
                BumpDb(name)
            End SyncLock
        End Sub
    End Class

End Namespace
