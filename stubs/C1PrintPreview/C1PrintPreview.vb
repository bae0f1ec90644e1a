' Stand-in for the ComponentOne print preview control C1.Win.C1PrintPreview (not available here): a small
' working replacement on WinForms with only the members this project calls. It shows the pages of the
' document it is given (a C1PrintDocument, or another PrintDocument), with a toolbar whose buttons page,
' zoom, find and show the navigation bar, and prints the document through System.Drawing.Printing.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace C1.Win.C1PrintPreview

    Public Enum ToolBarButtonActionEnum
        None = 0
        FileOpen
        FileSave
        FilePrint
        PageSetup
        Reflow
        [Stop]
        DocInfo
        ShowNavigationBar
        MouseHand
        MouseZoom
        MouseZoomOut
        MouseSelect
        FindText
        GoFirst
        GoPrev
        GoNext
        GoLast
        HistoryPrev
        HistoryNext
        ZoomOut
        ZoomIn
        ViewActualSize
        ViewFullPage
        ViewPageWidth
        ViewTwoPages
        ViewFourPages
        Help
    End Enum

    Public Enum HistorySavedActionsEnum
        None = 0
        DoNotUseWrapper = 1
    End Enum

    Public Enum ReflowOnPageSetupEnum
        Never = 0
        NoPromptConditional = 1
        Always = 2
    End Enum

    Public Enum ToolBarImageSetEnum
        Classic = 0
        Tango1616 = 1
    End Enum

    ''' <summary>A toolbar button that does one of the preview's actions (and is reported through ButtonClick).</summary>
    Public Class PreviewToolBarButton
        Inherits ToolBarButton

        <DefaultValue(GetType(ToolBarButtonActionEnum), "None")>
        Public Property Action As ToolBarButtonActionEnum = ToolBarButtonActionEnum.None

        ''' <summary>A picture of the toolbar's CustomImageList; an index it does not (yet) hold names a built-in
        ''' picture, which this stand-in has not, so the button shows its tooltip as text instead.</summary>
        Public Shadows Property ImageIndex As Integer
            Get
                Return MyBase.ImageIndex
            End Get
            Set(ByVal v As Integer)
                Dim tb As PreviewToolBar = TryCast(Parent, PreviewToolBar)
                If tb IsNot Nothing AndAlso v >= tb.CustomImageList.Images.Count Then v = -1
                MyBase.ImageIndex = v
            End Set
        End Property
    End Class

    ''' <summary>An export format offered by the preview (kept only).</summary>
    Public Class ExporterOptions
        Public Sub New(ByVal providerName As String, ByVal options As Object, ByVal hidden As Boolean, ByVal enabled As Boolean)
            Me.ProviderName = providerName
            Me.Options = options
            Me.Hidden = hidden
            Me.Enabled = enabled
        End Sub

        Public Property ProviderName As String
        Public Property Options As Object
        Public Property Hidden As Boolean
        Public Property Enabled As Boolean
    End Class

    Public Class ExportOptionsSettings
        Public Property Content As ExporterOptions() = New ExporterOptions() {}
    End Class

    Public Class HistoryOptionsSettings
        Public Property SavedActions As HistorySavedActionsEnum
    End Class

    Public Class PreviewToolBar
        Inherits ToolBar

        Private ReadOnly m_Images As New ImageList()

        Public Sub New()
            Appearance = ToolBarAppearance.Flat
            TextAlign = ToolBarTextAlign.Right
            Wrappable = True
            ImageList = m_Images
        End Sub

        ''' <summary>The pictures of the buttons (ImageIndex refers to these).</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property CustomImageList As ImageList
            Get
                Return m_Images
            End Get
        End Property

        ''' <summary>
        ''' ImageSet and MergeZoomButtons are only stored in this stub. In the real control,
        ''' ImageSet picks the set of built-in button pictures. Here no built-in pictures exist, so
        ''' a button without a CustomImageList picture shows its tooltip as text.
        ''' </summary>
        Public Property ImageSet As ToolBarImageSetEnum
        Public Property MergeZoomButtons As Boolean

        ''' <summary>
        ''' Buttons without a picture show their tooltip as text, so every command can be found; a
        ''' picture of one colour (an image list's blank placeholder) counts as none.
        ''' </summary>
        Friend Sub LabelButtons()
            For Each b As ToolBarButton In Buttons
                If b.Style = ToolBarButtonStyle.Separator Then Continue For
                If b.ImageIndex >= m_Images.Images.Count OrElse (b.ImageIndex >= 0 AndAlso IsBlank(m_Images.Images(b.ImageIndex))) Then b.ImageIndex = -1
                If b.ImageIndex < 0 AndAlso b.Text = "" Then b.Text = b.ToolTipText
            Next
        End Sub
    End Class

    ''' <summary>The page outline (a tree, kept empty: the documents here have no outline).</summary>
    Public Class PreviewOutlineView
        Inherits TreeView
    End Class

    ''' <summary>The list of pages; choosing one goes to it.</summary>
    Public Class PreviewThumbnailsView
        Inherits ListView

        ''' <summary>
        ''' In this stub, the pages list shows each page as a line of text holding its number. The
        ''' real thumbnails view shows small pictures of the pages.
        ''' </summary>
        Public Sub New()
            View = View.List
            MultiSelect = False
        End Sub
    End Class

    Public Class PreviewNavigationBar
        Inherits TabControl

        Private ReadOnly m_Outline As New PreviewOutlineView()
        Private ReadOnly m_Thumbs As New PreviewThumbnailsView()

        Public Sub New()
            Dim p1 As New TabPage("Outline")
            m_Outline.Dock = DockStyle.Fill
            p1.Controls.Add(m_Outline)
            Dim p2 As New TabPage("Pages")
            m_Thumbs.Dock = DockStyle.Fill
            p2.Controls.Add(m_Thumbs)
            TabPages.Add(p2)
            TabPages.Add(p1)
            AddHandler m_Outline.TextChanged, Sub() p1.Text = m_Outline.Text
            AddHandler m_Thumbs.TextChanged, Sub() p2.Text = m_Thumbs.Text
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property OutlineView As PreviewOutlineView
            Get
                Return m_Outline
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property ThumbnailsView As PreviewThumbnailsView
            Get
                Return m_Thumbs
            End Get
        End Property
    End Class

    ''' <summary>The preview: toolbar, navigation bar, page pane and status bar over one document.</summary>
    Public Class C1PrintPreview
        Inherits UserControl
        Implements ISupportInitialize

        Private ReadOnly m_ToolBar As New PreviewToolBar()
        Private ReadOnly m_Pane As New C1PreviewPane()
        Private ReadOnly m_Status As New StatusBar()
        Private ReadOnly m_Nav As New PreviewNavigationBar()
        Private ReadOnly m_Splitter As New Splitter()
        Private ReadOnly m_ExportOptions As New ExportOptionsSettings()
        Private ReadOnly m_History As New HistoryOptionsSettings()
        Private m_Document As Object
        Private m_Engine As New C1.C1PrintDocument.C1DocEngine()
        Private m_OwnSettings As New PrinterSettings()
        Private m_OwnPage As PageSettings
        Private m_Labelled As Boolean

        Public Event ButtonClick As ToolBarButtonClickEventHandler
        Public Event PreviewStatusChanged As EventHandler
        Public Event PrintQueryPageSettings As QueryPageSettingsEventHandler

        Public Sub New()
            m_Pane.Dock = DockStyle.Fill
            m_Status.Dock = DockStyle.Bottom
            m_Nav.Dock = DockStyle.Left
            m_Nav.Width = 160
            m_Nav.Visible = False
            m_Splitter.Dock = DockStyle.Left
            m_ToolBar.Dock = DockStyle.Top
            Controls.Add(m_Pane)
            Controls.Add(m_Splitter)
            Controls.Add(m_Nav)
            Controls.Add(m_Status)
            Controls.Add(m_ToolBar)
            AddHandler m_ToolBar.ButtonClick, AddressOf ToolBar_ButtonClick
            AddHandler m_Pane.StatusChanged, AddressOf Pane_StatusChanged
            AddHandler m_Nav.ThumbnailsView.SelectedIndexChanged, AddressOf Thumbs_SelectedIndexChanged
            AddHandler m_Pane.Paint, AddressOf Pane_FirstPaint
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#Region "Parts"
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property ToolBar As PreviewToolBar
            Get
                Return m_ToolBar
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property PreviewPane As C1PreviewPane
            Get
                Return m_Pane
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property C1PreviewPane As C1PreviewPane
            Get
                Return m_Pane
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property StatusBar As StatusBar
            Get
                Return m_Status
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property NavigationBar As PreviewNavigationBar
            Get
                Return m_Nav
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Splitter As Splitter
            Get
                Return m_Splitter
            End Get
        End Property

        Public ReadOnly Property ExportOptions As ExportOptionsSettings
            Get
                Return m_ExportOptions
            End Get
        End Property

        Public ReadOnly Property HistoryOptions As HistoryOptionsSettings
            Get
                Return m_History
            End Get
        End Property

        ''' <summary>Full name of the form class (a C1FindTextForm) the FindText button opens.</summary>
        Public Property FindTextFormClassName As String = ""

        Public Property ReflowOnPageSetup As ReflowOnPageSetupEnum
