' Stand-in for the ComponentOne bar-code control C1.Win.C1BarCode (not available here): a small working
' replacement on WinForms that hands the encoding on to ZXing.Net and draws the bars itself, with only the
' members this project calls (CodeType, BarDirection, BarHeight, BarNarrow, BarWide, ShowText, SizeMode,
' Text and GetImage).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ZXing
Imports ZXing.Common

Namespace C1.Win.C1BarCode

    ''' <summary>The symbologies this stand-in draws (numbered in this order, as stored in the project's formats).</summary>
    Public Enum CodeTypeEnum
        None = 0
        Code39 = 1
        Code93 = 2
        Code128 = 3
        Ean8 = 4
        Ean13 = 5
        UpcA = 6
        UpcE = 7
        Codabar = 8
        Interleaved2of5 = 9
        Msi = 10
        Plessey = 11
    End Enum

    Public Enum BarDirectionEnum
        LeftToRight = 0
        RightToLeft = 1
        TopToBottom = 2
        BottomToTop = 3
    End Enum

    ''' <summary>A control that shows the bar code of its Text.</summary>
    Public Class C1BarCode
        Inherits Control

        Private m_CodeType As CodeTypeEnum = CodeTypeEnum.Code39
        Private m_BarDirection As BarDirectionEnum = BarDirectionEnum.LeftToRight
        Private m_BarHeight As Integer = 0
        Private m_BarNarrow As Integer = 1
        Private m_BarWide As Integer = 2
        Private m_ShowText As Boolean = True
        Private m_SizeMode As PictureBoxSizeMode = PictureBoxSizeMode.Normal

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            ForeColor = Color.Black
        End Sub

        <DefaultValue(GetType(CodeTypeEnum), "Code39")>
        Public Property CodeType As CodeTypeEnum
            Get
                Return m_CodeType
            End Get
            Set(ByVal value As CodeTypeEnum)
                m_CodeType = value
                Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(BarDirectionEnum), "LeftToRight")>
        Public Property BarDirection As BarDirectionEnum
            Get
                Return m_BarDirection
            End Get
            Set(ByVal value As BarDirectionEnum)
                m_BarDirection = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Height of the bars in pixels; 0 takes the control's height.</summary>
        <DefaultValue(0)>
        Public Property BarHeight As Integer
            Get
                Return m_BarHeight
            End Get
            Set(ByVal value As Integer)
                m_BarHeight = Math.Max(0, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>Width in pixels of the narrowest bar (one module).</summary>
        <DefaultValue(1)>
        Public Property BarNarrow As Integer
            Get
                Return m_BarNarrow
            End Get
            Set(ByVal value As Integer)
                m_BarNarrow = Math.Max(1, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>Width in pixels of a wide bar; kept for the caller, the bars follow the symbology's own module widths.</summary>
        <DefaultValue(2)>
        Public Property BarWide As Integer
            Get
                Return m_BarWide
            End Get
            Set(ByVal value As Integer)
                m_BarWide = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Whether the text is written under the bars.</summary>
        <DefaultValue(True)>
        Public Property ShowText As Boolean
            Get
                Return m_ShowText
            End Get
            Set(ByVal value As Boolean)
                m_ShowText = value
                Invalidate()
            End Set
        End Property

        ''' <summary>How the code is placed in the control (and, for the print code, in its box).</summary>
        <DefaultValue(GetType(PictureBoxSizeMode), "Normal")>
        Public Property SizeMode As PictureBoxSizeMode
            Get
                Return m_SizeMode
            End Get
            Set(ByVal value As PictureBoxSizeMode)
                m_SizeMode = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Private Function ZxFormat() As BarcodeFormat
            Select Case m_CodeType
                Case CodeTypeEnum.Code93 : Return BarcodeFormat.CODE_93
                Case CodeTypeEnum.Code128 : Return BarcodeFormat.CODE_128
                Case CodeTypeEnum.Ean8 : Return BarcodeFormat.EAN_8
                Case CodeTypeEnum.Ean13 : Return BarcodeFormat.EAN_13
                Case CodeTypeEnum.UpcA : Return BarcodeFormat.UPC_A
                Case CodeTypeEnum.UpcE : Return BarcodeFormat.UPC_E
                Case CodeTypeEnum.Codabar : Return BarcodeFormat.CODABAR
                Case CodeTypeEnum.Interleaved2of5 : Return BarcodeFormat.ITF
                Case CodeTypeEnum.Msi : Return BarcodeFormat.MSI
                Case CodeTypeEnum.Plessey : Return BarcodeFormat.PLESSEY
                Case Else : Return BarcodeFormat.CODE_39
            End Select
        End Function

        ''' <summary>The modules of the code (True = bar), or Nothing when the text can't be encoded.</summary>
        Private Function Modules() As Boolean()
            Dim txt As String = If(Text, "")
            If txt = "" OrElse m_CodeType = CodeTypeEnum.None Then Return Nothing
            Try
                Dim hints As New Dictionary(Of EncodeHintType, Object)
                hints(EncodeHintType.MARGIN) = 0
                Dim m As BitMatrix = New MultiFormatWriter().encode(txt, ZxFormat(), 0, 1, hints)
                Dim bars(m.Width - 1) As Boolean
                For x As Integer = 0 To m.Width - 1
                    bars(x) = m(x, 0)
                Next
                Return bars
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Draws the code at its natural size: BarNarrow pixels a module, BarHeight (or the control's height) tall.</summary>
        Private Function Render() As Bitmap
            Dim bars As Boolean() = Modules()
            Dim horizontal As Boolean = m_BarDirection = BarDirectionEnum.LeftToRight OrElse m_BarDirection = BarDirectionEnum.RightToLeft
            Dim fullH As Integer = If(horizontal, Height, Width)
            Dim textH As Integer = 0
            If m_ShowText AndAlso bars IsNot Nothing Then textH = Font.Height
            Dim barH As Integer = If(m_BarHeight > 0, m_BarHeight, Math.Max(1, fullH - textH))
            Dim quiet As Integer = 10 * m_BarNarrow
            Dim w As Integer = If(bars Is Nothing, Math.Max(1, If(horizontal, Width, Height)), bars.Length * m_BarNarrow + 2 * quiet)
            Dim h As Integer = barH + textH
            Dim bmp As New Bitmap(Math.Max(1, w), Math.Max(1, h))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(BackColor)
                If bars IsNot Nothing Then
                    Using b As New SolidBrush(ForeColor)
                        For i As Integer = 0 To bars.Length - 1
                            If bars(i) Then g.FillRectangle(b, quiet + i * m_BarNarrow, 0, m_BarNarrow, barH)
                        Next
                        If textH > 0 Then
                            Using sf As New StringFormat() With {.Alignment = StringAlignment.Center}
                                g.DrawString(Text, Font, b, New RectangleF(0, barH, w, textH), sf)
                            End Using
                        End If
                    End Using
                End If
            End Using
            Select Case m_BarDirection
                Case BarDirectionEnum.RightToLeft : bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case BarDirectionEnum.TopToBottom : bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case BarDirectionEnum.BottomToTop : bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            Return bmp
        End Function

        ''' <summary>The code as a picture; the format is that of the picture the caller saves or prints.</summary>
        Public Function GetImage(ByVal format As System.Drawing.Imaging.ImageFormat) As Image
            Dim bmp As Bitmap = Render()
            If format Is Nothing OrElse format.Equals(System.Drawing.Imaging.ImageFormat.Bmp) OrElse format.Equals(System.Drawing.Imaging.ImageFormat.MemoryBmp) Then Return bmp
            Dim ms As New IO.MemoryStream()
            bmp.Save(ms, format)
            bmp.Dispose()
            ms.Position = 0
            Return Image.FromStream(ms)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using bmp As Bitmap = Render()
                Dim r As Rectangle
                Select Case m_SizeMode
                    Case PictureBoxSizeMode.StretchImage
                        r = ClientRectangle
                    Case PictureBoxSizeMode.CenterImage
                        r = New Rectangle((Width - bmp.Width) \ 2, (Height - bmp.Height) \ 2, bmp.Width, bmp.Height)
                    Case PictureBoxSizeMode.Zoom
                        Dim f As Double = Math.Min(Width / bmp.Width, Height / bmp.Height)
                        Dim zw As Integer = CInt(bmp.Width * f), zh As Integer = CInt(bmp.Height * f)
                        r = New Rectangle((Width - zw) \ 2, (Height - zh) \ 2, zw, zh)
                    Case Else
                        r = New Rectangle(0, 0, bmp.Width, bmp.Height)
                End Select
                e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor
                e.Graphics.DrawImage(bmp, r)
            End Using
        End Sub
    End Class

End Namespace
