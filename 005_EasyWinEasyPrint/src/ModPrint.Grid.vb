Imports System.Drawing.Printing
Imports C1.C1PrintDocument
Imports Easy.Win.MiriBex

Partial Friend Module ModPrint

#Region "预览/打印表格及容器"

    ''' <summary>
    ''' 预览表格：the grid's rows laid out as a table under the titles and above the notes.
    ''' </summary>
    Public Sub PreviewGrid(ByVal PrintID As String, ByVal Grid As EasyGrid, ByVal Title As String, ByVal SubTitle1 As String, ByVal SubTitle2 As String, ByVal SubTitle3 As String, ByVal AttachNote1 As String, ByVal AttachNote2 As String, ByVal AttachNote3 As String)
        ShowAboutWhenUnregistered(True)
        Dim Splash As New frmSplash
        Splash.Show()
        Splash.Refresh()

        PrepareGridPrint(PrintID, Grid, Title, SubTitle1, SubTitle2, SubTitle3, AttachNote1, AttachNote2, AttachNote3)
        GenerateDocument(PrintObjects)

        ShowPreview(Splash)
    End Sub

    ''' <summary>
    ''' 打印表格. Returns without printing when no printer is installed or the printer dialog is
    ''' cancelled; AfterPrint is raised when the document was sent.
    ''' </summary>
    Public Sub PrintGrid(ByVal PrintID As String, ByVal Grid As EasyGrid, ByVal Title As String, ByVal SubTitle1 As String, ByVal SubTitle2 As String, ByVal SubTitle3 As String, ByVal AttachNote1 As String, ByVal AttachNote2 As String, ByVal AttachNote3 As String, Optional ByVal ShowPrinterSettingsDialog As Boolean = True)
        ShowAboutWhenUnregistered(True)
        If Not PrintersInstalled() Then Exit Sub
        PrepareGridPrint(PrintID, Grid, Title, SubTitle1, SubTitle2, SubTitle3, AttachNote1, AttachNote2, AttachNote3)
        PrintGenerated(ShowPrinterSettingsDialog)
    End Sub

    ''' <summary>
    ''' 预览容器：the visible controls of a form, panel or data window printed where they stand.
    ''' </summary>
    Public Sub PreviewDirect(ByVal PrintID As String, ByVal PrintDataContainer As Object, ByVal DocumentName As String)
        ShowAboutWhenUnregistered(True)
        Dim Splash As New frmSplash
        Splash.Show()
        Splash.Refresh()

        PrepareDirectPrint(PrintID, PrintDataContainer, DocumentName)
        GenerateDocument(PrintObjects)

        ShowPreview(Splash)
    End Sub

    ''' <summary>打印容器.</summary>
    Public Sub PrintDirect(ByVal PrintID As String, ByVal PrintDataContainer As Object, ByVal DocumentName As String, Optional ByVal ShowPrinterSettingsDialog As Boolean = True)
        ShowAboutWhenUnregistered(True)
        If Not PrintersInstalled() Then Exit Sub
        PrepareDirectPrint(PrintID, PrintDataContainer, DocumentName)
        PrintGenerated(ShowPrinterSettingsDialog)
    End Sub

    ''' <summary>
    ''' Without a registered client the About window (with the trial notice) is shown first, as
    ''' the template prints do.
    ''' </summary>
    Private Sub ShowAboutWhenUnregistered(ByVal ShowProgress As Boolean)
        If ShowProgress AndAlso EasyUser.ClientSN = "" Then
            If EasyUser.CheckEnabled() >= 0 Then
                Dim dlg As New FrmAbout()
                dlg.ShowDialog()
                dlg.Dispose()
                dlg = Nothing
            End If
        End If
    End Sub

    Private Function PrintersInstalled() As Boolean
        If Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            '没有打印机或者可用的打印机
            MsgBox(EasyUser.GetLanguageText("Print.frmPrint.StrFolder.Prompt3", "没有安装打印机！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A new document and print settings for PrintID, with the user's default scheme read from
    ''' the local configuration.
    ''' </summary>
    Private Sub NewPrintJob(ByVal PrintID As String, ByVal PrintTypeID As PrintTemplateTypeEnum)
        PrinterNameSendTo = ""
        ModPrint.PrintID = PrintID
        ModPrint.PrintTypeID = PrintTypeID
        ModPrint.ParentID = ""
        ModPrint.FormatID = ""
        ModPrint.AttachPrintID = ""
        ModPrint.FormatedDataWindow = Nothing
        FirstMarginTop = 0
        FirstMarginLeft = 0
        PageOffset = 0

        doc = New C1PrintDocument()
        PrintInfo = New PrintInfo(NotSelectPrinters)

        Dim cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(cnn) Then
            ReadProjSetting(doc, cnn, "默认方案", "", "")
            ReadPrintOption(cnn, "默认方案")
            ReadItemInfo(cnn, "默认方案")
            ReadGridInfo(cnn, "默认方案")
            ReadGridColInfo(cnn, "默认方案")
            ReadPrinterList(cnn, "默认方案")
        End If
        cnn.Dispose()
        cnn = Nothing
    End Sub

    Private Sub PrepareGridPrint(ByVal PrintID As String, ByVal Grid As EasyGrid, ByVal Title As String, ByVal SubTitle1 As String, ByVal SubTitle2 As String, ByVal SubTitle3 As String, ByVal AttachNote1 As String, ByVal AttachNote2 As String, ByVal AttachNote3 As String)
        NewPrintJob(PrintID, PrintTemplateTypeEnum.Report)
        ' A text saved as fixed in the scheme wins over the caller's.
        SetItemText(PrintInfo.Title, Title)
        SetItemText(PrintInfo.SubTitle1, SubTitle1)
        SetItemText(PrintInfo.SubTitle2, SubTitle2)
        SetItemText(PrintInfo.SubTitle3, SubTitle3)
        SetItemText(PrintInfo.AttachNote1, AttachNote1)
        SetItemText(PrintInfo.AttachNote2, AttachNote2)
        SetItemText(PrintInfo.AttachNote3, AttachNote3)
        PrintInfo.isListPrint = True
        PrintInfo.DocumentName = IIf(Title = "", PrintID, Title)
        doc.DocumentName = PrintInfo.DocumentName

        ' The grid is the only object; report templates place it at the top, below the titles.
        PrintContainer = Grid
        ReDim PrintObjects(0)
        With PrintObjects(0)
            .obj = Grid
            .Top = 0
            .Left = 0
        End With
        PrintObject = PrintObjects
    End Sub

    Private Sub SetItemText(ByVal Item As PageItem, ByVal Text As String)
        If Not Item.Fixed Then Item.Text = IIf(Text Is Nothing, "", Text)
    End Sub

    Private Sub PrepareDirectPrint(ByVal PrintID As String, ByVal PrintDataContainer As Object, ByVal DocumentName As String)
        NewPrintJob(PrintID, PrintTemplateTypeEnum.Basic)
        If DocumentName <> "" Then
            PrintInfo.DocumentName = DocumentName
            doc.DocumentName = DocumentName
        End If
        If TypeOf PrintDataContainer Is DataWindow Then
            ModPrint.FormatedDataWindow = PrintDataContainer
        End If
        PrintContainer = PrintDataContainer
        GetPrintObjects(TypeOf PrintDataContainer Is DataWindow)
    End Sub

    ''' <summary>Shows the generated document in the preview window, then releases the job.</summary>
    Private Sub ShowPreview(ByVal Splash As frmSplash)
        Dim frm As New frmPreview
        frm.C1PrintPreview1.Document = doc
        Splash.Close()
        Splash.Dispose()
        Splash = Nothing
        Print = False
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

        ResouceDispose()
    End Sub

    ''' <summary>
    ''' Generates the document and sends it to the chosen printer, or to each printer of the list
    ''' print, then raises AfterPrint and releases the job.
    ''' </summary>
    Private Sub PrintGenerated(ByVal ShowPrinterSettingsDialog As Boolean)
        Dim Printed As Boolean = False
        If PrintInfo.isListPrint And PrinterList.Count > 0 Then
            For i As Integer = 1 To PrinterList.Count
                Try
                    doc.PageSettings.PrinterSettings.PrinterName = PrinterList.Item(i)
                    GenerateDocument(PrintObjects)
                    doc.PageSettings.PrinterSettings.Copies = PrintCopies
                    doc.Print(True)
                    Printed = True
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End Try
            Next
        Else
            If ShowPrinterSettingsDialog AndAlso PrintInfo.Redirect Then
                If PrinterSettingsDlg Is Nothing Then
                    PrinterSettingsDlg = New PrintDialog
                    PrinterSettingsDlg.AllowSomePages = True
                    PrinterSettingsDlg.AllowSelection = True
                End If
                PrinterSettingsDlg.PrinterSettings = doc.PageSettings.PrinterSettings
                PrinterSettingsDlg.PrinterSettings.Copies = PrintCopies
                If PrinterSettingsDlg.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                    ResouceDispose()
                    Exit Sub
                End If
                doc.PageSettings.PrinterSettings = PrinterSettingsDlg.PrinterSettings
            Else
                doc.PageSettings.PrinterSettings.Copies = PrintCopies
            End If
            GenerateDocument(PrintObjects)
            doc.Print(True)
            Printed = True
        End If

        If Printed Then
            Dim AfterPrintE As New EventHandler.AfterPrintEventArgs
            AfterPrintE.m_PrintID = PrintID
            AfterPrintE.m_PrintTypeID = PrintTypeID
            AfterPrintE.ParentID = ParentID
            AfterPrintE.FormatID = FormatID
            AfterPrintE.AttachPrintID = AttachPrintID
            If TypeOf ModPrint.FormatedDataWindow Is DataWindow Then AfterPrintE._FormatedDataWindow = ModPrint.FormatedDataWindow
            IEventHandler._AfterPrint(AfterPrintE)
        End If
        ResouceDispose()
    End Sub

