Partial Public Class frmImageMgr

    ''' <summary>
    ''' With a drawing tool chosen, a press starts a shape at the pointer (sl, the fixed corner) and
    ''' first puts a finished text box into the shapes; without one it starts moving the picture.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        CommitText()
        If Me.DrawType > 0 AndAlso (Me.cmdDrawRect.Checked OrElse Me.cmdDrawEllipse.Checked OrElse Me.cmdDrawText.Checked OrElse Me.cmdDrawArrow.Checked OrElse Me.cmdDrawLine.Checked) Then
            Me.Pen = New Drawing.Pen(Me.lblColor.BackColor, IIf(Me.cmdPenWidth3.Checked, 3, IIf(Me.cmdPenWidth2.Checked, 2, 1)))
            Me.sl = e.Location
            Me.cl = e.Location
            Me.points = New System.Drawing.Drawing2D.GraphicsPath
            Me.points.StartFigure()
            Me.drawing = True
        Else
            Me.BeginMove = True
            Me.StartX = e.X
            Me.StartY = e.Y
        End If
    End Sub

    ''' <summary>
    ''' Releasing the button ends the shape and keeps it in g, which Paint draws and OK burns into
    ''' the picture; a text tool shows the text box over the dragged area instead.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.BeginMove = False
        If Not Me.drawing Then Exit Sub
        Me.drawing = False
        Me.cl = e.Location
        Dim rec As New Rectangle(Math.Min(sl.X, cl.X), Math.Min(sl.Y, cl.Y), Math.Abs(cl.X - sl.X), Math.Abs(cl.Y - sl.Y))
        Dim u As New gUnit
        u.type = Me.DrawType
        u.pen = Me.Pen
        u.rec = rec
        Select Case Me.DrawType
            Case gType.StringDraw
                Me.txtBox.Bounds = New Rectangle(rec.Location, New Size(Math.Max(rec.Width, 60), Math.Max(rec.Height, 24)))
                Me.txtBox.Text = ""
                Me.txtBox.Visible = True
                Me.txtBox.BringToFront()
                Me.txtBox.Focus()
                Me.PictureBox1.Refresh()
                Exit Sub
            Case gType.Line
                u.p1 = Me.sl
                u.p2 = Me.cl
            Case gType.xPATH
                u.points = Me.points
        End Select
        Me.g.Add(u)
        Me.PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' The text typed in the text box becomes a text shape where the box stands.
    ''' </summary>
    Private Sub CommitText()
        If Not Me.txtBox.Visible Then Exit Sub
        If Me.txtBox.Text <> "" Then
            Dim u As New gUnit
            u.type = gType.StringDraw
            u.pen = New Drawing.Pen(Me.txtBox.ForeColor)
            u.DrawString = Me.txtBox.Text
            u.DrawFont = Me.txtBox.Font
            u.rec = Me.txtBox.Bounds
            Me.g.Add(u)
        End If
        Me.txtBox.Visible = False
        Me.txtBox.Text = ""
        Me.PictureBox1.Refresh()
    End Sub
End Class
