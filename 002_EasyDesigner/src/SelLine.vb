Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The dotted rectangle a design surface shows while the mouse drags a selection area over its
''' page; ModDesign.GetControls leaves it out, so it is never a design object.
''' </summary>
Public Class SelLine
    Inherits System.Windows.Forms.Control

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        Me.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Shows the rectangle spanned by two points of the parent's client area.
    ''' </summary>
    Public Sub SetCorners(ByVal p1 As Point, ByVal p2 As Point)
        Me.SetBounds(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Abs(p1.X - p2.X) + 1, Math.Abs(p1.Y - p2.Y) + 1)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        If Me.Width > 2 AndAlso Me.Height > 2 Then
            Dim r As New Region(New Rectangle(0, 0, Me.Width, Me.Height))
            r.Exclude(New Rectangle(1, 1, Me.Width - 2, Me.Height - 2))
            Me.Region = r
        Else
            Me.Region = Nothing
        End If
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using pen As New Pen(Color.Black)
            pen.DashStyle = Drawing2D.DashStyle.Dot
            e.Graphics.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
    End Sub

End Class
