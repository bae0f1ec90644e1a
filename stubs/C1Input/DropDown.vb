' Stand-in for the ComponentOne library C1.Win.C1Input (not available here): a text box with a drop-down button that
' opens a drop-down form under it, and the drop-down form (a borderless WinForms form).
Imports System.ComponentModel

Namespace C1.Win.C1Input

    ''' <summary>A form shown under a drop-down control; CloseDropDown hides it and lets the control raise DropDownClosed.</summary>
    Public Class DropDownForm
        Inherits Form

        Private m_Options As DropDownFormOptionsFlags
        ''' <summary>The control the form is open under.</summary>
        Friend OwnerControl As C1DropDownControl

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            KeyPreview = True
        End Sub

        Public Property Options() As DropDownFormOptionsFlags
            Get
                Return m_Options
            End Get
            Set(ByVal value As DropDownFormOptionsFlags)
                m_Options = value
            End Set
        End Property

        ''' <summary>Closes the drop-down; the owner control raises DropDownClosed.</summary>
        Public Sub CloseDropDown()
            If Not Visible Then Return
            Hide()
            Dim c As C1DropDownControl = OwnerControl
            If c IsNot Nothing Then
                c.DropDownHidden()
                If c.CanFocus Then c.Focus()
            End If
        End Sub

        ''' <summary>Clicking elsewhere closes the drop-down.</summary>
        Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
            MyBase.OnDeactivate(e)
            CloseDropDown()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Escape AndAlso Not e.Handled Then
                e.Handled = True
                CloseDropDown()
            End If
        End Sub

        ''' <summary>A drop-down form is hidden, not closed, so that it keeps its state for the next opening.</summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                CloseDropDown()
            End If
        End Sub
    End Class

    ''' <summary>A text box with a drop-down button (Alt+Down, F4) that opens DropDownForm under it.</summary>
    Public Class C1DropDownControl
        Inherits C1TextBox

        Private ReadOnly m_Button As Button
        Private m_Form As DropDownForm
        Private m_Buttons As DropDownControlButtonFlags = DropDownControlButtonFlags.DropDown

        Public Event DropDownOpened As EventHandler
        Public Event DropDownClosed As DropDownClosedEventHandler

        Public Sub New()
            m_Button = New Button()
            m_Button.FlatStyle = FlatStyle.Flat
            m_Button.FlatAppearance.BorderSize = 0
            m_Button.Dock = DockStyle.Right
            m_Button.Width = 18
            m_Button.TabStop = False
            m_Button.Cursor = Cursors.Default
            AddHandler m_Button.Click, AddressOf ButtonClick
            AddHandler m_Button.Paint, AddressOf ButtonPaint
            Controls.Add(m_Button)
        End Sub

        ''' <summary>The form the button opens.</summary>
        Public Property DropDownForm() As DropDownForm
            Get
                Return m_Form
            End Get
            Set(ByVal value As DropDownForm)
                m_Form = value
            End Set
        End Property

        Public Property VisibleButtons() As DropDownControlButtonFlags
            Get
                Return m_Buttons
            End Get
            Set(ByVal value As DropDownControlButtonFlags)
                m_Buttons = value
                m_Button.Visible = (value And DropDownControlButtonFlags.DropDown) <> 0
            End Set
        End Property

        ''' <summary>The form to open; a date edit supplies its calendar here.</summary>
        Protected Overridable Function GetDropDownForm() As DropDownForm
            Return m_Form
        End Function

        ''' <summary>Draws the button's down arrow.</summary>
        Private Sub ButtonPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim cx As Integer = m_Button.Width \ 2
            Dim cy As Integer = m_Button.Height \ 2
            Dim c As Color = If(m_Button.Enabled, SystemColors.ControlText, SystemColors.GrayText)
            Using b As New SolidBrush(c)
                e.Graphics.FillPolygon(b, New Point() {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)})
            End Using
        End Sub

        Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim f As DropDownForm = GetDropDownForm()
            If f IsNot Nothing AndAlso f.Visible Then
                f.CloseDropDown()
            Else
                OpenDropDown()
            End If
        End Sub

        ''' <summary>Shows the drop-down form under the control (above it when there is no room below).</summary>
        Protected Sub OpenDropDown()
            Dim f As DropDownForm = GetDropDownForm()
            If f Is Nothing OrElse f.Visible OrElse Me.ReadOnly OrElse Not Enabled Then Return
            f.OwnerControl = Me
            Dim pt As Point = PointToScreen(New Point(0, Height))
            Dim area As Rectangle = Screen.FromControl(Me).WorkingArea
            If pt.Y + f.Height > area.Bottom Then pt.Y = PointToScreen(Point.Empty).Y - f.Height
            If pt.X + f.Width > area.Right Then pt.X = Math.Max(area.Left, area.Right - f.Width)
            f.Location = pt
            Dim owner As Form = FindForm()
            If owner IsNot Nothing Then
                f.Show(owner)
            Else
                f.Show()
            End If
            f.Activate()
            OnDropDownOpened(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnDropDownOpened(ByVal e As EventArgs)
            RaiseEvent DropDownOpened(Me, e)
        End Sub

        ''' <summary>Called by the drop-down form after it hid.</summary>
        Friend Overridable Sub DropDownHidden()
            RaiseEvent DropDownClosed(Me, New DropDownClosedEventArgs())
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = (Keys.Alt Or Keys.Down) OrElse keyData = Keys.F4 Then
                OpenDropDown()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Form IsNot Nothing AndAlso m_Form.OwnerControl Is Me Then m_Form.OwnerControl = Nothing
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
