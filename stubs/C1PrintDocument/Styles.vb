' Stand-in for the ComponentOne print document library C1.C1PrintDocument (not available here): the style
' objects this project calls (C1DocStyle with its spacing, borders and image alignment, LineDef,
' ImageAlignDef). A style keeps only what was set on it; what is not set is taken from the next style
' up the chain (cell, column, table area, table) when a cell is drawn. Lengths are hundredths of an inch.
Imports System.Drawing

Namespace C1.C1PrintDocument

    ''' <summary>A line: colour and width in points; Empty (or width 0) draws nothing.</summary>
    Public Class LineDef
        Private m_Color As Color = Color.Black
        Private m_WidthPt As Double = 0

        Public Sub New()
        End Sub

        Public Sub New(ByVal color As Color, ByVal widthPt As Double)
            m_Color = color
            m_WidthPt = widthPt
        End Sub

        Public Property Color As Color
            Get
                Return m_Color
            End Get
            Set(ByVal v As Color)
                m_Color = v
            End Set
        End Property

        Public Property WidthPt As Double
            Get
                Return m_WidthPt
            End Get
            Set(ByVal v As Double)
                m_WidthPt = Math.Max(0, v)
            End Set
        End Property

        Public Property Empty As Boolean
            Get
                Return m_WidthPt <= 0 OrElse m_Color.A = 0
            End Get
            Set(ByVal v As Boolean)
                If v Then
                    m_WidthPt = 0
                ElseIf m_WidthPt <= 0 Then
                    m_WidthPt = 1
                End If
            End Set
        End Property

        Friend Function Copy() As LineDef
            Return New LineDef(m_Color, m_WidthPt)
        End Function

        ''' <summary>Width in hundredths of an inch.</summary>
        Friend ReadOnly Property DocWidth As Single
            Get
                Return CSng(m_WidthPt * 100 / 72)
            End Get
        End Property
    End Class

    ''' <summary>How a picture sits in its box.</summary>
    Public Class ImageAlignDef
        Public Property AlignHorz As ImageAlignHorzEnum = ImageAlignHorzEnum.Left
        Public Property AlignVert As ImageAlignVertEnum = ImageAlignVertEnum.Top
        ''' <summary>Scale the picture to the box keeping its proportions.</summary>
        Public Property BestFit As Boolean = False
        Public Property StretchHorz As Boolean = True
        Public Property StretchVert As Boolean = True

        Friend Function Copy() As ImageAlignDef
            Return New ImageAlignDef With {.AlignHorz = AlignHorz, .AlignVert = AlignVert, .BestFit = BestFit, .StretchHorz = StretchHorz, .StretchVert = StretchVert}
        End Function

        ''' <summary>The rectangle the picture takes inside the box.</summary>
        Friend Function Place(ByVal img As Image, ByVal box As RectangleF) As RectangleF
            Dim w As Single = CSng(img.Width * 100.0 / If(img.HorizontalResolution > 0, img.HorizontalResolution, 96))
            Dim h As Single = CSng(img.Height * 100.0 / If(img.VerticalResolution > 0, img.VerticalResolution, 96))
            If BestFit Then
                Dim f As Double = Math.Min(box.Width / Math.Max(w, 0.01), box.Height / Math.Max(h, 0.01))
                If Not (StretchHorz OrElse StretchVert) Then f = Math.Min(f, 1)
                w = CSng(w * f)
                h = CSng(h * f)
            Else
                If StretchHorz Then w = box.Width
                If StretchVert Then h = box.Height
            End If
            Dim x As Single = box.X, y As Single = box.Y
            If AlignHorz = ImageAlignHorzEnum.Center Then x += (box.Width - w) / 2 Else If AlignHorz = ImageAlignHorzEnum.Right Then x += box.Width - w
            If AlignVert = ImageAlignVertEnum.Center Then y += (box.Height - h) / 2 Else If AlignVert = ImageAlignVertEnum.Bottom Then y += box.Height - h
            Return New RectangleF(x, y, w, h)
        End Function
    End Class

    ''' <summary>Space inside a box, per side (hundredths of an inch); the *Str forms take a unit, e.g. "5mm".</summary>
    Public Class C1DocSpacing
        Private ReadOnly m_Owner As C1DocStyle

        Friend Sub New(ByVal owner As C1DocStyle)
            m_Owner = owner
        End Sub

        Private Property Side(ByVal name As String) As Double
            Get
                Return CDbl(If(m_Owner.GetValue("Spacing." & name), 0.0))
            End Get
            Set(ByVal v As Double)
                m_Owner.SetValue("Spacing." & name, v)
            End Set
        End Property

        Public Property Top As Double
            Get
                Return Side("Top")
            End Get
            Set(ByVal v As Double)
                Side("Top") = v
            End Set
        End Property

        Public Property Bottom As Double
            Get
                Return Side("Bottom")
            End Get
            Set(ByVal v As Double)
                Side("Bottom") = v
            End Set
        End Property

        Public Property Left As Double
            Get
                Return Side("Left")
            End Get
            Set(ByVal v As Double)
                Side("Left") = v
            End Set
        End Property

        Public Property Right As Double
            Get
                Return Side("Right")
            End Get
            Set(ByVal v As Double)
                Side("Right") = v
            End Set
        End Property

        Public WriteOnly Property All As Double
            Set(ByVal v As Double)
                Top = v : Bottom = v : Left = v : Right = v
            End Set
        End Property

        Public Property TopStr As String
            Get
                Return Top.ToString()
            End Get
            Set(ByVal v As String)
                Top = Unit.ToDoc(v)
            End Set
        End Property

        Public Property BottomStr As String
            Get
                Return Bottom.ToString()
            End Get
            Set(ByVal v As String)
                Bottom = Unit.ToDoc(v)
            End Set
        End Property
    End Class

    ''' <summary>The four border lines of a box.</summary>
    Public Class C1DocBorders
        Private ReadOnly m_Owner As C1DocStyle

        Friend Sub New(ByVal owner As C1DocStyle)
            m_Owner = owner
        End Sub

        Private Property Side(ByVal name As String) As LineDef
            Get
                Return m_Owner.GetLine("Borders." & name)
            End Get
            Set(ByVal v As LineDef)
                m_Owner.SetValue("Borders." & name, If(v Is Nothing, New LineDef(), v.Copy()))
            End Set
        End Property

        Public Property Top As LineDef
            Get
                Return Side("Top")
            End Get
            Set(ByVal v As LineDef)
                Side("Top") = v
            End Set
        End Property

        Public Property Bottom As LineDef
            Get
                Return Side("Bottom")
            End Get
            Set(ByVal v As LineDef)
                Side("Bottom") = v
            End Set
        End Property

        Public Property Left As LineDef
            Get
                Return Side("Left")
            End Get
            Set(ByVal v As LineDef)
                Side("Left") = v
            End Set
        End Property

        Public Property Right As LineDef
            Get
                Return Side("Right")
            End Get
            Set(ByVal v As LineDef)
                Side("Right") = v
            End Set
        End Property

        ''' <summary>True when no side has a line; False gives every empty side a 1 pt black line.</summary>
        Public Property AllEmpty As Boolean
            Get
                Return Top.Empty AndAlso Bottom.Empty AndAlso Left.Empty AndAlso Right.Empty
            End Get
            Set(ByVal v As Boolean)
                For Each n As String In New String() {"Top", "Bottom", "Left", "Right"}
                    If v Then
                        Side(n) = New LineDef()
                    ElseIf Side(n).Empty Then
                        Side(n) = New LineDef(Color.Black, 1)
                    End If
                Next
            End Set
        End Property
    End Class

    ''' <summary>A set of formatting settings for text, pictures, boxes and table cells.</summary>
    Public Class C1DocStyle
        Implements IDisposable

        Private ReadOnly m_Values As New Dictionary(Of String, Object)
        Private ReadOnly m_Spacing As C1DocSpacing
        Private ReadOnly m_Borders As C1DocBorders

        Public Sub New()
            m_Spacing = New C1DocSpacing(Me)
            m_Borders = New C1DocBorders(Me)
        End Sub

        Public Sub New(ByVal doc As C1PrintDocument)
            Me.New()
        End Sub

        Friend Function GetValue(ByVal key As String) As Object
            Dim v As Object = Nothing
            m_Values.TryGetValue(key, v)
            Return v
        End Function

        Friend Sub SetValue(ByVal key As String, ByVal v As Object)
            m_Values(key) = v
        End Sub

        Friend Function Has(ByVal key As String) As Boolean
            Return m_Values.ContainsKey(key)
        End Function

        ''' <summary>A line kept by the style: reading an unset one creates it (empty), so it can be changed in place.</summary>
        Friend Function GetLine(ByVal key As String) As LineDef
            Dim v As Object = GetValue(key)
            If v Is Nothing Then
                v = New LineDef()
                m_Values(key) = v
            End If
            Return CType(v, LineDef)
        End Function

        Private Function GetImageAlign(ByVal key As String) As ImageAlignDef
            Dim v As Object = GetValue(key)
            If v Is Nothing Then
                v = New ImageAlignDef()
                m_Values(key) = v
            End If
            Return CType(v, ImageAlignDef)
        End Function

        ''' <summary>Copies every setting of another style onto this one.</summary>
        Friend Sub CopyFrom(ByVal other As C1DocStyle)
            If other Is Nothing Then Return
            For Each kv As KeyValuePair(Of String, Object) In other.m_Values
                Dim v As Object = kv.Value
                If TypeOf v Is LineDef Then v = CType(v, LineDef).Copy()
                If TypeOf v Is ImageAlignDef Then v = CType(v, ImageAlignDef).Copy()
                m_Values(kv.Key) = v
            Next
        End Sub

        Friend ReadOnly Property Keys As IEnumerable(Of String)
            Get
                Return m_Values.Keys
            End Get
        End Property

        Public Property Font As Font
            Get
                Return CType(If(GetValue("Font"), DocDefaults.Font), Font)
            End Get
            Set(ByVal v As Font)
                SetValue("Font", v)
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return CType(If(GetValue("TextColor"), Color.Black), Color)
            End Get
            Set(ByVal v As Color)
                ' An empty colour leaves the text colour unset (inherited, black by default).
                If Not v.IsEmpty Then SetValue("TextColor", v)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return CType(If(GetValue("BackColor"), Color.Transparent), Color)
            End Get
            Set(ByVal v As Color)
                SetValue("BackColor", v)
            End Set
        End Property

        Public Property TextAlignHorz As AlignHorzEnum
            Get
                Return CType(If(GetValue("TextAlignHorz"), AlignHorzEnum.Left), AlignHorzEnum)
            End Get
            Set(ByVal v As AlignHorzEnum)
                SetValue("TextAlignHorz", v)
            End Set
        End Property

        Public Property TextAlignVert As AlignVertEnum
            Get
                Return CType(If(GetValue("TextAlignVert"), AlignVertEnum.Top), AlignVertEnum)
            End Get
            Set(ByVal v As AlignVertEnum)
                SetValue("TextAlignVert", v)
            End Set
        End Property

        ''' <summary>Rotation of the text in degrees, counter-clockwise.</summary>
        Public Property TextAngle As Double
            Get
                Return CDbl(If(GetValue("TextAngle"), 0.0))
            End Get
            Set(ByVal v As Double)
                SetValue("TextAngle", v)
            End Set
        End Property

        ''' <summary>Line spacing in percent of the font's line height (100 = single).</summary>
        Public Property LineSpacing As Double
            Get
                Return CDbl(If(GetValue("LineSpacing"), 100.0))
            End Get
            Set(ByVal v As Double)
                SetValue("LineSpacing", v)
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return CBool(If(GetValue("WordWrap"), True))
            End Get
            Set(ByVal v As Boolean)
                SetValue("WordWrap", v)
            End Set
        End Property

        Public Property AlignInParentHorz As AlignInParentHorzEnum
            Get
                Return CType(If(GetValue("AlignInParentHorz"), AlignInParentHorzEnum.Left), AlignInParentHorzEnum)
            End Get
            Set(ByVal v As AlignInParentHorzEnum)
                SetValue("AlignInParentHorz", v)
            End Set
        End Property

        Public Property AlignInParentVert As AlignInParentVertEnum
            Get
                Return CType(If(GetValue("AlignInParentVert"), AlignInParentVertEnum.Top), AlignInParentVertEnum)
            End Get
            Set(ByVal v As AlignInParentVertEnum)
                SetValue("AlignInParentVert", v)
            End Set
        End Property

        Public ReadOnly Property Spacing As C1DocSpacing
            Get
                Return m_Spacing
            End Get
        End Property

        Public ReadOnly Property Borders As C1DocBorders
            Get
                Return m_Borders
            End Get
        End Property

        ''' <summary>Line between rows of a table.</summary>
        Public Property BorderTableHorz As LineDef
            Get
                Return GetLine("BorderTableHorz")
            End Get
            Set(ByVal v As LineDef)
                SetValue("BorderTableHorz", If(v Is Nothing, New LineDef(), v.Copy()))
            End Set
        End Property

        ''' <summary>Line between columns of a table.</summary>
        Public Property BorderTableVert As LineDef
            Get
                Return GetLine("BorderTableVert")
            End Get
            Set(ByVal v As LineDef)
                SetValue("BorderTableVert", If(v Is Nothing, New LineDef(), v.Copy()))
            End Set
        End Property

        ''' <summary>How a picture drawn with this style sits in its box.</summary>
        Public ReadOnly Property ImageAlign As ImageAlignDef
            Get
                Return GetImageAlign("ImageAlign")
            End Get
        End Property

        Public Property BackgroundImage As Image
            Get
                Return CType(GetValue("BackgroundImage"), Image)
            End Get
            Set(ByVal v As Image)
                SetValue("BackgroundImage", v)
            End Set
        End Property

        Public ReadOnly Property BackgroundImageAlign As ImageAlignDef
            Get
                Return GetImageAlign("BackgroundImageAlign")
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The settings of a style chain resolved for one thing drawn: the first style that has a setting wins.</summary>
    Friend Class ResolvedStyle
        Public Font As Font
        Public TextColor As Color
        Public BackColor As Color
        Public AlignHorz As AlignHorzEnum
        Public AlignVert As AlignVertEnum
        Public Angle As Double
        Public LineSpacing As Double
        Public WordWrap As Boolean
        Public PadTop, PadBottom, PadLeft, PadRight As Single
        Public BorderTop, BorderBottom, BorderLeft, BorderRight As LineDef
        Public GridHorz, GridVert As LineDef
        Public ImageAlign As ImageAlignDef
        Public BackImage As Image
        Public BackImageAlign As ImageAlignDef

        Friend Shared Function Resolve(ByVal ParamArray chain As C1DocStyle()) As ResolvedStyle
            Dim r As New ResolvedStyle()
            Dim pick = Function(key As String, dflt As Object) As Object
                           For Each s As C1DocStyle In chain
                               If s IsNot Nothing AndAlso s.Has(key) Then Return s.GetValue(key)
                           Next
                           Return dflt
                       End Function
            r.Font = DocDefaults.Snapshot(CType(pick("Font", DocDefaults.Font), Font))
            r.TextColor = CType(pick("TextColor", Color.Black), Color)
            r.BackColor = CType(pick("BackColor", Color.Transparent), Color)
            r.AlignHorz = CType(pick("TextAlignHorz", AlignHorzEnum.Left), AlignHorzEnum)
            r.AlignVert = CType(pick("TextAlignVert", AlignVertEnum.Top), AlignVertEnum)
            r.Angle = CDbl(pick("TextAngle", 0.0))
            r.LineSpacing = CDbl(pick("LineSpacing", 100.0))
            r.WordWrap = CBool(pick("WordWrap", True))
            r.PadTop = CSng(pick("Spacing.Top", 0.0))
            r.PadBottom = CSng(pick("Spacing.Bottom", 0.0))
            r.PadLeft = CSng(pick("Spacing.Left", 0.0))
            r.PadRight = CSng(pick("Spacing.Right", 0.0))
            r.BorderTop = CType(pick("Borders.Top", New LineDef()), LineDef).Copy()
            r.BorderBottom = CType(pick("Borders.Bottom", New LineDef()), LineDef).Copy()
            r.BorderLeft = CType(pick("Borders.Left", New LineDef()), LineDef).Copy()
            r.BorderRight = CType(pick("Borders.Right", New LineDef()), LineDef).Copy()
            r.GridHorz = CType(pick("BorderTableHorz", New LineDef()), LineDef).Copy()
            r.GridVert = CType(pick("BorderTableVert", New LineDef()), LineDef).Copy()
            r.ImageAlign = CType(pick("ImageAlign", New ImageAlignDef()), ImageAlignDef).Copy()
            r.BackImage = CType(pick("BackgroundImage", Nothing), Image)
            r.BackImageAlign = CType(pick("BackgroundImageAlign", New ImageAlignDef()), ImageAlignDef).Copy()
            Return r
        End Function
    End Class

    ''' <summary>Shared defaults, and copies of fonts taken when something is drawn (the caller may dispose its own),
    ''' sized in hundredths of an inch (pixel units of the scaled graphics).</summary>
    Friend NotInheritable Class DocDefaults
        Private Shared s_Font As Font
        Private Shared ReadOnly s_Copies As New Dictionary(Of Font, Font)

        Friend Shared ReadOnly Property Font As Font
            Get
                If s_Font Is Nothing Then s_Font = New Font(FontFamily.GenericSansSerif, 10.0F)
                Return s_Font
            End Get
        End Property

        Friend Shared Function Snapshot(ByVal f As Font) As Font
            If f Is Nothing Then f = Font
            SyncLock s_Copies
                Dim c As Font = Nothing
                If s_Copies.TryGetValue(f, c) Then Return c
                Try
                    c = New Font(f.FontFamily, f.SizeInPoints * 100.0F / 72.0F, f.Style, GraphicsUnit.Pixel, f.GdiCharSet)
                Catch ex As Exception
                    c = New Font(FontFamily.GenericSansSerif, 13.9F, FontStyle.Regular, GraphicsUnit.Pixel)
                End Try
                If s_Copies.Count > 500 Then s_Copies.Clear()
                s_Copies(f) = c
                Return c
            End SyncLock
        End Function
    End Class

End Namespace
