' Stand-in for the ComponentOne chart control C1.Win.C1Chart (not available here): a plain renderer on
' WinForms with only the members this project calls. It keeps the series, axis value labels, chart labels,
' header and legend the code gives it and draws them simply: a pie (ChartType 1, one slice per series, or
' per point when there is one series), bars (2), areas (3) or lines (the rest) with axes.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace C1.Win.C1Chart

    Public Enum Chart2DTypeEnum
        XYPlot = 0
        Pie = 1
        Bar = 2
        Area = 3
    End Enum

    Public Enum AttachMethodEnum
        Coordinate = 0
        DataCoordinate = 1
        DataIndex = 2
    End Enum

    Public Enum LabelCompassEnum
        North = 0
        NorthEast = 1
        East = 2
        SouthEast = 3
        South = 4
        SouthWest = 5
        West = 6
        NorthWest = 7
        Auto = 8
    End Enum

    Public Enum AnnotationMethodEnum
        Values = 0
        ValueLabels = 1
    End Enum

    Public Enum BorderStyleEnum
        None = 0
        Solid = 1
        Dash = 2
        Dot = 3
    End Enum

    Public Enum CoordinateFocusEnum
        XandYCoord = 0
        XCoord = 1
        YCoord = 2
    End Enum

    Public Class ChartBorder
        Public Property BorderStyle As BorderStyleEnum = BorderStyleEnum.Solid
        Public Property Color As Color = Color.Gray
    End Class

    Public Class ChartStyle
        Public Property BackColor As Color = Color.Transparent
        Public Property ForeColor As Color = Color.Black
        Public Property Font As Font
        Public ReadOnly Property Border As New ChartBorder()
    End Class

    ''' <summary>Where a label is attached: a pixel point (X, Y) or a data point (group, series, point).</summary>
    Public Class AttachMethodData
        Public Property GroupIndex As Integer
        Public Property SeriesIndex As Integer
        Public Property PointIndex As Integer
        Public Property X As Double
        Public Property Y As Double
    End Class

    Public Class Label
        Private ReadOnly m_Owner As C1Chart

        Friend Sub New(ByVal owner As C1Chart)
            m_Owner = owner
        End Sub

        Public Property AttachMethod As AttachMethodEnum = AttachMethodEnum.Coordinate
        Public ReadOnly Property AttachMethodData As New AttachMethodData()
        Public Property Compass As LabelCompassEnum = LabelCompassEnum.East
        Public Property Text As String = ""
        ''' <summary>Distance in pixels from the attach point.</summary>
        Public Property Offset As Integer
        Public Property Visible As Boolean
        ''' <summary>This label's own style; unset parts come from ChartLabels.DefaultLabelStyle.</summary>
        Public ReadOnly Property Style As New ChartStyle() With {.BackColor = Color.Empty}
    End Class

    Public Class LabelsCollection
        Inherits CollectionBase
        Private ReadOnly m_Owner As C1Chart

        Friend Sub New(ByVal owner As C1Chart)
            m_Owner = owner
        End Sub

        Public Function AddNewLabel() As Label
            Dim l As New Label(m_Owner)
            List.Add(l)
            m_Owner.Invalidate()
            Return l
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Label
            Get
                Return CType(List(index), Label)
            End Get
        End Property
    End Class

    Public Class ChartLabels
        Private ReadOnly m_Labels As LabelsCollection

        Friend Sub New(ByVal owner As C1Chart)
            m_Labels = New LabelsCollection(owner)
        End Sub

        Public ReadOnly Property DefaultLabelStyle As New ChartStyle()

        Public ReadOnly Property LabelsCollection As LabelsCollection
            Get
                Return m_Labels
            End Get
        End Property
    End Class

    ''' <summary>A list of numbers of a series.</summary>
    Public Class ChartDataArray
        Inherits List(Of Double)
    End Class

    Public Class ChartDataSeries
        Public Property Label As String = ""
        ''' <summary>Values by position (used when PointData is empty).</summary>
        Public ReadOnly Property Y As New ChartDataArray()
        ''' <summary>Points (x, y).</summary>
        Public ReadOnly Property PointData As New List(Of PointF)

        Friend Function Points() As List(Of PointF)
            If PointData.Count > 0 Then Return PointData
            Dim l As New List(Of PointF)
            ' Without PointData, a series' x values are its point indexes 0, 1, 2 and so on,
            ' because this stub has no X array; C1Chart series carry an X array next to Y.
            For i As Integer = 0 To Y.Count - 1
                l.Add(New PointF(i, CSng(Y(i))))
            Next
            Return l
        End Function
    End Class

    Public Class ChartDataSeriesCollection
        Inherits CollectionBase

        Public Function AddNewSeries() As ChartDataSeries
            Dim s As New ChartDataSeries()
            List.Add(s)
            Return s
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartDataSeries
            Get
                Return CType(List(index), ChartDataSeries)
            End Get
        End Property
    End Class

    Public Class ChartData
        Public ReadOnly Property SeriesList As New ChartDataSeriesCollection()
    End Class

    Public Class ChartGroup
        Private ReadOnly m_Owner As C1Chart
        Private m_Type As Chart2DTypeEnum = Chart2DTypeEnum.XYPlot

        Friend Sub New(ByVal owner As C1Chart)
            m_Owner = owner
        End Sub

        Public Property ChartType As Chart2DTypeEnum
            Get
                Return m_Type
            End Get
            Set(ByVal v As Chart2DTypeEnum)
                m_Type = v
                m_Owner.Invalidate()
            End Set
        End Property

        Public ReadOnly Property ChartData As New ChartData()

        ''' <summary>The pixel box of a data point (for a pie: around the middle of its slice), or an empty rectangle.</summary>
        Public Function DataIndexToRect(ByVal series As Integer, ByVal point As Integer) As Rectangle
            Dim pt As PointF
            If Not m_Owner.PointLocation(Me, series, point, pt) Then Return Rectangle.Empty
            Return New Rectangle(CInt(pt.X) - 3, CInt(pt.Y) - 3, 6, 6)
        End Function

        ''' <summary>The series and point nearest a pixel; distance is 0 on the point (for a pie: inside its slice).</summary>
        Public Function CoordToDataIndex(ByVal x As Integer, ByVal y As Integer, ByVal focus As CoordinateFocusEnum, ByRef series As Integer, ByRef point As Integer, ByRef distance As Integer) As Boolean
            Return m_Owner.HitTest(Me, x, y, focus, series, point, distance)
        End Function
    End Class

    Public Class ChartGroupsCollection
        Private ReadOnly m_Groups As New List(Of ChartGroup)

        Friend Sub New(ByVal owner As C1Chart)
            m_Groups.Add(New ChartGroup(owner))
            m_Groups.Add(New ChartGroup(owner))
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartGroup
            Get
                Return m_Groups(index)
            End Get
        End Property

        Public ReadOnly Property Group0 As ChartGroup
            Get
                Return m_Groups(0)
            End Get
        End Property

    End Class

    Public Class ValueLabel
        Public Property Text As String = ""
        Public Property NumericValue As Double
    End Class

    Public Class ValueLabelsCollection
        Inherits CollectionBase

        Public Function AddNewLabel() As ValueLabel
            Dim v As New ValueLabel()
            List.Add(v)
            Return v
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As ValueLabel
            Get
                Return CType(List(index), ValueLabel)
            End Get
        End Property
    End Class

    Public Class ChartAxis
        Public Property Text As String = ""
        Public Property AnnoMethod As AnnotationMethodEnum = AnnotationMethodEnum.Values
        Public ReadOnly Property ValueLabels As New ValueLabelsCollection()
    End Class

    Public Class View3D
        Public Property Depth As Integer
        Public Property Elevation As Integer
    End Class

    Public Class PlotArea
        ''' <summary>
        ''' Depth and Elevation are stored but never read by the drawing code, so the chart always
        ''' stays flat; C1Chart draws a 3D effect from these settings.
        ''' </summary>
        Public ReadOnly Property View3D As New View3D()
    End Class

    Public Class ChartArea
        Public ReadOnly Property AxisX As New ChartAxis()
        Public ReadOnly Property AxisY As New ChartAxis()
        Public ReadOnly Property PlotArea As New PlotArea()
    End Class

    Public Class ChartTitle
        Public Property Text As String = ""
        Public Property Visible As Boolean
        Public ReadOnly Property Style As New ChartStyle()
    End Class

    Public Class ChartLegend
        Public Property Visible As Boolean
        Public ReadOnly Property Style As New ChartStyle()
    End Class

    ''' <summary>The chart control.</summary>
    Public Class C1Chart
        Inherits Control

        Private Shared ReadOnly s_Palette As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Teal, Color.Crimson, Color.SaddleBrown, Color.DeepPink, Color.SlateGray, Color.OliveDrab, Color.SteelBlue}

        Private ReadOnly m_Groups As ChartGroupsCollection
        Private ReadOnly m_Labels As ChartLabels

        ''' <summary>Saves the chart as drawn now (its size) to a picture file of the given format.</summary>
        Public Sub SaveImage(ByVal fileName As String, ByVal format As System.Drawing.Imaging.ImageFormat)
            Using bmp As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
                DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                bmp.Save(fileName, format)
            End Using
        End Sub
        Private ReadOnly m_Area As New ChartArea()
        Private ReadOnly m_Header As New ChartTitle()
        Private ReadOnly m_Legend As New ChartLegend()
        ' Layout of the last drawing, for the hit tests.
        Private m_Plot As RectangleF
        Private m_MinX, m_MaxX, m_MinY, m_MaxY As Double
        Private m_PieCenter As PointF
        Private m_PieRadius As Single
        Private m_Slices As New List(Of Tuple(Of Integer, Integer, Single, Single))

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            m_Groups = New ChartGroupsCollection(Me)
            m_Labels = New ChartLabels(Me)
            Size = New Size(400, 250)
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ChartGroups As ChartGroupsCollection
            Get
                Return m_Groups
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ChartLabels As ChartLabels
            Get
                Return m_Labels
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ChartArea As ChartArea
            Get
                Return m_Area
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Header As ChartTitle
            Get
                Return m_Header
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Legend As ChartLegend
            Get
                Return m_Legend
            End Get
        End Property

        Private Function SeriesList() As ChartDataSeriesCollection
            ' Only the first chart group is read here, both for drawing and for the pie and
            ' legend, so series added to the second group are never shown; C1Chart plots that
            ' group as well, against the second Y axis.
            Return m_Groups.Group0.ChartData.SeriesList
        End Function

        Private Shared Function ColorOf(ByVal i As Integer) As Color
            Return s_Palette(Math.Abs(i) Mod s_Palette.Length)
        End Function

        ''' <summary>Slices of a pie: one per series (first value), or one per point of a single series.</summary>
        Private Function PieValues() As List(Of Tuple(Of Integer, Integer, Double))
            Dim l As New List(Of Tuple(Of Integer, Integer, Double))
            Dim sl As ChartDataSeriesCollection = SeriesList()
            If sl.Count = 1 Then
                Dim pts As List(Of PointF) = sl(0).Points()
                For p As Integer = 0 To pts.Count - 1
                    l.Add(Tuple.Create(0, p, CDbl(Math.Max(0, pts(p).Y))))
                Next
            Else
                For s As Integer = 0 To sl.Count - 1
                    Dim pts As List(Of PointF) = sl(s).Points()
                    l.Add(Tuple.Create(s, 0, If(pts.Count > 0, CDbl(Math.Max(0, pts(0).Y)), 0.0)))
                Next
            End If
            Return l
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Clear(BackColor)
            Dim area As RectangleF = New RectangleF(4, 4, Width - 8, Height - 8)
            If m_Header.Visible AndAlso m_Header.Text <> "" Then
                Dim hf As Font = If(m_Header.Style.Font, Font)
                Dim hh As Single = g.MeasureString(m_Header.Text, hf, CInt(area.Width)).Height
                Using sf As New StringFormat() With {.Alignment = StringAlignment.Center}
                    ' The header is always written in black with nothing behind it; only
                    ' Style.Font is used, while C1Chart also applies the header style's colours
                    ' and border.
                    g.DrawString(m_Header.Text, hf, Brushes.Black, New RectangleF(area.X, area.Y, area.Width, hh), sf)
                End Using
                area = New RectangleF(area.X, area.Y + hh + 4, area.Width, area.Height - hh - 4)
            End If
            Dim isPie As Boolean = m_Groups.Group0.ChartType = Chart2DTypeEnum.Pie
            ' The legend is always placed at the right edge and drawn with the control's font and
            ' black text; the legend's Style is ignored here, unlike in C1Chart.
            If m_Legend.Visible Then area = DrawLegend(g, area, isPie)
            If isPie Then DrawPie(g, area) Else DrawXY(g, area)
            DrawLabels(g)
            MyBase.OnPaint(e)
        End Sub

        Private Function DrawLegend(ByVal g As Graphics, ByVal area As RectangleF, ByVal isPie As Boolean) As RectangleF
            Dim items As New List(Of Tuple(Of String, Color))
            Dim sl As ChartDataSeriesCollection = SeriesList()
            If isPie AndAlso sl.Count = 1 Then
                Dim vls As ValueLabelsCollection = m_Area.AxisX.ValueLabels
                For Each t In PieValues()
                    Dim txt As String = t.Item2.ToString()
                    For Each v As ValueLabel In vls
                        If CInt(v.NumericValue) = t.Item2 Then txt = v.Text
                    Next
                    items.Add(Tuple.Create(txt, ColorOf(t.Item2)))
                Next
            Else
                For s As Integer = 0 To sl.Count - 1
                    items.Add(Tuple.Create(sl(s).Label, ColorOf(s)))
                Next
            End If
            If items.Count = 0 Then Return area
            Dim w As Single = 0
            For Each it In items
                w = Math.Max(w, g.MeasureString(it.Item1, Font).Width)
            Next
            w = Math.Min(w + 20, area.Width / 3)
            Dim y As Single = area.Y
            For Each it In items
                Using b As New SolidBrush(it.Item2)
                    g.FillRectangle(b, area.Right - w, y + 3, 10, 10)
                End Using
                g.DrawString(it.Item1, Font, Brushes.Black, New RectangleF(area.Right - w + 14, y, w - 14, Font.Height + 2))
                y += Font.Height + 4
                If y > area.Bottom Then Exit For
            Next
            Return New RectangleF(area.X, area.Y, area.Width - w - 6, area.Height)
        End Function

        Private Sub DrawPie(ByVal g As Graphics, ByVal area As RectangleF)
            m_Slices.Clear()
            Dim r As Single = Math.Max(1, Math.Min(area.Width, area.Height) / 2 - 10)
            m_PieRadius = r
            m_PieCenter = New PointF(area.X + area.Width / 2, area.Y + area.Height / 2)
            Dim vals As List(Of Tuple(Of Integer, Integer, Double)) = PieValues()
            Dim total As Double = 0
            For Each t In vals
                total += t.Item3
            Next
            If total <= 0 Then Return
            Dim start As Single = -90
            For Each t In vals
                Dim sweep As Single = CSng(t.Item3 / total * 360)
                Using b As New SolidBrush(ColorOf(If(vals.Count > 0 AndAlso SeriesList().Count = 1, t.Item2, t.Item1)))
                    If sweep > 0 Then g.FillPie(b, m_PieCenter.X - r, m_PieCenter.Y - r, 2 * r, 2 * r, start, sweep)
                End Using
                If sweep > 0 Then g.DrawPie(Pens.White, m_PieCenter.X - r, m_PieCenter.Y - r, 2 * r, 2 * r, start, sweep)
                m_Slices.Add(Tuple.Create(t.Item1, t.Item2, start, sweep))
                start += sweep
            Next
        End Sub

        Private Sub DrawXY(ByVal g As Graphics, ByVal area As RectangleF)
            Dim sl As ChartDataSeriesCollection = SeriesList()
            m_MinX = Double.MaxValue : m_MaxX = Double.MinValue : m_MinY = 0 : m_MaxY = 0
            For s As Integer = 0 To sl.Count - 1
                For Each p As PointF In sl(s).Points()
                    m_MinX = Math.Min(m_MinX, p.X) : m_MaxX = Math.Max(m_MaxX, p.X)
                    m_MinY = Math.Min(m_MinY, p.Y) : m_MaxY = Math.Max(m_MaxY, p.Y)
                Next
            Next
            If m_MinX > m_MaxX Then m_MinX = 0 : m_MaxX = 1
            If m_MaxY = m_MinY Then m_MaxY = m_MinY + 1
            m_MaxY += (m_MaxY - m_MinY) * 0.08
            Dim isBar As Boolean = m_Groups.Group0.ChartType = Chart2DTypeEnum.Bar
            ' Half a step of room either side of the first and last x.
            m_MinX -= 0.5 : m_MaxX += 0.5
            Dim yLabelW As Single = g.MeasureString(m_MaxY.ToString("0.##"), Font).Width + 6
            Dim bottomH As Single = Font.Height * 2 + 6
            If m_Area.AxisY.Text <> "" Then yLabelW += Font.Height + 2
            m_Plot = New RectangleF(area.X + yLabelW, area.Y + 4, Math.Max(10, area.Width - yLabelW - 6), Math.Max(10, area.Height - bottomH - 6))
            g.DrawRectangle(Pens.Gray, m_Plot.X, m_Plot.Y, m_Plot.Width, m_Plot.Height)
            ' Y grid and values.
            For k As Integer = 0 To 5
                Dim v As Double = m_MinY + (m_MaxY - m_MinY) * k / 5
                Dim y As Single = YPix(v)
                g.DrawLine(Pens.Gainsboro, m_Plot.Left, y, m_Plot.Right, y)
                Dim t As String = v.ToString("0.##")
                g.DrawString(t, Font, Brushes.Black, m_Plot.Left - g.MeasureString(t, Font).Width - 2, y - Font.Height / 2)
            Next
            ' X annotation: value labels or the x values.
            Dim xs As New List(Of Tuple(Of Double, String))
            If m_Area.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels Then
                For Each v As ValueLabel In m_Area.AxisX.ValueLabels
                    xs.Add(Tuple.Create(v.NumericValue, v.Text))
                Next
            Else
                For x As Double = Math.Ceiling(m_MinX) To Math.Floor(m_MaxX)
                    xs.Add(Tuple.Create(x, x.ToString()))
                Next
            End If
            For Each t In xs
                Dim x As Single = XPix(t.Item1)
                Dim tw As Single = g.MeasureString(t.Item2, Font).Width
                g.DrawString(t.Item2, Font, Brushes.Black, x - tw / 2, m_Plot.Bottom + 2)
            Next
            If m_Area.AxisX.Text <> "" Then
                Using sf As New StringFormat() With {.Alignment = StringAlignment.Center}
                    g.DrawString(m_Area.AxisX.Text, Font, Brushes.Black, New RectangleF(m_Plot.X, m_Plot.Bottom + Font.Height + 4, m_Plot.Width, Font.Height + 2), sf)
                End Using
            End If
            If m_Area.AxisY.Text <> "" Then
                Dim st As GraphicsState = g.Save()
                g.TranslateTransform(area.X, m_Plot.Y + m_Plot.Height / 2)
                g.RotateTransform(-90)
                Using sf As New StringFormat() With {.Alignment = StringAlignment.Center}
                    g.DrawString(m_Area.AxisY.Text, Font, Brushes.Black, New RectangleF(-m_Plot.Height / 2, 0, m_Plot.Height, Font.Height + 2), sf)
                End Using
                g.Restore(st)
            End If
            ' Series.
            Dim stepW As Single = Math.Abs(XPix(1) - XPix(0))
            For s As Integer = 0 To sl.Count - 1
                Dim pts As List(Of PointF) = sl(s).Points()
                Using b As New SolidBrush(ColorOf(s)), p As New Pen(ColorOf(s), 2)
                    If isBar Then
                        Dim bw As Single = Math.Max(1, stepW * 0.8F / Math.Max(1, sl.Count))
                        For Each pt As PointF In pts
                            Dim x As Single = XPix(pt.X) - stepW * 0.4F + s * bw
                            Dim y0 As Single = YPix(0), y1 As Single = YPix(pt.Y)
                            g.FillRectangle(b, x, Math.Min(y0, y1), bw, Math.Abs(y1 - y0))
                        Next
                    Else
                        Dim dev As New List(Of PointF)
                        For Each pt As PointF In pts
                            dev.Add(New PointF(XPix(pt.X), YPix(pt.Y)))
                        Next
                        If m_Groups.Group0.ChartType = Chart2DTypeEnum.Area AndAlso dev.Count > 1 Then
                            Dim poly As New List(Of PointF)(dev)
                            poly.Add(New PointF(dev(dev.Count - 1).X, YPix(0)))
                            poly.Add(New PointF(dev(0).X, YPix(0)))
                            Using ab As New SolidBrush(Color.FromArgb(120, ColorOf(s)))
                                g.FillPolygon(ab, poly.ToArray())
                            End Using
                        End If
                        If dev.Count > 1 Then g.DrawLines(p, dev.ToArray())
                        For Each d As PointF In dev
                            g.FillEllipse(b, d.X - 3, d.Y - 3, 6, 6)
                        Next
                    End If
                End Using
            Next
        End Sub

        Private Function XPix(ByVal x As Double) As Single
            Return CSng(m_Plot.Left + (x - m_MinX) / (m_MaxX - m_MinX) * m_Plot.Width)
        End Function

        Private Function YPix(ByVal y As Double) As Single
            Return CSng(m_Plot.Bottom - (y - m_MinY) / (m_MaxY - m_MinY) * m_Plot.Height)
        End Function

        ''' <summary>Pixel location of a data point (pie: middle of its slice at two thirds of the radius).</summary>
        Friend Function PointLocation(ByVal group As ChartGroup, ByVal series As Integer, ByVal point As Integer, ByRef pt As PointF) As Boolean
            If group.ChartType = Chart2DTypeEnum.Pie Then
                For Each sl In m_Slices
                    If sl.Item1 = series AndAlso sl.Item2 = point Then
                        Dim a As Double = (sl.Item3 + sl.Item4 / 2) * Math.PI / 180
                        pt = New PointF(CSng(m_PieCenter.X + Math.Cos(a) * m_PieRadius * 2 / 3), CSng(m_PieCenter.Y + Math.Sin(a) * m_PieRadius * 2 / 3))
                        Return True
                    End If
                Next
                Return False
            End If
            Dim list As ChartDataSeriesCollection = group.ChartData.SeriesList
            If series < 0 OrElse series >= list.Count Then Return False
            Dim pts As List(Of PointF) = list(series).Points()
            If point < 0 OrElse point >= pts.Count OrElse m_Plot.Width <= 0 Then Return False
            pt = New PointF(XPix(pts(point).X), YPix(pts(point).Y))
            Return True
        End Function

        Friend Function HitTest(ByVal group As ChartGroup, ByVal x As Integer, ByVal y As Integer, ByVal focus As CoordinateFocusEnum, ByRef series As Integer, ByRef point As Integer, ByRef distance As Integer) As Boolean
            If group.ChartType = Chart2DTypeEnum.Pie Then
                Dim dx As Double = x - m_PieCenter.X, dy As Double = y - m_PieCenter.Y
                Dim d As Double = Math.Sqrt(dx * dx + dy * dy)
                Dim ang As Double = Math.Atan2(dy, dx) * 180 / Math.PI
                For Each sl In m_Slices
                    Dim a As Double = ang
                    While a < sl.Item3 : a += 360 : End While
                    If a <= sl.Item3 + sl.Item4 Then
                        series = sl.Item1 : point = sl.Item2
                        distance = CInt(Math.Max(0, Math.Ceiling(d - m_PieRadius)))
                        Return True
                    End If
                Next
                distance = CInt(Math.Max(1, Math.Ceiling(d - m_PieRadius)))
                Return False
            End If
            Dim best As Double = Double.MaxValue
            Dim list As ChartDataSeriesCollection = group.ChartData.SeriesList
            For s As Integer = 0 To list.Count - 1
                Dim pts As List(Of PointF) = list(s).Points()
                For p As Integer = 0 To pts.Count - 1
                    Dim px As Double = XPix(pts(p).X), py As Double = YPix(pts(p).Y)
                    Dim d As Double
                    Select Case focus
                        Case CoordinateFocusEnum.XCoord : d = Math.Abs(px - x)
                        Case CoordinateFocusEnum.YCoord : d = Math.Abs(py - y)
                        Case Else : d = Math.Sqrt((px - x) ^ 2 + (py - y) ^ 2)
                    End Select
                    If d < best Then
                        best = d : series = s : point = p
                    End If
                Next
            Next
            If best = Double.MaxValue Then Return False
            distance = CInt(Math.Round(best))
            Return True
        End Function

        Private Sub DrawLabels(ByVal g As Graphics)
            Dim defStyle As ChartStyle = m_Labels.DefaultLabelStyle
            For Each l As Label In m_Labels.LabelsCollection
                If Not l.Visible OrElse l.Text = "" Then Continue For
                Dim pt As PointF
                If l.AttachMethod = AttachMethodEnum.Coordinate Then
                    pt = New PointF(CSng(l.AttachMethodData.X), CSng(l.AttachMethodData.Y))
                ElseIf Not PointLocation(m_Groups(Math.Max(0, Math.Min(1, l.AttachMethodData.GroupIndex))), l.AttachMethodData.SeriesIndex, l.AttachMethodData.PointIndex, pt) Then
                    Continue For
                End If
                Dim f As Font = If(l.Style.Font, If(defStyle.Font, Font))
                Dim sz As SizeF = g.MeasureString(l.Text, f)
                Dim off As Single = l.Offset
                Dim x As Single = pt.X, y As Single = pt.Y - sz.Height / 2
                ' Auto falls through to no shift, so the label starts at the attach point and is
                ' centred on it vertically; C1Chart chooses the placement itself for Auto.
                Select Case l.Compass
                    Case LabelCompassEnum.East : x += off
                    Case LabelCompassEnum.West : x -= off + sz.Width
                    Case LabelCompassEnum.North : x -= sz.Width / 2 : y -= sz.Height / 2 + off
                    Case LabelCompassEnum.South : x -= sz.Width / 2 : y += sz.Height / 2 + off
                    Case LabelCompassEnum.NorthEast : x += off : y -= sz.Height / 2 + off
                    Case LabelCompassEnum.NorthWest : x -= off + sz.Width : y -= sz.Height / 2 + off
                    Case LabelCompassEnum.SouthEast : x += off : y += sz.Height / 2 + off
                    Case LabelCompassEnum.SouthWest : x -= off + sz.Width : y += sz.Height / 2 + off
                End Select
                Dim r As New RectangleF(x, y, sz.Width, sz.Height)
                Dim back As Color = If(l.Style.BackColor.IsEmpty, defStyle.BackColor, l.Style.BackColor)
                If back.A > 0 Then
                    Using b As New SolidBrush(back)
                        g.FillRectangle(b, r)
                    End Using
                End If
                Dim bs As BorderStyleEnum = If(l.Style.Border.BorderStyle <> BorderStyleEnum.Solid, l.Style.Border.BorderStyle, defStyle.Border.BorderStyle)
                If bs <> BorderStyleEnum.None Then
                    ' The label border is always drawn gray and one pixel wide, whatever
                    ' Style.Border.Color says, while C1Chart draws it in the border's own colour.
                    Using p As New Pen(Color.Gray)
                        If bs = BorderStyleEnum.Dash Then p.DashStyle = DashStyle.Dash
                        If bs = BorderStyleEnum.Dot Then p.DashStyle = DashStyle.Dot
                        g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                    End Using
                End If
                Using b As New SolidBrush(l.Style.ForeColor)
                    g.DrawString(l.Text, f, b, x, y)
                End Using
            Next
        End Sub
    End Class

End Namespace
