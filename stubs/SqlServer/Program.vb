' Stand-in for SQL Server (not a database server): the program. It reads its settings (SqlServer.ini beside the exe,
' then command-line options) and listens on 127.0.0.1 for the programs' System.Data.SqlClient connections.
'   Port=1433            --port N
'   DataDir=SqlServerData (beside the exe unless rooted)   --data DIR
'   User=sa              --user NAME
'   Password=sa          --password TEXT
Imports System.IO

Namespace SqlServerStandIn

    ''' <summary>
    ''' Settings apply in the order they are read, so a command-line value overrides the same INI
    ''' key, and a first pass over the arguments looks only for --config. Unlike SQL Server, one
    ''' fixed login name and password is the only account.
    ''' </summary>
    Friend Module Program
        Function Main(ByVal args As String()) As Integer
            Dim exeDir = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
            Dim s As New Server With {.DataDir = "SqlServerData"}
            Dim ini = Path.Combine(exeDir, "SqlServer.ini")
            Dim i = 0
            While i < args.Length
                If args(i) = "--config" AndAlso i + 1 < args.Length Then ini = args(i + 1)
                i += 1
            End While
            If File.Exists(ini) Then
                For Each line In File.ReadAllLines(ini)
                    Dim t = line.Trim()
                    If t = "" OrElse t.StartsWith(";") OrElse t.StartsWith("#") OrElse t.StartsWith("[") Then Continue For
                    Dim eq = t.IndexOf("="c)
                    If eq < 0 Then Continue For
                    SetOption(s, t.Substring(0, eq).Trim(), t.Substring(eq + 1).Trim())
                Next
            End If
            i = 0
            While i < args.Length
                Dim a = args(i)
                If a.StartsWith("--") AndAlso i + 1 < args.Length Then
                    SetOption(s, a.Substring(2), args(i + 1))
                    i += 2
                ElseIf a = "-h" OrElse a = "--help" Then
                    Console.WriteLine("SqlServer.exe [--port N] [--data DIR] [--user NAME] [--password TEXT] [--config FILE]")
                    Return 0
                Else
                    Console.Error.WriteLine("unknown option " & a)
                    Return 2
                End If
            End While
            If Not Path.IsPathRooted(s.DataDir) Then s.DataDir = Path.Combine(exeDir, s.DataDir)
            s.Start()
            Return 0
        End Function

        Private Sub SetOption(ByVal s As Server, ByVal key As String, ByVal value As String)
            Select Case key.ToLowerInvariant()
                Case "port" : s.Port = CInt(value)
                Case "data", "datadir" : s.DataDir = value
                Case "user" : s.User = value
                Case "password" : s.Password = value
                Case "config"
                Case Else : Console.Error.WriteLine("unknown setting " & key)
            End Select
        End Sub
    End Module

End Namespace
