' Shared helpers for the report designer. One group of functions translates field types between
' CLR types, SqlDbType values, integer type codes and the Chinese category labels shown to the
' user. Another group reads metadata through the module-level Cnn connection: it lists the tables
' a report can draw on, lists the fields of one table, and classifies where a source field comes
' from. Small string helpers pull values out of SQL WHERE text and key:value arrays. dtSysParas
' builds the list of parameter keys a report can reference.
Imports Easy.Win.EasyDBGrid
Imports System.Data.OleDb
Imports Easy.Win.Table
Imports Easy.Win.ErrorMessage
Imports Easy.Win.EasyDBConnection
Imports Easy.Win.EasyMiscFunction
Imports Easy.Win.InputTextBox
Imports Easy.Win.EasyWhere
Imports Easy.Designer.frmReportStyle3_Property
Imports Easy.Designer.frmReportStyle3_Field

Module ModReportDesign
    ''' <summary>
    ''' Module members are shared, so this form reference and the counter below form one
    ''' application-wide slot that any code in the project can read or replace.
    ''' </summary>
    Public PropForm As frmReportStyle3_Property
    Public _SQLQueryCount As Integer
    ''' <summary>
    ''' Relies on GetFieldType for the 1–4 codes. A type outside its lists gives 0, no Case matches,
    ''' and the function returns Nothing rather than a label.
    ''' </summary>
    Public Function GetFieldTypeName(ByVal Type As Type) As String
        Select Case GetFieldType(Type)
            Case 1
                Return "字符"
            Case 2
                Return "数值"
            Case 3
                Return "日期"
            Case 4
                Return "逻辑"
        End Select
    End Function
    ''' <summary>
    ''' Uses the same 1–4 codes as GetFieldType but works from SqlDbType. Unlisted kinds such as
    ''' Binary fall to Case Else, so the result is never 0 and unknown kinds count as character
    ''' data.
    ''' </summary>
    Public Function GetSQLFieldType(ByVal DbType As System.Data.SqlDbType) As Integer

        Select Case DbType
            Case SqlDbType.Char, SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar
                Return 1
            Case SqlDbType.BigInt, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Int, SqlDbType.Money, SqlDbType.Real, SqlDbType.SmallInt, SqlDbType.SmallMoney
                Return 2
            Case SqlDbType.DateTime, SqlDbType.SmallDateTime
                Return 3
            Case SqlDbType.Bit
                Return 4
            Case Else
                Return 1
        End Select

    End Function

    ''' <summary>
    ''' Maps integer type codes to display labels, grouped only as the Case lists show. A code
    ''' missing from every list gets the text label, so the result is never empty.
    ''' </summary>
    Public Function ConvertFromSQLDataType(ByVal SQLDBType As Integer) As String
        Select Case SQLDBType
            Case 175, 167, 231, 239
                Return "文本"
            Case 52, 56, 127
                Return "整数"
            Case 59, 62, 108, 106 'Real,Float,decimal
                Return "实数"
            Case 60, 122
                Return "货币"
            Case 58, 61
                Return "日期"
            Case 104
                Return "逻辑"
            Case 99, 35
                Return "备注"
            Case 34
                Return "图像"
            Case Else
                Return "文本"
        End Select
    End Function

    ''' <summary>
    ''' Companion to ConvertFromSQLDataType that gives the size text for the designer. Text codes
    ''' return the length as a string. The real-number group returns "length,scale", so length 18
    ''' and xscale 2 give "18,2". Code 62 sits in that group in ConvertFromSQLDataType but returns
    ''' "" here, as does every other code.
    ''' </summary>
    Public Function ConvertFromSQLDataSize(ByVal SQLDBType As Integer, ByVal length As Integer, ByVal xscale As Integer) As String
        Select Case SQLDBType
            Case 175, 167, 239, 231
                Return length
            Case 56, 52, 127
                Return ""
            Case 59, 108, 106  'Real,Float,decimal
                Return length & "," & xscale
            Case 62
                Return ""
            Case 60, 122
                Return ""
            Case 58, 61
                Return ""
            Case 104
                Return ""
            Case 99, 35
                Return ""
            Case 34
                Return ""
            Case Else
                Return ""
        End Select

    End Function
    ''' <summary>
    ''' Matches on Type.Name, which is the bare CLR name such as "Int32" or "DateTime". A type name
    ''' not listed leaves the function without a Return, so it yields 0, which no caller label maps.
    ''' </summary>
    Public Function GetFieldType(ByVal DbType As Type) As Integer
        Select Case DbType.Name
            Case "String", "Char"
                Return 1
            Case "Double", "Decimal", "Short", "Single", "Long", "Integer", "Int16", "Int32", "Int64"
                Return 2
            Case "DateTime"
                Return 3
            Case "Boolean"
                Return 4
        End Select
    End Function

    ''' <summary>
    ''' Asks the database for at most one row of the single column, only to read the column's .NET
    ''' DataType, then labels it through GetFieldType. For example, a datetime column gives 3 and
    ''' the label "日期". Any failure, such as a bad table or field name, returns the character label
    ''' instead of raising.
    ''' </summary>
    Public Function GetSQLFieldType(ByVal TableName As String, ByVal FieldName As String) As String
        Try
            Dim dt As DataTable
            dt = Cnn.GetDataTable("Select top 1 " & FieldName & " from " & TableName)
            Select Case GetFieldType(dt.Columns(0).DataType)
                Case 1
                    Return "字符"
                Case 2
                    Return "数值"
                Case 3
                    Return "日期"
                Case 4
                    Return "逻辑"
                Case 5
                    Return "备注"
            End Select
            dt.Dispose()
            dt = Nothing
        Catch
            Return "字符"
        End Try
    End Function

    ''' <summary>
    ''' Reverses the labels from ConvertFromSQLDataType into codes. Integer, real and currency all
    ''' collapse to 2, so that distinction is lost on a round trip. An unknown label returns 0.
    ''' </summary>
    Public Function ConvertSQLDataType(ByVal SQLDataType As String) As Integer
        Select Case SQLDataType
            Case "文本"
                Return 1
            Case "整数", "实数", "货币"
                Return 2
            Case "日期"
                Return 3
            Case "逻辑"
                Return 4
            Case "备注"
                Return 5
            Case "图像"
                Return 6
            Case "文档"
                Return 7
            Case "颜色"
                Return 8
        End Select
    End Function

    ''' <summary>
    ''' Code 5 and codes 7 and 8 have no Case here, so they return Nothing even though the string
    ''' overload below produces 7 and 8.
    ''' </summary>
    Public Function ConvertDataType(ByVal DataType As Integer) As String
        Select Case DataType
            Case 1
                Return "字符"
            Case 2
                Return "数值"
            Case 3
                Return "日期"
            Case 4
                Return "逻辑"
            Case 6
                Return "图像"
        End Select
    End Function

    ''' <summary>
    ''' Inverse of the Integer overload for labels 1–4 and 6, plus the two extra labels mapped to 7
    ''' and 8. An unrecognised label returns 0.
    ''' </summary>
    Public Function ConvertDataType(ByVal DataType As String) As Integer
        Select Case DataType
            Case "字符"
                Return 1
            Case "数值"
                Return 2
            Case "日期"
                Return 3
            Case "逻辑"
                Return 4
            Case "图像"
                Return 6
            Case "文档"
                Return 7
            Case "颜色"
                Return 8
        End Select
    End Function

    ''' <summary>
    ''' Decides the source kind with checks whose order matters, and the first hit wins. A filter
    ''' that starts with "query:" in any case returns 1 and leaves QueryID untouched. A few fixed
    ''' table names return 3. Then come the item-class lookup (3), a bill header template field (4)
    ''' and a bill grid column (5), with -1 if none match. QueryID receives the value of the last
    ''' lookup that ran, so on a 4 it may be overwritten by the FBillType value taken from the
    ''' filter.
    ''' </summary>
    Public Function GetSrcDataStyle(ByVal TableName As String, ByVal FieldName As String, Optional ByVal Filter As String = Nothing, Optional ByRef QueryID As String = Nothing) As QueryTypeEnum
        If LCase(Microsoft.VisualBasic.Left(Filter, 6)) = "query:" Then
            Return 1
        End If
        Dim BillType As String

        Select Case LCase(Trim(TableName))
            Case "t_submessage", "t_itemgroup", "t_item"
                Return 3
        End Select

        ' Each single quote in the names is doubled so that it stays inside the SQL string
        ' literal.
        QueryID = Cnn.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
        If QueryID <> "" Then
            Return 3   '基础资料表
        End If
        QueryID = Cnn.GetSingleValue("Select a.FTemplateID from t_m_form a left outer join t_m_ctl_base b on a.FTemplateID=b.FTemplateID Where a.FUpdateTableName='" & Replace(TableName, "'", "''") & "' And a.FClass=0 And b.FFieldName='" & Replace(FieldName, "'", "''") & "'")
        If QueryID <> "" Then
            ' For example, Filter "a.FBillType='12'" makes QueryID "12" instead of the template
            ' ID. An empty result keeps the template ID.
            BillType = GetFilterValueFromSQLWhere(Filter, "FBillType")
            If BillType <> "" Then
                QueryID = BillType
            End If

            Return 4 '基本单据模板（表头）
        End If
        QueryID = Cnn.GetSingleValue("Select a.FTemplateID from t_m_ctl_grid a left outer join t_m_ctl_gridcol b on  a.FTemplateID=b.FTemplateID Where a.FUpdateTableName='" & Replace(TableName, "'", "''") & "' And b.FFieldName='" & Replace(FieldName, "'", "''") & "'")
        If QueryID <> "" Then
            Return 5 '基本单据模板（明细）
        End If
        Return -1 '未知
    End Function



    ''' <summary>
    ''' SystemID 0 lists the local catalogue. Item-class tables are Type 0 and registered DB tables
    ''' are Type 1. Remaining user tables and views are Type 3, with the registered names excluded
    ''' so none appears twice. In the sysobjects filter, AND binds tighter than OR, so category=0
    ''' applies only to views.
    ''' </summary>
    Public Function GetSysTables(Optional ByVal SystemID As Integer = 0) As DataTable
        Dim sql As String, dt As DataTable, dr As DataRow
        If SystemID = 0 Then
            sql = "select Type=0,FSQLTableName,FName from t_itemclass union all Select Type=1,FSQLTableName,FName from t_m_DBTable union all Select Type=3,name as FSQLTableName,FName='' from sysobjects Where (xtype='U' Or xtype='V' And category=0) And name not in (select FSQLTableName from t_itemclass union all Select FSQLTableName from t_m_DBTable) Order by FSQLTableName"
            dt = New DataTable
            Cnn.GetDataTable(dt, sql)
            ' These four fixed rows are appended after the sorted query rows, and their Type
            ' column is left null.
            dr = dt.NewRow
            dr("FSQLTableName") = "t_Item"
            dr("FName") = "基础资料公共表"
            dt.Rows.Add(dr)
            dr = dt.NewRow
            dr("FSQLTableName") = "t_ItemGroup"
            dr("FName") = "基础资料组别表"
            dt.Rows.Add(dr)
            dr = dt.NewRow
            dr("FSQLTableName") = "t_User"
            dr("FName") = "操作员表"
            dt.Rows.Add(dr)
            dr = dt.NewRow
            dr("FSQLTableName") = "t_m_form"
            dr("FName") = "单据模板表"
            dt.Rows.Add(dr)
            Return dt
        Else
            ' For a non-zero system, a separate connection to that system's database is built and
            ' disposed in Finally, even on error.
            Dim SrcCnn As Easy.Win.EasyDBConnection
            SrcCnn = EasyUser.BuildSrcConnection(Cnn, SystemID)
            Try
            If SrcCnn.ConnectionType = ConnectionTypeEnum.SqlClient Then
                sql = "Select Type=1,FSQLTableName,FComment as FName from t_CustomTable Where FSystemID=" & SystemID
                dt = New DataTable
                Cnn.GetDataTable(dt, sql)
                ' Making FSQLTableName (column 1) the primary key lets Rows.Contains test names
                ' directly. By default DataTable matching ignores case.
                Dim PK(0) As DataColumn
                PK(0) = dt.Columns(1)
                dt.PrimaryKey = PK
                sql = "Select name from sysobjects Where (xtype='U' Or xtype='V' And category=0) Order by name"
                With SrcCnn
                    Dim dt1 As DataTable
                    dt1 = SrcCnn.GetDataTable(sql)
                    For Each dr In dt1.Rows
                        ' Tables and views in the source database that are not registered as
                        ' custom tables are added as Type 3 with no FName.
                        If Not dt.Rows.Contains(dr("name")) Then
                            Dim drNew As DataRow
                            drNew = dt.NewRow
                            drNew("Type") = 3
                            drNew("FSQLTableName") = dr("name")
                            dt.Rows.Add(drNew)
                        End If
                    Next
                    dt1.Dispose()
                    dt1 = Nothing
                End With
                GetSysTables = dt
            Else
                ' For other connection types only the registered custom tables are listed, ordered
                ' by FIndex, and no schema scan is done.
                sql = "Select Type=1,FSQLTableName,FComment as FName from t_CustomTable Where FSystemID=" & SystemID & " Order By FIndex"
                GetSysTables = Cnn.GetDataTable(sql)
            End If
            Finally
                SrcCnn.Dispose()
                SrcCnn = Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Always returns two columns, FSQLColumnName and FName, or Nothing for a blank name or any
    ''' error. On an error a message box is shown first. For SystemID 0 the first registry that
    ''' knows the table supplies the list, tried in order: item-class properties, DB field registry,
    ''' then custom tables of system 0.
    ''' </summary>
    Public Function GetFields(ByVal TableName As String, Optional ByVal SystemID As Integer = 0) As DataTable
        Dim sql As String
        Dim TableID As String
        If Trim(TableName) = "" Then
            Return Nothing
        End If
        Try
            If SystemID = 0 Then
                TableID = Cnn.GetSingleValue("Select FItemClassID from t_itemclass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
                If TableID <> "" Then
                    sql = "Select FSQLColumnName,FName from t_ItemPropDesc Where FItemClassID='" & Replace(TableID, "'", "''") & "' Order by FIndex"
                    Return Cnn.GetDataTable(sql)
                End If

                ' TableID is a String, so the number from Val is stored as text and compared
                ' numerically below. A missing row gives Val("") = 0 and skips this branch.
                TableID = Val(Cnn.GetSingleValue("Select FTableID from t_m_DBTable Where FSQLTableName='" & Replace(TableName, "'", "''") & "'"))
                If TableID > 0 Then
                    sql = "Select FSQLColumnName,FName from t_m_DBField Where FTableID=" & TableID & "  Order by FIndex"
                    Return Cnn.GetDataTable(sql)
                End If

                TableID = Val(Cnn.GetSingleValue("Select FTableID from t_CustomTable Where FSQLTableName='" & Replace(TableName, "'", "''") & "' And FSystemID=0"))
                If TableID > 0 Then
                    sql = "Select FSQLColumnName,FName from t_CustomTableField Where FTableID=" & TableID & "  Order by FIndex"
                    Return Cnn.GetDataTable(sql)
                End If

                Dim dtStruct As DataTable
                Dim dt As DataTable
                Dim rowInsert As DataRow
                Dim i As Integer

                dt = New DataTable
                dt.Columns.Add("FSQLColumnName")
                dt.Columns.Add("FName")
                ' "Where 1<>1" returns no rows but keeps the column structure, so only names are
                ' read. FName stays empty for these columns.
                dtStruct = Cnn.GetDataTable("Select * from " & TableName & " Where 1<>1")
                For i = 0 To dtStruct.Columns.Count - 1
                    rowInsert = dt.NewRow
                    rowInsert("FSQLColumnName") = dtStruct.Columns(i).ColumnName
                    dt.Rows.Add(rowInsert)
                Next
                GetFields = dt
            Else
                Dim SrcCnn As Easy.Win.EasyDBConnection
                Dim dtStruct As DataTable
                Dim rowInsert As DataRow, dt As DataTable
                Dim i As Integer
                Dim CustomTableID As Integer

                CustomTableID = CInt(Val(Cnn.GetSingleValue("Select FTableID from t_CustomTable Where FSQLTableName='" & Replace(TableName, "'", "''") & "' And FSystemID=" & SystemID)))
                If CustomTableID > 0 Then
                    sql = "Select FSQLColumnName,FName from t_CustomTableField Where FTableID=" & CustomTableID & "  Order by FIndex"
                    Return Cnn.GetDataTable(sql)
                End If

                dt = New DataTable
                dt.Columns.Add("FSQLColumnName")
                dt.Columns.Add("FName")
                ' The source connection is closed in Finally. If the schema query fails, the
                ' exception still goes to the outer Catch and its message box.
                SrcCnn = EasyUser.BuildSrcConnection(Cnn, SystemID)
                Try
                    dtStruct = SrcCnn.GetDataTable("Select * from " & TableName & " Where 1<>1")
                Finally
                    SrcCnn.Close()
                    SrcCnn.Dispose()
                    SrcCnn = Nothing
                End Try
                For i = 0 To dtStruct.Columns.Count - 1
                    rowInsert = dt.NewRow
                    rowInsert("FSQLColumnName") = dtStruct.Columns(i).ColumnName
                    dt.Rows.Add(rowInsert)
                Next
                Return dt
            End If
        Catch ex As Exception
            MsgBox("读取字段信息时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function

    ''' <summary>
    ''' Looks only at the first occurrence of FieldName. It must be preceded by a space, dot or "("
    ''' or start the string, and be followed by a space or "=". Otherwise the function returns
    ''' without searching later occurrences. Trace: "a.FBillType='12' And x=1" matches at 3 after
    ''' "."; the value is read after "=" up to the space, giving "'12'", and the outer quotes are
    ''' stripped, giving "12".
    ''' </summary>
    Public Function GetFilterValueFromSQLWhere(ByVal SQLWhere As String, ByVal FieldName As String) As String
        Dim i As Integer, j As Integer
        i = InStr(SQLWhere, FieldName)
        If i = 0 Then
            Exit Function
        End If
        If i > 1 Then
            If Mid(SQLWhere, i - 1, 1) <> " " And Mid(SQLWhere, i - 1, 1) <> "." And Mid(SQLWhere, i - 1, 1) <> "(" Then
                Exit Function
            End If
        End If

        If Mid(SQLWhere, i + Len(FieldName), 1) <> " " And Mid(SQLWhere, i + Len(FieldName), 1) <> "=" Then
            Exit Function
        End If

        For j = i + Len(FieldName) To Len(SQLWhere)
            ' Only spaces and "<", "=" or ">" may come between the name and its value. Any other
            ' character ends the scan with no value. "<>" also stops it, while ">=" or "<="
            ' reaches the "=" and yields the right-hand value.
            If Mid(SQLWhere, j, 1) <> " " And Mid(SQLWhere, j, 1) <> "=" And InStr("<>", Mid(SQLWhere, j, 1)) = 0 Then Exit For
            If Mid(SQLWhere, j, 2) = "<>" Then Exit For
            If Mid(SQLWhere, j, 1) = "=" Then
                For i = j + 1 To Len(SQLWhere)
                    ' The value ends at the first space or ")", so an unquoted value cannot
                    ' contain either.
                    If Mid(SQLWhere, i, 1) = " " Or Mid(SQLWhere, i, 1) = ")" Then
                        GoTo L1
                    End If
                    GetFilterValueFromSQLWhere = GetFilterValueFromSQLWhere & Mid(SQLWhere, i, 1)
                Next
                Exit For
            End If
        Next
