' Stand-in for the ComponentOne print document library C1.C1PrintDocument (not available here): the units
' and enumerations this project calls. The document lays everything out in hundredths of an inch (the
' unit of System.Drawing.Printing's page settings); Unit converts between that and the named units.
Imports System.Globalization

Namespace C1.C1PrintDocument

    Public Enum UnitTypeEnum
        Twip = 1
        Point = 2
        Pixel = 3
        Inch = 4
        Document = 5
        Display = 6
        MM = 7
        Cm = 8
    End Enum

    ''' <summary>Horizontal text alignment; Left, Right and Center have the numbers of HorizontalAlignment.</summary>
    Public Enum AlignHorzEnum
        Left = 0
        Right = 1
        Center = 2
        General = 3
        Near = Left
        Far = Right
    End Enum

    ''' <summary>Vertical text alignment (Bottom is 2, as the project's code writes it).</summary>
    Public Enum AlignVertEnum
        Top = 0
        Center = 1
        Bottom = 2
        [Default] = Top
        Near = Top
        Middle = Center
        Far = Bottom
    End Enum

    Public Enum ImageAlignHorzEnum
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum ImageAlignVertEnum
        Top = 0
        Center = 1
        Bottom = 2
        Middle = Center
    End Enum

    Public Enum AlignInParentHorzEnum
        Left = 0
        Center = 1
        Right = 2
        Stretch = 3
    End Enum

    Public Enum AlignInParentVertEnum
        Top = 0
        Center = 1
        Bottom = 2
        Stretch = 3
    End Enum

    Public Enum LengthManagementRuleEnum
        Manual = 0
        Fixed = 1
        Float = 2
    End Enum

    ''' <summary>A length with a unit; also converts values between units.</summary>
    Public Class Unit
        Private m_Type As UnitTypeEnum = UnitTypeEnum.Display
        Private m_Value As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Double, ByVal type As UnitTypeEnum)
            m_Value = value
            m_Type = type
        End Sub

        Public Property Type As UnitTypeEnum
            Get
                Return m_Type
            End Get
            Set(ByVal v As UnitTypeEnum)
                m_Type = v
            End Set
        End Property

        ''' <summary>The number, in the unit of Type.</summary>
        Public Property Value As Double
            Get
                Return m_Value
            End Get
            Set(ByVal v As Double)
                m_Value = v
            End Set
        End Property

        ''' <summary>The length as text, e.g. "5.4MM"; setting it sets Value and Type (a bare number keeps Type).</summary>
        Public Property UnitValue As String
            Get
                Return m_Value.ToString(CultureInfo.InvariantCulture) & Suffix(m_Type)
            End Get
            Set(ByVal s As String)
                Dim t As UnitTypeEnum = m_Type
                m_Value = Parse(s, t)
                m_Type = t
            End Set
        End Property

        ''' <summary>Converts a value from one unit to another.</summary>
        Public Function ConvertUnit(ByVal value As Double, ByVal fromUnit As UnitTypeEnum, ByVal toUnit As UnitTypeEnum) As Double
            Return value * PerInch(toUnit) / PerInch(fromUnit)
        End Function

        Friend Shared Function PerInch(ByVal t As UnitTypeEnum) As Double
            Select Case t
                Case UnitTypeEnum.Twip : Return 1440
                Case UnitTypeEnum.Point : Return 72
                Case UnitTypeEnum.Pixel : Return 96
                Case UnitTypeEnum.Inch : Return 1
                Case UnitTypeEnum.Document : Return 300
                Case UnitTypeEnum.MM : Return 25.4
                Case UnitTypeEnum.Cm : Return 2.54
                Case Else : Return 100
            End Select
        End Function

        Private Shared Function Suffix(ByVal t As UnitTypeEnum) As String
            Select Case t
                Case UnitTypeEnum.Twip : Return "twip"
                Case UnitTypeEnum.Point : Return "pt"
                Case UnitTypeEnum.Pixel : Return "px"
                Case UnitTypeEnum.Inch : Return "in"
                Case UnitTypeEnum.Document : Return "doc"
                Case UnitTypeEnum.MM : Return "mm"
                Case UnitTypeEnum.Cm : Return "cm"
                Case Else : Return "disp"
            End Select
        End Function

        ''' <summary>Reads "5mm", "1.5cm", "2in", "10pt", "3px", "100twip", "12" (in the given unit).</summary>
        Friend Shared Function Parse(ByVal s As String, ByRef type As UnitTypeEnum) As Double
            s = If(s, "").Trim()
            Dim i As Integer = 0
            While i < s.Length AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c OrElse s(i) = "-"c OrElse s(i) = "+"c)
                i += 1
            End While
            Dim v As Double = 0
            Double.TryParse(s.Substring(0, i), NumberStyles.Float, CultureInfo.InvariantCulture, v)
            Select Case s.Substring(i).Trim().ToLowerInvariant()
                Case "mm" : type = UnitTypeEnum.MM
                Case "cm" : type = UnitTypeEnum.Cm
                Case "in", "inch" : type = UnitTypeEnum.Inch
                Case "pt", "point" : type = UnitTypeEnum.Point
                Case "px", "pixel" : type = UnitTypeEnum.Pixel
                Case "twip", "tw" : type = UnitTypeEnum.Twip
                Case "doc" : type = UnitTypeEnum.Document
                Case "disp", "display" : type = UnitTypeEnum.Display
            End Select
            Return v
        End Function

        ''' <summary>A length text in document units (hundredths of an inch).</summary>
        Friend Shared Function ToDoc(ByVal s As String) As Double
            Dim t As UnitTypeEnum = UnitTypeEnum.Display
            Dim v As Double = Parse(s, t)
            Return v * 100 / PerInch(t)
        End Function
    End Class

    ''' <summary>A width and height given as units (0 = take the page's).</summary>
    Public Class UnitSize
        Private ReadOnly m_Width As New Unit()
        Private ReadOnly m_Height As New Unit()

        Public ReadOnly Property WidthUnit As Unit
            Get
                Return m_Width
            End Get
        End Property

        Public ReadOnly Property HeightUnit As Unit
            Get
                Return m_Height
            End Get
        End Property
    End Class

End Namespace
