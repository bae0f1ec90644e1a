Imports System.ComponentModel

''' <summary>
''' Captioned colour choice: a swatch and a button that opens the colour dialog. Value is the
''' colour as an ARGB integer; EmptyColorRGB stands for "no colour" and shows an empty swatch.
''' </summary>
Public Class EasyColor
    Inherits EasyInputBase

    Private WithEvents m_Swatch As New System.Windows.Forms.Panel
    Private WithEvents m_Button As New System.Windows.Forms.Button
    ''' <summary>
    ''' This holds the colour as an ARGB integer. A value equal to m_EmptyColorRGB means no colour.
    ''' </summary>
    Private m_Value As Integer

    Public Sub New()
        MyBase.New()
        m_Button.Text = "..."
        m_Button.TabStop = False
        m_Button.FlatStyle = FlatStyle.Flat
        m_Button.FlatAppearance.BorderSize = 0
        Me.Controls.Add(m_Button)
        SetEditor(m_Swatch)
        ' A new control starts as no colour.
        m_Value = m_EmptyColorRGB
        ShowColor()
    End Sub

    <DefaultValue(0)> Public Property EmptyColorRGB() As Integer
        Get
            Return m_EmptyColorRGB
        End Get
        Set(ByVal Value As Integer)
            ' Only the marker changes, not m_Value. A value that now equals the new marker shows
            ' as an empty swatch, and the old empty value shows as a colour.
            m_EmptyColorRGB = Value
            ShowColor()
        End Set
    End Property
    Private m_EmptyColorRGB As Integer = 0

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
            m_Button.Enabled = Not Value
        End Set
    End Property

    Protected Overrides Sub ApplyBorderStyle()
        Select Case BorderStyle
            Case BorderStyleEnum.FixedSingle : m_Swatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Case BorderStyleEnum.Fixed3D : m_Swatch.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Case Else : m_Swatch.BorderStyle = System.Windows.Forms.BorderStyle.None
        End Select
    End Sub

    Private Sub ShowColor()
        If m_Value = m_EmptyColorRGB Then
            m_Swatch.BackColor = SystemColors.Window
        Else
            ' Alpha is forced to 255 so that an integer with a zero alpha byte, such as a plain
            ' RGB value, still paints opaque. The stored value keeps its own alpha.
            m_Swatch.BackColor = System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(m_Value))
        End If
    End Sub

    Protected Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Protected Overrides Sub SetValue(ByVal NewValue As Object)
        ' Null, DBNull and non-numeric input all become no colour. A number outside the Integer
        ' range makes CInt throw.
        If NewValue Is Nothing OrElse IsDBNull(NewValue) OrElse Not IsNumeric(NewValue) Then
            m_Value = m_EmptyColorRGB
        Else
            m_Value = CInt(NewValue)
        End If
        ShowColor()
    End Sub

    Protected Overrides Sub LayoutEditor(ByVal Area As Rectangle)
        ' The button is square, as wide as the area is high but at most 22 pixels, and the swatch
        ' gets the rest, never a negative width. For example, height 30 and width 100 give a
        ' 22-pixel button and a 78-pixel swatch.
        Dim bw As Integer = Math.Min(Area.Height, 22)
        m_Button.SetBounds(Area.Right - bw, Area.Top, bw, Area.Height)
        m_Swatch.SetBounds(Area.Left, Area.Top, Math.Max(0, Area.Width - bw), Area.Height)
    End Sub

    ''' <summary>
    ''' Lets the user choose a colour; the choice becomes the value.
    ''' </summary>
    Private Sub ChooseColor()
        ' This check matters for double-click on the swatch, which still reaches here when the
        ' button is disabled.
        If Me.ReadOnly Then Exit Sub
        Using dlg As New ColorDialog
            dlg.FullOpen = True
            ' When the value is empty, the dialog opens with its own default colour.
            If m_Value <> m_EmptyColorRGB Then dlg.Color = System.Drawing.Color.FromArgb(m_Value)
            If dlg.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                Dim OldValue As Integer = m_Value
                m_Value = dlg.Color.ToArgb
                ShowColor()
                ' The new value is stored and shown before the commit. If the commit is refused,
                ' SetValue puts back the old value and its swatch.
                If Not CommitUserValue(OldValue, m_Value) Then SetValue(OldValue)
            End If
        End Using
    End Sub

    Private Sub m_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_Button.Click
        ChooseColor()
    End Sub

    ''' <summary>
    ''' Double-clicking the swatch opens the same dialog as the button.
    ''' </summary>
    Private Sub m_Swatch_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Swatch.DoubleClick
        ChooseColor()
    End Sub

End Class
