' Stand-in for the ComponentOne library C1.Win.C1Input (not available here): a text box with a Value, on the
' WinForms TextBox.
Imports System.ComponentModel

Namespace C1.Win.C1Input

    ''' <summary>A text box whose Value is its text (trailing blanks trimmed when TrimEnd).</summary>
    Public Class C1TextBox
        Inherits TextBox
        Implements ISupportInitialize

        Private m_TrimEnd As Boolean = True
        Private m_Setting As Boolean

        ''' <summary>Raised when Value changes (by code or by typing).</summary>
        Public Event ValueChanged As EventHandler

        Public Overridable Property Value() As Object
            Get
                Return If(m_TrimEnd, Text.TrimEnd(), Text)
            End Get
            Set(ByVal value As Object)
                SetText(If(value Is Nothing OrElse IsDBNull(value), "", CStr(value)))
            End Set
        End Property

        ''' <summary>Whether Value leaves out trailing blanks.</summary>
        Public Property TrimEnd() As Boolean
            Get
                Return m_TrimEnd
            End Get
            Set(ByVal value As Boolean)
                m_TrimEnd = value
            End Set
        End Property

        ''' <summary>Shows a text set by code and raises ValueChanged once.</summary>
        Protected Sub SetText(ByVal s As String)
            Dim changed As Boolean = (s <> Text)
            m_Setting = True
            Try
                Text = s
            Finally
                m_Setting = False
            End Try
            If changed Then OnValueChanged(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not m_Setting Then OnTextTyped()
        End Sub

        ''' <summary>The user changed the text.</summary>
        Protected Overridable Sub OnTextTyped()
            OnValueChanged(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnValueChanged(ByVal e As EventArgs)
            RaiseEvent ValueChanged(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
