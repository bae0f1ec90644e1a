Imports System.Drawing
Imports System.Reflection
Imports Easy.Win

''' <summary>
''' Moves values between the rows the designers load and save (t_m_ctl_*, t_pnt_ctl_*,
''' t_menu_nvg_layer_ctl) and the properties of the design objects. A map is a list of
''' "Column=Property" pairs separated by ";"; a property may be a path ("TextBox.MaxLength").
''' Fonts are stored as their FontConverter text, colours as ARGB numbers, enumerations and
''' booleans as numbers.
''' </summary>
Partial Module ModDesign

    Private FontConv As New FontConverter

    ''' <summary>
    ''' Sets the mapped properties of Obj from Row; missing columns, nulls and properties the object
    ''' does not have are left alone.
    ''' </summary>
    Public Sub SetObjectFromRow(ByVal Obj As Object, ByVal Row As DataRow, ByVal Map As String)
        For Each Pair As String In Split(Map, ";")
            Dim p As Integer = InStr(Pair, "=")
            If p = 0 Then Continue For
            Dim Col As String = Left(Pair, p - 1), Prop As String = Mid(Pair, p + 1)
            If Not Row.Table.Columns.Contains(Col) OrElse IsDBNull(Row(Col)) Then Continue For
            Try
                SetPropertyValue(Obj, Prop, Row(Col))
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Fills the mapped columns of Row from the properties of Obj, converted to the columns' types.
    ''' </summary>
    Public Sub SetRowFromObject(ByVal Row As DataRow, ByVal Obj As Object, ByVal Map As String)
        For Each Pair As String In Split(Map, ";")
            Dim p As Integer = InStr(Pair, "=")
            If p = 0 Then Continue For
            Dim Col As String = Left(Pair, p - 1), Prop As String = Mid(Pair, p + 1)
            If Not Row.Table.Columns.Contains(Col) Then Continue For
            Dim Found As Boolean
            Dim v As Object = GetPropertyValue(Obj, Prop, Found)
            ' An unset fore colour (Empty, "the default") is stored as the default text colour: the
            ' bill window reads the column with Color.FromArgb, where 0 would be transparent.
            If Found AndAlso TypeOf v Is Color AndAlso CType(v, Color).IsEmpty AndAlso Col.EndsWith("ForeColor") Then v = SystemColors.ControlText
            ' A property left Nothing is stored as the column's empty value, which the runtime's readers take.
            If Found Then Row(Col) = IIf(v Is Nothing, EmptyValue(Row.Table.Columns(Col).DataType), ToColumnValue(v, Row.Table.Columns(Col).DataType))
        Next
    End Sub

    ''' <summary>
    ''' The PropertyInfo (or FieldInfo) called Name on obj; among same-named properties the one
    ''' without index parameters.
    ''' </summary>
    Private Function FindMember(ByVal Obj As Object, ByVal Name As String) As MemberInfo
        Dim Found As PropertyInfo = Nothing
        For Each pi As PropertyInfo In Obj.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            If String.Compare(pi.Name, Name, True) = 0 AndAlso pi.GetIndexParameters.Length = 0 Then
                ' The most derived declaration wins (Shadows properties).
                If Found Is Nothing OrElse pi.DeclaringType.IsSubclassOf(Found.DeclaringType) Then Found = pi
            End If
        Next
        If Found IsNot Nothing Then Return Found
        Return Obj.GetType.GetField(Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
    End Function

    Public Sub SetPropertyValue(ByVal Obj As Object, ByVal PropPath As String, ByVal Value As Object)
        Dim Parts() As String = Split(PropPath, ".")
        For i As Integer = 0 To Parts.Length - 2
            Obj = CallByName(Obj, Parts(i), CallType.Get)
            If Obj Is Nothing Then Exit Sub
        Next
        Dim m As MemberInfo = FindMember(Obj, Parts(Parts.Length - 1))
        If TypeOf m Is PropertyInfo Then
            Dim pi As PropertyInfo = m
            If Not pi.CanWrite Then Exit Sub
            pi.SetValue(Obj, ToPropertyValue(Value, pi.PropertyType), Nothing)
        ElseIf TypeOf m Is FieldInfo Then
            Dim fi As FieldInfo = m
            fi.SetValue(Obj, ToPropertyValue(Value, fi.FieldType))
        End If
    End Sub

    Public Function GetPropertyValue(ByVal Obj As Object, ByVal PropPath As String, Optional ByRef Found As Boolean = False) As Object
        Found = False
        Dim Parts() As String = Split(PropPath, ".")
        For i As Integer = 0 To Parts.Length - 2
            Obj = CallByName(Obj, Parts(i), CallType.Get)
            If Obj Is Nothing Then Return Nothing
        Next
        Dim m As MemberInfo = FindMember(Obj, Parts(Parts.Length - 1))
        If TypeOf m Is PropertyInfo Then
            Found = True
            Return CType(m, PropertyInfo).GetValue(Obj, Nothing)
        ElseIf TypeOf m Is FieldInfo Then
            Found = True
            Return CType(m, FieldInfo).GetValue(Obj)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' A stored value as the given property type.
    ''' </summary>
    Public Function ToPropertyValue(ByVal Value As Object, ByVal PropType As Type) As Object
        If Value Is Nothing OrElse IsDBNull(Value) Then
            If PropType Is GetType(String) Then Return ""
            Return Nothing
        End If
        If PropType.IsInstanceOfType(Value) AndAlso Not PropType Is GetType(Object) Then Return Value
        If PropType Is GetType(Object) Then Return Value
        If PropType Is GetType(Font) Then Return FontConv.ConvertFromString(CStr(Value))
        ' 0 (transparent black) is what an unset colour was stored as: it reads back as unset.
        If PropType Is GetType(Color) Then Return IIf(CInt(Val(Value)) = 0, Color.Empty, Color.FromArgb(CInt(Val(Value))))
        If PropType.IsEnum Then Return [Enum].ToObject(PropType, CInt(Val(Value)))
        If PropType Is GetType(Boolean) Then
            If TypeOf Value Is String Then Return Val(Value) <> 0 OrElse LCase(Value) = "true"
            Return CBool(Value)
        End If
        If PropType Is GetType(String) Then Return CStr(Value)
        If PropType Is GetType(Image) AndAlso TypeOf Value Is Byte() Then
            Return Image.FromStream(New IO.MemoryStream(CType(Value, Byte())))
        End If
        Return Convert.ChangeType(Value, PropType)
    End Function

    ''' <summary>
    ''' A property value as a value for a column of the given type.
    ''' </summary>
    Public Function ToColumnValue(ByVal Value As Object, ByVal ColType As Type) As Object
        If Value Is Nothing Then Return DBNull.Value
        If TypeOf Value Is Font Then Value = FontConv.ConvertToString(Value)
        If TypeOf Value Is Color Then Value = CType(Value, Color).ToArgb
        If TypeOf Value Is [Enum] Then Value = Convert.ToInt32(Value)
        If TypeOf Value Is Boolean AndAlso Not ColType Is GetType(Boolean) Then Value = IIf(Value, 1, 0)
        If TypeOf Value Is Image Then
            Dim ms As New IO.MemoryStream
            CType(Value, Image).Save(ms, Imaging.ImageFormat.Png)
            Value = ms.ToArray
        End If
        If ColType Is GetType(Object) OrElse ColType.IsInstanceOfType(Value) Then Return Value
        Try
            Return Convert.ChangeType(Value, ColType)
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' A new row of the table's layout (read from the database) with every column set to an empty
    ''' value of its type, so the runtime's readers find no nulls.
    ''' </summary>
    Public Function NewEmptyRow(ByVal Schema As DataTable) As DataRow
        Dim Row As DataRow = Schema.NewRow
        For Each c As DataColumn In Schema.Columns
            Row(c) = EmptyValue(c.DataType)
        Next
        Return Row
    End Function

    Private Function EmptyValue(ByVal t As Type) As Object
        If t Is GetType(String) Then Return ""
        If t Is GetType(Boolean) Then Return False
        If t Is GetType(DateTime) OrElse t Is GetType(Byte()) OrElse t Is GetType(Object) OrElse t Is GetType(Guid) Then Return DBNull.Value
        Try
            Return Convert.ChangeType(0, t)
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' A copy of Row in the layout of Schema: the columns both have are copied, the others are
    ''' empty. Nothing gives an empty row. A value the column's type cannot hold (a text stored in
    ''' a number column) stays empty.
    ''' </summary>
    Public Function CopyRow(ByVal Row As DataRow, ByVal Schema As DataTable) As DataRow
        Dim NewRow As DataRow = NewEmptyRow(Schema)
        If Row IsNot Nothing Then
            For Each c As DataColumn In Schema.Columns
                If Row.Table.Columns.Contains(c.ColumnName) AndAlso Not IsDBNull(Row(c.ColumnName)) Then
                    Try
                        NewRow(c) = Row(c.ColumnName)
                    Catch ex As ArgumentException
                    End Try
                End If
            Next
        End If
        Return NewRow
    End Function

    ''' <summary>
    ''' Inserts Row into TableName with one parameter per column.
    ''' </summary>
    Public Sub InsertRow(ByVal DB As EasyDBConnection, ByVal TableName As String, ByVal Row As DataRow)
        Dim Fields As String = "", Values As String = ""
        Dim Paras As New EasyDBConnection.ParameterCollection
        Dim i As Integer = 0
        For Each c As DataColumn In Row.Table.Columns
            If IsDBNull(Row(c)) Then Continue For
            Fields = Fields & IIf(Fields <> "", ",", "") & c.ColumnName
            Values = Values & IIf(Values <> "", ",", "") & "@p" & i
            Paras.Add("@p" & i, Row(c), SqlTypeOf(c.DataType))
            i += 1
        Next
        DB.Execute("Insert into " & TableName & "(" & Fields & ") Values(" & Values & ")", Paras)
    End Sub

    ''' <summary>
    ''' Updates the listed columns of the rows where KeyField equals KeyValue.
    ''' </summary>
    Public Sub UpdateRow(ByVal DB As EasyDBConnection, ByVal TableName As String, ByVal Row As DataRow, ByVal KeyField As String, ByVal KeyValue As Object)
        Dim Sets As String = ""
        Dim Paras As New EasyDBConnection.ParameterCollection
        Dim i As Integer = 0
        For Each c As DataColumn In Row.Table.Columns
            If String.Compare(c.ColumnName, KeyField, True) = 0 Then Continue For
            Sets = Sets & IIf(Sets <> "", ",", "") & c.ColumnName & "=@p" & i
            Paras.Add("@p" & i, Row(c), SqlTypeOf(c.DataType))
            i += 1
        Next
        Paras.Add("@key", KeyValue, SqlTypeOf(KeyValue.GetType))
        DB.Execute("Update " & TableName & " set " & Sets & " Where " & KeyField & "=@key", Paras)
    End Sub

    Private Function SqlTypeOf(ByVal t As Type) As System.Data.SqlDbType
        Select Case True
            Case t Is GetType(Integer), t Is GetType(Short), t Is GetType(Byte)
                Return System.Data.SqlDbType.Int
            Case t Is GetType(Long)
                Return System.Data.SqlDbType.BigInt
            Case t Is GetType(Boolean)
                Return System.Data.SqlDbType.Bit
            Case t Is GetType(Double), t Is GetType(Single)
                Return System.Data.SqlDbType.Float
            Case t Is GetType(Decimal)
                Return System.Data.SqlDbType.Decimal
            Case t Is GetType(DateTime)
                Return System.Data.SqlDbType.DateTime
            Case t Is GetType(Byte())
                Return System.Data.SqlDbType.Image
            Case Else
                Return System.Data.SqlDbType.NVarChar
        End Select
    End Function

    ''' <summary>
    ''' Runs a query whose values are passed as parameters @p0, @p1 ... in the order given.
    ''' </summary>
    Public Function GetTable(ByVal DB As EasyDBConnection, ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
        Try
            For i As Integer = 0 To Values.Length - 1
                DB.Command.Parameters.Add(DB.NewParameter("@p" & i, IIf(Values(i) Is Nothing, DBNull.Value, Values(i)), Easy.Win.SqlDbType.NVarChar))
            Next
            Return DB.GetDataTable(SQL)
        Finally
            DB.Command.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the rows of TableName whose KeyField equals KeyValue.
    ''' </summary>
    Public Sub DeleteRows(ByVal DB As EasyDBConnection, ByVal TableName As String, ByVal KeyField As String, ByVal KeyValue As Object)
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@p0", KeyValue, SqlTypeOf(KeyValue.GetType))
        DB.Execute("Delete from " & TableName & " Where " & KeyField & "=@p0", Paras)
    End Sub

    ''' <summary>
    ''' A Where clause on several key columns, with their values added to Paras as @k0, @k1 ...
    ''' </summary>
    Public Function KeyWhere(ByVal KeyFields() As String, ByVal KeyValues() As Object, ByVal Paras As EasyDBConnection.ParameterCollection) As String
        Dim w As String = ""
        For i As Integer = 0 To KeyFields.Length - 1
            w = w & IIf(w <> "", " And ", " Where ") & KeyFields(i) & "=@k" & i
            Paras.Add("@k" & i, KeyValues(i), SqlTypeOf(KeyValues(i).GetType))
        Next
        Return w
    End Function

    Public Sub UpdateRowKeys(ByVal DB As EasyDBConnection, ByVal TableName As String, ByVal Row As DataRow, ByVal KeyFields() As String, ByVal KeyValues() As Object)
        Dim Sets As String = ""
        Dim Paras As New EasyDBConnection.ParameterCollection
        Dim i As Integer = 0
        For Each c As DataColumn In Row.Table.Columns
            If Array.IndexOf(KeyFields, c.ColumnName) >= 0 Then Continue For
            Sets = Sets & IIf(Sets <> "", ",", "") & c.ColumnName & "=@p" & i
            Paras.Add("@p" & i, Row(c), SqlTypeOf(c.DataType))
            i += 1
        Next
        If Sets = "" Then Exit Sub
        DB.Execute("Update " & TableName & " set " & Sets & KeyWhere(KeyFields, KeyValues, Paras), Paras)
    End Sub

    Public Sub DeleteRowsKeys(ByVal DB As EasyDBConnection, ByVal TableName As String, ByVal KeyFields() As String, ByVal KeyValues() As Object)
        Dim Paras As New EasyDBConnection.ParameterCollection
        DB.Execute("Delete from " & TableName & KeyWhere(KeyFields, KeyValues, Paras), Paras)
    End Sub

    Public Function GetTableKeys(ByVal DB As EasyDBConnection, ByVal SQL As String, ByVal KeyFields() As String, ByVal KeyValues() As Object) As DataTable
        Dim Where As String = ""
        For i As Integer = 0 To KeyFields.Length - 1
            Where = Where & IIf(Where <> "", " And ", " Where ") & KeyFields(i) & "=@p" & i
        Next
        Return GetTable(DB, SQL & Where, KeyValues)
    End Function

    ''' <summary>
    ''' The first value of a query with parameters @p0, @p1 ...; Nothing when it returns no row.
    ''' </summary>
    Public Function GetValue(ByVal DB As EasyDBConnection, ByVal SQL As String, ByVal ParamArray Values() As Object) As Object
        Dim dt As DataTable = GetTable(DB, SQL, Values)
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)(0)
    End Function

End Module
