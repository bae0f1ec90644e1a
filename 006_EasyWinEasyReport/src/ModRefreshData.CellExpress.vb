' Imports Easy.Win.EasyGrid: EasyGrid is the grid class now; importing it hid Strings.Left and Right behind Control.Left and Right.
Imports Easy.Win.EasyWhere
Partial Module ModRefreshData

    ''' <summary>
    ''' Recalculates every cell that carries an expression in its Tag, skipping the cell at (Row,
    ''' Col). Cells go row by row, left to right. A cell later in that order reads values already
    ''' rewritten for earlier cells. Each expression runs through parameter expansion, user-function
    ''' expansion, sum(...) totals, SetDymExpress and then [row,col] references before
    ''' EasyFC.Evaluate. Any invalid reference shows a message and leaves the whole sub, so the
    ''' cells after it are not recalculated on that pass.
    ''' </summary>
    Private Sub ExecuteCellExpress(ByVal sender As EasyGrid, ByVal Row As Integer, ByVal Col As Integer)
        Dim i As Integer, j As Integer, Express As String, Comm As String, s As String
        Dim RowFrom As Integer, RowTo As Integer
        Dim ColFrom As Integer, ColTo As Integer, p As Integer, q As Integer, Col_SumTo As Integer
        Dim Changed As Boolean, Total As Double, RowFromS As String, ColFromS As String, ColToS As String
        Dim RowIndex As Integer, RowHasSrcRow As Boolean, RowIndexS As String
        Dim r As Integer, DashPos As Integer, ColIndex As Integer, col_i As Integer, ColFieldName As String, HasSrcRow As Boolean

        For i = 0 To sender.Rows.Count - 1
            For j = 0 To sender.Cols.Count - 1
                ' The cell given by Row and Col is left alone, while every other cell with an
                ' expression is recalculated.
                If i <> Row OrElse j <> Col Then
                    If Not sender.Cell(i, j).Tag Is Nothing Then
                        Express = sender.Cell(i, j).Tag.Express
                        If Express <> "" Then
                            Changed = False
                            ' A "$:" prefix is stripped and remembered in Changed. Such a result
                            ' is later written straight into the FlexGrid display instead of going
                            ' through Item.
                            If Left(Express, 2) = "$:" Then
                                Express = Mid(Express, 3)
                                Changed = True
                            End If
                            ' Report parameters and filters are substituted first, then system
                            ' parameters, then "<Name(...)>" user functions. That way sum and
                            ' reference parsing only sees literal text.
                            Express = SetPara(Express, Parameters, FilterSQL, BasicFilter, False)
                            Express = ModMain.EasyWhere.SetSysPara(Express)
                            Express = ExplainOperationFC(Express)

                            ' The search uses a lower-cased copy so "SUM(" also matches. Positions
                            ' are reused on Express itself because LCase keeps the length.
                            p = InStr(LCase(Express), "sum(")
                            Do While p > 0
                                ' The argument ends at the first ")" after the name, so the text
                                ' between is taken as "rows,cols".
                                q = InStr(p + 1, Express, ")")
                                If q > p Then
                                    Comm = Mid(Express, p + 4, q - p - 4)
                                    r = InStr(Comm, ",")
                                    ' With no comma, the whole argument is the row part and the
                                    ' column part is empty, which later means the current column.
                                    ' The appended comma is harmless because Val stops before it.
                                    If r = 0 Then
                                        Comm = Comm & ","
                                        r = InStr(Comm, ",")
                                        RowFromS = Comm
                                        ColFromS = ""
                                    Else
                                        RowFromS = Left(Comm, r - 1)
                                        ColFromS = Mid(Comm, r + 1)
                                    End If

                                    ' Row numbers are 1-based. They go through GetFactRowIndex
                                    ' later unless the row was taken from the current non-dynamic
                                    ' row or ends in "[]".
                                    RowHasSrcRow = True
                                    DashPos = InStr(RowFromS, "-")
                                    If DashPos = 0 Then
                                        If RowFromS = "" Then
                                            ' An empty row part means this cell's own row. For a
                                            ' dynamic row that is its SrcRow + 1, and otherwise
                                            ' the grid row i + 1 as it stands.
                                            If sender.Rows(i).Tag.Dynamic Then
                                                RowFromS = sender.Rows(i).Tag.SrcRow + 1
                                            Else
                                                RowFromS = i + 1
                                                RowHasSrcRow = False
                                            End If
                                        ElseIf Right(RowFromS, 2) = "[]" Then
                                            RowHasSrcRow = False
                                        End If

                                        RowFrom = Val(RowFromS) - 1
                                        RowTo = RowFrom
                                    Else
                                        ' For "a-b", both ends are 1-based and inclusive. For
                                        ' example, "sum(2-4,Qty)" gives RowFrom 1 and RowTo 3.
                                        RowFrom = Val(RowFromS) - 1
                                        RowTo = Val(Mid(RowFromS, DashPos + 1)) - 1
                                    End If
                                    DashPos = InStr(ColFromS, "-")
                                    If DashPos = 0 Then
                                        ColToS = ColFromS
                                        If ColToS = "" Then
                                            ' An empty column part sums the column this expression
                                            ' cell sits in.
                                            ColToS = sender.Cols(j).FieldName
                                        End If
                                        ' "Name[]" sums across every column of Grid whose
                                        ' DB_FilterAttachFilter equals Name, ignoring case, from
                                        ' the first match to the last. If none match, ColFrom
                                        ' stays -1 and the sum becomes 0.
                                        If Right(ColToS, 2) = "[]" Then
                                            ColFieldName = Left(ColToS, Len(ColToS) - 2)
                                            ColFrom = -1
                                            For col_i = 0 To Grid.Cols.Count - 1
                                                If LCase(Grid.Cols(col_i).DB_FilterAttachFilter) = LCase(ColFieldName) Then
                                                    If ColFrom = -1 Then
                                                        ColFrom = col_i
                                                    End If
                                                    Col_SumTo = col_i
                                                End If
                                            Next
                                        Else
                                            ' A single column is looked up by name first and only
                                            ' then read as a 1-based number within the column
                                            ' count.
                                            ColFrom = sender.Cols.IndexOf(ColToS, True)
                                            If ColFrom < 0 Then
                                                If IsNumeric(ColToS) AndAlso Val(ColToS) - 1 >= 0 AndAlso Val(ColToS) - 1 < sender.Cols.Count Then
                                                    ColFrom = Val(ColToS) - 1
                                                Else
                                                    MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！无效的列名！", MsgBoxStyle.Exclamation, "提示")
                                                    Exit Sub
                                                End If
                                            End If
                                            Col_SumTo = ColFrom
                                        End If
                                    Else
                                        ColToS = Left(ColFromS, DashPos - 1)
                                        ' In a column range, each end is tried as a 1-based number
                                        ' first and then as a name, the opposite order from the
                                        ' single-column case.
                                        If IsNumeric(ColToS) AndAlso Val(ColToS) - 1 >= 0 AndAlso Val(ColToS) - 1 < sender.Cols.Count Then
                                            ColFrom = Val(ColToS) - 1
                                        Else
                                            ColFrom = sender.Cols.IndexOf(ColToS, True)
                                            If ColFrom < 0 Then
                                                MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！无效的列名！", MsgBoxStyle.Exclamation, "提示")
                                                Exit Sub
                                            End If
                                        End If
                                        ColToS = Mid(ColFromS, DashPos + 1)
                                        If IsNumeric(ColToS) AndAlso Val(ColToS) - 1 >= 0 AndAlso Val(ColToS) - 1 < sender.Cols.Count Then
                                            Col_SumTo = Val(ColToS) - 1
                                        Else
                                            Col_SumTo = sender.Cols.IndexOf(ColToS, True)
                                            If Col_SumTo < 0 Then
                                                MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！无效的列名！", MsgBoxStyle.Exclamation, "提示")
                                                Exit Sub
                                            End If
                                        End If
                                    End If

                                    ' Both row ends are converted relative to the current row i.
                                    ' This happens only after the column part is resolved.
                                    If RowHasSrcRow Then
                                        RowFrom = GetFactRowIndex(sender, RowFrom, i)
                                        RowTo = GetFactRowIndex(sender, RowTo, i)
                                    End If
                                    Total = 0
                                    ' Here RowFrom is compared with Tag.SrcRow, which is why "[]"
                                    ' rows skipped GetFactRowIndex.
                                    If Right(RowFromS, 2) = "[]" AndAlso ColFrom >= 0 Then
                                        For RowIndex = 0 To sender.Rows.Count - 1
                                            If sender.Rows(RowIndex).Tag.SrcRow = RowFrom Then
                                                For ColIndex = ColFrom To Col_SumTo
                                                    ' Cell values go through Val, so text or empty cells
                                                    ' add 0.
                                                    Total += Val(sender.Item(RowIndex, ColIndex, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                                Next
                                            End If
                                        Next
                                    ElseIf ColFrom >= 0 Then
                                        For RowIndex = RowFrom To RowTo
                                            For ColIndex = ColFrom To Col_SumTo
                                                Total = Total + Val(sender.Item(RowIndex, ColIndex, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                            Next
                                        Next
                                    End If

                                    ' The sum(...) text is replaced by its total. For example,
                                    ' "sum(1-2,3)+1" over values 5 and 7 in column 3 becomes
                                    ' "12+1".
                                    Express = Left(Express, p - 1) & Total & Mid(Express, q + 1)
                                End If

                                ' Searching resumes one past the old start in the rewritten text.
                                ' The inserted number holds no "sum(", so the next sum is found.
                                p = InStr(p + 1, LCase(Express), "sum(")
                            Loop
                            Express = SetDymExpress(Express, sender.Cols(j).DB_FilterIndex)

                            ' After sums, every "[row,col]" is replaced by that cell's numeric
                            ' value. Both parts are 1-based, and either may be empty to mean the
                            ' current row or column.
                            p = InStr(Express, "[")
                            Do While p > 0
                                q = InStr(p + 1, Express, "]")
                                If q > p Then
                                    s = Mid(Express, p + 1, q - p - 1)
                                    r = InStr(s, ",")
                                    ' A bracket without a comma, or with no closing "]", makes the
                                    ' expression invalid. The message is shown and the sub is
                                    ' left.
                                    If r > 0 Then
                                        HasSrcRow = True
                                        RowIndexS = Left(s, r - 1)
                                        If RowIndexS = "" Then
                                            If sender.Rows(i).Tag.Dynamic Then
                                                RowIndexS = sender.Rows(i).Tag.SrcRow + 1
                                            Else
                                                RowIndexS = i + 1
                                                HasSrcRow = False
                                            End If
                                        End If
                                        RowIndex = Val(RowIndexS) - 1
                                        ' The row is checked for being below 1 before mapping and
                                        ' against the row count after mapping. A dynamic row can
                                        ' therefore move past the end and still be reported.
                                        If RowIndex < 0 Then
                                            MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！无效的行号！", MsgBoxStyle.Exclamation, "提示")
                                            Exit Sub
                                        End If
                                        If HasSrcRow Then
                                            RowIndex = GetFactRowIndex(sender, RowIndex, i)
                                        End If
                                        If RowIndex >= sender.Rows.Count Then
                                            MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！无效的行号！", MsgBoxStyle.Exclamation, "提示")
                                            Exit Sub
                                        End If

                                        ColFromS = Mid(s, r + 1)
                                        If ColFromS = "" Then
                                            ColFromS = sender.Cols(j).FieldName
                                        End If
                                        ' Here the column is tried as a name first and then as a
                                        ' 1-based number, the same as in the single-column sum.
                                        ColIndex = sender.Cols.IndexOf(ColFromS, True)
                                        If ColIndex < 0 Then
                                            If IsNumeric(ColFromS) AndAlso Val(ColFromS) - 1 >= 0 AndAlso Val(ColFromS) - 1 < sender.Cols.Count Then
                                                ColIndex = Val(ColFromS) - 1
                                            Else
                                                MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！无效的列名！", MsgBoxStyle.Exclamation, "提示")
                                                Exit Sub
                                            End If
                                        End If

                                        ' The value goes through Val, so "[2,Amount]*2" with
                                        ' Amount "abc" in row 2 becomes "0*2".
                                        Express = Left(Express, p - 1) & Val(sender.Item(RowIndex, ColIndex, EasyGrid.BufferNameEnum.PrimaryBuffer, True)) & Mid(Express, q + 1)
                                    Else
                                        MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！", MsgBoxStyle.Exclamation, "提示")
                                        Exit Sub
                                    End If
                                Else
                                    MsgBox("单元格[" & (i + 1) & "," & (j + 1) & "]的表达式 " & Express & " 无效！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                                p = InStr(p + 1, Express, "[")
                            Loop
                            ' The finished text is evaluated. The display cell is offset by the
                            ' fixed rows and one fixed column, and it is rewritten only when the
                            ' text differs, which avoids needless updates.
                            s = Easy.Win.EasyFC.Evaluate(Express)
                            If CStr(sender.FlexGrid(i + sender.FlexGrid.Rows.Fixed, j + 1)) <> s Then
                                If Changed Then
                                    sender.FlexGrid(i + sender.FlexGrid.Rows.Fixed, j + 1) = s
                                Else
                                    sender.Item(i, j, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = s
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Replaces each "&lt;Name&gt;" or "&lt;Name(args)&gt;" whose Name has an entry in t_r_ud_fc.
    ''' The replacement is the result of calling the mapped SQL function through CnnAccount. Unknown
    ''' names stay in the text.
    ''' </summary>
    Private Function ExplainOperationFC(ByVal Express As String) As String
        Dim i As Integer, j As Integer, io As Integer, k As Integer, Comm As String, Fname As String, p As String, d1 As String

        io = InStr(Express, "<")
        Do While io > 0
            k = InStr(io + 1, Express, ">")
            If k > io Then
                Comm = Mid(Express, io + 1, k - io - 1)
                j = InStr(Comm, "(")
                If j > 0 Then
                    Fname = Left(Comm, j - 1)
                    p = Mid(Comm, j + 1)
                Else
                    Fname = Comm
                    p = ""
                End If
                ' Only the function name is looked up. The argument text is carried over
                ' unchanged.
                d1 = CnnMain.GetSingleValue("Select FSQLFnName from t_r_ud_fc Where FFunctionName='" & EasyFC.SQLEncode(Fname) & "'")
                If d1 <> "" Then
                    If j > 0 Then
                        ' Mid(Comm, j) keeps "(args)" including the parentheses. For example,
                        ' "<Rate(1)>" mapped to F gives "Select dbo.F(1)". A bare "<Rate>" becomes
                        ' "Select dbo.F()".
                        Comm = d1 & Mid(Comm, j)
                    Else
                        Comm = d1 & "()"
                    End If
                    ' The query result takes the place of the whole "<...>" span, brackets
                    ' included.
                    Express = Left(Express, io - 1) & CnnAccount.GetSingleValue("Select dbo." & Comm) & Mid(Express, k + 1)
                End If
            End If

            ' The scan continues after the previous "<" in the updated text, so a result that
            ' itself holds "<" may be examined again.
            io = InStr(io + 1, Express, "<")
        Loop

        Return Express
    End Function

    ''' <summary>
    ''' Expands user functions and evaluates the text in one step. The result of Evaluate is
    ''' converted to Double on return.
    ''' </summary>
    Private Function CalOperationFc(ByVal Express As String) As Double
        Express = ExplainOperationFC(Express)
        Return Easy.Win.EasyFC.Evaluate(Express)
    End Function

End Module
