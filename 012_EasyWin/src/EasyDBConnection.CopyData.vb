Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.Services.Protocols
Imports System.Web.Services

Partial Public Class EasyDBConnection

#Region "数据库复制（从一种库复制到另一种库）"

    ''' <summary>
    ''' The matching rows are copied back into the same table on this connection, with KeyField and
    ''' KeyField2 overwritten. A web-service connection passes the whole copy to the service
    ''' instead.
    ''' </summary>
    Public Function CopyData(ByVal Table As String, ByVal Filter As String, ByVal KeyField As String, ByVal NewKeyValue As String, ByVal KeyField2 As String, ByVal NewKeyValue2 As String) As Boolean
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim AppTime As String
            Dim AppInfo As String
            Dim dt As DateTime = DateTime.Now
            AppTime = dt.ToString
            ' The service call carries the current time as text and the value getPassword returns
            ' for that text.
            AppInfo = m_Connection.getPassword(AppTime)
            Return m_Connection.CopyData(m_Connection.DBName, Table, Filter, KeyField, NewKeyValue, KeyField2, NewKeyValue2, False, m_Transaction, AppTime, AppInfo)
        Else
            ' Otherwise this connection is both source and target, and image columns are copied
            ' too.
            Return CopyData(Table, Me, Me, Filter, KeyField, NewKeyValue, KeyField2, NewKeyValue2, False)
        End If
    End Function

    Public Function CopyData(ByVal Table As String, ByVal ToCnn As EasyDBConnection, ByVal Filter As String) As Boolean
        'Table(s)不能是from后的两个表（保留供查询用）
        Return CopyData(Table, Me, ToCnn, Filter, "", "", "", "", False)
    End Function

    ''' <summary>
    ''' Each copied row gets NewKeyValue in KeyField. For example, Filter "FID='A'" with KeyField
    ''' "FID" and NewKeyValue "B" writes the same rows again as FID 'B'.
    ''' </summary>
    Public Function CopyData(ByVal Table As String, ByVal ToCnn As EasyDBConnection, ByVal Filter As String, ByVal KeyField As String, ByVal NewKeyValue As String) As Boolean
        Return CopyData(Table, Me, ToCnn, Filter, KeyField, NewKeyValue, "", "", False)
    End Function

    Public Function CopyData(ByVal Table As String, ByVal FromCnn As EasyDBConnection, ByVal ToCnn As EasyDBConnection, ByVal Filter As String) As Boolean
        Return CopyData(Table, FromCnn, ToCnn, Filter, "", "", "", "", False)
    End Function
    ''' <summary>
    ''' Builds a select that lists TableName's columns in column order, read from syscolumns,
    ''' leaving out those of xtype 34.
    ''' </summary>
    Private Function GetTableSQLNoRelationExceptImageColumn(ByVal Cnn As EasyDBConnection, ByVal TableName As String) As String
        Dim rowTable As DataRow
        Dim dtTable As DataTable
        Dim sFldSql As String
        Dim sSql As String
        dtTable = Cnn.GetDataTable("Select name from syscolumns Where id=object_id('" & TableName & "') And xtype<>34 order by colid")
        sFldSql = "Select "
        For Each rowTable In dtTable.Rows
            sFldSql = sFldSql & rowTable("name") & ","
        Next
        dtTable.Dispose()
        dtTable = Nothing

        ' Cuts the final comma, so "Select a,b," becomes "Select a,b".
        sFldSql = Left(sFldSql, Len(sFldSql) - 1)
        ''选出不包含二进制(图片)字段的数据
        sSql = sFldSql & " from " & TableName

        Return sSql
    End Function

    ''　是否排除二进制的Image字段
    Public Function CopyData(ByVal Table As String, ByVal FromCnn As EasyDBConnection, ByVal ToCnn As EasyDBConnection, ByVal Filter As String, ByVal KeyField As String, ByVal NewKeyValue As String, ByVal ExceptImageField As Boolean) As Boolean
        Return CopyData(Table, FromCnn, ToCnn, Filter, KeyField, NewKeyValue, "", "", ExceptImageField)
    End Function

    ''' <summary>
    ''' Reads the rows from FromCnn and overwrites up to two key columns in each. It then inserts
    ''' them through an adapter on ToCnn whose insert command a command builder derives from the
    ''' same select text.
    ''' </summary>
    Public Function CopyData(ByVal Table As String, _
                            ByVal FromCnn As EasyDBConnection, _
                            ByVal ToCnn As EasyDBConnection, _
                            ByVal Filter As String, _
                            ByVal KeyField As String, _
                            ByVal NewKeyValue As String, _
                            ByVal KeyField2 As String, _
                            ByVal NewKeyValue2 As String, ByVal ExceptImageField As Boolean) As Boolean
        Dim sSql As String
        Dim dtData As DataTable
        Dim oDataAdapter As Object
        Dim oCommandBuilder As Object
        Dim oInsertCommand As Object
        Dim rowData As DataRow
        Dim o As Object

        If ExceptImageField = True Then
            ''不要二进制字段的COPY，结果数据集仍然是Updatable的
            sSql = GetTableSQLNoRelationExceptImageColumn(FromCnn, Table)
        Else
            sSql = "Select * from " & Table
        End If
        If Filter <> "" Then
            sSql = sSql & " Where " & Filter
        End If

        dtData = FromCnn.GetDataTable(sSql)
        For Each rowData In dtData.Rows
            ' Rows come back Unchanged, and Update would send nothing for them. SetAdded makes
            ' each row an insert, and the key changes that follow keep it Added.
            rowData.SetAdded()

            If KeyField <> "" Then
                rowData(KeyField) = NewKeyValue
            End If
            If KeyField2 <> "" Then
                rowData(KeyField2) = NewKeyValue2
            End If

        Next

        ' The target adapter uses the same select, so the builder's insert covers the same
        ' columns; the target table must have them.
        o = ToCnn.NewCommand(sSql)
        o.Connection = ToCnn.Connection
        o.Transaction = ToCnn.Transaction
        oDataAdapter = ToCnn.NewDataAdapter(o)
        oCommandBuilder = ToCnn.NewCommandBuilder(oDataAdapter)
        ' The generated insert gets ToCnn's connection and transaction explicitly, so it runs
        ' inside a transaction the caller has opened.
        oInsertCommand = oCommandBuilder.GetInsertCommand
        oInsertCommand.Connection = ToCnn.Connection
        oInsertCommand.Transaction = ToCnn.Transaction
        oDataAdapter.InsertCommand = oInsertCommand
        '执行插入操作
        Try
            ' Each Added row becomes one insert. On error the select text is logged and a new
            ' exception names the table; rows already inserted stay unless the caller's
            ' transaction rolls back.
            oDataAdapter.Update(dtData)
        Catch Err As Exception
            WriteExecuteErrLog(Err.Source, sSql, Err.Message)
            Throw New Exception("表:" & Table & "," & Err.Message)
        End Try

        dtData.Dispose()
        dtData = Nothing
        o = Nothing
        oDataAdapter = Nothing
        oCommandBuilder = Nothing
        oInsertCommand = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Copies the data on the server with one SELECT ... INTO statement. It creates the target
    ''' table, named ToTable or else FromTable, and fills it from the filtered source.
    ''' </summary>
    Public Function CopyData(ByVal FromCnn As EasyDBConnection, ByVal FromDBName As String, ByVal FromTable As String, ByVal Filter As String, ByVal ToCnn As EasyDBConnection, ByVal ToDBName As String, Optional ByVal ToTable As String = Nothing, Optional ByVal ExceptImageField As Boolean = False) As Boolean
        ''把数据从一个库Copy到另一个库
        ''　是否排除二进制的Image字段

        Dim sSql As String
        Dim colData As DataRow
        Dim dtData As DataTable
        If ExceptImageField = True Then
            ''不要二进制字段的COPY，结果数据集仍然是Updatable的
            dtData = FromCnn.GetDataTable("Select name,xtype from syscolumns Where id=object_id('" & FromTable & "') order by colid")
            sSql = "Select "
            For Each colData In dtData.Rows
                If colData("xtype") <> 34 Then
                    sSql = sSql & colData("name") & ","
                Else
                    ' An image column is copied as a null cast as image, so the created table
                    ' still has that column but holds no data in it.
                    sSql = sSql & "cast(null as image) as " & colData("name") & ","
                End If
            Next
            dtData.Dispose()
            dtData = Nothing

            sSql = Left(sSql, Len(sSql) - 1)
            ''选出不包含二进制(图片)字段的数据
            sSql = sSql & " Into "
        Else
            sSql = "Select * Into "
        End If
        ' For example, ToDBName "Bak" with an empty ToTable and FromTable "t_A" gives
        ' "[Bak].dbo.t_A". Without ToDBName the bare name is used.
        If ToDBName <> "" Then
            sSql = sSql & "[" & ToDBName & "]"
            If ToTable <> "" Then
                sSql = sSql & ".dbo." & ToTable
            Else
                sSql = sSql & ".dbo." & FromTable
            End If
        Else
            If ToTable <> "" Then
                sSql = sSql & ToTable
            Else
                sSql = sSql & FromTable
            End If
        End If
        sSql = sSql & " From "
        If FromDBName <> "" Then
            sSql = sSql & "[" & FromDBName & "]" & ".dbo." & FromTable
        Else
            sSql = sSql & FromTable
        End If
        If Filter <> "" Then
            sSql = sSql & " Where " & Filter
        End If
        Try
            ' With no ToCnn the statement runs on FromCnn. Because a single statement reads and
            ' writes, the executing connection must reach both databases.
            If ToCnn Is Nothing Then
                FromCnn.Execute(sSql)
            Else
                ToCnn.Execute(sSql)
            End If
        Catch err As Exception
            WriteExecuteErrLog(err.Source, sSql, err.Message)
            Throw New Exception("表:" & FromTable & "->" & ToTable & "," & err.Message)
        End Try
        Return True

    End Function

