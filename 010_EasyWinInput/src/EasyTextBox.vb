Imports System.ComponentModel

''' <summary>
''' Captioned text box. Value follows DataType: a number for Numeric (0 when empty), a date for Date
''' (Nothing when empty or not a date), the text otherwise. A change typed by the user is reported
''' (BeforeValueChanged, ValueChanged) when the box is left or Enter is pressed.
''' </summary>
Public Class EasyTextBox
    Inherits EasyInputBase

    Private WithEvents m_TextBox As New System.Windows.Forms.TextBox
    Private m_EnterValue As Object
    Private m_Editing As Boolean

    Public Sub New()
        MyBase.New()
        SetEditor(m_TextBox)
    End Sub

    ''' <summary>
    ''' The text box itself (Lines, MaxLength, WordWrap, SelectionStart...).
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return m_TextBox
        End Get
    End Property

    <DefaultValue(False)> Public Property MultiLine() As Boolean
        Get
            Return m_TextBox.Multiline
        End Get
        Set(ByVal Value As Boolean)
            m_TextBox.Multiline = Value
            If Value Then m_TextBox.ScrollBars = ScrollBars.Vertical
            PerformLayout()
        End Set
    End Property

    <DefaultValue(GetType([Object]), Nothing)> Public Property EditMask() As String
        Get
            Return m_EditMask
        End Get
        Set(ByVal Value As String)
            m_EditMask = Value
        End Set
    End Property
    Private m_EditMask As String

    ''' <summary>
    ''' Display style of the text, as stored with the bill template; 1 hides the text behind "*".
    ''' </summary>
    <DefaultValue(GetType(Short), "0"), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_TextStyle() As Short
        Get
            Return m_DB_TextStyle
        End Get
        Set(ByVal Value As Short)
            m_DB_TextStyle = Value
            m_TextBox.UseSystemPasswordChar = (Value = 1)
        End Set
    End Property
    Private m_DB_TextStyle As Short

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
            m_TextBox.ReadOnly = Value
        End Set
    End Property

    Protected Overrides Function GetValue() As Object
        Return TextValue(m_TextBox.Text, DataType)
    End Function

    Protected Overrides Sub SetValue(ByVal NewValue As Object)
        m_TextBox.Text = ValueText(NewValue, Format)
    End Sub

    ''' <summary>
    ''' The value that a text stands for under a data type.
    ''' </summary>
    Friend Shared Function TextValue(ByVal Text As String, ByVal DataType As FieldTypeEnum) As Object
        Select Case DataType
            Case FieldTypeEnum.Numeric
                If Trim(Text) = "" Then Return 0
                Return Val(Replace(Text, ",", ""))
            Case FieldTypeEnum.Date
                If IsDate(Text) Then Return CDate(Text)
                Return Nothing
            Case FieldTypeEnum.Boolean
                Return Trim(Text) <> "" AndAlso Trim(Text) <> "0" AndAlso LCase(Trim(Text)) <> "false"
            Case Else
                Return Text
        End Select
    End Function

    ''' <summary>
    ''' The text shown for a value, through Format when one is set.
    ''' </summary>
    Friend Shared Function ValueText(ByVal Value As Object, ByVal Format As String) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        If Format <> "" AndAlso (TypeOf Value Is Date OrElse (IsNumeric(Value) AndAlso Not TypeOf Value Is String)) Then
            Return Microsoft.VisualBasic.Format(Value, Format)
        End If
        Return CStr(Value)
    End Function

    Private Sub m_TextBox_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Enter
        m_EnterValue = GetValue()
        m_Editing = True
    End Sub

    Private Sub m_TextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Leave
        CommitText()
    End Sub

    Private Sub m_TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_TextBox.KeyDown
        If e.KeyCode = Keys.Enter AndAlso Not m_TextBox.Multiline Then CommitText()
    End Sub

    Public Overrides Sub FinishEditing()
        CommitText()
    End Sub

    Private Sub CommitText()
        If Not m_Editing Then Exit Sub
        Dim NewValue As Object = GetValue()
        If Not CommitUserValue(m_EnterValue, NewValue) Then
            SetValue(m_EnterValue)
        Else
            m_EnterValue = NewValue
        End If
    End Sub

End Class