L1:
        ' On an early exit the result is still Nothing, and Trim turns that into an empty string
        ' here. The quote strip drops the first and last characters, with Math.Max keeping the
        ' length non-negative for a lone quote.
        GetFilterValueFromSQLWhere = Trim(GetFilterValueFromSQLWhere)
        If Microsoft.VisualBasic.Left(GetFilterValueFromSQLWhere, 1) = "'" Then
            GetFilterValueFromSQLWhere = Mid(GetFilterValueFromSQLWhere, 2, Math.Max(Len(GetFilterValueFromSQLWhere) - 2, 0))
        End If
    End Function

    ''' <summary>
    ''' Each entry is expected as "Key:Value". Left up to and including the first colon is compared
    ''' with Key &amp; ":", so {"Name:abc:d"} with Key "Name" returns "abc:d". Entries with no colon
    ''' never match, and no match returns Nothing.
    ''' </summary>
    Public Function GetKeyValue(ByVal item() As String, ByVal Key As String) As String
        Dim i As Integer, j As Integer
        For i = 0 To item.Length - 1
            j = InStr(item(i), ":")
            If Microsoft.VisualBasic.Left(item(i), j) = Key & ":" Then
                Return Mid(item(i), j + 1)
            End If
        Next
    End Function

    ''' <summary>
    ''' Turns each doubled tab or doubled semicolon back into one. The search resumes just after the
    ''' character it kept, so "a;;;b" becomes "a;;b" and ";;;;" becomes ";;".
    ''' </summary>
    Public Function UnTranMark(ByVal Value As String) As String
        Dim i As Integer
        i = InStr(1, Value, vbTab & vbTab)
        Do While i > 0
            Value = Microsoft.VisualBasic.Left(Value, i - 1) & vbTab & Mid(Value, i + 2)
            i = InStr(i + 1, Value, vbTab & vbTab)
        Loop
        i = InStr(1, Value, ";" & ";")
        Do While i > 0
            Value = Microsoft.VisualBasic.Left(Value, i - 1) & ";" & Mid(Value, i + 2)
            i = InStr(i + 1, Value, ";" & ";")
        Loop
        Return Value
    End Function

    ''' <summary>
    ''' Re-queries the visible system parameters on every call, ordered by name. The built-in @ keys
    ''' are then appended after those rows in fixed order, so they are not sorted with them. The
    ''' result is returned through the function-name variable.
    ''' </summary>
    Public Function dtSysParas() As DataTable
        Dim dr As DataRow
        dtSysParas = Cnn.GetDataTable("Select FKey,FName from t_r_syspara where FVisible=1 order by FName")
        dr = dtSysParas.NewRow
        dr("FKey") = "@Date"
        dr("FName") = "当前日期"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@DateTime"
        dr("FName") = "当前日期时间"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@Time"
        dr("FName") = "当前时间"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@Year"
        dr("FName") = "当前年份"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@Month"
        dr("FName") = "当前月份"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@Day"
        dr("FName") = "当前日"
        dtSysParas.Rows.Add(dr)

        dr = dtSysParas.NewRow
        dr("FKey") = "@PeriodDay"
        dr("FName") = "会计日"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@MonthStart"
        dr("FName") = "当前月首日"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@MonthEnd"
        dr("FName") = "当前月月末"
        dtSysParas.Rows.Add(dr)

        dr = dtSysParas.NewRow
        dr("FKey") = "@PeriodStart"
        dr("FName") = "当前会计区间起始日期"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@PeriodEnd"
        dr("FName") = "当前会计区间截止日期"
        dtSysParas.Rows.Add(dr)

        dr = dtSysParas.NewRow
        dr("FKey") = "@ActStartDate"
        dr("FName") = "帐套启用日期"
        dtSysParas.Rows.Add(dr)

        dr = dtSysParas.NewRow
        dr("FKey") = "@LoginUserID"
        dr("FName") = "当前登录用户ID"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@LoginUserName"
        dr("FName") = "当前登录用户名"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@LoginEmployeeID"
        dr("FName") = "当前登录用户关联的职员ID"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@LoginEmployeeName"
        dr("FName") = "当前登录用户关联的职员姓名"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@ClientName"
        dr("FName") = "注册使用单位全称"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@ClientShortName"
        dr("FName") = "注册使用单位简称"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@ProgramVersion"
        dr("FName") = "应用程序版本号"
        dtSysParas.Rows.Add(dr)

        ' Keys with parentheses are call templates, where the names inside show the arguments the
        ' caller fills in. They are listed as text only.
        dr = dtSysParas.NewRow
        dr("FKey") = "@BillBaseFieldView(TemplateID,FieldName)"
        dr("FName") = "单据表外项查看权限"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@BillDetailFieldView(TemplateID,DetailTableName,FieldName)"
        dr("FName") = "单据表内项项查看权限"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@BillDetailView(TemplateID,DetailTableName)"
        dr("FName") = "单据表格查看权限"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@BasicFieldView(ItemClassID,FieldName)"
        dr("FName") = "基础资料字段域查看权限"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@BasicDataView(ItemClassID,ItemID)"
        dr("FName") = "基础资料数据查看权限"
        dtSysParas.Rows.Add(dr)

        dr = dtSysParas.NewRow
        dr("FKey") = "@BillCommand(TemplateID,CommandName)"
        dr("FName") = "单据命令权限"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@BillView(TemplateID)"
        dr("FName") = "单据查看权限"
        dtSysParas.Rows.Add(dr)
        dr = dtSysParas.NewRow
        dr("FKey") = "@ReportView(ReportID)"
        dr("FName") = "报表查看权限"
        dtSysParas.Rows.Add(dr)

        ' Final built-in entry, a custom permission check that takes a PowerCode argument.
        dr = dtSysParas.NewRow
        dr("FKey") = "@custompower(PowerCode)"
        dr("FName") = "自定义权限"
        dtSysParas.Rows.Add(dr)
    End Function
End Module
