''' <summary>
''' Gives callers one object for previewing, printing, exporting and batch-printing reports, passing
''' each call on to routines in ModPrint and ModMain. Most properties read and write state held in
''' those modules rather than in this instance, so a value set here applies to every later call that
''' reads the same module state. Connection and UserID are linked: setting either looks up UserName
''' once the other is already present, so their order of assignment does not matter. Batch output
''' needs BeginBatchPrint before the print calls and EndBatchPrint after them, because EndBatchPrint
''' finishes and prints the shared doc and then disposes resources.
''' </summary>
Public Class EasyPrint
    ''' <summary>
    ''' Setting the connection while a positive UserID is already set refreshes UserName through the
    ''' new connection; with UserID 0 or less, UserName is left as it was.
    ''' </summary>
    Public Property Connection() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
            If UserID > 0 Then UserName = EasyUser.GetLoginUserRealName(UserID)
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the same CnnMain as Connection, with the same UserName refresh, so the two
    ''' properties can be used interchangeably.
    ''' </summary>
    Public Property ConnectionMain() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
            If UserID > 0 Then UserName = EasyUser.GetLoginUserRealName(UserID)
        End Set
    End Property
    ''' <summary>
    ''' Stored in ModMain, so it is shared state; assigning it looks up UserName only when a
    ''' connection already exists, which covers callers that set the user before the connection.
    ''' </summary>
    Public Property UserID() As Integer
        Get
            Return ModMain.UserID
        End Get
        Set(ByVal Value As Integer)
            ModMain.UserID = Value
            ' Reads UserID back through the getter, so the lookup uses the value just stored in
            ' ModMain.
            If CnnMain IsNot Nothing Then UserName = EasyUser.GetLoginUserRealName(UserID)
        End Set
    End Property
    Public Property AppPath() As String
        Get
            Return ModMain.AppPath
        End Get
        Set(ByVal Value As String)
            ModMain.AppPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Write-only: the flag goes straight into ModPrint.PrintInfo, so replacing PrintInfo
    ''' afterwards drops it.
    ''' </summary>
    Public WriteOnly Property ColorPrint() As Boolean
        Set(ByVal Value As Boolean)
            ModPrint.PrintInfo.ColorPrint = Value
        End Set
    End Property
    Public WriteOnly Property FixedPrint() As Boolean
        Set(ByVal Value As Boolean)
            ModPrint.PrintInfo.FixedPrint = Value
        End Set
    End Property
    Public ReadOnly Property PrinterNameSendTo() As String
        Get
            Return ModPrint.PrinterNameSendTo
        End Get
    End Property
    Public Property Parameters() As EasyWhere.ParameterCollection
        Get
            Return ModPrint.Parameters
        End Get
        Set(ByVal Value As EasyWhere.ParameterCollection)
            ModPrint.Parameters = Value
        End Set
    End Property
    ''' <summary>
    ''' Overload resolution picks this form when the second argument is typed as EasyGrid; any other
    ''' object binds to the PrintDataContainer overload below.
    ''' </summary>
    Public Sub Preview(ByVal PrintID As String, ByVal Grid As EasyGrid, Optional ByVal Title As String = Nothing, Optional ByVal SubTitle1 As String = Nothing, Optional ByVal SubTitle2 As String = Nothing, Optional ByVal SubTitle3 As String = Nothing, Optional ByVal AttachNote1 As String = Nothing, Optional ByVal AttachNote2 As String = Nothing, Optional ByVal AttachNote3 As String = Nothing)
        PreviewGrid(PrintID, Grid, Title, SubTitle1, SubTitle2, SubTitle3, AttachNote1, AttachNote2, AttachNote3)
    End Sub
    ''' <summary>
    ''' ShowPrinterSettingsDialog defaults to True, so a caller must pass False to print without the
    ''' dialog.
    ''' </summary>
    Public Sub Print(ByVal PrintID As String, ByVal Grid As EasyGrid, Optional ByVal Title As String = Nothing, Optional ByVal SubTitle1 As String = Nothing, Optional ByVal SubTitle2 As String = Nothing, Optional ByVal SubTitle3 As String = Nothing, Optional ByVal AttachNote1 As String = Nothing, Optional ByVal AttachNote2 As String = Nothing, Optional ByVal AttachNote3 As String = Nothing, Optional ByVal ShowPrinterSettingsDialog As Boolean = True)
        PrintGrid(PrintID, Grid, Title, SubTitle1, SubTitle2, SubTitle3, AttachNote1, AttachNote2, AttachNote3, ShowPrinterSettingsDialog)
    End Sub
    Public Sub Preview(ByVal PrintID As String, ByVal PrintDataContainer As Object, Optional ByVal DocumentName As String = Nothing)
        PreviewDirect(PrintID, PrintDataContainer, DocumentName)
    End Sub
    Public Sub Print(ByVal PrintID As String, ByVal PrintDataContainer As Object, Optional ByVal DocumentName As String = Nothing, Optional ByVal ShowPrinterSettingsDialog As Boolean = True)
        PrintDirect(PrintID, PrintDataContainer, DocumentName, ShowPrinterSettingsDialog)
    End Sub
    Public Function Preview(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal AttachPrintID As String, ByVal FormatedDataWindow As Object) As Boolean
        Return PreviewFormated(ClassID, ParentID, FormatID, AttachPrintID, FormatedDataWindow)
    End Function
    ''' <summary>
    ''' Unlike the matching Preview, this passes an extra True to PrintFormated that the caller
    ''' cannot change.
    ''' </summary>
    Public Function Print(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal AttachPrintID As String, ByVal FormatedDataWindow As Object, Optional ByVal ShowPrinterSettingsDialog As Boolean = True) As Boolean
        Return PrintFormated(ClassID, ParentID, FormatID, AttachPrintID, FormatedDataWindow, ShowPrinterSettingsDialog, True)
    End Function
    Public Sub ExportToPDF(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal FormatedDataWindow As Object, ByVal ShowSaveAsDialog As Boolean, Optional ByVal FileName As String = "")
        ModPrint.ExportToPDF(ClassID, ParentID, FormatID, FormatedDataWindow, ShowSaveAsDialog, FileName)
    End Sub
    Public Sub Preview(ByVal PrintID As String, ByVal RecordSource As DataTable, ByVal ReportDefinitionXmlFileName As String, ByVal ReportName As String)
        PreviewXML(PrintID, RecordSource, ReportDefinitionXmlFileName, ReportName)
    End Sub
    Public Sub Print(ByVal PrintID As String, ByVal RecordSource As DataTable, ByVal ReportDefinitionXmlFileName As String, ByVal ReportName As String, Optional ByVal ShowPrinterSettingsDialog As Boolean = True)
        PrintXML(PrintID, RecordSource, ReportDefinitionXmlFileName, ReportName, ShowPrinterSettingsDialog)
    End Sub
    ''' <summary>
    ''' Calls PrintRender with True first, which the Print overloads replace with False; the last
    ''' two arguments are fixed at True here, where the matching Print overload passes its
    ''' ShowPrinterSettingsDialog and ShowProgress.
    ''' </summary>
    Public Sub Preview(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, Optional ByVal ReportDefinitionXmlFileName As String = "", Optional ByVal ReportName As String = "")
        PrintRender(True, ClassID, ParentID, FormatID, RecordSource, ReportDefinitionXmlFileName, ReportName, True, True)
    End Sub
    ''' <summary>
    ''' Chosen over the previous overload when the fifth argument is a DataTable rather than a
    ''' file-name string; with only four arguments the previous overload applies, because GridSource
    ''' is required here.
    ''' </summary>
    Public Sub Preview(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, ByVal GridSource As DataTable, Optional ByVal ReportName As String = "")
        PrintRender(True, ClassID, ParentID, FormatID, RecordSource, GridSource, ReportName, True)
    End Sub
    Public Sub Print(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, ByVal GridSource As DataTable, Optional ByVal ReportName As String = "")
        PrintRender(False, ClassID, ParentID, FormatID, RecordSource, GridSource, ReportName, True)
    End Sub
    ''' <summary>
    ''' With four arguments this overload is chosen rather than the GridSource form; it keeps the
    ''' printer dialog and progress display on unless the caller turns them off.
    ''' </summary>
    Public Sub Print(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, Optional ByVal ReportDefinitionXmlFileName As String = "", Optional ByVal ReportName As String = "", Optional ByVal ShowPrinterSettingsDialog As Boolean = True, Optional ByVal ShowProgress As Boolean = True)
        PrintRender(False, ClassID, ParentID, FormatID, RecordSource, ReportDefinitionXmlFileName, ReportName, ShowPrinterSettingsDialog, ShowProgress)
    End Sub
    Public Property PrintCopies() As Integer
        Get
            Return ModPrint.PrintCopies
        End Get
        Set(ByVal value As Integer)
            ModPrint.PrintCopies = value
        End Set
    End Property
    Public Property NotSelectPrinters() As Boolean
        Get
            Return ModPrint.NotSelectPrinters
        End Get
        Set(ByVal value As Boolean)
            ModPrint.NotSelectPrinters = value
        End Set
    End Property
    Public Property PrintInfo() As PrintInfo
        Get
            Return ModPrint.PrintInfo
        End Get
        Set(ByVal Value As PrintInfo)
            ModPrint.PrintInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' SingleRow is kept locally, but the side effect on grid settings reaches the shared
    ''' ModPrint.GridInfoList.
    ''' </summary>
    Public Property SingleRowPrint() As Boolean
        Get
            Return SingleRow
        End Get
        Set(ByVal Value As Boolean)
            SingleRow = Value

            ' Nothing is changed when no grid list has been built yet, so setting this before the
            ' grids are registered affects only SingleRow.
            If Not IsNothing(ModPrint.GridInfoList) Then
                Dim pv As Object, gr As GridInfo
                ' pv is declared As Object, so Value and tag are resolved late at run time; an
                ' entry without those members fails only when the loop reaches it.
                For Each pv In ModPrint.GridInfoList.Values
                    ' Only entries whose Value is 1 are changed; each such entry's tag must hold a
                    ' GridInfo.
                    If pv.Value = 1 Then
                        gr = pv.tag

                        With gr
                            ' Turning single-row printing on clears body-line, repeated-footer and
                            ' page-summary settings; turning it off does not put them back, so
                            ' they stay cleared until set again elsewhere.
                            If Value Then
                                .SpecifyBodyLines = False
                                .RepeatFooterDoc = False
                                .PageSummary = False
                            End If
                        End With
                    End If
                Next
            End If

        End Set
    End Property
    Public Property SingleRows() As Integer
        Get
            Return ModPrint.SingleRows
        End Get
        Set(ByVal Value As Integer)
            ModPrint.SingleRows = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the same doc that EndBatchPrint ends and prints, so replacing it during a batch
    ''' changes which document is sent.
    ''' </summary>
    Public Property PrintDocument() As C1.C1PrintDocument.C1PrintDocument
        Get
            Return doc
        End Get
        Set(ByVal Value As C1.C1PrintDocument.C1PrintDocument)
            doc = Value
        End Set
    End Property
    Public Property EventHandler() As EventHandler
        Get
            Return IEventHandler
        End Get
        Set(ByVal value As EventHandler)
            IEventHandler = value
        End Set
    End Property
    ''' <summary>
    ''' Same export as ExportDisplayData except for the final flag, which is False here and True
    ''' there.
    ''' </summary>
    Public Sub ExportData(ByVal Title As String, ByVal FilterText As String, ByVal Grid As EasyGrid, Optional ByVal ExportFooter As Boolean = True, Optional ByVal ExportRowNumber As Boolean = True, Optional ByVal DefaultFileName As String = Nothing)
        ModPrint.ExportData(Title, FilterText, Grid, ExportFooter, ExportRowNumber, DefaultFileName, False)
    End Sub
    Public Sub ExportDisplayData(ByVal Title As String, ByVal FilterText As String, ByVal Grid As EasyGrid, Optional ByVal ExportFooter As Boolean = True, Optional ByVal ExportRowNumber As Boolean = True, Optional ByVal DefaultFileName As String = Nothing)
        ModPrint.ExportData(Title, FilterText, Grid, ExportFooter, ExportRowNumber, DefaultFileName, True)
    End Sub
    Public Function PrintFormatSel(ByVal [Class] As PrintTemplateClassEnum, ByVal ParentID As String, Optional ByVal DefaultFormatID As String = Nothing, Optional ByVal Key As String = Nothing, Optional ByVal ShowDefaultFormat As Boolean = True) As String
        Return ModPrint.PrintFormatSel([Class], ParentID, DefaultFormatID, Key, ShowDefaultFormat, False, False)
    End Function
    ''' <summary>
    ''' The third parameter is a Boolean, so passing a string in that position selects the first
    ''' overload instead; this form passes True for the flag that the first overload leaves False.
    ''' </summary>
    Public Function PrintFormatSel(ByVal [Class] As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FastReturnDefaultFormat As Boolean, Optional ByVal DefaultFormatID As String = Nothing, Optional ByVal Key As String = Nothing, Optional ByVal ShowDefaultFormat As Boolean = True) As String
        Return ModPrint.PrintFormatSel([Class], ParentID, DefaultFormatID, Key, ShowDefaultFormat, True, FastReturnDefaultFormat)
    End Function
    ''' <summary>
    ''' Resets BatchPrintFirstPCS to True on each call, so beginning a new batch starts its
    ''' first-piece handling again; BatchPCS 0 is the default.
    ''' </summary>
    Public Sub BeginBatchPrint(Optional ByVal BatchPCS As Integer = 0)
        ModPrint.BatchPrint = True
        ModPrint.BatchPrintFirstPCS = True
        ModPrint.BatchPCS = BatchPCS
    End Sub
    Public Sub EndBatchPrint()
        ' Batch mode is switched off before the final print so any code run from here no longer
        ' treats output as part of the batch.
        ModPrint.BatchPrint = False

        ' Prints the remaining document when no piece count was given, or when BatchPCS_g stopped
        ' partway: with BatchPCS 10, BatchPCS_g 3 prints here, while BatchPCS_g 0 or 10 skips
        ' printing.
        If ModPrint.BatchPCS = 0 _
            OrElse (ModPrint.BatchPCS_g > 0 AndAlso ModPrint.BatchPCS_g < ModPrint.BatchPCS) Then
            ' doc must already exist whenever this condition holds, because EndDoc is called on it
            ' directly.
            doc.EndDoc()
            doc.Print(True)
        End If

        ' Runs whether or not the document was printed, so EndBatchPrint is also the cleanup step
        ' for an empty or already-printed batch.
        ResouceDispose()
    End Sub
End Class

''' <summary>
''' Owns the events raised by preview and print code; callers receive it through
''' EasyPrint.EventHandler and attach their handlers to it.
''' </summary>
Public Class EventHandler
    ''' <summary>
    ''' Fields are Friend so only code inside this assembly fills them in; handlers can only read
    ''' them, apart from the Commands object.
    ''' </summary>
    Public Class PreviewFormLoadEventArgs
        Friend m_PrintID As String
        Friend m_PrintTypeID As PrintTemplateTypeEnum
        Friend m_PrintObject As Object
        Friend m_Commands As New Commands
        Public ReadOnly Property PrintID() As String
            Get
                Return m_PrintID
            End Get
        End Property
        Public ReadOnly Property PrintTypeID() As PrintTemplateTypeEnum
            Get
                Return m_PrintTypeID
            End Get
        End Property
        Public ReadOnly Property PrintObject() As Object
            Get
                Return m_PrintObject
            End Get
        End Property
        Public ReadOnly Property Commands() As Commands
            Get
                Return m_Commands
            End Get
        End Property
    End Class
    Public Class PreviewCommandClickEventArgs
        Friend m_PrintID As String
        Friend m_PrintTypeID As PrintTemplateTypeEnum
        Friend m_CommandName As String
        Friend m_PrintObject As Object
        ''' <summary>
        ''' The only private field in the class, and the only value a handler can write back,
        ''' through ReGenerateDocument.
        ''' </summary>
        Private m_ReGenerateDocument As Boolean
        Friend m_Commands As New Commands
        Public ReadOnly Property PrintID() As String
            Get
                Return m_PrintID
            End Get
        End Property
        Public ReadOnly Property PrintTypeID() As PrintTemplateTypeEnum
            Get
                Return m_PrintTypeID
            End Get
        End Property
        Public ReadOnly Property CommandName() As String
            Get
                Return m_CommandName
            End Get
        End Property
        Public ReadOnly Property PrintObject() As Object
            Get
                Return m_PrintObject
            End Get
        End Property
        ''' <summary>
        ''' A handler sets this to ask the code that raised PreviewCommandClick to rebuild the
        ''' document after the command.
        ''' </summary>
        Public Property ReGenerateDocument() As Boolean
            Get
                Return m_ReGenerateDocument
            End Get
            Set(ByVal Value As Boolean)
                m_ReGenerateDocument = Value
            End Set
        End Property
        Public ReadOnly Property Commands() As Commands
            Get
                Return m_Commands
            End Get
        End Property
    End Class
    ''' <summary>
    ''' ParentID, FormatID and AttachPrintID are public fields, so handlers can change them, while
    ''' PrintID, PrintTypeID and the data window are read-only.
    ''' </summary>
    Public Class AfterPrintEventArgs
        Friend m_PrintID As String
        Friend m_PrintTypeID As PrintTemplateTypeEnum
        Public ParentID As String
        Public FormatID As String
        Public AttachPrintID As String
        Friend _FormatedDataWindow As Easy.Win.MiriBex.DataWindow
        Public ReadOnly Property PrintID() As String
            Get
                Return m_PrintID
            End Get
        End Property
        Public ReadOnly Property PrintTypeID() As PrintTemplateTypeEnum
            Get
                Return m_PrintTypeID
            End Get
        End Property
        Public ReadOnly Property FormatedDataWindow() As Easy.Win.MiriBex.DataWindow
            Get
                Return _FormatedDataWindow
            End Get
        End Property
    End Class

    Public Event PreviewFormLoad(ByVal sender As Object, ByVal e As PreviewFormLoadEventArgs)
    ''' <summary>
    ''' Binds Commands to the sender form before raising, so handlers can act on that form through
    ''' e.Commands.
    ''' </summary>
    Friend Sub _PreviewFormLoad(ByVal sender As Object, ByVal e As PreviewFormLoadEventArgs)
        e.m_Commands.Form = sender
        RaiseEvent PreviewFormLoad(sender, e)
    End Sub
    Public Event PreviewCommandClick(ByVal sender As Object, ByVal e As PreviewCommandClickEventArgs)
    ''' <summary>
    ''' Binds Commands to the sender form before raising, in the same way as _PreviewFormLoad.
    ''' </summary>
    Friend Sub _PreviewCommandClick(ByVal sender As Object, ByVal e As PreviewCommandClickEventArgs)
        e.m_Commands.Form = sender
        RaiseEvent PreviewCommandClick(sender, e)
    End Sub
    Public Event AfterPrint(ByVal sender As Object, ByVal e As AfterPrintEventArgs)
    ''' <summary>
    ''' Takes no sender parameter and raises the event with this EventHandler as sender, so handlers
    ''' cannot see which form or routine printed.
    ''' </summary>
    Friend Sub _AfterPrint(ByVal e As AfterPrintEventArgs)
        RaiseEvent AfterPrint(Me, e)
    End Sub
End Class
