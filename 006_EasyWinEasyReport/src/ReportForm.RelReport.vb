Option Strict Off
Option Explicit On

Imports Easy.Win
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports System.Math
Imports System.Convert

Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

#Region "维护事件"

#Region "打开关联报表"
    ''' <summary>
    ''' Opens the report linked to this one as a modeless window owned by this form. It hands that
    ''' report a filter and parameter values worked out from the current grid cell, this report's
    ''' parameters and the link row in t_r_relreports. The opened form is kept in the command's
    ''' UserData so a later call can reuse it. Any exception inside is shown in a message box and
    ''' nothing further opens.
    ''' </summary>
    Private Sub OpenRelReport(ByVal RelReportCommand As C1.Win.C1Command.C1Command, ByVal RelReportID As String)
        Dim i As Integer
        Dim j As Integer
        Dim ParaName As String
        Dim ParaValue As String
        Dim s As String
        Dim sFilter As String
        Dim SQL As String
        Dim sFilterDescribe As String
        Dim SQLParaString As String
        Dim Row As DataRow = Nothing
        Dim ParaRow As DataRow
        Dim QueryID As String
        Dim QueryType As Short
        Dim RelParas As ParameterCollection
        Dim Parameter As Parameter
        Dim k As Integer
        Dim ChkStr As String
        Dim sRC As Object
        Dim Temp As String
        Dim Field As String
        Dim SrcSQL As String
        Dim SrcRow As DataRow
        Dim TempSQL As Object
        Dim ARow As DataRow
        Dim AData() As String
        Dim sAddDisp As String
        Dim m As Integer
        Dim m1 As Integer
        Dim sMark As String
        Dim BoundStr() As String
        Dim v As Object
        Dim initBound As System.Drawing.Rectangle


        ' While the form opened by an earlier call is still alive it is only activated and passed
        ' to RefreshSynForm; none of the link settings below are read again.
        If Not RelReportCommand.UserData Is Nothing AndAlso Not RelReportCommand.UserData.IsDisposed Then
            RelReportCommand.UserData.Activate()
            RefreshSynForm(Me, RelReportCommand.UserData)
        Else
            Try
                ' Quotes in both IDs are doubled so they stay inside the SQL literals. No link row
                ' means the command does nothing.
                Row = CnnMain.GetSingleRow("Select FToFilterSQL,FToFilterDesc,FToParas from t_r_relreports Where FReportID='" & _
                    Replace(ReportID, "'", "''") & "' And FRelReportID='" & Replace(RelReportID, "'", "''") & "'")
                If Row Is Nothing Then Exit Sub

                ' With rows in the grid the link is resolved against the current cell. With an
                ' empty grid only a link that needs neither parameters nor a filter SQL is opened
                ' (the ElseIf below); otherwise nothing happens.
                If Grid.Rows.Count > 0 Then
                    If Row("FToParas") <> "" Then
                        ' Picks where the target's parameter definitions come from. For report
                        ' style 0 it uses the target's own query (type 0) if t_r_sql_para_field
                        ' has fields for it, else its FFilterQueryID as a type 1 query. For any
                        ' other style it uses the report ID as a type 0 query. QueryID and
                        ' QueryType are reused below to look up each parameter's field row.
                        If CnnMain.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & Replace(RelReportID, "'", "''") & "'") = 0 Then
                            If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field where FQueryID='" & Replace(RelReportID, "'", "''") & "' And FQueryType=0") > 0 Then
                                QueryID = RelReportID
                                QueryType = 0
                            Else
                                QueryID = Trim(CnnMain.GetSingleValue("Select FFilterQueryID from t_r_main Where FReportID='" & Replace(RelReportID, "'", "''") & "'"))
                                QueryType = 1
                            End If
                            ' An empty FFilterQueryID leaves RelParas Nothing, which skips the
                            ' whole mapping and passes Nothing on to ShowReport.
                            If QueryID <> "" Then
                                RelParas = New ParameterCollection
                                EasyWhere.SetInitParameter(QueryID, QueryType, RelParas)
                            End If
                        Else
                            RelParas = New ParameterCollection
                            EasyWhere.SetInitParameter(RelReportID, 0, RelParas)
                            QueryID = RelReportID
                            QueryType = 0
                        End If
                        If Not RelParas Is Nothing Then
                            ' FToParas holds entries split by two tabs, each "name<tab>value". j
                            ' counts the entries from 1 and is also used below as a position.
                            For j = 1 To GetSubStringN(Row("FToParas"), vbTab & vbTab)
                                SQLParaString = GetSubString(Row("FToParas"), vbTab & vbTab, j)
                                ParaName = Trim(GetSubString(SQLParaString, vbTab, 1))
                                ParaValue = Trim(GetSubString(SQLParaString, vbTab, 2))
                                ' Entries naming a parameter the target doesn't have are ignored.
                                i = RelParas.IndexOf(ParaName)
                                If i >= 0 Then
                                    If ParaValue <> "" Then
                                        Parameter = RelParas(i)
                                        ' Values starting with "@" take three forms. "@db:" plus
                                        ' SQL text is filled in, run on the account connection,
                                        ' and its single value is taken. The name of one of this
                                        ' report's parameters copies that parameter's input value.
                                        ' Anything else is treated as an expression of system
                                        ' variables.
                                        If Microsoft.VisualBasic.Left(ParaValue, 1) = "@" Then
                                            If (LCase(Microsoft.VisualBasic.Left(ParaValue, 4)) = "@db:") = True Then
                                                ParaValue = SetRelReportInitFilter(Mid(ParaValue, 5), Parameters, Grid, "")
                                                ParaValue = EasyWhere.SetSysPara(ParaValue)
                                                ParaValue = CnnAccount.GetSingleValue(ParaValue)
                                            ElseIf Not Parameters Is Nothing AndAlso Parameters.IndexOf(ParaValue) >= 0 Then
                                                ParaValue = Parameters(ParaValue).InputValue
                                            Else
                                                ParaValue = SetRelReportInitFilter(ParaValue, Parameters, Grid)
                                                ' @ColIndex becomes the current column number and
                                                ' @ColName its name in double quotes; e.g. column 3
                                                ' named Amount gives 3 and "Amount".
                                                ParaValue = Replace(Replace(ParaValue, _
                                                    "@ColIndex", Grid.Col), "@ColName", """" & Grid.Cols(Grid.Col).Name & """")
                                                ParaValue = EasyWhere.GetSysVariableValue(ParaValue, True, Parameter.DataType)
                                            End If
                                        ElseIf Not Parameters Is Nothing AndAlso Parameters.IndexOf(ParaValue) >= 0 Then
                                            ParaValue = Parameters(ParaValue).InputValue
                                        ElseIf Microsoft.VisualBasic.Left(ParaValue, 1) = "[" AndAlso Microsoft.VisualBasic.Right(ParaValue, 1) = "]" Then
                                            ParaValue = Mid(ParaValue, 2, Len(ParaValue) - 2)
                                            If ParaValue = "" Then
                                                ParaValue = Grid.Cols(Grid.Col).DB_AttachFilter
                                            Else
                                                If InStr(ParaValue, ",") > 0 Then
                                                    sRC = Trim(GetSubString(ParaValue, ",", 1))
                                                    If sRC = "" Then
                                                        sRC = Grid.Row
                                                    Else
                                                        sRC = CInt(Val(sRC))
                                                    End If
                                                    Field = Trim(GetSubString(ParaValue, ",", 2))
                                                Else
                                                    sRC = Grid.Row
                                                    Field = ParaValue
                                                End If
                                                ' When the row lies outside the grid, none of the
                                                ' branches below runs and the inner text itself
                                                ' stays as the value.
                                                If sRC >= 0 And sRC < Grid.Rows.Count Then
                                                    If Grid.Cols.IndexOf(Field, True) >= 0 Then
                                                        ParaValue = Grid.Item(sRC, Field)
                                                    ElseIf Not Parameters Is Nothing AndAlso Parameters.IndexOf(ParaValue) >= 0 Then
                                                        ParaValue = Parameters(ParaValue).InputValue
                                                    Else
                                                        MsgBox("没有定义的表格列：" & Field & "，请修改关联设置！", MsgBoxStyle.Exclamation, "提示")
                                                        ParaValue = ""
                                                    End If
                                                End If
                                            End If
                                        ElseIf Microsoft.VisualBasic.Left(ParaValue, 1) = "{" AndAlso Microsoft.VisualBasic.Right(ParaValue, 1) = "}" Then
                                            ParaValue = Mid(ParaValue, 2, Len(ParaValue) - 2)
                                            ParaValue = SetRelReportInitFilter(ParaValue, Parameters, Grid)
                                            ParaValue = Replace(Replace(ParaValue, _
                                                "@ColIndex", Grid.Col), "@ColName", """" & Grid.Cols(Grid.Col).Name & """")
                                            ParaValue = EasyWhere.GetSysVariableValue(ParaValue, True, Parameter.DataType)
                                            If Not Parameter.DataType = FieldType.Date Then
                                                ParaValue = EasyFC.Evaluate(ParaValue)
                                            End If
                                        Else
                                            ParaValue = SetRelReportInitFilter(ParaValue, Parameters, Grid)
                                            ParaValue = Replace(Replace(ParaValue, _
                                                "@ColIndex", Grid.Col), "@ColName", """" & Grid.Cols(Grid.Col).Name & """")
                                            ParaValue = EasyWhere.GetSysVariableValue(ParaValue, True, Parameter.DataType)
                                        End If
                                        ' s only gathers the resolved values so the end can tell
                                        ' whether anything was handed over; it is compared with ""
                                        ' and not used as SQL.
                                        s = s & ParaValue

                                        ' The field row for this parameter says how the value maps
                                        ' to a stored value and display text. Without it, the
                                        ' value still counts toward s, but the parameter is left
                                        ' as SetInitParameter set it and adds no filter condition.
                                        ParaRow = CnnMain.GetSingleRow("Select FOperator,FSourceString,FFilterField,FSrcField,FDisplayField from t_r_sql_para_field " & _
                                            "Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & QueryType & " And FParaName='" & Replace(ParaName, "'", "''") & "'")
                                        If Not ParaRow Is Nothing Then
                                            Select Case Parameter.DataType
                                                Case FieldType.Date
                                                    ' Date text containing a space or a comma is parsed
                                                    ' and rewritten as yyyy-MM-dd HH:mm:ss, and a
                                                    ' midnight time is then cut off, leaving the first
                                                    ' 10 characters. A value with neither is kept as it
                                                    ' is.
                                                    If InStr(ParaValue, " ") > 0 OrElse InStr(ParaValue, ",") > 0 Then
                                                        ParaValue = Format(CDate(ParaValue), "yyyy-MM-dd HH:mm:ss")
                                                        If Microsoft.VisualBasic.Right(ParaValue, 8) = "00:00:00" Then
                                                            ParaValue = Microsoft.VisualBasic.Left(ParaValue, 10)
                                                        End If
                                                    End If
                                            End Select
                                            If Trim(ParaRow("FSourceString")) = "" Then
                                                Parameter.InputValue = ParaValue
                                                Parameter.Value = ParaValue
                                                Parameter.Descript = ParaValue
                                            Else
                                                ' A "LIST:" source is a set of items split by "|".
                                                ' When the first item has two ";" parts, the items
                                                ' are read as "value;text" pairs and the given text
                                                ' is matched against the second part. E.g. with
                                                ' "LIST:1;Yes|0;No" and the value "No", Value
                                                ' becomes "0" while InputValue and Descript stay
                                                ' "No". With no match, all three keep the given
                                                ' text.
                                                If UCase(Microsoft.VisualBasic.Left(Trim(ParaRow("FSourceString")), 5)) = "LIST:" Then
                                                    If GetSubStringN(GetSubString(Mid(Trim(ParaRow("FSourceString")), 6), "|", 1), ";") = 2 Then
                                                        Parameter.InputValue = ParaValue
                                                        Parameter.Value = Parameter.InputValue
                                                        Parameter.Descript = Parameter.InputValue
                                                        Temp = Mid(Trim(ParaRow("FSourceString")), 6)
                                                        For k = 1 To GetSubStringN(Temp, "|")
                                                            ChkStr = GetSubString(Temp, "|", k)
                                                            If GetSubString(ChkStr, ";", 2) = Parameter.InputValue Then
                                                                Parameter.Value = GetSubString(ChkStr, ";", 1)
                                                                Exit For
                                                            End If
                                                        Next
                                                    Else
                                                        Parameter.InputValue = ParaValue
                                                        Parameter.Value = Parameter.InputValue
                                                        Parameter.Descript = Parameter.InputValue
                                                    End If
                                                Else
                                                    ' Any other source is SQL. The text from the last "
                                                    ' ORDER " on is dropped so it can be wrapped as a
                                                    ' derived table and filtered on FFilterField.
                                                    If InStrRev(UCase(ParaRow("FSourceString")), " ORDER ") <> 0 Then
                                                        SrcSQL = Microsoft.VisualBasic.Left(ParaRow("FSourceString"), InStrRev(UCase(ParaRow("FSourceString")), " ORDER "))
                                                    Else
                                                        SrcSQL = ParaRow("FSourceString")
                                                    End If
                                                    Parameter.InputValue = ParaValue
                                                    ' Without "包括" in the operator, the value is a
                                                    ' single key. The matching source row gives Value
                                                    ' from FSrcField, and Descript is built from
                                                    ' FDisplayField, whose "+"-separated parts are
                                                    ' column values when they name a column and literal
                                                    ' text otherwise. E.g. "FNumber+-+FName" gives
                                                    ' "01-Cash" for a row with those values. No matching
                                                    ' row leaves Value and Descript unchanged.
                                                    If InStr(ParaRow("FOperator"), "包括") = 0 Then
                                                        SrcSQL = "select a.* from (" & SrcSQL & ") a Where " & ParaRow("FFilterField") & "='" & Replace(Parameter.InputValue, "'", "''") & "'"
                                                        SrcRow = CnnMain.GetSingleRow(SrcSQL)
                                                        If Not SrcRow Is Nothing Then
                                                            Parameter.Value = SrcRow.Item(ParaRow("FSrcField"))
                                                            AData = Split(ParaRow("FDisplayField"), "+")
                                                            sAddDisp = ""
                                                            For m = 0 To AData.Length - 1
                                                                If Trim(AData(m)) <> "" AndAlso SrcRow.Table.Columns.IndexOf(AData(m)) >= 0 Then
                                                                    sAddDisp = sAddDisp & SrcRow.Item(AData(m))
                                                                Else
                                                                    sAddDisp = sAddDisp & AData(m)
                                                                End If
                                                            Next
                                                            Parameter.Descript = sAddDisp
                                                        End If
                                                    Else
                                                        ' The list replaces the default the parameter was given, so it starts empty.
                                                        Parameter.Value = ""
                                                        Parameter.Descript = ""
                                                        ' With "包括" the input is a comma list. Each item is
                                                        ' looked up on its own, and the found values and
                                                        ' descriptions are joined with commas; for "A,B"
                                                        ' where only A matches, Value holds A's source value
                                                        ' alone.
                                                        For m = 1 To GetSubStringN(Parameter.InputValue, ",")
                                                            TempSQL = "select a.* from (" & SrcSQL & ") a Where " & _
                                                                ParaRow("FFilterField") & "='" & Replace(GetSubString(Parameter.InputValue, ",", m), "'", "''") & "'"
                                                            ARow = CnnMain.GetSingleRow(TempSQL)
                                                            If Not ARow Is Nothing Then
                                                                Parameter.Value = Parameter.Value & IIf(Parameter.Value <> "", ",", "") & ARow.Item(ParaRow("FSrcField"))
                                                                AData = Split(ParaRow("FDisplayField"), "+")
                                                                sAddDisp = ""
                                                                For m1 = 0 To AData.Length - 1
                                                                    If Trim(AData(m1)) <> "" AndAlso ARow.Table.Columns.IndexOf(AData(m1)) >= 0 Then
                                                                        sAddDisp = sAddDisp & ARow.Item(AData(m1))
                                                                    Else
                                                                        sAddDisp = sAddDisp & AData(m1)
                                                                    End If
                                                                Next
                                                                Parameter.Descript = Parameter.Descript & IIf(Not Parameter.Descript = "", ",", "") & sAddDisp
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                            ' Parameters whose names don't start with "@" and
                                            ' whose Value is not empty also become a condition
                                            ' "name operator mark value mark", joined to the
                                            ' others with " And ". Quotes in the value are doubled
                                            ' when the mark is a single quote.
                                            If Microsoft.VisualBasic.Left(ParaName, 1) <> "@" AndAlso CStr(Parameter.Value) <> "" Then
                                                sMark = GetMark(Parameter.DataType)
                                                Dim sFilterValue As String = CStr(Parameter.Value)
                                                If sMark = "'" Then sFilterValue = Replace(sFilterValue, "'", "''")
                                                sFilter = sFilter & IIf(Not sFilter = "", " And ", "") & ParaName & GetOperater(Parameter.Operator) & sMark & sFilterValue & sMark
                                            End If
                                        End If
                                    ElseIf Not RelParas(i).MustInput Then
                                        '处理日期范围的查询条件的问题
                                        If RelParas(i).DataType = FieldType.Date AndAlso ParaName.Substring(0, 1) <> "@" AndAlso j - 1 < RelParas.Count Then
                                            ' For a date parameter, the one cleared is the
                                            ' parameter at this entry's position in RelParas (j -
                                            ' 1) rather than the one found by name. Here the order
                                            ' of the FToParas entries is expected to match the
                                            ' target's parameter order.
                                            i = j - 1
                                        End If

                                        ' An empty value clears an optional parameter: numeric
                                        ' ones get Value 0, all others an empty string, and input
                                        ' and description are emptied. A required parameter given
                                        ' no value is left as SetInitParameter set it.
                                        With RelParas(i)
                                            Select Case .DataType
                                                Case FieldType.Numeric
                                                    .Value = 0
                                                    .InputValue = ""
                                                    .Descript = ""
                                                Case FieldType.Date
                                                    .Value = ""
                                                    .InputValue = ""
                                                    .Descript = ""
                                                Case Else
                                                    .Value = ""
                                                    .InputValue = ""
                                                    .Descript = ""
                                            End Select
                                        End With
                                    End If
                                End If
                            Next
                            ' All collected conditions go in as one value; a target without
                            ' @CustomFilter gets no condition text.
                            If RelParas.IndexOf("@CustomFilter") >= 0 Then
                                RelParas("@CustomFilter").Value = sFilter
                            End If
                        End If
                    End If
                    SQL = Row("FToFilterSQL")
                    sFilterDescribe = Row("FToFilterDesc")
                    If SQL <> "" Then
                        ' In the filter SQL, @ColName goes in single quotes as a SQL string,
                        ' unlike the double quotes used in parameter values. AttachFilterSQL is
                        ' handed to SetRelReportInitFilter as well.
                        SQL = Replace(Replace(SQL, "@ColIndex", Grid.Col), "@ColName", "'" & Grid.Cols(Grid.Col).Name & "'")
                        SQL = SetRelReportInitFilter(SQL, Parameters, Grid, AttachFilterSQL)
                        s = s & SQL
                    End If
                    ' The description is filled in the same way, but AttachFilterDescribe is
                    ' passed only when this report has no parameters.
                    If sFilterDescribe <> "" Then sFilterDescribe = SetRelReportInitFilter(sFilterDescribe, Parameters, Grid, IIf(Parameters Is Nothing, AttachFilterDescribe, ""), True)

                    ' A window position kept for this pair of reports is read as
                    ' "x,y,width,height". Anything other than four parts leaves v Nothing;
                    ' non-numeric parts throw and end in the message below.
                    BoundStr = Split(EasyUser.ReadLocalValue("EasyReport." & ReportID & ".Report." & RelReportID & ".Bound", ""), ",")
                    If BoundStr.Length = 4 Then
                        initBound = New System.Drawing.Rectangle(BoundStr(0), BoundStr(1), BoundStr(2), BoundStr(3))
                        v = initBound
                    End If

                    ' If anything was resolved, the target opens with this filter and these
                    ' parameters and skips its own filter dialog; otherwise it opens with none of
                    ' them.
                    If s <> "" Then
                        '查询功能中使用的查询条件
                        RelReportCommand.UserData = ShowReport(RelReportID, FormShowConstants.vbModeless, RetrieveAfterOpenEnum.NotShowFilterDialog, , , SQL, sFilterDescribe, RelParas, , , , , v, Me)
                    Else
                        RelReportCommand.UserData = ShowReport(RelReportID, FormShowConstants.vbModeless, RetrieveAfterOpenEnum.None, , , , , , , , , , v, Me)
                    End If
                ElseIf Row("FToParas") = "" And Row("FToFilterSQL") = "" Then

                    BoundStr = Split(EasyUser.ReadLocalValue("EasyReport." & ReportID & ".Report." & RelReportID & ".Bound", ""), ",")
                    If BoundStr.Length = 4 Then
                        initBound = New System.Drawing.Rectangle(BoundStr(0), BoundStr(1), BoundStr(2), BoundStr(3))
                        v = initBound
                    End If

                    RelReportCommand.UserData = ShowReport(RelReportID, FormShowConstants.vbModeless, RetrieveAfterOpenEnum.None, , , , , , , , , , v, Me)
                End If

                ' UserData holds the new form for the reuse check at the top, and RelFormClosed is
                ' hooked to that form's FormClosed event.
                If Not RelReportCommand.UserData Is Nothing Then
                    AddHandler CType(RelReportCommand.UserData, Form).FormClosed, AddressOf RelFormClosed
                End If
            Catch ex As Exception
                ' Errors from any step above, such as a date that won't parse or a failing lookup
                ' query, end here as a message box and the call returns.
                MsgBox("打开关联报表出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            End Try

        End If
    End Sub
#End Region

#End Region


End Class
