Imports C1.C1PrintDocument
Imports Easy.Win.MiriBex

Partial Friend Module ModPrint

#Region "导出"

    ''' <summary>
    ''' Exports the grid to an Excel file the user chooses (ExportExcelData); ExportDisplayText
    ''' writes the displayed texts instead of the values.
    ''' </summary>
    Public Sub ExportData(ByVal Title As String, ByVal FilterText As String, ByVal Grid As EasyGrid, ByVal ExportFooter As Boolean, ByVal ExportRowNumber As Boolean, ByVal DefaultFileName As String, ByVal ExportDisplayText As Boolean)
        ' FilterIndex is not passed on, so the save dialog opens with its default of 1, the .xls
        ' filter.
        ExportExcelData(Title, FilterText, Grid, ExportFooter, ExportRowNumber, DefaultFileName, ExportDisplayText)
    End Sub

    ''' <summary>
    ''' Chooses a print format of Class for ParentID (frmPrintFormatSel). Returns its FFormatID, ""
    ''' for the built-in default template, or Nothing when cancelled. With UseBtnDefault and
    ''' FastReturnDefaultFormat, a format the user set as the button default (saved under
    ''' Key-BtnDefaultFormatID) is returned without asking.
    ''' </summary>
    Public Function PrintFormatSel(ByVal [Class] As PrintTemplateClassEnum, ByVal ParentID As String, ByVal DefaultFormatID As String, ByVal Key As String, ByVal ShowDefaultFormat As Boolean, ByVal UseBtnDefault As Boolean, ByVal FastReturnDefaultFormat As Boolean) As String
        ' Without a Key, one is built from the class number and ParentID, so each pair keeps its
        ' own saved value. If CInt([Class]) is 2 and ParentID is "A", the key is
        ' "EasyPrint.PrintFormatSel-2-A".
        If Key = "" Then Key = "EasyPrint.PrintFormatSel-" & CInt([Class]) & "-" & ParentID
        If UseBtnDefault AndAlso FastReturnDefaultFormat Then
            ' vbNullChar marks a missing setting. A stored empty string still counts as a saved
            ' choice and is returned at once.
            Dim BtnDefault As String = EasyUser.ReadLocalValue(Key & "-BtnDefaultFormatID", vbNullChar)
            If BtnDefault <> vbNullChar Then Return BtnDefault
        End If

        Dim frm As New frmPrintFormatSel
        frm.Class = [Class]
        frm.ParentID = ParentID
        frm.DefaultFormatID = DefaultFormatID
        frm.Key = Key
        frm.ShowDefaultFormat = ShowDefaultFormat
        Dim Result As String = Nothing
        ' Result stays Nothing unless the dialog ends with OK and exactly one list item is
        ' selected. That item's Tag holds the format ID.
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK AndAlso frm.ListView1.SelectedItems.Count = 1 Then
            Result = CStr(frm.ListView1.SelectedItems(0).Tag)
        End If
        ' The form is disposed only after its ListView selection has been read.
        frm.Dispose()
        frm = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' Writes the formatted print of a data window to a PDF file: FileName, or a file the user
    ''' chooses when ShowSaveAsDialog (FileName is then the suggestion).
    ''' </summary>
    Public Sub ExportToPDF(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal FormatedDataWindow As Object, ByVal ShowSaveAsDialog As Boolean, Optional ByVal FileName As String = "")
        ShowAboutWhenUnregistered(True)

        Dim MarginLeft, MarginTop, MarginRight, MarginBottom As Integer
        ' The job is set up before the save dialog because the suggested file name comes from
        ' doc.DocumentName, which NewFormatedJob reads from FFormatName. The margins are also
        ' filled here for GenerateDocument.
        NewFormatedJob(ClassID, ParentID, FormatID, "", FormatedDataWindow, MarginLeft, MarginTop, MarginRight, MarginBottom)

        ' The dialog also appears when no FileName was given, even if ShowSaveAsDialog is False.
        If ShowSaveAsDialog OrElse FileName = "" Then
            Dim dlg As New System.Windows.Forms.SaveFileDialog
            dlg.Filter = "pdf文件(*.pdf)|*.pdf"
            dlg.FileName = IIf(FileName = "", doc.DocumentName, FileName)
            If dlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                dlg.Dispose()
                ' ResouceDispose runs on this cancel exit as well as at the end. Both ways out
                ' after NewFormatedJob therefore call it.
                ResouceDispose()
                Exit Sub
            End If
            FileName = dlg.FileName
            dlg.Dispose()
        End If

        Dim Splash As New frmSplash
        Splash.Label1.Text = "正在生成pdf文件..."
        Splash.Show()
        Splash.Refresh()
        ' PrintContainer must be assigned before GetPrintObjects and GenerateDocument fill doc.
        ' Only then is doc written to the PDF.
        PrintContainer = FormatedDataWindow
        GetPrintObjects(True)
        GenerateDocument(PrintObjects, MarginLeft, MarginTop, MarginRight, MarginBottom)
        doc.ExportToPDF(FileName, False)
        Splash.Close()
        Splash.Dispose()
        Splash = Nothing

        ResouceDispose()
    End Sub

    ''' <summary>
    ''' A new document for a format print (as PreviewFormated sets it up): the format's page, margins
    ''' and fixed page texts from t_pnt_form, then the user's default scheme. The margins are
    ''' returned for GenerateDocument.
    ''' </summary>
    Private Sub NewFormatedJob(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal AttachPrintID As String, ByVal FormatedDataWindow As Object, ByRef MarginLeft As Integer, ByRef MarginTop As Integer, ByRef MarginRight As Integer, ByRef MarginBottom As Integer)
        PrinterNameSendTo = ""
        ' PrintID joins the class number, ParentID, FormatID and, when present, AttachPrintID.
        ' With class number 1, ParentID "P", FormatID "F" and no attachment it is "MiriBex-1-P-F".
        ' With AttachPrintID "A" it is "MiriBex-1-P-F-A".
        PrintID = "MiriBex-" & CInt(ClassID) & "-" & ParentID & "-" & FormatID & IIf(AttachPrintID = "", "", "-") & AttachPrintID
        ' Basic, Bill and Report map to their format types, and every other class maps to Other.
        Select Case ClassID
            Case PrintTemplateClassEnum.Basic
                PrintTypeID = PrintTemplateTypeEnum.BasicFormat
            Case PrintTemplateClassEnum.Bill
                PrintTypeID = PrintTemplateTypeEnum.BillFormat
            Case PrintTemplateClassEnum.Report
                PrintTypeID = PrintTemplateTypeEnum.ReportFormat
            Case Else
                PrintTypeID = PrintTemplateTypeEnum.Other
        End Select
        ModPrint.ParentID = ParentID
        ModPrint.FormatID = FormatID
        ModPrint.AttachPrintID = AttachPrintID

        doc = New C1PrintDocument()
        PrintInfo = New PrintInfo(NotSelectPrinters)
        ' A data window is taken as given, or through its Parent when the object sits inside one.
        ' In any other case the module field keeps its earlier value.
        If TypeOf FormatedDataWindow Is DataWindow Then
            ModPrint.FormatedDataWindow = FormatedDataWindow
        ElseIf FormatedDataWindow IsNot Nothing AndAlso TypeOf FormatedDataWindow.Parent Is DataWindow Then
            ModPrint.FormatedDataWindow = FormatedDataWindow.Parent
        End If

        Dim dr As DataRow
        ' Any exception in this block is swallowed. A missing or bad format row therefore leaves
        ' the document, PrintInfo and the margins as they were when the failure happened.
        Try
            ' A width or height of NULL or 0 becomes 190 or 210, and a NULL FFixPrint becomes 0.
            ' For the Other class the ParentID filter is left out. Single quotes are doubled in
            ' both IDs.
            dr = CnnMain.GetSingleRow("Select FFormatName,FPageName,FPageWidth=case isnull(FPageWidth,0) when 0 then 190 else FPageWidth end, FPageHeight=case isnull(FPageHeight,0) when 0 then 210 else FPageHeight end,FFixPrint=isnull(FFixPrint,0),FMarginLeft,FMarginTop,FMarginRight,FMarginBottom,FPageDirection,FPageHeaderText,FPageHeaderAlign,FPageHeaderFont,FPageFooterText,FPageFooterAlign,FPageFooterFont from t_pnt_form Where FClass=" & CInt(ClassID) & IIf(ClassID = PrintTemplateClassEnum.Other, "", " And FParentID='" & Replace(ParentID, "'", "''") & "'") & " And FFormatID='" & Replace(FormatID, "'", "''") & "'")
            doc.DocumentName = dr.Item("FFormatName")
            PrintInfo.DocumentName = dr.Item("FFormatName")
            Dim conv As New Unit
            ' The page height and every margin are converted from centimetres to twips and then
            ' divided by rt.
            PageH = conv.ConvertUnit(dr.Item("FPageHeight"), UnitTypeEnum.Cm, UnitTypeEnum.Twip) / rt
            MarginLeft = conv.ConvertUnit(dr.Item("FMarginLeft"), UnitTypeEnum.Cm, UnitTypeEnum.Twip) / rt
            MarginTop = conv.ConvertUnit(dr.Item("FMarginTop"), UnitTypeEnum.Cm, UnitTypeEnum.Twip) / rt
            MarginRight = conv.ConvertUnit(dr.Item("FMarginRight"), UnitTypeEnum.Cm, UnitTypeEnum.Twip) / rt
            MarginBottom = conv.ConvertUnit(dr.Item("FMarginBottom"), UnitTypeEnum.Cm, UnitTypeEnum.Twip) / rt
            conv = Nothing
            Dim FontCnv As New FontConverter
            ' The fixed header text goes through SetDataText with the resolved data window, and
            ' NULL becomes an empty string. The footer follows the same steps.
            PrintInfo.PageHeaderFixed.Text = SetDataText(ModPrint.FormatedDataWindow, EasyFC.IsNull(dr.Item("FPageHeaderText"), "", "", False))
            PrintInfo.PageHeaderFixed.Align = EasyFC.IsNull(dr.Item("FPageHeaderAlign"), AlignHorzEnum.Center, "", False)
            ' A font is set only when its column is not NULL, and FontConverter parses the stored
            ' string.
            If Not IsDBNull(dr.Item("FPageHeaderFont")) Then PrintInfo.PageHeaderFixed.Font = FontCnv.ConvertFromString(dr.Item("FPageHeaderFont"))
            PrintInfo.PageFooterFixed.Text = SetDataText(ModPrint.FormatedDataWindow, EasyFC.IsNull(dr.Item("FPageFooterText"), "", "", False))
            PrintInfo.PageFooterFixed.Align = EasyFC.IsNull(dr.Item("FPageFooterAlign"), AlignHorzEnum.Center, "", False)
            If Not IsDBNull(dr.Item("FPageFooterFont")) Then PrintInfo.PageFooterFixed.Font = FontCnv.ConvertFromString(dr.Item("FPageFooterFont"))
            FontCnv = Nothing

            ' The paper size is found by matching FPageName against the paper sizes of the
            ' document's printer.
            doc.PageSettings.PaperSize = doc.PageSettings.PrinterSettings.PaperSizes(GetPaperSizeIndex(doc.PageSettings.PrinterSettings.PaperSizes, dr.Item("FPageName"), ""))
            doc.PageSettings.Margins.Left = MarginLeft
            doc.PageSettings.Margins.Top = MarginTop
            doc.PageSettings.Margins.Right = MarginRight
            doc.PageSettings.Margins.Bottom = MarginBottom
            ' The page is landscape only when FPageDirection equals "横向".
            doc.PageSettings.Landscape = (dr.Item("FPageDirection") = "横向")
            PrintInfo.FixedPrint = dr.Item("FFixPrint")
            ' A fixed print turns SingleRow off.
            If PrintInfo.FixedPrint Then SingleRow = False
        Catch ex As Exception
        End Try
        dr = Nothing

        ' The default scheme is read from the local SQLite configuration only when
        ' GetLocalConfigConnection succeeds. These reads come after the format's settings have
        ' been applied to doc.
        Dim cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(cnn) Then
            ReadProjSetting(doc, cnn, "默认方案", "", "")
            ReadPrintOption(cnn, "默认方案")
            ReadItemInfo(cnn, "默认方案")
            ReadGridInfo(cnn, "默认方案")
            ReadGridColInfo(cnn, "默认方案")
            ReadPrinterList(cnn, "默认方案")
        End If
        ' The connection is disposed whether or not the configuration was found.
        cnn.Dispose()
        cnn = Nothing
    End Sub

#End Region

End Module
