Imports Easy.Win.FC
Imports Easy.Win.EasyUser
Imports C1.Win.C1FlexGrid

' The members of ModMain that EasyWhere.vb, the dialogs and the other parts call and that no file
' of this part declared: the clauses the dialogs hand back, the dialog entry points, the system
' variables and period dates, the SQL word search and the operator lists of the filter grids.
Partial Module ModMain

#Region "对话框返回的条件"
    Public WhereString As String
    Public HavingString As String
    Public WhereDepiction As String
    Public WhereStringCustom As String
    Public WhereDepictionCustom As String
    Public HavingStringCustom As String
    Public OrderByString As String
    Public OrderByDepiction As String

    '方案名称及方案扩展的设置，只对下一次打开的对话框有效
    Public FilterProjName As String
    Public FilterExpandSupport As Boolean
    Public FilterExpandToMyReportsAllow As Boolean

    Public AppPath As String
    '屏幕缩放比例，与打印部分共用
    Public rt As Double = Global.Easy.Win.EasyPrint.ModMain.rt
#End Region

#Region "打开过滤对话框"
    ''' <summary>
    ''' This overload passes Nothing for Parameters.
    ''' </summary>
    Public Function GetWhere(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByVal HideSortList As Boolean = False, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Return GetWhere(QueryID, QueryType, Nothing, FilterParaDescFormat, HideSortList, AttachFilterID)
    End Function

    ''' <summary>
    ''' Every where-dialog entry point sets Type "w". The result is True only when the dialog closes
    ''' with OK.
    ''' </summary>
    Public Function GetWhere(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByVal HideSortList As Boolean = False, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Dim Form As New FrmGetWhere
        Form.Type = "w"
        Form.QueryID = QueryID
        Form.QueryType = QueryType
        Form.Parameters = Parameters
        Form.FilterParaDescFormat = FilterParaDescFormat
        Form.HideSortList = HideSortList
        Form.AttachFilterID = AttachFilterID
        Return ShowWhereForm(Form)
    End Function

    ''' <summary>
    ''' Opens the dialog for one detail grid of a bill; GridID selects which grid.
    ''' </summary>
    Public Function GetDetailWhere(ByVal QueryID As String, ByVal GridID As Integer, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Dim Form As New FrmGetWhere
        Form.Type = "w"
        Form.QueryID = QueryID
        Form.QueryType = QueryTypeEnum.BillDetail
        Form.GridID = GridID
        Form.AttachFilterID = AttachFilterID
        Return ShowWhereForm(Form)
    End Function

    ''' <summary>
    ''' The custom-query and custom-filter entry points differ only in QueryType. Both pass the
    ''' second query ID as AppendQueryID.
    ''' </summary>
    Public Function GetCustomQueryWhere(ByVal QueryID As String, ByVal ParaQueryID As String, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Dim Form As New FrmGetWhere
        Form.Type = "w"
        Form.QueryID = QueryID
        Form.QueryType = QueryTypeEnum.CustomQuery
        Form.AppendQueryID = ParaQueryID
        Form.AttachFilterID = AttachFilterID
        Return ShowWhereForm(Form)
    End Function

    Public Function GetCustomFilterWhere(ByVal QueryID As String, ByVal ParaQueryID As String, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Dim Form As New FrmGetWhere
        Form.Type = "w"
        Form.QueryID = QueryID
        Form.QueryType = QueryTypeEnum.CustomFilter
        Form.AppendQueryID = ParaQueryID
        Form.AttachFilterID = AttachFilterID
        Return ShowWhereForm(Form)
    End Function

    '确定时对话框已把条件写入本模块的公共变量
    Private Function ShowWhereForm(ByVal Form As FrmGetWhere) As Boolean
        ' The form is disposed straight after its result is read, so each call uses a fresh
        ' dialog.
        Dim Ok As Boolean = (Form.ShowDialog() = DialogResult.OK)
        Form.Dispose()
        Return Ok
    End Function

    Public Function GetParameter(ByVal QueryID As String, ByVal QueryType As ParameterTypeEnum, ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing) As Boolean
        '未传入参数集合时，按参数定义建立并取默认值
        If Parameters Is Nothing Then
            ' Parameters is ByVal, so this new collection, filled with defaults, reaches the
            ' dialog but not the caller.
            Parameters = New ParameterCollection
            SetInitParameter(QueryID, QueryType, Parameters, FilterParaDescFormat)
        End If
        Dim Form As New FrmGetParameter
        Form.QueryID = QueryID
        Form.QueryType = QueryType
        Form.Parameters = Parameters
        Form.FilterParaDescFormat = FilterParaDescFormat
        Dim Ok As Boolean = (Form.ShowDialog() = DialogResult.OK)
        Form.Dispose()
        Return Ok
    End Function

    '重新装入对话框中参数表格的字段项（参数的来源数据可能已改变）
    Public Sub ReLoadFieldItem(ByVal Form As Object)
        ' The grid is found differently per dialog. A where dialog keeps it in Panel1.Tag of the
        ' SplitContainer held in TabPageWhere.Tag, while a ParasFilter is rebuilt whole instead.
        Dim Grid As EasyGrid = Nothing
        If TypeOf Form Is FrmGetParameter Then
            Grid = CType(Form, FrmGetParameter).Grid
        ElseIf TypeOf Form Is FrmGetWhere Then
            If TypeOf CType(Form, FrmGetWhere).TabPageWhere.Tag Is SplitContainer Then
                Grid = TryCast(CType(CType(Form, FrmGetWhere).TabPageWhere.Tag, SplitContainer).Panel1.Tag, EasyGrid)
            End If
        ElseIf TypeOf Form Is ParasFilter Then
            CType(Form, ParasFilter).Controls.Clear()
            ' The fast-filter controls are rebuilt before SetValues puts the values back into
            ' them.
            CType(Form, ParasFilter).InitFastFilter()
            CType(Form, ParasFilter).SetValues()
            Exit Sub
        End If
        If Grid Is Nothing Then Exit Sub
        '编辑器按列缓存在列的Tag中，清除后进入单元格时按新的来源重建
        Grid.FinishEditing()
        For i As Integer = 0 To Grid.Cols.Count - 1
            If TypeOf Grid.Cols(i).Tag Is Control Then
                ' Each cached control is taken out of the grid's Controls before it is disposed.
                Grid.Controls.Remove(CType(Grid.Cols(i).Tag, Control))
                CType(Grid.Cols(i).Tag, Control).Dispose()
                Grid.Cols(i).Tag = Nothing
            End If
        Next
        ' The InputValue column editor is cleared too, so the next edit cannot reuse a disposed
        ' control.
        Grid.Cols("InputValue").Editor = Nothing
    End Sub

    '删除单据明细表格的默认过滤方案
    Public Sub DeleteBillDetailFilterDefProj(ByVal TemplateID As String, Optional ByVal AttachFilterID As String = Nothing)
        ' The query type is converted with CInt, so the ID holds its number, e.g.
        ' "w-<n>-<TemplateID>-<AttachFilterID>".
        Dim FilterID As String = "w-" & CInt(QueryTypeEnum.BillDetail) & "-" & TemplateID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then
            ' Removes the default scheme's header, detail and sort-field rows from the local
            ' store.
            For Each Table As String In New String() {"t_filterproj", "t_filterprojDetail", "t_filterprojSortFields"}
                ExecuteSQL(CnnLocal, "Delete from " & Table & " Where FFilterID=@p0 And FProjName=@p1", FilterID, "默认方案")
            Next
        End If
        CnnLocal.Dispose()
    End Sub
#End Region

#Region "参数表格"
    '按参数表格当前各行建立参数集合（供动态过滤条件事件使用）
    Public Sub BuildParametersForGrid(ByVal Parameters As ParameterCollection, ByVal Grid As Object)
        Dim Par As Parameter
        ' Grid is late-bound. One Parameter is added per row, hidden rows included; row visibility
        ' is carried in Visible.
        For i As Integer = 0 To Grid.Rows.Count - 1
            Par = New Parameter
            Par.Name = Grid.Item(i, "ParaName") & ""
            Par.Caption = Grid.Item(i, "Item") & ""
            ' Val gives 0 for non-numeric text. MustInput below is True for any non-zero number.
            Par.DataType = Val(Grid.Item(i, "DataType") & "")
            Par.Operator = Grid.Item(i, "Operater") & ""
            ' InputValue and Value keep the raw cell objects, while the other fields go through &
            ' "" so that empty cells become "".
            Par.InputValue = Grid.Item(i, "InputValue")
            Par.Value = Grid.Item(i, "ReturnValue")
            Par.Descript = Grid.Item(i, "DescriptValue") & ""
            Par.Visible = Grid.Rows(i).Visible
            Par.MustInput = (Val(Grid.Item(i, "MustInput") & "") <> 0)
            Parameters.Add(Par)
        Next
    End Sub

    '取参数的数据类型，找不到时按字符处理
    Public Function GetParameterDataType(ByVal Form As Object, ByVal ParameterName As String) As EasyFC.FieldType
        Dim Grid As EasyGrid = Nothing
        Dim Index As Integer
        If TypeOf Form Is FrmGetParameter Then
            Grid = CType(Form, FrmGetParameter).Grid
        ElseIf TypeOf Form Is FrmGetWhere Then
            If TypeOf CType(Form, FrmGetWhere).TabPageWhere.Tag Is SplitContainer Then
                Dim Panel As Object = CType(CType(Form, FrmGetWhere).TabPageWhere.Tag, SplitContainer).Panel1.Tag
                If TypeOf Panel Is EasyGrid Then
                    Grid = Panel
                ElseIf TypeOf Panel Is ParasFilter Then
                    ' Form is replaced by the panel, so the ParasFilter branch below handles a
                    ' where dialog that shows fast filters.
                    Form = Panel
                End If
            End If
        End If
        If Not Grid Is Nothing Then
            Index = Grid.FindRow(ParameterName, 0, "ParaName", , True, True)
            ' A name that is a plain number is treated as a 1-based row. Str puts a leading space
            ' before positive numbers, hence the Trim. "3" gives row index 2, while "03" does not
            ' match "3" and is not treated as an index.
            If Index < 0 AndAlso Trim(Str(Val(ParameterName))) = ParameterName Then Index = Val(ParameterName) - 1
            ' An index outside the rows falls through to the String result.
            If Index >= 0 AndAlso Index < Grid.Rows.Count Then Return Val(Grid.Item(Index, "DataType") & "")
        ElseIf TypeOf Form Is ParasFilter Then
            With CType(Form, ParasFilter)
                For Index = 0 To .FastFilters.Length - 1
                    ' Fast filters are matched by name ignoring case, then by 1-based number, then
                    ' through the Parameters collection.
                    If LCase(.FastFilters(Index).ParaName) = LCase(ParameterName) Then Return .FastFilters(Index).DataType
                Next
                If Trim(Str(Val(ParameterName))) = ParameterName Then
                    Index = Val(ParameterName) - 1
                    If Index >= 0 AndAlso Index < .FastFilters.Length Then Return .FastFilters(Index).DataType
                ElseIf Not .Parameters Is Nothing AndAlso .Parameters.IndexOf(ParameterName) >= 0 Then
                    Return .Parameters(ParameterName).DataType
                End If
            End With
        End If
        Return EasyFC.FieldType.String
    End Function

    '操作符名称转为SQL运算符
    Public Function GetOperater(ByVal Name As Object) As String
        ' Maps the fixed operator names to SQL. Like and In are padded with spaces so they can sit
        ' directly between a field and a value; an unknown name gives "".
        Select Case Trim(Name & "")
            Case "大于" : Return ">"
            Case "小于" : Return "<"
            Case "大于等于" : Return ">="
            Case "小于等于" : Return "<="
            Case "等于" : Return "="
            Case "不等于" : Return "<>"
            Case "相似" : Return " Like "
            Case "不相似" : Return " Not Like "
            Case "包括" : Return " In "
            Case "不包括" : Return " Not In "
        End Select
        Return ""
    End Function

    '参数表格所用的操作符（操作符多由参数定义固定）
    Public Function GetOperator(ByVal Grid As EasyGrid) As CellStyle
        Return GetOperatorStyle(Grid, "Operator", "等于|大于|大于等于|小于|小于等于|不等于|相似|不相似|包括|不包括")
    End Function
    '字符
    Public Function GetOperator1(ByVal Grid As EasyGrid) As CellStyle
        Return GetOperatorStyle(Grid, "Operator1", "等于|大于|大于等于|小于|小于等于|不等于|相似|不相似|包括|不包括")
    End Function
    '有来源列表的字符或数值
    Public Function GetOperator2(ByVal Grid As EasyGrid) As CellStyle
        Return GetOperatorStyle(Grid, "Operator2", "等于|大于|大于等于|小于|小于等于|不等于|包括|不包括")
    End Function
    '数值、日期
    Public Function GetOperator3(ByVal Grid As EasyGrid) As CellStyle
        Return GetOperatorStyle(Grid, "Operator3", "等于|大于|大于等于|小于|小于等于|不等于")
    End Function
    '逻辑
    Public Function GetOperator4(ByVal Grid As EasyGrid) As CellStyle
        Return GetOperatorStyle(Grid, "Operator4", "等于|不等于")
    End Function
    '备注
    Public Function GetOperator5(ByVal Grid As EasyGrid) As CellStyle
        Return GetOperatorStyle(Grid, "Operator5", "等于|不等于|相似|不相似")
    End Function

    '与过滤对话框的连接符列表一样：键为固定的操作符名称，显示文字按当前语言
    Private Function GetOperatorStyle(ByVal Grid As EasyGrid, ByVal StyleName As String, ByVal Operators As String) As CellStyle
        ' The style is cached on the grid by name, so its DataMap is built only once per grid.
        Dim re As CellStyle = Grid.Styles(StyleName)
        If re Is Nothing Then
            re = Grid.Styles.Add(StyleName)
            Dim aList As New NoSortedList
            For Each Op As String In Split(Operators, "|")
                ' The key is the fixed operator name kept in the cell, and the shown text comes
                ' from GetLanguageOperator.
                aList.Add(Op, GetLanguageOperator(Op))
            Next
            re.DataMap = aList
        End If
        Return re
    End Function
#End Region

#Region "数据来源"
    '数据来源类型：Query:前缀为自定义查询，基础资料表，单据表头，单据明细；-1 为未知
    Public Function GetSrcDataStyle(ByVal TableName As String, ByVal Filter As String, Optional ByRef QueryID As String = Nothing) As QueryTypeEnum
        ' The "query:" prefix is checked, ignoring case, before the table name. In this case and
        ' for the three fixed tables, QueryID is left as passed.
        If LCase(Left(Trim(Filter & ""), 6)) = "query:" Then Return QueryTypeEnum.CustomQuery
        Select Case LCase(Trim(TableName & ""))
            Case "t_submessage", "t_itemgroup", "t_item"
                Return QueryTypeEnum.Basic
        End Select
        ' The lookups run in a fixed order: item class, then bill header (FClass=0), then bill
        ' detail grid. The first hit wins, and QueryID ends as "" when none is found.
        QueryID = QueryValue(CnnMain, "Select FItemClassID from t_ItemClass Where FSQLTableName=@p0", TableName) & ""
        If QueryID <> "" Then Return QueryTypeEnum.Basic
        QueryID = QueryValue(CnnMain, "Select FTemplateID from t_m_form Where FUpdateTableName=@p0 And FClass=0", TableName) & ""
        If QueryID <> "" Then Return QueryTypeEnum.BillBase
        QueryID = QueryValue(CnnMain, "Select FTemplateID from t_m_ctl_grid Where FUpdateTableName=@p0", TableName) & ""
        If QueryID <> "" Then Return QueryTypeEnum.BillDetail
        ' -1 is returned through the enum type to mean an unknown source.
        Return -1
    End Function
#End Region

#Region "系统变量"
    '参数默认值：以@开头的为系统变量，其余为常量
    Public Function GetDefaultValue(ByVal Cnn As EasyDBConnection, ByVal DefaultValue As String, ByVal DataType As EasyFC.FieldType) As Object
        ' A value starting with "@" is resolved as a variable. Anything else is returned
        ' unchanged, including Nothing.
        If Left(Trim(DefaultValue & ""), 1) = "@" Then
            Dim Value As Object = GetSysVariableValue(Cnn, Trim(DefaultValue), True, DataType)
            '参数的值按文字保存，日期写成 yyyy-MM-dd
            If TypeOf Value Is Date Then Return Format(Value, IIf(CDate(Value).TimeOfDay.Ticks = 0, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"))
            Return Value
        End If
        Return DefaultValue
    End Function

    '取系统变量的值；FindCustomParaName 时再查系统参数表 t_r_syspara，最后由 GetVariableValue 事件提供
    Public Function GetSysVariableValue(ByVal Cnn As EasyDBConnection, ByVal VariableName As Object, Optional ByVal FindCustomParaName As Boolean = True, Optional ByVal DataType As EasyFC.FieldType = EasyFC.FieldType.String) As Object
        Dim Name As String = Trim(VariableName & "")
        Dim Today As Date
        ' The built-in names are matched ignoring case, and all dates come from the server clock.
        Select Case LCase(Name)
            Case "@date"
                Return EasyUser.GetServerDate.Date
            Case "@datetime"
                Return EasyUser.GetServerDate
            Case "@time"
                Return EasyUser.GetServerDate.ToLongTimeString
            Case "@year"
                Return EasyUser.GetServerDate.Year
            Case "@month"
                Return EasyUser.GetServerDate.Month
            Case "@day"
                Return EasyUser.GetServerDate.Day
            Case "@periodday"
                Return GetPeriodDay()
            Case "@monthstart"
                Today = EasyUser.GetServerDate
                ' A period day of 0 makes these two the plain calendar month.
                Return GetPeriodStartDate(Today.Year, Today.Month, 0)
            Case "@monthend"
                Today = EasyUser.GetServerDate
                Return GetPeriodEndDate(Today.Year, Today.Month, 0)
            Case "@periodstart", "@periodend"
                '会计区间按会计日划分：会计日之后的日期属于下一个月的区间
                Today = EasyUser.GetServerDate
                Dim PeriodDay As Integer = GetPeriodDay()
                ' Example: with PeriodDay 25 and today being day 27 of month 3, the month becomes
                ' 4. That gives a start of day 26 of month 3 and an end of day 25 of month 4. Only
                ' Year and Month are used afterwards, so a clipped day after DateAdd does not
                ' matter.
                If PeriodDay > 0 AndAlso Today.Day > PeriodDay Then Today = DateAdd(DateInterval.Month, 1, Today)
                If LCase(Name) = "@periodstart" Then
                    Return GetPeriodStartDate(Today.Year, Today.Month, PeriodDay)
                Else
                    Return GetPeriodEndDate(Today.Year, Today.Month, PeriodDay)
                End If
            Case "@loginuserid", "@@loginuserid"
                Return UserID
            Case "@loginusername"
                Return EasyUser.GetLoginUserRealName()
            Case "@loginemployeeid"
                Return EasyUser.GetLoginEmployeeID(Cnn, UserID)
            Case "@loginemployeename"
                Return EasyUser.GetLoginEmployeeName(Cnn, UserID)
            Case "@clientname"
                Return EasyUser.ClientName
            Case "@clientshortname"
                Return EasyUser.ClientShortName
            Case "@programversion"
                Return EasyUser.ProgramVersion
        End Select
        If FindCustomParaName AndAlso Not Cnn Is Nothing Then
            ' The key is matched with or without its leading "@", since Mid(Name, 2) drops the
            ' first character; the first row found wins.
            Dim Table As DataTable = QueryTable(Cnn, "Select FValue from t_r_syspara Where FKey=@p0 Or FKey=@p1", Name, Mid(Name, 2))
            If Table.Rows.Count > 0 Then Return Table.Rows(0)("FValue")
        End If
        Dim e As New EventHandler.GetVariableValueEventArgs
        e._VariableName = Name
        ' The last source is the event handler, and whatever it sets in VariableValue is returned.
        IEventHandler._GetVariableValue(e)
        Return e.VariableValue
    End Function

    '把SQL语句中的系统变量替换成其值（字符、日期加引号）
    Public Function SetSysPara(ByVal Cnn As EasyDBConnection, ByVal strSQL As String) As String
        Dim I As Integer, J As Integer
        Dim C As String, VarName As String, VarValue As Object, ValueText As String
        ' For each "@", the name runs over letters, digits, '_' and '@', so "@@loginuserid" is
        ' read as one name.
        I = InStr(strSQL, "@")
        Do While I > 0
            For J = I + 1 To Len(strSQL)
                C = Mid(strSQL, J, 1)
                If Not (Char.IsLetterOrDigit(CChar(C)) OrElse C = "_" OrElse C = "@") Then Exit For
            Next
            VarName = Mid(strSQL, I, J - I)
            ValueText = Nothing
            ' A lone "@" has length 1 and is not looked up.
            If Len(VarName) > 1 Then
                VarValue = GetSysVariableValue(Cnn, VarName, True)
                If Not VarValue Is Nothing Then
                    If TypeOf VarValue Is Date Then
                        ' Only @datetime keeps its time. Other dates such as @periodstart are
                        ' written as the date alone.
                        ValueText = Format(VarValue, "yyyy-MM-dd" & IIf(LCase(VarName) = "@datetime", " HH:mm:ss", ""))
                    ElseIf TypeOf VarValue Is String Then
                        ValueText = EasyFC.SQLEncode(VarValue)
                    Else
                        ValueText = CStr(VarValue)
                    End If
                    '已写在引号内的变量只替换文字，其余的字符和日期加上引号
                    If (TypeOf VarValue Is Date OrElse TypeOf VarValue Is String) AndAlso Not (I > 1 AndAlso (Mid(strSQL, I - 1, 1) = "'" Or Mid(strSQL, I - 1, 1) = "%")) Then
                        ValueText = "'" & ValueText & "'"
                    End If
                End If
            End If
            If ValueText Is Nothing Then
                ' A name with no value is left in place, and the search continues after it.
                I = InStr(I + Len(VarName), strSQL, "@")
            Else
                strSQL = Left(strSQL, I - 1) & ValueText & Mid(strSQL, J)
                ' The search continues after the inserted value, so an "@" inside a value is never
                ' expanded again.
                I = InStr(I + Len(ValueText), strSQL, "@")
            End If
        Loop
        Return strSQL
    End Function

    '会计日：系统参数 PeriodDay，0 表示按自然月
    Private Function GetPeriodDay() As Integer
        ' Without a main connection, the period day is 0, which means calendar months. A missing
        ' or non-numeric setting also gives 0 through Val.
        If CnnMain Is Nothing Then Return 0
        Return Val(QueryValue(CnnMain, "Select FValue from t_r_syspara Where FKey=@p0 Or FKey=@p1", "PeriodDay", "@PeriodDay") & "")
    End Function

    'PeriodDay 为 -1 时取系统的会计日；会计日为 0 或不小于当月天数时按自然月
    Public Function GetPeriodStartDate(ByVal Year As Integer, ByVal Month As Integer, Optional ByVal PeriodDay As Integer = -1) As Date
        If PeriodDay = -1 Then PeriodDay = GetPeriodDay()
        ' Any period day of 28 or more is treated as a calendar month.
        If PeriodDay <= 0 OrElse PeriodDay >= 28 Then Return DateSerial(Year, Month, 1)
        ' For example, with PeriodDay 25 and Month 4 the start is day 26 of month 3. For Month 1,
        ' DateSerial rolls month 0 back to the twelfth month of the year before.
        Return DateSerial(Year, Month - 1, PeriodDay + 1)
    End Function

    Public Function GetPeriodEndDate(ByVal Year As Integer, ByVal Month As Integer, Optional ByVal PeriodDay As Integer = -1) As Date
        If PeriodDay = -1 Then PeriodDay = GetPeriodDay()
        ' Day 0 of the next month is the last day of this one. Month 12 becomes day 0 of month 13,
        ' which is the last day of December.
        If PeriodDay <= 0 OrElse PeriodDay >= 28 Then Return DateSerial(Year, Month + 1, 0)
        Return DateSerial(Year, Month, PeriodDay)
    End Function
#End Region

#Region "定义串"
    '取 "键:值" 项目数组中键对应的值（如列定义 Name:FCode;Filter:True），没有时返回 Nothing
    Public Function GetKeyValue(ByVal item As String(), ByVal Key As String) As String
        Dim SplitPos As Integer
        For i As Integer = 0 To item.Length - 1
            SplitPos = InStr(item(i), ":")
            ' The key must match exactly, case included, at the start of the item, and the first
            ' match wins. The value is everything after the first colon, so {"Name:FCode",
            ' "Filter:True"} with "Filter" gives "True".
            If SplitPos > 0 AndAlso Left(item(i), SplitPos) = Key & ":" Then Return Mid(item(i), SplitPos + 1)
        Next
        Return Nothing
    End Function
#End Region

#Region "SQL语句分析"
    '找第一个不在括号和引号中的 where 的位置（where 前面那个空白字符的位置），0 为没有
    Public Function FindSQLWhere(ByVal strSQL As String) As Integer
        Return FindSQLWord(strSQL, "where")
    End Function

    ' Puts what follows the WHERE at WherePos (as FindSQLWhere gives it) into brackets, so that an
    ' Or in it stays apart from a condition appended with And.
    Public Function BracketSQLWhere(ByVal strSQL As String, ByVal WherePos As Integer) As String
        ' WherePos is the whitespace before "where", so +6 keeps that space, the five letters and
        ' the character after them. For "select * from t where a=1 or b=2" (WherePos 16) this
        ' gives "select * from t where (a=1 or b=2)". The bracket closes at the end of the string.
        Return Left(strSQL, WherePos + 6) & "(" & Mid(strSQL, WherePos + 7) & ")"
    End Function

    '找第一个不在括号和引号中的关键字（如 from、order、group by）的位置：返回关键字前面的空白字符的位置，0 为没有
    Public Function FindSQLWord(ByVal strSQL As String, ByVal Word As String) As Integer
        Dim Text As String = LCase(strSQL & "")
        Dim Key As String = LCase(Word)
        Dim Depth As Integer, InQuote As Boolean
        Dim I As Integer, Ch As Char
        For I = 1 To Len(Text) - Len(Key)
            Ch = Text.Chars(I - 1)
            If Ch = "'"c Then
                ' A doubled quote toggles twice, so escaped quotes leave the state unchanged.
                InQuote = Not InQuote
            ElseIf Not InQuote Then
                If Ch = "("c Then
                    Depth += 1
                ElseIf Ch = ")"c Then
                    Depth -= 1
                ElseIf Depth = 0 AndAlso Char.IsWhiteSpace(Ch) AndAlso String.CompareOrdinal(Text, I, Key, 0, Len(Key)) = 0 Then
                    ' The word must end at the end of the text or before a character that is not a
                    ' letter, digit or '_'. This way "where" does not match inside "whereas".
                    If I + Len(Key) >= Len(Text) OrElse Not (Char.IsLetterOrDigit(Text.Chars(I + Len(Key))) OrElse Text.Chars(I + Len(Key)) = "_"c) Then
                        Return I
                    End If
                End If
            End If
        Next
        Return 0
    End Function
#End Region

#Region "带参数的语句"
    '值按 @p0、@p1 … 的顺序给出，适用于主库（SqlClient）和本地配置库（SQLite）
    Friend Function QueryValue(ByVal Cnn As EasyDBConnection, ByVal SQL As String, ByVal ParamArray Values() As Object) As Object
        Dim Command As IDbCommand = NewParaCommand(Cnn, SQL, Values)
        Try
            Dim Value As Object = Command.ExecuteScalar()
            ' DBNull becomes Nothing, so callers can apply & "" to the result either way.
            If IsDBNull(Value) Then Return Nothing
            Return Value
        Finally
            CloseParaCommand(Cnn, Command)
        End Try
    End Function

    Friend Function QueryTable(ByVal Cnn As EasyDBConnection, ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
        Dim Command As IDbCommand = NewParaCommand(Cnn, SQL, Values)
        Dim Table As New DataTable
        Try
            ' The command is disposed in Finally even when loading fails.
            Table.Load(Command.ExecuteReader())
        Finally
            CloseParaCommand(Cnn, Command)
        End Try
        Return Table
    End Function

    Friend Function ExecuteSQL(ByVal Cnn As EasyDBConnection, ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
        Dim Command As IDbCommand = NewParaCommand(Cnn, SQL, Values)
        Try
            Return Command.ExecuteNonQuery()
        Finally
            CloseParaCommand(Cnn, Command)
        End Try
    End Function

    Private Function NewParaCommand(ByVal Cnn As EasyDBConnection, ByVal SQL As String, ByVal Values() As Object) As IDbCommand
        Dim Command As IDbCommand = CType(Cnn.Connection, IDbConnection).CreateCommand()
        Command.CommandText = SQL
        ' The command joins the connection's open transaction, if there is one, so its statements
        ' run within it.
        If Not Cnn.Transaction Is Nothing Then Command.Transaction = Cnn.Transaction
        For i As Integer = 0 To Values.Length - 1
            Dim Para As IDbDataParameter = Command.CreateParameter()
            ' The SQL must use these @p0, @p1 … names in the same order as Values.
            Para.ParameterName = "@p" & i
            Para.Value = IIf(Values(i) Is Nothing, DBNull.Value, Values(i))
            Command.Parameters.Add(Para)
        Next
        Return Command
    End Function

    Private Sub CloseParaCommand(ByVal Cnn As EasyDBConnection, ByVal Command As IDbCommand)
        Command.Dispose()
        ' The connection is closed after each statement only for AlwaysClose connections and only
        ' when no transaction has been begun, so a running transaction keeps its connection open.
        If Cnn.ConnectionKeepType = EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose AndAlso Not Cnn.TransBegined Then Cnn.Close()
    End Sub
#End Region

End Module
