' Stand-in for the skin engine Sunisoft.IrisSkin (IrisSkin2, not available here), with only the members
' this project calls: SkinEngine with SkinFile, Active, SkinAllForm and AddForm. It keeps the settings
' and the forms it was given, but paints nothing: forms keep their own look.

Namespace Sunisoft.IrisSkin

    ''' <summary>A skin engine; here it records its settings and applies no skin.</summary>
    Public Class SkinEngine
        Inherits System.ComponentModel.Component

        Private m_SkinFile As String = ""
        Private m_Active As Boolean
        Private m_SkinAllForm As Boolean = True
        Private ReadOnly m_Forms As New System.Collections.Generic.List(Of System.Windows.Forms.Form)

        ''' <summary>The skin file (a path); "" for none.</summary>
        Public Property SkinFile() As String
            Get
                Return m_SkinFile
            End Get
            Set(ByVal Value As String)
                m_SkinFile = If(Value, "")
            End Set
        End Property

        ''' <summary>Whether the skin is switched on.</summary>
        Public Property Active() As Boolean
            Get
                Return m_Active
            End Get
            Set(ByVal Value As Boolean)
                m_Active = Value
            End Set
        End Property

        ''' <summary>True: every form of the program would be skinned; False: only forms given to AddForm.</summary>
        Public Property SkinAllForm() As Boolean
            Get
                Return m_SkinAllForm
            End Get
            Set(ByVal Value As Boolean)
                m_SkinAllForm = Value
            End Set
        End Property

        ''' <summary>Adds a form to the forms the skin is meant for.</summary>
        Public Sub AddForm(ByVal Form As System.Windows.Forms.Form)
            If Form IsNot Nothing AndAlso Not m_Forms.Contains(Form) Then m_Forms.Add(Form)
        End Sub
    End Class

End Namespace
