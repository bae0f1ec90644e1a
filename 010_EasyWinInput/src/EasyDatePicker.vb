Imports System.ComponentModel

''' <summary>
''' Captioned box for a date or time with a drop-down calendar. Value is a Date, or Nothing when the
''' box is empty. Format is ShortDate (the default), LongDate, ShortTime, LongTime or a format
''' string such as "yyyy-MM-dd HH:mm".
''' </summary>
Public Class EasyDatePicker
    Inherits EasyInputBase

    ''' <summary>
    ''' The text box and button exist from construction; the calendar form and its calendar are
    ''' created later, in OpenDropDown.
    ''' </summary>
    Private WithEvents m_TextBox As New System.Windows.Forms.TextBox
    Private WithEvents m_Button As New System.Windows.Forms.Button
    ''' <summary>
    ''' This form is created on first open and kept after Hide. Because it is declared WithEvents,
    ''' the Handles clauses below attach to each new form assigned here.
    ''' </summary>
    Private WithEvents m_DropDown As Form
    Private WithEvents m_Calendar As MonthCalendar
    ''' <summary>
    ''' Holds either Nothing or a Date; SetValue, ReadTypedText and the key and calendar handlers
    ''' store nothing else.
    ''' </summary>
    Private m_Value As Object
    ''' <summary>
    ''' The value when the text box got focus, or after the last accepted commit. A refused commit
    ''' puts this value back.
    ''' </summary>
    Private m_EnterValue As Object
    Private m_Editing As Boolean
    ''' <summary>
    ''' True while ShowValue writes the text, so TextChanged can tell these writes from typing.
    ''' </summary>
    Private m_SettingText As Boolean

    Public Sub New()
        MyBase.New()
        m_Button.Text = "▼"
        m_Button.TabStop = False
        m_Button.FlatStyle = FlatStyle.Flat
        m_Button.FlatAppearance.BorderSize = 0
        Me.Controls.Add(m_Button)
        SetEditor(m_TextBox)
        DataType = FieldTypeEnum.Date
    End Sub

    <Browsable(False)> Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return m_TextBox
        End Get
    End Property

    <DefaultValue(True)> Public Property ShowDropDownButton() As Boolean
        Get
            Return m_ShowDropDownButton
        End Get
        Set(ByVal Value As Boolean)
            m_ShowDropDownButton = Value
            ' PerformLayout reruns LayoutEditor, which hides the button and gives its width to the
            ' text box.
            PerformLayout()
        End Set
    End Property
    Private m_ShowDropDownButton As Boolean = True

    ''' <summary>
    ''' With True the Up and Down keys step the value by a day (by a minute for time formats).
    ''' </summary>
    <DefaultValue(False)> Public Property ShowUpDownButtons() As Boolean
        Get
            Return m_ShowUpDownButtons
        End Get
        Set(ByVal Value As Boolean)
            ' No buttons are drawn. The flag only lets m_TextBox_KeyDown step the value, so no
            ' layout is needed.
            m_ShowUpDownButtons = Value
        End Set
    End Property
    Private m_ShowUpDownButtons As Boolean

    <DefaultValue(GetType(DropDownArrowEnum), "Default")> Public Property DropDownArrow() As DropDownArrowEnum
        Get
            Return m_DropDownArrow
        End Get
        Set(ByVal Value As DropDownArrowEnum)
            m_DropDownArrow = Value
            PerformLayout()
        End Set
    End Property
    Private m_DropDownArrow As DropDownArrowEnum = DropDownArrowEnum.Default

    <DefaultValue(GetType(OpenDropDownStyleEnum), "Default")> Public Property OpenDropDownStyle() As OpenDropDownStyleEnum
        Get
            Return m_OpenDropDownStyle
        End Get
        Set(ByVal Value As OpenDropDownStyleEnum)
            ' Only NeverAutoDropDown is tested, in m_TextBox_Click; the button and F4 open the
            ' calendar under every setting.
            m_OpenDropDownStyle = Value
        End Set
    End Property
    Private m_OpenDropDownStyle As OpenDropDownStyleEnum = OpenDropDownStyleEnum.Default

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
            ' OpenDropDown and the Up and Down keys also test ReadOnly, so no path through this
            ' control changes the value while it is set.
            m_TextBox.ReadOnly = Value
            m_Button.Enabled = Not Value
        End Set
    End Property

    Private ReadOnly Property IsTimeFormat() As Boolean
        Get
            ' Only the two named time formats count. With a custom string such as "HH:mm", the
            ' button stays and Up and Down step by days.
            Return Format = "ShortTime" OrElse Format = "LongTime"
        End Get
    End Property

    Private Function DateText(ByVal d As Date) As String
        Select Case Format
            ' An empty Format is treated as ShortDate. Any unnamed format goes to Date.ToString as
            ' a custom pattern.
            Case "", "ShortDate" : Return d.ToShortDateString
            Case "LongDate" : Return d.ToLongDateString
            Case "ShortTime" : Return d.ToShortTimeString
            Case "LongTime" : Return d.ToLongTimeString
            Case Else : Return d.ToString(Format)
        End Select
    End Function

    Protected Overrides Sub OnFormatChanged()
        ' Only the text is redrawn; m_Value keeps its full date and time, whatever the new format
        ' shows.
        ShowValue()
    End Sub

    Private Sub ShowValue()
        ' This flag is set before the write so m_TextBox_TextChanged does not close an open
        ' calendar. Finally clears it even if a custom pattern makes DateText throw.
        m_SettingText = True
        Try
            If m_Value Is Nothing Then m_TextBox.Text = "" Else m_TextBox.Text = DateText(CDate(m_Value))
        Finally
            m_SettingText = False
        End Try
    End Sub

    Protected Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Protected Overrides Sub SetValue(ByVal NewValue As Object)
        ' A value that IsDate cannot read clears the box instead of failing, so "abc" gives an
        ' empty box. Nothing is committed here.
        If NewValue Is Nothing OrElse IsDBNull(NewValue) OrElse Not IsDate(NewValue) Then
            m_Value = Nothing
        Else
            m_Value = CDate(NewValue)
        End If
        ShowValue()
    End Sub

    ''' <summary>
    ''' Takes the typed text as the value: a date it can be read as, or empty.
    ''' </summary>
    Private Sub ReadTypedText()
        Dim s As String = Trim(m_TextBox.Text)
        If s = "" Then
            m_Value = Nothing
        ElseIf IsDate(s) Then
            m_Value = CDate(s)
        ElseIf IsTimeFormat AndAlso IsDate(Today.ToShortDateString & " " & s) Then
            m_Value = CDate(Today.ToShortDateString & " " & s)
        End If
        ' Text that fits no branch leaves m_Value unchanged, and ShowValue then replaces the typed
        ' text with the old value.
        ShowValue()
    End Sub

    Public Overrides Sub FinishEditing()
        CommitText()
    End Sub

    Private Sub CommitText()
        If Not m_Editing Then Exit Sub
        ReadTypedText()
        ' If CommitUserValue refuses, SetValue restores the value from when editing began. If it
        ' accepts, the new value becomes the start point for the next commit.
        If Not CommitUserValue(m_EnterValue, m_Value) Then
            SetValue(m_EnterValue)
        Else
            m_EnterValue = m_Value
        End If
    End Sub

    Protected Overrides Sub LayoutEditor(ByVal Area As Rectangle)
        ' Example: an Area 200 wide and 30 high with a 23-high text box gives h = 23, top =
        ' Area.Top + 3, an 18-wide button at the right and a 182-wide text box.
        Dim h As Integer = Math.Min(m_TextBox.Height, Area.Height)
        Dim top As Integer = Area.Top + Math.Max(0, (Area.Height - h) \ 2)
        Dim right As Integer = Area.Right
        ' Time formats never show the button, to match OpenDropDown, which refuses to open for
        ' them.
        m_Button.Visible = m_ShowDropDownButton AndAlso m_DropDownArrow <> DropDownArrowEnum.None AndAlso Not IsTimeFormat
        If m_Button.Visible Then
            right -= Math.Min(h, 18)
            m_Button.SetBounds(right, top, Math.Min(h, 18), h)
        End If
        ' Math.Max stops the width from going negative when the Area is narrower than the button.
        m_TextBox.SetBounds(Area.Left, top, Math.Max(0, right - Area.Left), h)
    End Sub

    ''' <summary>
    ''' Shows a calendar under the box; a day picked in it becomes the value.
    ''' </summary>
    Public Overrides Sub OpenDropDown()
        If Me.ReadOnly OrElse IsTimeFormat OrElse Not Me.Enabled Then Exit Sub
        ' A calendar that is already open is left where it is.
        If m_DropDown IsNot Nothing AndAlso m_DropDown.Visible Then Exit Sub
        ' A form disposed since the last open is replaced; otherwise the same form, with its last
        ' selection, is reused.
        If m_DropDown Is Nothing OrElse m_DropDown.IsDisposed Then
            m_DropDown = New Form
            m_DropDown.FormBorderStyle = FormBorderStyle.None
            m_DropDown.ShowInTaskbar = False
            m_DropDown.StartPosition = FormStartPosition.Manual
            m_Calendar = New MonthCalendar
            m_Calendar.MaxSelectionCount = 1
            ' Mono draws no days in its cells in the 8.25pt default font; 8pt lines fit them.
            m_Calendar.Font = New Font(m_Calendar.Font.FontFamily, 8)
            m_DropDown.Controls.Add(m_Calendar)
            m_DropDown.ClientSize = m_Calendar.Size
        End If
        ' With no value, the calendar keeps whatever day it showed last.
        If m_Value IsNot Nothing Then m_Calendar.SetDate(CDate(m_Value))
        ' The drop-down is a separate top-level form, so it is placed in screen coordinates under
        ' the text box's lower left corner.
        m_DropDown.Location = m_TextBox.PointToScreen(New Point(0, m_TextBox.Height))
        ' An owned form stays in front of its owner. The owner is set only once, on the first open
        ' inside a form.
        If m_DropDown.Owner Is Nothing AndAlso Me.FindForm() IsNot Nothing Then m_DropDown.Owner = Me.FindForm()
        m_DropDown.Show()
        ' Focus on the calendar lets the Escape key reach m_Calendar_KeyDown.
        m_Calendar.Focus()
    End Sub

    Private Sub m_Calendar_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles m_Calendar.DateSelected
        m_DropDown.Hide()
        Dim OldValue As Object = m_Value
        Dim d As Date = e.Start.Date
        ' A time already in the value is kept.
        If m_Value IsNot Nothing Then d = d.Add(CDate(m_Value).TimeOfDay)
        ' Example: a value at 10:15 and a picked day give that day at 10:15. With no value, the
        ' picked day starts at midnight.
        m_Value = d
        ShowValue()
        ' This compares against the value just before the pick, not against m_EnterValue. An
        ' accepted pick also becomes the start point for later commits.
        If Not CommitUserValue(OldValue, m_Value) Then SetValue(OldValue) Else m_EnterValue = m_Value
        If m_TextBox.CanFocus Then m_TextBox.Focus()
    End Sub

    Private Sub m_Calendar_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_Calendar.KeyDown
        ' Escape only hides the calendar; the value and the text stay as they were.
        If e.KeyCode = Keys.Escape Then m_DropDown.Hide()
    End Sub

    Private Sub m_DropDown_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles m_DropDown.Deactivate
        m_DropDown.Hide()
    End Sub

    Private Sub m_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_Button.Click
        OpenDropDown()
    End Sub

    Private Sub m_TextBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Click
        ' OpenDropDown still checks ReadOnly, Enabled and the format, so a click on a locked box
        ' opens nothing.
        If m_OpenDropDownStyle <> OpenDropDownStyleEnum.NeverAutoDropDown Then OpenDropDown()
    End Sub

    Private Sub m_TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_TextBox.KeyDown
        Select Case e.KeyCode
            Case Keys.F4
                OpenDropDown()
                e.Handled = True
            Case Keys.Enter
                ' Enter commits without leaving the box, so one visit can commit more than once.
                CommitText()
            Case Keys.Up, Keys.Down
                If m_ShowUpDownButtons AndAlso Not Me.ReadOnly Then
                    ReadTypedText()
                    ' The typed text is read first, so a step starts from what is shown. An empty
                    ' box starts from Now, so the first Up gives the same time tomorrow.
                    Dim d As Date = IIf(m_Value Is Nothing, Now, m_Value)
                    Dim n As Integer = IIf(e.KeyCode = Keys.Up, 1, -1)
                    ' IIf evaluates both AddMinutes and AddDays before it chooses. In ShortTime,
                    ' 9:59 steps Up to 10:00. The stepped value is only shown until Enter or Leave
                    ' commits it.
                    m_Value = IIf(IsTimeFormat, d.AddMinutes(n), d.AddDays(n))
                    ShowValue()
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub m_TextBox_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Enter
        m_EnterValue = m_Value
        m_Editing = True
    End Sub

    Private Sub m_TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.TextChanged
        ' Typing closes the calendar: the typed text is the value, not a day clicked in it later.
        If Not m_SettingText AndAlso m_DropDown IsNot Nothing Then m_DropDown.Hide()
    End Sub

    Private Sub m_TextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Leave
        ' While the calendar is open, committing is left to a pick in it or to a later Leave or
        ' Enter.
        If m_DropDown IsNot Nothing AndAlso m_DropDown.Visible Then Exit Sub
        CommitText()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_DropDown IsNot Nothing Then
            ' The drop-down is a top-level form and not one of Controls, so the base Dispose would
            ' not release it.
            m_DropDown.Dispose()
            m_DropDown = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