#End Region

#Region "Document"
        ''' <summary>What is previewed: a C1PrintDocument, another PrintDocument, or a designer's C1DocEngine (shows nothing).</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Document As Object
            Get
                Return m_Document
            End Get
            Set(ByVal v As Object)
                Dim oldC1 As C1.C1PrintDocument.C1PrintDocument = TryCast(m_Document, C1.C1PrintDocument.C1PrintDocument)
                If oldC1 IsNot Nothing Then RemoveHandler oldC1.PrintQueryPageSettings, AddressOf Doc_PrintQueryPageSettings
                Dim oldPd As PrintDocument = TryCast(m_Document, PrintDocument)
                If oldPd IsNot Nothing AndAlso oldC1 Is Nothing Then RemoveHandler oldPd.QueryPageSettings, AddressOf Pd_QueryPageSettings
                m_Document = v
                If TypeOf v Is C1.C1PrintDocument.C1DocEngine Then m_Engine = CType(v, C1.C1PrintDocument.C1DocEngine)
                Dim c1doc As C1.C1PrintDocument.C1PrintDocument = TryCast(v, C1.C1PrintDocument.C1PrintDocument)
                If c1doc IsNot Nothing Then
                    AddHandler c1doc.PrintQueryPageSettings, AddressOf Doc_PrintQueryPageSettings
                ElseIf TypeOf v Is PrintDocument Then
                    AddHandler CType(v, PrintDocument).QueryPageSettings, AddressOf Pd_QueryPageSettings
                End If
                RefreshPages()
            End Set
        End Property

        Private ReadOnly Property PrintDoc As PrintDocument
            Get
                Return TryCast(m_Document, PrintDocument)
            End Get
        End Property

        ''' <summary>The previewed document when it is a PrintDocument.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property PrintDocument As PrintDocument
            Get
                Return PrintDoc
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property C1DocEngine As C1.C1PrintDocument.C1DocEngine
            Get
                Return m_Engine
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property DocumentName As String
            Get
                If PrintDoc IsNot Nothing Then Return PrintDoc.DocumentName
                Return m_Engine.DisplayName
            End Get
        End Property

        ''' <summary>Page settings as the designer writes them: "landscape:..;margins:l,r,t,b;papersize:w,h,..".</summary>
        <Browsable(False)>
        Public Property C1DPageSettings As String
            Get
                Dim ps As PageSettings = PageSettings
                Dim m As Margins = ps.Margins
                Return "color:" & ps.Color & ";landscape:" & ps.Landscape & ";margins:" & m.Left & "," & m.Right & "," & m.Top & "," & m.Bottom
            End Get
            Set(ByVal v As String)
                Dim ps As PageSettings = PageSettings
                For Each part As String In If(v, "").Split(";"c)
                    Dim kv As String() = part.Split(New Char() {":"c}, 2)
                    If kv.Length < 2 Then Continue For
                    Dim n As String() = kv(1).Split(","c)
                    Try
                        Select Case kv(0).Trim().ToLowerInvariant()
                            Case "landscape" : ps.Landscape = Boolean.Parse(kv(1))
                            Case "margins" : If n.Length >= 4 Then ps.Margins = New Margins(CInt(n(0)), CInt(n(1)), CInt(n(2)), CInt(n(3)))
                            Case "papersize" : If n.Length >= 2 Then ps.PaperSize = New PaperSize("Custom", CInt(n(0)), CInt(n(1)))
                        End Select
                    Catch ex As Exception
                    End Try
                Next
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property PrinterSettings As PrinterSettings
            Get
                If PrintDoc IsNot Nothing Then Return PrintDoc.PrinterSettings
                Return m_OwnSettings
            End Get
            Set(ByVal v As PrinterSettings)
                If v Is Nothing Then Return
                If PrintDoc IsNot Nothing Then
                    PrintDoc.PrinterSettings = v
                    Dim c1doc As C1.C1PrintDocument.C1PrintDocument = TryCast(m_Document, C1.C1PrintDocument.C1PrintDocument)
                    If c1doc IsNot Nothing Then c1doc.PageSettings.PrinterSettings = v
                Else
                    m_OwnSettings = v
                End If
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property PageSettings As PageSettings
            Get
                If PrintDoc IsNot Nothing Then Return PrintDoc.DefaultPageSettings
                If m_OwnPage Is Nothing Then m_OwnPage = New PageSettings(m_OwnSettings)
                Return m_OwnPage
            End Get
            Set(ByVal v As PageSettings)
                If v Is Nothing Then Return
                If PrintDoc IsNot Nothing Then
                    PrintDoc.DefaultPageSettings = v
                Else
                    m_OwnPage = v
                End If
                RefreshPages()
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property PageCount As Integer
            Get
                Return m_Pane.PageCount
            End Get
        End Property

        ''' <summary>True while the document is being made; this preview makes it at once, so never.</summary>
        <Browsable(False)>
        Public ReadOnly Property Busy As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Has the document made again (its GenerateDocument handlers run), then shows it.</summary>
        Public Sub Reflow()
            Dim c1doc As C1.C1PrintDocument.C1PrintDocument = TryCast(m_Document, C1.C1PrintDocument.C1PrintDocument)
            If c1doc IsNot Nothing Then c1doc.RaiseGenerate()
            RefreshPages()
        End Sub

        Private Sub RefreshPages()
            m_Pane.SetSource(m_Document)
            Dim has As Boolean = m_Pane.PageCount > 0
            For Each b As ToolBarButton In m_ToolBar.Buttons
                Dim pb As PreviewToolBarButton = TryCast(b, PreviewToolBarButton)
                If pb IsNot Nothing AndAlso pb.Action <> ToolBarButtonActionEnum.None Then pb.Enabled = has
            Next
            m_Nav.ThumbnailsView.Items.Clear()
            For i As Integer = 1 To m_Pane.PageCount
                m_Nav.ThumbnailsView.Items.Add(i.ToString())
            Next
            UpdateStatus()
        End Sub
