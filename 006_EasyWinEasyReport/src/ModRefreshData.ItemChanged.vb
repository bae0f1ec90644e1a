' Recalculates dependent cells when a grid cell changes, but only while ExeCellExpress is on.
' Grid_ItemChanged visits every other cell that holds an expression and runs it through parameter
' substitution, SetSysPara and ExplainOperationFC. It then parses the expression's sum(rows,cols)
' ranges and [row,col] references to see whether the edited cell is inside one of them. Row
' numbers in both forms are template rows, which GetFactRowIndex turns into real grid rows when
' dynamic rows have been expanded. On the first hit, scanning stops and ExecuteCellExpress runs
' once for the edited cell.
Imports Easy.Win.EasyReport.EasyApp
Imports System.Data.SqlClient
Imports Easy.Win.EasyWhere
Imports C1.Win.C1Command
' Imports Easy.Win.EasyGrid: EasyGrid is the grid class now; importing it hid Strings.Left and Right behind Control.Left and Right.
Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports System.Drawing.Printing

Partial Friend Module ModRefreshData

#Region "生成数据"

       ''' <summary>
       ''' sender is typed Object, so Rows, Cols, Cell and the Tag members are late-bound, and a
       ''' missing member fails only at run time.
       ''' </summary>
       Private Sub Grid_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs) Handles Grid.ItemChanged

           '如果不是数据仓库(查询时间到程序端则不处理)
           If ExeCellExpress = False Then Exit Sub

           Dim i, j As Integer
           Dim StrValueExpress As String
           Dim B As Boolean

           B = False
           ' Every cell of the grid is scanned, so a formula in any row or column is checked.
           For i = 0 To sender.Rows.Count - 1
               For j = 0 To sender.Cols.Count - 1

                   '不是当前单元格
                   If i <> e.Row OrElse j <> e.Col Then


                       ' Only cells whose Tag carries an expression can depend on the edited cell;
                       ' cells with no Tag or an empty Express are skipped.
                       If sender.Cell(i, j).Tag Is Nothing = False Then

                           StrValueExpress = sender.Cell(i, j).Tag.Express
                           If StrValueExpress = "" Then Continue For

                           Dim Locked As Boolean
                           ' A leading "$:" is removed before parsing, so the reference scan below
                           ' sees only the bare expression.
                           If Left(StrValueExpress, 2) = "$:" Then
                               StrValueExpress = Mid(StrValueExpress, 3)
                               Locked = True
                           Else
                               Locked = False
                           End If

                           '替换参数
                           StrValueExpress = SetPara(StrValueExpress, Parameters, FilterSQL, BasicFilter, False)

                           '替换系统定义参数
                           StrValueExpress = EasyWhere.SetSysPara(StrValueExpress)

                           '计算几何(! WHName1:WHName3 )
                           StrValueExpress = ExplainOperationFC(StrValueExpress)


                           '转换动态列
                           '----------------------
                           Dim P, Kh, Kh1, Kh2, StarRow, EndRow, StartCol, EndCol, R As Integer
                           Dim RowS, ColS, ColS1, ColS2 As String
                           Dim RowD As Boolean, LastCol As Integer

                           ' InStr and Mid are 1-based. The search is done on a lowercased copy,
                           ' so "SUM(" and "Sum(" are found as well, and the positions still apply
                           ' to the original string.
                           P = InStr(LCase(StrValueExpress), "sum(")
                           While P > 0
                               Kh = InStr(P + 1, StrValueExpress, ")")
                               If Kh > P Then
                                   ' Takes the text between "sum(" and the next ")". For
                                   ' "x+sum(2-4,3)", P=3 and Kh=12, so Mid(expr,7,5) gives
                                   ' "2-4,3".
                                   RowS = Mid(StrValueExpress, P + 4, Kh - P - 4)
                                   Kh1 = InStr(RowS, ",")
                                   ' With no comma, the whole argument is the row part and the
                                   ' column part is empty, so it falls back to the current cell's
                                   ' column below. Note that ColS holds the row spec and RowS the
                                   ' column spec.
                                   If Kh1 = 0 Then
                                       RowS = RowS & ","
                                       Kh1 = InStr(RowS, ",")
                                       Kh = Kh + 1
                                       ColS = RowS
                                       RowS = ""
                                   Else
                                       ColS = Left(RowS, Kh1 - 1)
                                       RowS = Mid(RowS, Kh1 + 1)
                                   End If
                                   RowD = True

                                   '行计数
                                   Kh2 = InStr(ColS, "-")
                                   ' An empty row part means the cell's own row. For a dynamic row
                                   ' this is its source template row, which is translated later.
                                   ' For a plain row it is the literal index, with translation
                                   ' switched off.
                                   If Kh2 = 0 Then
                                       If ColS = "" Then
                                           If sender.Rows(i).Tag.Dynamic Then
                                               ColS = CStr(sender.Rows(i).Tag.SrcRow + 1)
                                           Else
                                               ColS = CStr(i + 1)
                                               RowD = False
                                           End If
                                       ElseIf Right(ColS, 2) = "[]" Then
                                           RowD = False
                                       End If
                                       ' Val reads only the leading digits, so "3[]" yields row
                                       ' index 2. The "[]" suffix also switches off translation,
                                       ' so the row is taken as written.
                                       StarRow = Val(ColS) - 1
                                       EndRow = StarRow
                                   Else
                                       StarRow = Val(ColS) - 1
                                       EndRow = Val(Mid(ColS, Kh2 + 1)) - 1
                                   End If

                                   '列计数
                                   Kh2 = InStr(RowS, "-")
                                   If Kh2 = 0 Then
                                       ColS1 = RowS
                                       If ColS1 = "" Then ColS1 = sender.Cols(j).FieldName

                                       ' "Name[]" matches every column of the module's Grid whose
                                       ' DB_FilterAttachFilter equals Name, ignoring case. The
                                       ' range runs from the first match to the last.
                                       If Right(ColS1, 2) = "[]" Then
                                           '所有
                                           ColS2 = Left(ColS1, Len(ColS1) - 2)

                                           ' If no column matches, StartCol stays -1, and the
                                           ' StartCol >= 0 test further down rejects the range.
                                           StartCol = -1
                                           For R = 0 To Grid.Cols.Count - 1
                                               If LCase(Grid.Cols(R).DB_FilterAttachFilter) = LCase(ColS2) Then
                                                   If StartCol = -1 Then StartCol = R
                                                   LastCol = R
                                               End If
                                           Next
                                       Else

                                           '名称(如果列数是单元格值)
                                           StartCol = sender.Cols.IndexOf(ColS1)
                                           If StartCol < 0 Then
                                               ' A column that is neither a known name nor a number
                                               ' from 1 to Cols.Count ends the whole sum scan for
                                               ' this cell. Any later sum( terms are not checked,
                                               ' and control goes on to the bracket scan.
                                               If IsNumeric(ColS1) = False OrElse Val(ColS1) - 1 < 0 OrElse Val(ColS1) - 1 >= sender.Cols.Count Then Exit While
                                               StartCol = Val(ColS1) - 1
                                           End If

                                           LastCol = StartCol

                                       End If
                                   Else
                                       ColS1 = Left(RowS, Kh2 - 1)
                                       ' For a range such as "2-Qty", each end is tried as a
                                       ' 1-based number first and then as a column name. An
                                       ' unknown end ends the sum scan.
                                       If IsNumeric(ColS1) AndAlso Val(ColS1) - 1 >= 0 AndAlso Val(ColS1) - 1 < sender.Cols.Count Then

                                           StartCol = Val(ColS1) - 1
                                       Else

                                           '名称(如果列数是单元格值)   
                                           StartCol = sender.Cols.IndexOf(ColS1)
                                           If StartCol < 0 Then Exit While

                                       End If


                                       ColS1 = Mid(RowS, Kh2 + 1)
                                       If IsNumeric(ColS1) AndAlso Val(ColS1) - 1 >= 0 AndAlso Val(ColS1) - 1 < sender.Cols.Count Then

                                           LastCol = Val(ColS1) - 1
                                       Else

                                           '名称(如果列数是单元格值)   
                                           LastCol = sender.Cols.IndexOf(ColS1)
                                           If LastCol < 0 Then Exit While

                                       End If
                                   End If

                                   ' Row numbers from the formula are template rows. For "2-4"
                                   ' under expanded dynamic rows, both ends are shifted to their
                                   ' real positions before comparing.
                                   If RowD Then
                                       StarRow = GetFactRowIndex(sender, StarRow, i)
                                       EndRow = GetFactRowIndex(sender, EndRow, i)
                                   End If

                                   ' The edited cell lies inside this sum range, so the remaining
                                   ' cells are not scanned.
                                   If e.Row >= StarRow AndAlso e.Row <= EndRow AndAlso e.Col >= StartCol AndAlso e.Col <= LastCol AndAlso StartCol >= 0 Then
                                       GoTo DoExecute
                                   End If

                               End If

                               ' If ")" is missing, the term is skipped and the search resumes one
                               ' character after the current "sum(".
                               P = InStr(P + 1, LCase(StrValueExpress), "sum(")
                           End While
                           '-----------------


                           StrValueExpress = SetDymExpress(StrValueExpress, sender.Cols(j).DB_FilterIndex)

                           '转换动态行
                           '-----------------
                           P = InStr(StrValueExpress, "[")
                           ' Each [row,col] reference is compared with the edited cell. An empty
                           ' row means the cell's own row, and an empty column means the cell's
                           ' own column.
                           While P > 0
                               Dim RowS2 As String
                               Dim ColD As Boolean
                               Dim LastCell As Integer
                               Kh = InStr(P + 1, StrValueExpress, "]")
                               If Kh > P Then
                                   RowS2 = Mid(StrValueExpress, P + 1, Kh - P - 1)
                                   Kh = InStr(RowS2, ",")
                                   ' A bracket without a comma, or a "[" with no closing "]",
                                   ' stops the bracket scan for this cell.
                                   If Kh > 0 Then
                                       ColD = True

                                       '行计数
                                       RowS = Left(RowS2, Kh - 1)
                                       If RowS = "" Then
                                           If sender.Rows(i).Tag.Dynamic Then
                                               RowS = CStr(sender.Rows(i).Tag.SrcRow + 1)
                                           Else
                                               RowS = CStr(i + 1)
                                               ColD = False
                                           End If
                                       End If
                                       ' A row of 0, or text that Val reads as 0, gives -1 and
                                       ' stops the scan.
                                       LastCell = Val(RowS) - 1
                                       If LastCell < 0 Then Exit While

                                       If ColD Then LastCell = GetFactRowIndex(sender, LastCell, i)

                                       ' The column is resolved only when the row matches. A
                                       ' column name is tried before a 1-based number, so
                                       ' "[5,Qty]" and "[5,3]" can both refer to the same cell.
                                       If LastCell = e.Row Then
                                           ColS = Mid(RowS2, Kh + 1)

                                           '列计数
                                           If ColS = "" Then ColS = sender.Cols(j).FieldName

                                           LastCell = sender.Cols.IndexOf(ColS)
                                           If LastCell < 0 Then
                                               If IsNumeric(ColS) = False OrElse Val(ColS) - 1 < 0 OrElse Val(ColS) - 1 >= sender.Cols.Count Then Exit While
                                               LastCell = Val(ColS) - 1
                                           End If
                                           If LastCell = e.Col Then
                                               GoTo DoExecute
                                           End If
                                       End If

                                   Else
                                       Exit While
                                   End If
                               Else
                                   Exit While
                               End If


                               P = InStr(P + 1, StrValueExpress, "[")
                           End While
                       End If
                   End If
               Next
           Next

           ' B is not changed anywhere in this method, so the code below is reached only through
           ' the two GoTo jumps.
           If B = False Then Exit Sub

