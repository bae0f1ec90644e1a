Imports System.ComponentModel

''' <summary>
''' Captioned box for a number. Only digits, sign and decimal point can be typed; with
''' ShowUpDownButtons the value steps by Increment through the buttons, the arrow keys or the mouse
''' wheel. Value is a Decimal (0 when the box is empty).
''' </summary>
Public Class EasyNumericBox
    Inherits EasyInputBase

    Private WithEvents m_TextBox As New System.Windows.Forms.TextBox
    Private WithEvents m_UpButton As New System.Windows.Forms.Button
    Private WithEvents m_DownButton As New System.Windows.Forms.Button
    Private m_EnterValue As Object
    Private m_Editing As Boolean

    Public Sub New()
        MyBase.New()
        m_TextBox.TextAlign = HorizontalAlignment.Right
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {m_UpButton, m_DownButton}
            b.TabStop = False
            b.FlatStyle = FlatStyle.Flat
            b.FlatAppearance.BorderSize = 0
            b.Font = New Font(FontFamily.GenericSansSerif, 5)
            b.Visible = False
            Me.Controls.Add(b)
        Next
        m_UpButton.Text = "▲"
        m_DownButton.Text = "▼"
        SetEditor(m_TextBox)
        TextAlign = HorizontalAlignment.Right
        DataType = FieldTypeEnum.Numeric
    End Sub

    <Browsable(False)> Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return m_TextBox
        End Get
    End Property

    <DefaultValue(GetType(Decimal), "1")> Public Property Increment() As Decimal
        Get
            Return m_Increment
        End Get
        Set(ByVal Value As Decimal)
            m_Increment = Value
        End Set
    End Property
    Private m_Increment As Decimal = 1

    <DefaultValue(False)> Public Property ShowUpDownButtons() As Boolean
        Get
            Return m_ShowUpDownButtons
        End Get
        Set(ByVal Value As Boolean)
            m_ShowUpDownButtons = Value
            PerformLayout()
        End Set
    End Property
    Private m_ShowUpDownButtons As Boolean

    ''' <summary>
    ''' Kept with the template; a number box has no list to drop down.
    ''' </summary>
    <DefaultValue(False)> Public Property ShowDropDownButton() As Boolean
        Get
            Return m_ShowDropDownButton
        End Get
        Set(ByVal Value As Boolean)
            m_ShowDropDownButton = Value
        End Set
    End Property
    Private m_ShowDropDownButton As Boolean

    <DefaultValue(GetType([Object]), Nothing)> Public Property EditMask() As String
        Get
            Return m_EditMask
        End Get
        Set(ByVal Value As String)
            m_EditMask = Value
        End Set
    End Property
    Private m_EditMask As String

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
            m_TextBox.ReadOnly = Value
            m_UpButton.Enabled = Not Value
            m_DownButton.Enabled = Not Value
        End Set
    End Property

    Protected Overrides Function GetValue() As Object
        If Trim(m_TextBox.Text) = "" Then Return CDec(0)
        Return CDec(Val(Replace(m_TextBox.Text, ",", "")))
    End Function

    Protected Overrides Sub SetValue(ByVal NewValue As Object)
        If NewValue Is Nothing OrElse IsDBNull(NewValue) OrElse (TypeOf NewValue Is String AndAlso Trim(NewValue) = "") Then
            m_TextBox.Text = ""
        Else
            m_TextBox.Text = EasyTextBox.ValueText(CDec(Val(Replace(CStr(NewValue), ",", ""))), Format)
        End If
    End Sub

    Protected Overrides Sub LayoutEditor(ByVal Area As Rectangle)
        Dim h As Integer = Math.Min(m_TextBox.Height, Area.Height)
        Dim top As Integer = Area.Top + Math.Max(0, (Area.Height - h) \ 2)
        Dim right As Integer = Area.Right
        m_UpButton.Visible = m_ShowUpDownButtons
        m_DownButton.Visible = m_ShowUpDownButtons
        If m_ShowUpDownButtons Then
            right -= 16
            m_UpButton.SetBounds(right, top, 16, h \ 2)
            m_DownButton.SetBounds(right, top + h \ 2, 16, h - h \ 2)
        End If
        m_TextBox.SetBounds(Area.Left, top, Math.Max(0, right - Area.Left), h)
    End Sub

    Private Sub StepValue(ByVal Direction As Integer)
        If Me.ReadOnly Then Exit Sub
        If Not m_Editing Then m_EnterValue = GetValue()
        m_TextBox.Text = EasyTextBox.ValueText(GetValue() + Direction * m_Increment, Format)
        m_Editing = True
        CommitText()
    End Sub

    Private Sub m_UpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_UpButton.Click
        StepValue(1)
    End Sub

    Private Sub m_DownButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_DownButton.Click
        StepValue(-1)
    End Sub

    Private Sub m_TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles m_TextBox.KeyPress
        If Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Exit Sub
        If e.KeyChar = "."c AndAlso InStr(m_TextBox.Text, ".") = 0 Then Exit Sub
        If e.KeyChar = "-"c AndAlso m_TextBox.SelectionStart = 0 AndAlso InStr(m_TextBox.Text, "-") = 0 Then Exit Sub
        e.Handled = True
    End Sub

    Private Sub m_TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_TextBox.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                If m_ShowUpDownButtons Then StepValue(1) : e.Handled = True
            Case Keys.Down
                If m_ShowUpDownButtons Then StepValue(-1) : e.Handled = True
            Case Keys.Enter
                CommitText()
        End Select
    End Sub

    Private Sub m_TextBox_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_TextBox.MouseWheel
        If m_ShowUpDownButtons AndAlso m_TextBox.Focused Then StepValue(Math.Sign(e.Delta))
    End Sub

    Private Sub m_TextBox_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Enter
        m_EnterValue = GetValue()
        m_Editing = True
    End Sub

    Private Sub m_TextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Leave
        CommitText()
        ' The number is shown in its format again once editing ends.
        If Trim(m_TextBox.Text) <> "" Then SetValue(GetValue())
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
