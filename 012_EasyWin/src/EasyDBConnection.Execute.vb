Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Web.Services
Imports System.Windows.Forms

Partial Public Class EasyDBConnection

    ''' <summary>
    ''' Runs a non-query statement and returns the affected-row count. On the web service path, the
    ''' timestamp string is sent together with a password that getPassword derives from that same
    ''' string, so both must come from one DateTime.Now.ToString value.
    ''' </summary>
    Public Overloads Function Execute(ByVal CommandText As String) As Integer
        Dim iResult As Integer
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim sDateTime As String, sPassword As String
            sDateTime = DateTime.Now.ToString()
            sPassword = m_Connection.getPassword(sDateTime)
            ' When m_Command holds no parameters, the text goes through the service's plain
            ' Execute, and no parameter array is built.
            If m_Command.Parameters.Count = 0 Then
                Return m_Connection.Execute(m_Connection.DBName, CommandText, m_Transaction, sDateTime, sPassword)
            End If
            ' Each entry of m_Command.Parameters is rebuilt as a new SqlParameter with its name
            ' and type. Its value is copied unless it is DBNull, in which case Value stays unset.
            ' The early return above means Count is at least 1 here, so the upper bound is never
            ' negative.
            Dim Paras(m_Command.Parameters.Count - 1) As SqlParameter
            Dim i As Integer
            For i = 0 To m_Command.Parameters.Count - 1
                Paras(i) = New SqlParameter
                Paras(i).ParameterName = m_Command.Parameters(i).Name
                If Not IsDBNull(m_Command.Parameters(i).Value) Then
                    Paras(i).Value = m_Command.Parameters(i).Value
                End If
                Paras(i).SqlDbType = m_Command.Parameters(i).dbType
            Next
            Return CType(m_Connection, EasyWebService).ExecuteWithParas(m_Connection.DBName, CommandText, Paras, m_Transaction, sDateTime, sPassword)
        End If
        With m_Command
            ' If the connection is closed and OpenConnection fails, iResult is still 0, so a
            ' failed open returns the same value as a statement that touched no rows.
            If m_Connection.State <> ConnectionState.Open AndAlso Not OpenConnection() Then
                Return iResult
            End If
            .Transaction = m_Transaction
            ' SetValueSQLnChar may add N prefixes to string literals in the text that is run. The
            ' logs below still record the caller's original CommandText.
            .CommandText = SetValueSQLnChar(CommandText)
            Try
                ' The success log is written only after ExecuteNonQuery returns, so failed
                ' statements reach only the error log.
                iResult = .ExecuteNonQuery
                WriteExecuteLog(CommandText)
            Catch ex As Exception
                ' The error is logged, kept in m_ErrDescription and rethrown as a plain Exception
                ' that carries only the message, so the provider-specific exception type does not
                ' reach callers.
                WriteExecuteErrLog(ex.Source, CommandText, ex.Message)
                m_ErrDescription = ex.Message
                Throw New Exception(ex.Message)
            Finally
                ' The connection is closed only when AlwaysClose is set, no batch is running and
                ' no transaction is open, because closing would end that batch or transaction.
                If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
                    m_Connection.Close()
                End If
            End Try
        End With
        Return iResult
    End Function

    ''' <summary>
    ''' Checks whether a statement runs without fetching data. A SELECT is rewritten to TOP 0 and
    ''' then executed, and the result is True only if no provider error was raised.
    ''' </summary>
    Public Function ValiditySQL(ByVal CommandText As String) As Boolean
        Dim bResult As Boolean
        Dim iPos As Integer
        ' The match needs exactly "select " at the first character, case-insensitively. Leading
        ' spaces or a line break after SELECT skip the rewrite, and the statement then runs
        ' unchanged. For example, "select a from t" becomes "Select Top 0" plus " a from t".
        If Left(LCase(CommandText), 7) = "select " Then
            If Left(LCase(Trim(Mid(CommandText, 8))), 9) <> "distinct " Then
                If Left(LCase(Trim(Mid(CommandText, 8))), 4) <> "top " Then
                    CommandText = "Select Top 0" & Mid(CommandText, 7)
                End If
            Else
                ' " distinct " is ten characters, so iPos + 9 points at the space after it. For
                ' "select distinct a from t", iPos is 7 and Mid from 16 gives " a from t", which
                ' yields "Select distinct Top 0 a from t".
                iPos = InStr(LCase(CommandText), " distinct ")
                If Left(LCase(Trim(Mid(CommandText, iPos + 9))), 4) <> "top " Then
                    CommandText = "Select distinct Top 0" & Mid(CommandText, iPos + 9)
                End If
            End If
        End If
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim sDateTime As String, sPassword As String
            sDateTime = DateTime.Now.ToString()
            sPassword = m_Connection.getPassword(sDateTime)
            ' As with ExecuteProcedure, an empty string means valid; any other text is the error.
            m_ErrDescription = CType(m_Connection, EasyWebService).ValiditySQL(m_Connection.DBName, CommandText, sDateTime, sPassword)
            bResult = (m_ErrDescription = "")
        Else
            ' Unlike Execute, the local path does not pass the text through SetValueSQLnChar, and
            ' it sets CommandType to Text explicitly.
            With m_Command
                If m_Connection.State <> ConnectionState.Open AndAlso Not OpenConnection() Then
                    Return bResult
                End If
                .Transaction = m_Transaction
                .CommandText = CommandText
                .CommandType = CommandType.Text
            End With
            ' Each branch opens a reader and closes it at once. Only that provider's exception
            ' type is caught, and other exceptions propagate. Odbc and SQLITELocal have no branch,
            ' so they return False without setting m_ErrDescription.
            Select Case m_ConnectionType
                Case ConnectionTypeEnum.OleDB
                    Dim oleReader As OleDbDataReader
                    Try
                        ' CloseConnection is chosen when the connection is not meant to stay open,
                        ' so closing the reader also closes the connection. The Finally check
                        ' repeats this for the failure path.
                        oleReader = m_Command.ExecuteReader(IIf(m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysOpen Or m_BatchProcess Or Not (m_Transaction Is Nothing), CommandBehavior.Default, CommandBehavior.CloseConnection))
                        oleReader.Close()
                        oleReader = Nothing
                        bResult = True
                    Catch ex As OleDbException
                        m_ErrDescription = ex.Message
                    Finally
                        If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
                            m_Connection.Close()
                        End If
                    End Try
                Case ConnectionTypeEnum.SqlClient
                    Dim sqlReader As SqlDataReader
                    Try
                        sqlReader = m_Command.ExecuteReader(IIf(m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysOpen Or m_BatchProcess Or Not (m_Transaction Is Nothing), CommandBehavior.Default, CommandBehavior.CloseConnection))
                        sqlReader.Close()
                        sqlReader = Nothing
                        bResult = True
                    Catch ex As SqlException
                        m_ErrDescription = ex.Message
                    Finally
                        If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
                            m_Connection.Close()
                        End If
                    End Try
                Case ConnectionTypeEnum.OracleClient
                    Dim oraReader As OracleDataReader
                    Try
                        oraReader = m_Command.ExecuteReader(IIf(m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysOpen Or m_BatchProcess Or Not (m_Transaction Is Nothing), CommandBehavior.Default, CommandBehavior.CloseConnection))
                        oraReader.Close()
                        oraReader = Nothing
                        bResult = True
                    Catch ex As OracleException
                        m_ErrDescription = ex.Message
                    Finally
                        If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
                            m_Connection.Close()
                        End If
                    End Try
            End Select
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' This holds the last message stored by Execute, ValiditySQL, GetSingleValue or
    ''' ExecuteProcedureWithResult. The local paths assign it only on failure, so it can still show
    ''' an older message after a later success.
    ''' </summary>
    Public ReadOnly Property ErrDescription() As String
        Get
            Return m_ErrDescription
        End Get
    End Property

    ''' <summary>
    ''' Enabling this creates Cnn_WriteLog once. It is an AlwaysClose connection of the same type,
    ''' using the connection string current at that moment, and WriteErrLog uses the same
    ''' connection.
    ''' </summary>
    Public Property WriteExeLog() As Boolean
        Get
            Return m_WriteExeLog
        End Get
        Set(ByVal value As Boolean)
            m_WriteExeLog = value
            If value AndAlso Cnn_WriteLog Is Nothing Then
                Cnn_WriteLog = New EasyDBConnection(m_ConnectionType, ConnectionKeepTypeEnum.AlwaysClose)
                Cnn_WriteLog.ConnectionString = m_Connection.ConnectionString
            End If
        End Set
    End Property

    ''' <summary>
    ''' Doubles every single quote. For "a'b", iPos is 2 and the text becomes "a''b". The search
    ''' then resumes at iPos + 2 = 4, so the quote just inserted is not found again.
    ''' </summary>
    Public Function SQLEncode(ByVal mString As String) As String
        Dim iPos As Integer
        If InStr(1, mString, "'") <> 0 Then
            iPos = InStr(1, mString, "'")
            Do While iPos <> 0
                Mid(mString, iPos, 1) = "’"
                mString = Left(mString, iPos - 1) & "''" & Mid(mString, iPos + 1)
                iPos = InStr(iPos + 2, mString, "'")
            Loop
        End If
        Return mString
    End Function

    ''' <summary>
    ''' Log rows use the server's getdate() and this machine's name. Any failure of the insert is
    ''' swallowed, so logging cannot make a successful command fail.
    ''' </summary>
    Private Sub WriteExecuteLog(ByVal CommandText As String)
        If m_WriteExeLog Then
            Dim strSQL As String
            strSQL = "Insert into t_DBExecuteLog(FMachine,FDatetime,FCommandText)values('" & SQLEncode(Environment.MachineName) & "',getdate(),'" & SQLEncode(CommandText) & "')"
            Try
                Cnn_WriteLog.Execute(strSQL)
            Catch
            End Try
        End If
    End Sub

    Public Property WriteErrLog() As Boolean
        Get
            Return m_WriteExeErrLog
        End Get
        Set(ByVal value As Boolean)
            m_WriteExeErrLog = value
            If value AndAlso Cnn_WriteLog Is Nothing Then
                Cnn_WriteLog = New EasyDBConnection(m_ConnectionType, ConnectionKeepTypeEnum.AlwaysClose)
                Cnn_WriteLog.ConnectionString = m_Connection.ConnectionString
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike WriteExecuteLog, this insert has no Try. An error raised here reaches the caller from
    ''' inside the caller's Catch block.
    ''' </summary>
    Private Sub WriteExecuteErrLog(ByVal Source As String, ByVal CommandText As String, ByVal Message As String)
        If m_WriteExeErrLog Then
            Dim strSQL As String
            strSQL = "Insert into t_DBExecuteErrLog(FMachine,FDatetime,FSource,FCommandText,FMessage)values('" & SQLEncode(Environment.MachineName) & "',getdate(),'" & SQLEncode(Source) & "','" & SQLEncode(CommandText) & "','" & SQLEncode(Message) & "')"
            Cnn_WriteLog.Execute(strSQL)
        End If
    End Sub

    ''' <summary>
    ''' The web service path passes empty strings and False for the extra arguments. The local path
    ''' calls the longer CopyData overload with this connection as both source and target.
    ''' </summary>
    Public Function CopyData(ByVal Table As String, ByVal Filter As String, ByVal KeyField As String, ByVal NewKeyValue As String) As Boolean
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim sDateTime As String, sPassword As String
            sDateTime = DateTime.Now.ToString()
            sPassword = m_Connection.getPassword(sDateTime)
            Return m_Connection.CopyData(m_Connection.DBName, Table, Filter, KeyField, NewKeyValue, "", "", False, m_Transaction, sDateTime, sPassword)
        End If
        Return CopyData(Table, Me, Me, Filter, KeyField, NewKeyValue, "", "", False)
    End Function
End Class
