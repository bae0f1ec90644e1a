' Builds SQL text from form, grid and query definitions held in database tables.
' GetBillBaseJoinDetailSQL takes a form's stored select and, when asked, splices in one detail
' grid's columns and a left join on FBillID. GetQuerySQL reads the t_r_sql_query_* tables for one
' QueryID and QueryType and concatenates the Select, From, Where, Group By, Having and Order By
' parts, in that order, from its private helpers. Every text value placed inside quotes goes
' through EscapeSQLText first.
Imports Easy.Win.DB
Imports Easy.Win.FC
Partial Module ModBillList
#Region "刷新列表定义"
    '<Doc>
    '  <para>刷新列表: Function GetBillBaseJoinDetailSQL(ByVal TemplateID as String,Optional ByVal DetailTableName as String = "",Optional ByVal RemoveImageColumns as Boolean = false) as String </para>
    '  <para>参数:      DetailTableName: 要对应的从表,缺省是只用主表    </para>
    '  <para>参数:      RemoveImageColumns: 是否去除二进制字段</para>
    '  <para>${ModBillList.GetBillBaseJoinDetailSQL} </para>
    '</Doc>
    Function GetBillBaseJoinDetailSQL(ByVal TemplateID As String, Optional ByVal DetailTableName As String = "", Optional ByVal RemoveImageColumns As Boolean = False) As String
        Dim FromPos As Integer, SQL As String, RightSQL$
        Dim HeadTable$, HeadSQL$, DetailTable$, DetailSQL$, RSQL$
        ' The head table name is needed in the join condition below; it and the stored select both
        ' come from the same t_m_form row for the template.
        HeadTable = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EscapeSQLText(TemplateID) & "'")
        SQL = CnnMain.GetSingleValue("Select FSourceString from t_m_form Where FTemplateID='" & EscapeSQLText(TemplateID) & "'")
        If RemoveImageColumns Then SQL = ModBillList.RemoveImageColumns(TemplateID, SQL, CnnMain)
        '取消固定报表方式
        FromPos = EasyWhere.FindSQLWord(SQL, "from")
        HeadSQL = Left(SQL, FromPos - 1)
        RightSQL = Mid(SQL, FromPos)
        '-----------明细表关联----------------
        If DetailTableName <> "" Then
            ' The detail grid's select is found by template plus the table it updates, so
            ' DetailTableName must match FUpdateTableName in t_m_ctl_grid.
            RSQL = CnnMain.GetSingleValue("Select FSourceString from t_m_ctl_grid Where FTemplateID='" & EscapeSQLText(TemplateID) & "' And FUpdateTableName='" & EscapeSQLText(DetailTableName) & "'")
            If RemoveImageColumns Then RSQL = ModBillList.RemoveImageColumns(TemplateID, CnnMain.GetSingleValue("Select FGridID from t_m_ctl_grid Where FTemplateID='" & EscapeSQLText(TemplateID) & "' And FUpdateTableName='" & EscapeSQLText(DetailTableName) & "'"), RSQL)
            FromPos = EasyWhere.FindSQLWord(RSQL, "from")
            DetailSQL = Left(RSQL, FromPos - 1)
            DetailTable = Mid(RSQL, FromPos)
            ' DetailTable is cut again before the grid's where clause, so only its from part is
            ' reused and the grid's own filter is dropped.
            FromPos = EasyWhere.FindSQLWhere(DetailTable)
            DetailTable = Left(DetailTable, FromPos - 1)
            ' Mid(...,8) skips the 7 characters of "Select ", e.g. "Select d.FQty,d.FPrice" gives
            ' "d.FQty,d.FPrice", which is appended to the head columns after a comma.
            HeadSQL &= "," & Mid(DetailSQL, 8)
            ' Mid at Len(DetailTableName)+7 skips "from " (5 characters), the table name and one
            ' more character: for "from t_d x" with name "t_d" the text from position 10, "x",
            ' follows the On condition.
            RightSQL &= " Left Join " & DetailTableName & " On " & HeadTable & ".FBillID=" & DetailTableName & ".FBillID" & Mid(DetailTable, Len(DetailTableName) + 7)
        End If
        '-----------------------------------
        GetBillBaseJoinDetailSQL = HeadSQL & RightSQL
    End Function