#End Region

#Region "Printing"
        ''' <summary>Prints the whole document after the print dialog.</summary>
        Public Overloads Sub Print()
            Print(True, 0, 0)
        End Sub

        ''' <summary>Prints pages fromPage..toPage (from 1; 0, 0 = all), after the print dialog when asked.</summary>
        Public Overloads Sub Print(ByVal showDialog As Boolean, ByVal fromPage As Integer, ByVal toPage As Integer)
            Dim pd As PrintDocument = PrintDoc
            If pd Is Nothing Then Return
            Dim c1doc As C1.C1PrintDocument.C1PrintDocument = TryCast(pd, C1.C1PrintDocument.C1PrintDocument)
            Try
                If c1doc IsNot Nothing Then pd.PrinterSettings = c1doc.PageSettings.PrinterSettings
                If fromPage > 0 Then
                    pd.PrinterSettings.PrintRange = PrintRange.SomePages
                    pd.PrinterSettings.FromPage = fromPage
                    pd.PrinterSettings.ToPage = Math.Max(fromPage, toPage)
                Else
                    pd.PrinterSettings.PrintRange = PrintRange.AllPages
                End If
                If showDialog Then
                    Using dlg As New PrintDialog()
                        dlg.Document = pd
                        dlg.AllowSomePages = True
                        dlg.PrinterSettings.MinimumPage = 1
                        dlg.PrinterSettings.MaximumPage = Math.Max(1, PageCount)
                        If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                    End Using
                End If
                pd.Print()
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Private Sub Doc_PrintQueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
            RaiseEvent PrintQueryPageSettings(Me, e)
        End Sub

        Private Sub Pd_QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
            RaiseEvent PrintQueryPageSettings(Me, e)
        End Sub
