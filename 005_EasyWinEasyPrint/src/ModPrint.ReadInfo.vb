' Loads one print layout's settings from the database into module-level state: the text items
' (page header and footer, titles, notes), the per-grid settings and the per-column settings. Each
' of the three routines filters its rows by the module's PrintID and the given project name,
' turning stored font and color strings into Font and Color values with the framework type
' converters. ReadItemInfo fills fields of PrintInfo in place, while ReadGridInfo and
' ReadGridColInfo clear and rebuild GridInfoList and ColInfoList. All three run under On Error
' Resume Next, so a statement that fails is skipped and any value it would have set keeps its
' earlier value.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Resources
Imports System.Reflection
Imports System.Windows.Forms
Imports C1.C1Excel
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports C1.C1PrintDocument

Partial Module ModPrint

#Region "变量定义"

    '打印信息
    '打印列信息(全页标题列,各框列宽列信息)
    '打印表格信息(各框表格的相关信息),关键字为GridID


#End Region


#Region "函数"

    Public Sub ReadItemInfo(ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        ' PrintInfo is created before error trapping begins, so a failure here still raises to the
        ' caller; an existing PrintInfo is reused, and any item with no matching row keeps its
        ' current settings.
        If IsNothing(PrintInfo) Then PrintInfo = New PrintInfo(NotSelectPrinters)
        ' From here, a failing statement is skipped and the next one runs, so one bad column or
        ' unparsable font does not stop the other items loading.
        On Error Resume Next
        Dim ic As New FontConverter
        Dim cc As New ColorConverter
        ' Single quotes in PrintID and ProjName are doubled so each value stays inside its quoted
        ' SQL literal; for example, O'Neil becomes O''Neil. Every item is then fetched as the one
        ' row whose FItemKey matches it.
        Dim r As DataRow = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='PageHeader'")
        If Not r Is Nothing Then
            With PrintInfo.PageHeader
                .Fixed = r("FFixed")
                ' Text is read from the row only for fixed items; a non-fixed item keeps whatever
                ' Text it already had.
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                ' ColorConverter parses a color name, so a missing FColor falls back to the
                ' fallback given to IsNull, "Black".
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                ' FontConverter parses the "family, size[, style=...]" form, so a stored string
                ' such as "宋体, 8.5pt" becomes an 8.5-point font.
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 8.5pt", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            ' The row's DataTable is disposed once its values have been copied; the same release
            ' follows each item below.
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='PageFooter'")
        If Not r Is Nothing Then
            With PrintInfo.PageFooter
                ' The footer is loaded with the same steps as the header, differing only in
                ' FItemKey and the target field.
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 8.5pt", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='Title'")
        If Not r Is Nothing Then
            With PrintInfo.Title
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                ' The title's fallback font is the largest, 15pt bold, then SubTitle1 12pt bold,
                ' while the later subtitles and notes use 9pt and the header and footer 8.5pt.
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 15pt, style=Bold", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='SubTitle1'")
        If Not r Is Nothing Then
            With PrintInfo.SubTitle1
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 12pt, style=Bold", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='SubTitle2'")
        If Not r Is Nothing Then
            With PrintInfo.SubTitle2
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 9pt", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='SubTitle3'")
        If Not r Is Nothing Then
            With PrintInfo.SubTitle3
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 9pt", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='AttachNote1'")
        If Not r Is Nothing Then
            With PrintInfo.AttachNote1
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 9pt", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='AttachNote2'")
        If Not r Is Nothing Then
            With PrintInfo.AttachNote2
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 9pt", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        r = Cnn.GetSingleRow("select * from t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FItemKey='AttachNote3'")
        If Not r Is Nothing Then
            With PrintInfo.AttachNote3
                .Fixed = r("FFixed")
                If .Fixed = True Then .Text = r("FText")
                .Align = IsNull(r("FAlign"), 0, "", False)
                .Color = cc.ConvertFromString(IsNull(r("FColor"), "Black", "", False))
                .Font = ic.ConvertFromString(IsNull(r("FFont"), "宋体, 9pt", "", False))
                .Visible = IsNull(r("FVisible"), False, "", False)
            End With
            r.Table.Dispose()
        End If
        ' The converters and last row are released; the loaded settings now live only in
        ' PrintInfo.
        cc = Nothing
        ic = Nothing
        r = Nothing
    End Sub

    ''' <summary> 读取表格信息  </summary>
    Public Sub ReadGridInfo(ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        ' The list is created on first use and cleared below, so each call leaves only the grids
        ' stored for the current PrintID and project.
        If IsNothing(GridInfoList) Then GridInfoList = New InfoList()
        On Error Resume Next
        Dim ic As New FontConverter
        Dim cc As New ColorConverter
        Dim r As DataRow
        GridInfoList.Clear()
        ' All grid rows for the print and project are read in one query rather than one query per
        ' item.
        Dim dt As DataTable = Cnn.GetDataTable("Select * From t_print_grid Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
        If Not dt Is Nothing Then
            For i As Integer = 0 To dt.Rows.Count - 1
                r = dt.Rows(i)
                ' Each grid becomes an InfoItem keyed by its FGridID, with Value set to "0" and
                ' its GridInfo attached through tag.
                Dim ii As New InfoItem(CStr(r("FGridID")), "", "", Nothing)
                ii.Value = CStr(0)
                Dim t As New GridInfo
                With t
                    ' Each setting has its own fallback given to IsNull, for example a header row
                    ' height of 30, a body row height of 25 and 6 body lines.
                    .SpecifyHeaderFont = IsNull(r("FSpecifyHeaderFont"), False, "", False)
                    .HeaderFont = ic.ConvertFromString(IsNull(r("FHeaderFont"), "宋体, 9pt,style=Bold", "", False))
                    .HeaderRowHeight = IsNull(r("FHeaderRowHeight"), 30, "", False)
                    .SpecifyBodyFont = IsNull(r("FSpecifyBodyFont"), False, "", False)
                    .BodyFont = ic.ConvertFromString(IsNull(r("FBodyFont"), "宋体, 9pt", "", False))
                    .BodyRowHeight = IsNull(r("FBodyRowHeight"), 25, "", False)
                    .BodyWrap = IsNull(r("FBodyWrap"), True, "", False)
                    .FullWidth = IsNull(r("FFullWidth"), True, "", False)
                    .SpecifyBodyLines = IsNull(r("FSpecifyBodyLines"), False, "", False)
                    .BodyLines = IsNull(r("FBodyLines"), 6, "", False)
                    .PageSummary = IsNull(r("FPageSummary"), False, "", False)
                    .RepeatHeaderDoc = IsNull(r("FRepeatHeaderDoc"), True, "", False)
                    .RepeatFooterDoc = IsNull(r("FRepeatFooterDoc"), False, "", False)
                    .SeperateLine = IsNull(r("FSeperateLine"), True, "", False)
                    .SeperateHeight = IsNull(r("FSeperateHeight"), 25, "", False)
                    ' In single-row mode three options are forced off whatever the row says: a
                    ' fixed body line count, repeating the footer, and page summaries.
                    If SingleRow = True Then
                        .SpecifyBodyLines = False
                        .RepeatFooterDoc = False
                        .PageSummary = False
                    End If
                    ' Line width is kept in the general column FField1; Val reads its leading
                    ' number, so "0.75" gives 0.75 and non-numeric text gives 0.
                    .GridLineWidth = Val(IsNull(r("FField1"), 0.5, "", False))
                End With
                ii.tag = t
                GridInfoList.Add(ii)
            Next
            ' The table is disposed only after every row has been copied into GridInfoList.
            dt.Dispose()
        End If
        ic = Nothing
        cc = Nothing
        dt = Nothing
        r = Nothing
    End Sub

    ''' <summary> 读取表格列信息  </summary>
    Public Sub ReadGridColInfo(ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        ' The list is cleared below, so each call leaves only the columns of the current print and
        ' project.
        If IsNothing(ColInfoList) Then ColInfoList = New InfoList()
        On Error Resume Next
        Dim ic As New FontConverter
        Dim cc As New ColorConverter
        ColInfoList.Clear()
        Dim dt As DataTable = Cnn.GetDataTable("Select * From t_print_gridcolinfo Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
        If Not dt Is Nothing Then
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim r As DataRow = dt.Rows(i)
                ' The key joins the trimmed grid ID and column index with a hyphen, so grid "G1"
                ' column 3 gives "G1-3"; the item's value is the column width, 100 when FColWidth
                ' is empty.
                Dim ii As New InfoItem(CStr(r("FGridID")).Trim & "-" & CStr(IsNull(r("FColIndex"), 0, "", False)).Trim, IsNull(r("FColWidth"), 100, "", False), "", Nothing)
                Dim t As New GridColInfo
                ' GridID and Index are assigned without a fallback; if either conversion fails,
                ' the statement is skipped and that field keeps its default.
                t.GridID = r("FGridID")
                t.Index = r("FColIndex")
                ' The column name comes from the general column FField1 and falls back to empty
                ' text.
                t.ColName = IsNull(r("FField1"), "", "", False)
                t.ColAlign = IsNull(r("FColAlign"), 1, "", False)
                t.ColFixedAlign = IsNull(r("FColFixedAlign"), 1, "", False)
                ' The fallback here is white's ARGB integer rather than a color name, so stored
                ' colors may be either form the converter accepts.
                t.ColBackColor = cc.ConvertFromString(IsNull(r("FColBackColor"), Color.White.ToArgb, "", False))
                t.ColFont = ic.ConvertFromString(IsNull(r("FColFont"), "宋体,9pt", "", False))
                t.ColForeColor = cc.ConvertFromString(IsNull(r("FColForeColor"), Color.Black.ToArgb, "", False))
                t.ColFormat = IsNull(r("FColFormat"), "", "", False)
                t.ColTag = IsNull(r("FColTag"), "", "", False)
                t.ColVisible = IsNull(r("FColVisible"), True, "", False)
                ' The width is stored both on the InfoItem value and on GridColInfo, so both must
                ' change together if the width source changes.
                t.ColWidth = IsNull(r("FColWidth"), 100, "", False)
                ii.tag = t
                ColInfoList.Add(ii)
                r = Nothing
            Next
            ' The table is disposed only after all rows have been copied into ColInfoList.
            dt.Dispose()
        End If
        ic = Nothing
        cc = Nothing
        dt = Nothing
    End Sub
#End Region

End Module