#End Region

#Region "表格输出"

    ''' <summary>
    ''' The print settings of a grid (GridInfoList, keyed by the grid's name), made with the
    ''' defaults when the scheme holds none. The entry is marked printed (Value 1) so the page
    ''' settings dialog lists it, and keeps the grid for the preview's column sizing.
    ''' </summary>
    Private Function GetGridInfo(ByVal Grid As EasyGrid) As GridInfo
        Dim GridName As String = Grid.Name
        If GridName = "" Then GridName = Grid.UpdateTableName
        If IsNothing(GridInfoList) Then GridInfoList = New InfoList
        Dim Item As InfoItem = GridInfoList.Item(GridName)
        If Item Is Nothing OrElse Not TypeOf Item.tag Is GridInfo Then
            Dim NewInfo As New GridInfo
            NewInfo.HeaderRowHeight = 30
            NewInfo.BodyRowHeight = 25
            If SingleRow Then NewInfo.RepeatFooterDoc = False
            Item = New InfoItem(GridName, "1", "", NewInfo)
            GridInfoList.Add(Item)
            Item = GridInfoList.Item(GridName)
        End If
        Item.Value = 1
        Dim Info As GridInfo = CType(Item.tag, GridInfo)
        If Info.HeaderFont Is Nothing Then Info.HeaderFont = Grid.FlexGrid.Styles.Fixed.Font
        If Info.BodyFont Is Nothing Then Info.BodyFont = Grid.FlexGrid.Styles.Normal.Font
        Info.Grd = Grid
        Return Info
    End Function

    ''' <summary>
    ''' Rows the table routines print: the grid's body rows, then its visible footer rows (read
    ''' from FooterGrid at CurRow minus the body rows).
    ''' </summary>
    Private Function GridPrintRows(ByVal Grid As EasyGrid) As Integer
        Dim Rows As Integer = Grid.FlexGrid.Rows.Count - Grid.FlexGrid.Rows.Fixed
        If Grid.ShowFooter Then
            For i As Integer = 0 To Grid.FooterGrid.Rows.Count - 1
                If Grid.FooterGrid.Rows(i).HeightDisplay > 0 Then Rows += 1
            Next
        End If
        Return Rows
    End Function

    ''' <summary>The bottom of the body area on a page, measured like Top (from the printable area's top).</summary>
    Private Function BodyBottom() As Integer
        Return CInt(doc.BodyAreaSize.Height + doc.PageHeader.Height)
    End Function

    ''' <summary>
    ''' Where the grid starts on a new page: below the repeated page head (titles and the objects
    ''' above the grid, when RepeatHeaderDoc), else at the top of the body.
    ''' </summary>
    Private Function GridTopOnNewPage(ByVal Grid As Object, ByVal GridInfo As GridInfo) As Integer
        Dim Top As Integer = PageHeaderHeight
        If GridInfo.RepeatHeaderDoc AndAlso Not PrintInfo.FixedPrint Then
            Dim SaveLastBlockY As Integer = LastBlockY
            CurrentY = 0
            GenerateDoc(True)
            ' The re-entrant call stops at the first grid with OffsetTop set for it.
            Dim ParentA As Integer = 0
            For Each o As StruObjInfo In PrintObjects
                If o.obj Is Grid Then
                    If PrintTypeID <> PrintTemplateTypeEnum.Report Then ParentA = CInt((o.Top + ScrollY) / rt)
                    Exit For
                End If
            Next
            Top = Math.Max(ParentA + OffsetTop - PageOffset, CurrentY)
            If Top < PageHeaderHeight Then Top = PageHeaderHeight
            LastBlockY = SaveLastBlockY
        End If
        Return Top
    End Function

    ''' <summary>
    ''' Records where the table's header was drawn on this page (for the preview's column sizing)
    ''' and the printed widths of the grid's columns.
    ''' </summary>
    Private Sub NoteRenderedTable(ByVal Grid As EasyGrid, ByVal GridInfo As GridInfo, ByVal Table As RenderTable, ByVal Area As MeasureInfo)
        Dim HeaderHeight As Double = 0
        For i As Integer = 0 To Table.Header.Rows.Count - 1
            HeaderHeight += Table.Header.Rows(i).Height
        Next
        Dim n As Integer = 0
        If GridInfo.HeaderBound IsNot Nothing Then n = GridInfo.HeaderBound.Length
        ReDim Preserve GridInfo.HeaderBound(n)
        GridInfo.HeaderBound(n).PageIndex = Area.Page
        GridInfo.HeaderBound(n).Bound = New Rectangle(CInt(Area.RenderedArea.Left), CInt(Area.RenderedArea.Top), CInt(Area.Width), CInt(HeaderHeight))

        Dim GridName As String = Grid.Name
        If GridName = "" Then GridName = Grid.UpdateTableName
        For c As Integer = 0 To Grid.FlexGrid.Cols.Count - 1
            Dim ColItem As InfoItem = ColInfoList.Item(GridName & "-" & c.ToString.Trim)
            If ColItem IsNot Nothing AndAlso ColItem.Value = 1 AndAlso TypeOf ColItem.tag Is GridColInfo Then
                Dim Printed As Integer = Val(ColItem.Describe)
                If Printed >= 0 AndAlso Printed < Table.Columns.Count Then
                    CType(ColItem.tag, GridColInfo).ColActualContentWidth = CInt(Table.Columns(Printed).Width)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The grid's rows, page by page: each table holds the header and the rows that fit below
    ''' Top (GenerateTable), drawn at (Left, Top); the rest continue on new pages. Afterwards the
    ''' next objects are placed below the table's end (LastBlockY makes GenerateDoc re-anchor).
    ''' </summary>
    Private Sub GenerateTableDoc(ByVal Grid As Object, ByVal Left As Integer, ByVal Top As Integer)
        Dim Grd As EasyGrid = CType(Grid, EasyGrid)
        Dim GridInfo As GridInfo = GetGridInfo(Grd)
        Dim Rows As Integer = GridPrintRows(Grd)
        Dim CurRow As Integer = 0
        Dim StartRow As Integer
        Dim Table As RenderTable
        Dim Area As MeasureInfo = Nothing
        GridInfo.HeaderBound = Nothing

        ' A page that cannot hold the header and one row is left for the next one.
        If Top + GridInfo.HeaderRowHeight + Grd.FlexGrid.Rows.DefaultSize + 10 > BodyBottom() AndAlso Top > PageHeaderHeight Then
            doc.NewPageConfigure()
            doc.NewPage()
            Top = GridTopOnNewPage(Grid, GridInfo)
        End If

        Do
            StartRow = CurRow
            Table = GenerateTable(Grd, CurRow, Rows, GridInfo, Left, Top)
            If Not Table Is Nothing Then
                Area = doc.RenderDirect(Left, Top, Table)
                NoteRenderedTable(Grd, GridInfo, Table, Area)
                CurrentY = CInt(Area.RenderedArea.Bottom)
                Table.Dispose()
                Table = Nothing
            End If
            If CurRow >= Rows OrElse Rows = 0 Then Exit Do
            ' GenerateTable ends a grid that makes no progress (CurRow = Rows); this stops anything else.
            If CurRow = StartRow AndAlso Area Is Nothing Then Exit Do

            If GridInfo.RepeatFooterDoc AndAlso Not SingleRow Then
                LastBlockY = CurrentY
                GenerateDocAfterGrid(Grid)
            End If
            doc.NewPageConfigure()
            doc.NewPage()
            Top = GridTopOnNewPage(Grid, GridInfo)
            Area = Nothing
        Loop

        ' The objects after the grid keep their designed gap below the table's real end.
        If CurrentY <= 0 Then CurrentY = Top
        LastBlockY = Math.Max(CurrentY, 1)
    End Sub

    ''' <summary>
    ''' The grid one group of SingleRows rows at a time (each with its header), the groups set
    ''' apart by GridInfo.SeperateHeight and, with SeperateLine, a dashed line between them.
    ''' </summary>
    Private Sub GenerateTableDoc_SingleRow(ByVal Grid As Object, ByVal Left As Integer, ByVal Top As Integer)
        Dim Grd As EasyGrid = CType(Grid, EasyGrid)
        Dim GridInfo As GridInfo = GetGridInfo(Grd)
        Dim Rows As Integer = GridPrintRows(Grd)
        Dim CurRow As Integer = 0
        Dim StartRow As Integer
        Dim Table As RenderTable
        Dim Area As MeasureInfo
        Dim FreshPage As Boolean = False
        GridInfo.HeaderBound = Nothing

        Do While CurRow < Rows
            StartRow = CurRow
            Table = GenerateTable(Grd, CurRow, Rows, GridInfo, Left, Top)
            If Table Is Nothing Then
                If CurRow >= Rows Then Exit Do
                ' The group did not fit below Top: it is tried again on a new page (a group
                ' that does not fit a whole page was reported and ended by GenerateTable).
                If FreshPage Then Exit Do
                doc.NewPageConfigure()
                doc.NewPage()
                Top = GridTopOnNewPage(Grid, GridInfo)
                FreshPage = True
                Continue Do
            End If
            Area = doc.RenderDirect(Left, Top, Table)
            NoteRenderedTable(Grd, GridInfo, Table, Area)
            Table.Dispose()
            Table = Nothing
            FreshPage = False
            CurrentY = CInt(Area.RenderedArea.Bottom)
            Top = CurrentY + GridInfo.SeperateHeight
            If CurRow < Rows AndAlso GridInfo.SeperateLine AndAlso Not PrintInfo.CoverPrint Then
                Dim y As Integer = CurrentY + GridInfo.SeperateHeight \ 2
                Dim ld As New LineDef(Color.Gray, 0.5)
                Dim x As Integer = Left
                Do While x + 5 <= Left + Area.Width
                    doc.RenderDirectLine(x, y, x + 5, y, ld)
                    x += 10
                Loop
            End If
            If CurRow = StartRow Then Exit Do
        Loop

        If CurrentY <= 0 Then CurrentY = Top
        LastBlockY = Math.Max(CurrentY, 1)
    End Sub

    ''' <summary>
    ''' Fixed (form-like) printing: the grid's rows fill its designed box (GenerateTableFixed);
    ''' rows that do not fit continue in the same box on the next pages.
    ''' </summary>
    Private Sub GenerateTableFixedDoc(ByVal Grid As Object, ByVal Left As Integer, ByVal Top As Integer)
        Dim Grd As EasyGrid = CType(Grid, EasyGrid)
        Dim GridInfo As GridInfo = GetGridInfo(Grd)
        Dim Rows As Integer = GridPrintRows(Grd)
        Dim CurRow As Integer = 0
        Dim StartRow As Integer
        Dim Table As RenderTable
        Dim Area As MeasureInfo
        GridInfo.HeaderBound = Nothing

        Do
            StartRow = CurRow
            Table = GenerateTableFixed(Grd, CurRow, Rows, GridInfo, Left, Top)
            If Table Is Nothing Then Exit Do
            Area = doc.RenderDirect(Left, Top, Table)
            NoteRenderedTable(Grd, GridInfo, Table, Area)
            Table.Dispose()
            Table = Nothing
            If CurRow >= Rows OrElse CurRow = StartRow Then Exit Do
            doc.NewPageConfigure()
            doc.NewPage()
        Loop
    End Sub

#End Region

End Module
