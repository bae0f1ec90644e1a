' Stand-in for the ComponentOne print document library C1.C1PrintDocument (not available here): a plain
' renderer with only the members this project calls. The document lays out the texts, pictures, lines and
' tables the code adds into pages (in hundredths of an inch, from the top-left of the printable area inside
' the margins; the page header takes the top of it, the footer the bottom), and draws those pages through
' System.Drawing.Printing when printed, into pictures for the preview, or into a PDF of page pictures.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports System.Linq
Imports System.Text

Namespace C1.C1PrintDocument

    ''' <summary>Where and how large something was drawn (hundredths of an inch, in the printable area).</summary>
    Public Class MeasureInfo
        Private ReadOnly m_Area As RectangleF
        Private ReadOnly m_Page As Integer

        Friend Sub New(ByVal area As RectangleF, ByVal page As Integer)
            m_Area = area
            m_Page = page
        End Sub

        Public ReadOnly Property RenderedArea As RectangleF
            Get
                Return m_Area
            End Get
        End Property

        Public ReadOnly Property Height As Single
            Get
                Return m_Area.Height
            End Get
        End Property

        Public ReadOnly Property Width As Single
            Get
                Return m_Area.Width
            End Get
        End Property

        ''' <summary>The page (from 1) the thing ended on.</summary>
        Public ReadOnly Property Page As Integer
            Get
                Return m_Page
            End Get
        End Property
    End Class

    Public Class GenerateEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The page header or footer: a text with its style drawn on every page, in a band of the given height.</summary>
    Public Class C1DocPageBand
        Private ReadOnly m_Doc As C1PrintDocument
        Private ReadOnly m_Text As New RenderText()
        Private ReadOnly m_Style As New C1DocStyle()
        Private m_Height As Double

        Friend Sub New(ByVal doc As C1PrintDocument)
            m_Doc = doc
        End Sub

        Public Property Height As Double
            Get
                Return m_Height
            End Get
            Set(ByVal v As Double)
                m_Height = Math.Max(0, v)
            End Set
        End Property

        ''' <summary>The band's width: the printable width.</summary>
        Public ReadOnly Property Width As Double
            Get
                Return m_Doc.PrintableAreaSize.Width
            End Get
        End Property

        Public Property AutoWidth As Boolean = True

        Public ReadOnly Property RenderText As RenderText
            Get
                Return m_Text
            End Get
        End Property

        Public ReadOnly Property Style As C1DocStyle
            Get
                Return m_Style
            End Get
        End Property

        Friend Function Item(ByVal y As Single) As DrawItem
            Dim st As ResolvedStyle = ResolvedStyle.Resolve(m_Text.Style, m_Style)
            Return New BoxItem With {.Rect = New RectangleF(0, y, CSng(Width), CSng(m_Height)), .Content = m_Text.Text, .Style = st}
        End Function
    End Class

    ''' <summary>A document built by Render* calls between StartDoc and EndDoc, printable like any PrintDocument.</summary>
    Public Class C1PrintDocument
        Inherits PrintDocument

        Private ReadOnly m_Pages As New List(Of List(Of DrawItem))
        Private ReadOnly m_Header As C1DocPageBand
        Private ReadOnly m_Footer As C1DocPageBand
        Private ReadOnly m_BodyUnit As New UnitSize()
        Private m_FlowY As Single
        Private m_PrintIndex As Integer
        Private m_PrintLast As Integer

        Public Event GenerateDocument(ByVal sender As C1PrintDocument, ByVal e As GenerateEventArgs)
        Public Event PrintQueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)

        Public Sub New()
            m_Header = New C1DocPageBand(Me)
            m_Footer = New C1DocPageBand(Me)
        End Sub

        ''' <summary>Paper, margins (hundredths of an inch) and orientation of the pages.</summary>
        Public Property PageSettings As PageSettings
            Get
                Return DefaultPageSettings
            End Get
            Set(ByVal v As PageSettings)
                DefaultPageSettings = v
            End Set
        End Property

        ''' <summary>Kept for the caller; lengths given as plain numbers are hundredths of an inch.</summary>
        Public Property DefaultUnit As UnitTypeEnum = UnitTypeEnum.Display

        Public ReadOnly Property BodyAreaSizeUnit As UnitSize
            Get
                Return m_BodyUnit
            End Get
        End Property

        Public ReadOnly Property PageHeader As C1DocPageBand
            Get
                Return m_Header
            End Get
        End Property

        Public ReadOnly Property PageFooter As C1DocPageBand
            Get
                Return m_Footer
            End Get
        End Property

        ''' <summary>Paper size in hundredths of an inch, turned for landscape (A4 when no paper can be read).</summary>
        Friend Function PaperSizeDoc() As SizeF
            Dim w As Single = 827, h As Single = 1169
            Try
                Dim ps As PaperSize = PageSettings.PaperSize
                If ps IsNot Nothing AndAlso ps.Width > 0 AndAlso ps.Height > 0 Then
                    w = ps.Width : h = ps.Height
                End If
            Catch ex As Exception
            End Try
            Dim land As Boolean = False
            Try
                land = PageSettings.Landscape
            Catch ex As Exception
            End Try
            If land Then Return New SizeF(h, w)
            Return New SizeF(w, h)
        End Function

        Friend Function MarginsDoc() As Margins
            Try
                Return PageSettings.Margins
            Catch ex As Exception
                Return New Margins(100, 100, 100, 100)
            End Try
        End Function

        ''' <summary>The page inside the margins.</summary>
        Public ReadOnly Property PrintableAreaSize As SizeF
            Get
                Dim p As SizeF = PaperSizeDoc()
                Dim m As Margins = MarginsDoc()
                Return New SizeF(Math.Max(1, p.Width - m.Left - m.Right), Math.Max(1, p.Height - m.Top - m.Bottom))
            End Get
        End Property

        ''' <summary>The printable area less the page header and footer.</summary>
        Public ReadOnly Property BodyAreaSize As SizeF
            Get
                Dim p As SizeF = PrintableAreaSize
                Return New SizeF(p.Width, CSng(Math.Max(1, p.Height - m_Header.Height - m_Footer.Height)))
            End Get
        End Property

        Private ReadOnly Property BodyTop As Single
            Get
                Return CSng(m_Header.Height)
            End Get
        End Property

        Private ReadOnly Property BodyBottom As Single
            Get
                Return CSng(m_Header.Height) + BodyAreaSize.Height
            End Get
        End Property

        ''' <summary>Height left for flowing blocks on the current page.</summary>
        Public ReadOnly Property AvailableBlockFlowHeight As Single
            Get
                Return Math.Max(0, BodyBottom - FlowY)
            End Get
        End Property

        ''' <summary>The page being filled, from 1.</summary>
        Public ReadOnly Property CurrentPage As Integer
            Get
                Return Math.Max(1, m_Pages.Count)
            End Get
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Return m_Pages.Count
            End Get
        End Property

        Friend ReadOnly Property Pages As List(Of List(Of DrawItem))
            Get
                Return m_Pages
            End Get
        End Property

        ''' <summary>Starts a new document: drops the pages made so far and opens the first.</summary>
        Public Sub StartDoc()
            m_Pages.Clear()
            AddPage()
        End Sub

        Public Sub EndDoc()
            If m_Pages.Count = 0 Then AddPage()
        End Sub

        ''' <summary>Continues on a new page.</summary>
        Public Sub NewPage()
            AddPage()
        End Sub

        ''' <summary>The next page takes the current page settings (they are read when each page is drawn).</summary>
        Public Sub NewPageConfigure()
        End Sub

        Private Sub AddPage()
            m_Pages.Add(New List(Of DrawItem))
            m_FlowY = BodyTop
        End Sub

        ''' <summary>The page header and footer as they are set now (they may be set after StartDoc).</summary>
        Private Function Bands() As List(Of DrawItem)
            Dim items As New List(Of DrawItem)
            If m_Header.Height > 0 Then items.Add(m_Header.Item(0))
            If m_Footer.Height > 0 Then items.Add(m_Footer.Item(CSng(PrintableAreaSize.Height - m_Footer.Height)))
            Return items
        End Function

        ''' <summary>Where the next block flows: below what was flowed, never inside the page header.</summary>
        Private Property FlowY As Single
            Get
                If m_FlowY < BodyTop Then m_FlowY = BodyTop
                Return m_FlowY
            End Get
            Set(ByVal v As Single)
                m_FlowY = v
            End Set
        End Property

        Private Function Page() As List(Of DrawItem)
            If m_Pages.Count = 0 Then AddPage()
            Return m_Pages(m_Pages.Count - 1)
        End Function

        Friend Sub RaiseGenerate()
            RaiseEvent GenerateDocument(Me, New GenerateEventArgs())
        End Sub

