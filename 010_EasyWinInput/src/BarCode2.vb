' A QR code control that renders its text into its Image through a QRCodeEncoder it owns. The
' scale, version and error-correction setters, AutoCutOverText, Text and Value each store their
' change and then call CodeEncode, so the picture follows every edit. CodeEncodeMode is the one
' setter that stores without re-encoding. CodeEncode is the single place that produces or clears
' the image. The DB_ properties are plain field wrappers hidden from the designer grid.
Imports System.ComponentModel
Imports Easy.QRCode

Partial Public Class BarCode2

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        m_QRCodeEncoder = New Codec.QRCodeEncoder
    End Sub

    <Browsable(False), DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_FieldName() As String
        Get
            Return m_DB_FieldName
        End Get
        Set(ByVal Value As String)
            m_DB_FieldName = Value
        End Set
    End Property
    Private m_DB_FieldName As String

    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DefaultValue(GetType([Object]), Nothing)> Public Property DB_Expression() As String
        Get
            Return m_DB_Express
        End Get
        Set(ByVal Value As String)
            m_DB_Express = Value
        End Set
    End Property
    Private m_DB_Express As String

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DefaultValue(GetType([Object]), Nothing)> Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property
    Private m_DB_VisibleExpress As String

    <Browsable(False), DefaultValue(GetType(Short), "1")> Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property
    Private m_DB_Visible As Short = 1

    <EditorBrowsable(EditorBrowsableState.Never), DefaultValue(True), Browsable(False)> Public Property DB_Print() As Boolean
        Get
            Return m_DB_Print
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Print = Value
        End Set
    End Property
    Private m_DB_Print As Boolean = True

    <Browsable(False), DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Tag() As String
        Get
            Return m_DB_Tag
        End Get
        Set(ByVal Value As String)
            m_DB_Tag = Value
        End Set
    End Property
    Private m_DB_Tag As String

#Region "变量声明"
    Private m_QRCodeEncoder As Codec.QRCodeEncoder

#End Region

#Region "属性区"
    Public WriteOnly Property CorrectionLevel() As Short
        Set(ByVal Value As Short)
            m_QRCodeEncoder.QRCodeErrorCorrect = Value
            CodeEncode()
        End Set
    End Property

    Public Property Version() As Integer
        Get
            Return m_QRCodeEncoder.QRCodeVersion
        End Get
        Set(ByVal Value As Integer)
            m_QRCodeEncoder.QRCodeVersion = Value
            CodeEncode()
        End Set
    End Property

    Private m_AutoCutOverText As Boolean
    Public Property AutoCutOverText() As Boolean
        Get
            Return m_AutoCutOverText
        End Get
        Set(ByVal Value As Boolean)
            ' Re-encodes only on a real change, since flipping this setting can change how much of
            ' the text ends up encoded.
            If m_AutoCutOverText <> Value Then
                m_AutoCutOverText = Value
                CodeEncode()
            End If
        End Set
    End Property

    Public Property BarSize() As Integer
        Get
            Return m_QRCodeEncoder.QRCodeScale
        End Get
        Set(ByVal Value As Integer)
            m_QRCodeEncoder.QRCodeScale = Value
            CodeEncode()
        End Set
    End Property

    Public WriteOnly Property CodeEncodeMode() As Short
        Set(ByVal Value As Short)
            ' The mode is stored without re-encoding, and CodeEncode sets the mode to BYTE before
            ' every encode, replacing whatever was stored here.
            m_QRCodeEncoder.QRCodeEncodeMode = Value
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            CodeEncode()
        End Set
    End Property

    Public Property Value() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            CodeEncode()
        End Set
    End Property

#End Region

#Region "函数和过程"
    ''' <summary>
    ''' Builds Image from the trimmed Text. With AutoCutOverText on, text the encoder rejects is
    ''' shortened one character at a time until it encodes: "ABCDEFG" failing at the current version
    ''' is retried as "ABCDEF", then "ABCDE", and so on. With AutoCutOverText off, the first failure
    ''' stops the loop. Empty text, or text cut down to nothing, leaves Image cleared.
    ''' </summary>
    Private Sub CodeEncode()
        Dim str As String = Trim(Me.Text)
        Dim ex As Exception
        '自动选择数字/字母/汉字 Codec.QRCodeEncoder.ENCODE_MODE.BYTE
        m_QRCodeEncoder.QRCodeEncodeMode = Codec.QRCodeEncoder.ENCODE_MODE.BYTE
        While str <> ""
            Try
                ' A successful encode returns at once, skipping the clearing of Image below.
                Image = m_QRCodeEncoder.Encode(str)
                Exit Sub
            Catch ex
                If m_AutoCutOverText Then
                    str = str.Substring(0, str.Length - 1)
                Else
                    Exit While
                End If
            End Try
        End While
        ' Reached when the text is empty, when encoding fails with AutoCutOverText off, or when
        ' every shortened form also failed.
        Me.Image = Nothing
    End Sub

#End Region

End Class
