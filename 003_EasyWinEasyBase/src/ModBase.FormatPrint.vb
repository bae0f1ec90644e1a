' Prints card-style format templates from either an EasyGrid or a single DataRow. Each public
' entry point gets a print DataWindow for the item class and format, fills its bound controls
' through SetPrintData or MiriBex.SetFormatPrintData, previews or prints it, and disposes the
' window's parent form. The row variants read a labels-per-row count from t_pnt_form. With more
' than one label per row, they pack several source rows into one DataTable row whose columns carry
' the suffixes ".1" to ".n". With one or fewer, they fall back to PrintFormated.
' SetRelReportInitFilter separately fills bracketed placeholders in SQL text with values from a
' BasicDataEditor.
Option Strict Off
Option Explicit On


Imports System.Security
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports Easy.Win.Input

Partial Module ModBase
    '关联时过滤
    Private Function SetRelReportInitFilter(ByVal strSQL As String, ByVal BasicDataEditor As BasicDataEditor) As String
        Dim i As Integer
        Dim a As Integer
        Dim s As Char
        Dim m As Integer
        Dim strCol As String
        Dim strRow As String
        Dim c2 As EasyGrid
        Dim strGrid As String

        ' Scans the SQL for "[" placeholders. "[Name]" is replaced by the editor's value for Name,
        ' read through its default member. "[row,col]" or "[row,grid.col]" is replaced by a grid
        ' cell. In both cases single quotes in the value are doubled so it can sit inside an SQL
        ' string literal.
        i = InStr(strSQL, "[")
        While i > 0
            m = i
            ' m stops on the first "]" after i. With no closing "]" the loop ends at Len+1, and
            ' the decrement below makes m the last character.
            For m = i To Len(strSQL)
                s = Mid(strSQL, m, 1)
                If s = "]" Then Exit For
            Next
            m = m - 1
            ' m is now the last character of the name, so a name needs at least two characters:
            ' "[x]" gives m = i+1 and is skipped. Example: in "F1 = '[Code]'", i = 7 and "]" is at
            ' 12, so m = 11 and strCol = "Code". An editor value A'B becomes A''B, and the SQL
            ' becomes "F1 = 'A''B'".
            If m > i + 1 Then
                strCol = Mid(strSQL, i + 1, m - i)
                a = InStr(strCol, ",")
                If a = 0 Then
                    strCol = BasicDataEditor(strCol)
                    strCol = Replace(strCol, "'", "''")
                    strSQL = Left(strSQL, i - 1) & strCol & Mid(strSQL, m + 2)
                Else
                    ' Grid references need the editor's data window. Without one, the function
                    ' returns Nothing instead of the SQL.
                    If BasicDataEditor.BasicDataWindow Is Nothing Then Exit Function
                    ' The part after the comma names the column, optionally prefixed by a grid
                    ' name and a dot that select a named grid of the data window.
                    strGrid = Trim(EasyFC.GetSubString(strCol, ",", 2S))
                    a = InStr(strGrid, ".")
                    If a = 0 Then
                        c2 = BasicDataEditor.BasicDataWindow.Grid
                    Else
                        c2 = BasicDataEditor.BasicDataWindow.Grid(Left(strGrid, a - 1))
                        strGrid = Mid(strGrid, a + 1)
                    End If
                    strRow = Trim(EasyFC.GetSubString(strCol, ",", 1S))
                    ' An empty row part uses the grid's current row. Otherwise Val converts it, so
                    ' non-numeric text gives row 0.
                    If strRow = "" Then
                        strRow = c2.Row
                    Else
                        strRow = Val(strRow)
                    End If
                    ' A row outside the grid leaves the placeholder text in the SQL unchanged.
                    If strRow >= 0 And strRow < c2.Rows.Count Then
                        If c2.Cols.IndexOf(strGrid, True) >= 0 Then
                            strCol = c2.Item(strRow, strGrid)
                            strCol = Replace(strCol, "'", "''")
                            strSQL = Left(strSQL, i - 1) & strCol & Mid(strSQL, m + 2)
                        Else
                            MsgBox("没有定义的表格列：" & strGrid & "，请修改关联设置！", MsgBoxStyle.Exclamation, "提示")
                            ' Set to one character so the next search starts just after "[",
                            ' which leaves this placeholder in the SQL.
                            strCol = "["
                        End If
                    End If
                End If
                ' The search resumes after the inserted value, so brackets inside substituted
                ' data are not read as placeholders. In the example above, it restarts at
                ' 7+4=11, just past "A''B".
                i = InStr(i + Len(strCol), strSQL, "[")
            Else
                ' A name that is too short is skipped by moving one character past this "[".
                i = InStr(i + 1, strSQL, "[")
            End If
        End While
        SetRelReportInitFilter = strSQL
        Exit Function
    End Function

    '打印格式单
    Public Sub PrintFormated(ByVal Grid As EasyGrid, ByVal ItemClassID As String, ByVal FormatID As String, ByVal Preview As Boolean)
        Dim cr As Integer
        Dim dw As Easy.Win.MiriBex.DataWindow
        Dim o As EventHandler.OnFormatPrintEventArgs
        '将卡片打印设置应用到文本框上
        dw = ModMain.MiriBex.GetPrintDataWindow(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID)
        ' In ListBox mode each selected row is printed in turn. In other modes only the current
        ' row Grid.Row is printed.
        If Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox Then
            For cr = 0 To Grid.Rows.Count - 1
                If Grid.Rows(cr).Selected Then
                    '设置打印数据
                    SetPrintData(Grid, dw, cr)
                    '触发单据格式化打印修改事件
                    o = New EventHandler.OnFormatPrintEventArgs
                    o._ItemClassID = ItemClassID
                    o._PrintFormatID = FormatID
                    o._PrintDataWindow = dw
                    ' Event handlers see dw after the grid values are set and before output, so
                    ' they can adjust what gets printed.
                    IEventHandler._OnFormatPrint(o)
                    o = Nothing
                    If Preview Then
                        ModMain.EasyPrint.Preview(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw)
                        ' Preview shows only the first selected row.
                        Exit For
                    Else
                        ModMain.EasyPrint.Print(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw, False)
                    End If
                End If
            Next
        Else
            SetPrintData(Grid, dw, Grid.Row)
            '触发单据格式化打印修改事件
            o = New EventHandler.OnFormatPrintEventArgs
            o._ItemClassID = ItemClassID
            o._PrintFormatID = FormatID
            o._PrintDataWindow = dw
            IEventHandler._OnFormatPrint(o)
            o = Nothing
            If Preview Then
                ModMain.EasyPrint.Preview(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw)
            Else
                ModMain.EasyPrint.Print(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw, False)
            End If

        End If
        ' Disposing the form that hosts dw must come after the last Preview or Print call.
        dw.ParentForm.Dispose()
        dw = Nothing
    End Sub
    '含有多行的标签打印
    Public Sub PrintFormatedRow(ByVal Grid As EasyGrid, ByVal ItemClassID As String, ByVal FormatID As String, ByVal Preview As Boolean)
        Dim row, col, l, cr As Integer
        Dim ptsql As String
        Dim PrintTable As DataTable
        Dim Msg As MiriBex.frmSplash
        Dim dw As Easy.Win.MiriBex.DataWindow
        Dim dr As DataRow
        ' Quotes in both IDs are doubled before being embedded in the SQL literals.
        ptsql = "Select IsNull(FUserSourceString,'0') from t_pnt_form Where FClass=2 And FParentID='" & Replace(ItemClassID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'"
        ' l is the number of labels per printed row. It is the first tab-separated field of
        ' FUserSourceString with its first character dropped, so a field "C3" gives 3. A null
        ' setting is read as "0", which gives 0.
        l = Val(Mid(EasyFC.GetSubString(CnnMain.GetSingleValue(ptsql), vbTab, 1S), 2S))
        If l <= 1 Then
            '单列打印
            PrintFormated(Grid, ItemClassID, FormatID, Preview)
            Exit Sub
        End If
        '显示提示条信息，防止过多操作
        Msg = New MiriBex.frmSplash
        Msg.Label1.Text = "正在生成打印数据..."
        Msg.Show()
        Msg.Refresh()
        PrintTable = New DataTable
        '添加一个跟踪用列，记录该打印数据来源于第几行
        PrintTable.Columns.Add("valdalor_sys_row", GetType(Integer))
        dw = ModMain.MiriBex.GetPrintDataWindow(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID)
        '将打印按钮管理数据源的字段添加到中间打印临时表中，并设置Text属性变为对应的DBFieldName属性
        For Each cl As Object In dw.ControlsList
            If TypeOf (cl) Is EasyTextBox OrElse _
                        TypeOf (cl) Is BarCode OrElse _
                        TypeOf (cl) Is BarCode2 OrElse _
                        TypeOf (cl) Is EasyRadioButton OrElse _
                        TypeOf (cl) Is EasyCheckBox OrElse _
                        TypeOf (cl) Is EasyImage Then
                ' The table gets one column per distinct DB_FieldName. Only names matching a grid
                ' field plus "." and a slot number receive data from SetLabelPrintData; any other
                ' column stays empty.
                ptsql = cl.DB_FieldName
                If PrintTable.Columns.IndexOf(ptsql) = -1 Then
                    PrintTable.Columns.Add(ptsql)
                    cl.DB_FieldName = ptsql
                End If
            End If
        Next
        '新建临时打印表第一行
        dr = Nothing
        cr = 0
        If Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox Then
            For row = 0 To Grid.Rows.Count - 1
                If Grid.Rows(row).Selected Then
                    '循环取数据，每行设置l列，其中l为每行要求打印的数量
                    col = cr Mod l
                    If col = 0 Then
                        dr = PrintTable.NewRow
                        SetLabelPrintData(dr, Grid, row, 1)
                        '设置该行数据来源行
                        dr("valdalor_sys_row") = row
                    ElseIf col = l - 1 Then
                        SetLabelPrintData(dr, Grid, row, l)
                        '将此行添加到打印表中将其打印
                        PrintTable.Rows.Add(dr)
                        If Preview Then
                            ' Counting the completed row here keeps cr a multiple of l. This stops
                            ' the final add below from adding the same DataRow twice, which
                            ' DataTable rejects.
                            cr = cr + 1
                            Exit For
                        End If
                    Else
                        SetLabelPrintData(dr, Grid, row, (cr Mod l) + 1)
                    End If
                    cr = cr + 1
                End If

            Next
        Else
            ' The single current row fills only slot 1. cr stays 0, so the row is not added again
            ' below.
            dr = PrintTable.NewRow
            SetLabelPrintData(dr, Grid, Grid.Row, 1)
            '设置该行数据来源行
            dr("valdalor_sys_row") = Grid.Row
            PrintTable.Rows.Add(dr)
        End If

        '打印最后一行（由于最后一行根据列数打印的逻辑上和上面的逻辑不同故单独列出代码）
        If (cr Mod l) > 0 Then
            PrintTable.Rows.Add(dr)
        End If
        ''遍历打印表，批量按照格式打印
        If Preview AndAlso PrintTable.Rows.Count > 0 Then
            ' Plain controls are first filled from the recorded grid row, then SetFormatPrintData
            ' overlays the slot columns of the table row. Preview uses only the first table row.
            SetPrintData(Grid, dw, CInt(PrintTable.Rows(0)("valdalor_sys_row")))
            ModMain.MiriBex.SetFormatPrintData(PrintTable.Rows(0), dw)
            ModMain.EasyPrint.Preview(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw)
        Else
            For Each printRow As DataRow In PrintTable.Rows
                SetPrintData(Grid, dw, CInt(printRow("valdalor_sys_row")))
                ModMain.MiriBex.SetFormatPrintData(printRow, dw)
                ModMain.EasyPrint.Print(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw, False)
            Next
        End If
        dw.ParentForm.Dispose()
        dw = Nothing
        ' The splash stays open through both data generation and printing.
        Msg.Close()
        Msg.Dispose()
        Msg = Nothing
    End Sub
    '将Grid中某行的值赋到Dw对应的数据源的属性上、用于单据格式化打印
    Private Sub SetPrintData(ByVal Grid As EasyGrid, ByVal dw As Easy.Win.MiriBex.DataWindow, ByVal row As Integer)
        Dim r As Integer
        ' A control whose DB_FieldName the grid lacks keeps its previous value. This matters
        ' because the same dw is reused across rows.
        For Each cl As Object In dw.Controls
            Select Case True
                Case TypeOf (cl) Is EasyTextBox, TypeOf cl Is EasyCheckBox, TypeOf cl Is EasyRadioButton
                    If cl.DB_FieldName <> "" Then
                        If Grid.Cols.IndexOf(cl.DB_FieldName, False) >= 0 Then
                            cl.Value = Grid.Item(row, cl.DB_FieldName)
                        End If
                    End If
                Case TypeOf (cl) Is EasyImage
                    ' GetCellImage works on the underlying FlexGrid, whose indices include fixed
                    ' rows. With one fixed row, data row 0 is flex row 1.
                    r = row + Grid.FlexGrid.Rows.Fixed
                    If Grid.Cols.IndexOf(cl.DB_FieldName, False) >= 0 Then
                        cl.Image = Grid.FlexGrid.GetCellImage(r, cl.DB_FieldName)
                    End If
                Case TypeOf (cl) Is BarCode, TypeOf (cl) Is BarCode2
                    If cl.DB_FieldName <> "" Then
                        If Grid.Cols.IndexOf(cl.DB_FieldName, False) >= 0 Then
                            cl.Text = Grid.Item(row, cl.DB_FieldName)
                        End If
                    End If
            End Select
        Next
        ModMain.MiriBex.SetFormatPrintData(dw)
    End Sub
    '将数据设置到打印表的扩展行上
    Private Sub SetLabelPrintData(ByVal row As DataRow, ByVal Grid As EasyGrid, ByVal r As Integer, ByVal l As Integer)
        Dim i As Integer
        For i = 0 To Grid.Cols.Count - 1
            ' Grid cell (r, i) goes to column FieldName.l; for example, field Qty with l = 2 goes
            ' to "Qty.2". Grid columns without a matching table column are skipped.
            If row.Table.Columns.IndexOf(Grid.Cols(i).FieldName & "." & l) >= 0 Then
                row(Grid.Cols(i).FieldName & "." & l) = Grid.Item(r, i)
            End If
        Next
    End Sub

    '单据格式化打印
    Public Sub PrintFormated(ByVal dr As DataRow, ByVal ItemClassID As String, ByVal FormatID As String, ByVal Preview As Boolean)
        Dim dw As Easy.Win.MiriBex.DataWindow
        Dim o As EventHandler.OnFormatPrintEventArgs
        '将卡片打印设置应用到文本框上
        dw = ModMain.MiriBex.GetPrintDataWindow(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID)
        ' Values come straight from dr through MiriBex rather than through SetPrintData. The event
        ' still fires before output.
        ModMain.MiriBex.SetFormatPrintData(dr, dw)

        '触发单据格式化打印修改事件
        o = New EventHandler.OnFormatPrintEventArgs
        o._ItemClassID = ItemClassID
        o._PrintFormatID = FormatID
        o._PrintDataWindow = dw
        IEventHandler._OnFormatPrint(o)
        o = Nothing

        If Preview Then
            ModMain.EasyPrint.Preview(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw)
        Else
            ModMain.EasyPrint.Print(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw, False)
        End If
        dw.ParentForm.Dispose()
        dw = Nothing
    End Sub
    '含有多行的标签打印
    Public Sub PrintFormatedRow(ByVal dr As DataRow, ByVal ItemClassID As String, ByVal FormatID As String, ByVal Preview As Boolean)
        Dim l As Integer
        Dim ptsql As String
        Dim PrintTable As DataTable
        Dim Msg As MiriBex.frmSplash
        Dim dw As Easy.Win.MiriBex.DataWindow
        Dim newdr As DataRow
        ptsql = "Select IsNull(FUserSourceString,'0') from t_pnt_form Where FClass=2 And FParentID='" & Replace(ItemClassID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'"
        ' Unlike the grid overload, the whole value is used without splitting on tabs, with its
        ' first character dropped: "C3" gives 3.
        l = Val(Mid(CnnMain.GetSingleValue(ptsql), 2S))
        If l <= 1 Then
            '单列打印
            PrintFormated(dr, ItemClassID, FormatID, Preview)
            Exit Sub
        End If
        '显示提示条信息，防止过多操作
        Msg = New MiriBex.frmSplash
        Msg.Label1.Text = "正在生成打印数据..."
        Msg.Show()
        Msg.Refresh()
        PrintTable = New DataTable
        '添加一个跟踪用列，记录该打印数据来源于第几行
        PrintTable.Columns.Add("valdalor_sys_row", GetType(Integer))
        dw = ModMain.MiriBex.GetPrintDataWindow(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID)
        '将打印按钮管理数据源的字段添加到中间打印临时表中，并设置Text属性变为对应的DBFieldName属性
        For Each cl As Object In dw.ControlsList
            If TypeOf (cl) Is EasyTextBox OrElse _
                        TypeOf (cl) Is BarCode OrElse _
                        TypeOf (cl) Is BarCode2 OrElse _
                        TypeOf (cl) Is EasyRadioButton OrElse _
                        TypeOf (cl) Is EasyCheckBox OrElse _
                        TypeOf (cl) Is EasyImage Then
                ptsql = cl.DB_FieldName
                If PrintTable.Columns.IndexOf(ptsql) = -1 Then
                    PrintTable.Columns.Add(ptsql)
                    cl.DB_FieldName = ptsql
                End If
            End If
        Next

        newdr = Nothing
        newdr = PrintTable.NewRow
        ' There is only one source row, so only slot 1 is filled and the tracking column is 0.
        SetLabelPrintData(newdr, dr, 1)
        newdr("valdalor_sys_row") = 0
        PrintTable.Rows.Add(newdr)
        ModMain.MiriBex.SetFormatPrintData(PrintTable.Rows(0), dw)
        If Preview Then
            ModMain.EasyPrint.Preview(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw)
        Else
            ModMain.EasyPrint.Print(Easy.Win.EasyPrint.PrintTemplateClassEnum.Card, ItemClassID, FormatID, "", dw, True)
        End If
        dw.ParentForm.Dispose()
        dw = Nothing
        Msg.Close()
        Msg.Dispose()
        Msg = Nothing
    End Sub
    '将数据设置到打印表的扩展行上
    Private Sub SetLabelPrintData(ByVal row As DataRow, ByVal SrcRow As DataRow, ByVal l As Integer)
        Dim i As Integer
        For i = 0 To SrcRow.Table.Columns.Count - 1
            ' Uses the same mapping as the grid overload but by source column name, so column Name
            ' goes to "Name.1" when l is 1.
            If row.Table.Columns.IndexOf(SrcRow.Table.Columns(i).ColumnName & "." & l) >= 0 Then
                row(SrcRow.Table.Columns(i).ColumnName & "." & l) = SrcRow(i)
            End If
        Next
    End Sub

    'Structure定义
    Public Structure PromptStruct
        Dim PromptText As String
        Dim DefaultButton As MessageBoxDefaultButton
        Dim obj As Object
    End Structure

End Module

''FormShow常量
Public Enum FormShowConstants As Integer
    ''' <summary>
    ''' The values 0 and 1 stand for modeless and modal display.
    ''' </summary>
    vbModeless = 0
    vbModal = 1
End Enum
