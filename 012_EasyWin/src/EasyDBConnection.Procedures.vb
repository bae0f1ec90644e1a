' Runs stored procedures either by forwarding them to a remote service or by executing them on the
' shared local command object. Both methods follow the same path: build provider-specific
' parameters, run the procedure, then log the call. In Finally, the command is reset to Text and
' its parameters are cleared, so the next call starts clean. The connection is closed afterward
' only when the keep type is AlwaysClose, no batch is running and no transaction is active. Local
' failures are logged, stored in m_ErrDescription and rethrown as a plain Exception carrying only
' the message.
#Region " Imports "

Imports System
Imports System.Data

#End Region

Partial Public Class EasyDBConnection

#Region " Field Declaration "

#End Region

#Region " FUNCTIONS "

#Region "   PROTECTED FUNCTIONS  "

    ''' <summary>
    ''' Returns True on success. It returns the Boolean default False only when the connection
    ''' cannot be opened. Execution errors are thrown, not returned.
    ''' </summary>
    Public Overloads Function ExecuteProcedure(ByVal ProcedureName As String, ByVal Parameters As ParameterCollection) As Boolean

        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            ' The timestamp string and the value getPassword derives from it are sent together
            ' with the remote call.
            Dim tmpTime As String = Date.Now.ToString
            Dim tmpGuid As String = m_Connection.getPassword(tmpTime)
            Dim i As Integer

            ' The upper bound is Count - 1, so an empty collection yields a zero-length array
            ' rather than an error.
            Dim tmpParam(Parameters.Count - 1) As SqlClient.SqlParameter

            For i = 0 To Parameters.Count - 1
                tmpParam(i) = New SqlClient.SqlParameter
                tmpParam(i).ParameterName = Parameters.Item(i).Name
                ' A DBNull value is skipped, leaving the parameter's Value unset. Any other value,
                ' including Nothing, is assigned as is.
                If Not IsDBNull(Parameters.Item(i).Value) Then tmpParam(i).Value = Parameters.Item(i).Value
                ' dbType is cast directly, so its numeric values must line up with the SqlDbType
                ' members.
                tmpParam(i).SqlDbType = CType(Parameters.Item(i).dbType, SqlDbType)
            Next

            ' The current transaction object is passed along to the remote call.
            Dim tmpRet As String = m_Connection.ExecuteProcedure(ProcedureName, tmpParam, m_Transaction, tmpTime, tmpGuid)

            ' An empty reply means success, and any other text is thrown as the error message.
            ' This path does not write logs or set m_ErrDescription.
            If tmpRet <> "" Then Throw New Exception(tmpRet)
            Return True
        Else

            With m_Command
                Select Case m_Connection.State
                    Case ConnectionState.Open     'OK
                    ' If opening fails, the function exits before the command is touched.
                    Case Else : If Not OpenConnection() Then Exit Function
                End Select

                .Transaction = m_Transaction
                .CommandText = ProcedureName
                .CommandType = CommandType.StoredProcedure

                Try
                    Select Case m_ConnectionType
                        Case ConnectionTypeEnum.SqlClient
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                ' Nothing is sent as an empty string instead of a null. A
                                ' connection type not listed here adds no parameters and runs the
                                ' procedure without them.
                                .Parameters.Add(New SqlClient.SqlParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next

                        Case ConnectionTypeEnum.OracleClient
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                .Parameters.Add(New OracleClient.OracleParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next
                        Case ConnectionTypeEnum.OleDB
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                .Parameters.Add(New OleDb.OleDbParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next
                        Case ConnectionTypeEnum.Odbc
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                .Parameters.Add(New Odbc.OdbcParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next
                    End Select

                    ' The affected-row count is ignored, so zero rows still counts as success.
                    .ExecuteNonQuery()

                    WriteExecuteLog(ProcedureName)

                    Return True
                Catch ex As Exception
                    WriteExecuteErrLog(ex.Source, ProcedureName, ex.Message)
                    m_ErrDescription = ex.Message
                    ' Callers receive a new plain Exception, so the original exception type is not
                    ' preserved.
                    Throw New Exception(ex.Message)
                Finally
                    Try
                        ' Errors raised while resetting the command are swallowed so they cannot
                        ' replace the result or the exception already in flight.
                        .CommandType = Data.CommandType.Text
                        .Parameters.Clear()
                    Catch
                    End Try
                    '==> TRANSACTION 때는 open, close 하지 말아야 한다. 명시적 처리가 필요...
                    If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                        ' Batch processing and open transactions keep the connection open, so
                        ' later calls can share it.
                        If m_BatchProcess = False Then
                            If m_Transaction Is Nothing Then
                                m_Connection.Close()
                            End If
                        End If
                    End If
                End Try
            End With
        End If
    End Function
    ''' <summary>
    ''' Returns the procedure's result rows as a DataTable, or Nothing when the connection cannot be
    ''' opened.
    ''' </summary>
    Public Overloads Function ExecuteProcedureWithResult(ByVal ProcedureName As String, ByVal Parameters As ParameterCollection) As DataTable

        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim tmpTime As String = Date.Now.ToString
            Dim tmpGuid As String = m_Connection.getPassword(tmpTime)
            Dim i As Integer

            Dim tmpParam(Parameters.Count - 1) As SqlClient.SqlParameter

            For i = 0 To Parameters.Count - 1
                tmpParam(i) = New SqlClient.SqlParameter
                tmpParam(i).ParameterName = Parameters(i).Name

                ' Unlike ExecuteProcedure, both DBNull and Nothing are sent as an empty string
                ' here.
                If Not IsDBNull(Parameters(i).Value) AndAlso Not IsNothing(Parameters(i).Value) Then
                    tmpParam(i).Value = Parameters(i).Value
                Else
                    tmpParam(i).Value = ""
                End If
                tmpParam(i).SqlDbType = CType(Parameters(i).dbType, SqlDbType)
            Next

            ' The reply is late-bound as Object, and only its first table is returned; any further
            ' tables are dropped.
            Dim tmpRet As Object = m_Connection.ExecuteProcedureWithResult(ProcedureName, tmpParam, m_Transaction, tmpTime, tmpGuid)

            Return tmpRet.Tables(0)
        Else

            With m_Command
                Select Case m_Connection.State
                    Case ConnectionState.Open : 'OK
                    ' Same open-or-exit rule as ExecuteProcedure; here the early exit returns
                    ' Nothing.
                    Case Else : If Not OpenConnection() Then Exit Function
                End Select

                .Transaction = m_Transaction
                .CommandText = ProcedureName
                .CommandType = CommandType.StoredProcedure

                Try
                    Select Case m_ConnectionType
                        Case ConnectionTypeEnum.SqlClient
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                .Parameters.Add(New SqlClient.SqlParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next
                        Case ConnectionTypeEnum.OracleClient
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                .Parameters.Add(New OracleClient.OracleParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next
                        Case ConnectionTypeEnum.OleDB
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                .Parameters.Add(New OleDb.OleDbParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next
                        Case ConnectionTypeEnum.Odbc
                            Dim tmpParam As Parameter
                            For Each tmpParam In Parameters
                                .Parameters.Add(New Odbc.OdbcParameter(tmpParam.Name, IIf(IsNothing(tmpParam.Value), "", tmpParam.Value)))
                            Next
                    End Select

                    Dim tmpTable As New DataTable
                    ' Rows are loaded through m_DataAdapter into a new table, so each call returns
                    ' a fresh DataTable.
                    m_DataAdapter.Fill(tmpTable)
                    ExecuteProcedureWithResult = tmpTable

                    WriteExecuteLog(ProcedureName)
                    ' The value was already assigned to the function name, so exiting here returns
                    ' that table once the Finally block has run.
                    Exit Function
                Catch ex As Exception
                    WriteExecuteErrLog(ex.Source, ProcedureName, ex.Message)
                    m_ErrDescription = ex.Message
                    Throw New Exception(ex.Message)
                Finally
                    Try
                        .CommandType = Data.CommandType.Text
                        ' The cleanup mirrors ExecuteProcedure, so a failed or successful query
                        ' leaves the shared command ready for the next call.
                        .Parameters.Clear()
                    Catch
                    End Try
                    '==> TRANSACTION 때는 open, close 하지 말아야 한다. 명시적 처리가 필요...
                    If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                        If m_BatchProcess = False Then
                            If m_Transaction Is Nothing Then
                                m_Connection.Close()
                            End If
                        End If
                    End If
                End Try
            End With
        End If
    End Function

#End Region

#End Region

End Class
