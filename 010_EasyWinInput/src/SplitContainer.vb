' Extends the standard split container with three stored properties that have no behavior here: an
' anchor setting that defaults to top-left, a visibility expression string hidden from the
' property grid and from editor browsing, and a visibility flag that defaults to 1. Each getter
' and setter only reads or writes its backing field.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class SplitContainer
    Inherits System.Windows.Forms.SplitContainer
    Private m_DB_Anchor As AnchorStyles = AnchorStyles.Top Or AnchorStyles.Left
    Public Property DB_Anchor() As AnchorStyles
        Get
            Return m_DB_Anchor
        End Get
        Set(ByVal Value As AnchorStyles)
            m_DB_Anchor = Value
        End Set
    End Property

    Private m_DB_VisibleExpress As String
    <System.ComponentModel.DefaultValue(GetType(Object), Nothing), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property

    ''' <summary>
    ''' The initializer of 1 matches the DefaultValue attribute, so the designer treats 1 as
    ''' unchanged and does not write it out.
    ''' </summary>
    Private m_DB_Visible As Short = 1
    <System.ComponentModel.DefaultValue(GetType(Short), "1"), System.ComponentModel.Browsable(False)> _
    Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property

End Class
