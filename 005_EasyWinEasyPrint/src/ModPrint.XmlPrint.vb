' Prints a record's report through a freshly built C1Report and sends it to one printer or to each
' printer in a list, using settings read from a local SQLite configuration. PrintFormatedXML sets
' up the report, calls RenderReport, prints, and then tears the report down. It shares
' module-level state such as PrintInfo, PrinterList, PrintCopies and PrintID with other parts of
' ModPrint. The event handlers record the target printer in PrinterNameSendTo while output is
' produced. ResouceDispose returns that shared state to its starting values.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports C1.Win.C1Report
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Imports Easy.Win.Input.frmInput
Imports C1.C1PrintDocument
Imports Easy.Win.DB
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.MiriBex
Partial Module ModPrint

    '直接打印

    '位置坐标
    '打印当前位置

    Private Sub C1Report_StartSection(ByVal sender As Object, ByVal e As C1.Win.C1Report.ReportEventArgs) Handles C1Report.StartSection
        ' When the footer section starts, the data source is moved back to its first record, so
        ' footer fields bound to data read the first row and not the row where the detail pass
        ' stopped.
        If e.Section = SectionTypeEnum.Footer Then
            C1Report.DataSource.MoveFirst()
        End If
    End Sub

    ''' <summary>
    ''' 打印格式化文件
    ''' </summary>
    ''' <param name="ClassID">打印类型</param>
    ''' <param name="ParentID">打印单号</param>
    ''' <param name="FormatID">打印格式</param>
    ''' <param name="RecordSource">数据源</param>
    ''' <param name="ReportDefinitionXmlFileName">报表定义XML文件名</param>
    ''' <param name="ReportName">打印标题</param>
    ''' <param name="ShowPrinterSettingsDialog">是否显示打印机、纸张等打印设置窗体</param>
    Public Sub PrintFormatedXML(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, Optional ByVal ReportDefinitionXmlFileName As String = "", Optional ByVal ReportName As String = "", Optional ByVal ShowPrinterSettingsDialog As Boolean = True)

        ' With an empty ClientSN, a CheckEnabled result of zero or more shows FrmAbout modally and
        ' printing then continues. Any negative result skips the form.
        If EasyUser.ClientSN = "" Then
            Select Case EasyUser.CheckEnabled
                Case Is >= 0
                    Dim TmpForm As New FrmAbout
                    TmpForm.ShowDialog()
                    TmpForm.Dispose()
                    TmpForm = Nothing
                Case -1
            End Select
        End If
        Dim DBConn As EasyDBConnection
        Dim Num As Integer

        ' Cleared so that it only holds a name set by this job's print event handlers.
        PrinterNameSendTo = ""

        '检查是否有打印机
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            ' Exits before any report object or splash form exists, so nothing needs cleaning up
            ' on this path.
            MsgBox(EasyUser.GetLanguageText("Print.frmPrint.StrFolder.Prompt3", "没有安装打印机！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        Dim frm As New frmSplash
        frm.Show()
        frm.Refresh()

        '创建报表
        C1Report = New C1.Win.C1Report.C1Report()

        ' PageSettings margins are in hundredths of an inch, so 38 is 0.38 inch on each side.
        Dim ps As PageSettings = C1Report.Document.PrinterSettings.DefaultPageSettings
        ps.Margins.Left = 38
        ps.Margins.Top = 38
        ps.Margins.Right = 38
        ps.Margins.Bottom = 38

        ' The enum joins as its number. For example, 3, "A01" and "F1" give "MiriBex-3-A01-F1".
        PrintID = "MiriBex-" & ClassID & "-" & ParentID & "-" & FormatID
        ModPrint.ParentID = ParentID
        ModPrint.FormatID = FormatID
        AttachPrintID = ""

        '读取打印设置
        DBConn = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        ' Settings are read only when the local configuration connection opens. Otherwise
        ' PrintInfo, PrinterList and PrintCopies keep whatever values they already had.
        If EasyUser.GetLocalConfigConnection(DBConn) Then
            ReadProjSetting(C1Report.Document, DBConn, , , "")
            ReadPrintOption(DBConn)
            ReadPrinterList(DBConn)
        End If
        DBConn.Dispose()
        DBConn = Nothing

        ' The dialog is created once and reused on later calls, so its printer choice carries over
        ' between jobs.
        If PrinterSettingsDlg Is Nothing Then
            PrinterSettingsDlg = New PrintDialog
            PrinterSettingsDlg.AllowSomePages = True
            PrinterSettingsDlg.AllowSelection = True
        End If

        ' The dialog appears only when the caller asks for it, PrintInfo.Redirect is set, and list
        ' printing is off or the list is empty. For example, with Redirect True, isListPrint True
        ' and two listed printers, the condition is false and the job goes to the list-printing
        ' branch below.
        If (ShowPrinterSettingsDialog AndAlso PrintInfo.Redirect) And (Not PrintInfo.isListPrint Or PrinterList.Count = 0) Then
            frm.Hide()
            PrinterSettingsDlg.PrinterSettings = C1Report.Document.PrinterSettings
            PrinterSettingsDlg.PrinterSettings.Copies = PrintCopies
            ' Cancelling resets PrintCopies to 1 and disposes the report and splash form without
            ' printing anything.
            If PrinterSettingsDlg.ShowDialog = DialogResult.Cancel Then
                PrintCopies = 1
                C1Report.Dispose()
                C1Report = Nothing
                frm.Close()
                frm.Dispose()
                frm = Nothing
                Exit Sub
            End If
        End If

        frm.Show()
        frm.Refresh()
        Dim blnRendered As Boolean = False
        Try
            blnRendered = RenderReport(ClassID, ParentID, FormatID, RecordSource, ReportDefinitionXmlFileName, ReportName)
        Catch
            frm.Close()
            frm.Dispose()
            Throw
        End Try
        If Not blnRendered Then
            frm.Close()
            frm.Dispose()
            frm = Nothing
        Else
            frm.Close()
            frm.Dispose()
            frm = Nothing
            ' This repeats the dialog condition without the caller flag. The dialog's settings are
            ' used only when it was shown; otherwise only the copy count is applied.
            ' ReadProjSetting runs again after the printer settings are assigned.
            If PrintInfo.Redirect And (Not PrintInfo.isListPrint Or PrinterList.Count = 0) Then
                If ShowPrinterSettingsDialog Then
                    C1Report.Document.PrinterSettings = PrinterSettingsDlg.PrinterSettings
                Else
                    C1Report.Document.PrinterSettings.Copies = PrintCopies
                End If
                ReadProjSetting(C1Report.Document, DBConn, , "", "None")
                C1Report.Document.Print()
            ElseIf PrintInfo.isListPrint And PrinterList.Count > 0 Then
                With C1Report.Document
                    ' Collection indexes start at 1. A failure on one printer is shown in a
                    ' message box and the loop moves on to the next printer.
                    For Num = 1 To PrinterList.Count
                        Try
                            .PrinterSettings.PrinterName = PrinterList.Item(Num)
                            ReadProjSetting(C1Report.Document, DBConn, , "", "None")
                            .PrinterSettings.Copies = PrintCopies
                            .Print()
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End Try
                    Next
                End With
            Else
                ' This branch covers the case where Redirect is off and list printing does not
                ' apply. The document goes to its current printer with PrintCopies copies.
                C1Report.Document.PrinterSettings.Copies = PrintCopies
                C1Report.Document.Print()
            End If
        End If

        ' Cleanup runs whether or not rendering succeeded. PrintInfo and PrintCopies are reset, so
        ' every call depends on reading the settings afresh.
        C1Report.Document.Dispose()
        C1Report.Clear()
        C1Report.Dispose()
        C1Report = Nothing
        '重新复位
        PrintInfo = Nothing
        PrintCopies = 1

        Exit Sub
    End Sub

    ''' <summary>
    ''' 获得列标题
    ''' </summary>
    Private Function GetCaption(ByVal sCaption As String) As String
        ' Parts equal to the first part are dropped and the others are appended without a
        ' separator. For example, "Qty|Qty|Total" gives "QtyTotal", and "A|B|B" gives "ABB". An
        ' empty caption returns "数据列".
        GetCaption = ""
        Dim i As Integer
        Dim str1 As String
        Dim rst As Object
        If sCaption = "" Then
            Return "数据列"
        End If

        rst = sCaption.Split(CChar("|"))
        str1 = rst(0)
        GetCaption = str1
        For i = 1 To UBound(rst)
            If rst(i) <> str1 Then
                GetCaption = GetCaption & rst(i)
            End If
        Next
        Return GetCaption
    End Function

#Region "资源释放" '资源释放

    ''' <summary>
    ''' doc, ColInfoList and GridInfoList are used without null checks, so they must exist when this
    ''' is called. PrinterList gets a new empty Collection rather than Nothing, so Count stays
    ''' usable afterwards.
    ''' </summary>
    Friend Sub ResouceDispose()
        PrintObject = Nothing
        PrintObjects = Nothing
        doc.Dispose()
        doc = Nothing
        If C1Report IsNot Nothing Then
            C1Report.Dispose()
            C1Report = Nothing
        End If

        PrintID = ""
        PrintInfo = Nothing
        ColInfoList.Clear()
        ColInfoList = Nothing
        GridInfoList.Clear()
        GridInfoList = Nothing
        PrinterList = New Collection

        OffsetLeft = 0
        OffsetTop = 0
        FirstMarginTop = 0
        FirstMarginLeft = 0
        LastBlockY = 0
        PageHeight = 0
        PageOffset = 0
        PageH = 0
        ScrollX = 0
        ScrollY = 0
        PrintContainer = Nothing
        PageFooterHeight = 0
        PageHeaderHeight = 0
        CurrentX = 0
        CurrentY = 0
        SingleRow = False
        PrintCopies = 1
        NotSelectPrinters = False

    End Sub

#End Region

#Region "判断使用的那个打印机"
    Private Sub doc_PrintQueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles doc.PrintQueryPageSettings
        ' Stores the printer that the document's page settings point to each time page settings
        ' are queried.
        PrinterNameSendTo = e.PageSettings.PrinterSettings.PrinterName
    End Sub
#End Region
#Region "重载 判断发送打印的打印机"
    Private Sub C1Report_PrintSection(ByVal sender As Object, ByVal e As C1.Win.C1Report.ReportEventArgs) Handles C1Report.PrintSection
        ' Each printed section overwrites PrinterNameSendTo with the report document's current
        ' printer name, so after a list print it holds the last printer used.
        PrinterNameSendTo = C1Report.Document.PrinterSettings.PrinterName
    End Sub
#End Region

End Module
