' A command button and two event-argument classes. The button only stores settings: a Script
' object, CommandName, a byte array in StoreFileData, and a group of DB_ properties for
' visibility, enablement, anchoring, access and descriptive text. None of these settings act on
' the control's own state here. ValueChangedEventArgs carries an old and a new value fixed at
' construction. BeforeValueChangedEventArgs carries a proposed value plus a Cancel flag that a
' handler can set.
Imports System.ComponentModel

Partial Public Class Button

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    ''' <summary>
    ''' Public field typed Object and hidden from IntelliSense; whatever is assigned is kept as it
    ''' is.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> Public Script As Object

    <Browsable(False), DefaultValue(GetType(Short), "1")> Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property
    ''' <summary>
    ''' 1 matches DefaultValue(GetType(Short), "1") on DB_Visible, so the designer does not
    ''' serialize the value of an untouched control.
    ''' </summary>
    Private m_DB_Visible As Short = 1

    <EditorBrowsable(EditorBrowsableState.Never), DefaultValue(GetType([Object]), Nothing), Browsable(False)> Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property
    Private m_DB_VisibleExpress As String

    <DefaultValue(GetType(Short), "1"), Browsable(False)> Public Property DB_Enabled() As Short
        Get
            Return m_DB_Enabled
        End Get
        Set(ByVal Value As Short)
            m_DB_Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept equal to the DefaultValue of 1 on DB_Enabled, for the same serialization reason.
    ''' </summary>
    Private m_DB_Enabled As Short = 1

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_EnabledExpress() As String
        Get
            Return m_DB_EnabledExpress
        End Get
        Set(ByVal Value As String)
            m_DB_EnabledExpress = Value
        End Set
    End Property
    Private m_DB_EnabledExpress As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_StateCommandName() As String
        Get
            Return m_DB_StateCommandName
        End Get
        Set(ByVal Value As String)
            m_DB_StateCommandName = Value
        End Set
    End Property
    Private m_DB_StateCommandName As String

    <Browsable(False), DefaultValue(GetType(System.Windows.Forms.AnchorStyles), "5"), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return m_DB_Anchor
        End Get
        Set(ByVal Value As System.Windows.Forms.AnchorStyles)
            m_DB_Anchor = Value
        End Set
    End Property
    ''' <summary>
    ''' In AnchorStyles, Top has the value 1 and Left the value 4, so Top Or Left is 5, the number
    ''' given as the DefaultValue string on DB_Anchor. Changing one without the other makes the
    ''' designer misjudge the default.
    ''' </summary>
    Private m_DB_Anchor As System.Windows.Forms.AnchorStyles = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Tag() As String
        Get
            Return m_DB_Tag
        End Get
        Set(ByVal Value As String)
            m_DB_Tag = Value
        End Set
    End Property
    Private m_DB_Tag As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_DoableUsers() As String
        Get
            Return m_DB_DoableUsers
        End Get
        Set(ByVal Value As String)
            m_DB_DoableUsers = Value
        End Set
    End Property
    Private m_DB_DoableUsers As String

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Protect() As Boolean
        Get
            Return m_DB_Protect
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Protect = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts False as the Boolean default, which agrees with DefaultValue(False) on DB_Protect.
    ''' </summary>
    Private m_DB_Protect As Boolean

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_Descript() As String
        Get
            Return m_DB_Descript
        End Get
        Set(ByVal Value As String)
            m_DB_Descript = Value
        End Set
    End Property
    Private m_DB_Descript As String


    ''' <summary>
    ''' Unlike the DB_ properties, CommandName carries no attributes, so it shows in the property
    ''' grid and in IntelliSense.
    ''' </summary>
    Public Property CommandName() As String
        Get
            Return m_CommandName
        End Get
        Set(ByVal Value As String)
            m_CommandName = Value
        End Set
    End Property
    Private m_CommandName As String

    ''' <summary>
    ''' Hidden from the grid but given no DefaultValue. The getter returns the stored array itself,
    ''' so changes a caller makes through it change the button's data.
    ''' </summary>
    <Browsable(False)> Public Property StoreFileData() As Byte()
        Get
            Return m_StoreFileData
        End Get
        Set(ByVal Value As Byte())
            m_StoreFileData = Value
        End Set
    End Property
    Private m_StoreFileData() As Byte

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_ToolTipText() As String
        Get
            Return m_DB_ToolTipText
        End Get
        Set(ByVal Value As String)
            m_DB_ToolTipText = Value
        End Set
    End Property
    Private m_DB_ToolTipText As String

End Class


''' <summary>
''' Immutable pair holding the value before editing and the value after; the parameterless
''' constructor leaves both Nothing.
''' </summary>
Public Class ValueChangedEventArgs
    Inherits EventArgs

    Public Sub New()
    End Sub

    Public Sub New(ByVal BeforeEditValue As Object, ByVal NewValue As Object)
        m_BeforeEditValue = BeforeEditValue
        m_NewValue = NewValue
    End Sub

    Private m_BeforeEditValue As Object
    Public ReadOnly Property BeforeEditValue() As Object
        Get
            Return m_BeforeEditValue
        End Get
    End Property

    Private m_NewValue As Object
    Public ReadOnly Property NewValue() As Object
        Get
            Return m_NewValue
        End Get
    End Property

End Class

''' <summary>
''' The proposed new value is fixed at construction, while Cancel stays writable so a handler can
''' set it after receiving the arguments.
''' </summary>
Public Class BeforeValueChangedEventArgs
    Inherits EventArgs

    Public Sub New()
    End Sub

    Public Sub New(ByVal NewValue As Object)
        m_NewValue = NewValue
    End Sub

    ''' <summary>
    ''' Lets the raiser set Cancel from the start; the other constructors leave it False.
    ''' </summary>
    Public Sub New(ByVal NewValue As Object, ByVal Cancel As Boolean)
        m_NewValue = NewValue
        m_Cancel = Cancel
    End Sub

    Private m_NewValue As Object
    Public ReadOnly Property NewValue() As Object
        Get
            Return m_NewValue
        End Get
    End Property

    Private m_Cancel As Boolean
    Public Property Cancel() As Boolean
        Get
            Return m_Cancel
        End Get
        Set(ByVal Value As Boolean)
            m_Cancel = Value
        End Set
    End Property

End Class
