' Fills one row of a where-condition grid with everything needed to filter on a chosen field:
' table and field aliases, data type and mask, lookup column names, fixed filters, the list SQL
' for the value picker and a single-row lookup query. ReadFieldInfo picks its metadata source from
' QueryType, reads it through CnnMain, and writes the results into both the cell values and the
' cell Tags of the given Row. Sources written as query:, bill: or basic: are expanded into SELECT
' text. Their sort clause is split off and restored last, existing WHERE text is bracketed, and
' record-view permission clauses are appended. Quoted values in the metadata lookups pass through
' SqlLiteral.
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input
Imports Easy.Win.FC

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the metadata for FieldName into Row of Grid, reading QueryType, QueryID,
    ''' AppendQueryID, UserID and GridWhere from the form. Cell values hold what the row shows or
    ''' later combines: TableAlias, FieldAlias, DataType, ColumnInfo, FixedFilter, SourceString and
    ''' Operater. Cell Tags hold hidden companions such as the source table, edit mask, lookup field
    ''' names and the single-row lookup query. In the custom, report, basic, bill-header and
    ''' bill-detail branches, nothing is written when the metadata row is not found.
    ''' </summary>
    Private Sub ReadFieldInfo(ByVal Grid As EasyGrid, ByVal Row As Integer, ByVal FieldName As String)
        ' i is a position scratch shared by every branch. Several steps read the value left by the
        ' previous search, so its reuse order matters.
        Dim i As Integer
        Dim SQL As String

        ' Each case reads a different metadata table. Custom queries, custom filters and reports
        ' use t_r_sql_query_field; basic items use t_ItemPropDesc; bill headers use t_m_ctl_base;
        ' bill detail grids use t_m_ctl_gridcol.
        Select Case QueryType
            Case QueryTypeEnum.CustomQuery, QueryTypeEnum.CustomFilter
                Dim DR As DataRow
                Dim STR As String
                Dim TypeID As String
                Dim OrderStr As String
                Dim Add As String
                Dim FullFilter As String
                Dim FixFilter As Boolean
                Dim GroupSQL As String

                ' FQueryType is compared with the numeric value of QueryType. The field is matched
                ' by FFieldAlias when that is non-empty, otherwise by FFieldName. For a row with
                ' alias Amt and name FAmount, only a FieldName of Amt finds it.
                SQL = "Select * from t_r_sql_query_field Where FQueryID='" & SqlLiteral(QueryID) & "' And FQueryType=" & QueryType & " And case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end='" & SqlLiteral(FieldName) & "'"
                DR = CnnMain.GetSingleRow(SQL)
                ' When DR is Nothing the whole branch is skipped, and the grid row keeps whatever
                ' it held before.
                If DR Is Nothing = False Then
                    '赋值表及字段
                    Grid.Item(Row, "TableAlias") = DR("FTableAlias")
                    ' The value takes the query's table alias. The Tag keeps FSrcTable, the same
                    ' name used further down to qualify the default sort column and the permission
                    ' column.
                    Grid.Cell(Row, "TableAlias").Tag = DR("FSrcTable")
                    Grid.Item(Row, "FieldAlias") = Trim(DR("FFieldName"))
                    '赋值数据类型
                    Grid.Cell(Row, "DataType").Tag = DR("FEditMask")
                    ' DataType and its edit mask are copied as stored. Unlike the basic and bill
                    ' branches, this branch makes no operator adjustment afterwards.
                    Grid.Item(Row, "DataType") = DR("FDataType")
                    '查询字段
                    Grid.Cell(Row, "InputValue").Tag = Trim(DR("FFilterField"))
                    '值字段
                    Grid.Cell(Row, "ReturnValue").Tag = Trim(DR("FSrcField"))
                    '描述字段
                    Grid.Cell(Row, "DescriptValue").Tag = Trim(DR("FDisplayField"))
                    '信息
                    Grid.Item(Row, "ColumnInfo") = Trim(DR("FColumnInfo"))
                    '固定过滤初始化
                    Grid.Item(Row, "FixedFilter") = ""
                    ' Both fixed-filter slots are cleared before the source is examined, so
                    ' nothing from an earlier field remains. Only a WHERE found in the source SQL
                    ' refills the value; this branch never fills the Tag.
                    Grid.Cell(Row, "FixedFilter").Tag = ""

                    '赋值数据源
                    STR = Trim(DR("FSourceString"))

                    ' Empty sources and 'list:' literal lists bypass all SQL handling.
                    ' SourceString then gets the raw trimmed text, and its Tag gets FullFilter,
                    ' which is still unset in that case.
                    If STR <> "" AndAlso LCase(Microsoft.VisualBasic.Left(STR, 5)) <> "list:" Then
                        ' Only sources not already starting with 'select ' are expanded. A literal
                        ' SELECT skips the prefix handling but still goes through the sort split,
                        ' WHERE extraction and permission steps below.
                        If LCase(Microsoft.VisualBasic.Left(STR, 7)) <> "select " Then
                            OrderStr = ""
                            ' Select Case True runs the first case whose test holds, so prefixes
                            ' are tried in the order query:, bill:, basic:. Any other prefix
                            ' leaves STR unchanged and OrderStr empty.
                            Select Case True
                                Case LCase(Microsoft.VisualBasic.Left(STR, 6)) = "query:"
                                    ' The type id runs from just after the prefix to the first
                                    ' space, and the rest becomes OrderStr. For 'query:12 order by
                                    ' FName', InStr finds the space at 9, TypeID = Mid(STR, 7, 2)
                                    ' = '12', and OrderStr = 'order by FName'. With no space, the
                                    ' whole tail is the id.
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 7)
                                    Else
                                        TypeID = Mid(STR, 7, i - 7)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    ' The expanded text replaces STR entirely, and no default sort
                                    ' is added for query sources, unlike the bill and basic cases.
                                    STR = MiriBex.GetQuerySQL(TypeID, 1)
                                ' The bill: prefix is five characters long, so the id starts at
                                ' position 6 and its length is the space position minus 6.
                                Case LCase(Microsoft.VisualBasic.Left(STR, 5)) = "bill:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 6)
                                    Else
                                        TypeID = Mid(STR, 6, i - 6)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = MiriBex.GetBillBaseSQL(TypeID, True)
                                    ' A default sort on the source table's FBillNo is appended
                                    ' only when OrderStr holds no ' order ' with a leading space.
                                    ' A tail of 'order by X' has no such leading space, so the
                                    ' default is still added here and then replaced by the
                                    ' sort-replacement step below.
                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                        STR = STR & " Order By " & DR("FSrcTable") & ".FBillNo"
                                    End If
                                ' The basic: prefix has the same six-character offset as query:.
                                ' The default sort here is the source table's FCode, added under
                                ' the same ' order ' test.
                                Case LCase(Microsoft.VisualBasic.Left(STR, 6)) = "basic:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 7)
                                    Else
                                        TypeID = Mid(STR, 7, i - 7)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = EasyBase.GetBasicSQL(TypeID, True)
                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                        STR = STR & " Order By " & DR("FSrcTable") & ".FCode"
                                    End If
                            End Select

                            ' OrderStr contributes only a replacement sort clause s. For 'where
                            ' FUsed=1 order by FName', s becomes ' order by FName' and the where
                            ' text is not carried into STR. For 'order by FName', s is the whole
                            ' tail with a space in front. Text without ' order ' yields an empty s
                            ' and changes nothing.
                            If OrderStr <> "" Then
                                Dim s As String = ""
                                Select Case True
                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "where "
                                        i = InStrRev(LCase(OrderStr), " order ")
                                        If i > 0 Then
                                            s = Mid(OrderStr, i)
                                        End If
                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "order "
                                        s = " " & OrderStr
                                    Case Else
                                        i = InStrRev(LCase(OrderStr), " order ")
                                        If i > 0 Then
                                            s = Mid(OrderStr, i)
                                        End If
                                End Select
                                ' s replaces everything from the last ' order ' in STR, or is
                                ' appended when STR has none. With STR ending 'Order By t.FCode'
                                ' and s = ' order by FName', the result ends only in ' order by
                                ' FName'.
                                If s <> "" Then
                                    i = InStrRev(LCase(STR), " order ")
                                    If i > 0 Then
                                        STR = Microsoft.VisualBasic.Left(STR, i - 1) & s
                                    Else
                                        STR = STR & s
                                    End If
                                End If
                            End If
                        End If

                        ' The trailing sort is moved into Add so that filters can be appended
                        ' before it and it can be restored at the end. Only the last ' order ' is
                        ' used, so an earlier one inside a subquery stays put. Without one, Add
                        ' stays unset and adding it later appends nothing.
                        i = InStrRev(LCase(STR), " order ")
                        If i > 0 Then
                            Add = Mid(STR, i)
                            STR = Microsoft.VisualBasic.Left(STR, i - 1)
                        End If
                        ' FullFilter starts as the unsorted SQL and ends up as the lookup query
                        ' stored in the SourceString Tag, while STR becomes the sorted list SQL.
                        FullFilter = STR
                        ' FixedFilter receives the text starting seven characters past the
                        ' position FindSQLWhere returns. FixFilter records that STR already has a
                        ' WHERE, so later clauses join with And. BracketSQLWhere reuses i further
                        ' down, so i must not be reassigned in between.
                        i = FindSQLWhere(STR)
                        If i > 0 Then
                            Grid.Item(Row, "FixedFilter") = Mid(STR, i + 7)
                            FixFilter = True
                        End If

                        '记录数据查看权限
                        Dim intProtect As Object
                        ' FRecordViewProtect of the item class whose SQL table is the source table
                        ' picks the permission clause. A value of 1 filters by the viewable users
                        ' of the item's group, and 2 by the item's own FViewableUsers. Any other
                        ' value leaves GroupSQL unset, which VB compares as equal to an empty
                        ' string, so no clause is added.
                        intProtect = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")

                        If intProtect = 1 Then
                            Dim ID As String
                            Dim tGroupTable As String
                            ' The clause built next admits top-level items (FParentID = 0) and
                            ' items whose parent group passes dbo.OperateAllow for UserID. When
                            ' the group table is t_itemgroup, the group subquery is also limited
                            ' to this item class; otherwise only the permission test restricts it.
                            ' The group table name is inserted as a bare table name.
                            ID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")
                            tGroupTable = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & SqlLiteral(ID) & "'")       '项目的组名
                            'BasicSQL 还是个固定的不可选字段，因此不放在FixedFilter 中
                            GroupSQL = "(" & DR("FSrcTable") & ".FParentID=0 Or " & DR("FSrcTable") & ".FParentID In " _
                                        & "(Select FID from " & tGroupTable & " Where " & IIf(LCase(tGroupTable) = "t_itemgroup", "FItemClassID='" & SqlLiteral(ID) & "'", "") _
                                        & IIf((LCase(tGroupTable) = "t_itemgroup"), " And ", "") & "dbo.OperateAllow(FViewableUsers," & UserID & ")=1))"
                        ElseIf intProtect = 2 Then
                            ' Level 2 tests the permission column of each source row directly,
                            ' qualified with the source table name.
                            GroupSQL = "dbo.OperateAllow(" & (DR("FSrcTable")) & ".FViewableUsers," & UserID & ")=1"
                        End If

                        ' The permission clause goes into both the list SQL and FullFilter, but
                        ' never into FixedFilter. When a WHERE already exists, STR is first
                        ' rebuilt by BracketSQLWhere at the saved position i, and FullFilter is
                        ' reset to that rebuilt text before the clause is joined.
                        If GroupSQL <> "" Then
                            If FixFilter Then
                                STR = BracketSQLWhere(STR, i)
                                FullFilter = STR
                            End If
                            ' FixFilter chooses the joiner, ' And ' after an existing WHERE or '
                            ' Where ' otherwise. It is set afterwards so any further clause would
                            ' use And.
                            STR = STR & IIf(FixFilter, " And ", " Where ") & GroupSQL
                            FullFilter = FullFilter & IIf(FixFilter, " And ", " Where ") & GroupSQL
                            FixFilter = True
                        End If

                        ' Putting Add back last keeps every appended filter ahead of the ORDER BY.
                        STR = STR & Add
                        ' The unsorted, permission-filtered source becomes derived table a,
                        ' compared by its raw FFilterField with the literal '@'. For a filter
                        ' field FNumber, the Tag ends in ") a Where FNumber='@'".
                        FullFilter = "Select a.* from (" & FullFilter & ") a Where " & DR("FFilterField") & "='@'"
                    End If

                    ' SourceString holds the sorted list query, or the untouched raw source for
                    ' empty and list: sources. Its Tag holds the lookup wrapper.
                    Grid.Item(Row, "SourceString") = STR
                    Grid.Cell(Row, "SourceString").Tag = FullFilter
                End If
            ' Reports use the same field table and the same source pipeline as custom queries;
            ' only the choice of definition row differs.
            Case QueryTypeEnum.Report
                Dim DR As DataRow
                Dim STR As String
                Dim TypeID As String
                Dim OrderStr As String
                Dim Add As String
                Dim FullFilter As String
                Dim FixFilter As Boolean
                Dim GroupSQL As String

                ' Report style 0 reads the report's own query fields (FQueryType 0), matched by
                ' alias or name. Any other style reads the appended query's fields (FQueryType 2),
                ' matched by FFieldName only, and only when AppendQueryID is non-empty.
                If CnnMain.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & SqlLiteral(QueryID) & "'") = 0 Then
                    SQL = "Select * from t_r_sql_query_field Where FQueryID='" & SqlLiteral(QueryID) & "' And FQueryType=0 And case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end='" & SqlLiteral(FieldName) & "'"
                ElseIf AppendQueryID <> "" Then
                    SQL = "Select * from t_r_sql_query_field Where FQueryID='" & SqlLiteral(AppendQueryID) & "' And FQueryType=2 And FFieldName='" & SqlLiteral(FieldName) & "'"
                End If
                DR = CnnMain.GetSingleRow(SQL)
                If DR Is Nothing = False Then
                    '赋值表及字段
                    Grid.Item(Row, "TableAlias") = DR("FTableAlias")
                    Grid.Cell(Row, "TableAlias").Tag = DR("FSrcTable")
                    Grid.Item(Row, "FieldAlias") = Trim(DR("FFieldName"))
                    '赋值数据类型
                    Grid.Cell(Row, "DataType").Tag = DR("FEditMask")
                    Grid.Item(Row, "DataType") = DR("FDataType")
                    '查询字段
                    Grid.Cell(Row, "InputValue").Tag = Trim(DR("FFilterField"))
                    '值字段
                    Grid.Cell(Row, "ReturnValue").Tag = Trim(DR("FSrcField"))
                    '描述字段
                    Grid.Cell(Row, "DescriptValue").Tag = Trim(DR("FDisplayField"))
                    '信息
                    Grid.Item(Row, "ColumnInfo") = Trim(DR("FColumnInfo"))
                    '固定过滤初始化
                    Grid.Item(Row, "FixedFilter") = ""
                    Grid.Cell(Row, "FixedFilter").Tag = ""

                    '赋值数据源
                    STR = Trim(DR("FSourceString"))

                    ' From here the report branch repeats the custom-query handling step for step:
                    ' prefix expansion, sort replacement, sort split, WHERE extraction,
                    ' record-view permission and the '@' lookup wrapper.
                    If STR <> "" AndAlso LCase(Microsoft.VisualBasic.Left(STR, 5)) <> "list:" Then
                        If LCase(Microsoft.VisualBasic.Left(STR, 7)) <> "select " Then
                            OrderStr = ""
                            Select Case True
                                Case LCase(Microsoft.VisualBasic.Left(STR, 6)) = "query:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 7)
                                    Else
                                        TypeID = Mid(STR, 7, i - 7)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = MiriBex.GetQuerySQL(TypeID, 1)
                                Case LCase(Microsoft.VisualBasic.Left(STR, 5)) = "bill:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 6)
                                    Else
                                        TypeID = Mid(STR, 6, i - 6)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = MiriBex.GetBillBaseSQL(TypeID, True)
                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                        STR = STR & " Order By " & DR("FSrcTable") & ".FBillNo"
                                    End If
                                Case LCase(Microsoft.VisualBasic.Left(STR, 6)) = "basic:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 7)
                                    Else
                                        TypeID = Mid(STR, 7, i - 7)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = EasyBase.GetBasicSQL(TypeID, True)
                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                        STR = STR & " Order By " & DR("FSrcTable") & ".FCode"
                                    End If
                            End Select

                            If OrderStr <> "" Then
                                Dim s As String = ""
                                Select Case True
                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "where "
                                        i = InStrRev(LCase(OrderStr), " order ")
                                        If i > 0 Then
                                            s = Mid(OrderStr, i)
                                        End If
                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "order "
                                        s = " " & OrderStr
                                    Case Else
                                        i = InStrRev(LCase(OrderStr), " order ")
                                        If i > 0 Then
                                            s = Mid(OrderStr, i)
                                        End If
                                End Select
                                If s <> "" Then
                                    i = InStrRev(LCase(STR), " order ")
                                    If i > 0 Then
                                        STR = Microsoft.VisualBasic.Left(STR, i - 1) & s
                                    Else
                                        STR = STR & s
                                    End If
                                End If
                            End If
                        End If

                        i = InStrRev(LCase(STR), " order ")
                        If i > 0 Then
                            Add = Mid(STR, i)
                            STR = Microsoft.VisualBasic.Left(STR, i - 1)
                        End If
                        FullFilter = STR
                        ' As in the custom branch, this position stays in i and is handed to
                        ' BracketSQLWhere if a permission clause is added.
                        i = FindSQLWhere(STR)
                        If i > 0 Then
                            Grid.Item(Row, "FixedFilter") = Mid(STR, i + 7)
                            FixFilter = True
                        End If

                        '记录数据查看权限
                        Dim intProtect As Object
                        intProtect = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")

                        If intProtect = 1 Then
                            Dim ID As String
                            Dim tGroupTable As String
                            ID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")
                            tGroupTable = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & SqlLiteral(ID) & "'")       '项目的组名
                            'BasicSQL 还是个固定的不可选字段，因此不放在FixedFilter 中
                            GroupSQL = "(" & DR("FSrcTable") & ".FParentID=0 Or " & DR("FSrcTable") & ".FParentID In " _
                                            & "(Select FID from " & tGroupTable & " Where " & IIf(LCase(tGroupTable) = "t_itemgroup", "FItemClassID='" & SqlLiteral(ID) & "'", "") _
                                            & IIf((LCase(tGroupTable) = "t_itemgroup"), " And ", "") & "dbo.OperateAllow(FViewableUsers," & UserID & ")=1))"
                        ElseIf intProtect = 2 Then
                            GroupSQL = "dbo.OperateAllow(" & (DR("FSrcTable")) & ".FViewableUsers," & UserID & ")=1"
                        End If

                        If GroupSQL <> "" Then
                            If FixFilter Then
                                ' i still holds the FindSQLWhere position from above; only
                                ' statements that do not touch i lie between the two.
                                STR = BracketSQLWhere(STR, i)
                                FullFilter = STR
                            End If
                            STR = STR & IIf(FixFilter, " And ", " Where ") & GroupSQL
                            FullFilter = FullFilter & IIf(FixFilter, " And ", " Where ") & GroupSQL
                            FixFilter = True
                        End If

                        STR = STR & Add
                        FullFilter = "Select a.* from (" & FullFilter & ") a Where " & DR("FFilterField") & "='@'"
                    End If

                    Grid.Item(Row, "SourceString") = STR
                    Grid.Cell(Row, "SourceString").Tag = FullFilter
                End If
            ' Basic items describe their fields in t_ItemPropDesc with Chinese type names and an
            ' FExpress column that may carry SQL.
            Case QueryTypeEnum.Basic
                Dim DR As DataRow
                Dim STR As String
                Dim BasicSQL As String
                Dim SqlPos As Integer
                Dim LocalPos As Integer

                ' Properties are looked up by item class QueryID and SQL column name. ST then
                ' reads that class's table name, which becomes TableAlias when the property is a
                ' plain column.
                SQL = "Select * From t_ItemPropDesc Where FItemClassID='" & SqlLiteral(QueryID) & "' And FSQLColumnName='" & SqlLiteral(FieldName) & "'"
                DR = CnnMain.GetSingleRow(SQL)
                If DR Is Nothing = False Then
                    Dim ST As String
                    ST = CnnMain.GetSingleValue("Select FSQLTableName from t_itemclass Where FItemClassID='" & SqlLiteral(QueryID) & "'")
                    '赋值表及字段
                    Grid.Cell(Row, "TableAlias").Tag = DR("FSrcTable")
                    Grid.Item(Row, "FieldAlias") = FieldName
                    ' The SQL expression is the text after 'sql:', ending where 'local:' begins if
                    ' that comes later. For 'local:x sql:abc', SqlPos is 9 and LocalPos 1, so STR
                    ' = Mid(..., 13) = 'abc'. For 'sql:abc local:x', LocalPos is 9, so STR =
                    ' Mid(..., 5, 4) = 'abc ' with its trailing space. Without 'sql:', STR stays
                    ' unset.
                    SqlPos = InStr(LCase(DR("FExpress")), "sql:")
                    If SqlPos > 0 Then
                        LocalPos = InStr(LCase(DR("FExpress")), "local:")
                        If SqlPos > LocalPos Or LocalPos = 0 Then
                            STR = Mid(DR("FExpress"), SqlPos + 4)
                        Else
                            STR = Mid(DR("FExpress"), SqlPos + 4, LocalPos - SqlPos - 4)
                        End If
                    End If
                    Grid.Cell(Row, "FieldAlias").Tag = STR

                    ' An unset or empty expression marks a real column of the class table.
                    ' Otherwise TableAlias is blank and the FieldAlias Tag carries the SQL
                    ' expression instead.
                    If STR = "" Then
                        Grid.Item(Row, "TableAlias") = ST
                    Else
                        Grid.Item(Row, "TableAlias") = ""
                    End If
                    '赋值数据类型
                    Grid.Cell(Row, "DataType").Tag = DR("FEditMask")
                    ' Operator choices come from GetOperator(GridWhere), and the current operator
                    ' is then coerced per type. Numbers and dates cannot use 相似 or 不相似 (like, not
                    ' like) and fall back to 等于 (equals); logical fields always use 等于; memo
                    ' fields are moved to 相似 unless already on a like operator.
                    Grid.Cell(Row, "Operater").Style = GetOperator(GridWhere)
                    ' The Chinese type names map onto the numeric codes the other branches store
                    ' directly: text 1; integer, real and currency 2; date 3; logical 4; memo 5.
                    ' Any other name leaves DataType and Operater as they were.
                    Select Case DR("FDataType")
                        Case "文本"
                            Grid.Item(Row, "DataType") = 1
                        Case "整数", "实数", "货币"
                            Grid.Item(Row, "DataType") = 2
                            If Grid.Item(Row, "Operater") = "相似" Or Grid.Item(Row, "Operater") = "不相似" Then Grid.Item(Row, "Operater") = "等于"
                        Case "日期"
                            Grid.Item(Row, "DataType") = 3
                            If Grid.Item(Row, "Operater") = "相似" Or Grid.Item(Row, "Operater") = "不相似" Then Grid.Item(Row, "Operater") = "等于"
                        Case "逻辑"
                            Grid.Item(Row, "DataType") = 4
                            Grid.Item(Row, "Operater") = "等于"
                        Case "备注"
                            Grid.Item(Row, "DataType") = 5
                            If Grid.Item(Row, "Operater") <> "相似" And Grid.Item(Row, "Operater") <> "不相似" Then Grid.Item(Row, "Operater") = "相似"
                    End Select
                    '固定过滤初始化
                    Grid.Item(Row, "FixedFilter") = ""
                    Grid.Cell(Row, "FixedFilter").Tag = ""
                    ' Without a source table the field has no lookup table. The three lookup Tags
                    ' are cleared, and FColumnInfo, when present, is turned into a 'List:' literal
                    ' source.
                    If EasyFC.IsNull(DR("FSrcTable"), "", "", False) = "" Then
                        Grid.Cell(Row, "InputValue").Tag = ""
                        Grid.Cell(Row, "ReturnValue").Tag = ""
                        Grid.Cell(Row, "DescriptValue").Tag = ""
                        If DR("FColumnInfo") = "" Then
                            Grid.Item(Row, "SourceString") = ""
                            Grid.Item(Row, "ColumnInfo") = ""
                        Else
                            Grid.Item(Row, "SourceString") = "List:" & DR("FColumnInfo")
                            ' When the helper result for the part of FColumnInfo before the first
                            ' '|' is 1, the list shows a single FName column. Otherwise it gets a
                            ' hidden FID column followed by FName, separated by a tab.
                            If EasyFC.GetSubStringN(EasyFC.GetSubString(DR("FColumnInfo"), "|", 1), ";") = 1 Then
                                Grid.Item(Row, "ColumnInfo") = "Name:FName"
                            Else
                                Grid.Item(Row, "ColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FName"
                            End If
                        End If
                        Grid.Cell(Row, "SourceString").Tag = ""

                    Else
                        '赋值数据源
                        Grid.Cell(Row, "InputValue").Tag = DR("FFilterField")
                        Grid.Cell(Row, "ReturnValue").Tag = DR("FSrcField")
                        ' FFormat, when set, replaces FDisplayField as the description column
                        ' name. When FColumnInfo is empty, a default layout hides the value
                        ' column. For FItemID, FNumber and FName this is
                        ' 'Name:FItemID;Visible:False', tab, 'Name:FNumber', tab, 'Name:FName'.
                        If DR("FFormat") = "" Then
                            Grid.Cell(Row, "DescriptValue").Tag = DR("FDisplayField")
                        Else
                            Grid.Cell(Row, "DescriptValue").Tag = DR("FFormat")
                        End If
                        If DR("FColumnInfo") = "" Then
                            Grid.Item(Row, "ColumnInfo") = "Name:" & DR("FSrcField") & ";Visible:False" & vbTab & "Name:" & DR("FFilterField") & vbTab & "Name:" & DR("FDisplayField")
                        Else
                            Grid.Item(Row, "ColumnInfo") = DR("FColumnInfo")
                        End If

                        ' The lookup SQL depends on the source table. Each case stores a fixed
                        ' filter, a Tag query ending in a comparison of the filter field with '@',
                        ' and a list query sorted by the filter field.
                        Select Case LCase(Trim(DR("FSrcTable")))
                            Case "t_submessage"
                                ' The display field is selected only when it differs from the
                                ' value field, so the same column is not listed twice. FSrcFilter
                                ' supplies the FTypeID that restricts the message rows.
                                If DR("FSrcField") <> DR("FDisplayField") Then
                                    SQL = "Select " & DR("FSrcField") & "," & DR("FFilterField") & "," & DR("FDisplayField") & " From " & DR("FSrcTable") & " Where FTypeID='" & SqlLiteral(DR("FSrcFilter")) & "'"
                                Else
                                    SQL = "Select " & DR("FSrcField") & "," & DR("FFilterField") & " From " & DR("FSrcTable") & " Where FTypeID='" & SqlLiteral(DR("FSrcFilter")) & "'"
                                End If
                                Grid.Item(Row, "FixedFilter") = "FTypeID = '" & SqlLiteral(DR("FSrcFilter")) & "'"
                                Grid.Cell(Row, "SourceString").Tag = SQL & " And " & DR("FFilterField") & "='@'"
                                Grid.Item(Row, "SourceString") = SQL & " Order by " & DR("FFilterField") '保存
                            ' Group rows are restricted to the item class in FSrcFilter.
                            ' RecordProtect stays unset for permission levels other than 1 and 2,
                            ' and the unset value compares equal to an empty string, so no clause
                            ' is appended.
                            Case "t_itemgroup"
                                SQL = "Select " & DR("FSrcField") & "," & DR("FFilterField") & "," & DR("FDisplayField") & " From " & DR("FSrcTable") & " Where FItemClassID='" & SqlLiteral(DR("FSrcFilter")) & "'"
                                Dim RecordProtect As String
                                Dim intProtect As Object
                                ' The permission level comes from the queried item class QueryID,
                                ' and the level-1 test here uses an unqualified FViewableUsers.
                                intProtect = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FItemClassID='" & SqlLiteral(QueryID) & "'")

                                If intProtect = 1 Then
                                    RecordProtect = "dbo.OperateAllow(FViewableUsers," & UserID & ")=1"
                                ElseIf intProtect = 2 Then
                                    RecordProtect = "dbo.OperateAllow(" & (DR("FSrcTable")) & ".FViewableUsers," & UserID & ")=1"
                                End If
                                Grid.Item(Row, "FixedFilter") = "FItemClassID = '" & SqlLiteral(DR("FSrcFilter")) & "'"
                                If RecordProtect <> "" Then SQL = SQL + " And " + RecordProtect
                                Grid.Cell(Row, "SourceString").Tag = SQL & " And " & DR("FFilterField") & "='@'"
                                Grid.Item(Row, "SourceString") = SQL & " Order by " & DR("FFilterField") '保存
                            Case Else
                                ' GetBasicSQL supplies the base query. FindSQLWhere decides
                                ' whether the '@' test joins with And or starts a WHERE, and the
                                ' filter column is qualified with the source table name.
                                BasicSQL = EasyBase.GetBasicSQL(DR("FSrcTable"), True)
                                Grid.Cell(Row, "SourceString").Tag = BasicSQL & IIf(FindSQLWhere(BasicSQL) > 0, " And ", " Where ") & DR("FSrcTable") & "." & DR("FFilterField") & "='@'"
                                Grid.Item(Row, "SourceString") = BasicSQL & " Order by " & DR("FSrcTable") & "." & DR("FFilterField") '保存
                        End Select
                    End If
                End If
            ' Bill templates serve both the header and detail grids, so the grid itself decides
            ' which definition table is read.
            Case QueryTypeEnum.BillBase
                ' A Val of Grid.Tag above zero marks a detail grid. Control jumps to the
                ' BillDetail label, which reads Tag minus one as the grid id. A Tag of 0, empty or
                ' non-numeric stays on the header path.
                If Val(Grid.Tag) > 0 Then
                    GoTo BillDetail
                Else
                    ' A name without a dot is a header control field. A name such as Ctl.Col
                    ' refers to column Col of the table behind control Ctl and is handled in the
                    ' Else part.
                    If InStr(FieldName, ".") = 0 Then
                        Dim DR As DataRow
                        Dim STR As String
                        Dim ST As String
                        Dim TypeID As String
                        Dim OrderStr As String
                        Dim Add As String
                        Dim FullAdd As String
                        Dim GroupSQL As String
                        Dim FixFilter As Boolean
                        Dim FullFilter As Boolean
                        Dim SqlPos As Integer
                        Dim LocalPos As Integer

                        ' FExpression is aliased to FExpress, the name read below, and a null
                        ' FEditMask is returned as an empty string.
                        SQL = "Select FCtlClass,FDataType,FUpdate,FSelActiveByField,FRelationField,FSrcTable,FTextField,FSrcField,FDisplayField,FColumnInfo,FExpression as FExpress,FSourceString,FValidationString,FAttachFilter,FFilterAttachFilter,FFilterTempAttachFilter," _
                                & "IsNull(FEditMask,'') as FEditMask,FFormat from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(FieldName) & "'"
                        DR = CnnMain.GetSingleRow(SQL)
                        If DR Is Nothing = False Then
                            ' Fields saved in the form's update table take that table's name as
                            ' TableAlias and keep FieldName. Other fields are either an SQL
                            ' expression or a column reached through a selector control.
                            If DR("FUpdate") Then
                                '赋值表及字段
                                Grid.Item(Row, "TableAlias") = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlLiteral(QueryID) & "'")
                                Grid.Item(Row, "FieldAlias") = FieldName
                                Grid.Cell(Row, "TableAlias").Tag = DR("FSrcTable")
                            Else
                                '赋值表及字段
                                SqlPos = InStr(LCase(DR("FExpress")), "sql:")
                                If SqlPos > 0 Then
                                    LocalPos = InStr(LCase(DR("FExpress")), "local:")
                                    If SqlPos > LocalPos Or LocalPos = 0 Then
                                        STR = Mid(DR("FExpress"), SqlPos + 4)
                                    Else
                                        STR = Mid(DR("FExpress"), SqlPos + 4, LocalPos - SqlPos - 4)
                                    End If
                                End If
                                Grid.Cell(Row, "FieldAlias").Tag = STR
                                If STR = "" Then
                                    ' When this field shares its source table with its selector
                                    ' control FSelActiveByField, the alias starts from the update
                                    ' table: update table H, source S, selector K and selector
                                    ' source field V give 'H_S_K_V'. Otherwise it chains from the
                                    ' selector's source table T through relation field R to this
                                    ' field's source field F, as 'T_K_S_R_F'. FieldAlias is the
                                    ' source field in both cases.
                                    If LCase(Trim(DR("FSrcTable"))) = LCase(Trim(CnnMain.GetSingleValue("Select FSrcTable from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(DR("FSelActiveByField")) & "'"))) Then
                                        Grid.Item(Row, "TableAlias") = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlLiteral(QueryID) & "'") & "_" & DR("FSrcTable") & "_" & DR("FSelActiveByField") & "_" & CnnMain.GetSingleValue("Select FSrcField from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(DR("FSelActiveByField")) & "'")
                                        Grid.Item(Row, "FieldAlias") = DR("FSrcField")
                                    Else
                                        Grid.Item(Row, "TableAlias") = Trim(CnnMain.GetSingleValue("Select FSrcTable from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(DR("FSelActiveByField")) & "'")) & "_" & DR("FSelActiveByField") & "_" & DR("FSrcTable") & "_" & DR("FRelationField") & "_" & DR("FSrcField")
                                        Grid.Item(Row, "FieldAlias") = DR("FSrcField")
                                    End If
                                    Grid.Cell(Row, "TableAlias").Tag = "" '表名简体存放处
                                Else
                                    Grid.Item(Row, "TableAlias") = ""
                                    Grid.Item(Row, "FieldAlias") = FieldName
                                    Grid.Cell(Row, "TableAlias").Tag = ""
                                End If
                            End If
                            '赋值数据类型
                            Grid.Item(Row, "DataType") = DR("FDataType") '简体
                            '赋值数据源
                            ST = Trim(EasyFC.IsNull(DR("FSourceString"), "", "", False))
                            ' FTextField names the column the user types into and FSrcField the
                            ' value column. They become the InputValue and ReturnValue Tags.
                            Grid.Cell(Row, "InputValue").Tag = DR("FTextField")
                            Grid.Cell(Row, "ReturnValue").Tag = DR("FSrcField")
                            ' With a display field, FColumnInfo is parsed into a column
                            ' collection, and the Name of the column that FDisplayField selects
                            ' becomes the description field. Without one, the text field doubles
                            ' as the description.
                            If EasyFC.IsNull(DR("FDisplayField"), "", "", False) <> "" Then
                                Dim Columns As New EasyComboBox.EasyComboBoxColumnCollection
                                Columns.FromString(EasyFC.IsNull(DR("FColumnInfo"), "", "", False))
                                Grid.Cell(Row, "DescriptValue").Tag = Columns.Item(DR("FDisplayField")).Name
                                Columns = Nothing
                            Else
                                Grid.Cell(Row, "DescriptValue").Tag = DR("FTextField")
                            End If
                            Grid.Item(Row, "ColumnInfo") = DR("FColumnInfo")
                            Grid.Cell(Row, "Operater").Style = GetOperator(GridWhere)

                            ' FDataType here is already a numeric code. The DataType Tag receives
                            ' the edit mask for text, numbers and memo, and the date format for
                            ' dates; it is not assigned for logical fields.
                            Select Case DR("FDataType")
                                Case 1 '文本
                                    '掩码处理
                                    Grid.Cell(Row, "DataType").Tag = DR("FEditMask")
                                Case 2 '数字、货币
                                    '掩码处理
                                    Grid.Cell(Row, "DataType").Tag = DR("FEditMask")
                                    If Grid.Item(Row, "Operater") = "相似" Or Grid.Item(Row, "Operater") = "不相似" Then Grid.Item(Row, "Operater") = "等于"
                                Case 3 '日期
                                    Grid.Cell(Row, "DataType").Tag = DR("FFormat")
                                    If Grid.Item(Row, "Operater") = "相似" Or Grid.Item(Row, "Operater") = "不相似" Then Grid.Item(Row, "Operater") = "等于"
                                Case 4 '逻辑
                                    Grid.Item(Row, "Operater") = "等于"
                                Case 5 '备注
                                    '掩码处理
                                    Grid.Cell(Row, "DataType").Tag = DR("FEditMask")
                                    If Grid.Item(Row, "Operater") <> "相似" And Grid.Item(Row, "Operater") <> "不相似" Then Grid.Item(Row, "Operater") = "相似"
                            End Select

                            ' Only combo boxes and radio buttons build a source. Any other control
                            ' class keeps the trimmed raw FSourceString, and FullAdd stays unset.
                            Select Case Trim(DR("FCtlClass"))
                                Case "ComboBox"
                                    ' A combo-box source follows the custom-branch prefix and sort
                                    ' handling with two differences. A literal SELECT has its own
                                    ' WHERE removed (HaveFrom), and the control's permanent and
                                    ' temporary attach filters are appended.
                                    If ST <> "" AndAlso LCase(Microsoft.VisualBasic.Left(ST, 5)) <> "list:" Then
                                        Dim HaveFrom As Boolean = False
                                        If LCase(Microsoft.VisualBasic.Left(ST, 7)) <> "select " Then
                                            OrderStr = ""
                                            Select Case True
                                                Case LCase(Microsoft.VisualBasic.Left(ST, 6)) = "query:"
                                                    i = InStr(ST, " ")
                                                    If i = 0 Then
                                                        TypeID = Mid(ST, 7)
                                                    Else
                                                        TypeID = Mid(ST, 7, i - 7)
                                                    End If
                                                    If i > 0 Then OrderStr = Trim(Mid(ST, i + 1))
                                                    ST = MiriBex.GetQuerySQL(TypeID, 1)
                                                Case LCase(Microsoft.VisualBasic.Left(ST, 5)) = "bill:"
                                                    i = InStr(ST, " ")
                                                    If i = 0 Then
                                                        TypeID = Mid(ST, 6)
                                                    Else
                                                        TypeID = Mid(ST, 6, i - 6)
                                                    End If
                                                    If i > 0 Then OrderStr = Trim(Mid(ST, i + 1))
                                                    ST = MiriBex.GetBillBaseSQL(TypeID, True)
                                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                                        ST = ST & " Order By " & DR("FSrcTable") & ".FBillNo"
                                                    End If
                                                Case LCase(Microsoft.VisualBasic.Left(ST, 6)) = "basic:"
                                                    i = InStr(ST, " ")
                                                    If i = 0 Then
                                                        TypeID = Mid(ST, 7)
                                                    Else
                                                        TypeID = Mid(ST, 7, i - 7)
                                                    End If
                                                    If i > 0 Then OrderStr = Trim(Mid(ST, i + 1))
                                                    ST = EasyBase.GetBasicSQL(TypeID, True)
                                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                                        ST = ST & " Order By " & DR("FSrcTable") & ".FCode"
                                                    End If
                                            End Select

                                            If OrderStr <> "" Then
                                                Dim s As String = ""
                                                Select Case True
                                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "where "
                                                        i = InStrRev(LCase(OrderStr), " order ")
                                                        If i > 0 Then
                                                            s = Mid(OrderStr, i)
                                                        End If
                                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "order "
                                                        s = " " & OrderStr
                                                    Case Else
                                                        i = InStrRev(LCase(OrderStr), " order ")
                                                        If i > 0 Then
                                                            s = Mid(OrderStr, i)
                                                        End If
                                                End Select
                                                If s <> "" Then
                                                    i = InStrRev(LCase(ST), " order ")
                                                    If i > 0 Then
                                                        ST = Microsoft.VisualBasic.Left(ST, i - 1) & s
                                                    Else
                                                        ST = ST & s
                                                    End If
                                                End If
                                            End If
                                        Else
                                            HaveFrom = True
                                        End If

                                        i = InStrRev(LCase(ST), " order ")
                                        If i > 0 Then
                                            Add = Mid(ST, i)
                                            ST = Microsoft.VisualBasic.Left(ST, i - 1)
                                        End If
                                        ' For a source that was already a SELECT, everything from
                                        ' its WHERE onward is dropped, so only attach filters and
                                        ' permissions restrict it. Expanded prefix sources keep
                                        ' their WHERE, which is bracketed next.
                                        If HaveFrom Then
                                            i = FindSQLWhere(ST)
                                            If i > 0 Then
                                                ST = Microsoft.VisualBasic.Left(ST, i - 1)
                                            End If
                                        End If
                                        ' FixFilter tracks whether the list SQL has a WHERE, and
                                        ' FullFilter, here a Boolean, tracks whether the lookup
                                        ' base FullAdd has one.
                                        If FindSQLWhere(ST) > 0 Then
                                            ST = BracketSQLWhere(ST, FindSQLWhere(ST))
                                            FixFilter = True
                                            FullFilter = True
                                        End If
                                        ' The permanent attach filter restricts both the list and
                                        ' the lookup query, and its text is also shown as the
                                        ' row's FixedFilter.
                                        If Trim(DR("FFilterAttachFilter")) <> "" Then
                                            ST = ST & IIf(FixFilter, " And ", " Where ") & Trim(DR("FFilterAttachFilter"))
                                            FixFilter = True
                                            FullFilter = True
                                        End If
                                        Grid.Item(Row, "FixedFilter") = Trim(DR("FFilterAttachFilter"))

                                        'FullAdd处理
                                        FullAdd = ST

                                        ' FullAdd was copied before this point, so the temporary
                                        ' attach filter restricts the list but not the lookup
                                        ' query, and is kept apart in the FixedFilter Tag. After
                                        ' it, FixFilter can be True while FullFilter is False,
                                        ' which is why two flags exist.
                                        If Trim(DR("FFilterTempAttachFilter")) <> "" Then
                                            ST = ST & IIf(FixFilter, " And ", " Where ") & Trim(DR("FFilterTempAttachFilter"))
                                            FixFilter = True
                                        End If
                                        Grid.Cell(Row, "FixedFilter").Tag = Trim(DR("FFilterTempAttachFilter"))

                                        '记录数据查看权限
                                        Dim intProtect As Object
                                        intProtect = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")

                                        ' The permission levels are the same as in the custom
                                        ' branch, derived from the item class whose table is the
                                        ' control's source table.
                                        If intProtect = 1 Then
                                            Dim ID As String
                                            Dim tGroupTable As String
                                            ID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")
                                            tGroupTable = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & SqlLiteral(ID) & "'")       '项目的组名
                                            'BasicSQL 还是个固定的不可选字段，因此不放在FixedFilter 中
                                            GroupSQL = "(" & DR("FSrcTable") & ".FParentID=0 Or " & DR("FSrcTable") & ".FParentID In " _
                                                        & "(Select FID from " & tGroupTable & " Where " & IIf(LCase(tGroupTable) = "t_itemgroup", "FItemClassID='" & SqlLiteral(ID) & "'", "") _
                                                        & IIf((LCase(tGroupTable) = "t_itemgroup"), " And ", "") & "dbo.OperateAllow(FViewableUsers," & UserID & ")=1))"
                                        ElseIf intProtect = 2 Then
                                            GroupSQL = "dbo.OperateAllow(" & (DR("FSrcTable")) & ".FViewableUsers," & UserID & ")=1"
                                        End If

                                        ' GroupSQL goes to both strings, each joined according to
                                        ' its own flag. Unlike the custom branch, no
                                        ' BracketSQLWhere call is made here because bracketing was
                                        ' already done above.
                                        If GroupSQL <> "" Then
                                            ST = ST & IIf(FixFilter, " And ", " Where ") & GroupSQL
                                            FullAdd = FullAdd & IIf(FullFilter, " And ", " Where ") & GroupSQL
                                            FixFilter = True
                                        End If

                                        ST = ST & Add
                                        ' The lookup wrapper compares the control's FTextField
                                        ' with '@' rather than a filter field.
                                        FullAdd = "Select a.* from (" & FullAdd & ") a Where " & DR("FTextField") & "='@'"
                                    End If
                                ' Radio button entries are tab-separated, each holding
                                ' ';'-separated Text and Value keys. Each entry contributes
                                ' 'value;text', or just the text when no value is given, joined
                                ' with '|'. For entries Value 1/Text Yes and Text No on an empty
                                ' source, ST becomes 'list:1;Yes|No'.
                                Case "RadioButton"
                                    Dim astr() As String = Split(DR("FColumnInfo"), vbTab)
                                    For i = 0 To astr.Length - 1
                                        Dim bstr() As String = Split(astr(i), ";")
                                        Dim vText, vValue As String
                                        vText = GetKeyValue(bstr, "Text")
                                        vValue = GetKeyValue(bstr, "Value")
                                        ST = ST & IIf(ST <> "", "|", "") & IIf(vValue <> "", vValue, vText) & IIf(vValue <> "", ";" & vText, "")
                                    Next
                                    ST = "list:" & ST
                            End Select
                            ' SourceString and its Tag are written even when no source was built,
                            ' giving the raw text and an unset lookup query.
                            Grid.Item(Row, "SourceString") = ST
                            Grid.Cell(Row, "SourceString").Tag = FullAdd
                        End If
                    Else
                        '模板对应的数据库表字段中不存在的处理过程
                        Dim FromFieldName As String
                        Dim DBFieldName As String
                        Dim CtlRow As DataRow
                        Dim DR As DataRow
                        Dim BasicSQL As String
                        Dim strSQLKey1 As String
                        Dim strSQLKey2 As String

                        ' The name is split at its first dot: FCustID.FName gives the control
                        ' FCustID and the column FName. Any further dots stay in DBFieldName.
                        FromFieldName = Microsoft.VisualBasic.Left(FieldName, InStr(FieldName, ".") - 1)
                        DBFieldName = Mid(FieldName, InStr(FieldName, ".") + 1)
                        ' The control row supplies the source table and source field that the
                        ' aliases below are built from.
                        CtlRow = CnnMain.GetSingleRow("Select FSrcTable,FSrcField,FUpdate,FSelActiveByField,FRelationField from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(FromFieldName) & "'")
                        strSQLKey2 = CtlRow("FSrcTable")

                        strSQLKey1 = CtlRow("FSrcField")

                        ' An updated control joins straight from the update table: update table H,
                        ' source S, control C and source field V give 'H_S_C_V'. Otherwise the
                        ' same two selector-based forms as a non-updated header field are used,
                        ' with DBFieldName as the field.
                        If CtlRow("FUpdate") Then
                            Grid.Item(Row, "TableAlias") = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlLiteral(QueryID) & "'") & "_" & strSQLKey2 & "_" & FromFieldName & "_" & strSQLKey1
                            Grid.Item(Row, "FieldAlias") = DBFieldName
                        Else
                            If LCase(Trim(CtlRow("FSrcTable"))) = LCase(Trim(CnnMain.GetSingleValue("Select FSrcTable from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(CtlRow("FSelActiveByField")) & "'"))) Then
                                Grid.Item(Row, "TableAlias") = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlLiteral(QueryID) & "'") & "_" & CtlRow("FSrcTable") & "_" & CtlRow("FSelActiveByField") & "_" & CnnMain.GetSingleValue("Select FSrcField from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(CtlRow("FSelActiveByField")) & "'")
                            Else
                                Grid.Item(Row, "TableAlias") = Trim(CnnMain.GetSingleValue("Select FSrcTable from t_m_ctl_base Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFieldName='" & SqlLiteral(CtlRow("FSelActiveByField")) & "'")) & "_" & CtlRow("FSelActiveByField") & "_" & CtlRow("FSrcTable") & "_" & CtlRow("FRelationField") & "_" & CtlRow("FSrcField")
                            End If
                            Grid.Item(Row, "FieldAlias") = DBFieldName
                        End If
                        '固定过滤初始化
                        Grid.Item(Row, "FixedFilter") = ""
                        Grid.Cell(Row, "FixedFilter").Tag = ""

                        '检查表名在是否为基础资料表
                        If CnnMain.GetSingleValue("Select count(*) from t_ItemClass Where FSQLTableName='" & SqlLiteral(strSQLKey2) & "'") > 0 Then
                            SQL = "Select * from t_ItemPropDesc Where FItemClassID='" & SqlLiteral(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & SqlLiteral(strSQLKey2) & "'")) & "' And FSQLColumnName='" & SqlLiteral(DBFieldName) & "'"
                        Else
                            ' FFormat, FEditMask and FColumnInfo are selected as empty literals
                            ' because the dictionary row is later read through those column names.
                            SQL = "Select b.*,FFormat='',FEditMask='',FColumnInfo='' from t_m_DBTable a Inner Join t_m_DBField b on a.FTableID=b.FTableID Where a.FSQLTableName='" & SqlLiteral(strSQLKey2) & "' And b.FSQLColumnName='" & SqlLiteral(DBFieldName) & "'"
                        End If

                        DR = CnnMain.GetSingleRow(SQL)
                        If DR Is Nothing = False Then
                            Grid.Cell(Row, "TableAlias").Tag = DR("FSrcTable")

                            '赋值数据类型
                            Grid.Cell(Row, "DataType").Tag = DR("FEditMask")
                            ' The data type mapping and operator coercion match the item-property
                            ' branch.
                            Grid.Cell(Row, "Operater").Style = GetOperator(GridWhere)

                            Select Case DR("FDataType")
                                Case "文本"
                                    Grid.Item(Row, "DataType") = 1
                                Case "整数", "实数", "货币"
                                    Grid.Item(Row, "DataType") = 2
                                    If Grid.Item(Row, "Operater") = "相似" Or Grid.Item(Row, "Operater") = "不相似" Then Grid.Item(Row, "Operater") = "等于"
                                Case "日期"
                                    Grid.Item(Row, "DataType") = 3
                                    If Grid.Item(Row, "Operater") = "相似" Or Grid.Item(Row, "Operater") = "不相似" Then Grid.Item(Row, "Operater") = "等于"
                                Case "逻辑"
                                    Grid.Item(Row, "DataType") = 4
                                    Grid.Item(Row, "Operater") = "等于"
                                Case "备注"
                                    Grid.Item(Row, "DataType") = 5
                                    If Grid.Item(Row, "Operater") <> "相似" And Grid.Item(Row, "Operater") <> "不相似" Then Grid.Item(Row, "Operater") = "相似"
                            End Select

                            ' A column without a source table gets no lookup Tags. A non-empty
                            ' FColumnInfo becomes a 'List:' source, and ColumnInfo is always
                            ' blanked here.
                            If EasyFC.IsNull(DR("FSrcTable"), "", "", False) = "" Then
                                Grid.Cell(Row, "InputValue").Tag = ""
                                Grid.Cell(Row, "ReturnValue").Tag = ""
                                Grid.Cell(Row, "DescriptValue").Tag = ""
                                If DR("FColumnInfo") = "" Then
                                    Grid.Item(Row, "SourceString") = ""
                                Else
                                    Grid.Item(Row, "SourceString") = "List:" & DR("FColumnInfo")
                                End If
                                Grid.Cell(Row, "SourceString").Tag = ""
                                Grid.Item(Row, "ColumnInfo") = ""
                            Else
                                '赋值数据源
                                Grid.Cell(Row, "InputValue").Tag = DR("FFilterField")
                                Grid.Cell(Row, "ReturnValue").Tag = DR("FSrcField")
                                If DR("FFormat") = "" Then
                                    Grid.Cell(Row, "DescriptValue").Tag = DR("FDisplayField")
                                Else
                                    Grid.Cell(Row, "DescriptValue").Tag = DR("FFormat")
                                End If
                                If DR("FColumnInfo") = "" Then
                                    Grid.Item(Row, "ColumnInfo") = "Name:" & DR("FSrcField") & ";Visible:False" & vbTab & "Name:" & DR("FFilterField") & vbTab & "Name:" & DR("FDisplayField")
                                Else
                                    Grid.Item(Row, "ColumnInfo") = DR("FColumnInfo")
                                End If

                                Select Case LCase(Trim(DR("FSrcTable")))
                                    ' Unlike the item-property branch, the message-table query
                                    ' always selects all three columns.
                                    Case "t_submessage"
                                        SQL = "Select " & DR("FSrcField") & "," & DR("FFilterField") & "," & DR("FDisplayField") & " From " & DR("FSrcTable") & " Where FTypeID='" & SqlLiteral(DR("FSrcFilter")) & "'"
                                        Grid.Item(Row, "FixedFilter") = "FTypeID='" & SqlLiteral(DR("FSrcFilter")) & "'"
                                        Grid.Cell(Row, "SourceString").Tag = SQL & " And " & DR("FFilterField") & "='@'" '查询用
                                        Grid.Item(Row, "SourceString") = SQL & " Order by " & DR("FFilterField") '保存
                                    Case "t_itemgroup"
                                        SQL = "Select " & DR("FSrcField") & "," & DR("FFilterField") & "," & DR("FDisplayField") & " From " & DR("FSrcTable") & " Where FItemClassID='" & SqlLiteral(DR("FSrcFilter")) & "'"
                                        Grid.Item(Row, "FixedFilter") = "FItemClassID='" & SqlLiteral(DR("FSrcFilter")) & "'"
                                        Dim RecordProtect As String
                                        Dim intProtect As Object
                                        ' Here the permission level is read from the item class
                                        ' named by FSrcFilter, the same class that restricts the
                                        ' group rows.
                                        intProtect = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FItemClassID='" & SqlLiteral(DR("FSrcFilter")) & "'")

                                        If intProtect = 1 Then
                                            RecordProtect = "dbo.OperateAllow(FViewableUsers," & UserID & ")=1"
                                        ElseIf intProtect = 2 Then
                                            RecordProtect = "dbo.OperateAllow(" & (DR("FSrcTable")) & ".FViewableUsers," & UserID & ")=1"
                                        End If
                                        If RecordProtect <> "" Then SQL = SQL + " And " + RecordProtect
                                        Grid.Cell(Row, "SourceString").Tag = SQL & " And " & DR("FFilterField") & "='@'" '查询用
                                        Grid.Item(Row, "SourceString") = SQL & " Order by " & DR("FFilterField") '保存
                                    Case Else
                                        BasicSQL = EasyBase.GetBasicSQL(DR("FSrcTable"), True)
                                        Grid.Cell(Row, "SourceString").Tag = BasicSQL & IIf(FindSQLWhere(BasicSQL) > 0, " And ", " Where ") & (DR("FSrcTable")) & "." & DR("FFilterField") & "='@'"
                                        Grid.Item(Row, "SourceString") = BasicSQL & " Order by " & (DR("FSrcTable")) & "." & DR("FFilterField") '保存
                                End Select

                            End If
                        End If
                    End If
                End If

            ' Detail grid fields are read from t_m_ctl_gridcol, either directly or by the jump
            ' from the bill-header case.
            Case QueryTypeEnum.BillDetail
BillDetail:
                Dim GridID As Integer
                Dim UpdateTableName As Object
                Dim DR As DataRow
                Dim ST As String
                Dim STR As String
                Dim TypeID As String
                Dim OrderStr As String
                Dim Add As String
                Dim FullAdd As String
                Dim GroupSQL As String
                Dim FixFilter As Boolean
                Dim FullFilter As Boolean
                Dim SqlPos As Integer
                Dim LocalPos As Integer

                ' Grid.Tag holds the grid id plus one, so a Tag of 1 selects FGridID 0.
                GridID = Val(Grid.Tag) - 1
                UpdateTableName = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & SqlLiteral(QueryID) & "' And FGridID=" & GridID)

                ' FTextField and FDisplayField are both aliased to FSrcField, so grid columns
                ' yield the same field names the header branch reads.
                SQL = "Select FUpdate,FFieldName,FFieldType,FSelActiveByField,FRelationField,FSrcTable,FTextField=FSrcField,FDisplayField=FSrcField,FSrcField,FSourceString," _
                        & "FAttachFilter,FValidationExpression,FColumnInfo,FFilterAttachFilter,FFilterTempAttachFilter,FEditMask,FExpression from t_m_ctl_gridcol " _
                        & "Where FTemplateID='" & SqlLiteral(QueryID) & "' And FGridID=" & GridID & " And FFieldName='" & SqlLiteral(FieldName) & "'"
                DR = CnnMain.GetSingleRow(SQL)
                If DR Is Nothing = False Then
                    If DR("FUpdate") Then
                        '赋值表及字段
                        Grid.Item(Row, "TableAlias") = UpdateTableName
                        Grid.Item(Row, "FieldAlias") = FieldName
                        '将选择字段设置转向下格即0-1格
                        If DR("FSrcTable") <> "" And DR("FColumnInfo") = "" And DR("FSelActiveByField") <> "" Then
                            ' For an updated column with a source table, no column info and a
                            ' selector column, the row is read again from the selector column.
                            ' This column's FFieldType and FSrcField are kept as literals.
                            ' FSrcTable, the source string, filters, mask, column info and the
                            ' FTextField and FDisplayField aliases come from the selector's row.
                            SQL = "Select FFieldType=" & DR("FFieldType") & ",FSrcTable,FTextField=FSrcField,FDisplayField=FSrcField,FSrcField='" & SqlLiteral(DR("FSrcField")) & "',FSourceString,FAttachFilter,FValidationExpression,FColumnInfo,FFilterAttachFilter,FFilterTempAttachFilter,FEditMask from t_m_ctl_gridcol " _
                                    & "Where FTemplateID='" & SqlLiteral(QueryID) & "' And FGridID=" & GridID & " And FFieldName='" & SqlLiteral(DR("FSelActiveByField")) & "'"
                            DR = CnnMain.GetSingleRow(SQL)

                        End If
                    Else
                        ' The sql:/local: extraction works as in the item-property branch, reading
                        ' FExpression directly.
                        SqlPos = InStr(LCase(DR("FExpression")), "sql:")
                        If SqlPos > 0 Then
                            LocalPos = InStr(LCase(DR("FExpression")), "local:")
                            If SqlPos > LocalPos Or LocalPos = 0 Then
                                ST = Mid(DR("FExpression"), SqlPos + 4)
                            Else
                                ST = Mid(DR("FExpression"), SqlPos + 4, LocalPos - SqlPos - 4)
                            End If
                        End If
                        Grid.Cell(Row, "FieldAlias").Tag = ST
                        If ST = "" Then
                            '赋值表及字段，如果有选择字段以选择字段名+字段所对应值字段，追加到源表
                            If DR("FRelationField") <> "" Then
                                ' With relation field R, whose own column has source field V, the
                                ' alias is 'U_S_R_V' for update table U and source table S.
                                ' Otherwise it is 'U_S_N_F', using this column's name N and source
                                ' field F.
                                Grid.Item(Row, "TableAlias") = UpdateTableName & "_" & DR("FSrcTable") & "_" & DR("FRelationField") _
                                        & "_" & CnnMain.GetSingleValue("Select FSrcField from t_m_ctl_gridcol Where FTemplateID='" & SqlLiteral(QueryID) & "' And FGridID=" & GridID & " And FFieldName='" & SqlLiteral(DR("FRelationField")) & "'")
                            Else
                                Grid.Item(Row, "TableAlias") = UpdateTableName & "_" & DR("FSrcTable") & "_" & DR("FFieldName") & "_" & DR("FSrcField")
                            End If
                            Grid.Item(Row, "FieldAlias") = DR("FSrcField")
                        Else
                            Grid.Item(Row, "TableAlias") = ""
                            Grid.Item(Row, "FieldAlias") = DR("FFieldName")
                        End If
                    End If

                    ' This Tag is written after any selector reload, so it holds the selector's
                    ' source table in that case.
                    Grid.Cell(Row, "TableAlias").Tag = DR("FSrcTable")
                    '赋值类型
                    Grid.Cell(Row, "DataType").Tag = DR("FEditMask")

                    '赋值数据源
                    STR = DR("FSourceString")
                    Grid.Cell(Row, "InputValue").Tag = DR("FTextField")
                    '1.值字段
                    Grid.Cell(Row, "ReturnValue").Tag = DR("FSrcField")
                    '2.描述字段
                    Grid.Cell(Row, "DescriptValue").Tag = DR("FDisplayField")
                    '赋值信息
                    Grid.Item(Row, "ColumnInfo") = DR("FColumnInfo")
                    ' FFieldType is already a numeric code and drives the operator coercion at the
                    ' end of this branch.
                    Grid.Item(Row, "DataType") = DR("FFieldType") '简体
                    ' From here the source handling mirrors the combo-box path, including
                    ' HaveFrom, the two attach filters and the separate FullFilter flag. The
                    ' untrimmed source is tested with Trim.
                    If Trim(STR) <> "" AndAlso LCase(Microsoft.VisualBasic.Left(STR, 5)) <> "list:" Then
                        Dim HaveFrom As Boolean = False
                        If LCase(Microsoft.VisualBasic.Left(STR, 7)) <> "select " Then
                            OrderStr = ""
                            Select Case True
                                Case LCase(Microsoft.VisualBasic.Left(STR, 6)) = "query:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 7)
                                    Else
                                        TypeID = Mid(STR, 7, i - 7)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = MiriBex.GetQuerySQL(TypeID, 1)
                                Case LCase(Microsoft.VisualBasic.Left(STR, 5)) = "bill:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 6)
                                    Else
                                        TypeID = Mid(STR, 6, i - 6)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = MiriBex.GetBillBaseSQL(TypeID, True)
                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                        STR = STR & " Order By " & DR("FSrcTable") & ".FBillNo"
                                    End If
                                Case LCase(Microsoft.VisualBasic.Left(STR, 6)) = "basic:"
                                    i = InStr(STR, " ")
                                    If i = 0 Then
                                        TypeID = Mid(STR, 7)
                                    Else
                                        TypeID = Mid(STR, 7, i - 7)
                                    End If
                                    If i > 0 Then OrderStr = Trim(Mid(STR, i + 1))
                                    STR = EasyBase.GetBasicSQL(TypeID, True)
                                    If InStrRev(LCase(OrderStr), " order ") = 0 Then
                                        STR = STR & " Order By " & DR("FSrcTable") & ".FCode"
                                    End If
                            End Select

                            If OrderStr <> "" Then
                                Dim s As String = ""
                                Select Case True
                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "where "
                                        i = InStrRev(LCase(OrderStr), " order ")
                                        If i > 0 Then
                                            s = Mid(OrderStr, i)
                                        End If
                                    Case Microsoft.VisualBasic.Left(LCase(OrderStr), 6) = "order "
                                        s = " " & OrderStr
                                    Case Else
                                        i = InStrRev(LCase(OrderStr), " order ")
                                        If i > 0 Then
                                            s = Mid(OrderStr, i)
                                        End If
                                End Select
                                If s <> "" Then
                                    i = InStrRev(LCase(STR), " order ")
                                    If i > 0 Then
                                        STR = Microsoft.VisualBasic.Left(STR, i - 1) & s
                                    Else
                                        STR = STR & s
                                    End If
                                End If
                            End If
                        Else
                            HaveFrom = True
                        End If

                        i = InStrRev(LCase(STR), " order ")
                        If i > 0 Then
                            Add = Mid(STR, i)
                            STR = Microsoft.VisualBasic.Left(STR, i - 1)
                        End If
                        ' A literal SELECT loses everything from its WHERE onward, as in the
                        ' combo-box path.
                        If HaveFrom Then
                            i = FindSQLWhere(STR)
                            If i > 0 Then
                                STR = Microsoft.VisualBasic.Left(STR, i - 1)
                            End If
                        End If
                        If FindSQLWhere(STR) > 0 Then
                            STR = BracketSQLWhere(STR, FindSQLWhere(STR))
                            FixFilter = True
                            FullFilter = True
                        End If
                        If Trim(DR("FFilterAttachFilter")) <> "" Then
                            STR = STR & IIf(FixFilter, " And ", " Where ") & Trim(DR("FFilterAttachFilter"))
                            FixFilter = True
                            FullFilter = True
                        End If
                        Grid.Item(Row, "FixedFilter") = Trim(DR("FFilterAttachFilter"))

                        'FullAdd处理
                        FullAdd = STR
                        ' The temporary attach filter is applied to the list SQL only, after
                        ' FullAdd was copied, and is kept in the FixedFilter Tag.
                        If Trim(DR("FFilterTempAttachFilter")) <> "" Then
                            STR = STR & IIf(FixFilter, " And ", " Where ") & Trim(DR("FFilterTempAttachFilter"))
                            FixFilter = True
                        End If
                        Grid.Cell(Row, "FixedFilter").Tag = Trim(DR("FFilterTempAttachFilter"))

                        '记录数据查看权限
                        Dim intProtect As Object
                        intProtect = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")

                        If intProtect = 1 Then
                            Dim ID As String
                            Dim tGroupTable As String
                            ID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & SqlLiteral(DR("FSrcTable")) & "'")
                            tGroupTable = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & SqlLiteral(ID) & "'")       '项目的组名
                            'BasicSQL 还是个固定的不可选字段，因此不放在FixedFilter 中
                            GroupSQL = "(" & DR("FSrcTable") & ".FParentID=0 Or " & DR("FSrcTable") & ".FParentID In " _
                                        & "(Select FID from " & tGroupTable & " Where " & IIf(LCase(tGroupTable) = "t_itemgroup", "FItemClassID='" & SqlLiteral(ID) & "'", "") _
                                        & IIf((LCase(tGroupTable) = "t_itemgroup"), " And ", "") & "dbo.OperateAllow(FViewableUsers," & UserID & ")=1))"
                        ElseIf intProtect = 2 Then
                            GroupSQL = "dbo.OperateAllow(" & (DR("FSrcTable")) & ".FViewableUsers," & UserID & ")=1"
                        End If

                        ' FullAdd joins with And only when it already carries a WHERE from the
                        ' bracketed source or the permanent attach filter.
                        If GroupSQL <> "" Then
                            STR = STR & IIf(FixFilter, " And ", " Where ") & GroupSQL
                            FullAdd = FullAdd & IIf(FullFilter, " And ", " Where ") & GroupSQL
                            FixFilter = True
                        End If

                        STR = STR & Add
                        ' The lookup query compares FTextField, which is the source field here,
                        ' with '@'.
                        FullAdd = "Select a.* from (" & FullAdd & ") a Where " & DR("FTextField") & "='@'"
                    End If

                    Grid.Item(Row, "SourceString") = STR
                    Grid.Cell(Row, "SourceString").Tag = FullAdd


                    ' Operator coercion runs last here and is keyed on the DataType code just
                    ' written. Code 1 keeps the current operator.
                    Grid.Cell(Row, "Operater").Style = GetOperator(GridWhere)
                    Select Case Grid.Item(Row, "DataType")
                        Case 1
                        Case 2, 3
                            If Grid.Item(Row, "Operater") = "相似" Or Grid.Item(Row, "Operater") = "不相似" Then Grid.Item(Row, "Operater") = "等于"
                        Case 4 '逻辑
                            Grid.Item(Row, "Operater") = "等于"
                        Case 5 '备注
                            If Grid.Item(Row, "Operater") <> "相似" And Grid.Item(Row, "Operater") <> "不相似" Then Grid.Item(Row, "Operater") = "相似"
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Converts Value with Convert.ToString, which turns Nothing and DBNull into an empty string,
    ''' then doubles every single quote so the text can sit inside a quoted SQL literal. For
    ''' example, O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function
End Class
