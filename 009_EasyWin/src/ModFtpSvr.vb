Imports System
Imports System.IO
Imports Easy.Win.EasyControl
Imports Easy.FtpSupport

''' <summary>
''' Reads file-server settings from t_r_syspara and runs FTP transfers over one shared connection.
''' FileStoreServer and ImageLoadServer build base URLs once and cache them in module fields. Every
''' upload, download, delete and read first calls ConnectFileStoreServer. It opens
''' FileStoreServerCnn lazily, or probes the existing one and reconnects if the probe throws, so
''' callers only need to pass a database connection.
''' </summary>
Module ModFtpSvr
    Private m_FileStoreServer As String
    Private m_ImageLoadServer As String

    Public Function FileStoreServer(ByVal Cnn As EasyDBConnection) As String
        If m_FileStoreServer = "" Then
            m_FileStoreServer = "ftp://" & Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@FileStoreServer'") & "/"
            Dim fp As String = Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@FileStorePath'")
            If fp <> "" Then
                m_FileStoreServer &= fp & "/"
            End If
        End If
        Return m_FileStoreServer
    End Function
    ''' <summary>
    ''' A configured HTTP image server wins and gets a trailing slash. Without one, the FTP store
    ''' URL is reused, and the result is cached once it is non-empty.
    ''' </summary>
    Public Function ImageLoadServer(ByVal Cnn As EasyDBConnection) As String
        If m_ImageLoadServer = "" Then
            m_ImageLoadServer = Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@ImageHttpServer'")
            If m_ImageLoadServer = "" Then
                m_ImageLoadServer = FileStoreServer(Cnn)
            Else
                m_ImageLoadServer &= "/"
            End If
        End If
        Return m_ImageLoadServer
    End Function
    ''' <summary>
    ''' Shared by every public member. It stays Nothing until a connection succeeds and is replaced
    ''' when a liveness probe fails.
    ''' </summary>
    Public FileStoreServerCnn As FtpConnection


    ''' <summary>
    ''' Used only for non-default ports. A constructor failure shows a message and is rethrown, so
    ''' FileStoreServerCnn stays Nothing.
    ''' </summary>
    Private Sub NewFtpSupport(ByVal server As String, ByVal port As Integer, ByVal username As String, ByVal psw As String)
        Try
            FileStoreServerCnn = New FtpConnection(server, CShort(port), username, psw)
        Catch ex As Exception
            MsgBox("请更新支持FTP端口的组件！")
            Throw
        End Try
    End Sub

    Private Sub ConnectFileStoreServer(ByVal Cnn As EasyDBConnection)
        If FileStoreServerCnn Is Nothing Then
            Dim FileStoreServer As String = Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@FileStoreServer'")
            Dim FileStoreServerPort As String = Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@FileStoreServerPort'")
            Dim FileStoreServerLoginUser As String = Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@FileStoreServerLoginUser'")
            Dim FileStoreServerLoginPSW As String = Cryptogram(Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@FileStoreServerLoginPSW'"))
            ' Port "21" or an empty setting uses the constructor without a port. Any other value
            ' goes through Val, so non-numeric text becomes 0.
            If FileStoreServerPort = "21" OrElse FileStoreServerPort = "" Then
                Try
                    FileStoreServerCnn = New FtpConnection(FileStoreServer, FileStoreServerLoginUser, FileStoreServerLoginPSW)
                Catch ex As Exception
                    MsgBox("文件服务器连接失败，请检查文件服务器及文件服务器配置！", MsgBoxStyle.Exclamation, "提示")
                    Throw
                End Try
            Else
                NewFtpSupport(FileStoreServer, CShort(Val(FileStoreServerPort)), FileStoreServerLoginUser, FileStoreServerLoginPSW)
            End If

            ' The working directory is set only on a new connection. A reused connection keeps
            ' whatever directory it is already in.
            Dim FileStorePath As String = Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='@@FileStorePath'")
            If FileStorePath <> "" Then
                FileStoreServerCnn.SetCurrentDirectory(FileStorePath)
            End If
        Else
            Try
                ' A cheap round trip that detects a dropped session. On failure the connection is
                ' closed and discarded, and the recursive call takes the first branch to
                ' reconnect.
                FileStoreServerCnn.GetCurrentDirectory()
            Catch ex As Exception
                FileStoreServerCnn.Close()
                FileStoreServerCnn = Nothing
                ConnectFileStoreServer(Cnn)
            End Try
        End If

    End Sub

    Public Sub UploadServerFile(ByVal Cnn As EasyDBConnection, ByVal data() As Byte, ByVal FileName As String)
        ConnectFileStoreServer(Cnn)
        ' Sends the bytes from memory under FileName, relative to the connection's current
        ' directory.
        Dim memST As New IO.MemoryStream(data)
        FileStoreServerCnn.PutStream(memST, FileName)
        memST.Dispose()
        memST = Nothing
    End Sub
    Public Sub UploadServerFile(ByVal Cnn As EasyDBConnection, ByVal localFileName As String, ByVal remoteFileName As String)
        ConnectFileStoreServer(Cnn)
        FileStoreServerCnn.PutFile(localFileName, remoteFileName)
    End Sub
    Public Sub DownloadServerFile(ByVal Cnn As EasyDBConnection, ByVal remoteFileName As String, ByVal localFileName As String)
        ConnectFileStoreServer(Cnn)
        FileStoreServerCnn.GetFile(remoteFileName, localFileName, False, FileAttributes.Normal)
    End Sub
    Public Sub DeleteServerFile(ByVal Cnn As EasyDBConnection, ByVal FileName As String)
        ConnectFileStoreServer(Cnn)
        ' Deleting a file that is not on the server does nothing.
        If FileStoreServerCnn.FileExist(FileName) Then
            FileStoreServerCnn.DeleteFile(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is not on the server.
    ''' </summary>
    Public Function GetServerFileBytes(ByVal Cnn As EasyDBConnection, ByVal FileName As String) As Byte()
        ConnectFileStoreServer(Cnn)
        If FileStoreServerCnn.FileExist(FileName) Then
            ' A GUID name in the internet-cache folder avoids name clashes and keeps the
            ' extension, e.g. photo.jpg becomes <guid>.jpg.
            Dim LocalCacheFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) & "\" & Guid.NewGuid().ToString() & System.IO.Path.GetExtension(FileName)
            FileStoreServerCnn.GetFile(FileName, LocalCacheFileName, False, FileAttributes.ReadOnly)
            GetServerFileBytes = System.IO.File.ReadAllBytes(LocalCacheFileName)
        End If
    End Function

    ''' <summary>
    ''' Reverses the string while XORing each character code with 7, e.g. "ab" gives "ef". Applying
    ''' it twice restores the input.
    ''' </summary>
    Private Function Cryptogram(ByVal strCode As String) As String
        Dim i As Integer
        For i = 1 To Len(strCode)
            Cryptogram = Chr(Asc(Mid(strCode, i, 1)) Xor 7) & Cryptogram
        Next
    End Function

End Module
