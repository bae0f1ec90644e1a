' Turns stored values and template text into printable strings for office-document output, and
' checks whether a named Excel sheet exists. SetCellTextForGrid walks each bracketed placeholder
' in a cell's template text and resolves it from a grid row, a parameter collection or a system
' variable. When the placeholder matches the format row's source field, the value is passed
' through GetFormatedText. If that row carries an expression, the expression first has its
' parameters substituted by SetPara. The Excel application, worksheet and range fields are
' module-level state held across calls.
#Region "Imports"
Imports System.Data
Imports system.IO
Imports Easy.Win.EasyUser
Imports System.Drawing.Color
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports office = Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Easy.Win.EasyBase
Imports Easy.Win.Fc
Imports Easy.Win.EasyReport
#End Region
Partial Module ModOffic
#Region "全局变量"
    Private tmpPath As String 'Excel 打印用的临时文件路径
    Private drFile As DataRow '当前单据打印的格式文件
    Private dtOut1, dtOut2 As DataTable '传出到report 设置中的DataTable

    Private ExcelApp As Microsoft.Office.Interop.Excel.Application
    Private Sheet As Microsoft.Office.Interop.Excel.Worksheet
    Private RestoreOldFile As Boolean

    Private SheetUsedRange, UsedBottomRange As Microsoft.Office.Interop.Excel.Range
    Private Offset_Row As Integer
