' Wraps either a database connection or a web service proxy, adding transaction control and query
' helpers over it. The current transaction lives in m_Transaction: a transaction object for a
' database connection, or the text the service returns. TransBegined reads that field. Each query
' opens the connection on demand through OpenConnection and attaches the current transaction. In
' AlwaysClose mode the connection is closed afterwards unless a batch process or a transaction
' needs it open. Batch transactions set m_BatchTrans so that inner BeginTrans and CommitTrans
' calls do nothing until EndBatchTrans.
Partial Public Class EasyDBConnection

    ''' <summary>
    ''' While a batch transaction is active this call is ignored, so the transaction opened by
    ''' BeginBatchTrans is reused. For the web service, the password is fetched for the current date
    ''' string and sent with that same string; the returned handle is kept as text.
    ''' </summary>
    Public Sub BeginTrans()
        If Not m_BatchTrans Then
            If m_ConnectionType = ConnectionTypeEnum.WebService Then
                Dim currentDate As String = Date.Now.ToString
                Dim encryptPass As String = m_Connection.getPassword(currentDate)
                m_Transaction = m_Connection.BeginTrans(m_Connection.DBName, currentDate, encryptPass).ToString
            Else
                ' If the open fails or is cancelled, an exception is thrown, no transaction is
                ' started and TransBegined stays False.
                If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                    Dim sresult As Boolean = OpenConnection()
                    If Not sresult Then
                        Throw New Exception("连接数据库失败，事务未能开始！")
                    End If
                End If
                m_Transaction = m_Connection.BeginTransaction
            End If
        End If
    End Sub

    ''' <summary>
    ''' Skipped while m_BatchTrans is set. Clearing m_Transaction makes TransBegined False and lets
    ''' later reads close an AlwaysClose connection again.
    ''' </summary>
    Public Sub CommitTrans()
        If Not m_BatchTrans Then
            If m_ConnectionType = ConnectionTypeEnum.WebService Then
                m_Connection.CommitTrans(m_Transaction)
                m_Transaction = Nothing
            Else
                m_Transaction.Commit()
                m_Transaction = Nothing
                If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                    m_Connection.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike commit, rollback is not gated by m_BatchTrans. It ends the pending transaction and
    ''' then clears the flag, so a rollback inside a batch also ends the batch state.
    ''' </summary>
    Public Sub RollbackTrans()
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            m_Connection.RollbackTrans(m_Transaction)
            m_Transaction = Nothing
        Else
            m_Transaction.Rollback()
            m_Transaction = Nothing
            If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                m_Connection.Close()
            End If
        End If
        m_BatchTrans = False
    End Sub

    Public ReadOnly Property TransBegined() As Boolean
        Get
            Return Not m_Transaction Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' m_BatchProcess only changes when reads close the connection: while it is True, an
    ''' AlwaysClose connection stays open between calls.
    ''' </summary>
    Public Sub BeginBatchProcess()
        m_BatchProcess = True
    End Sub
    Public Sub EndBatchProcess()
        m_BatchProcess = False
    End Sub

    ''' <summary>
    ''' BeginTrans must run before the flag is set; otherwise it would be skipped and no transaction
    ''' would exist.
    ''' </summary>
    Public Sub BeginBatchTrans()
        BeginTrans()
        m_BatchTrans = True
    End Sub

    ''' <summary>
    ''' The flag is cleared first because CommitTrans does nothing while it is set.
    ''' </summary>
    Public Sub EndBatchTrans()
        m_BatchTrans = False
        CommitTrans()
    End Sub

    ''' <summary>
    ''' When True, a failed open asks the user whether to retry instead of throwing.
    ''' </summary>
    Public Property ShowWaitReConnectDialog() As Boolean
        Get
            Return m_ShowWaitReConnectDialog
        End Get
        Set(ByVal Value As Boolean)
            m_ShowWaitReConnectDialog = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True at once for any state other than Closed. On an open failure with the dialog
    ''' enabled, Retry jumps back and opens again, with no limit on attempts. Any other answer
    ''' disposes the dialog and falls to the end of the function, which returns the Boolean default
    ''' False. Without the dialog, the failure is rethrown as a plain Exception carrying only the
    ''' message.
    ''' </summary>
    Private Function OpenConnection() As Boolean
        If m_Connection.State = ConnectionState.Closed Then
