' Stand-in for the ComponentOne print document library C1.C1PrintDocument (not available here): the text
' measuring and drawing the plain renderer uses (wrapping, alignment, line spacing, rotation), and the
' things drawn on a page. Graphics are scaled to hundredths of an inch; fonts are used at their size in
' those units (see DocDefaults.Snapshot), so text comes out at its point size on any device.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace C1.C1PrintDocument

    Friend NotInheritable Class TextLayout
        Private Shared s_Bmp As Bitmap
        Private Shared s_G As Graphics
        Private Shared ReadOnly s_Lock As New Object()

        Friend Shared ReadOnly Property Format As StringFormat
            Get
                Dim sf As New StringFormat(StringFormat.GenericTypographic)
                sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
                Return sf
            End Get
        End Property

        ''' <summary>Makes one unit of the graphics a hundredth of an inch on its device.</summary>
        Friend Shared Sub Prepare(ByVal g As Graphics)
            g.PageUnit = GraphicsUnit.Pixel
            g.ScaleTransform(g.DpiX / 100.0F, g.DpiY / 100.0F)
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.SmoothingMode = SmoothingMode.None
        End Sub

        Private Shared Function MeasureG() As Graphics
            If s_G Is Nothing Then
                ' Measured without scaling: fonts are sized in hundredths of an inch, so pixels here are those.
                s_Bmp = New Bitmap(1, 1)
                s_G = Graphics.FromImage(s_Bmp)
                s_G.PageUnit = GraphicsUnit.Pixel
                s_G.TextRenderingHint = TextRenderingHint.AntiAlias
            End If
            Return s_G
        End Function

        Friend Shared Function TextWidth(ByVal s As String, ByVal f As Font) As Single
            SyncLock s_Lock
                If s = "" Then Return 0
                Using sf As StringFormat = Format
                    Return MeasureG().MeasureString(s, f, New PointF(0, 0), sf).Width
                End Using
            End SyncLock
        End Function

        Friend Shared Function LineHeight(ByVal f As Font) As Single
            SyncLock s_Lock
                Return f.GetHeight(MeasureG())
            End SyncLock
        End Function

        ''' <summary>Splits text into lines that fit the width (at spaces where there are any, else at any character).</summary>
        Friend Shared Function Lines(ByVal text As String, ByVal f As Font, ByVal width As Single, ByVal wrap As Boolean) As List(Of String)
            Dim result As New List(Of String)
            For Each para As String In If(text, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
                If Not wrap OrElse width <= 0 OrElse TextWidth(para, f) <= width Then
                    result.Add(para)
                    Continue For
                End If
                Dim rest As String = para
                While rest <> ""
                    If TextWidth(rest, f) <= width Then
                        result.Add(rest)
                        Exit While
                    End If
                    Dim lo As Integer = 1, hi As Integer = rest.Length
                    While lo < hi
                        Dim m As Integer = (lo + hi + 1) \ 2
                        If TextWidth(rest.Substring(0, m), f) <= width Then lo = m Else hi = m - 1
                    End While
                    Dim cut As Integer = lo
                    Dim sp As Integer = rest.LastIndexOf(" "c, Math.Min(cut, rest.Length - 1))
                    If cut < rest.Length AndAlso sp > 0 AndAlso sp < cut + 1 Then cut = sp + 1
                    result.Add(rest.Substring(0, cut).TrimEnd())
                    rest = rest.Substring(cut).TrimStart(" "c)
                End While
            Next
            Return result
        End Function

        ''' <summary>Height of the lines: the first line whole, each further one at the line spacing.</summary>
        Friend Shared Function LinesHeight(ByVal n As Integer, ByVal f As Font, ByVal spacing As Double) As Single
            Dim lh As Single = LineHeight(f)
            If n <= 0 Then Return 0
            Return CSng(lh + (n - 1) * lh * If(spacing > 0, spacing, 100) / 100)
        End Function

        ''' <summary>Height the text needs in a box of the given width, padding included.</summary>
        Friend Shared Function Measure(ByVal text As String, ByVal st As ResolvedStyle, ByVal width As Single) As Single
            Dim inner As Single = width - st.PadLeft - st.PadRight
            ' Tables measure the same cells again each time a row is added, so line counts are remembered.
            Dim key As String = String.Concat(text, ChrW(1), st.Font.Name, ChrW(1), st.Font.Size.ToString(), ChrW(1), CInt(st.Font.Style).ToString(), ChrW(1), inner.ToString(), ChrW(1), st.WordWrap.ToString())
            Dim n As Integer
            SyncLock s_Counts
                If Not s_Counts.TryGetValue(key, n) Then
                    n = Lines(text, st.Font, inner, st.WordWrap).Count
                    If s_Counts.Count > 20000 Then s_Counts.Clear()
                    s_Counts(key) = n
                End If
            End SyncLock
            Return LinesHeight(Math.Max(n, 1), st.Font, st.LineSpacing) + st.PadTop + st.PadBottom
        End Function

        Private Shared ReadOnly s_Counts As New Dictionary(Of String, Integer)

        ''' <summary>Width of the widest line (no wrapping), padding included.</summary>
        Friend Shared Function NaturalWidth(ByVal text As String, ByVal st As ResolvedStyle) As Single
            Dim w As Single = 0
            For Each l As String In Lines(text, st.Font, 0, False)
                w = Math.Max(w, TextWidth(l, st.Font))
            Next
            Return w + st.PadLeft + st.PadRight + 1
        End Function

        ''' <summary>Draws background, text and borders of a box.</summary>
        Friend Shared Sub DrawBox(ByVal g As Graphics, ByVal r As RectangleF, ByVal text As String, ByVal st As ResolvedStyle, ByVal img As Image, ByVal imgAlign As ImageAlignDef)
            If st.BackColor.A > 0 Then
                Using b As New SolidBrush(st.BackColor)
                    g.FillRectangle(b, r)
                End Using
            End If
            Dim inner As New RectangleF(r.X + st.PadLeft, r.Y + st.PadTop, Math.Max(0, r.Width - st.PadLeft - st.PadRight), Math.Max(0, r.Height - st.PadTop - st.PadBottom))
            If img IsNot Nothing Then
                Dim state As GraphicsState = g.Save()
                g.SetClip(r)
                Try
                    g.DrawImage(img, imgAlign.Place(img, inner))
                Catch ex As Exception
                End Try
                g.Restore(state)
            End If
            If text <> "" AndAlso st.TextColor.A > 0 Then DrawText(g, inner, text, st)
            DrawLine(g, st.BorderTop, r.Left, r.Top, r.Right, r.Top)
            DrawLine(g, st.BorderBottom, r.Left, r.Bottom, r.Right, r.Bottom)
            DrawLine(g, st.BorderLeft, r.Left, r.Top, r.Left, r.Bottom)
            DrawLine(g, st.BorderRight, r.Right, r.Top, r.Right, r.Bottom)
        End Sub

        Friend Shared Sub DrawLine(ByVal g As Graphics, ByVal ld As LineDef, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            If ld Is Nothing OrElse ld.Empty Then Return
            Using p As New Pen(ld.Color, Math.Max(ld.DocWidth, 0.5F))
                g.DrawLine(p, x1, y1, x2, y2)
            End Using
        End Sub

        Private Shared Sub DrawText(ByVal g As Graphics, ByVal box As RectangleF, ByVal text As String, ByVal st As ResolvedStyle)
            Dim state As GraphicsState = g.Save()
            Dim w As Single = box.Width, h As Single = box.Height
            If st.Angle <> 0 Then
                g.TranslateTransform(box.X + box.Width / 2, box.Y + box.Height / 2)
                g.RotateTransform(CSng(-st.Angle))
                Dim a As Double = Math.Abs(st.Angle Mod 180)
                If a > 45 AndAlso a < 135 Then
                    w = box.Height : h = box.Width
                End If
                box = New RectangleF(-w / 2, -h / 2, w, h)
            ElseIf g.VisibleClipBounds.Width > 0 Then
                ' Mono's printer graphics show no visible area and clip text wrongly: there it is drawn unclipped.
                g.SetClip(New RectangleF(box.X - 1, box.Y - 1, box.Width + 2, box.Height + 2), CombineMode.Intersect)
            End If
            Dim lines As List(Of String) = TextLayout.Lines(text, st.Font, w, st.WordWrap)
            Dim lh As Single = LineHeight(st.Font)
            Dim adv As Single = CSng(lh * If(st.LineSpacing > 0, st.LineSpacing, 100) / 100)
            Dim total As Single = LinesHeight(lines.Count, st.Font, st.LineSpacing)
            Dim y As Single = box.Y
            If st.AlignVert = AlignVertEnum.Center Then y += (h - total) / 2 Else If st.AlignVert = AlignVertEnum.Bottom Then y += h - total
            Using b As New SolidBrush(st.TextColor), sf As StringFormat = Format
                For Each l As String In lines
                    Dim x As Single = box.X
                    If st.AlignHorz = AlignHorzEnum.Center OrElse st.AlignHorz = AlignHorzEnum.Right Then
                        Dim lw As Single = TextWidth(l, st.Font)
                        x += If(st.AlignHorz = AlignHorzEnum.Center, (w - lw) / 2, w - lw)
                    End If
                    ' Mono's printer graphics drop text drawn at a point far left of or above the origin
                    ' (a page's items sit at minus its margins): the origin is moved to the text instead.
                    g.TranslateTransform(x, y)
                    g.DrawString(l, st.Font, b, 0, 0, sf)
                    g.TranslateTransform(-x, -y)
                    y += adv
                Next
            End Using
            g.Restore(state)
        End Sub
    End Class

    ''' <summary>Page number and count, for the page tags in texts.</summary>
    Friend Class PageContext
        Public PageNo As Integer
        Public PageCount As Integer

        Friend Function Expand(ByVal s As String) As String
            If s Is Nothing OrElse s.IndexOf("[@@Page", StringComparison.Ordinal) < 0 Then Return s
            Return s.Replace("[@@PageNo@@]", PageNo.ToString()).Replace("[@@PageCount@@]", PageCount.ToString())
        End Function
    End Class

    ''' <summary>One thing drawn on a page, positioned in the printable area (hundredths of an inch).</summary>
    Friend MustInherit Class DrawItem
        Friend MustOverride Sub Draw(ByVal g As Graphics, ByVal ctx As PageContext)
        Friend Overridable Function Text() As String
            Return ""
        End Function
    End Class

    Friend Class BoxItem
        Inherits DrawItem
        Public Rect As RectangleF
        Public Content As String
        Public Style As ResolvedStyle
        Public Picture As Image
        Public PictureAlign As ImageAlignDef

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal ctx As PageContext)
            TextLayout.DrawBox(g, Rect, ctx.Expand(Content), Style, Picture, PictureAlign)
        End Sub

        Friend Overrides Function Text() As String
            Return Content
        End Function
    End Class

    Friend Class LineItem
        Inherits DrawItem
        Public X1, Y1, X2, Y2 As Single
        Public Line As LineDef

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal ctx As PageContext)
            TextLayout.DrawLine(g, Line, X1, Y1, X2, Y2)
        End Sub
    End Class

End Namespace