DoExecute:
           ' This runs once, with the edited cell's row and column, however many cells reference
           ' it.
           ExecuteCellExpress(sender, e.Row, e.Col)

       End Sub

       ''' <summary>
       ''' Maps a template row index rIndex to a real grid row, using the RowInfo of row Row. That
       ''' row's Tag must be a RowInfo, otherwise reading DynGroupIndex throws.
       ''' </summary>
       Private Function GetFactRowIndex(ByVal sender As EasyGrid, ByVal rIndex As Integer, ByVal Row As Integer) As Integer
           Dim R, ct As Integer, RI As RowInfo
           RI = sender.Rows(Row).Tag
           ' DynGroupIndex -1 means Row is outside any repeating dynamic group, so the offset is
           ' the number of dynamic rows inserted before the template row.
           If RI.DynGroupIndex = -1 Then
               ct = 0
               For R = 0 To sender.Rows.Count - 1
                   RI = sender.Rows(R).Tag
                   ' Example: rIndex=4 with dynamic rows from SrcRow 1 and 2 gives ct=2, so the
                   ' result is row 6. Rows whose Tag is Nothing are not counted.
                   If RI Is Nothing = False AndAlso RI.Dynamic AndAlso RI.SrcRow < rIndex Then ct = ct + 1
               Next
               Return rIndex + ct
           Else
               ' Inside a repeating group, each earlier group adds DynRowGroup rows. For example,
               ' rIndex=3, DynGroupIndex=2 and DynRowGroup=4 give row 11.
               Return rIndex + RI.DynGroupIndex * RI.DynRowGroup
           End If
       End Function

#End Region

   End Module
