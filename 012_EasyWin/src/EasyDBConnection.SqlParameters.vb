' Runs parameterised SQL and stored procedures through one connection object, either by forwarding
' them to a remote web service or by running them on the shared m_Command. On the web-service path
' each method copies its parameters into fresh SqlParameter objects. It builds a password string
' from the current time, gets a matching secure string from m_Connection.getPassword, and passes
' both with the call. On the direct path each method opens the connection if needed, binds
' m_Transaction, loads the parameters, executes, and writes a success or error log. Afterwards it
' clears the parameters and closes the connection only under AlwaysClose, outside a batch and with
' no transaction, so m_Command stays reusable.
Imports System.Web.HttpContext
Imports System.Web.HttpApplication
Imports System.Web.HttpApplicationState
Imports System.Data.SqlClient
Imports Easy.Web.AccountLog


Partial Public Class EasyDBConnection

 ''' <summary>
 ''' Fills dataTable from stored procedure ProcedureName and returns a row count: for the web
 ''' service, the rows of the first returned table; otherwise what m_DataAdapter.Fill reports.
 ''' </summary>
 Public Overloads Function ExecuteProcedureWithResult(ByRef dataTable As DataTable, ByVal ProcedureName As String, ByVal Parameters As ParameterCollection) As Integer
  If m_ConnectionType = ConnectionTypeEnum.WebService Then
   Dim PasswordStr As String
   Dim StartDate As Date
   StartDate = Date.Now
   PasswordStr = StartDate.ToString
   Dim SecureStr As String
   SecureStr = m_Connection.getPassword(PasswordStr)
   ' An empty collection gives Count - 1 = -1, so the array has zero elements and the loop is
   ' skipped.
   Dim SqlParas(Parameters.Count - 1) As SqlParameter
   For i As Integer = 0 To Parameters.Count - 1
    SqlParas(i) = New SqlParameter
    SqlParas(i).ParameterName = Parameters.Item(i).Name
    ' A DBNull value is not copied, leaving the new parameter's Value unset, while SqlDbType is
    ' still taken from dbType.
    If IsDBNull(Parameters.Item(i).Value) = False Then SqlParas(i).Value = Parameters.Item(i).Value
    SqlParas(i).SqlDbType = Parameters.Item(i).dbType
   Next
   dataTable = m_Connection.ExecuteProcedureWithResult(ProcedureName, SqlParas, m_Transaction, PasswordStr, SecureStr).Tables(0)
   Return dataTable.Rows.Count
  End If

  Dim cmd As Object
  cmd = m_Command
  If m_Connection.State <> ConnectionState.Open Then
   ' If the connection cannot be opened the function exits with its default value, 0, without
   ' touching the command.
   If Not OpenConnection() Then Exit Function
  End If
  cmd.Transaction = m_Transaction
  cmd.CommandText = ProcedureName
  cmd.CommandType = CommandType.StoredProcedure
  Try
   Select Case m_ConnectionType
    Case ConnectionTypeEnum.SqlClient
     For Each para As Parameter In Parameters
      ' Nothing is replaced by DBNull.Value on the caller's Parameter object itself, so the change
      ' is still visible after the call.
      If IsNothing(para.Value) Then para.Value = DBNull.Value
      cmd.Parameters.Add(New SqlClient.SqlParameter(para.Name, IIf(IsNothing(para.Value), "", para.Value)))
     Next
    Case ConnectionTypeEnum.OracleClient
     For Each para As Parameter In Parameters
      cmd.Parameters.Add(New OracleClient.OracleParameter(para.Name, IIf(IsNothing(para.Value), "", para.Value)))
     Next
    Case ConnectionTypeEnum.OleDB
     For Each para As Parameter In Parameters
      cmd.Parameters.Add(New OleDb.OleDbParameter(para.Name, IIf(IsNothing(para.Value), "", para.Value)))
     Next
    Case ConnectionTypeEnum.Odbc
     For Each para As Parameter In Parameters
      cmd.Parameters.Add(New Odbc.OdbcParameter(para.Name, IIf(IsNothing(para.Value), "", para.Value)))
     Next
   End Select
   Dim daTab As New DataTable
   ' Only a Nothing reference is replaced; a table passed in is filled in place, so new rows join
   ' any it already holds.
   If dataTable Is Nothing Then dataTable = daTab
   ExecuteProcedureWithResult = m_DataAdapter.Fill(dataTable)
   WriteExecuteLog(ProcedureName)
  Catch ex As Exception
   WriteExecuteErrLog(ex.Source, ProcedureName, ex.Message)
   m_ErrDescription = ex.Message
   ' The rethrown exception carries only the message text, which also stays in m_ErrDescription.
   Throw New Exception(ex.Message)
  Finally
   Try
    ' m_Command is shared, so its type is reset to Text here; Execute never sets CommandType and
    ' relies on this reset.
    cmd.CommandType = CommandType.Text
    cmd.Parameters.Clear()
   Catch
   End Try
   ' Inside a batch or an open transaction the connection stays open, so later calls run on the
   ' same connection.
   If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
    m_Connection.Close()
   End If
  End Try
  cmd = Nothing
 End Function

 ' 2007/1/31 Win Version 執行SQL傳回REsult,使用自動組SQL語法
 Public Overloads Function Execute(ByVal CommandText As String, ByVal para() As SqlClient.SqlParameter) As Integer

  ' Runs CommandText with the given SqlClient parameters and returns the affected-row count from
  ' ExecuteNonQuery, or whatever ExecuteWithParas returns for the web service.
  If m_ConnectionType = ConnectionTypeEnum.WebService Then
   Dim PasswordStr As String
   Dim StartDate As Date
   StartDate = Date.Now
   PasswordStr = StartDate.ToString
   Dim SecureStr As String
   SecureStr = m_Connection.getPassword(PasswordStr)
   Dim SqlParas(para.Length - 1) As SqlParameter
   For i As Integer = 0 To para.Length - 1
    SqlParas(i) = New SqlParameter
    SqlParas(i).ParameterName = para(i).ParameterName
    If IsDBNull(para(i).Value) = False Then SqlParas(i).Value = para(i).Value
    SqlParas(i).SqlDbType = para(i).SqlDbType
   Next
   Return m_Connection.ExecuteWithParas(CommandText, SqlParas, m_Transaction, PasswordStr, SecureStr)
  End If

  Dim cmd As Object
  cmd = m_Command
  If m_Connection.State <> ConnectionState.Open Then
   If Not OpenConnection() Then Exit Function
  End If

  cmd.Transaction = m_Transaction
  ' The command text goes through SetValueSQLnChar before running, while the log calls record
  ' CommandText as given.
  cmd.CommandText = SetValueSQLnChar(CommandText)
  Try

   For Each para1 As SqlClient.SqlParameter In para
    If IsNothing(para1.Value) Then para1.Value = DBNull.Value
    ' The caller's own SqlParameter objects are added, and Finally clears them from m_Command,
    ' since a SqlParameter can belong to only one parameter collection at a time.
    cmd.Parameters.Add(para1)
   Next
   Execute = cmd.ExecuteNonQuery()
   WriteExecuteLog(CommandText)
  Catch ex As Exception
   WriteExecuteErrLog(ex.Source, CommandText, ex.Message)
   m_ErrDescription = ex.Message
   Throw New Exception(ex.Message)
  Finally
   Try
    cmd.Parameters.Clear()
   Catch
   End Try
   If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
    m_Connection.Close()
   End If
  End Try
  cmd = Nothing

 End Function

 ''' <summary>
 ''' Returns True on success and signals failures by exception; only an unopenable connection makes
 ''' it exit with False.
 ''' </summary>
 Public Overloads Function ExecuteProcedure(ByVal ProcedureName As String, ByVal para() As SqlClient.SqlParameter) As Boolean

  If m_ConnectionType = ConnectionTypeEnum.WebService Then
   Dim PasswordStr As String
   Dim StartDate As Date
   StartDate = Date.Now
   PasswordStr = StartDate.ToString
   Dim SecureStr As String
   SecureStr = m_Connection.getPassword(PasswordStr)
   Dim SqlParas(para.Length - 1) As SqlParameter
   For i As Integer = 0 To para.Length - 1
    SqlParas(i) = New SqlParameter
    SqlParas(i).ParameterName = para(i).ParameterName
    If IsDBNull(para(i).Value) = False Then SqlParas(i).Value = para(i).Value
    SqlParas(i).SqlDbType = para(i).SqlDbType
   Next
   Dim ErrStr As String
   ErrStr = m_Connection.ExecuteProcedure(ProcedureName, SqlParas, m_Transaction, PasswordStr, SecureStr)
   ' The web service reports success with an empty error string, and any other text becomes the
   ' exception message.
   If ErrStr = "" Then
    Return True
   Else
    Throw New Exception(ErrStr)
   End If
  End If

  Dim cmd As Object
  cmd = m_Command
  If m_Connection.State <> ConnectionState.Open Then
   If Not OpenConnection() Then Exit Function
  End If
  cmd.Transaction = m_Transaction
  cmd.CommandText = ProcedureName
  cmd.CommandType = CommandType.StoredProcedure
  Try
   For Each para1 As SqlClient.SqlParameter In para
    If IsNothing(para1.Value) Then para1.Value = DBNull.Value
    cmd.Parameters.Add(para1)
   Next
   cmd.ExecuteNonQuery()
   WriteExecuteLog(ProcedureName)
   Return True
  Catch ex As Exception
   WriteExecuteErrLog(ex.Source, ProcedureName, ex.Message)
   m_ErrDescription = ex.Message
   Throw New Exception(ex.Message)
  Finally
   Try
    cmd.CommandType = CommandType.Text
    cmd.Parameters.Clear()
   Catch
   End Try
   If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
    m_Connection.Close()
   End If
  End Try
  cmd = Nothing

 End Function

End Class
