Imports Easy.Win.Input

Partial Module ModDW
    Public Function GetBaseItemExpressionValue(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal Row As Integer, ByVal Expression As String) As Object
        If Left(Expression, 4) <> "@DB:" Then
            Expression = ModFunctionLibs.EasyWhere.SetSysPara(Expression)
            Dim strTmp As String, Start As Integer, Stop1 As Integer, ColIndex As Integer, IsTop As Integer
            Dim strInfo As String, obj As Object, i As Integer, strValue As String

            ' Footer values are spliced in without quotes, so they must read as valid expression
            ' text. IsTop = 1 selects Footer1Value; any other value selects Footer2Value.
            Start = InStr(LCase(Expression), "gridfooter")
            Do While Start > 0
                obj = GetGridInExpression(dw, Expression, strTmp, Start, ColIndex, IsTop)
                If Not obj Is Nothing Then
                    If IsTop = 1 Then
                        strInfo = obj.Cols(ColIndex).Footer1Value
                    Else
                        strInfo = obj.Cols(ColIndex).Footer2Value
                    End If
                    Expression = Left(Expression, Start - 1) & strInfo & Mid(Expression, Start + Len(strTmp))
                    ' Moving Start past the inserted value keeps the next search from matching
                    ' inside it.
                    Start = Start + Len(strInfo)
                End If
                Start = InStr(Start + 1, LCase(Expression), "gridfooter")
            Loop

            ' Unlike the footer search, this search is not lowercased first.
            Start = InStr(Expression, "Row.")
            Do While Start > 0
                ' "Row." only counts at the start or right after one of the delimiters + & - * / (
                ' ) = < > comma or space. In "a*Row.Qty" the "*" qualifies, while "MyRow.Qty" is
                ' skipped.
                If Start > 1 AndAlso InStr(1, "+&-*/()=<>, ", Mid(Expression, Start - 1, 1)) = 0 Then
                    Start = InStr(Start + 1, Expression, "Row.")
                    Continue Do
                End If
                ' The column name runs to the next delimiter. If none follows, the loop ends with
                ' i = Len + 1 and the name takes the rest of the text. For "Row.Qty>0", i stops at
                ' 8 on ">", and Mid(…, 5, 3) yields "Qty".
                For i = Start + 4 To Len(Expression)
                    If InStr(1, "+&-*/()=<>, ", Mid(Expression, i, 1)) > 0 Then Exit For
                Next i
                strTmp = Mid(Expression, Start + 4, i - Start - 4)
                ' A name that is not a column of Grid is left in the text unchanged.
                If Grid.Cols.IndexOf(strTmp, False) >= 0 Then
                    ' Numeric columns are inserted bare. Every other type is wrapped in double
                    ' quotes around the ExprEncode'd text.
                    Select Case Grid.Cols(strTmp).FieldType
                        Case EasyGrid.Column.FieldTypeEnum.Numeric, EasyGrid.Column.FieldTypeEnum.Numeric
                            strInfo = ""
                        Case Else
                            strInfo = """"
                    End Select
                    ' Appending "" turns an empty cell into an empty string, so a numeric column
                    ' with no value leaves nothing between its neighbours.
                    Expression = (Left(Expression, Start - 1) & strInfo) & EasyFC.ExprEncode(Grid.Item(Row, strTmp, EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "") & strInfo & Mid(Expression, i)
                End If
                Start = InStr(Start + 1, Expression, "Row.")
            Loop

            ' Header fields are resolved exactly as in the two-argument overload, after all row
            ' references are gone.
            Start = 1
            obj = GetBaseItemInExpression(dw, Expression, strTmp, Start)
            Do While Not obj Is Nothing
                Select Case obj.DataType
                    Case EasyComboBox.FieldTypeEnum.Numeric, EasyComboBox.FieldTypeEnum.Numeric
                        strInfo = obj.Value
                    Case EasyComboBox.FieldTypeEnum.Date
                        If obj.Value <> Nothing Then
                            strInfo = "CDate(""" & obj.Value & """)"
                        Else
                            strInfo = """"""
                        End If

                    Case Else
                        strInfo = """" & EasyFC.ExprEncode(obj.Value) & """"
                End Select
                Expression = Left(Expression, Start - 1) & strInfo & Mid(Expression, Start + Len(strTmp))
                ' The extra 1 starts the next search beyond the inserted literal, so a field's
                ' value is never read as another reference.
                Start = Start + Len(strInfo) + 1
                obj = Nothing
                obj = GetBaseItemInExpression(dw, Expression, strTmp, Start)
            Loop

            Return EasyFC.Evaluate(Expression)
        Else
            ' Drops "@DB:"; the remainder is a database function call or a select statement.
            Expression = Mid(Expression, 5)
            Dim strField As String
            Dim start2 As Integer, stop2 As Integer, Comps As Object, strValue As String
            Dim SourceID As Integer, cnnCurr As EasyDBConnection = Nothing

            ' An optional "$code$" prefix picks another system's database through t_DBSource. Here
            ' the code is passed through SQLEncode before it goes into the lookup.
            If Left(Expression, 1) = "$" AndAlso InStr(2, Expression, "$") >= 2 Then
                SourceID = ModMain.CnnMain.GetSingleValue("Select FSystemID from t_DBSource Where FSystemCode='" & EasyFC.SQLEncode(Mid(Expression, 2, InStr(2, Expression, "$") - 2)) & "'")
                Expression = Mid(Expression, InStr(2, Expression, "$") + 1)
            End If
            Expression = ModFunctionLibs.EasyWhere.SetSysPara(Expression)

            ' Only header fields are accepted inside brackets. Any name that BaseItemEditor cannot
            ' find shows a message and returns Nothing, so no SQL runs.
            start2 = InStr(Expression, "[")
            If start2 > 0 Then
                Do While start2 > 0
                    If start2 > 0 Then
                        stop2 = InStr(start2 + 1, Expression, "]")
                        If stop2 > 0 Then
                            strField = Mid(Expression, start2 + 1, stop2 - start2 - 1)
                            Comps = BaseItemEditor(dw, strField)
                            If Not Comps Is Nothing Then
                                Dim Free As String = EasyFC.GetMark(Comps.DataType)
                                ' With no quote mark for the type, a non-empty non-numeric value
                                ' is still single-quoted. "abc" becomes 'abc', while "12" stays
                                ' 12.
                                If Free = "" Then
                                    strValue = Comps.Value
                                    If strValue <> "" AndAlso Not IsNumeric(strValue) Then
                                        strValue = "'" & EasyFC.SQLEncode(strValue) & "'"
                                    End If
                                Else
                                    strValue = EasyFC.SQLEncode(Comps.Value)
                                End If
                                Expression = Left(Expression, start2 - 1) & Free & strValue & Free & Mid(Expression, stop2 + 1)
                            Else
                                MsgBox("计算表达式内无效的字段对象：[" & strField & "]！", MsgBoxStyle.Exclamation)
                                Exit Function
                            End If
                        End If
                    End If
                    ' The next "[" is sought after the inserted value. A "[" with no closing "]"
                    ' is left as it is.
                    start2 = InStr(start2 + Len(strValue) + 1, Expression, "[")
                Loop
            End If

            Dim sql As String
            sql = Expression
            ' A bare call such as "C_GetDW(1)" is turned into "Select dbo.C_GetDW(1)".
            If LCase(Left(sql, 7)) <> "select " Then
                sql = "Select dbo." & sql
            End If
            ' SourceID stays 0 when there is no prefix, and the shared main connection is used.
            If SourceID = 0 Then
                cnnCurr = ModMain.CnnMain
            Else
                cnnCurr = ModFunctionLibs.EasyUser.BuildSrcConnection(ModMain.CnnMain, SourceID)
            End If
            Dim Return1 As Object
            Return1 = cnnCurr.GetSingleValue(sql)
            ' Only a connection built for another source is closed and disposed; CnnMain stays
            ' open for other callers.
            If Not ((cnnCurr Is ModMain.CnnMain)) Then
                cnnCurr.Close()
                cnnCurr.Dispose()
                cnnCurr = Nothing
            End If
            Return Return1
        End If
    End Function

    ''' <summary>
    ''' Recomputes dependents after a footer of GridName changes, matching GridName against a grid's
    ''' UpdateTableName or Name without regard to case. Col limits the refresh to one footer column;
    ''' a negative Col means any column. Editor controls get new values from their DB_Expression,
    ''' and grid columns get rebuilt expressions from DB_FilterAttachFilter.
    ''' </summary>
    Public Sub ExeExpressionForGridFooter(ByVal dw As DataWindow, ByVal GridName As String, ByVal Col As Integer)
        Dim Start As Integer, Stop1 As Integer, ColIndex As Integer, IsTop As Integer, strInfo As String
        Dim i As Integer, IsTransfer As Boolean, strValue As String, obj As Object
        Dim strTmp As String, FooterColIndex As Integer, strFooter As String

        For Each obj In dw.ControlsX
            If TypeOf obj Is EasyTextBox OrElse TypeOf obj Is EasyComboBox OrElse TypeOf obj Is EasyDatePicker OrElse TypeOf obj Is EasyCheckBox OrElse TypeOf obj Is EasyRadioButton OrElse TypeOf obj Is EasyNumericBox Then
                If obj.DB_Expression <> "" Then
                    ' Non-"@DB:" expressions are scanned for every gridfooter reference, and each
                    ' one pointing at the changed grid and column triggers a full re-evaluation.
                    If Left(obj.DB_Expression, 4) <> "@DB:" Then
                        Start = InStr(LCase(obj.DB_Expression), "gridfooter")
                        If Start > 0 Then
                            Dim target As EasyGrid
                            target = GetGridInExpression(dw, obj.DB_Expression, strInfo, Start, ColIndex, 1)
                            If Not target Is Nothing Then
                                Do While Not target Is Nothing
                                    If LCase(GridName) = LCase(target.UpdateTableName) OrElse LCase(GridName) = LCase(target.Name) Then
                                        If Col >= 0 Then
                                            If Col = ColIndex Then
                                                ' For a combo box, GetBaseItemSourceString is called
                                                ' on the control before its value is assigned.
                                                If TypeOf obj Is EasyComboBox Then dw.GetBaseItemSourceString(obj)
                                                obj.Value = GetBaseItemExpressionValue(dw, obj.DB_Expression)
                                            End If
                                        Else
                                            If TypeOf obj Is EasyComboBox Then dw.GetBaseItemSourceString(obj)
                                            obj.Value = GetBaseItemExpressionValue(dw, obj.DB_Expression)
                                        End If
                                    End If
                                    ' The scan goes on after each match. A control that names the
                                    ' changed footer several times is re-evaluated once per
                                    ' matching reference.
                                    Start = Start + Len(strInfo) + 1
                                    target = GetGridInExpression(dw, obj.DB_Expression, Nothing, Start, ColIndex, 1)
                                Loop
                            End If
                        End If
                    Else
                        ' "@DB:" expressions are refreshed only for a specific column, and only
                        ' when they contain the literal "[Grid.Field]". For GridName "Detail" and
                        ' a column whose FieldName is "Qty", that is "[Detail.Qty]". A negative
                        ' Col skips them.
                        If Col >= 0 Then
                            If InStr(obj.DB_Expression, "[" & GridName & "." & dw.Grid(GridName).Cols(Col).FieldName & "]") > 0 Then
                                obj.Value = GetBaseItemExpressionValue(dw, obj.DB_Expression)
                            End If
                        End If
                    End If
                End If
            ElseIf TypeOf obj Is EasyGrid Then
                ' Each column's DB_FilterAttachFilter gets its footer references replaced by
                ' current values. IsTransfer records whether any of those footers belongs to the
                ' changed grid and column.
                Dim target As EasyGrid
                For i = 0 To obj.Cols.Count - 1
                    strValue = obj.Cols(i).DB_FilterAttachFilter
                    If strValue <> "" Then
                        strValue = ModFunctionLibs.EasyWhere.SetSysPara(strValue)
                        Start = InStr(LCase(strValue), "gridfooter")
                        If Start > 0 Then
                            IsTransfer = False
                            Do While Start > 0
                                target = GetGridInExpression(dw, strValue, strTmp, Start, FooterColIndex, IsTop)
                                If Not target Is Nothing Then
                                    If IsTop = 1 Then
                                        strFooter = target.Cols(FooterColIndex).Footer1Value
                                    Else
                                        strFooter = target.Cols(FooterColIndex).Footer2Value
                                    End If
                                    strValue = Left(strValue, Start - 1) & strFooter & Mid(strValue, Start + Len(strTmp))
                                    If LCase(GridName) = LCase(target.UpdateTableName) OrElse LCase(GridName) = LCase(target.Name) Then
                                        If Col >= 0 Then
                                            If Col = FooterColIndex Then IsTransfer = True
                                        Else
                                            IsTransfer = True
                                        End If
                                    End If
                                    Start = Start + Len(strFooter)
                                End If
                                Start = InStr(Start + 1, LCase(strValue), "gridfooter")
                            Loop

                            ' Only when a relevant footer was found are bracketed header fields
                            ' filled in and the column's expression replaced.
                            If IsTransfer Then
                                Start = InStr(strValue, "[")
                                Dim strFieldX As String
                                If Start > 0 Then
                                    Dim start2 As Integer, stop2 As Integer, strValue2 As String
                                    Do While Start > 0
                                        strValue2 = ""

                                        If Start > 0 Then
                                            stop2 = InStr(Start + 1, strValue, "]")
                                            If stop2 > 0 Then
                                                strFieldX = Mid(strValue, Start + 1, stop2 - Start - 1)
                                                ' BaseItemValue is inserted without quotes. An empty
                                                ' result removes the reference entirely.
                                                strValue2 = BaseItemValue(dw, strFieldX)
                                                strValue = Left(strValue, Start - 1) & strValue2 & Mid(strValue, stop2 + 1)
                                            End If
                                        End If
                                        Start = InStr(Start + Len(strValue2) + 1, strValue, "[")
                                    Loop
                                End If
                                ' The built text becomes the column's Expression, and
                                ' ReCalculate(i) applies it to that column.
                                obj.Cols(i).Expression = strValue
                                obj.ReCalculate(i)
                            End If
                        End If
                    End If
                Next i
            End If
        Next obj
    End Sub
End Module
