Imports System.ComponentModel

''' <summary>
''' Captioned check box. Value is 1 when checked and 0 when not; Text is the caption of the box
''' itself, LabelText the caption beside it.
''' </summary>
Public Class EasyCheckBox
    Inherits EasyInputBase

    Private WithEvents m_CheckBox As New System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This is True while SetValue changes Checked, so CheckedChanged ignores changes made by code
    ''' and commits only user clicks.
    ''' </summary>
    Private m_Setting As Boolean

    Public Sub New()
        MyBase.New()
        SetEditor(m_CheckBox)
        DataType = FieldTypeEnum.Boolean
    End Sub

    <Browsable(False)> Public ReadOnly Property CheckBox() As System.Windows.Forms.CheckBox
        Get
            Return m_CheckBox
        End Get
    End Property

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
            ' With AutoCheck off, clicks no longer toggle the box, so a read-only box raises no
            ' user change.
            m_CheckBox.AutoCheck = Not Value
        End Set
    End Property

    Protected Overrides Function GetValue() As Object
        ' The value is 1 or 0 whatever type it was set from.
        Return IIf(m_CheckBox.Checked, 1, 0)
    End Function

    Protected Overrides Sub SetValue(ByVal NewValue As Object)
        Dim b As Boolean
        ' Nothing and DBNull give False, and a Boolean is taken as it is. Numbers are True when
        ' non-zero, so "2" gives True and "0" gives False. Any other text is True only if it is
        ' "true" in any case after trimming.
        If NewValue Is Nothing OrElse IsDBNull(NewValue) Then
            b = False
        ElseIf TypeOf NewValue Is Boolean Then
            b = NewValue
        ElseIf IsNumeric(NewValue) Then
            b = Val(NewValue) <> 0
        Else
            b = LCase(Trim(CStr(NewValue))) = "true"
        End If
        m_Setting = True
        m_CheckBox.Checked = b
        m_Setting = False
    End Sub

    Protected Overrides Sub LayoutEditor(ByVal Area As Rectangle)
        m_CheckBox.Bounds = Area
    End Sub

    Private Sub m_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_CheckBox.CheckedChanged
        If m_Setting Then Exit Sub
        Dim NewValue As Object = GetValue()
        ' A check box has two states, so the old value is the opposite of the new one.
        Dim OldValue As Object = IIf(NewValue = 1, 0, 1)
        ' If the commit is refused, SetValue restores the box under m_Setting, so the restore does
        ' not re-enter this handler.
        If Not CommitUserValue(OldValue, NewValue) Then SetValue(OldValue)
    End Sub

End Class