#End Region

#Region "Toolbar and status"
        Private Sub Pane_FirstPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            If m_Labelled Then Return
            m_Labelled = True
            m_ToolBar.LabelButtons()
        End Sub

        Private Sub ToolBar_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
            Dim pb As PreviewToolBarButton = TryCast(e.Button, PreviewToolBarButton)
            If pb IsNot Nothing Then DoAction(pb)
            RaiseEvent ButtonClick(Me, e)
        End Sub

        Private Sub DoAction(ByVal b As PreviewToolBarButton)
            ' Only the actions listed below do something in this stub. Every other action only
            ' raises ButtonClick: FilePrint, PageSetup, FileOpen, FileSave, Reflow, Stop, DocInfo,
            ' HistoryPrev, HistoryNext, MouseHand, MouseSelect and Help. In the real control,
            ' FilePrint prints, PageSetup opens page setup, and FileOpen and FileSave load and
            ' save the document. HistoryOptions and ReflowOnPageSetup are therefore kept but never
            ' used here.
            Select Case b.Action
                Case ToolBarButtonActionEnum.ShowNavigationBar
                    m_Nav.Visible = Not m_Nav.Visible
                    b.Pushed = m_Nav.Visible
                Case ToolBarButtonActionEnum.GoFirst
                    m_Pane.StartPageIdx = 0
                Case ToolBarButtonActionEnum.GoPrev
                    m_Pane.StartPageIdx = m_Pane.StartPageIdx - 1
                Case ToolBarButtonActionEnum.GoNext
                    m_Pane.StartPageIdx = m_Pane.StartPageIdx + 1
                Case ToolBarButtonActionEnum.GoLast
                    m_Pane.StartPageIdx = m_Pane.PageCount - 1
                ' In this stub, MouseZoom and MouseZoomOut zoom once, by the same factor as ZoomIn
                ' and ZoomOut. In the real control, they switch the mouse into a zoom tool that
                ' acts where the page is clicked.
                Case ToolBarButtonActionEnum.ZoomIn, ToolBarButtonActionEnum.MouseZoom
                    m_Pane.ZoomBy(1.25)
                Case ToolBarButtonActionEnum.ZoomOut, ToolBarButtonActionEnum.MouseZoomOut
                    m_Pane.ZoomBy(0.8)
                Case ToolBarButtonActionEnum.ViewActualSize
                    SetView(b, ZoomModeEnum.ActualSize)
                Case ToolBarButtonActionEnum.ViewFullPage
                    SetView(b, ZoomModeEnum.FullPage)
                Case ToolBarButtonActionEnum.ViewPageWidth
                    SetView(b, ZoomModeEnum.PageWidth)
                Case ToolBarButtonActionEnum.ViewTwoPages
                    SetView(b, ZoomModeEnum.TwoPages)
                Case ToolBarButtonActionEnum.ViewFourPages
                    SetView(b, ZoomModeEnum.FourPages)
                Case ToolBarButtonActionEnum.FindText
                    ShowFindForm()
            End Select
        End Sub

        Private Sub SetView(ByVal b As PreviewToolBarButton, ByVal mode As ZoomModeEnum)
            m_Pane.ZoomMode = mode
            For Each other As ToolBarButton In m_ToolBar.Buttons
                Dim ob As PreviewToolBarButton = TryCast(other, PreviewToolBarButton)
                If ob IsNot Nothing AndAlso ob.Action >= ToolBarButtonActionEnum.ViewActualSize AndAlso ob.Action <= ToolBarButtonActionEnum.ViewFourPages Then ob.Pushed = ob Is b
            Next
        End Sub

        Private Sub ShowFindForm()
            Dim frm As C1FindTextForm = Nothing
            If FindTextFormClassName <> "" Then
                For Each asm As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                    Dim t As Type = Nothing
                    Try
                        t = asm.GetType(FindTextFormClassName, False, True)
                    Catch ex As Exception
                    End Try
                    If t IsNot Nothing AndAlso GetType(C1FindTextForm).IsAssignableFrom(t) Then
                        frm = CType(Activator.CreateInstance(t, True), C1FindTextForm)
                        Exit For
                    End If
                Next
            End If
            If frm Is Nothing Then frm = New C1FindTextForm()
            frm.Preview = Me
            frm.Show(FindForm())
        End Sub

        ''' <summary>Searches the pages after (or before) the current one for a text and shows the page it is on.</summary>
        Friend Function FindText(ByVal what As String, ByVal matchCase As Boolean, ByVal wholeWord As Boolean, ByVal up As Boolean) As Boolean
            If what = "" Then Return False
            Dim n As Integer = m_Pane.PageCount
            Dim start As Integer = m_Pane.StartPageIdx
            For k As Integer = 1 To n
                Dim i As Integer = If(up, (start - k + n * 2) Mod n, (start + k) Mod n)
                If k = n Then i = start
                Dim t As String = m_Pane.PageText(i)
                Dim cmp As StringComparison = If(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
                Dim p As Integer = t.IndexOf(what, cmp)
                While p >= 0
                    Dim ok As Boolean = True
                    If wholeWord Then
                        ok = (p = 0 OrElse Not Char.IsLetterOrDigit(t(p - 1))) AndAlso (p + what.Length >= t.Length OrElse Not Char.IsLetterOrDigit(t(p + what.Length)))
                    End If
                    If ok Then
                        m_Pane.StartPageIdx = i
                        Return True
                    End If
                    p = t.IndexOf(what, p + 1, cmp)
                End While
            Next
            Return False
        End Function

        Private Sub Thumbs_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_Nav.ThumbnailsView.SelectedIndices.Count > 0 Then m_Pane.StartPageIdx = m_Nav.ThumbnailsView.SelectedIndices(0)
        End Sub

        Private Sub Pane_StatusChanged(ByVal sender As Object, ByVal e As EventArgs)
            UpdateStatus()
            RaiseEvent PreviewStatusChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub UpdateStatus()
            If m_Pane.PageCount = 0 Then
                m_Status.Text = ""
            Else
                m_Status.Text = (m_Pane.StartPageIdx + 1) & " / " & m_Pane.PageCount & "    " & CInt(m_Pane.ZoomFactor * 1440 / 96 * 100) & "%"
            End If
        End Sub
#End Region

    End Class

End Namespace
