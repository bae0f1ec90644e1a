' Stand-in for the QR code encoder Codec.QRCodeEncoder (imported here as Easy.QRCode, not available),
' with only the members this project calls: the encode mode, error correction, version and scale
' settings and Encode. The encoding is handed on to QRCoder; Encode draws the module matrix (with its
' quiet zone) as a black-on-white bitmap, Scale pixels per module.

Imports QRCoder

Namespace Easy.QRCode.Codec

    Public Class QRCodeEncoder

        ''' <summary>How the text is encoded. BYTE takes any text (as UTF-8); the other two let QRCoder pick the most compact mode that fits the text.</summary>
        Public Enum ENCODE_MODE
            ALPHA_NUMERIC = 0
            NUMERIC = 1
            [BYTE] = 2
        End Enum

        ''' <summary>Error correction level, from about 7% (L) to about 30% (H) of the code that may be lost.</summary>
        Public Enum ERROR_CORRECTION
            L = 0
            M = 1
            Q = 2
            H = 3
        End Enum

        Private m_EncodeMode As ENCODE_MODE = ENCODE_MODE.BYTE
        Private m_ErrorCorrect As ERROR_CORRECTION = ERROR_CORRECTION.M
        Private m_Version As Integer
        Private m_Scale As Integer = 4

        Public Property QRCodeEncodeMode() As ENCODE_MODE
            Get
                Return m_EncodeMode
            End Get
            Set(ByVal Value As ENCODE_MODE)
                m_EncodeMode = Value
            End Set
        End Property

        Public Property QRCodeErrorCorrect() As ERROR_CORRECTION
            Get
                Return m_ErrorCorrect
            End Get
            Set(ByVal Value As ERROR_CORRECTION)
                m_ErrorCorrect = Value
            End Set
        End Property

        ''' <summary>The symbol version 1 to 40; any other value lets the smallest version that holds the text be chosen. A text too long for the version makes Encode fail.</summary>
        Public Property QRCodeVersion() As Integer
            Get
                Return m_Version
            End Get
            Set(ByVal Value As Integer)
                m_Version = Value
            End Set
        End Property

        ''' <summary>Pixels per module; values below 1 count as 1.</summary>
        Public Property QRCodeScale() As Integer
            Get
                Return m_Scale
            End Get
            Set(ByVal Value As Integer)
                m_Scale = Value
            End Set
        End Property

        ''' <summary>Encodes the text and returns the symbol as a bitmap.</summary>
        Public Function Encode(ByVal Content As String) As System.Drawing.Bitmap
            Dim Level As QRCodeGenerator.ECCLevel
            Select Case m_ErrorCorrect
                Case ERROR_CORRECTION.L : Level = QRCodeGenerator.ECCLevel.L
                Case ERROR_CORRECTION.Q : Level = QRCodeGenerator.ECCLevel.Q
                Case ERROR_CORRECTION.H : Level = QRCodeGenerator.ECCLevel.H
                Case Else : Level = QRCodeGenerator.ECCLevel.M
            End Select
            Dim Version As Integer = -1
            If m_Version >= 1 AndAlso m_Version <= 40 Then Version = m_Version
            Dim Data As QRCodeData
            Using Generator As New QRCodeGenerator()
                Data = Generator.CreateQrCode(Content, Level, m_EncodeMode = ENCODE_MODE.BYTE, False, QRCodeGenerator.EciMode.Default, Version)
            End Using
            Dim Scale As Integer = Math.Max(1, m_Scale)
            Dim Matrix = Data.ModuleMatrix
            Dim Size As Integer = Matrix.Count
            Dim Image As New System.Drawing.Bitmap(Size * Scale, Size * Scale)
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Image)
                g.Clear(System.Drawing.Color.White)
                For y As Integer = 0 To Size - 1
                    For x As Integer = 0 To Size - 1
                        If Matrix(y)(x) Then g.FillRectangle(System.Drawing.Brushes.Black, x * Scale, y * Scale, Scale, Scale)
                    Next
                Next
            End Using
            Data.Dispose()
            Return Image
        End Function
    End Class

End Namespace
