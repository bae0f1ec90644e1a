' Runs named server methods and stored procedures either through a web service or through a direct
' database command. ServiceCommand gathers name/value/type entries in a ParameterCollection,
' copies them into a SqlParameter array and sends that array to the EasyWebService in the parent's
' m_Connection. Each call also sends the current time as a string and the password getPassword
' returns for that exact string. The ExecuteProcedureWithResult overloads use the same web-service
' route when the connection type is WebService. Otherwise they open the connection if needed, bind
' parameters to the shared m_Command and fill through m_DataAdapter, then reset the command in
' Finally and close only under AlwaysClose with no batch or transaction active.
Partial Public Class EasyDBConnection


#Region " ClsServiceCommand Class"

    ''' <summary>
    ''' Wraps a parent EasyDBConnection and always goes through its web service, never a direct
    ''' database command.
    ''' </summary>
    Public Class ServiceCommand
        Private m_Connection As EasyDBConnection
        Private m_CommandTimeout As Integer = 30
        ''' <summary>
        ''' The command's own collection, created empty in the constructor; the ExecuteMethod
        ''' overloads only use a collection passed to them as an argument.
        ''' </summary>
        Private m_Parameters As ParameterCollection

        Public Sub New(ByVal Connection As EasyDBConnection)
            Me.m_Parameters = New ParameterCollection
            Me.m_Connection = Connection
        End Sub
        ''' <summary>
        ''' Reads the clock once so the timestamp string sent and the password obtained for it
        ''' match. DirectCast throws InvalidCastException if the inner connection is not an
        ''' EasyWebService. Nothing is passed for the parameter array.
        ''' </summary>
        Public Function ExecuteMethod(ByVal MethodName As String) As String

            Dim strNowDateTime As String
            Dim strPass As String
            Dim dtNow As DateTime

            dtNow = System.DateTime.Now
            strNowDateTime = dtNow.ToString
            strPass = Me.m_Connection.m_Connection.getPassword(strNowDateTime)

            Return DirectCast(Me.m_Connection.m_Connection, EasyWebService).ExecuteMethod(Me.m_Connection.m_Connection.DBName, MethodName, Nothing, _
            Me.m_Connection.m_Transaction, strNowDateTime, strPass)

        End Function
        ''' <summary>
        ''' Copies each Parameter into a fresh SqlParameter, because the web service takes
        ''' SqlParameter objects, not this file's Parameter type.
        ''' </summary>
        Public Function ExecuteMethod(ByVal MethodName As String, ByVal Parameters As ParameterCollection) As String

            Dim strNowDateTime As String
            Dim strPass As String
            Dim dtNow As DateTime

            dtNow = System.DateTime.Now
            strNowDateTime = dtNow.ToString
            strPass = Me.m_Connection.m_Connection.getPassword(strNowDateTime)

            ' An empty collection gives Count - 1 = -1, which VB turns into a zero-length array;
            ' the loop from 0 To -1 then does not run.
            Dim sqlPara(Parameters.Count - 1) As SqlParameter
            For i As Integer = 0 To Parameters.Count - 1
                sqlPara(i) = New SqlParameter
                sqlPara(i).ParameterName = Parameters(i).Name
                ' A DBNull value is not copied, so the SqlParameter keeps its default Value of
                ' Nothing instead of DBNull.
                If IsDBNull(Parameters(i).Value) = False Then
                    sqlPara(i).Value = Parameters(i).Value
                End If
                ' Set after Value, because assigning Value lets SqlParameter infer a type; setting
                ' SqlDbType afterwards keeps the caller's type.
                sqlPara(i).SqlDbType = Parameters(i).dbType
            Next

            Return DirectCast(Me.m_Connection.m_Connection, EasyWebService).ExecuteMethod(Me.m_Connection.m_Connection.DBName, MethodName, sqlPara, _
            Me.m_Connection.m_Transaction, strNowDateTime, strPass)

        End Function
        ''' <summary>
        ''' Returns only Tables(0) of the DataSet the service sends back; a DataSet with no tables
        ''' makes this throw.
        ''' </summary>
        Public Function ExecuteMethodWithResult(ByVal MethodName As String) As DataTable

            Dim strNowDateTime As String
            Dim strPass As String
            Dim dtNow As DateTime

            dtNow = System.DateTime.Now
            strNowDateTime = dtNow.ToString
            strPass = Me.m_Connection.m_Connection.getPassword(strNowDateTime)

            Return DirectCast(Me.m_Connection.m_Connection, EasyWebService).ExecuteMethodWithResult(Me.m_Connection.m_Connection.DBName, MethodName, Nothing, _
            Me.m_Connection.m_Transaction, strNowDateTime, strPass).Tables(0)

        End Function
        ''' <summary>
        ''' Same conversion as the parameterised ExecuteMethod, but returns the first result table
        ''' instead of a string.
        ''' </summary>
        Public Function ExecuteMethodWithResult(ByVal MethodName As String, ByVal Parameters As ParameterCollection) As DataTable

            Dim strNowDateTime As String
            Dim strPass As String
            Dim dtNow As DateTime

            dtNow = System.DateTime.Now
            strNowDateTime = dtNow.ToString
            strPass = Me.m_Connection.m_Connection.getPassword(strNowDateTime)

            Dim sqlPara(Parameters.Count - 1) As SqlParameter
            For i As Integer = 0 To Parameters.Count - 1
                sqlPara(i) = New SqlParameter
                sqlPara(i).ParameterName = Parameters(i).Name
                If IsDBNull(Parameters(i).Value) = False Then
                    sqlPara(i).Value = Parameters(i).Value
                End If
                sqlPara(i).SqlDbType = Parameters(i).dbType
            Next

            Return DirectCast(Me.m_Connection.m_Connection, EasyWebService).ExecuteMethodWithResult(Me.m_Connection.m_Connection.DBName, MethodName, sqlPara, _
            Me.m_Connection.m_Transaction, strNowDateTime, strPass).Tables(0)

        End Function
        Property CommandTimeout() As Integer
            Get
                Return Me.m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                Me.m_CommandTimeout = Value
            End Set
        End Property
        ''' <summary>
        ''' Read-only reference; callers add entries to this collection and then pass it to an
        ''' ExecuteMethod overload themselves.
        ''' </summary>
        ReadOnly Property Parameters() As ParameterCollection
            Get
                Return Me.m_Parameters
            End Get
        End Property
        Sub Dispose()

        End Sub
    End Class
#End Region

#Region " Serveice Parameter"

    ''' <summary>
    ''' Typed list of Parameter objects with lookup by position or by case-insensitive name.
    ''' </summary>
    Public Class ParameterCollection
        Inherits System.Collections.CollectionBase

        ''' <summary>
        ''' Appends a blank Parameter whose Name and Value are Nothing, for the caller to fill in
        ''' through the indexer.
        ''' </summary>
        Public Sub Add()
            List.Add(New Parameter)
        End Sub
        Public Sub Add(ByVal Parameter As Parameter)
            List.Add(Parameter)
        End Sub
        Public Sub Add(ByVal ParameterName As String, ByVal dbType As System.Data.SqlDbType)
            List.Add(New Parameter(ParameterName, dbType))
        End Sub
        Public Sub Add(ByVal ParameterName As String, ByVal Value As Object, ByVal dbType As System.Data.SqlDbType)
            List.Add(New Parameter(ParameterName, Value, dbType))
        End Sub
        Public Sub Remove(ByVal index As Integer)
            Me.List.RemoveAt(index)
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Parameter
            Get
                Return CType(Me.List(index), Parameter)
            End Get
        End Property
        Public Function IndexOf(ByVal Name As String) As Integer

            Dim i As Integer

            For i = 0 To Me.List.Count - 1
                If LCase(Name) = LCase(CType(Me.List(i), Parameter).Name) Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' When IndexOf gives -1 the Get ends without a Return, so the lookup yields Nothing
        ''' instead of throwing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Parameter
            Get
                Dim index As Integer

                index = Me.IndexOf(name)
                If index <> -1 Then
                    Return CType(Me.List(index), Parameter)
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Plain holder whose fields are copied into a SqlParameter at execution time.
    ''' </summary>
    Public Class Parameter
        Public Name As String
        Public Value As Object
        Public dbType As System.Data.SqlDbType
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Leaves Value as Nothing, which the conversion loops copy as is.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal dbtype As System.Data.SqlDbType)
            Me.Name = name
            Me.dbType = dbtype
        End Sub
        Public Sub New(ByVal name As String, ByVal value As Object, ByVal dbtype As System.Data.SqlDbType)
            Me.Name = name
            Me.Value = value
            Me.dbType = dbtype
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' Only AlwaysClose is tested here, in the Finally blocks of the procedure methods.
    ''' </summary>
    Enum ConnectionKeepTypeEnum As Integer
        AlwaysOpen = 0
        AlwaysClose = 1
    End Enum

    ''' <summary>
    ''' Only WebService is tested here; every other value takes the direct-command branch.
    ''' </summary>
    Enum ConnectionTypeEnum As Integer
        SqlClient = 0
        Odbc = 1
        OracleClient = 2
        OleDB = 3
        WebService = 4
        SQLITELocal = 5
    End Enum

    Enum DBTypeEnum As Integer
        SQLServer = 0
        Oracle = 1
        Access = 2
    End Enum

    ''' <summary>
    ''' Returns the first result table of a stored procedure.
    ''' </summary>
    Public Overloads Function ExecuteProcedureWithResult(ByVal ProcedureName As String, ByVal para() As System.Data.SqlClient.SqlParameter) As System.Data.DataTable

        ' In the web-service route the caller's SqlParameters are copied rather than sent
        ' directly, keeping only name, value and type.
        If Me.m_ConnectionType = Easy.Win.EasyDBConnection.ConnectionTypeEnum.WebService Then
            Dim Now, Password As String, sqlPara() As SqlParameter
            Now = System.DateTime.Now.ToString
            Password = Me.m_Connection.getPassword(Now)

            ReDim sqlPara(para.Length - 1)

            For i As Integer = 0 To para.Length - 1
                sqlPara(i) = New SqlParameter
                sqlPara(i).ParameterName = para(i).ParameterName
                If IsDBNull(para(i).Value) = False Then
                    sqlPara(i).Value = para(i).Value
                End If
                sqlPara(i).SqlDbType = para(i).SqlDbType
            Next

            Return Me.m_Connection.ExecuteProcedureWithResult(ProcedureName, sqlPara, Me.m_Transaction, Now, Password).Tables(0)
        Else
            Dim objData As System.Data.DataTable
            Dim cmd As Object = Me.m_Command
            Dim sqlParameter As System.Data.SqlClient.SqlParameter
            ' Opens on demand; if OpenConnection fails the method returns Nothing instead of a
            ' table.
            If Me.m_Connection.State <> ConnectionState.Open Then
                If Not OpenConnection() = True Then
                    Return Nothing
                End If
            End If

            ' cmd is typed Object, so these assignments and Parameters.Add are late-bound on
            ' whatever provider command m_Command holds.
            cmd.Transaction = Me.m_Transaction
            cmd.CommandText = ProcedureName
            cmd.CommandType = CommandType.StoredProcedure
            Try
                ' Nothing values become DBNull so the parameter is still sent. This changes the
                ' caller's SqlParameter objects, and they stay attached to cmd until the Finally
                ' clears them.
                For Each sqlParameter In para
                    If IsNothing(sqlParameter.Value) Then
                        sqlParameter.Value = DBNull.Value
                    End If
                    cmd.Parameters.Add(sqlParameter)
                Next
                objData = New System.Data.DataTable
                Me.m_DataAdapter.Fill(objData)

                ExecuteProcedureWithResult = objData
                WriteExecuteLog(ProcedureName)

            Catch ex As System.Exception
                ' Logs and records the message, then throws a new Exception carrying only the
                ' message, so the original type and stack trace are lost to callers.
                WriteExecuteErrLog(ex.Source, ProcedureName, ex.Message)
                Me.m_ErrDescription = ex.Message
                Throw (New System.Exception(ex.Message))
            Finally
                ' Resetting is wrapped so that a failure here cannot stop the close step below.
                Try
                    cmd.CommandType = CommandType.Text
                    cmd.Parameters.Clear()
                Catch
                End Try
                ' Closes only when the keep type is AlwaysClose, no batch is running and no
                ' transaction is open, since closing would end an active transaction.
                If Me.m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                    If Me.m_BatchProcess = False Then
                        If Me.m_Transaction Is Nothing Then
                            Me.m_Connection.Close()
                        End If
                    End If
                End If
            End Try
            cmd = Nothing
        End If

    End Function
    ''' <summary>
    ''' Fills the caller's table and returns a row count.
    ''' </summary>
    Public Overloads Function ExecuteProcedureWithResult(ByRef dataTable As System.Data.DataTable, ByVal ProcedureName As String, ByVal para() As System.Data.SqlClient.SqlParameter) As Integer

        If Me.m_ConnectionType = Easy.Win.EasyDBConnection.ConnectionTypeEnum.WebService Then
            Dim Now, Password As String, sqlPara() As SqlParameter
            Now = System.DateTime.Now.ToString
            Password = Me.m_Connection.getPassword(Now)

            ReDim sqlPara(para.Length - 1)

            For i As Integer = 0 To para.Length - 1
                sqlPara(i) = New SqlParameter
                sqlPara(i).ParameterName = para(i).ParameterName
                If IsDBNull(para(i).Value) = False Then
                    sqlPara(i).Value = para(i).Value
                End If
                sqlPara(i).SqlDbType = para(i).SqlDbType
            Next

                    ' Replaces the caller's table with the service's first table, so the count is
                    ' that table's full row count.
                    dataTable = Me.m_Connection.ExecuteProcedureWithResult(ProcedureName, sqlPara, Me.m_Transaction, Now, Password).Tables(0)
            Return dataTable.Rows.Count
        Else
            Dim cmd As Object = Me.m_Command
            If Me.m_Connection.State <> ConnectionState.Open Then
                If Not OpenConnection() = True Then
                    ' Returning Nothing from an Integer function gives 0, so a failed open looks
                    ' like zero rows.
                    Return Nothing
                End If
            End If

            cmd.Transaction = Me.m_Transaction
            cmd.CommandText = ProcedureName
            cmd.CommandType = CommandType.StoredProcedure
            Try

                Dim sqlParameter As System.Data.SqlClient.SqlParameter
                For Each sqlParameter In para
                    If IsNothing(sqlParameter.Value) Then
                        sqlParameter.Value = DBNull.Value
                    End If
                    cmd.Parameters.Add(sqlParameter)
                Next

                Dim da As System.Data.DataTable
                da = New System.Data.DataTable
                        ' Fill adds rows to the caller's existing table and returns only the
                        ' number it added. For example, a table holding 3 rows that receives 5
                        ' more returns 5, not 8.
                        ExecuteProcedureWithResult = Me.m_DataAdapter.Fill(dataTable)

                WriteExecuteLog(ProcedureName)

            Catch ex As System.Exception
                WriteExecuteErrLog(ex.Source, ProcedureName, ex.Message)
                Me.m_ErrDescription = ex.Message
                Throw (New System.Exception(ex.Message))
            Finally
                Try
                    cmd.CommandType = CommandType.Text
                    cmd.Parameters.Clear()
                Catch
                End Try
                ' Same close rule as the other overload: AlwaysClose, no batch, no open
                ' transaction.
                If Me.m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                    If Me.m_BatchProcess = False Then
                        If Me.m_Transaction Is Nothing Then
                            Me.m_Connection.Close()
                        End If
                    End If
                End If
            End Try
            cmd = Nothing
        End If

    End Function


End Class
