Imports System.ComponentModel

''' <summary>
''' Group box of a bill template. InitWidth and InitHeight keep its size from the template, so that
''' DataWindow can scale the controls in it when ScaleControlStyle asks for it (as with Panel).
''' </summary>
Public Class GroupBox
    Inherits System.Windows.Forms.GroupBox

    '控件初始宽度
    Public InitWidth As Integer

    '控件初始高度
    Public InitHeight As Integer
    '按照控件大小、字体缩放
    Public ScaleControlStyle As Short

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

End Class
