' Builds printouts from data in two ways. PreviewFormatedXML creates a fresh C1Report in a shared
' module-level field and binds a preview form to its document. It then asks RenderReport to fill
' it, applies the locally stored "默认方案" settings, shows the preview, and releases everything.
' PrintRender loads a custom print data window, copies the first record's fields into its bound
' controls and any grid rows into its grids, and hands it to PreviewFormated or PrintFormated.
' PreviewFormatedXML assigns the shared fields PrintID, PrintTypeID, ParentID, FormatID and
' AttachPrintID before it calls RenderReport.
Option Strict Off
Option Explicit On

Imports System.Drawing

Imports C1.C1Excel
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports Easy.Win.EasyUser.RemotingServer
Imports Easy.Win.Input

Imports System.IO
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid.EasyGrid
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports System.Windows.Forms.PrintDialog
Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.DB

Partial Module ModPrint
#Region "定义变量"

#End Region

#Region "输出XML格式"
    ''' <summary>
    ''' Renders a report for the given template into a modal preview; nothing appears if no printer
    ''' is installed or RenderReport returns False.
    ''' </summary>
    Public Sub PreviewFormatedXML(ByVal ClassID As PrintTemplateClassEnum,
            ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable,
            Optional ByVal ReportDefinitionXmlFileName As String = "",
                                         Optional ByVal ReportName As String = "")

        ' With no client serial number, CheckEnabled runs, and a non-negative result shows the
        ' about dialog modally before the preview is built; a negative result skips the dialog and
        ' continues.
        If EasyUser.ClientSN = "" Then
            Dim mResult As Integer = EasyUser.CheckEnabled
            If mResult >= 0 Then
                Dim frm As FrmAbout
                frm = New FrmAbout
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            End If
        End If

        ' The send-to printer name is cleared on every run, and the run stops right after the
        ' warning when no printer is installed.
        PrinterNameSendTo = ""
        If Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox(EasyUser.GetLanguageText("Print.frmPrint.StrFolder.Prompt3", "没有安装打印机！"), vbExclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If


        ' The splash is refreshed so it paints before the rendering work blocks the UI thread.
        Dim frmSplash As New frmSplash
        frmSplash.Show()
        frmSplash.Refresh()


        ' ClassID concatenates as its numeric value, e.g. class 3, parent "P01", format "F1" gives
        ' "MiriBex-3-P01-F1".
        PrintID = "MiriBex-" & ClassID & "-" & ParentID & "-" & FormatID
        PrintTypeID = Easy.Win.EasyPrint.PrintTemplateTypeEnum.XMLFormat

        ' The ModPrint qualifier is required because the parameters ParentID and FormatID hide the
        ' module fields of the same names.
        ModPrint.ParentID = ParentID
        ModPrint.FormatID = FormatID
        AttachPrintID = ""


        ' The preview is bound to this report's document before rendering, so the content
        ' RenderReport produces is what the form displays.
        C1Report = New C1Report
        Dim frmPreview As New frmPreview
        With frmPreview.C1PrintPreview1
            .Document = C1Report.Document
            .PrinterSettings = C1Report.Document.PrinterSettings
            .PageSettings = C1Report.Document.DefaultPageSettings
            ' Margins of 38 are written both to the printer's default page settings and to the
            ' preview's own page settings, so the two agree.
            .PageSettings.PrinterSettings.DefaultPageSettings.Margins.Left = 38
            .PageSettings.PrinterSettings.DefaultPageSettings.Margins.Top = 38
            .PageSettings.PrinterSettings.DefaultPageSettings.Margins.Right = 38
            .PageSettings.PrinterSettings.DefaultPageSettings.Margins.Bottom = 38
            .PageSettings.Margins.Left = 38
            .PageSettings.Margins.Top = 38
            .PageSettings.Margins.Right = 38
            .PageSettings.Margins.Bottom = 38
        End With

        ' Saved settings are applied and the preview is shown only when rendering succeeds; on
        ' failure only the splash is closed.
        If RenderReport(ClassID, ParentID, FormatID, RecordSource, ReportDefinitionXmlFileName, ReportName) Then
            Dim EasyDBConnection As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            ' Project, print-option and printer-list settings come from the local SQLite
            ' configuration only if that connection is obtained; otherwise the document keeps its
            ' defaults.
            If EasyUser.GetLocalConfigConnection(EasyDBConnection) = True Then
                ReadProjSetting(C1Report.Document, EasyDBConnection, "默认方案", "", "")
                ReadPrintOption(EasyDBConnection, "默认方案")
                ReadPrinterList(EasyDBConnection, "默认方案")
            End If
            EasyDBConnection.Dispose()
            EasyDBConnection = Nothing
            frmPreview.C1PrintPreview1.Document.DocumentName = ReportName
            ' Reflow re-lays out the pages after the stored settings and document name have been
            ' applied.
            frmPreview.C1PrintPreview1.Reflow()


            ' The splash is closed before the modal preview opens, so it does not stay on screen
            ' behind or over it.
            frmSplash.Close()
            frmSplash.Dispose()
            frmSplash = Nothing

            frmPreview.ShowDialog()
        Else

            frmSplash.Close()
            frmSplash.Dispose()
            frmSplash = Nothing
        End If
        ' This cleanup runs on both the success and the failure path.
        frmPreview.Dispose()
        frmPreview = Nothing

        ' The document, the report contents and the report itself are released, and the shared
        ' field is set to Nothing so no disposed report stays reachable through it.
        C1Report.Document.Dispose()
        C1Report.Clear()
        C1Report.Dispose()
        C1Report = Nothing

        PrintInfo = Nothing
    End Sub

#End Region

#Region "输出用一行打印"

    ''' <summary>
    ''' Fills a custom print window from the first row of RecordSource and from GridSource, then
    ''' previews or prints it.
    ''' </summary>
    Public Sub PrintRender(ByVal Preview As Boolean, ByVal ClassID As PrintTemplateClassEnum,
ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, ByVal GridSource As DataTable, Optional ByVal ReportName As String = "", Optional ByVal ShowPrinterSettingsDialog As Boolean = True)


        ' An empty RecordSource returns before any window is loaded; only row 0 is ever read.
        If RecordSource.Rows.Count <= 0 Then Exit Sub

        Dim DataWindow As Easy.Win.MiriBex.DataWindow = MiriBex.GetCustomPrintDataWindow(ClassID, ParentID, FormatID)

        Dim CustomControls As Object
        For Each CustomControls In DataWindow.ControlsList
            If TypeOf CustomControls Is EasyTextBox OrElse TypeOf CustomControls Is EasyRadioButton Then
                If CustomControls.DB_FieldName <> "" Then
                    Dim intX As Object = RecordSource.Columns.IndexOf(CustomControls.DB_FieldName)
                    ' IndexOf returns -1 for a missing column, so a control bound to a field that
                    ' RecordSource lacks keeps its current value.
                    If intX >= 0 Then
                        CustomControls.Value = EasyFC.IsNull(RecordSource.Rows(0).Item(CustomControls.DB_FieldName), "", "", False)
                    End If
                End If
            ElseIf TypeOf CustomControls Is EasyCheckBox Then
                If CustomControls.DB_FieldName <> "" Then
                    Dim intX As Object = RecordSource.Columns.IndexOf(CustomControls.DB_FieldName)
                    If intX >= 0 Then
                        ' A null field counts as False, so the check box gets 1 for a true value
                        ' and 0 otherwise.
                        CustomControls.Value(False) = IIf(EasyFC.IsNull(RecordSource.Rows(0).Item(CustomControls.DB_FieldName), False, "", False), 1, 0)
                    End If
                End If
            ElseIf TypeOf CustomControls Is EasyImage Then
                If Trim(CustomControls.DB_FieldName) <> "" Then
                    Dim intX As Object = RecordSource.Columns.IndexOf(CustomControls.DB_FieldName)
                    If intX >= 0 Then
                        ' Store type 0 keeps the image bytes in the field itself; any other type
                        ' treats the field as a file name under the server image path.
                        If CustomControls.DB_StoreType = 0 Then
                            If Not IsDBNull(RecordSource.Rows(0).Item(CustomControls.DB_FieldName)) Then
                                CustomControls.StoreFileData = RecordSource.Rows(0).Item(CustomControls.DB_FieldName)
                                ' A non-empty byte array is decoded into an Image; an empty array
                                ' or a DBNull clears both the stored bytes and the image.
                                If CustomControls.StoreFileData.Length > 0 Then
                                    Dim mstream As New System.IO.MemoryStream(CType(CustomControls.StoreFileData, Byte()))
                                    CustomControls.Image = System.Drawing.Image.FromStream(mstream)
                                    mstream = Nothing
                                Else
                                    CustomControls.StoreFileData = Nothing
                                    CustomControls.image = Nothing
                                End If
                            Else
                                CustomControls.StoreFileData = Nothing
                                CustomControls.image = Nothing
                            End If
                        Else
                            CustomControls.Image = Nothing
                            If EasyFC.IsNull(RecordSource.Rows(0).Item(CustomControls.DB_FieldName), "", "", False) <> "" Then
                                ' The location joins the ImageLoadServer prefix, the first
                                ' "|"-separated part of DB_ServerStorePath as GetSubString returns
                                ' it, a "/" and the field value.
                                CustomControls.ImageLocation = EasyFC.ImageLoadServer(CnnMain) & EasyFC.GetSubString(CustomControls.DB_ServerStorePath, "|", 1) & "/" & RecordSource.Rows(0).Item(CustomControls.DB_FieldName)
                            Else
                                CustomControls.ImageLocation = ""
                            End If
                            CustomControls.StoreFileData = Nothing
                        End If

                    End If
                End If
            ElseIf TypeOf CustomControls Is BarCode OrElse TypeOf CustomControls Is BarCode2 Then
                If Trim(CustomControls.DB_FieldName) <> "" Then
                    Dim intX As Object = RecordSource.Columns.IndexOf(CustomControls.DB_FieldName)
                    If intX >= 0 Then
                        CustomControls.Text = EasyFC.IsNull(RecordSource.Rows(0).Item(CustomControls.DB_FieldName), "", "", False)
                    End If
                End If
            ElseIf TypeOf CustomControls Is EasyColor Then
                If Trim(CustomControls.DB_FieldName) <> "" Then
                    Dim intX As Object = RecordSource.Columns.IndexOf(CustomControls.DB_FieldName)
                    If intX >= 0 Then
                        ' A null color field falls back to the control's EmptyColorRGB.
                        CustomControls.Value(False) = EasyFC.IsNull(RecordSource.Rows(0).Item(CustomControls.DB_FieldName), CustomControls.EmptyColorRGB, "", False)
                    End If
                End If
            Else
                ' Grids are filled only when GridSource is given; control types not matched above
                ' are left unchanged.
                If TypeOf CustomControls Is EasyGrid AndAlso Not GridSource Is Nothing Then
                    With CType(CustomControls, EasyGrid)
                        .Fill(GridSource, False, False, True)
                    End With
                End If
            End If

        Next

        ' The print data is set only after every control has been populated, so it reflects the
        ' filled values.
        MiriBex.SetFormatPrintData(DataWindow)
        ' ShowPrinterSettingsDialog is passed only on the print path; preview ignores it.
        If (Preview = True) Then
            PreviewFormated(ClassID, ParentID, FormatID, "", DataWindow)
        Else
            PrintFormated(ClassID, ParentID, FormatID, "", DataWindow, ShowPrinterSettingsDialog, True)
        End If


        ' The window is disposed after the preview or print call returns.
        DataWindow.Dispose()
        DataWindow = Nothing

    End Sub
#End Region

End Module
