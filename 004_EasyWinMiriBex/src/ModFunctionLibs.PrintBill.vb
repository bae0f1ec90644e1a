' Prints grid rows as multi-column labels and prints bills through a hidden bill form.
' PrintMultiColumnPrintData packs the qualifying grid rows into DataTable rows of DataColumns
' slots each, then previews the first row or prints every row through the print data window. The
' bill overloads chain together: the template-and-ID overload loads one bill into a hidden
' BillManagerForm. The form overload picks a format and either prints the form's page directly or
' hands off to the export-type overload. The two batch overloads reuse one hidden form for many
' bill IDs while BatchProcessing is True. SetPrintVisible re-evaluates visibility expressions on a
' data window's controls.
Imports Easy.Win.DB
Imports Easy.Win.EasyPrint
Imports Easy.Win.Input
Imports C1.Win.C1Command
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport

Partial Module ModFunctionLibs
#Region "打印多列数据的标签"
    ''' <summary>
    ''' 打印多列的数据标签，DataColumns变量指定列数。
    ''' </summary>
    Private Sub SetPrintVisible(ByVal dw As DataWindow)
        ' Each control type is governed by a different flag: DB_Print for simple controls and grid
        ' columns, DB_Anchor = 1 for panels, and DB_Filter for grids. An expression that throws is
        ' swallowed, leaving that control's current visibility as it was.
        For Each c As Object In dw.ControlsX
            Select Case True
                Case TypeOf c Is EasyTextBox, TypeOf c Is EasyCheckBox, TypeOf c Is EasyRadioButton, TypeOf c Is EasyImage, TypeOf c Is EasyLabel, TypeOf c Is Line, TypeOf c Is BarCode, TypeOf c Is BarCode2
                    If c.DB_VisibleExpress <> "" AndAlso c.DB_Print Then
                        Try
                            c.DB_Visible = IIf(GetBaseItemExpressionValue(dw, c.DB_VisibleExpress), 1, 0)
                        Catch ex As Exception

                        End Try
                    End If
                Case TypeOf c Is Input.Panel
                    If c.DB_VisibleExpress <> "" AndAlso c.DB_Anchor = 1 Then
                        Try
                            c.DB_Visible = IIf(GetBaseItemExpressionValue(dw, c.DB_VisibleExpress), 1, 0)
                        Catch ex As Exception

                        End Try
                    End If
                Case TypeOf c Is EasyGrid
                    If c.DB_VisibleExpress <> "" AndAlso c.DB_Filter Then
                        Try
                            c.DB_Visible = IIf(GetBaseItemExpressionValue(dw, c.DB_VisibleExpress), 1, 0)
                        Catch ex As Exception

                        End Try
                    End If
                    For i As Integer = 0 To c.Cols.Count - 1
                        If c.Cols(i).DB_VisibleExpress <> "" AndAlso c.Cols(i).DB_Print Then
                            Try
                                c.Cols(i).DB_Visible = IIf(GetBaseItemExpressionValue(dw, c.Cols(i).DB_VisibleExpress), 1, 0)
                                ' Grid columns also need the grid's own Visible property synced,
                                ' because DB_Visible alone is an integer flag kept alongside it.
                                c.Cols(i).Visible = IIf(c.Cols(i).DB_Visible > 0, True, False)
                            Catch ex As Exception

                            End Try
                        End If
                    Next
            End Select
        Next
    End Sub
    ''' <summary>
    ''' DataColumns must be at least 1, because t Mod 0 raises a DivideByZeroException. When
    ''' PreviewPrompt is False, the labels go straight to the printer.
    ''' </summary>
    Public Sub PrintMultiColumnPrintData(ByVal [Class] As PrintTemplateClassEnum, ByVal QueryID As String, ByVal FormatID As String, ByVal Grid As EasyGrid, ByVal DataColumns As Integer, ByVal PreviewPrompt As Boolean)
        Dim Preview As Boolean
        If PreviewPrompt Then
            Select Case MsgBox("是否进行预览？", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "提示")
                Case MsgBoxResult.Yes
                    Preview = True
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        Dim f As New frmSplash
        f.Label1.Text = "正在生成打印数据..."
        f.Show()
        f.Refresh()
        Dim dt As New DataTable
        Dim PrintDW As DataWindow = GetPrintDataWindow([Class], QueryID, FormatID)
        ' Builds one DataTable column per distinct bound field. In the Grid class, a leading
        ' "reportgrid." (11 characters, any case) is stripped, so "ReportGrid.FQty" becomes
        ' "FQty". The control is renamed to match, so SetPrintDataForDataRow can find its column.
        For Each c In PrintDW.ControlsList
            If TypeOf c Is EasyTextBox OrElse TypeOf c Is BarCode OrElse TypeOf c Is BarCode2 OrElse TypeOf c Is EasyRadioButton OrElse TypeOf c Is EasyCheckBox OrElse TypeOf c Is EasyImage Then
                Dim fn As String
                If [Class] = PrintTemplateClassEnum.Grid AndAlso LCase(Left(c.DB_FieldName, 11)) = "reportgrid." Then
                    fn = Mid(c.DB_FieldName, 12)
                Else
                    fn = c.DB_FieldName
                End If
                If dt.Columns.IndexOf(fn) = -1 Then
                    dt.Columns.Add(fn)
                End If
                c.DB_FieldName = fn
            End If
        Next
        Dim drTemp As DataRow = Nothing
        Dim t As Integer
        ' In ListBox selection mode only selected rows count; in any other mode every row counts.
        ' t numbers the counted rows, and t Mod DataColumns picks the label slot.
        For i As Integer = 0 To Grid.Rows.Count - 1
            If Grid.SelectionMode <> C1.Win.C1FlexGrid.SelectionModeEnum.ListBox OrElse (Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox AndAlso Grid.Rows(i).Selected) Then
                ' Example with DataColumns = 3 and 7 counted rows: t = 0, 1, 2 fill slots 1 to 3
                ' and add the row; t = 3, 4, 5 do the same; t = 6 starts a third row that ends up
                ' with slot 1 filled only.
                Select Case t Mod DataColumns
                    ' When DataColumns = 1, Case 0 and Case DataColumns - 1 are both 0 and Select
                    ' Case takes the first match. This branch therefore adds the row itself.
                    Case 0
                        drTemp = dt.NewRow
                        SetLabelPrintData(drTemp, Grid, i, 1)
                        If DataColumns = 1 Then
                            dt.Rows.Add(drTemp)
                            If Preview Then
                                ' In preview only the first label row is wanted. t is advanced
                                ' here because Exit For skips the increment below. This leaves t
                                ' Mod DataColumns at 0, so the partial-row check does not add the
                                ' same row twice.
                                t += 1
                                Exit For
                            End If
                        End If
                    Case DataColumns - 1
                        SetLabelPrintData(drTemp, Grid, i, DataColumns)
                        dt.Rows.Add(drTemp)
                        If Preview Then
                            t += 1
                            Exit For
                        End If
                    Case Else
                        SetLabelPrintData(drTemp, Grid, i, t Mod DataColumns + 1)
                End Select
                t += 1
            End If
        Next
        ' Adds a last, partly filled row: in the 7-row example, 7 Mod 3 = 1. When no rows qualify,
        ' t stays 0 and nothing is added.
        If t Mod DataColumns > 0 Then
            dt.Rows.Add(drTemp)
        End If
        ' Preview shows only the first DataTable row. Printing sends one job per row, loading that
        ' row's values into PrintDW each time.
        If Preview Then
            If dt.Rows.Count > 0 Then
                SetPrintDataForDataRow(dt.Rows(0), PrintDW)
                EasyPrint.Preview([Class], QueryID, FormatID, "", PrintDW)
            End If
        Else
            For Each dtr As DataRow In dt.Rows
                SetPrintDataForDataRow(dtr, PrintDW)
                EasyPrint.Print([Class], QueryID, FormatID, "", PrintDW, True)
            Next
        End If
        dt.Dispose()
        dt = Nothing
        f.Close()
        f.Dispose()
        f = Nothing
    End Sub
#End Region

#Region "单据打印"

    ''' <summary>
    ''' 打印模版编号为TemplateID内码为BillID的单据，使用FormatID指定的格式，并将生成的结果以ExportType指定的类型导出到FileName文件。
    ''' </summary>
    Public Sub PrintBill(ByVal TemplateID As String, ByVal BillID As Integer, ByVal FormatID As String, ByVal ExportType As ExportTypeEnum, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String)
        ' A Nothing FormatID also equals "" in Visual Basic string comparison, so it too triggers
        ' format selection. If selection yields Nothing or "", the method does nothing.
        If FormatID = "" Then
            FormatID = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Bill, TemplateID, True, Nothing, Nothing, False)
        End If
        If FormatID <> "" Then
            Dim f As New frmSplash
            f.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
            f.Show()
            f.Refresh()
            ' The form is never shown. It serves only to load the template, command set and record
            ' that the print code reads from.
            Dim BFC As New BillManagerForm
            BFC.TemplateID = TemplateID
            BFC.DataWindow1.LoadTemplate(TemplateID)
            SetReadOnly(BFC.DataWindow1, True)
            LoadCommand(BFC, TemplateID)
            ' The record is positioned before the load event is raised, so the event's data window
            ' already holds the bill.
            BFC.DataWindow1.MoveToRecord(BillID)
            Dim ea As New EventHandler.LoadEventArgs
            ea._DataWindow = BFC.DataWindow1
            ea._TemplateID = TemplateID
            IEventHandler._Load(BFC, ea)
            ea = Nothing

            f.Close()
            f.Dispose()
            f = Nothing
            ' The splash is closed first, so that any save-as dialog from the export overload is
            ' not covered by it.
            PrintBill(BFC, FormatID, ExportType, ShowSaveAsDialog, FileName)
            BFC.Dispose()
            BFC = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 打印单据窗体Form上的单据，Preview指定是否调用打印触前打印预览
    ''' </summary>
    Public Sub PrintBill(ByVal Form As BillManagerForm, ByVal Preview As Boolean, Optional ByVal DefaultFormatID As String = Nothing, Optional ByVal FastReturnDefaultFormat As Boolean = True, Optional ByVal ShowFormatSelDlg As Boolean = True)
        Dim FormatID As String
        ' With the dialog off, DefaultFormatID is used as is. Nothing then means nothing is
        ' printed, and "" means the form's own page is printed.
        If ShowFormatSelDlg = True Then
            FormatID = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Bill, Form.TemplateID, FastReturnDefaultFormat, DefaultFormatID, Nothing, Not Form.cmdUseFormatPrint.Checked)
        Else
            FormatID = DefaultFormatID
        End If
        If IsNothing(FormatID) = False Then
            ' An empty format ID prints the on-screen page under the job name "MiriBex-" plus the
            ' template ID. Event handlers can veto it by setting Cancel in BeforePrint.
            If FormatID = "" Then
                Dim e As New EventHandler.BeforePrintEventArgs
                e._DataWindow = Form.DataWindow1
                e._BillID = Form.DataWindow1.CurBillID
                e._TemplateID = Form.DataWindow1.TemplateID
                e._PrintFormatID = ""
                IEventHandler._BeforePrint(Form, e)
                If e.Cancel = False Then
                    If Preview Then
                        EasyPrint.Preview("MiriBex-" & Form.TemplateID, Form.DataWindow1.Page, Form.DataWindow1.TemplateName)
                    Else
                        EasyPrint.Print("MiriBex-" & Form.TemplateID, Form.DataWindow1.Page, Form.DataWindow1.TemplateName, True)
                    End If
                End If
                e = Nothing
                ' The log entry depends only on PrinterNameSendTo being non-empty. The bill number
                ' and printer name come from the current record and are SQL-encoded before being
                ' written.
                If EasyPrint.PrinterNameSendTo <> "" Then
                    EasyUser.WriteOperateLog("打印数据" & Form.DataWindow1.TemplateName & "[" & Form.DataWindow1.BaseItemValue("FBillNo") & "]到" & EasyFC.SQLEncode(EasyPrint.PrinterNameSendTo) & "，内码：" & Form.DataWindow1.CurBillID, LogTypeEnum.Print)
                End If
            Else
                ' A chosen format goes to the export overload with ShowSaveAsDialog True and no
                ' file name.
                PrintBill(Form, FormatID, IIf(Preview, ExportTypeEnum.Preview, ExportTypeEnum.Print), True, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The return value is never assigned, so every path returns 0. Printing is refused while the
    ''' current account connection is not the main one.
    ''' </summary>
    Public Function PrintBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True, Optional ByVal DefaultFormatID As String = Nothing, Optional ByVal FastReturnDefaultFormat As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        Dim FormatID As String
        Dim i As Integer
        ' The format is chosen once for the whole batch. Each bill is then printed with that
        ' format and no further dialog, and Nothing from the selector cancels the batch.
        FormatID = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Bill, TemplateID, FastReturnDefaultFormat, DefaultFormatID, Nothing, False)
        If IsNothing(FormatID) Then Exit Function
        Dim f As New frmSplash
        f.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        f.Show()
        f.Refresh()
        ' BatchProcessing stays True while bills are printed and is reset to False once the loop
        ' ends.
        BatchProcessing = True
        Dim BFC As New BillManagerForm
        BFC.TemplateID = TemplateID
        BFC.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BFC.DataWindow1, True)
        LoadCommand(BFC, TemplateID)
        Dim e As New EventHandler.LoadEventArgs
        e._DataWindow = BFC.DataWindow1
        e._TemplateID = TemplateID
        IEventHandler._Load(BFC, e)
        e = Nothing
        ' The total is counted up front only to show progress such as "(2/5)" in the splash.
        Dim TotalRows As Integer
        If OnlySelectedRow Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then TotalRows += 1
            Next
        Else
            TotalRows = Grid.Rows.Count
        End If
        Dim j As Integer
        For i = 0 To Grid.Rows.Count - 1
            If OnlySelectedRow = False Or (OnlySelectedRow And Grid.Rows(i).Selected) Then
                ' Each counted row must have an FBillID column. The single hidden form is moved to
                ' that bill and reused rather than rebuilt per row.
                BFC.DataWindow1.MoveToRecord(Grid.Item(i, "FBillID"))
                PrintBill(BFC, False, FormatID, True, False)
                j += 1
                f.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & "打印，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & j & "/" & TotalRows & ")..."
                f.Refresh()
            End If
        Next
        BatchProcessing = False
        BFC.Dispose()
        BFC = Nothing
        f.Dispose()
        f = Nothing
    End Function

    ''' <summary>
    ''' Same flow as the grid overload, but every row of dt is printed and must carry an FBillID
    ''' value.
    ''' </summary>
    Public Function PrintBill(ByVal TemplateID As String, ByVal dt As DataTable, Optional ByVal DefaultFormatID As String = Nothing, Optional ByVal FastReturnDefaultFormat As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        Dim FormatID As String
        Dim i As Integer
        FormatID = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Bill, TemplateID, FastReturnDefaultFormat, DefaultFormatID, Nothing, False)
        If IsNothing(FormatID) Then Exit Function
        Dim f As New frmSplash
        f.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        f.Show()
        f.Refresh()
        BatchProcessing = True
        Dim BFC As New BillManagerForm
        BFC.TemplateID = TemplateID
        BFC.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BFC.DataWindow1, True)
        LoadCommand(BFC, TemplateID)
        Dim e As New EventHandler.LoadEventArgs
        e._DataWindow = BFC.DataWindow1
        e._TemplateID = TemplateID
        IEventHandler._Load(BFC, e)
        e = Nothing

        For i = 0 To dt.Rows.Count - 1
            BFC.DataWindow1.MoveToRecord(dt.Rows(i).Item("FBillID"))
            PrintBill(BFC, False, FormatID, True, False)
            ' Progress uses i + 1, so the third row of five shows "(3/5)".
            f.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & "打印，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & i + 1 & "/" & dt.Rows.Count & ")..."
            f.Refresh()
        Next
        BatchProcessing = False
        BFC.Dispose()
        BFC = Nothing
        f.Dispose()
        f = Nothing
    End Function

#End Region

End Module
