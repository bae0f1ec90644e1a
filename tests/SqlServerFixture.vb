Imports System.IO
Imports System.Net.Sockets
Imports Xunit

' Starts the SQL Server stand-in (stubs/SqlServer, built into out/) on a free port with an empty data folder
' for the tests of one class (IClassFixture), and stops it after them.
Public Class SqlServerFixture
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly DataDir As String
    Private ReadOnly m_Process As Process

    Public Sub New()
        ' Port 0 lets the system pick a free loopback port; the listener is stopped at once so the
        ' server process can bind that port itself.
        Dim l As New TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        DataDir = Path.Combine(Path.GetTempPath(), "easy-tests-" & Port)
        ' Deleting any folder left behind under the same port means the server always starts on an
        ' empty data folder.
        If Directory.Exists(DataDir) Then Directory.Delete(DataDir, True)
        Directory.CreateDirectory(DataDir)
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe")
        m_Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ --port " & Port & " --data """ & DataDir & """ --user sa --password sa") With {.UseShellExecute = False})
        ' Polls up to 100 times, 100 ms apart (about 10 seconds); the first connection that
        ' succeeds returns from the constructor.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("the SQL Server stand-in did not start")
    End Sub

    Public Function ConnectionString(ByVal Database As String, Optional ByVal Password As String = "sa") As String
        Return "Data Source=127.0.0.1," & Port & ";Initial Catalog=" & Database & ";User ID=sa;Password=" & Password
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit runs even after Kill, so the process is gone before Dispose returns.
        If Not m_Process.HasExited Then m_Process.Kill()
        m_Process.WaitForExit()
    End Sub
End Class
