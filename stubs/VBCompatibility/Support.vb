' Stand-in for the Visual Basic 6 compatibility library Microsoft.VisualBasic.Compatibility (not
' available here): only the screen-unit conversions this project calls, converting between pixels of
' the screen and the VB6 scale units.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>The VB6 scale units.</summary>
    Public Enum ScaleMode
        User = 0
        Twips = 1
        Points = 2
        Pixels = 3
        Characters = 4
        Inches = 5
        Millimeters = 6
        Centimeters = 7
    End Enum

    Public Module Support

        ''' <summary>Horizontal resolution of the screen (dots per inch), 96 when it cannot be read.</summary>
        Private Function DpiX() As Single
            Try
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(System.IntPtr.Zero)
                    If g.DpiX > 0 Then Return g.DpiX
                End Using
            Catch ex As System.Exception
            End Try
            Return 96
        End Function

        ''' <summary>How many of the unit make one inch (a character cell counts as 120 twips).</summary>
        Private Function UnitsPerInch(ByVal Mode As ScaleMode) As Double
            Select Case Mode
                Case ScaleMode.Twips : Return 1440
                Case ScaleMode.Points : Return 72
                Case ScaleMode.Characters : Return 12
                Case ScaleMode.Inches : Return 1
                Case ScaleMode.Millimeters : Return 25.4
                Case ScaleMode.Centimeters : Return 2.54
                Case Else : Return DpiX()
            End Select
        End Function

        ''' <summary>A horizontal length in screen pixels given in another unit.</summary>
        Public Function FromPixelsX(ByVal X As Double, ByVal ToScale As ScaleMode) As Double
            Return X / DpiX() * UnitsPerInch(ToScale)
        End Function

        ''' <summary>A horizontal length in the given unit, in screen pixels.</summary>
        Public Function ToPixelsX(ByVal X As Double, ByVal FromScale As ScaleMode) As Double
            Return X / UnitsPerInch(FromScale) * DpiX()
        End Function

    End Module

End Namespace
