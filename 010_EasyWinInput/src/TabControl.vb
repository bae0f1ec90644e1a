' Extends the docking tab control with a visibility expression string and a visibility flag. Both
' are hidden from the property grid and have no behavior beyond storing a value.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Public Class TabControl
    Inherits C1.Win.C1Command.C1DockingTab

    Private m_DB_VisibleExpress As String
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue(GetType(Object), Nothing), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1 to match the DefaultValue attribute, so a new control keeps the flag set and the
    ''' designer does not write it out.
    ''' </summary>
    Private m_DB_Visible As Short = 1
    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(GetType(Short), "1")> _
    Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property

End Class
