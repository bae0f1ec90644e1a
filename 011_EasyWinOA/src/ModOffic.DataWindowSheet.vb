' Fills an Excel worksheet with the current record of a DataWindow, following the cell mappings
' stored in t_OA_Files_Fields for one format ID. It works in two passes. The first pass writes
' single-line mappings (FMultiLine=0) into fixed cells, taking values from the bill row, from
' expressions, from grid cells, footers or system variables, or placing images as shapes. The
' second pass handles multi-line mappings (FMultiLine=1) block by block: it inserts copies of a
' template row so that each grid row gets its own sheet row. A running offset moves the later
' blocks down by the number of rows already inserted.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports Easy.Win.EasyWhere
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.FC
Imports Microsoft.Office.Interop
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyBase
Imports System.IO.Compression
Imports Microsoft.VisualBasic.FileIO

Partial Module ModOffic
    ''' <summary>
    ''' Sheet must already hold the template. Cells that already contain text are passed as
    ''' templates to SetCellTextForDataWindow or SetCellTextForDataWindowGrid instead of being
    ''' overwritten. Mapped cells that are empty are filled directly.
    ''' </summary>
    Public Sub SetExcelForDataWindow(ByVal QueryID As String, ByVal QueryType As Short, ByVal FormatID As String, ByVal Sheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal dw As MiriBex.DataWindow)
        Dim dtf As DataTable, dtg As DataTable
        Dim drf As DataRow, drg As DataRow
        Dim drBill As DataRow
        Dim sSql As String
        Dim i As Integer, s As String
        Dim arstrCellName() As String
        Dim e_rowstart As Integer
        Dim e_rangestart As Microsoft.Office.Interop.Excel.Range, e_rangeend As Microsoft.Office.Interop.Excel.Range
        Dim e_range As Microsoft.Office.Interop.Excel.Range
        Dim ebImage As EasyImage, photo As Image
        Dim grid As EasyGrid
        Dim j As Integer, j1 As Integer
        Dim image2 As Image
        Dim ImageURL As String
        Dim ebgrid As EasyGrid
        Dim e_colstart As Object
        Dim nestedroster As Boolean
        Dim rowstotal As Integer
        Dim k As Integer
        Dim ibegin As Integer
        Dim objtemp As Object, stemp As String

        ' Builds the bill query by adding a key filter to the base SQL. Basic queries filter on
        ' FID and other queries on FBillID. FindSQLWhere > 0 means a WHERE clause already exists,
        ' so the filter is joined with And. For example, table T with CurDataID 5 on a base SQL
        ' without WHERE gives "... Where T.FID=5".
        sSql = ModMain.MiriBex.GetBillBaseSQL(QueryID, True)
        If ModMain.EasyWhere.FindSQLWhere(sSql) > 0 Then
            sSql = sSql & " And "
        Else
            sSql = sSql & " Where "
        End If
        sSql = sSql & dw.UpdateTableName & "." & IIf(QueryType = QueryTypeEnum.Basic, "FID", "FBillID") & "=" & dw.CurDataID
        ' drBill is the single bill row used by the main-table mappings and passed to both
        ' template helpers.
        drBill = ModMain.Cnn.GetSingleRow(sSql)
        Dim sTempPath As String

        ' Images are written here as JPEG files with GUID names so they can be handed to
        ' AddPicture, and each file is deleted right after it is inserted.
        sTempPath = My.Computer.FileSystem.SpecialDirectories.Temp & "\"

        ' FormatID is embedded with its single quotes doubled.
        dtg = ModMain.Cnn.GetDataTable("Select * from t_OA_Files_Fields Where FFileID='" & Replace(FormatID, "'", "''") & "' And FMultiLine=0")
        '先处理单行(或称非流水账读复式)
        For Each drg In dtg.Rows
            ' FFieldName is either one cell such as "B3" or a range such as "B3:D4".
            ' GetRowAndColLocate is used as the 1-based position where the row digits begin. Mid
            ' from that position gives the row, and the text to its left gives the column, so "B3"
            ' becomes row "3", column "B".
            arstrCellName = Split(drg("FFieldName"), ":")
            If arstrCellName.Length = 1 Then
                e_rowstart = GetRowAndColLocate(drg("FFieldName"))
                e_range = Sheet.Cells(Mid(drg("FFieldName"), e_rowstart), Microsoft.VisualBasic.Left(drg("FFieldName"), e_rowstart - 1))
            Else
                e_rowstart = GetRowAndColLocate(arstrCellName(0))
                e_rangestart = Sheet.Cells(Mid(arstrCellName(0), e_rowstart), Microsoft.VisualBasic.Left(arstrCellName(0), e_rowstart - 1))
                e_rowstart = GetRowAndColLocate(arstrCellName(1))
                e_rangeend = Sheet.Cells(Mid(arstrCellName(1), e_rowstart), Microsoft.VisualBasic.Left(arstrCellName(1), e_rowstart - 1))
                e_range = Sheet.Range(e_rangestart, e_rangeend)
            End If
            Select Case drg("FDataType")
                Case 6 '图片
                    s = ""
                    ' Images from the main table come from the DataWindow's image control.
                    ' SingleField storage saves the image in memory as it is. Other storage types
                    ' use ImageLocation and reload when the image is missing or is still the
                    ' initial placeholder.
                    If drg("FSrcDataSet") = dw.UpdateTableName Then
                        ebImage = dw.BaseItemImage(drg("FSrcField"))
                        photo = ebImage.Image
                        If ebImage.DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                            If Not photo Is Nothing Then
                                s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                photo.Save(s, ImageFormat.Jpeg)
                            End If
                        Else
                            If ebImage.ImageLocation <> "" Then
                                If photo Is Nothing OrElse photo Is ebImage.InitialImage Then
                                    ebImage.Load()
                                    photo = ebImage.Image
                                End If
                                s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                photo.Save(s, ImageFormat.Jpeg)
                            End If
                        End If
                    Else
                        s = ""
                        grid = dw.Grid(drg("FSrcDataSet"))
                        If Not grid Is Nothing Then
                            j = -1
                            ' "row:N" selects the 1-based grid row N, so "row:3" gives j = 2;
                            ' without it the grid's current row is used. Any j outside the grid's
                            ' rows leaves s empty and no picture is added.
                            If Microsoft.VisualBasic.Left(LCase(drg("FExpression")), 4) = "row:" Then
                                j = Val(Mid$(drg("FExpression"), 5)) - 1
                            Else
                                j = grid.Row
                            End If
                            If j >= 0 AndAlso j < grid.Rows.Count Then
                                ' Grid row j is read from FlexGrid row j + Rows.Fixed, and the
                                ' column index found by name is shifted by one for the FlexGrid.
                                image2 = grid.FlexGrid.GetCellImage(j + grid.FlexGrid.Rows.Fixed, grid.Cols.IndexOf(drg("FSrcField"), True) + 1)
                                ' With synchronous image loading on a column whose editor type is
                                ' non-zero, control jumps to FromCell. That path needs non-empty
                                ' cell text and downloads the file when no rendered image exists.
                                If grid.SynLoadImage AndAlso grid.Cols.Item(drg("FSrcField")).DB_EditorType <> 0 Then
                                    GoTo FromCell
                                End If
                                If Not image2 Is Nothing Then
                                    s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                    image2.Save(s, ImageFormat.Jpeg)
                                End If
                                ' Skips the FromCell path so the rendered image alone decides
                                ' whether a picture is added.
                                GoTo AddImage
FromCell:
                                If grid.Item(j, drg("FSrcField")) <> "" Then
                                    If Not image2 Is Nothing Then
                                        s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                        image2.Save(s, ImageFormat.Jpeg)
                                    Else
                                        ' The download path joins the part of DB_TempAttachFilter
                                        ' that GetSubString returns for "|" and 1, a slash, and
                                        ' the file name stored in the cell.
                                        ImageURL = EasyFC.GetSubString(grid.Cols.Item(drg("FSrcField")).DB_TempAttachFilter, "|", 1) & "/" & grid.Item(j, drg("FSrcField"))
                                        s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                        EasyFC.DownloadServerFile(ModMain.Cnn, ImageURL, s)
                                    End If
                                End If
                            End If
                        End If
                    End If
AddImage:
                    If s <> "" Then
                        ' The picture is embedded (not linked), which is why the temp file can be
                        ' deleted at once. It is inset by one point on every side of the mapped
                        ' range.
                        Sheet.Shapes.AddPicture(s, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, e_range.Left + 1, e_range.Top + 1, e_range.Width - 2, e_range.Height - 2)
                        IO.File.Delete(s)
                    End If
                Case Else
                    ' Only an empty top-left cell is filled from data. A cell that already has a
                    ' value keeps it as template text for SetCellTextForDataWindow.
                    If e_range.Item(1, 1).Value = Nothing Then
                        ' Mappings with no dataset or with the main table read from drBill, or
                        ' from a DataWindow expression when FExpression is set. A field missing
                        ' from drBill leaves the cell empty.
                        If drg("FSrcDataSet") = dw.UpdateTableName OrElse drg("FSrcDataSet") = "" Then
                            If drg("FExpression") = "" Then
                                If drBill.Table.Columns.IndexOf(drg("FSrcField")) >= 0 Then
                                    e_range.Value = GetFormatedText(drBill(drg("FSrcField")), drg("FFillExpress"), drg("FDataType"))
                                End If
                            Else
                                e_range.Value = GetFormatedText(dw.ExecuteExpression(drg("FExpression")), drg("FFillExpress"), drg("FDataType"))
                            End If
                        ElseIf drg("FSrcDataSet") <> "" Then
                            grid = dw.Grid(drg("FSrcDataSet"))
                            If Not grid Is Nothing Then
                                ' Grid mappings are written only when the field is a column of
                                ' that grid. Select Case True then applies the first matching
                                ' FExpression form.
                                If grid.Cols.IndexOf(drg("FSrcField"), False) >= 0 Then
                                    '复式的时候，只支持footer1() footer2()and row序号
                                    Select Case True
                                        Case drg("FExpression") = "" '非流水账
                                            If grid.Row >= 0 Then
                                                ' Leaving out the row argument reads the field from
                                                ' the grid's current row, and only when a current
                                                ' row exists (Row >= 0).
                                                e_range.Value = GetFormatedText(grid.Item(, drg("FSrcField")), drg("FFillExpress"), drg("FDataType"))
                                            End If
                                        Case LCase(drg("FExpression")) = "footer1()"   '脚注
                                            e_range.Value = GetFormatedText(grid.Cols.Item(drg("FSrcField")).Footer1Value, drg("FFillExpress"), drg("FDataType"))
                                        Case LCase(drg("FExpression")) = "footer2()"   '脚注2
                                            e_range.Value = GetFormatedText(grid.Cols.Item(drg("FSrcField")).Footer2Value, drg("FFillExpress"), drg("FDataType"))
                                        Case Microsoft.VisualBasic.Left(LCase(drg("FExpression")), 4) = "row:"
                                            ' "row:N" writes one grid row. "row:N-M" fills
                                            ' downward from the mapped cell, one sheet row per
                                            ' loop step, reading grid rows from 0 upward.
                                            stemp = Microsoft.VisualBasic.Mid(drg("FExpression"), 5)  'row:1-2 1行 到 2行
                                            If stemp.IndexOf("-") = -1 Then  '发票模板取一个值
                                                j1 = Val(stemp) - 1
                                                If j1 >= 0 AndAlso j1 < grid.Rows.Count Then
                                                    e_range.Value = GetFormatedText(grid.Item(j1, drg("FSrcField")), drg("FFillExpress"), drg("FDataType"))
                                                End If
                                            Else
                                                ' Val reads only the leading number, so for "2-4" j1
                                                ' becomes 2 and i becomes 4. The loop then runs
                                                ' three times and writes grid rows 0, 1 and 2.
                                                j1 = Val(stemp) '初始行
                                                i = Val(stemp.Substring(stemp.IndexOf("-") + 1))  '结束行
                                                j = 0
                                                While j1 <= i
                                                    ' Once the grid runs out of rows, the remaining
                                                    ' steps write nothing. Cells holding a formula are
                                                    ' also left alone so template calculations survive.
                                                    If j < grid.Rows.Count Then
                                                        objtemp = Sheet.Cells(e_range.Row + j, e_range.Column)
                                                        If objtemp.Formula = "" Then '格子里没有公式
                                                            objtemp.Value = GetFormatedText(grid.Item(j, drg("FSrcField")), drg("FFillExpress"), drg("FDataType"))
                                                        End If

                                                        objtemp = Nothing
                                                    End If
                                                    j1 += 1
                                                    j += 1
                                                End While
                                            End If
                                        Case Else
                                            If grid.Row >= 0 Then
                                                ' Any other FExpression is evaluated by the grid
                                                ' against its current row.
                                                e_range.Value = GetFormatedText(grid.GetExpressionValue(drg("FExpression"), grid.Row), drg("FFillExpress"), drg("FDataType"))
                                            End If
                                    End Select
                                End If
                            End If
                        Else
                            e_range.Value = GetFormatedText(ModMain.EasyWhere.GetSysVariableValue(drg("FSrcField"), True, EasyFC.FieldType.String), drg("FFillExpress"), drg("FDataType"))
                        End If
                    Else
                        e_range.Value = SetCellTextForDataWindow(e_range.Item(1, 1).Value, drg, drBill, dw)
                    End If
            End Select
        Next
        dtg.Dispose()
        '再处理流水账读
        dtf = ModMain.Cnn.GetDataTable("Select FSrcDataSet,FGrid from t_OA_Files_Fields Where FFileID='" & Replace(FormatID, "'", "''") & "' And FMultiLine=1 group by FSrcDataSet,FGrid order by FGrid")
        ibegin = 0
        For Each drf In dtf.Rows
            ' A block whose grid is not found is skipped and does not change ibegin.
            ebgrid = dw.Grid(drf("FSrcDataSet"))
            If Not ebgrid Is Nothing Then
                dtg = ModMain.Cnn.GetDataTable("Select * from t_OA_Files_Fields Where FFileID='" & Replace(FormatID, "'", "''") & "' And FMultiLine=1 And FSrcDataSet='" & Replace(drf("FSrcDataSet"), "'", "''") & "' And FGrid=" & drf("FGrid"))
                ' nestedroster is true only for the first mapping of a block, so the template rows
                ' are inserted once per block rather than once per field.
                nestedroster = True
                For Each drg In dtg.Rows
                    arstrCellName = Split(drg("FFieldName"), ":")
                    If arstrCellName.Length = 1 Then
                        rowstotal = GetRowAndColLocate(arstrCellName(0))
                        ' ibegin is added to the stored row number. For example, after a first
                        ' block of 4 grid rows (3 inserted), a mapping at row 10 lands on row 13.
                        e_rowstart = CDbl(Mid(arstrCellName(0), rowstotal)) + ibegin
                        e_colstart = Microsoft.VisualBasic.Left(arstrCellName(0), rowstotal - 1)
                        e_range = CType(Sheet.Cells(e_rowstart, e_colstart), Microsoft.Office.Interop.Excel.Range)
                    Else
                        rowstotal = GetRowAndColLocate(arstrCellName(0))
                        e_rowstart = CDbl(Mid(arstrCellName(0), rowstotal)) + ibegin
                        e_colstart = Microsoft.VisualBasic.Left(arstrCellName(0), rowstotal - 1)
                        e_rangestart = Sheet.Cells(e_rowstart, e_colstart)
                        rowstotal = GetRowAndColLocate(arstrCellName(1))
                        e_rangeend = CType(Sheet.Cells(CDbl(Mid(arstrCellName(1), rowstotal)) + ibegin, Microsoft.VisualBasic.Left(arstrCellName(1), rowstotal - 1)), Microsoft.Office.Interop.Excel.Range)
                        e_range = Sheet.Range(e_rangestart, e_rangeend)
                    End If

                    '先复制需要的行数

                    If nestedroster Then
                        ' The template row is copied, and each Insert below it pastes that copy,
                        ' giving Rows.Count - 1 extra rows. A 3-row grid with the template at row
                        ' 5 fills rows 6 and 7.
                        Sheet.Rows(e_rowstart).Copy()
                        For k = 1 To ebgrid.Rows.Count - 1
                            Sheet.Rows(e_rowstart + k).Insert()
                            Sheet.Rows(e_rowstart + k).Copy()
                        Next
                    End If

                    ' Row 0 uses the mapped range itself. Every later row k targets only the
                    ' single cell in the same column, k rows below.
                    For k = 0 To ebgrid.Rows.Count - 1
                        If k > 0 Then
                            e_range = Sheet.Cells(e_rowstart + k, e_colstart)
                        End If
                        Select Case drg("FDataType")
                            Case 6 '图片
                                s = ""

                                ' Uses the same image rules as the first pass, with grid row k and
                                ' a jump to FromRowCell for synchronously loaded editor columns.
                                image2 = ebgrid.FlexGrid.GetCellImage(k + ebgrid.FlexGrid.Rows.Fixed, ebgrid.Cols.IndexOf(drg("FSrcField"), True) + 1)
                                If ebgrid.SynLoadImage AndAlso ebgrid.Cols.Item(drg("FSrcField")).DB_EditorType <> 0 Then
                                    GoTo FromRowCell
                                End If
                                If Not image2 Is Nothing Then
                                    s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                    image2.Save(s, ImageFormat.Jpeg)
                                End If
                                GoTo AddRowImage
FromRowCell:
                                If ebgrid.Item(k, drg("FSrcField")) <> "" Then
                                    If Not image2 Is Nothing Then
                                        s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                        image2.Save(s, ImageFormat.Jpeg)
                                    Else
                                        ImageURL = EasyFC.GetSubString(ebgrid.Cols.Item(drg("FSrcField")).DB_TempAttachFilter, "|", 1) & "/" & ebgrid.Item(k, drg("FSrcField"))
                                        s = sTempPath & Guid.NewGuid.ToString & ".jpg"
                                        EasyFC.DownloadServerFile(ModMain.Cnn, ImageURL, s)
                                    End If
                                End If
AddRowImage:
                                If s <> "" Then
                                    Sheet.Shapes.AddPicture(s, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, e_range.Left + 1, e_range.Top + 1, e_range.Width - 2, e_range.Height - 2)
                                    IO.File.Delete(s)
                                End If
                            Case Else

                                ' As in the first pass, a pre-filled cell is treated as template
                                ' text and is not overwritten with raw data.
                                If e_range.Item(1, 1).Value Is Nothing Then
                                    Select Case LCase(drg("FSrcField"))
                                        Case "@rowno"
                                            ' "@rowno" writes the 1-based sequence number k + 1,
                                            ' formatted with data type 2 whatever FDataType says.
                                            e_range.Value = GetFormatedText(k + 1, drg("FFillExpress"), 2)
                                        Case Else
                                            If drg("FExpression") = "" Then
                                                ' A field that is not a grid column is read as a
                                                ' system variable, so the same value repeats on
                                                ' every row.
                                                j = ebgrid.Cols.IndexOf(drg("FSrcField"), False)
                                                If j >= 0 Then
                                                    objtemp = ebgrid.Item(k, drg("FSrcField"))
                                                Else
                                                    objtemp = ModMain.EasyWhere.GetSysVariableValue(drg("FSrcField"), True, EasyFC.FieldType.String)
                                                End If
                                            Else
                                                objtemp = ebgrid.GetExpressionValue(drg("FExpression"), k)
                                            End If
                                            e_range.Value = GetFormatedText(objtemp, drg("FFillExpress"), drg("FDataType"))
                                    End Select
                                Else
                                    ' Template cells are resolved by the grid variant for row k.
                                    ' Because rows were copied, each inserted row carries its own
                                    ' copy of the template.
                                    e_range.Value = SetCellTextForDataWindowGrid(e_range.Item(1, 1).Value, drg, drBill, dw, ebgrid, k)
                                End If
                        End Select
                    Next
                    ' Later mappings in the same block reuse the rows that were just inserted.
                    nestedroster = False
                Next
                dtg.Dispose()
                dtg = Nothing
                ' Adds the number of rows inserted for this block. Math.Max keeps an empty grid
                ' from giving -1 and moving later blocks up.
                ibegin += Math.Max(ebgrid.Rows.Count - 1, 0)
            End If
        Next
        dtf.Dispose()
        dtf = Nothing
    End Sub

End Module