#Region "Text, pictures and lines"
        Private Shared Function StyleOf(ByVal style As C1DocStyle) As ResolvedStyle
            Return ResolvedStyle.Resolve(style)
        End Function

        ''' <summary>Flows a text block across the page width below what was flowed before, starting a new page when it does not fit.</summary>
        Public Function RenderBlockText(ByVal text As String, ByVal style As C1DocStyle) As MeasureInfo
            Return RenderBlockText(text, PrintableAreaSize.Width, 0, style)
        End Function

        Public Function RenderBlockText(ByVal text As String, ByVal width As Double, ByVal height As Double) As MeasureInfo
            Return RenderBlockText(text, width, height, Nothing)
        End Function

        ''' <summary>Flows a text block of the given width; a height of 0 (or Nothing) takes what the text needs.</summary>
        Public Function RenderBlockText(ByVal text As String, ByVal width As Double, ByVal height As Double, ByVal style As C1DocStyle) As MeasureInfo
            Page()
            Dim st As ResolvedStyle = StyleOf(style)
            Dim w As Single = CSng(If(width > 0, width, PrintableAreaSize.Width))
            text = If(text, "")
            Dim h As Single
            If height > 0 Then
                h = CSng(height)
            ElseIf height < 0 OrElse text = "" Then
                h = 0
            Else
                h = TextLayout.Measure(text, st, w)
            End If
            Dim x As Single = 0
            If st.AlignHorz = AlignHorzEnum.Center AndAlso w < PrintableAreaSize.Width AndAlso style IsNot Nothing AndAlso style.Has("AlignInParentHorz") Then x = (PrintableAreaSize.Width - w) / 2
            If h > AvailableBlockFlowHeight AndAlso FlowY > BodyTop Then AddPage()
            If h > AvailableBlockFlowHeight AndAlso text <> "" AndAlso height <= 0 Then
                ' Taller than a whole page: the lines are spread over as many pages as they need.
                Return FlowLines(text, st, x, w)
            End If
            Dim r As New RectangleF(x, FlowY, w, h)
            If text <> "" OrElse st.BackColor.A > 0 Then Page().Add(New BoxItem With {.Rect = r, .Content = text, .Style = st})
            FlowY += h
            Return New MeasureInfo(r, CurrentPage)
        End Function

        Private Function FlowLines(ByVal text As String, ByVal st As ResolvedStyle, ByVal x As Single, ByVal w As Single) As MeasureInfo
            Dim lines As List(Of String) = TextLayout.Lines(text, st.Font, w - st.PadLeft - st.PadRight, st.WordWrap)
            Dim i As Integer = 0
            Dim r As RectangleF
            While i < lines.Count
                Dim n As Integer = 0
                While i + n < lines.Count AndAlso TextLayout.LinesHeight(n + 1, st.Font, st.LineSpacing) + st.PadTop + st.PadBottom <= AvailableBlockFlowHeight
                    n += 1
                End While
                If n = 0 Then n = 1
                Dim part As String = String.Join(vbLf, lines.GetRange(i, n).ToArray())
                Dim h As Single = TextLayout.LinesHeight(n, st.Font, st.LineSpacing) + st.PadTop + st.PadBottom
                r = New RectangleF(x, FlowY, w, h)
                Page().Add(New BoxItem With {.Rect = r, .Content = part, .Style = st})
                FlowY += h
                i += n
                If i < lines.Count Then AddPage()
            End While
            Return New MeasureInfo(r, CurrentPage)
        End Function

        ''' <summary>Draws a text in a box at a position on the current page; a height of 0 takes what the text needs.</summary>
        Public Function RenderDirectText(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal width As Double, ByVal height As Double, ByVal style As C1DocStyle) As MeasureInfo
            Dim st As ResolvedStyle = StyleOf(style)
            text = If(text, "")
            Dim w As Single = CSng(If(width > 0, width, TextLayout.NaturalWidth(text, st)))
            Dim h As Single = CSng(If(height > 0, height, TextLayout.Measure(text, st, w)))
            Dim r As New RectangleF(CSng(x), CSng(y), w, h)
            Page().Add(New BoxItem With {.Rect = r, .Content = text, .Style = st})
            Return New MeasureInfo(r, CurrentPage)
        End Function

        ''' <summary>The box RenderDirectText would take, without drawing.</summary>
        Public Function MeasureDirectText(ByVal text As String, ByVal width As Double, ByVal height As Double, ByVal style As C1DocStyle) As MeasureInfo
            Dim st As ResolvedStyle = StyleOf(style)
            text = If(text, "")
            Dim w As Single = CSng(If(width > 0, width, TextLayout.NaturalWidth(text, st)))
            Dim h As Single = CSng(If(height > 0, height, TextLayout.Measure(text, st, w)))
            Return New MeasureInfo(New RectangleF(0, 0, w, h), CurrentPage)
        End Function

        ''' <summary>Draws a picture in a box; the style's ImageAlign places it, its borders frame the box.</summary>
        Public Function RenderDirectImage(ByVal x As Double, ByVal y As Double, ByVal image As Image, ByVal width As Double, ByVal height As Double, ByVal style As C1DocStyle) As MeasureInfo
            Dim st As ResolvedStyle = StyleOf(style)
            Dim w As Single = CSng(width), h As Single = CSng(height)
            If image IsNot Nothing AndAlso (w <= 0 OrElse h <= 0) Then
                Dim nat As RectangleF = New ImageAlignDef With {.StretchHorz = False, .StretchVert = False}.Place(image, RectangleF.Empty)
                If w <= 0 Then w = nat.Width
                If h <= 0 Then h = nat.Height
            End If
            Dim r As New RectangleF(CSng(x), CSng(y), w, h)
            Page().Add(New BoxItem With {.Rect = r, .Content = "", .Style = st, .Picture = image, .PictureAlign = st.ImageAlign})
            Return New MeasureInfo(r, CurrentPage)
        End Function

        Public Function RenderDirectLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal line As LineDef) As MeasureInfo
            Dim ld As LineDef = If(line Is Nothing, New LineDef(Color.Black, 1), line.Copy())
            Page().Add(New LineItem With {.X1 = CSng(x1), .Y1 = CSng(y1), .X2 = CSng(x2), .Y2 = CSng(y2), .Line = ld})
            Dim r As RectangleF = RectangleF.FromLTRB(CSng(Math.Min(x1, x2)), CSng(Math.Min(y1, y2)), CSng(Math.Max(x1, x2)), CSng(Math.Max(y1, y2)))
            Return New MeasureInfo(r, CurrentPage)
        End Function
#End Region

#Region "Tables"
        ''' <summary>Draws a whole table at a position on the current page.</summary>
        Public Function RenderDirect(ByVal x As Double, ByVal y As Double, ByVal table As RenderTable) As MeasureInfo
            Dim h As Single = table.Layout(CSng(x), CSng(y), True, 0, table.Body.Rows.Count - 1, True, Page())
            Return New MeasureInfo(New RectangleF(CSng(x), CSng(y), CSng(table.TableWidth()), h), CurrentPage)
        End Function

        ''' <summary>Flows a table below what was flowed before, continuing its body rows on new pages (with the header again when Header.Reprint).</summary>
        Public Function RenderBlock(ByVal table As RenderTable) As MeasureInfo
            Page()
            Dim x As Single = 0
            Dim area As RectangleF
            Dim headerH As Single = CSng(table.Header.Height())
            Dim footerH As Single = CSng(table.Footer.Height())
            Dim rowCount As Integer = table.Body.Rows.Count
            Dim first As Integer = 0
            Dim withHeader As Boolean = True
            If headerH + If(rowCount > 0, table.Body.Rows(0).Height, footerH) > AvailableBlockFlowHeight AndAlso FlowY > BodyTop Then AddPage()
            Do
                Dim room As Single = AvailableBlockFlowHeight - If(withHeader, headerH, 0)
                Dim last As Integer = first - 1
                Dim used As Single = 0
                While last + 1 < rowCount
                    Dim rh As Single = CSng(table.Body.Rows(last + 1).Height)
                    Dim extra As Single = If(last + 2 = rowCount, footerH, 0)
                    If used + rh + extra > room AndAlso last >= first Then Exit While
                    used += rh
                    last += 1
                End While
                Dim done As Boolean = last >= rowCount - 1
                Dim h As Single = table.Layout(x, FlowY, withHeader, first, last, done, Page())
                area = New RectangleF(x, FlowY, CSng(table.TableWidth()), h)
                FlowY += h
                If done Then Exit Do
                AddPage()
                first = last + 1
                withHeader = table.Header.Reprint
            Loop
            Return New MeasureInfo(area, CurrentPage)
        End Function
#End Region

#Region "Drawing pages"
        ''' <summary>Draws one page (from 0) with its top-left paper corner at the graphics' origin.</summary>
        Friend Sub DrawPage(ByVal g As Graphics, ByVal index As Integer, ByVal originX As Single, ByVal originY As Single, Optional ByVal Printing As Boolean = False)
            Dim state As Drawing2D.GraphicsState = g.Save()
            ' A printer's graphics are in hundredths of an inch already; scaled again, Mono draws text
            ' three times too large and clips it away.
            If Not Printing Then TextLayout.Prepare(g)
            Dim m As Margins = MarginsDoc()
            g.TranslateTransform(originX + m.Left, originY + m.Top)
            Dim ctx As New PageContext With {.PageNo = index + 1, .PageCount = m_Pages.Count}
            For Each it As DrawItem In Bands().Concat(m_Pages(index))
                it.Draw(g, ctx)
            Next
            g.Restore(state)
        End Sub

        ''' <summary>A page (from 0) as a picture on white paper at the given resolution.</summary>
        Friend Function PageImage(ByVal index As Integer, ByVal dpi As Single) As Bitmap
            Dim p As SizeF = PaperSizeDoc()
            Dim bmp As New Bitmap(Math.Max(1, CInt(p.Width * dpi / 100)), Math.Max(1, CInt(p.Height * dpi / 100)))
            bmp.SetResolution(dpi, dpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                DrawPage(g, index, 0, 0)
            End Using
            Return bmp
        End Function

        ''' <summary>The text drawn on a page (from 0), for searching.</summary>
        Friend Function PageText(ByVal index As Integer) As String
            Dim sb As New StringBuilder()
            Dim ctx As New PageContext With {.PageNo = index + 1, .PageCount = m_Pages.Count}
            For Each it As DrawItem In Bands().Concat(m_Pages(index))
                Dim t As String = it.Text()
                If t <> "" Then sb.AppendLine(ctx.Expand(t))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>A page (numbered from 1) as a picture.</summary>
        Public Function PageAsMetafile(ByVal pageNo As Integer, ByVal whiteBackground As Boolean) As Image
            If m_Pages.Count = 0 Then EndDoc()
            Return PageImage(Math.Max(0, Math.Min(m_Pages.Count - 1, pageNo - 1)), 150)
        End Function

        ''' <summary>Writes the pages to a PDF file, each page as a picture.</summary>
        Public Sub ExportToPDF(ByVal fileName As String, ByVal showOptions As Boolean)
            If m_Pages.Count = 0 Then EndDoc()
            Dim p As SizeF = PaperSizeDoc()
            Dim wPt As String = (p.Width * 0.72).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
            Dim hPt As String = (p.Height * 0.72).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Dim offsets As New List(Of Long)
                Dim write = Sub(s As String)
                                Dim b As Byte() = Encoding.ASCII.GetBytes(s)
                                fs.Write(b, 0, b.Length)
                            End Sub
                Dim n As Integer = m_Pages.Count
                write("%PDF-1.4" & vbLf)
                offsets.Add(fs.Position)
                write("1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj" & vbLf)
                offsets.Add(fs.Position)
                Dim kids As New StringBuilder()
                For i As Integer = 0 To n - 1
                    kids.Append(3 + i * 3).Append(" 0 R ")
                Next
                write("2 0 obj << /Type /Pages /Kids [" & kids.ToString() & "] /Count " & n & " >> endobj" & vbLf)
                For i As Integer = 0 To n - 1
                    Dim pageObj As Integer = 3 + i * 3
                    Dim jpg As Byte()
                    Dim pw As Integer, ph As Integer
                    Using bmp As Bitmap = PageImage(i, 150), ms As New MemoryStream()
                        pw = bmp.Width : ph = bmp.Height
                        bmp.Save(ms, ImageFormat.Jpeg)
                        jpg = ms.ToArray()
                    End Using
                    offsets.Add(fs.Position)
                    write(pageObj & " 0 obj << /Type /Page /Parent 2 0 R /MediaBox [0 0 " & wPt & " " & hPt & "] /Resources << /XObject << /Im0 " & (pageObj + 2) & " 0 R >> >> /Contents " & (pageObj + 1) & " 0 R >> endobj" & vbLf)
                    Dim content As String = "q " & wPt & " 0 0 " & hPt & " 0 0 cm /Im0 Do Q"
                    offsets.Add(fs.Position)
                    write((pageObj + 1) & " 0 obj << /Length " & content.Length & " >> stream" & vbLf & content & vbLf & "endstream endobj" & vbLf)
                    offsets.Add(fs.Position)
                    write((pageObj + 2) & " 0 obj << /Type /XObject /Subtype /Image /Width " & pw & " /Height " & ph & " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & jpg.Length & " >> stream" & vbLf)
                    fs.Write(jpg, 0, jpg.Length)
                    write(vbLf & "endstream endobj" & vbLf)
                Next
                Dim xref As Long = fs.Position
                write("xref" & vbLf & "0 " & (offsets.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o As Long In offsets
                    write(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                write("trailer << /Size " & (offsets.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub
#End Region

#Region "Printing"
        ''' <summary>Sends the pages to the printer of PageSettings.PrinterSettings.</summary>
        Public Overloads Sub Print(ByVal showProgress As Boolean)
            If m_Pages.Count = 0 Then EndDoc()
            PrinterSettings = PageSettings.PrinterSettings
            MyBase.Print()
        End Sub

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            MyBase.OnBeginPrint(e)
            m_PrintIndex = 0
            m_PrintLast = m_Pages.Count - 1
            If PrinterSettings.PrintRange = PrintRange.SomePages Then
                m_PrintIndex = Math.Max(0, PrinterSettings.FromPage - 1)
                If PrinterSettings.ToPage > 0 Then m_PrintLast = Math.Min(m_PrintLast, PrinterSettings.ToPage - 1)
            End If
        End Sub

        Protected Overrides Sub OnQueryPageSettings(ByVal e As QueryPageSettingsEventArgs)
            MyBase.OnQueryPageSettings(e)
            RaiseEvent PrintQueryPageSettings(Me, e)
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            If m_PrintIndex <= m_PrintLast AndAlso m_PrintIndex < m_Pages.Count Then
                Dim hx As Single = 0, hy As Single = 0
                If Not OriginAtMargins Then
                    Try
                        hx = e.PageSettings.HardMarginX : hy = e.PageSettings.HardMarginY
                    Catch ex As Exception
                    End Try
                Else
                    Dim m As Margins = MarginsDoc()
                    hx = m.Left : hy = m.Top
                End If
                ' Drawn in hundredths of an inch; the origin is moved back to the paper's corner.
                e.Graphics.PageUnit = GraphicsUnit.Display
                DrawPage(e.Graphics, m_PrintIndex, -hx, -hy, True)
            End If
            m_PrintIndex += 1
            e.HasMorePages = m_PrintIndex <= m_PrintLast AndAlso m_PrintIndex < m_Pages.Count
        End Sub
#End Region

    End Class

End Namespace