#End Region
    ''' <summary>
    ''' Builds display text from a value, a format keyword or pattern, and a field type; the special
    ''' keywords produce spaced cheque amounts, Chinese numerals and spelled-out amounts.
    ''' </summary>
    Private Function GetFormatedText(ByVal Value As Object, ByVal Format As String, ByVal DataType As EasyFC.FieldType) As String
        ' DBNull becomes "" for string and date fields and 0 for numeric ones, so the formatting
        ' calls below never receive DBNull for those types.
        If IsDBNull(Value) Then
            Select Case DataType
                Case FieldType.String, FieldType.String, FieldType.Date
                    Value = ""
                Case FieldType.Numeric, FieldType.Numeric
                    Value = 0
            End Select
        End If
        Select Case Format
            Case ""
                GetFormatedText = CStr(Value)
            ' Puts one space between every character, so "12345.00" becomes "1 2 3 4 5 . 0 0".
            Case "支票金额"
                Dim i As Integer
                Value = Trim(CStr(Value))
                For i = 1 To Len(Value)
                    GetFormatedText = GetFormatedText & IIf(GetFormatedText <> "", " ", "") & Mid(CStr(Value), i, 1)
                Next
                ' The "¥ " prefix is added only when the trimmed value is shorter than 11
                ' characters.
                If Len(Value) < 11 Then GetFormatedText = "¥ " & GetFormatedText
            Case "支票日期"
                ' Values above 31 go to ToChineseNumeric and 10 to 31 go to ToChineseNumber;
                ' single digits are zero-padded first, so 5 is passed on as "05".
                If Val(Value) > 31 Then
                    GetFormatedText = ToChineseNumeric(Value)
                ElseIf Val(Value) > 9 Then
                    GetFormatedText = ToChineseNumber(CDbl(Value))
                Else
                    GetFormatedText = ToChineseNumeric("0" & CInt(Val(Value)))
                End If
            Case Else
                If DataType = FieldType.Numeric Then
                    If Left(Format, 4) = "中文金额" Then
                        ' A pattern in parentheses rounds the value first: "中文金额(0.00)" has ")" at
                        ' index 9, so Substring(5, 4) yields "0.00".
                        If InStr(5, Format, "(") > 0 Then
                            Format = Format.Substring(5, Format.IndexOf(")") - 5)
                            Value = Val(Strings.Format(Value, Format))
                        Else
                            Value = Val(Value)
                        End If
                        GetFormatedText = ToRMB(Value, False)
                    ElseIf Left(Format, 4) = "中文数字" Then
                        If InStr(5, Format, "(") > 0 Then
                            Format = Format.Substring(5, Format.IndexOf(")") - 5)
                            Value = Val(Strings.Format(Value, Format))
                        Else
                            Value = Val(Value)
                        End If
                        GetFormatedText = ToChineseNumber(Value)
                    Else
                        GetFormatedText = Strings.Format(Val(Value), Format)
                        ' With a pattern ending in "%" and containing no "0", a result that is
                        ' only "%" is blanked rather than printed as a bare percent sign.
                        If Right(Format, 1) = "%" Then
                            If InStr(Format, "0") = 0 AndAlso GetFormatedText = "%" Then
                                GetFormatedText = ""
                            End If
                        End If
                    End If
                ElseIf DataType = FieldType.String Then
                    If Format = "中文数字" Then
                        GetFormatedText = EasyFC.ToChineseNumeric(Value)
                    Else
                        GetFormatedText = CStr(Value)
                    End If
                ElseIf DataType = FieldType.Date Then
                    If IsDate(Value) Then
                        Dim p As Short, strPart As String
                        Dim ct As C1.Win.C1Input.C1DateEdit
                        ' A first word of "English" or "英语" means the rest of the format is a
                        ' custom pattern rendered through a date-edit control with the culture set
                        ' below; any other date format goes straight to Strings.Format.
                        p = InStr(Format, " ")
                        If p > 0 Then
                            strPart = Left(Format, p - 1)
                            If strPart = "English" OrElse strPart = "英语" Then
                                ct = New C1.Win.C1Input.C1DateEdit
                                ct.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
                                ct.Culture = &H2409
                                ct.CustomFormat = Mid(Format, p + 1)
                                ct.Value = Value
                                GetFormatedText = ct.Text
                                ' The control exists only to produce the text, so it is disposed
                                ' as soon as the text has been read.
                                ct.Dispose() : ct = Nothing
                            Else
                                GetFormatedText = Strings.Format(CDate(Value), Format)
                            End If
                        Else
                            GetFormatedText = Strings.Format(CDate(Value), Format)
                        End If
                    Else
                        GetFormatedText = CStr(Value)
                    End If
                Else
                    ' Types other than numeric, string and date keep their original value,
                    ' including DBNull, and use Strings.Format directly.
                    GetFormatedText = Strings.Format(Value, Format)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first digit in a cell name: "AB12" gives 3, so the
    ''' column letters are the first 2 characters. A name with no digit gives Len + 1.
    ''' </summary>
    Private Function GetRowAndColLocate(ByVal CellName As String) As Integer
        Dim i As Integer
        For i = 1 To Len(CellName)
            If IsNumeric(Mid(CellName, i, 1)) Then
                Exit For
            End If
        Next
        GetRowAndColLocate = i
    End Function

    Private Function SetPara(ByVal strSQL As String, ByVal Parameters As Easy.Win.EasyWhere.ParameterCollection) As String
        Dim chr As Char
        Dim m, i As Integer, s As String

        m = InStr(strSQL, "@")
        Do While m > 0
            ' A token runs from "@" up to the first quote, space, ")", comma, CR, comparison or
            ' arithmetic sign, or to the end of the string.
            For i = m To Len(strSQL)
                chr = Mid(strSQL, i, 1)
                If chr = "'" Or chr = " " Or chr = ")" Or chr = "," Or chr = vbCr Or chr = "=" Or chr = ">" Or chr = "<" Or chr = "+" Or chr = "-" Or chr = "*" Or chr = "/" Or chr = "%" Then Exit For
            Next
            ' Steps back onto the token's last character; when no delimiter is found the loop ends
            ' at Len + 1, so this lands on the final character.
            i = i - 1

            ' A lone "@" (i = m) is not treated as a token.
            If i > m Then
                s = Mid(strSQL, m, i - m + 1)
                If Parameters.IndexOf(s) >= 0 Then
                    Select Case LCase(s)
                        ' The filter parameters are inserted as raw SQL, and an empty filter
                        ' becomes "1=1" so a surrounding WHERE or AND stays valid.
                        Case "@basicfilter", "@customfilter"
                            If Parameters(s).Value = "" Then
                                strSQL = Left(strSQL, m - 1) & "1=1" & Mid(strSQL, i + 1)
                            Else
                                strSQL = Left(strSQL, m - 1) & Parameters(s).Value & Mid(strSQL, i + 1)
                            End If
                        Case Else
                            ' A name starting with "@@" is inserted verbatim without quoting.
                            If Left(s, 2) = "@@" Then
                                strSQL = Left(strSQL, m - 1) & Parameters(s).Value & Mid(strSQL, i + 1)
                            Else
                                Select Case Parameters(s).DataType
                                    Case EasyFC.FieldType.String, EasyFC.FieldType.Date
                                        ' String and date values are quoted with embedded quotes
                                        ' doubled, so O'K becomes 'O''K'.
                                        strSQL = Left(strSQL, m - 1) & "'" & Replace(Parameters(s).Value & "", "'", "''") & "'" & Mid(strSQL, i + 1)
                                    Case EasyFC.FieldType.Numeric, EasyFC.FieldType.Numeric
                                        strSQL = Left(strSQL, m - 1) & Parameters(s).Value & Mid(strSQL, i + 1)
                                    Case EasyFC.FieldType.String
                                        strSQL = Left(strSQL, m - 1) & Parameters(s).Value & Mid(strSQL, i + 1)
                                End Select
                            End If

                    End Select
                End If
                ' The next search begins after the token's start, so the scan always moves forward
                ' even when a replacement is shorter than the token.
                m = InStr(m + 1, strSQL, "@")
            Else
                m = InStr(m + 1, strSQL, "@")
            End If
        Loop

        ' In the second pass, brackets hold either a parameter name or a 1-based index. An opening
        ' bracket without a closing one ends the pass.
        m = InStr(strSQL, "[")
        Do While m > 0
            i = InStr(m + 1, strSQL, "]")
            If i = 0 Then Exit Do
            s = Mid(strSQL, m + 1, i - m - 1)
            If s <> "" Then
                If Parameters.IndexOf(s) >= 0 Then
                    strSQL = Left(strSQL, m - 1) & Parameters(s).Value & Mid(strSQL, i + 1)
                ElseIf Trim(Str(Val(s))) = s Then
                    s = CStr(Val(s) - 1)
                    If CDbl(s) >= 0 AndAlso CDbl(s) < Parameters.Count Then
                        strSQL = Left(strSQL, m - 1) & Parameters(CInt(s)).Value & Mid(strSQL, i + 1)
                    End If
                End If
            End If
            m = InStr(m + 1, strSQL, "[")
        Loop

        Return strSQL
    End Function

    Private Function SetCellTextForGrid(ByVal Text As String, ByVal dr As DataRow, ByVal Paras As Easy.Win.EasyWhere.ParameterCollection, ByVal FilterDesc As String, ByVal SrcGrid As Easy.Win.EasyGrid, ByVal Row As Integer) As String
        Dim p, q As Integer, s As String, v As String, Match As Boolean
        p = InStr(Text, "[")
        Do While p > 0
            q = InStr(p + 1, Text, "]")
            If q > 0 Then
                v = ""
                s = Mid(Text, p + 1, q - p - 1)
                ' "[[name]]" is widened to include the outer closing bracket, so s becomes
                ' "[name]".
                If Left(s, 1) = "[" AndAlso Mid(Text, q + 1, 1) = "]" Then
                    q = q + 1
                    s = Mid(Text, p + 1, q - p - 1)
                End If
                ' Empty brackets take their source from the format row and always apply its
                ' expression and format.
                If s = "" Then
                    s = dr.Item("FSrcField")
                    Select Case LCase(s)
                        Case "@filterdesc"
                            v = FilterDesc
                        Case "@rowno"
                            v = GetFormatedText(Row, dr.Item("FFillExpress"), EasyFC.FieldType.Numeric)
                        Case Else
                            If Left(s, 1) = "@" Then
                                If Paras IsNot Nothing AndAlso Paras.IndexOf(s) >= 0 Then
                                    v = Paras.Item(s).Descript
                                Else
                                    v = ModMain.EasyWhere.GetSysVariableValue(s, True, EasyFC.FieldType.String)
                                End If
                            ElseIf Left(s, 1) = "[" Then
                                s = Mid(s, 2, Len(s) - 2)
                                If Paras IsNot Nothing AndAlso Paras.IndexOf(s) >= 0 Then
                                    v = Paras.Item(s).Descript
                                End If
                            Else
                                Dim val As Object
                                ' Without an expression the value comes from the grid column,
                                ' falling back to a system variable; with one, the expression is
                                ' parameter-substituted and evaluated against the row.
                                If dr.Item("FExpression") = "" Then
                                    If SrcGrid.Cols.IndexOf(s, False) >= 0 Then
                                        val = SrcGrid.Item(Row, s, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                    Else
                                        val = ModMain.EasyWhere.GetSysVariableValue(s, True, EasyFC.FieldType.String)
                                    End If
                                Else
                                    val = (SrcGrid.GetExpressionValue(SetPara(dr.Item("FExpression"), Paras), Row))
                                End If
                                v = GetFormatedText(val, dr.Item("FFillExpress"), dr.Item("FDataType"))
                            End If
                    End Select
                Else
                    Dim r As Integer
                    ' A qualifier is dropped, so "t.FName" is looked up as "FName".
                    r = InStr(s, ".")
                    If r > 0 Then s = Mid(s, r + 1)
                    ' Only the placeholder naming this format row's source field gets the row's
                    ' expression and FFillExpress formatting; other placeholders are inserted as
                    ' raw values.
                    Match = LCase(dr.Item("FSrcField")) = LCase(s)
                    Select Case LCase(s)
                        Case "@filterdesc"
                            v = FilterDesc
                        Case "@rowno"
                            If Match Then
                                v = GetFormatedText(Row, dr.Item("FFillExpress"), EasyFC.FieldType.Numeric)
                            Else
                                v = Row
                            End If
                        Case Else
                            If Left(s, 1) = "@" Then
                                If Paras IsNot Nothing AndAlso Paras.IndexOf(s) >= 0 Then
                                    v = Paras.Item(s).Descript
                                ElseIf Match Then
                                    v = GetFormatedText(ModMain.EasyWhere.GetSysVariableValue(s, True, EasyFC.FieldType.String), dr.Item("FFillExpress"), dr.Item("FDataType"))
                                Else
                                    v = ModMain.EasyWhere.GetSysVariableValue(s, True, EasyFC.FieldType.String)
                                End If
                            ElseIf Left(s, 1) = "[" Then
                                s = Mid(s, 2, Len(s) - 2)
                                If Paras IsNot Nothing AndAlso Paras.IndexOf(s) >= 0 Then
                                    v = Paras.Item(s).Descript
                                End If
                            ElseIf SrcGrid.Cols.IndexOf(s, False) >= 0 Then
                                If Match Then
                                    Dim val As Object
                                    If dr.Item("FExpression") = "" Then
                                        val = SrcGrid.Item(Row, s, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                    Else
                                        val = (SrcGrid.GetExpressionValue(SetPara(dr.Item("FExpression"), Paras), Row))
                                    End If
                                    v = GetFormatedText(val, dr.Item("FFillExpress"), dr.Item("FDataType"))
                                Else
                                    v = SrcGrid.Item(Row, s, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                End If
                            ElseIf Match Then
                                Dim val As Object
                                If dr.Item("FExpression") = "" Then
                                    val = ModMain.EasyWhere.GetSysVariableValue(s, True, EasyFC.FieldType.String)
                                Else
                                    val = (SrcGrid.GetExpressionValue(SetPara(dr.Item("FExpression"), Paras), Row))
                                End If
                                v = GetFormatedText(val, dr.Item("FFillExpress"), dr.Item("FDataType"))
                            Else
                                v = ModMain.EasyWhere.GetSysVariableValue(s, True, EasyFC.FieldType.String)
                            End If
                    End Select
                End If
                ' The placeholder, brackets included, is spliced out and replaced by the resolved
                ' value.
                Text = Left(Text, p - 1) & v & Mid(Text, q + 1)
                ' An empty value leaves the next character at p, so the search starts there.
                If v = "" Then p = p - 1
            End If
            p = InStr(p + 1, Text, "[")
        Loop
        Return Text
    End Function

    ''' <summary>
    ''' Takes the application as a parameter, which hides the module-level ExcelApp inside this
    ''' function.
    ''' </summary>
    Private Function SheetExists(ByVal ExcelApp As Microsoft.Office.Interop.Excel.Application, ByVal SheetName As String) As Boolean
        Try
            ' Looking up a missing sheet name throws rather than returning Nothing, so the empty
            ' Catch turns that into False.
            If ExcelApp.Sheets(SheetName) IsNot Nothing Then Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

End Module
