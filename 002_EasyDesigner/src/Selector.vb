Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The frame a design surface puts around a selected object (ModDesign.SelObj): a control in the
''' object's parent, 6 pixels larger on every side, of which only the 6-pixel ring is shown. Moving
''' or resizing the frame (ModDesign.MoveSelectedObject/ResizeSelectedObject, the mouse) moves or
''' resizes the bound object with it. Main marks the object the property window shows; Locked
''' stops the mouse from moving or sizing it.
''' </summary>
Public Class Selector
    Inherits System.Windows.Forms.Control

    Public Const Border As Integer = 6
    Private m_BindingObject As Object
    Private m_Main As Boolean
    Private m_Locked As Boolean
    Private m_Sizing As Boolean
    Private m_SizeDirection As Integer  '1 右边, 2 下边, 3 右下角
    Private m_StartPos As Point

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        Me.BackColor = Color.White
    End Sub

    Public Property BindingObject() As Object
        Get
            Return m_BindingObject
        End Get
        Set(ByVal Value As Object)
            m_BindingObject = Value
            If Value IsNot Nothing Then
                Me.SetBounds(Value.Left - Border, Value.Top - Border, Value.Width + Border * 2, Value.Height + Border * 2)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The main selection (solid handles); setting it clears Main on the other frames of the same
    ''' parent, so one object stays main.
    ''' </summary>
    Public Property Main() As Boolean
        Get
            Return m_Main
        End Get
        Set(ByVal Value As Boolean)
            m_Main = Value
            If Value Then
                Dim page As Object = GetPage()
                If page IsNot Nothing Then
                    For Each o As Object In ModDesign.GetControls(page)
                        If o IsNot m_BindingObject AndAlso TypeOf o.Tag Is Selector Then
                            o.Tag.SetMainOnly(False)
                        End If
                    Next
                End If
            End If
            Me.Invalidate()
        End Set
    End Property

    Public Sub SetMainOnly(ByVal Value As Boolean)
        m_Main = Value
        Me.Invalidate()
    End Sub

    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal Value As Boolean)
            m_Locked = Value
            Me.Cursor = IIf(Value, Cursors.Default, Cursors.SizeAll)
            Me.Invalidate()
        End Set
    End Property

    Private Function GetPage() As Object
        Dim f As Object = Me.FindForm
        If f Is Nothing Then Return Nothing
        Try
            Return f.Page
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        PlaceBehindObject()
    End Sub

    ''' <summary>
    ''' The frame lies right behind its object, so that where the ring is not cut out (Mono keeps
    ''' child controls rectangular) the object stays visible and takes the mouse itself.
    ''' </summary>
    Friend Sub PlaceBehindObject()
        If Me.Parent Is Nothing OrElse m_BindingObject Is Nothing OrElse Not TypeOf m_BindingObject Is Control Then Exit Sub
        Dim Obj As Control = m_BindingObject
        If Obj.Parent IsNot Me.Parent Then Exit Sub
        Dim ObjIndex As Integer = Parent.Controls.GetChildIndex(Obj)
        Parent.Controls.SetChildIndex(Me, IIf(Parent.Controls.GetChildIndex(Me) < ObjIndex, ObjIndex, ObjIndex + 1))
    End Sub

    ''' <summary>
    ''' Only the ring around the object belongs to the frame, so the object stays visible and
    ''' clickable inside it.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        If Me.Width > Border * 2 AndAlso Me.Height > Border * 2 Then
            Dim r As New Region(New Rectangle(0, 0, Me.Width, Me.Height))
            r.Exclude(New Rectangle(Border, Border, Me.Width - Border * 2, Me.Height - Border * 2))
            Me.Region = r
        End If
        If m_BindingObject IsNot Nothing Then
            m_BindingObject.Width = Me.Width - Border * 2
            m_BindingObject.Height = Me.Height - Border * 2
        End If
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnLocationChanged(ByVal e As EventArgs)
        MyBase.OnLocationChanged(e)
        If m_BindingObject IsNot Nothing Then
            m_BindingObject.Left = Me.Left + Border
            m_BindingObject.Top = Me.Top + Border
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Using pen As New Pen(Color.Gray)
            pen.DashStyle = Drawing2D.DashStyle.Dot
            g.DrawRectangle(pen, Border \ 2, Border \ 2, Me.Width - Border - 1, Me.Height - Border - 1)
        End Using
        For Each p As Point In HandlePoints()
            Dim rc As New Rectangle(p.X, p.Y, Border - 1, Border - 1)
            If m_Main Then
                g.FillRectangle(IIf(m_Locked, Brushes.Gray, Brushes.Black), rc)
            Else
                g.FillRectangle(Brushes.White, rc)
                g.DrawRectangle(IIf(m_Locked, Pens.Gray, Pens.Black), rc)
            End If
        Next
    End Sub

    Private Function HandlePoints() As Point()
        Dim w As Integer = Me.Width - Border, h As Integer = Me.Height - Border
        Return New Point() {New Point(0, 0), New Point(w \ 2, 0), New Point(w, 0), New Point(0, h \ 2), _
                            New Point(w, h \ 2), New Point(0, h), New Point(w \ 2, h), New Point(w, h)}
    End Function

    ''' <summary>
    ''' The right, bottom and bottom-right handles size the selected objects; the rest of the ring
    ''' drags them like the objects themselves.
    ''' </summary>
    Private Function SizeDirectionAt(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim r As Boolean = x >= Me.Width - Border
        Dim b As Boolean = y >= Me.Height - Border
        If r AndAlso b Then Return 3
        If r AndAlso Math.Abs(y - Me.Height \ 2) <= Border Then Return 1
        If b AndAlso Math.Abs(x - Me.Width \ 2) <= Border Then Return 2
        Return 0
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then Exit Sub
        m_SizeDirection = SizeDirectionAt(e.X, e.Y)
        If m_SizeDirection > 0 AndAlso Not m_Locked Then
            m_Sizing = True
            m_StartPos = Cursor.Position
            Dim page As Object = GetPage()
            If page IsNot Nothing Then ModDesign.AddUnDoProcess(Me.FindForm, "Resize", ModDesign.GetProcessObjInfos(ModDesign.GetSelObjs(page)))
        ElseIf m_BindingObject IsNot Nothing Then
            ModDesign.DesignObject_MouseDown(m_BindingObject, e)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If m_Sizing Then
            Dim p As Point = Cursor.Position
            Dim dx As Integer = IIf(m_SizeDirection = 2, 0, p.X - m_StartPos.X)
            Dim dy As Integer = IIf(m_SizeDirection = 1, 0, p.Y - m_StartPos.Y)
            If dx <> 0 OrElse dy <> 0 Then
                ModDesign.ResizeSelectedObject(GetPage(), dx, dy)
                m_StartPos = p
            End If
        ElseIf e.Button = MouseButtons.None Then
            Select Case SizeDirectionAt(e.X, e.Y)
                Case 1
                    Me.Cursor = IIf(m_Locked, Cursors.Default, Cursors.SizeWE)
                Case 2
                    Me.Cursor = IIf(m_Locked, Cursors.Default, Cursors.SizeNS)
                Case 3
                    Me.Cursor = IIf(m_Locked, Cursors.Default, Cursors.SizeNWSE)
                Case Else
                    Me.Cursor = IIf(m_Locked, Cursors.Default, Cursors.SizeAll)
            End Select
        Else
            ModDesign.DesignObject_MouseMove(m_BindingObject, e)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If m_Sizing Then
            m_Sizing = False
            Dim f As Object = Me.FindForm
            If f IsNot Nothing Then
                f.Edited = True
                f.SelectionChanged()
            End If
        Else
            ModDesign.DesignObject_MouseUp(m_BindingObject, e)
        End If
    End Sub

End Class
