' Stand-in for the ComponentOne print preview control C1.Win.C1PrintPreview (not available here): the pane
' that shows the pages of a document, with only the members this project calls. Pages come from a
' C1PrintDocument (drawn by it), or from any other PrintDocument through a PreviewPrintController.
' ZoomFactor is screen pixels per twip, as the project's code computes with it.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports C1.C1PrintDocument

Namespace C1.Win.C1PrintPreview

    ''' <summary>
    ''' Lays out document pages in a scrolling pane and paints them at a zoom given in screen pixels
    ''' per twip. Page sizes are kept in hundredths of an inch, and times 14.4 they become twips, so
    ''' an 850-wide page at zoom 96/1440 is 850 × 14.4 × 96 / 1440 = 816 pixels. SetSource and
    ''' Reload rebuild the page lists: a C1PrintDocument gives its page count and paper size, and
    ''' any other PrintDocument is printed once through a PreviewPrintController whose page images
    ''' are kept. ApplyMode turns the zoom mode into a zoom from the current page and the client
    ''' area. SetZoom clamps that zoom to 0.005–0.5 and empties the bitmap cache, and DoLayout
    ''' centres the pages in rows of one or two and sets the scroll size. Painting takes page
    ''' bitmaps from a cache that is cleared once it holds more than twelve, and scrolling updates
    ''' the current page and raises StatusChanged.
    ''' </summary>
    Friend Enum ZoomModeEnum
        Custom = 0
        ActualSize = 1
        FullPage = 2
        PageWidth = 3
        TwoPages = 4
        FourPages = 5
    End Enum

    ''' <summary>One page of the preview.</summary>
    Public Class PreviewPage
        Private ReadOnly m_Index As Integer
        Private ReadOnly m_Settings As PageSettings

        Friend Sub New(ByVal index As Integer, ByVal settings As PageSettings)
            m_Index = index
            m_Settings = settings
        End Sub

        ''' <summary>The page's index, from 0.</summary>
        Public ReadOnly Property PageIdx As Integer
            Get
                Return m_Index
            End Get
        End Property

        Public ReadOnly Property PageSettings As PageSettings
            Get
                Return m_Settings
            End Get
        End Property
    End Class

    ''' <summary>What is under the mouse: a page.</summary>
    Public Class PreviewDrawel
        Private ReadOnly m_Page As PreviewPage

        Friend Sub New(ByVal page As PreviewPage)
            m_Page = page
        End Sub

        Public ReadOnly Property Page As PreviewPage
            Get
                Return m_Page
            End Get
        End Property
    End Class

    Public Class DrawelMouseEventArgs
        Inherits MouseEventArgs
        Private ReadOnly m_Drawel As PreviewDrawel

        Friend Sub New(ByVal e As MouseEventArgs, ByVal drawel As PreviewDrawel)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            m_Drawel = drawel
        End Sub

        Public ReadOnly Property Drawel As PreviewDrawel
            Get
                Return m_Drawel
            End Get
        End Property
    End Class

    Public Delegate Sub DrawelMouseEventHandler(ByVal sender As Object, ByVal e As DrawelMouseEventArgs)

    ''' <summary>A scrolling view of the pages at a zoom.</summary>
    Public Class C1PreviewPane
        Inherits ScrollableControl

        Private Const Gap As Integer = 12
        Private m_Source As Object
        Private m_Sizes As New List(Of SizeF)
        Private m_Settings As New List(Of PageSettings)
        Private m_Pictures As New List(Of Image)
        Private ReadOnly m_Cache As New Dictionary(Of Integer, Bitmap)
        Private m_Zoom As Double = 96.0 / 1440
        Private m_Mode As ZoomModeEnum = ZoomModeEnum.FullPage
        Private m_Rects As New List(Of Rectangle)
        Private m_Current As Integer

        Public Event DrawelMouseMove As DrawelMouseEventHandler
        Friend Event StatusChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.AppWorkspace
            AutoScroll = True
        End Sub

        ''' <summary>Whether DrawelMouseMove is raised.</summary>
        <DefaultValue(False)>
        Public Property FireMouseEvents As Boolean

        ''' <summary>Screen pixels per twip (1440 twips an inch).</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ZoomFactor As Double
            Get
                Return m_Zoom
            End Get
            Set(ByVal v As Double)
                If v <= 0 Then Return
                m_Mode = ZoomModeEnum.Custom
                SetZoom(v)
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Friend Property ZoomMode As ZoomModeEnum
            Get
                Return m_Mode
            End Get
            Set(ByVal v As ZoomModeEnum)
                m_Mode = v
                ApplyMode()
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Pages As IList(Of PreviewPage)
            Get
                Dim l As New List(Of PreviewPage)
                For i As Integer = 0 To m_Sizes.Count - 1
                    l.Add(New PreviewPage(i, m_Settings(i)))
                Next
                Return l
            End Get
        End Property

        ''' <summary>The page shown at the top, from 0.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Friend Property StartPageIdx As Integer
            Get
                Return m_Current
            End Get
            Set(ByVal v As Integer)
                If m_Rects.Count = 0 Then Return
                v = Math.Max(0, Math.Min(m_Rects.Count - 1, v))
                m_Current = v
                AutoScrollPosition = New Point(-AutoScrollPosition.X, m_Rects(v).Top - Gap)
                Invalidate()
                RaiseEvent StatusChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Shows the pages of a C1PrintDocument, of another PrintDocument, or nothing.</summary>
        Friend Sub SetSource(ByVal source As Object)
            m_Source = source
            Reload()
        End Sub

        Friend Sub Reload()
            ClearCache()
            For Each p As Image In m_Pictures
                p.Dispose()
            Next
            m_Sizes = New List(Of SizeF)
            m_Settings = New List(Of PageSettings)
            m_Pictures = New List(Of Image)
            Dim c1doc As C1.C1PrintDocument.C1PrintDocument = TryCast(m_Source, C1.C1PrintDocument.C1PrintDocument)
            If c1doc IsNot Nothing Then
                If c1doc.PageCount = 0 Then c1doc.EndDoc()
                For i As Integer = 0 To c1doc.PageCount - 1
                    m_Sizes.Add(c1doc.PaperSizeDoc())
                    m_Settings.Add(c1doc.PageSettings)
                Next
            ElseIf TypeOf m_Source Is PrintDocument Then
                Dim pd As PrintDocument = CType(m_Source, PrintDocument)
                Dim old As PrintController = pd.PrintController
                Try
                    Dim pc As New PreviewPrintController()
                    pd.PrintController = pc
                    pd.Print()
                    For Each info As PreviewPageInfo In pc.GetPreviewPageInfo()
                        m_Pictures.Add(info.Image)
                        m_Sizes.Add(New SizeF(info.PhysicalSize.Width, info.PhysicalSize.Height))
                        m_Settings.Add(pd.DefaultPageSettings)
                    Next
                Catch ex As Exception
                Finally
                    pd.PrintController = old
                End Try
            End If
            m_Current = Math.Min(m_Current, Math.Max(0, m_Sizes.Count - 1))
            ApplyMode()
        End Sub

        Friend ReadOnly Property PageCount As Integer
            Get
                Return m_Sizes.Count
            End Get
        End Property

        Friend Function PageText(ByVal index As Integer) As String
            Dim c1doc As C1.C1PrintDocument.C1PrintDocument = TryCast(m_Source, C1.C1PrintDocument.C1PrintDocument)
            If c1doc Is Nothing OrElse index < 0 OrElse index >= c1doc.PageCount Then Return ""
            Return c1doc.PageText(index)
        End Function

        Private Sub ClearCache()
            For Each b As Bitmap In m_Cache.Values
                b.Dispose()
            Next
            m_Cache.Clear()
        End Sub

        Private Sub SetZoom(ByVal z As Double)
            m_Zoom = Math.Max(0.005, Math.Min(0.5, z))
            ClearCache()
            DoLayout()
        End Sub

        Private Function PagesAcross() As Integer
            Select Case m_Mode
                Case ZoomModeEnum.TwoPages : Return 2
                Case ZoomModeEnum.FourPages : Return 2
                Case Else : Return 1
            End Select
        End Function

        Private Sub ApplyMode()
            If m_Sizes.Count = 0 Then
                DoLayout()
                Return
            End If
            Dim s As SizeF = m_Sizes(Math.Min(m_Current, m_Sizes.Count - 1))
            Dim pw As Double = s.Width * 14.4, ph As Double = s.Height * 14.4
            Dim cw As Double = Math.Max(50, ClientSize.Width - 2 * Gap - SystemInformation.VerticalScrollBarWidth)
            Dim ch As Double = Math.Max(50, ClientSize.Height - 2 * Gap)
            Select Case m_Mode
                Case ZoomModeEnum.ActualSize
                    SetZoom(ScreenDpi() / 1440.0)
                Case ZoomModeEnum.PageWidth
                    SetZoom(cw / pw)
                Case ZoomModeEnum.FullPage
                    SetZoom(Math.Min(cw / pw, ch / ph))
                Case ZoomModeEnum.TwoPages
                    SetZoom(Math.Min((cw - Gap) / (2 * pw), ch / ph))
                Case ZoomModeEnum.FourPages
                    SetZoom(Math.Min((cw - Gap) / (2 * pw), (ch - Gap) / (2 * ph)))
                Case Else
                    DoLayout()
            End Select
        End Sub

        Private Function ScreenDpi() As Single
            Using g As Graphics = CreateGraphics()
                Return g.DpiX
            End Using
        End Function

        ''' <summary>Places the pages in rows, centred, and sets the scroll size.</summary>
        Private Sub DoLayout()
            m_Rects = New List(Of Rectangle)
            Dim across As Integer = PagesAcross()
            Dim y As Integer = Gap
            Dim maxW As Integer = 0
            Dim i As Integer = 0
            While i < m_Sizes.Count
                Dim rowW As Integer = 0, rowH As Integer = 0
                Dim rowStart As Integer = i
                For k As Integer = 0 To across - 1
                    If i + k >= m_Sizes.Count Then Exit For
                    Dim w As Integer = CInt(m_Sizes(i + k).Width * 14.4 * m_Zoom)
                    Dim h As Integer = CInt(m_Sizes(i + k).Height * 14.4 * m_Zoom)
                    m_Rects.Add(New Rectangle(rowW, y, w, h))
                    rowW += w + Gap
                    rowH = Math.Max(rowH, h)
                Next
                i = m_Rects.Count
                rowW -= Gap
                Dim shift As Integer = Math.Max(Gap, (ClientSize.Width - rowW) \ 2)
                For k As Integer = rowStart To i - 1
                    Dim r As Rectangle = m_Rects(k)
                    r.Offset(shift, 0)
                    m_Rects(k) = r
                Next
                maxW = Math.Max(maxW, rowW + 2 * Gap)
                y += rowH + Gap
            End While
            AutoScrollMinSize = New Size(maxW, y)
            Invalidate()
            RaiseEvent StatusChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Where a page (from 0) lies in the pane, not counting the scroll position.</summary>
        Public Function PageRectangle(ByVal pageIdx As Integer) As Rectangle
            If pageIdx < 0 OrElse pageIdx >= m_Rects.Count Then Return Rectangle.Empty
            Return m_Rects(pageIdx)
        End Function

        Public Function IsPageVisible(ByVal pageIdx As Integer) As Boolean
            Dim r As Rectangle = PageRectangle(pageIdx)
            If r.IsEmpty Then Return False
            r.Offset(AutoScrollPosition)
            Return r.IntersectsWith(ClientRectangle)
        End Function

        ''' <summary>The page (from 0) under a point of the pane, or -1.</summary>
        Public Function PageIdxAtPoint(ByVal pt As Point) As Integer
            For i As Integer = 0 To m_Rects.Count - 1
                Dim r As Rectangle = m_Rects(i)
                r.Offset(AutoScrollPosition)
                If r.Contains(pt) Then Return i
            Next
            Return -1
        End Function

        Private Function PagePicture(ByVal i As Integer) As Image
            Dim b As Bitmap = Nothing
            If m_Cache.TryGetValue(i, b) Then Return b
            Dim c1doc As C1.C1PrintDocument.C1PrintDocument = TryCast(m_Source, C1.C1PrintDocument.C1PrintDocument)
            If c1doc IsNot Nothing AndAlso i < c1doc.PageCount Then
                ' Drawn at no less than 100 dpi (one pixel a unit, as the text was measured), then scaled to the pane.
                b = c1doc.PageImage(i, CSng(Math.Max(100, m_Zoom * 1440)))
            ElseIf i < m_Pictures.Count Then
                b = New Bitmap(m_Rects(i).Width, m_Rects(i).Height)
                Using g As Graphics = Graphics.FromImage(b)
                    g.Clear(Color.White)
                    g.DrawImage(m_Pictures(i), 0, 0, b.Width, b.Height)
                End Using
            Else
                Return Nothing
            End If
            ' Keep a few pages only.
            If m_Cache.Count > 12 Then ClearCache()
            m_Cache(i) = b
            Return b
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i As Integer = 0 To m_Rects.Count - 1
                Dim r As Rectangle = m_Rects(i)
                r.Offset(AutoScrollPosition)
                If Not r.IntersectsWith(e.ClipRectangle) Then Continue For
                e.Graphics.FillRectangle(Brushes.DimGray, New Rectangle(r.X + 3, r.Y + 3, r.Width, r.Height))
                Dim pic As Image = PagePicture(i)
                If pic IsNot Nothing Then
                    e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    e.Graphics.DrawImage(pic, r.X, r.Y, r.Width, r.Height)
                Else
                    e.Graphics.FillRectangle(Brushes.White, r)
                End If
                e.Graphics.DrawRectangle(Pens.Black, r)
            Next
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If m_Mode <> ZoomModeEnum.Custom AndAlso m_Mode <> ZoomModeEnum.ActualSize Then ApplyMode() Else DoLayout()
        End Sub

        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            MyBase.OnScroll(se)
            UpdateCurrent()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            UpdateCurrent()
            Invalidate()
        End Sub

        Private Sub UpdateCurrent()
            For i As Integer = 0 To m_Rects.Count - 1
                If IsPageVisible(i) Then
                    If m_Current <> i Then
                        m_Current = i
                        RaiseEvent StatusChanged(Me, EventArgs.Empty)
                    End If
                    Exit For
                End If
            Next
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Not FireMouseEvents Then Return
            Dim idx As Integer = PageIdxAtPoint(e.Location)
            If idx < 0 Then Return
            RaiseEvent DrawelMouseMove(Me, New DrawelMouseEventArgs(e, New PreviewDrawel(New PreviewPage(idx, m_Settings(idx)))))
        End Sub

        Friend Sub ZoomBy(ByVal f As Double)
            m_Mode = ZoomModeEnum.Custom
            SetZoom(m_Zoom * f)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then ClearCache()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
