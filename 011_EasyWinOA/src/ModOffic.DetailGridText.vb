' Fills a text template for one row of a data-window grid by replacing each bracketed placeholder
' with a value looked up and formatted for that row. A placeholder may be empty, a bare field
' name, or a Table.Field pair. The configuration row supplies the source field, an optional
' expression, a fill format and a data type. Values come from the source grid, the data window's
' current data row, other grids of the data window (including column footers), or system
' variables, and are formatted through GetFormatedText.
Imports Easy.Win.EasyWhere
Imports Easy.Win.Input
Imports Easy.Win.FC
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Microsoft.Office.Interop

Partial Module ModOffic


#Region "自动生成模板"

    Private Function SetCellTextForDataWindowGrid( _
                                    ByVal Text As String, _
                                    ByVal dr As DataRow, _
                                    ByVal drSrc As DataRow, _
                                    ByVal dw As MiriBex.DataWindow, _
                                    ByVal SrcGrid As Win.EasyGrid, _
                                    ByVal Row As Integer _
                                    ) As String


        ' Positions are 1-based, as InStr and Mid use. For "Total: [Amount] units", startPos is 8,
        ' endPos is 15, and the name is Mid(Text, 9, 6) = "Amount".
        Dim endPos As Integer
        Dim startPos As Integer
        Dim fieldName As String
        startPos = InStr(Text, "[")
        Do While startPos > 0
            endPos = InStr(startPos + 1, Text, "]")
            ' A "[" with no later "]" is left in the text, and the scan moves on to the next "[".
            If endPos > 0 Then
                Dim cellText As String = ""
                fieldName = Mid(Text, startPos + 1, endPos - startPos - 1)
                ' Empty brackets take the value entirely from the configuration row. The row
                ' number (Row + 1, so it is 1-based) wins first; then the source field's column,
                ' or a system variable of that name if no column exists; an expression replaces
                ' both.
                If fieldName = "" Then
                    If LCase(dr("FSrcField")) = "@rowno" Then
                        cellText = GetFormatedText(Row + 1, dr("FFillExpress"), FieldType.Numeric)
                    Else
                        If dr("FExpression") = "" Then
                            Dim idx As Integer
                            Dim cellValue As Object
                            idx = SrcGrid.Cols.IndexOf(dr("FSrcField"))
                            If idx >= 0 Then cellValue = SrcGrid.Item(Row, idx) Else cellValue = ModMain.EasyWhere.GetSysVariableValue(dr("FSrcField"))
                            cellText = GetFormatedText(cellValue, dr("FFillExpress"), dr("FDataType"))
                        Else
                            Dim cellValue As Object = SrcGrid.GetExpressionValue(dr("FExpression"), Row)
                            cellText = GetFormatedText(cellValue, dr("FFillExpress"), dr("FDataType"))
                        End If

                    End If
                Else
                    Dim pos As Integer = InStr(fieldName, ".")
                    If pos = 0 Then
                        ' The row-number test looks at the configured source field, not at the
                        ' placeholder name, so any bare name yields the row number when FSrcField
                        ' is "@rowno".
                        If LCase(dr("FSrcField")) = "@rowno" Then
                            cellText = GetFormatedText(Row + 1, dr("FFillExpress"), FieldType.Numeric)
                        Else
                            Dim idx As Integer
                            idx = SrcGrid.Cols.IndexOf(fieldName)

                            If idx >= 0 Then
                                ' The configured expression and format apply only when the
                                ' placeholder names the configured source field
                                ' (case-insensitive); any other column is inserted as the raw cell
                                ' value.
                                If LCase(dr("FSrcField")) = LCase(fieldName) Then
                                    Dim cellValue As Object
                                    If dr("FExpression") = "" Then
                                        cellValue = SrcGrid.Item(Row, idx)
                                    Else
                                        cellValue = SrcGrid.GetExpressionValue(dr("FExpression"), Row)
                                    End If

                                    cellText = GetFormatedText(cellValue, dr("FFillExpress"), dr("FDataType"))
                                Else
                                    cellText = SrcGrid.Item(Row, idx)
                                End If
                            Else
                                '有可能是系统变量.
                                If LCase(dr("FSrcField")) = LCase(fieldName) Then
                                    Dim cellValue As Object
                                    If dr("FExpression") = "" Then
                                        cellValue = ModMain.EasyWhere.GetSysVariableValue(fieldName)
                                    Else
                                        cellValue = SrcGrid.GetExpressionValue(dr("FExpression"), Row)
                                    End If
                                    cellText = GetFormatedText(cellValue, dr("FFillExpress"), dr("FDataType"))
                                Else
                                    cellText = ModMain.EasyWhere.GetSysVariableValue(fieldName)
                                End If
                            End If
                        End If

                    Else
                        ' "Orders.Qty" gives pos 7, TableName "Orders" and fieldName "Qty".
                        Dim TableName As String = Strings.Left(fieldName, pos - 1)
                        fieldName = Mid(fieldName, pos + 1)
                        ' For the data window's update table, the value comes from drSrc. A null
                        ' becomes "", and a column missing from drSrc leaves the placeholder
                        ' empty.
                        If LCase(TableName) = LCase(dw.UpdateTableName) Then
                            '目的表就是数据集的表，则直接取数据集的字段值.
                            If drSrc.Table.Columns.IndexOf(fieldName) >= 0 Then cellText = IsNull(drSrc(fieldName), "")
                        Else
                            Dim grid As EasyGrid = dw.Grid(TableName)
                            Dim isSrcGrid As Boolean = False
                            ' isSrcGrid marks the configured field of the source grid itself. Only
                            ' then is the value read for this row and formatted; other grids give
                            ' raw values.
                            If grid Is SrcGrid Then
                                If LCase(dr("FSrcField")) = LCase(fieldName) Then
                                    '源控件的相同表相同字段,则需要顺序取值。
                                    isSrcGrid = True
                                End If
                            End If

                            ' An unknown table name gives no grid, and the placeholder becomes
                            ' empty.
                            If grid Is Nothing = False Then
                                ' The expressions footer1() and footer2() (in any letter case)
                                ' select that column's footer value instead of a cell value. If
                                ' the column does not exist, the placeholder becomes empty.
                                Select Case LCase(dr("FExpression"))
                                    Case "footer1()"
                                        If grid.Cols.IndexOf(fieldName) >= 0 Then
                                            If isSrcGrid Then
                                                cellText = GetFormatedText(grid.Cols(fieldName).Footer1Value, dr("FFillExpress"), dr("FDataType"))
                                            Else
                                                cellText = grid.Cols(fieldName).Footer1Value
                                            End If
                                        End If

                                    Case "footer2()"
                                        If grid.Cols.IndexOf(fieldName) >= 0 Then
                                            If isSrcGrid Then
                                                cellText = GetFormatedText(grid.Cols(fieldName).Footer2Value, dr("FFillExpress"), dr("FDataType"))
                                            Else
                                                cellText = grid.Cols(fieldName).Footer2Value
                                            End If
                                        End If
                                    Case Else
                                        If isSrcGrid Then
                                            Dim cellValue As Object
                                            If dr("FExpression") = "" Then
                                                If grid.Cols.IndexOf(fieldName) >= 0 Then
                                                    cellValue = grid.Item(Row, fieldName)
                                                Else
                                                    cellValue = ""
                                                End If

                                            Else
                                                cellValue = grid.GetExpressionValue(dr("FExpression"), Row)
                                            End If

                                            cellText = GetFormatedText(cellValue, dr("FFillExpress"), dr("FDataType"))
                                        Else
                                            ' Without the source-grid match, the row argument is
                                            ' omitted, so the grid's default row applies rather
                                            ' than Row.
                                            cellText = grid.Item(, fieldName)
                                        End If

                                End Select
                            End If
                        End If
                    End If
                End If
                ' The placeholder, brackets included, is replaced by its value; text before and
                ' after is kept unchanged.
                Text = Strings.Left(Text, startPos - 1) & cellText & Mid(Text, endPos + 1)
                ' An empty value leaves the next character at startPos, so the scan starts there.
                If cellText = "" Then startPos = startPos - 1
            End If
            ' The next search starts one character after startPos, so the scan continues from
            ' inside the inserted value.
            startPos = InStr(startPos + 1, Text, "[")
        Loop

        ' When no brackets remain, the text comes back with no placeholders replaced.
        Return Text
    End Function

#End Region

End Module
