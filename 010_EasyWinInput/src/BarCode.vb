' A barcode control that carries a set of DB_ settings alongside its text. Each DB_ property is a
' plain field wrapper with no side effects. Browsable(False) and EditorBrowsable(Never) hide these
' properties from the property grid and IntelliSense. DefaultValue tells the designer which value
' it can skip when serializing. Value is a second name for the inherited Text.
Imports System.ComponentModel

Partial Public Class BarCode

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_FieldName() As String
        Get
            Return m_DB_FieldName
        End Get
        Set(ByVal Value As String)
            m_DB_FieldName = Value
        End Set
    End Property
    Private m_DB_FieldName As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_Expression() As String
        Get
            Return m_DB_Express
        End Get
        Set(ByVal Value As String)
            m_DB_Express = Value
        End Set
    End Property
    Private m_DB_Express As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_VisibleExpress() As String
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
    ''' <summary>
    ''' Starts at 1 to agree with the DefaultValue of 1 declared on DB_Visible; if the two differed,
    ''' the designer would treat the real starting value as a change and write it out.
    ''' </summary>
    Private m_DB_Visible As Short = 1

    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Print() As Boolean
        Get
            Return m_DB_Print
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Print = Value
        End Set
    End Property
    ''' <summary>
    ''' True matches DefaultValue(True) on DB_Print, for the same serialization reason.
    ''' </summary>
    Private m_DB_Print As Boolean = True

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Tag() As String
        Get
            Return m_DB_Tag
        End Get
        Set(ByVal Value As String)
            m_DB_Tag = Value
        End Set
    End Property
    Private m_DB_Tag As String


    ''' <summary>
    ''' Reads and writes Text directly, so setting Value and setting Text have the same effect.
    ''' </summary>
    Public Property Value() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

End Class
