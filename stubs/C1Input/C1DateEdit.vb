' Stand-in for the ComponentOne library C1.Win.C1Input (not available here): a date box that shows its Value in
' the short date or a custom format and opens a calendar (WinForms MonthCalendar) under it.
Imports System.ComponentModel
Imports System.Globalization

Namespace C1.Win.C1Input

    ''' <summary>Holds a date (or DBNull when empty) and shows it as FormatType/CustomFormat/Culture say.</summary>
    Public Class C1DateEdit
        Inherits C1DropDownControl

        Private m_Value As Object = DBNull.Value
        Private m_FormatType As FormatTypeEnum = FormatTypeEnum.DefaultFormat
        Private m_CustomFormat As String = ""
        Private m_Culture As Integer
        Private m_Calendar As CalendarForm

        Public Overrides Property Value() As Object
            Get
                Return m_Value
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso CStr(value).Trim() = "") Then
                    m_Value = DBNull.Value
                ElseIf TypeOf value Is Date Then
                    m_Value = value
                Else
                    m_Value = CDate(value)
                End If
                ShowValue()
            End Set
        End Property

        Public Property FormatType() As FormatTypeEnum
            Get
                Return m_FormatType
            End Get
            Set(ByVal value As FormatTypeEnum)
                m_FormatType = value
                ShowValue()
            End Set
        End Property

        ''' <summary>A .NET date format string, used when FormatType is CustomFormat.</summary>
        Public Property CustomFormat() As String
            Get
                Return m_CustomFormat
            End Get
            Set(ByVal value As String)
                m_CustomFormat = If(value, "")
                ShowValue()
            End Set
        End Property

        ''' <summary>Culture (LCID) of the shown text; 0 is the current culture.</summary>
        Public Property Culture() As Integer
            Get
                Return m_Culture
            End Get
            Set(ByVal value As Integer)
                m_Culture = value
                ShowValue()
            End Set
        End Property

        Private Function CultureInUse() As CultureInfo
            If m_Culture = 0 Then Return CultureInfo.CurrentCulture
            Try
                Return CultureInfo.GetCultureInfo(m_Culture)
            Catch ex As ArgumentException
                ' A culture this machine lacks: its language's neutral form, else English.
                Return CultureInfo.GetCultureInfo("en")
            End Try
        End Function

        Private Function FormatString() As String
            If m_FormatType = FormatTypeEnum.CustomFormat AndAlso m_CustomFormat <> "" Then Return m_CustomFormat
            Return "d"
        End Function

        Private Sub ShowValue()
            If IsDBNull(m_Value) Then
                SetText("")
            Else
                SetText(CDate(m_Value).ToString(FormatString(), CultureInUse()))
            End If
        End Sub

        ''' <summary>Typed text becomes the value when it reads as a date (empty text: no date).</summary>
        Protected Overrides Sub OnTextTyped()
            Dim d As Date
            If Text.Trim() = "" Then
                m_Value = DBNull.Value
            ElseIf Date.TryParseExact(Text, FormatString(), CultureInUse(), DateTimeStyles.AllowWhiteSpaces, d) _
                OrElse Date.TryParse(Text, CultureInUse(), DateTimeStyles.AllowWhiteSpaces, d) Then
                m_Value = d
            Else
                Return
            End If
            OnValueChanged(EventArgs.Empty)
        End Sub

        ''' <summary>On leaving, the text shows the value again in its format.</summary>
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            MyBase.OnLeave(e)
            ShowValue()
        End Sub

        Protected Overrides Function GetDropDownForm() As DropDownForm
            If DropDownForm IsNot Nothing Then Return DropDownForm
            If m_Calendar Is Nothing Then m_Calendar = New CalendarForm()
            m_Calendar.Calendar.SetDate(If(IsDBNull(m_Value), Date.Today, CDate(m_Value)))
            Return m_Calendar
        End Function

        ''' <summary>After the calendar closed with a pick, the picked day becomes the value (its time kept).</summary>
        Friend Overrides Sub DropDownHidden()
            If m_Calendar IsNot Nothing AndAlso m_Calendar.Picked Then
                m_Calendar.Picked = False
                Dim day As Date = m_Calendar.Calendar.SelectionStart.Date
                If Not IsDBNull(m_Value) Then day = day.Add(CDate(m_Value).TimeOfDay)
                Value = day
            End If
            MyBase.DropDownHidden()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Calendar IsNot Nothing Then
                m_Calendar.Dispose()
                m_Calendar = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The drop-down of a date edit: a month calendar; a click on a day picks it and closes.</summary>
        Private Class CalendarForm
            Inherits DropDownForm

            Friend ReadOnly Calendar As New MonthCalendar()
            Friend Picked As Boolean

            Public Sub New()
                Calendar.MaxSelectionCount = 1
                ' Mono draws no days in its cells in the 8.25pt default font; 8pt lines fit them.
                Calendar.Font = New Font(Calendar.Font.FontFamily, 8)
                Calendar.Location = Point.Empty
                Controls.Add(Calendar)
                ClientSize = Calendar.Size
                AddHandler Calendar.DateSelected, AddressOf DateSelected
            End Sub

            Private Sub DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs)
                Picked = True
                CloseDropDown()
            End Sub

            Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
                If e.KeyCode = Keys.Enter Then
                    e.Handled = True
                    Picked = True
                    CloseDropDown()
                    Return
                End If
                MyBase.OnKeyDown(e)
            End Sub
        End Class
    End Class

End Namespace