Label1:
            Try
                m_Connection.Open()
                Return True
            Catch OpenEx As Exception
                If m_ShowWaitReConnectDialog Then
                    Dim WaitDlg As New FrmWaitReConnect
                    WaitDlg.TextBox1.Text = OpenEx.Message
                    Dim sresult As DialogResult = WaitDlg.ShowDialog
                    If sresult = DialogResult.Retry Then
                        WaitDlg.Dispose()
                        WaitDlg = Nothing
                        GoTo Label1
                    Else
                        WaitDlg.Dispose()
                        WaitDlg = Nothing
                    End If
                Else
                    Throw New Exception(OpenEx.Message)
                End If
            End Try
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object, and it has no web service branch. The
    ''' command is used late-bound through Object.
    ''' </summary>
    Public Function GetDataReader(ByVal CommandText As String)
        Dim n_Command As Object = m_Command
        If m_Connection.State <> ConnectionState.Open Then
            If Not OpenConnection() Then
                Return Nothing
            End If
        End If

        n_Command.Transaction = m_Transaction
        n_Command.CommandText = SetValueSQLnChar(CommandText)

        Try
            ' CloseConnection is chosen only when the connection is AlwaysClose, no batch process
            ' runs and no transaction is open, so closing the reader also closes the connection.
            ' For example, AlwaysClose with a transaction open gives Default, and the connection
            ' stays open for the transaction. Provider exceptions are rewrapped with their message
            ' only; others pass through unchanged.
            Return n_Command.ExecuteReader(IIf((m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysOpen) Or m_BatchProcess Or (Not m_Transaction Is Nothing), CommandBehavior.Default, CommandBehavior.CloseConnection))
        Catch sqlex As System.Data.SqlClient.SqlException
            Throw New Exception(sqlex.Message)
        Catch odbcEx As System.Data.Odbc.OdbcException
            Throw New Exception(odbcEx.Message)
        Catch oraEx As System.Data.OracleClient.OracleException
            Throw New Exception(oraEx.Message)
        End Try
    End Function

    Public Function GetDataTable(ByVal CommandText As String) As DataTable
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim currentDate As String = Date.Now.ToString
            Dim encryptPass As String = m_Connection.getPassword(currentDate)
            ' Only the first table of the returned DataSet is used.
            Return m_Connection.GetDataSet(m_Connection.DBName, CommandText, m_Transaction, currentDate, encryptPass).Tables(0)
        End If

        Dim n_Command As Object = m_Command
        If m_Connection.State <> ConnectionState.Open Then
            If Not OpenConnection() Then
                Return Nothing
            End If
        End If
        n_Command.Transaction = m_Transaction
        n_Command.CommandText = SetValueSQLnChar(CommandText)
        ' Clears only the local reference; m_Command keeps the text and the transaction.
        n_Command = Nothing

        Dim dataTable As DataTable
        Try
            dataTable = New DataTable
            m_DataAdapter.Fill(dataTable)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            ' Runs after success or failure, closing unless the connection must stay open for a
            ' batch process or a transaction.
            If (m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose) And Not m_BatchProcess And (m_Transaction Is Nothing) Then
                m_Connection.Close()
            End If
        End Try

        Return dataTable
    End Function

    ''' <summary>
    ''' Fills the caller's table, so rows are added to any already there, and returns the count Fill
    ''' reports. For the web service, the caller's table is replaced and its row count returned. An
    ''' open that returns False gives 0, since Nothing converts to zero for Integer.
    ''' </summary>
    Public Function GetDataTable(ByRef dataTable As DataTable, ByVal CommandText As String) As Integer
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim currentDate As String = Date.Now.ToString
            Dim encryptPass As String = m_Connection.getPassword(currentDate)
            dataTable = m_Connection.GetDataSet(m_Connection.DBName, CommandText, m_Transaction, currentDate, encryptPass).Tables(0)
            Return dataTable.Rows.Count
        End If

        Dim n_Command As Object = m_Command
        If m_Connection.State <> ConnectionState.Open Then
            If Not OpenConnection() Then
                Return Nothing
            End If
        End If
        n_Command.Transaction = m_Transaction
        n_Command.CommandText = SetValueSQLnChar(CommandText)
        n_Command = Nothing

        Try
            Return m_DataAdapter.Fill(dataTable)
        Catch sqlex As System.Data.SqlClient.SqlException
            Throw New Exception(sqlex.Message)
        Catch odbcEx As System.Data.Odbc.OdbcException
            Throw New Exception(odbcEx.Message)
        Catch oraEx As System.Data.OracleClient.OracleException
            Throw New Exception(oraEx.Message)
        Finally
            If (m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose) And Not m_BatchProcess And (m_Transaction Is Nothing) Then
                m_Connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row, or Nothing when the query yields no rows or the open fails. With no
    ''' rows, control falls past the Try to the end of the function, whose default is Nothing.
    ''' </summary>
    Public Function GetSingleRow(ByVal CommandText As String) As DataRow
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim currentDate As String = Date.Now.ToString
            Dim encryptPass As String = m_Connection.getPassword(currentDate)
            Dim table As DataTable = m_Connection.GetDataSet(m_Connection.DBName, CommandText, m_Transaction, currentDate, encryptPass).Tables(0)
            If table.Rows.Count > 0 Then
                Return table.Rows(0)
            End If
            Return Nothing
        End If

        Dim n_Command As Object = m_Command
        If m_Connection.State <> ConnectionState.Open Then
            If Not OpenConnection() Then
                Return Nothing
            End If
        End If

        n_Command.Transaction = m_Transaction
        n_Command.CommandText = SetValueSQLnChar(CommandText)
        n_Command = Nothing

        Dim datatable As DataTable

        Try
            datatable = New DataTable
            ' The whole result is loaded even though only row 0 is returned.
            If m_DataAdapter.Fill(datatable) > 0 Then
                Return datatable.Rows(0)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If (m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose) And Not m_BatchProcess And (m_Transaction Is Nothing) Then
                m_Connection.Close()
            End If
        End Try

    End Function

End Class
