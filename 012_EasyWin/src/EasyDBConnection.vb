' Wraps one connection, command and data adapter in late-bound Object fields, so callers can use
' SQL Server, ODBC, Oracle, OLE DB, a local SQLite store or a web service through the same
' members. A constructor picks the provider from ConnectionTypeEnum and creates the three objects.
' For the ADO.NET providers it also wires the command to the connection and the adapter to the
' command. The chosen type stays in m_ConnectionType, and each factory method (NewParameter,
' NewCommand, NewDataAdapter and the rest) switches on it to build objects of the matching
' provider. Properties such as ConnectionString, State and CommandTimeout pass through to the
' shared objects, so the connection string is set after construction and before Open. Dispose
' closes and releases the shared objects and clears the fields.
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Data.OleDb
Partial Public Class EasyDBConnection

    Private m_Connection As Object 'SqlClient.SqlConnection or OleDb.OleDbConnection
    Private m_Transaction As Object

    Private m_Command As Object    ' SqlClient.SqlCommand or OleDb.OleDbCommand or ServiceCommand
    ''' <summary>
    ''' Stays Nothing for the WebService type, because that branch creates no adapter; Dispose
    ''' checks for Nothing for this reason.
    ''' </summary>
    Private m_DataAdapter As Object '  SqlClient.SqlDataAdapter or OleDb.OleDbDataAdapter

    ''' <summary>
    ''' This default holds for both constructors that take no ConnectionKeepTypeEnum.
    ''' </summary>
    Private m_ConnectionKeepType As ConnectionKeepTypeEnum = ConnectionKeepTypeEnum.AlwaysClose
    ''' <summary>
    ''' This default matches what the parameterless constructor builds, so the property and the
    ''' factory methods agree when no type is given.
    ''' </summary>
    Private m_ConnectionType As ConnectionTypeEnum = ConnectionTypeEnum.SqlClient
    Private m_BatchProcess As Boolean = False
    Private m_DBType As DBTypeEnum
    Private m_BatchTrans As Boolean
    Private m_ShowWaitReConnectDialog As Boolean = True '是否在检查连线时，显示Form
    Private Const SqliteAssembly As String = "Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756"

    ''' <summary>
    ''' Behaves like New(ConnectionTypeEnum.SqlClient): it builds SQL Server objects, keeps
    ''' AlwaysClose and leaves m_ConnectionType at its SqlClient default.
    ''' </summary>
    Public Sub New()
        m_Command = New SqlClient.SqlCommand
        m_Connection = New SqlClient.SqlConnection
        m_DataAdapter = New SqlClient.SqlDataAdapter
        m_DBType = DBTypeEnum.SQLServer

        ' These assignments on Object fields are resolved at run time, which is why each provider
        ' branch can use the same two lines.
        m_Command.Connection = m_Connection
        ' The adapter fills through m_Command, so SQL text or parameters set on Command are what
        ' DataAdapter runs.
        m_DataAdapter.SelectCommand = m_Command
    End Sub

    ''' <summary>
    ''' Builds the provider objects for the given type and then records that type. An enum value
    ''' with no Case leaves every field Nothing, but m_ConnectionType is still set.
    ''' </summary>
    Public Sub New(ByVal ConnectionType As ConnectionTypeEnum)
        Select Case ConnectionType
            Case ConnectionTypeEnum.SqlClient
                m_Command = New SqlClient.SqlCommand
                m_Connection = New SqlClient.SqlConnection
                m_DataAdapter = New SqlClient.SqlDataAdapter
                m_DBType = DBTypeEnum.SQLServer

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command
            Case ConnectionTypeEnum.Odbc
                m_Command = New System.Data.Odbc.OdbcCommand
                m_Connection = New System.Data.Odbc.OdbcConnection
                m_DataAdapter = New System.Data.Odbc.OdbcDataAdapter
                ' ODBC reports Access here until a caller changes it through the DBType setter,
                ' which only ODBC allows.
                m_DBType = DBTypeEnum.Access

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command


            Case ConnectionTypeEnum.OracleClient
                m_Command = New System.Data.OracleClient.OracleCommand
                m_Connection = New System.Data.OracleClient.OracleConnection
                m_DataAdapter = New System.Data.OracleClient.OracleDataAdapter
                m_DBType = DBTypeEnum.Oracle

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command


            Case ConnectionTypeEnum.OleDB
                m_Command = New System.Data.OleDb.OleDbCommand
                m_Connection = New System.Data.OleDb.OleDbConnection
                m_DataAdapter = New System.Data.OleDb.OleDbDataAdapter
                m_DBType = DBTypeEnum.Access

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command




            ' The web service branch creates no adapter and does not link the command to the
            ' connection. ServiceCommand gets this wrapper instead.
            Case ConnectionTypeEnum.WebService
                m_Command = New ServiceCommand(Me)
                m_Connection = New EasyWebService
            Case ConnectionTypeEnum.SQLITELocal
                ' The local settings store: SQLite through Mono's Mono.Data.Sqlite (GAC) and libsqlite3.
                m_Connection = Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteConnection, " & SqliteAssembly, True))
                ' CreateCommand returns a command already bound to this connection, so no explicit
                ' Connection assignment is needed.
                m_Command = m_Connection.CreateCommand()
                ' The adapter is built around m_Command, which makes that command its select
                ' command, as the other branches do by assignment.
                m_DataAdapter = Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteDataAdapter, " & SqliteAssembly, True), m_Command)
                m_DBType = DBTypeEnum.Access
        End Select
        m_ConnectionType = ConnectionType
    End Sub

    ''' <summary>
    ''' Builds SQL Server objects like the parameterless constructor, but with the caller's keep
    ''' policy.
    ''' </summary>
    Public Sub New(ByVal ConnectionKeepType As ConnectionKeepTypeEnum)
        m_Command = New SqlClient.SqlCommand
        m_Connection = New SqlClient.SqlConnection
        m_DataAdapter = New SqlClient.SqlDataAdapter
        m_DBType = DBTypeEnum.SQLServer

        m_Command.Connection = m_Connection
        m_DataAdapter.SelectCommand = m_Command


        m_ConnectionKeepType = ConnectionKeepType
    End Sub

    ''' <summary>
    ''' Runs the same per-provider construction as New(ConnectionType) and then stores both the type
    ''' and the keep policy.
    ''' </summary>
    Public Sub New(ByVal ConnectionType As ConnectionTypeEnum, ByVal ConnectionKeepType As ConnectionKeepTypeEnum)

        Select Case ConnectionType
            Case ConnectionTypeEnum.SqlClient
                m_Command = New SqlClient.SqlCommand
                m_Connection = New SqlClient.SqlConnection
                m_DataAdapter = New SqlClient.SqlDataAdapter
                m_DBType = DBTypeEnum.SQLServer

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command
            Case ConnectionTypeEnum.Odbc
                m_Command = New System.Data.Odbc.OdbcCommand
                m_Connection = New System.Data.Odbc.OdbcConnection
                m_DataAdapter = New System.Data.Odbc.OdbcDataAdapter
                m_DBType = DBTypeEnum.Access

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command


            Case ConnectionTypeEnum.OracleClient
                m_Command = New System.Data.OracleClient.OracleCommand
                m_Connection = New System.Data.OracleClient.OracleConnection
                m_DataAdapter = New System.Data.OracleClient.OracleDataAdapter
                m_DBType = DBTypeEnum.Oracle

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command


            Case ConnectionTypeEnum.OleDB
                m_Command = New System.Data.OleDb.OleDbCommand
                m_Connection = New System.Data.OleDb.OleDbConnection
                m_DataAdapter = New System.Data.OleDb.OleDbDataAdapter
                m_DBType = DBTypeEnum.Access

                m_Command.Connection = m_Connection
                m_DataAdapter.SelectCommand = m_Command




            Case ConnectionTypeEnum.WebService
                m_Command = New ServiceCommand(Me)
                m_Connection = New EasyWebService
            Case ConnectionTypeEnum.SQLITELocal
                ' The local settings store: SQLite through Mono's Mono.Data.Sqlite (GAC) and libsqlite3.
                m_Connection = Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteConnection, " & SqliteAssembly, True))
                m_Command = m_Connection.CreateCommand()
                m_DataAdapter = Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteDataAdapter, " & SqliteAssembly, True), m_Command)
                m_DBType = DBTypeEnum.Access
        End Select

        m_ConnectionType = ConnectionType
        m_ConnectionKeepType = ConnectionKeepType
    End Sub

    Public ReadOnly Property ConnectionTimeout() As Integer
        Get
            ' Late-bound read from whichever connection object the constructor created, including
            ' EasyWebService for the web service type.
            Return m_Connection.ConnectionTimeout
        End Get
    End Property

    Public Property CommandTimeout() As Integer
        Get
            Return m_Command.CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Objects later made by NewCommand copy this value, so set it before creating extra
            ' commands.
            m_Command.CommandTimeout = Value
            If ConnectionType = ConnectionTypeEnum.WebService Then
                Dim strTime As String
                ' The current time as text is passed both to getPassword and to SetCommandTimeout
                ' alongside the key derived from it, so both calls must use the same strTime
                ' value.
                strTime = Now.ToString
                Dim key As String = m_Connection.getPassword(strTime)
                CType(m_Connection, EasyWebService).SetCommandTimeout(Value, strTime, key)
            End If
        End Set
    End Property


    Public Sub Dispose()
        ' Only an open connection is closed first; a closed or broken one goes straight to
        ' Dispose.
        If m_Connection.State = ConnectionState.Open Then
            m_Connection.Close()
        End If
        m_Connection.Dispose()
        m_Command.Dispose()
        ' The null check covers the web service type, which never creates an adapter.
        If Not m_DataAdapter Is Nothing Then
            m_DataAdapter.Dispose()
            m_DataAdapter = Nothing
        End If
        ' After this, members that dereference m_Connection or m_Command can no longer be used on
        ' this instance; Close alone checks for Nothing.
        m_Connection = Nothing
        m_Command = Nothing
    End Sub

    Public ReadOnly Property Connection()
        Get
            ' Reading this property runs OpenConnection before returning the underlying object, so
            ' even a read has that side effect.
            OpenConnection()
            Return m_Connection
        End Get
    End Property

    Public Property ConnectionString() As String
        Get
            Return m_Connection.ConnectionString
        End Get
        Set(ByVal Value As String)
            ' Goes straight to the provider connection; for the ADO.NET providers this is normally
            ' set before Open.
            m_Connection.ConnectionString = Value
        End Set
    End Property

    Public ReadOnly Property Command() As Object
        Get
            Return m_Command
        End Get
    End Property

    Public ReadOnly Property DataAdapter() As Object
        Get
            Return m_DataAdapter
        End Get
    End Property

    Public ReadOnly Property Transaction() As Object
        Get
            Return m_Transaction
        End Get
    End Property

    ''' <summary>
    ''' ODBC, Oracle and OLE DB parameters get the DbType that the SqlDbType stands for, which each
    ''' provider maps to its own type.
    ''' </summary>
    Public Function NewParameter(ByVal parameterName As String, ByVal Value As Object, ByVal dbType As SqlDbType)
        Dim param As Object = Nothing
        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                param = New SqlClient.SqlParameter(parameterName, dbType)

            Case ConnectionTypeEnum.Odbc
                ' A throwaway SqlParameter converts SqlDbType to the general DbType; for example
                ' SqlDbType.NVarChar becomes DbType.String and SqlDbType.Int becomes DbType.Int32.
                param = New System.Data.Odbc.OdbcParameter With {.ParameterName = parameterName, .DbType = New SqlClient.SqlParameter(parameterName, dbType).DbType}

            Case ConnectionTypeEnum.OracleClient
                param = New System.Data.OracleClient.OracleParameter With {.ParameterName = parameterName, .DbType = New SqlClient.SqlParameter(parameterName, dbType).DbType}

            Case ConnectionTypeEnum.OleDB
                param = New System.Data.OleDb.OleDbParameter With {.ParameterName = parameterName, .DbType = New SqlClient.SqlParameter(parameterName, dbType).DbType}

            Case ConnectionTypeEnum.WebService
                param = New Parameter(parameterName, dbType)

            Case ConnectionTypeEnum.SQLITELocal
                param = Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteParameter, " & SqliteAssembly, True), parameterName)


        End Select
        ' The guard avoids a null dereference when m_ConnectionType matched no Case, so Nothing is
        ' returned instead.
        If Not param Is Nothing Then param.Value = Value
        Return param

    End Function


    ''' <summary>
    ''' Same type mapping as the overload above, without setting a value; unmatched types fall
    ''' through and return Nothing.
    ''' </summary>
    Public Function NewParameter(ByVal parameterName As String, ByVal dbType As SqlDbType)
        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                Return New SqlClient.SqlParameter(parameterName, dbType)

            Case ConnectionTypeEnum.Odbc
                Return New System.Data.Odbc.OdbcParameter With {.ParameterName = parameterName, .DbType = New SqlClient.SqlParameter(parameterName, dbType).DbType}

            Case ConnectionTypeEnum.OracleClient
                Return New System.Data.OracleClient.OracleParameter With {.ParameterName = parameterName, .DbType = New SqlClient.SqlParameter(parameterName, dbType).DbType}

            Case ConnectionTypeEnum.OleDB
                Return New System.Data.OleDb.OleDbParameter With {.ParameterName = parameterName, .DbType = New SqlClient.SqlParameter(parameterName, dbType).DbType}

            Case ConnectionTypeEnum.WebService
                Return New Parameter(parameterName, dbType)

            Case ConnectionTypeEnum.SQLITELocal
                Return Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteParameter, " & SqliteAssembly, True), parameterName)

        End Select

    End Function

    ''' <summary>
    ''' Inside a function, the bare name NewCommand is the return variable, so each branch creates
    ''' the object and then sets its timeout. Only the four ADO.NET providers have a branch; other
    ''' types return Nothing.
    ''' </summary>
    Public Function NewCommand()
        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                NewCommand = New SqlClient.SqlCommand
                ' Copies the shared command's timeout so new commands follow the CommandTimeout
                ' property. The new command has no connection, so the caller must assign one.
                NewCommand.CommandTimeout = m_Command.CommandTimeout

            Case ConnectionTypeEnum.Odbc
                NewCommand = New System.Data.Odbc.OdbcCommand
                NewCommand.CommandTimeout = m_Command.CommandTimeout


            Case ConnectionTypeEnum.OracleClient
                NewCommand = New System.Data.OracleClient.OracleCommand()
                NewCommand.CommandTimeout = m_Command.CommandTimeout

            Case ConnectionTypeEnum.OleDB
                NewCommand = New System.Data.OleDb.OleDbCommand()
                NewCommand.CommandTimeout = m_Command.CommandTimeout


        End Select
    End Function

    ''' <summary>
    ''' Same as the parameterless overload with the text preset. It adds a SQLite branch, which does
    ''' not copy the timeout.
    ''' </summary>
    Public Function NewCommand(ByVal cmdText As String)
        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                NewCommand = New SqlClient.SqlCommand(cmdText)
                NewCommand.CommandTimeout = m_Command.CommandTimeout

            Case ConnectionTypeEnum.Odbc
                NewCommand = New System.Data.Odbc.OdbcCommand(cmdText)
                NewCommand.CommandTimeout = m_Command.CommandTimeout


            Case ConnectionTypeEnum.OracleClient
                NewCommand = New System.Data.OracleClient.OracleCommand(cmdText)
                NewCommand.CommandTimeout = m_Command.CommandTimeout

            Case ConnectionTypeEnum.OleDB
                NewCommand = New System.Data.OleDb.OleDbCommand(cmdText)
                NewCommand.CommandTimeout = m_Command.CommandTimeout

            Case ConnectionTypeEnum.SQLITELocal
                ' Unlike the other branches, this command comes from the shared connection, so it
                ' is already bound to it.
                NewCommand = m_Connection.CreateCommand()
                NewCommand.CommandText = cmdText

        End Select
    End Function

    ''' <summary>
    ''' Returns an adapter with no select command; the web service and SQLite types return Nothing.
    ''' </summary>
    Public Function NewDataAdapter()

        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                Return New SqlClient.SqlDataAdapter

            Case ConnectionTypeEnum.Odbc
                Return New System.Data.Odbc.OdbcDataAdapter

            Case ConnectionTypeEnum.OracleClient
                Return New System.Data.OracleClient.OracleDataAdapter

            Case ConnectionTypeEnum.OleDB
                Return New System.Data.OleDb.OleDbDataAdapter


        End Select
    End Function

    ''' <summary>
    ''' The argument is untyped, so the constructor overload is chosen at run time; it should be a
    ''' command of the same provider as m_ConnectionType.
    ''' </summary>
    Public Function NewDataAdapter(ByVal selectCommand) As Object


        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                Return New SqlClient.SqlDataAdapter(selectCommand)

            Case ConnectionTypeEnum.Odbc
                Return New System.Data.Odbc.OdbcDataAdapter(selectCommand)

            Case ConnectionTypeEnum.OracleClient
                Return New System.Data.OracleClient.OracleDataAdapter(selectCommand)

            Case ConnectionTypeEnum.OleDB
                Return New System.Data.OleDb.OleDbDataAdapter(selectCommand)

            Case ConnectionTypeEnum.SQLITELocal
                Return Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteDataAdapter, " & SqliteAssembly, True), selectCommand)

        End Select
    End Function

    ''' <summary>
    ''' Returns a fresh, unconnected object separate from m_Connection; only the four ADO.NET
    ''' providers are handled.
    ''' </summary>
    Public Function NewConnection()

        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                Return New SqlClient.SqlConnection()

            Case ConnectionTypeEnum.Odbc
                Return New System.Data.Odbc.OdbcConnection()

            Case ConnectionTypeEnum.OracleClient
                Return New System.Data.OracleClient.OracleConnection()

            Case ConnectionTypeEnum.OleDB
                Return New System.Data.OleDb.OleDbConnection()


        End Select
    End Function

    Public Function NewConnection(ByVal connectionString As String) As Object


        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                Return New SqlClient.SqlConnection(connectionString)

            Case ConnectionTypeEnum.Odbc
                Return New System.Data.Odbc.OdbcConnection(connectionString)

            Case ConnectionTypeEnum.OracleClient
                Return New System.Data.OracleClient.OracleConnection(connectionString)

            Case ConnectionTypeEnum.OleDB
                Return New System.Data.OleDb.OleDbConnection(connectionString)


        End Select
    End Function

    ''' <summary>
    ''' A builder made without an adapter has nothing to derive statements from until the caller
    ''' gives it one.
    ''' </summary>
    Public Function NewCommandBuilder()

        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                Return New SqlClient.SqlCommandBuilder

            Case ConnectionTypeEnum.Odbc
                Return New System.Data.Odbc.OdbcCommandBuilder

            Case ConnectionTypeEnum.OracleClient
                Return New System.Data.OracleClient.OracleCommandBuilder

            Case ConnectionTypeEnum.OleDB
                Return New System.Data.OleDb.OleDbCommandBuilder


        End Select
    End Function

    ''' <summary>
    ''' The builder generates insert, update and delete commands from the adapter's select command,
    ''' so the adapter should already have one.
    ''' </summary>
    Public Function NewCommandBuilder(ByVal adapter) As Object

        Select Case m_ConnectionType
            Case ConnectionTypeEnum.SqlClient
                Return New SqlClient.SqlCommandBuilder(adapter)

            Case ConnectionTypeEnum.Odbc
                Return New System.Data.Odbc.OdbcCommandBuilder(adapter)

            Case ConnectionTypeEnum.OracleClient
                Return New System.Data.OracleClient.OracleCommandBuilder(adapter)

            Case ConnectionTypeEnum.OleDB
                Return New System.Data.OleDb.OleDbCommandBuilder(adapter)

            Case ConnectionTypeEnum.SQLITELocal
                Return Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteCommandBuilder, " & SqliteAssembly, True), adapter)

        End Select
    End Function

    Public ReadOnly Property State() As ConnectionState
        Get
            Return m_Connection.State
        End Get
    End Property

    Public ReadOnly Property ConnectionType() As ConnectionTypeEnum
        Get
            Return m_ConnectionType
        End Get
    End Property

    Public Property ConnectionKeepType() As ConnectionKeepTypeEnum
        Get
            Return m_ConnectionKeepType
        End Get
        Set(ByVal Value As ConnectionKeepTypeEnum)
            m_ConnectionKeepType = Value
        End Set
    End Property

    Public Property DBType() As DBTypeEnum
        Get
            Return m_DBType
        End Get
        Set(ByVal Value As DBTypeEnum)
            ' Only ODBC may change the reported database kind; for every other type the
            ' constructor's value is fixed and the setter throws.
            If m_ConnectionType = ConnectionTypeEnum.Odbc Then
                m_DBType = Value
            Else
                Throw New Exception("当ConnectionType不是Odbc时不允许设置DBType属性！")
            End If
        End Set
    End Property

    Public Sub Open()

        ' Opens only from Closed, so calling Open twice is harmless, and a Broken connection is
        ' left as it is.
        If m_Connection.State = ConnectionState.Closed Then m_Connection.Open()
    End Sub

    Public Sub Close()

        ' Guarded by a Nothing check, so Close can still be called after Dispose has cleared the
        ' field.
        If Not m_Connection Is Nothing Then m_Connection.Close()


    End Sub


    Private m_Exception As Exception
    Private m_ErrDescription As String
    Private Cnn_WriteLog As EasyDBConnection

    Private m_WriteExeLog As Boolean
    Private m_WriteExeErrLog As Boolean


End Class
