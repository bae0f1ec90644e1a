' Stand-in for SQL Server (not a database server): the thin binding to Debian's libsqlite3 ("sqlite3", which Mono maps to
' libsqlite3.so.0) that keeps each database of the stand-in in one SQLite file. Only the calls the stand-in makes.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace SqlServerStandIn

    Friend Class SqliteException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Friend Module Native
        Public Const SQLITE_OK As Integer = 0
        Public Const SQLITE_ROW As Integer = 100
        Public Const SQLITE_DONE As Integer = 101
        Public Const SQLITE_INTEGER As Integer = 1
        Public Const SQLITE_FLOAT As Integer = 2
        Public Const SQLITE_TEXT As Integer = 3
        Public Const SQLITE_BLOB As Integer = 4
        Public Const SQLITE_NULL As Integer = 5
        Public ReadOnly SQLITE_TRANSIENT As New IntPtr(-1)

        <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
        Public Delegate Sub FuncCallback(ByVal ctx As IntPtr, ByVal argc As Integer, ByVal argv As IntPtr)
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
        Public Delegate Function CompareCallback(ByVal arg As IntPtr, ByVal len1 As Integer, ByVal p1 As IntPtr, ByVal len2 As Integer, ByVal p2 As IntPtr) As Integer

        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_open_v2(ByVal filename As Byte(), ByRef db As IntPtr, ByVal flags As Integer, ByVal vfs As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_close_v2(ByVal db As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_busy_timeout(ByVal db As IntPtr, ByVal ms As Integer) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode)> Public Function sqlite3_prepare16_v2(ByVal db As IntPtr, ByVal sql As String, ByVal nBytes As Integer, ByRef stmt As IntPtr, ByRef tail As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_step(ByVal stmt As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_finalize(ByVal stmt As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_errmsg16(ByVal db As IntPtr) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_changes(ByVal db As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_last_insert_rowid(ByVal db As IntPtr) As Long
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_get_autocommit(ByVal db As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_count(ByVal stmt As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_name16(ByVal stmt As IntPtr, ByVal i As Integer) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_decltype16(ByVal stmt As IntPtr, ByVal i As Integer) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_table_name16(ByVal stmt As IntPtr, ByVal i As Integer) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_origin_name16(ByVal stmt As IntPtr, ByVal i As Integer) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_type(ByVal stmt As IntPtr, ByVal i As Integer) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_int64(ByVal stmt As IntPtr, ByVal i As Integer) As Long
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_double(ByVal stmt As IntPtr, ByVal i As Integer) As Double
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_text16(ByVal stmt As IntPtr, ByVal i As Integer) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_bytes16(ByVal stmt As IntPtr, ByVal i As Integer) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_blob(ByVal stmt As IntPtr, ByVal i As Integer) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_column_bytes(ByVal stmt As IntPtr, ByVal i As Integer) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_bind_parameter_count(ByVal stmt As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_bind_parameter_name(ByVal stmt As IntPtr, ByVal i As Integer) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_bind_int64(ByVal stmt As IntPtr, ByVal i As Integer, ByVal v As Long) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_bind_double(ByVal stmt As IntPtr, ByVal i As Integer, ByVal v As Double) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode)> Public Function sqlite3_bind_text16(ByVal stmt As IntPtr, ByVal i As Integer, ByVal v As String, ByVal n As Integer, ByVal destructor As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_bind_blob(ByVal stmt As IntPtr, ByVal i As Integer, ByVal v As Byte(), ByVal n As Integer, ByVal destructor As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_bind_null(ByVal stmt As IntPtr, ByVal i As Integer) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_create_function_v2(ByVal db As IntPtr, ByVal name As Byte(), ByVal nArg As Integer, ByVal enc As Integer, ByVal app As IntPtr, ByVal xFunc As FuncCallback, ByVal xStep As IntPtr, ByVal xFinal As IntPtr, ByVal xDestroy As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_create_collation_v2(ByVal db As IntPtr, ByVal name As Byte(), ByVal enc As Integer, ByVal arg As IntPtr, ByVal xCompare As CompareCallback, ByVal xDestroy As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_value_type(ByVal v As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_value_int64(ByVal v As IntPtr) As Long
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_value_double(ByVal v As IntPtr) As Double
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_value_text16(ByVal v As IntPtr) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_value_bytes16(ByVal v As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_value_blob(ByVal v As IntPtr) As IntPtr
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Function sqlite3_value_bytes(ByVal v As IntPtr) As Integer
        End Function
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Sub sqlite3_result_int64(ByVal ctx As IntPtr, ByVal v As Long)
        End Sub
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Sub sqlite3_result_double(ByVal ctx As IntPtr, ByVal v As Double)
        End Sub
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode)> Public Sub sqlite3_result_text16(ByVal ctx As IntPtr, ByVal v As String, ByVal n As Integer, ByVal destructor As IntPtr)
        End Sub
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Sub sqlite3_result_blob(ByVal ctx As IntPtr, ByVal v As Byte(), ByVal n As Integer, ByVal destructor As IntPtr)
        End Sub
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl)> Public Sub sqlite3_result_null(ByVal ctx As IntPtr)
        End Sub
        <DllImport("sqlite3", CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode)> Public Sub sqlite3_result_error16(ByVal ctx As IntPtr, ByVal msg As String, ByVal n As Integer)
        End Sub

        Public Function Utf8Z(ByVal s As String) As Byte()
            Dim b = Encoding.UTF8.GetBytes(s)
            ReDim Preserve b(b.Length)
            Return b
        End Function

        Public Function Uni(ByVal p As IntPtr) As String
            If p = IntPtr.Zero Then Return Nothing
            Return Marshal.PtrToStringUni(p)
        End Function

        ''' <summary>A value of a function argument as .NET object (Long, Double, String, Byte() or Nothing).</summary>
        Public Function ValueOf(ByVal v As IntPtr) As Object
            Select Case sqlite3_value_type(v)
                Case SQLITE_INTEGER : Return sqlite3_value_int64(v)
                Case SQLITE_FLOAT : Return sqlite3_value_double(v)
                Case SQLITE_TEXT
                    Dim p = sqlite3_value_text16(v)
                    Return Marshal.PtrToStringUni(p, sqlite3_value_bytes16(v) \ 2)
                Case SQLITE_BLOB
                    Dim n = sqlite3_value_bytes(v)
                    Dim b(n - 1) As Byte
                    If n > 0 Then Marshal.Copy(sqlite3_value_blob(v), b, 0, n)
                    Return b
                Case Else : Return Nothing
            End Select
        End Function

        Public Sub SetResult(ByVal ctx As IntPtr, ByVal o As Object)
            If o Is Nothing OrElse TypeOf o Is DBNull Then
                sqlite3_result_null(ctx)
            ElseIf TypeOf o Is String Then
                Dim s = CStr(o)
                sqlite3_result_text16(ctx, s, s.Length * 2, SQLITE_TRANSIENT)
            ElseIf TypeOf o Is Byte() Then
                Dim b = CType(o, Byte())
                sqlite3_result_blob(ctx, b, b.Length, SQLITE_TRANSIENT)
            ElseIf TypeOf o Is Double OrElse TypeOf o Is Single OrElse TypeOf o Is Decimal Then
                sqlite3_result_double(ctx, Convert.ToDouble(o))
            ElseIf TypeOf o Is Boolean Then
                sqlite3_result_int64(ctx, If(CBool(o), 1, 0))
            ElseIf TypeOf o Is DateTime Then
                Dim s = Conv.DateText(CDate(o))
                sqlite3_result_text16(ctx, s, s.Length * 2, SQLITE_TRANSIENT)
            Else
                sqlite3_result_int64(ctx, Convert.ToInt64(o))
            End If
        End Sub
    End Module

    ''' <summary>A result read from SQLite: column names, declared types, origin tables and the rows (values as Long, Double,
    ''' String, Byte() or Nothing).</summary>
    Friend Class SqliteResult
        Public Names As New List(Of String)
        Public DeclTypes As New List(Of String)
        Public Tables As New List(Of String)
        Public Origins As New List(Of String)
        Public Rows As New List(Of Object())
    End Class

    ''' <summary>One open SQLite database file.</summary>
    Friend Class SqliteDb
        Implements IDisposable

        Public Handle As IntPtr
        Public ReadOnly Path As String
        Public Generation As Integer
        Public ReadOnly SysCache As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Attached As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal path As String)
            Me.Path = path
            ' SQLITE_OPEN_READWRITE | SQLITE_OPEN_CREATE | SQLITE_OPEN_FULLMUTEX
            Dim rc = sqlite3_open_v2(Utf8Z(path), Handle, &H2 Or &H4 Or &H10000, IntPtr.Zero)
            If rc <> SQLITE_OK Then
                Dim msg = Uni(sqlite3_errmsg16(Handle))
                sqlite3_close_v2(Handle)
                Handle = IntPtr.Zero
                Throw New SqliteException("Cannot open " & path & ": " & msg)
            End If
            sqlite3_busy_timeout(Handle, 10000)
            Functions.Register(Me)
            Execute("PRAGMA journal_mode=DELETE")
            Execute("PRAGMA synchronous=OFF")
        End Sub

        Public ReadOnly Property InTransaction As Boolean
            Get
                Return sqlite3_get_autocommit(Handle) = 0
            End Get
        End Property

        Public ReadOnly Property Changes As Integer
            Get
                Return sqlite3_changes(Handle)
            End Get
        End Property

        Public ReadOnly Property LastRowId As Long
            Get
                Return sqlite3_last_insert_rowid(Handle)
            End Get
        End Property

        Private Function Prepare(ByVal sql As String) As IntPtr
            Dim stmt As IntPtr, tail As IntPtr
            Dim rc = sqlite3_prepare16_v2(Handle, sql, -1, stmt, tail)
            If rc <> SQLITE_OK Then Throw New SqliteException(Uni(sqlite3_errmsg16(Handle)))
            Return stmt
        End Function

        Private Sub Bind(ByVal stmt As IntPtr, ByVal vars As IDictionary(Of String, Object))
            Dim n = sqlite3_bind_parameter_count(stmt)
            For i = 1 To n
                Dim name = Marshal.PtrToStringAnsi(sqlite3_bind_parameter_name(stmt, i))
                Dim v As Object = Nothing
                ' A parameter whose name is missing from vars is bound as NULL without an error,
                ' whereas SQL Server rejects a variable that was never declared.
                If name IsNot Nothing AndAlso vars IsNot Nothing Then vars.TryGetValue(name.ToLowerInvariant(), v)
                If v Is Nothing OrElse TypeOf v Is DBNull Then
                    sqlite3_bind_null(stmt, i)
                ElseIf TypeOf v Is String Then
                    Dim s = CStr(v)
                    sqlite3_bind_text16(stmt, i, s, s.Length * 2, SQLITE_TRANSIENT)
                ElseIf TypeOf v Is Byte() Then
                    Dim b = CType(v, Byte())
                    sqlite3_bind_blob(stmt, i, b, b.Length, SQLITE_TRANSIENT)
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                    Dim d = Convert.ToDouble(v)
                    ' Unlike SQL Server's exact decimal, a Decimal is kept exact only when it is
                    ' integral and below 9e18 in magnitude. For example, 12.00D binds as the
                    ' integer 12, while 0.1D binds as the nearest Double and can lose digits.
                    If TypeOf v Is Decimal AndAlso Decimal.Truncate(CDec(v)) = CDec(v) AndAlso Math.Abs(d) < 9.0E+18 Then
                        sqlite3_bind_int64(stmt, i, CLng(v))
                    Else
                        sqlite3_bind_double(stmt, i, d)
                    End If
                ElseIf TypeOf v Is Boolean Then
                    sqlite3_bind_int64(stmt, i, If(CBool(v), 1, 0))
                ElseIf TypeOf v Is DateTime Then
                    Dim s = Conv.DateText(CDate(v))
                    sqlite3_bind_text16(stmt, i, s, s.Length * 2, SQLITE_TRANSIENT)
                ElseIf TypeOf v Is Guid Then
                    ' A Guid is stored as upper-case text rather than as the 16-byte value that
                    ' SQL Server's uniqueidentifier holds, so comparisons and sorting act on the
                    ' string.
                    Dim s = CType(v, Guid).ToString().ToUpperInvariant()
                    sqlite3_bind_text16(stmt, i, s, s.Length * 2, SQLITE_TRANSIENT)
                Else
                    sqlite3_bind_int64(stmt, i, Convert.ToInt64(v))
                End If
            Next
        End Sub

        ''' <summary>Runs one statement; returns its rows (when it has columns) and leaves the changed row count in Changes.</summary>
        Public Function Query(ByVal sql As String, Optional ByVal vars As IDictionary(Of String, Object) = Nothing, Optional ByVal maxRows As Integer = Integer.MaxValue) As SqliteResult
            Dim stmt = Prepare(sql)
            Try
                Bind(stmt, vars)
                Dim res As New SqliteResult
                Dim n = sqlite3_column_count(stmt)
                For i = 0 To n - 1
                    res.Names.Add(Uni(sqlite3_column_name16(stmt, i)))
                    res.DeclTypes.Add(Uni(sqlite3_column_decltype16(stmt, i)))
                    res.Tables.Add(Uni(sqlite3_column_table_name16(stmt, i)))
                    res.Origins.Add(Uni(sqlite3_column_origin_name16(stmt, i)))
                Next
                Do
                    Dim rc = sqlite3_step(stmt)
                    If rc = SQLITE_DONE Then Exit Do
                    If rc <> SQLITE_ROW Then Throw New SqliteException(Uni(sqlite3_errmsg16(Handle)))
                    If res.Rows.Count >= maxRows Then Continue Do
                    Dim row(n - 1) As Object
                    For i = 0 To n - 1
                        Select Case sqlite3_column_type(stmt, i)
                            Case SQLITE_INTEGER : row(i) = sqlite3_column_int64(stmt, i)
                            Case SQLITE_FLOAT : row(i) = sqlite3_column_double(stmt, i)
                            Case SQLITE_TEXT
                                Dim p = sqlite3_column_text16(stmt, i)
                                row(i) = Marshal.PtrToStringUni(p, sqlite3_column_bytes16(stmt, i) \ 2)
                            Case SQLITE_BLOB
                                Dim p = sqlite3_column_blob(stmt, i)
                                Dim len = sqlite3_column_bytes(stmt, i)
                                Dim b(len - 1) As Byte
                                If len > 0 Then Marshal.Copy(p, b, 0, len)
                                row(i) = b
                            Case Else : row(i) = Nothing
                        End Select
                    Next
                    res.Rows.Add(row)
                Loop
                Return res
            Finally
                sqlite3_finalize(stmt)
            End Try
        End Function

        Public Sub Execute(ByVal sql As String, Optional ByVal vars As IDictionary(Of String, Object) = Nothing)
            Query(sql, vars)
        End Sub

        Public Function Scalar(ByVal sql As String, Optional ByVal vars As IDictionary(Of String, Object) = Nothing) As Object
            Dim r = Query(sql, vars, 1)
            If r.Rows.Count = 0 OrElse r.Names.Count = 0 Then Return Nothing
            Return r.Rows(0)(0)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Handle <> IntPtr.Zero Then
                sqlite3_close_v2(Handle)
                Handle = IntPtr.Zero
            End If
        End Sub
    End Class

End Namespace
