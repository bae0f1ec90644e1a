' Stand-in for the FTP client FtpConnection (imported here as Easy.FtpSupport, not available), with only
' the members this project calls: connecting with a user name and password (port 21 or another), the
' current directory, uploading a stream or a file, downloading to a file, asking whether a file exists,
' deleting a file and closing. It is a small working replacement over .NET's FTP client classes
' (FtpWebRequest): every call is one FTP request (a fresh login) in binary, passive mode.
' Remote names are relative to the current directory unless they start with "/".

Imports System.IO
Imports System.Net

Namespace Easy.FtpSupport

    ''' <summary>A session with an FTP server. The constructor logs in and fails when that is not possible.</summary>
    Public Class FtpConnection

        Private ReadOnly m_Host As String
        Private ReadOnly m_Port As Integer
        Private ReadOnly m_Credentials As NetworkCredential
        ''' <summary>The current directory: "" for the login directory, otherwise a path such as "docs/2024" or "/pub".</summary>
        Private m_Directory As String = ""
        Private m_Closed As Boolean
        ''' <summary>The directory the server put the session in at login.</summary>
        Private m_LoginDirectory As String = "/"

        ''' <summary>Connects to the server on port 21.</summary>
        Public Sub New(ByVal Host As String, ByVal UserName As String, ByVal Password As String)
            Me.New(Host, 21S, UserName, Password)
        End Sub

        ''' <summary>Connects to the server on the given port.</summary>
        Public Sub New(ByVal Host As String, ByVal Port As Short, ByVal UserName As String, ByVal Password As String)
            Host = If(Host, "").Trim()
            If Host.StartsWith("ftp://", StringComparison.OrdinalIgnoreCase) Then Host = Host.Substring(6)
            Host = Host.TrimEnd("/"c)
            If Host = "" Then Throw New ArgumentException("No FTP server was given.", "Host")
            m_Host = Host
            m_Port = If(Port > 0, Port, 21)
            If String.IsNullOrEmpty(UserName) Then
                m_Credentials = New NetworkCredential("anonymous", "anonymous@")
            Else
                m_Credentials = New NetworkCredential(UserName, If(Password, ""))
            End If
            ' Logging in and asking for the directory shows at once whether the server can be used.
            m_LoginDirectory = GetCurrentDirectory()
        End Sub

        ''' <summary>Changes the current directory; it fails when the directory does not exist.</summary>
        Public Sub SetCurrentDirectory(ByVal DirectoryName As String)
            Dim NewDirectory As String = Combine(If(DirectoryName, "")).TrimEnd("/"c)
            Using Request(NewDirectory & "/", WebRequestMethods.Ftp.ListDirectory).GetResponse()
            End Using
            m_Directory = NewDirectory
        End Sub

        ''' <summary>Returns the current directory. It asks the server, so it fails when the server cannot be reached.</summary>
        Public Function GetCurrentDirectory() As String
            Dim LoginDirectory As String = m_LoginDirectory
            Using Response As FtpWebResponse = CType(Request("", WebRequestMethods.Ftp.PrintWorkingDirectory).GetResponse(), FtpWebResponse)
                ' The answer is 257 "<directory>" ...; a doubled quote stands for one.
                Dim Status As String = Response.StatusDescription
                Dim First As Integer = Status.IndexOf(""""c)
                Dim Last As Integer = Status.LastIndexOf(""""c)
                If First >= 0 AndAlso Last > First Then LoginDirectory = Status.Substring(First + 1, Last - First - 1).Replace("""""", """")
            End Using
            If m_Directory.StartsWith("/") Then Return m_Directory
            If m_Directory = "" Then Return LoginDirectory
            Return LoginDirectory.TrimEnd("/"c) & "/" & m_Directory
        End Function

        ''' <summary>Uploads the rest of a stream as a remote file, replacing a file of that name.</summary>
        Public Sub PutStream(ByVal Source As Stream, ByVal RemoteFileName As String)
            Dim r As FtpWebRequest = Request(Combine(RemoteFileName), WebRequestMethods.Ftp.UploadFile)
            Using Target As Stream = r.GetRequestStream()
                Source.CopyTo(Target)
            End Using
            Using r.GetResponse()
            End Using
        End Sub

        ''' <summary>Uploads a local file as a remote file.</summary>
        Public Sub PutFile(ByVal LocalFileName As String, ByVal RemoteFileName As String)
            Using Source As New FileStream(LocalFileName, FileMode.Open, FileAccess.Read)
                PutStream(Source, RemoteFileName)
            End Using
        End Sub

        ''' <summary>
        ''' Downloads a remote file to a local file. With FailIfExists an existing local file is an
        ''' error, otherwise it is replaced; the local file then gets the given attributes.
        ''' </summary>
        Public Sub GetFile(ByVal RemoteFileName As String, ByVal LocalFileName As String, ByVal FailIfExists As Boolean, ByVal Attributes As FileAttributes)
            If File.Exists(LocalFileName) Then
                If FailIfExists Then Throw New IOException("The local file already exists: " & LocalFileName)
                File.SetAttributes(LocalFileName, FileAttributes.Normal)
            End If
            Dim Data As New MemoryStream
            Using Response As WebResponse = Request(Combine(RemoteFileName), WebRequestMethods.Ftp.DownloadFile).GetResponse()
                Using Source As Stream = Response.GetResponseStream()
                    Source.CopyTo(Data)
                End Using
            End Using
            File.WriteAllBytes(LocalFileName, Data.ToArray())
            File.SetAttributes(LocalFileName, If(Attributes = 0, FileAttributes.Normal, Attributes))
        End Sub

        ''' <summary>
        ''' Whether the remote file exists. It asks for the file's time stamp (MDTM), which servers answer
        ''' whatever the transfer type; a server without that command is asked for the directory listing.
        ''' </summary>
        Public Function FileExist(ByVal RemoteFileName As String) As Boolean
            Dim Path As String = Combine(RemoteFileName)
            Try
                Using Request(Path, WebRequestMethods.Ftp.GetDateTimestamp).GetResponse()
                End Using
                Return True
            Catch ex As WebException
                Dim Response As FtpWebResponse = TryCast(ex.Response, FtpWebResponse)
                If Response Is Nothing Then Throw
                If Response.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then Return False
                If Response.StatusCode <> FtpStatusCode.CommandSyntaxError AndAlso Response.StatusCode <> FtpStatusCode.CommandNotImplemented _
                    AndAlso Response.StatusCode <> FtpStatusCode.ArgumentSyntaxError Then Throw
            End Try
            Dim Slash As Integer = Path.LastIndexOf("/"c)
            Dim Name As String = Path.Substring(Slash + 1)
            Using Listing As WebResponse = Request(If(Slash >= 0, Path.Substring(0, Slash + 1), ""), WebRequestMethods.Ftp.ListDirectory).GetResponse()
                Using Reader As New StreamReader(Listing.GetResponseStream())
                    Dim Line As String = Reader.ReadLine()
                    While Line IsNot Nothing
                        Line = Line.Trim().Replace("\"c, "/"c)
                        If Line.Substring(Line.LastIndexOf("/"c) + 1) = Name Then Return True
                        Line = Reader.ReadLine()
                    End While
                End Using
            End Using
            Return False
        End Function

        ''' <summary>Deletes the remote file.</summary>
        Public Sub DeleteFile(ByVal RemoteFileName As String)
            Using Request(Combine(RemoteFileName), WebRequestMethods.Ftp.DeleteFile).GetResponse()
            End Using
        End Sub

        ''' <summary>Ends the session; later calls fail.</summary>
        Public Sub Close()
            m_Closed = True
        End Sub

        ''' <summary>The path of a remote name: an absolute name as it is, a relative one under the current directory.</summary>
        Private Function Combine(ByVal Name As String) As String
            Name = Name.Replace("\"c, "/"c)
            If Name.StartsWith("/") OrElse m_Directory = "" Then Return Name
            Return m_Directory & "/" & Name
        End Function

        ''' <summary>A request for a path; an absolute path is sent as such (%2F), a relative one is taken from the login directory.</summary>
        Private Function Request(ByVal Path As String, ByVal Method As String) As FtpWebRequest
            If m_Closed Then Throw New ObjectDisposedException("FtpConnection", "The FTP connection is closed.")
            Dim Segments As New List(Of String)
            For Each Segment As String In Path.Split("/"c)
                If Segment <> "" Then Segments.Add(Uri.EscapeDataString(Segment))
            Next
            Dim UriText As String = "ftp://" & m_Host & ":" & m_Port & "/" & If(Path.StartsWith("/"), "%2F", "") & String.Join("/", Segments.ToArray())
            If Path.EndsWith("/") AndAlso Segments.Count > 0 Then UriText &= "/"
            Dim r As FtpWebRequest = CType(WebRequest.Create(New Uri(UriText)), FtpWebRequest)
            r.Method = Method
            r.Credentials = m_Credentials
            r.UseBinary = True
            r.UsePassive = True
            r.KeepAlive = False
            r.Timeout = 30000
            Return r
        End Function
    End Class

End Namespace
