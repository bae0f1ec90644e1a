Imports System.ComponentModel

''' <summary>
''' Label of a bill template; with DB_NavigateUrl it is a link that DataWindow opens on a click.
''' </summary>
Public Class EasyLabel
    Inherits System.Windows.Forms.Label

    <Browsable(False), DefaultValue(GetType(Short), "1")> Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property
    Private m_DB_Visible As Short = 1

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property
    Private m_DB_VisibleExpress As String

    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Print() As Boolean
        Get
            Return m_DB_Print
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Print = Value
        End Set
    End Property
    Private m_DB_Print As Boolean = True

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_NavigateUrl() As String
        Get
            Return m_DB_NavigateUrl
        End Get
        Set(ByVal Value As String)
            m_DB_NavigateUrl = Value
        End Set
    End Property
    Private m_DB_NavigateUrl As String

End Class