#End Region

    ''' <summary>
    ''' On an unknown query a message box is shown and the function returns Nothing, which callers
    ''' comparing with "" see as empty.
    ''' </summary>
    Function GetQuerySQL(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer, Optional ByVal SetSysPara As Boolean = True) As String
        Dim SQL As String, FromSQL As String, Str1 As String
        ' GetSelect returns Nothing when no output fields exist, and Nothing = "" is True in VB,
        ' so that case reaches the message.
        Str1 = GetSelect(Cnn, QueryID, QueryType)
        If Str1 = "" Then
            MsgBox("无效的查询号：" & QueryID, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        FromSQL = GetFrom(Cnn, QueryID, QueryType)
        If FromSQL = "" Then
            MsgBox("无效的查询号：" & QueryID, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' Clause order matters: Where and Having come from the same FWhereRule column, split by
        ' whether the field is an aggregate.
        SQL = Str1 & FromSQL & GetWhere(Cnn, QueryID, QueryType) & GetGroupBy(Cnn, QueryID, QueryType) & GetHaving(Cnn, QueryID, QueryType) & GetOrderBy(Cnn, QueryID, QueryType)
        ' When SetSysPara is False the text is returned without passing through
        ' EasyWhere.SetSysPara.
        If SetSysPara Then SQL = EasyWhere.SetSysPara(Cnn, SQL)
        Return SQL
    End Function
    '获取查询的Selete部分
    Private Function GetSelect(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Dim RS As DataTable
        Dim Sql As String
        Dim Row As DataRow
        ' Only fields with FOutPut=1 are selected, in FIndex order, each as alias.field with an
        ' optional "as" name.
        RS = Cnn.GetDataTable("select * from t_r_sql_query_Field where FQueryID='" & EscapeSQLText(QueryID) & "' And FQueryType=" & QueryType & " And FOutPut=1 Order by FIndex")
        If RS.Rows.Count > 0 Then
            Sql = "Select "
            For Each Row In RS.Rows
                Sql &= IIf(Trim(Row("FTableAlias")) <> "", Trim(Row("FTableAlias")) & ".", "") & Row("FFieldName") & IIf(Trim(Row("FFieldAlias")) <> "", " as " & Row("FFieldAlias"), "") & ","
            Next
            ' Drops the trailing comma added after the last field.
            Sql = Left(Sql, Len(Sql) - 1)
        End If
        RS.Dispose() : RS = Nothing
        GetSelect = Sql
    End Function
    '获取查询的From部分
    Private Function GetFrom(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Dim SQL As String, WSQL As String
        Dim Ctl1 As String, Ctl2 As String, Ctl As String, Relation As String, TableName As String
        Dim Row As DataRow
        Dim RS As DataTable
        ' Each relation row yields two rows: side 1 keeps its integer FIndex and its relation
        ' operator, side 2 gets FIndex+0.5 and an empty relation, so ordering puts each left side
        ' directly before its right side.
        WSQL = "Select b.FIndex,a.FTableName,a.FTableAlias,b.FRelation,b.FFieldName1 as FFieldName from t_r_sql_query_relation b inner join t_r_sql_query_table a on a.FQueryID=b.FQueryID And a.FQueryType=b.FQueryType And case when a.FTableAlias='' then a.FTableName else a.FTableAlias end=b.FTableAlias1 where a.FQueryID='" & EscapeSQLText(QueryID) & "' And a.FQueryType=" & QueryType
        WSQL &= " Union Select b.FIndex+0.5 as FIndex,a.FTableName,a.FTableAlias,FRelation='',b.FFieldName2 as FFieldName from t_r_sql_query_relation b inner join t_r_sql_query_table a on a.FQueryID=b.FQueryID And a.FQueryType=b.FQueryType And case when a.FTableAlias='' then a.FTableName else a.FTableAlias end=b.FTableAlias2 where a.FQueryID='" & EscapeSQLText(QueryID) & "' And a.FQueryType=" & QueryType & " Order by b.FIndex"
        RS = Cnn.GetDataTable(WSQL)
        If RS.Rows.Count > 0 Then
            For Each Row In RS.Rows
                ' Integer indexes mark the left side: FIndex 3 gives 30 Mod 10 = 0, while 3.5
                ' gives 35 Mod 10 = 5 and goes to the Else branch.
                If Row("FIndex") * 10 Mod 10 = 0 Then  '本次关系对应的表第一次建立关联关系
                    ' Counts earlier relations that already used this table; zero means the table
                    ' has not yet been written into the From text.
                    WSQL = "Select Count(*) From t_r_sql_query_relation Where FQueryID='" & EscapeSQLText(QueryID) & "' And FQueryType=" & QueryType & " And FIndex<" & Row("FIndex") & " And (FTableAlias1='" _
                    & IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias"), Row("FTableName")) & "' Or FTableAlias2='" _
                    & IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias"), Row("FTableName")) & "')"
                    If Cnn.GetSingleValue(WSQL) = 0 Then            '第一次关联
                        If SQL = "" Then
                            SQL = " From " & Row("FTableName") & IIf(Trim(Row("FTableAlias")) <> "", " " & Row("FTableAlias"), "")
                        Else
                            SQL &= " Left Outer Join " & Row("FTableName") & IIf(Trim(Row("FTableAlias")) <> "", " " & Row("FTableAlias"), "")
                        End If
                    End If
                    ' Only "=", "*=" and "=*" map to a join keyword; any other value appends
                    ' nothing.
                    Relation = Trim(Row("FRelation"))
                    If Relation = "=" Then SQL &= " Inner Join" _
                    Else If Relation = "*=" Then SQL &= " Left Outer Join" _
                    Else If Relation = "=*" Then SQL &= " Right Outer Join"
                    ' Ctl1 and TableName carry the left side's fields and alias into the next
                    ' iteration, which must be the matching right-side row.
                    Ctl1 = Trim(Row("FFieldName"))
                    TableName = IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias"), Row("FTableName"))
                Else
                    ' The right-side row writes its table and " On ", then the condition built
                    ' from the saved left fields.
                    SQL &= " " & Row("FTableName") & IIf(Trim(Row("FTableAlias")) <> "", " " & Row("FTableAlias"), "") & " On "
                    If LCase(Left(Trim(Ctl1), 4)) <> "exp:" AndAlso LCase(Left(Trim(Row("FFieldName")), 4)) <> "exp:" Then
                        ' Comma lists pair up by position: left "FID,FNo" on table a with right
                        ' "FBillID,FNo" on table b gives "a.FID=b.FBillID And a.FNo=b.FNo"; a
                        ' field that already contains a dot is left unqualified.
                        For i As Integer = 1 To EasyFC.GetSubStringN(Ctl1, ",")
                            Ctl = EasyFC.GetSubString(Ctl1, ",", i)
                            Ctl2 = EasyFC.GetSubString(Trim(Row("FFieldName")), ",", i)
                            SQL &= IIf(i > 1, " And ", "") & IIf(InStr(Ctl, ".") = 0, TableName & "." & Ctl, Ctl) & "=" & IIf(InStr(Ctl2, ".") = 0, IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias"), Row("FTableName")) & "." & Ctl2, Ctl2)
                        Next
                    Else
                        ' An "exp:" prefix marks a raw expression; the 4-character prefix is cut
                        ' off with Mid(...,5) and the rest is written as is.
                        If LCase(Left(Trim(Ctl1), 4)) = "exp:" Then
                            SQL &= Mid(Trim(Ctl1), 5)
                        Else
                            SQL = SQL & TableName & "." & Ctl1
                        End If
                        SQL = SQL & "="
                        If LCase(Left(Trim(Row("FFieldName")), 4)) = "exp:" Then
                            SQL = SQL & Mid(Trim(Row("FFieldName")), 5)
                        Else
                            SQL = SQL & IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias"), Row("FTableName")) & "." & Trim(Row("FFieldName"))
                        End If
                    End If
                End If
            Next
        Else
            ' With no relations defined, the query's tables are listed comma-separated in FIndex
            ' order.
            RS = Cnn.GetDataTable("Select FTableName,FTableAlias from t_r_sql_query_table Where FQueryID='" & EscapeSQLText(QueryID) & "' And FQueryType=" & QueryType & " Order by FIndex")
            For Each Row In RS.Rows
                If SQL = "" Then
                    SQL = " From " & Row("FTableName") & IIf(Trim(Row("FTableAlias")) <> "", " " & Row("FTableAlias"), "")
                Else
                    SQL &= "," & Row("FTableName") & IIf(Trim(Row("FTableAlias")) <> "", " " & Row("FTableAlias"), "")
                End If
            Next
        End If
        RS.Dispose() : RS = Nothing
        GetFrom = SQL
    End Function
    '获取查询的Where部分
    Private Function GetWhere(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Dim RS As DataTable
        Dim SQL As String
        Dim Row As DataRow
        ' Rules on fields whose name contains sum(, avg( or count( are excluded here and go to
        ' GetHaving instead.
        RS = Cnn.GetDataTable("select FTableAlias,FFieldName,FWhereRule from t_r_sql_query_field where FQueryID='" & EscapeSQLText(QueryID) & "' And FQueryType=" & QueryType & " And FWhereRule<>'' And CHARINDEX('sum(',FFieldName)=0 And CHARINDEX('avg(',FFieldName)=0 And CHARINDEX('count(',FFieldName)=0")
        If RS.Rows.Count > 0 Then
            For Each Row In RS.Rows
                ' Each condition is written as field, space, rule, then " And "; e.g. FFieldName
                ' "FQty" with rule "> 0" gives "FQty > 0 And ".
                SQL &= IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias") & ".", "") & Row("FFieldName") & " " & Row("FWhereRule") & " And "
            Next
        End If
        ' Removes the last 5-character " And "; with no rules the result stays empty and no Where
        ' is added.
        If SQL <> "" Then SQL = " Where " & Left(SQL, Len(SQL) - 5)
        RS.Dispose() : RS = Nothing
        GetWhere = SQL
    End Function
    Private Function GetGroupBy(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Dim RS As DataTable
        Dim SQL As String
        Dim Row As DataRow
        ' Fields flagged FGroup=1 form the Group By list in FIndex order.
        RS = Cnn.GetDataTable("Select FTableAlias,FFieldName from t_r_sql_query_field where FQueryID='" & EscapeSQLText(QueryID) & "' And FQueryType=" & QueryType & " And FGroup=1 Order by FIndex")
        For Each Row In RS.Rows
            SQL &= IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias") & ".", "") & Row("FFieldName") & ","
        Next
        If SQL <> "" Then SQL = " Group By " & Left(SQL, Len(SQL) - 1)
        RS.Dispose() : RS = Nothing
        GetGroupBy = SQL
    End Function
    Private Function GetHaving(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Dim RS As DataTable
        Dim SQL As String
        Dim Row As DataRow
        ' Complement of the GetWhere filter: only aggregate fields with a rule, so each rule lands
        ' in exactly one of the two clauses.
        RS = Cnn.GetDataTable("select FTableAlias,FFieldName,FWhereRule from t_r_sql_query_field where FQueryID='" & EscapeSQLText(QueryID) & "' And FQueryType=" & QueryType & " And FWhereRule<>'' And (CHARINDEX('sum(',FFieldName)>0 Or CHARINDEX('avg(',FFieldName)>0 Or CHARINDEX('count(',FFieldName)>0)")
        If RS.Rows.Count > 0 Then
            For Each Row In RS.Rows
                SQL &= IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias") & ".", "") & Row("FFieldName") & " " & Row("FWhereRule") & " And "
            Next
        End If
        ' Same trailing " And " removal as in GetWhere.
        If SQL <> "" Then SQL = " Having " & Left(SQL, Len(SQL) - 5)
        RS.Dispose() : RS = Nothing
        GetHaving = SQL
    End Function
    Private Function GetOrderBy(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Dim RS As DataTable
        Dim SQL As String
        Dim Row As DataRow
        ' FSort 1 sorts ascending and FSort 2 adds " Desc"; other values leave the field out of
        ' Order By.
        RS = Cnn.GetDataTable("Select FTableAlias,FFieldName,FSort from t_r_sql_query_field where FQueryID='" & EscapeSQLText(QueryID) & "' And FQueryType=" & QueryType & " And (FSort=1 Or FSort=2) Order by FIndex")
        For Each Row In RS.Rows
            SQL &= IIf(Trim(Row("FTableAlias")) <> "", Row("FTableAlias") & ".", "") & Row("FFieldName") & IIf(Row("FSort") = 2, " Desc", "") & ","
        Next
        If SQL <> "" Then SQL = " Order By " & Left(SQL, Len(SQL) - 1)
        RS.Dispose() : RS = Nothing
        GetOrderBy = SQL
    End Function
    '文本值放入SQL单引号前转义
    Private Function EscapeSQLText(ByVal Value As String) As String
        ' Nothing becomes an empty string so callers can concatenate safely inside quotes.
        If Value Is Nothing Then Return ""
        ' Doubling each single quote keeps the value inside its SQL string literal, e.g. a'b
        ' becomes a''b.
        Return Value.Replace("'", "''")
    End Function

End Module