#End Region

#Region "判断数据表/字段是否存在"

    ''' <summary>
    ''' The probe count has an always-false condition, so no rows are read. Any error, a missing
    ''' table among them, returns the default False.
    ''' </summary>
    Public Function TableExists(ByVal TableName As String) As Boolean
        Return TableExists(Me, TableName)
    End Function

    Public Function TableExists(ByVal Cnn As EasyDBConnection, ByVal TableName As String) As Boolean
        Try
            Cnn.GetSingleValue("Select count(*) from " & TableName & " Where 1<>1")
            Return True
        Catch err As Exception

        End Try
    End Function

    Public Function FieldExists(ByVal TableName As String, ByVal FieldName As String) As Boolean
        Return FieldExists(Me, TableName, FieldName)
    End Function

    ''' <summary>
    ''' This probe selects FieldName from the table with no rows. Any error returns the default
    ''' False.
    ''' </summary>
    Public Function FieldExists(ByVal Cnn As EasyDBConnection, ByVal TableName As String, ByVal FieldName As String) As Boolean
        Try
            Cnn.GetSingleValue("Select " & FieldName & " from " & TableName & " Where 1<>1")
            Return True
        Catch err As Exception

        End Try
    End Function
#End Region

#Region "　执行一个SQL语句"
    ''' <summary>
    ''' Runs CommandText with Parameters and returns the rows affected. A web-service connection
    ''' sends the statement and its parameters to the service, and other connections run it on the
    ''' shared m_Command.
    ''' </summary>
    Public Overloads Function Execute(ByVal CommandText As String, ByVal Parameters As ParameterCollection) As Integer
        ''执行一个SQL语句，返回影响的行数
        Dim hrAffectRow As Integer
        Dim MyCommand As Object        ''SqlCommand   OleDbCommand
        Dim MyParameter As Parameter
        If m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim AppTime As String
            Dim AppInfo As String
            Dim dt As DateTime = DateTime.Now
            AppTime = dt.ToString
            AppInfo = m_Connection.getPassword(AppTime)

            ' The parameters are copied into SqlParameters for the service. A DBNull value is left
            ' unassigned, and only its SqlDbType is set.
            Dim sp(Parameters.Count - 1) As SqlParameter
            Dim i As Integer
            For i = 0 To Parameters.Count - 1
                sp(i) = New SqlParameter
                sp(i).ParameterName = Parameters(i).Name
                If Not IsDBNull(Parameters(i).Value) Then
                    sp(i).Value = Parameters(i).Value
                End If
                sp(i).SqlDbType = Parameters(i).dbType
            Next
            Return m_Connection.ExecuteWithParas(CommandText, sp, m_Transaction, AppTime, AppInfo)
        Else
            MyCommand = m_Command
            If m_Connection.State <> ConnectionState.Open Then
                If OpenConnection() = False Then
                    ' If the connection cannot be opened, the function returns 0 without raising
                    ' an error.
                    Exit Function
                End If
            End If

            MyCommand.Transaction = m_Transaction
            ' The command runs the text as changed by SetValueSQLnChar, while the logs receive the
            ' text as it was passed.
            MyCommand.CommandText = SetValueSQLnChar(CommandText)

            Try
                Select Case m_ConnectionType
                    Case ConnectionTypeEnum.SqlClient
                        For Each MyParameter In Parameters
                            MyCommand.Parameters.Add(New SqlClient.SqlParameter(MyParameter.Name, MyParameter.Value))
                        Next
                    Case ConnectionTypeEnum.OracleClient
                        For Each MyParameter In Parameters
                            MyCommand.Parameters.Add(New OracleClient.OracleParameter(MyParameter.Name, MyParameter.Value))
                        Next
                    Case ConnectionTypeEnum.OleDB
                        For Each MyParameter In Parameters
                            MyCommand.Parameters.Add(New OleDb.OleDbParameter(MyParameter.Name, MyParameter.Value))
                        Next
                    Case ConnectionTypeEnum.Odbc
                        For Each MyParameter In Parameters
                            MyCommand.Parameters.Add(New Odbc.OdbcParameter(MyParameter.Name, MyParameter.Value))
                        Next
                    Case ConnectionTypeEnum.SQLITELocal
                        For Each MyParameter In Parameters
                            ' SQLite parameters are built with their declared dbType. The other
                            ' providers infer the type from the value.
                            MyCommand.Parameters.Add(NewParameter(MyParameter.Name, MyParameter.Value, MyParameter.dbType))
                        Next
                End Select

                hrAffectRow = MyCommand.ExecuteNonQuery
                WriteExecuteLog(CommandText)

            Catch err As Exception
                WriteExecuteErrLog(err.Source, CommandText, err.Message)
                m_ErrDescription = err.Message
                ' Before the rethrow, the error is logged and its message is kept in
                ' m_ErrDescription.
                Throw New Exception(err.Message)
            Finally
                Try
                    ' The parameters are cleared in Finally because m_Command is shared; otherwise
                    ' they would be sent again with the next statement.
                    MyCommand.Parameters.Clear()
                Catch
                End Try

                ' The connection is closed only in AlwaysClose mode, outside batch processing, and
                ' when no transaction is open, since closing it would end a running transaction.
                If m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_BatchProcess AndAlso m_Transaction Is Nothing Then
                    m_Connection.Close()
                End If
            End Try
            MyCommand = Nothing
            Execute = hrAffectRow
        End If
    End Function

#End Region

End Class
