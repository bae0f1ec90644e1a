Imports Easy.Data.Analyse
Imports Easy.Data.Search

Partial Public Class EasyDBConnection

    ''' <summary>
    ''' Returns the number of rows the query produced and sets dataRow to the first one. When there
    ''' are no rows, dataRow keeps whatever the caller passed in.
    ''' </summary>
    Public Function GetSingleRow(ByRef dataRow As DataRow, ByVal CommandText As String) As Integer
        If Me.m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim nowDate As String = DateTime.Now.ToString()
            Dim keyString As String = Me.m_Connection.getPassword(nowDate)
            Dim dt As DataTable
            dt = Me.m_Connection.GetDataSet(Me.m_Connection.DBName, CommandText, Me.m_Transaction, nowDate, keyString).Tables(0)
            If dt.Rows.Count > 0 Then
                dataRow = dt.Rows(0)
            End If
            Return dt.Rows.Count
        End If
        If Me.m_Connection.State <> ConnectionState.Open Then
            If Not Me.OpenConnection() Then
                ' Exit Function returns 0 here, so a failed open looks like an empty result.
                Exit Function
            End If
        End If
        Me.m_Command.Transaction = Me.m_Transaction
        ' CommandText is set on m_Command just before Fill, which receives no command of its own.
        Me.m_Command.CommandText = Me.SetValueSQLnChar(CommandText)
        Try

            Dim dt As New DataTable
            Dim intRecCount As Integer = Me.m_DataAdapter.Fill(dt)
            If dt.Rows.Count > 0 Then
                dataRow = dt.Rows(0)
            End If
            Return intRecCount
        Catch err As System.Data.SqlClient.SqlException
            Throw New Exception(err.Message)
        Catch err As System.Data.Odbc.OdbcException
            Throw New Exception(err.Message)
        Catch err As System.Data.OracleClient.OracleException
            Throw New Exception(err.Message)
        Finally
            If Me.m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                If Not Me.m_BatchProcess Then
                    If Me.m_Transaction Is Nothing Then
                        Me.m_Connection.Close()
                    End If
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the complete DataSet from the query. If the connection cannot be opened, Exit
    ''' Function returns Nothing.
    ''' </summary>
    Public Function GetDataSet(ByVal CommandText As String) As DataSet
        If Me.m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim nowDate As String = DateTime.Now.ToString()
            Dim keyString As String = Me.m_Connection.getPassword(nowDate)
            Return Me.m_Connection.GetDataSet(Me.m_Connection.DBName, CommandText, Me.m_Transaction, nowDate, keyString)
        End If

        If Me.m_Connection.State <> ConnectionState.Open Then
            If Not Me.OpenConnection() Then
                Exit Function
            End If
        End If

        Me.m_Command.Transaction = Me.m_Transaction
        Me.m_Command.CommandText = Me.SetValueSQLnChar(CommandText)
        Try
            Dim ds As New DataSet
            Me.m_DataAdapter.Fill(ds)
            Return ds
        Catch err As System.Data.SqlClient.SqlException
            Throw New Exception(err.Message)
        Catch err As System.Data.Odbc.OdbcException
            Throw New Exception(err.Message)
        Catch err As System.Data.OracleClient.OracleException
            Throw New Exception(err.Message)
        Finally
            If Me.m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                If Not Me.m_BatchProcess Then
                    If Me.m_Transaction Is Nothing Then
                        Me.m_Connection.Close()
                    End If
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' The web service path replaces the caller's table with the first returned table and returns
    ''' its row count. The local path fills the table passed in and returns the number of rows Fill
    ''' added.
    ''' </summary>
    Public Function GetDataSet(ByRef dataSet As DataTable, ByVal CommandText As String) As Integer
        If Me.m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim nowDate As String = DateTime.Now.ToString()
            Dim keyString As String = Me.m_Connection.getPassword(nowDate)
            dataSet = Me.m_Connection.GetDataSet(Me.m_Connection.DBName, CommandText, Me.m_Transaction, nowDate, keyString).Tables(0)
            Return dataSet.Rows.Count
        End If

        If Me.m_Connection.State <> ConnectionState.Open Then
            If Not Me.OpenConnection() Then
                Exit Function
            End If
        End If

        Me.m_Command.Transaction = Me.m_Transaction
        Me.m_Command.CommandText = Me.SetValueSQLnChar(CommandText)
        Try

            Return Me.m_DataAdapter.Fill(dataSet)
        Catch err As System.Data.SqlClient.SqlException
            Throw New Exception(err.Message)
        Catch err As System.Data.Odbc.OdbcException
            Throw New Exception(err.Message)
        Catch err As System.Data.OracleClient.OracleException
            Throw New Exception(err.Message)
        Finally
            If Me.m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                If Not Me.m_BatchProcess Then
                    If Me.m_Transaction Is Nothing Then
                        Me.m_Connection.Close()
                    End If
                End If
            End If

        End Try

    End Function

    ''' <summary>
    ''' ExecuteScalar yields the first column of the first row. This method catches every exception
    ''' type and records the message in m_ErrDescription before rethrowing.
    ''' </summary>
    Public Function GetSingleValue(ByVal CommandText As String) As Object
        If Me.m_ConnectionType = ConnectionTypeEnum.WebService Then
            Dim nowDate As String = DateTime.Now.ToString()
            Dim keyString As String = Me.m_Connection.getPassword(nowDate)
            Return CType(Me.m_Connection, EasyWebService).GetSingleValue(Me.m_Connection.DBName, CommandText, Me.m_Transaction, nowDate, keyString)
        End If
        If Me.m_Connection.State <> ConnectionState.Open Then
            If Not Me.OpenConnection() Then
                Exit Function
            End If
        End If

        Me.m_Command.Transaction = Me.m_Transaction
        Me.m_Command.CommandText = Me.SetValueSQLnChar(CommandText)
        Try
            Return Me.m_Command.ExecuteScalar()
        Catch err As Exception
            Me.m_ErrDescription = err.Message
            Throw New Exception(err.Message)
        Finally
            If Me.m_ConnectionKeepType = ConnectionKeepTypeEnum.AlwaysClose Then
                If Not Me.m_BatchProcess Then
                    If Me.m_Transaction Is Nothing Then
                        Me.m_Connection.Close()
                    End If
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the text holds an even number of apostrophes. For example, ")" gives 0 and
    ''' True, while "y')" gives 1 and False.
    ''' </summary>
    Private Function IsStringOK(ByVal s As String) As Boolean
        Dim intPos As Integer = 0
        Dim intRepCnt As Integer = 0
        intPos = s.IndexOf("'")
        While intPos >= 0
            intRepCnt += 1
            intPos = s.IndexOf("'", intPos + 1)
        End While
        If intRepCnt Mod 2 = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies only to SqlClient INSERT or UPDATE text. It puts N before each quoted literal, so
    ''' "values('ab')" becomes "values(N'ab')". A quote closes a literal only when the text after it
    ''' has an even number of quotes.
    ''' </summary>
    Private Function SetValueSQLnChar(ByVal CommandText As String) As String
        If Me.m_ConnectionType = ConnectionTypeEnum.SqlClient Then
            If LCase(Left(commandText, 6)) = "insert" Or _
                LCase(Left(commandText, 6)) = "update" Then
                Dim Pos1 As Integer
                Dim Pos2 As Integer
                Pos1 = InStr(commandText, "'")
                While Pos1 > 0
                    Pos2 = InStr(Pos1 + 1, commandText, "'")
                    If Pos2 > 0 Then
                        While Pos2 > 0
                            ' A doubled quote is an escaped quote. Pos2 moves onto its second
                            ' half, so the even-count test looks at the text after the pair.
                            If Mid(commandText, Pos2 + 1, 1) = "'" Then
                                Pos2 = Pos2 + 1
                            End If
                            ' For "set a='x''y'", the first candidate leaves "y'", which has one
                            ' quote, so it is rejected. The final quote leaves "", which has none,
                            ' so N is inserted there.
                            If IsStringOK(Mid(commandText, Pos2 + 1)) Then
                                If Mid(commandText, Pos1 - 1, 1) <> "N" Then
                                    commandText = Left$(commandText, Pos1 - 1) + "N" + Mid(commandText, Pos1)
                                    ' The inserted N shifts the text right by one, so the search
                                    ' for the next literal starts at Pos2 + 2.
                                    Pos1 = InStr(Pos2 + 2, commandText, "'")
                                Else
                                    Pos1 = InStr(Pos2 + 1, commandText, "'")
                                End If
                                Exit While
                            End If
                            Pos2 = InStr(Pos2 + 1, commandText, "'")
                        End While
                        ' Pos2 is 0 when no closing quote is accepted, and the text is then
                        ' returned with the N prefixes added so far.
                        If Pos2 = 0 Then
                            Return commandText
                        End If
                    Else
                        Return commandText
                    End If
                End While
            End If
        End If
        Return commandText
    End Function
End Class
