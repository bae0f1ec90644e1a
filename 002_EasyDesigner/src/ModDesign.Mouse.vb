Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Mouse and keyboard handling of the design surfaces (bill, print and navigation designers): a
''' click selects an object (Ctrl adds or removes it), dragging moves the selected objects, a drag
''' over the empty page selects the objects it touches, the arrow keys move and (with Shift) size,
''' Delete removes. The surface form provides Page, Edited, Locked, ActiveContainer,
''' SelectionChanged and DeleteSelected, and the undo lists used by AddUnDoProcess.
''' </summary>
Partial Module ModDesign

    Private LassoLine As SelLine
    Private LassoStart As Point

    ''' <summary>
    ''' Makes Obj a design object: it and the controls it is made of select and drag it. Design
    ''' containers keep their own content as separate objects.
    ''' </summary>
    Public Sub AttachDesignObject(ByVal Obj As Control)
        AttachMouse(Obj)
        If TypeOf Obj Is System.Windows.Forms.TabControl Then
            For Each tp As Control In Obj.Controls
                AttachMouse(tp)
            Next
        ElseIf TypeOf Obj Is System.Windows.Forms.SplitContainer Then
            AttachMouse(CType(Obj, SplitContainer).Panel1)
            AttachMouse(CType(Obj, SplitContainer).Panel2)
        ElseIf Not IsDesignContainer(Obj) Then
            AttachInner(Obj)
        End If
        AddLabelDoubleClickHandler(Obj)
    End Sub

    Private Sub AttachInner(ByVal Parent As Control)
        For Each c As Control In Parent.Controls
            AttachMouse(c)
            AttachInner(c)
        Next
    End Sub

    Private Sub AttachMouse(ByVal c As Control)
        AddHandler c.MouseDown, AddressOf DesignObject_MouseDown
        AddHandler c.MouseMove, AddressOf DesignObject_MouseMove
        AddHandler c.MouseUp, AddressOf DesignObject_MouseUp
    End Sub

    ''' <summary>
    ''' The empty page starts an area selection.
    ''' </summary>
    Public Sub AttachPage(ByVal Page As Control)
        AddHandler Page.MouseDown, AddressOf Page_MouseDown
        AddHandler Page.MouseMove, AddressOf Page_MouseMove
        AddHandler Page.MouseUp, AddressOf Page_MouseUp
    End Sub

    ''' <summary>
    ''' Controls that hold design objects: the page, panels, group boxes, tab pages and split panels.
    ''' </summary>
    Public Function IsDesignContainer(ByVal c As Object) As Boolean
        Return TypeOf c Is Easy.Win.Input.Panel OrElse TypeOf c Is Easy.Win.Input.GroupBox OrElse _
            TypeOf c Is TabPage OrElse TypeOf c Is SplitterPanel
    End Function

    ''' <summary>
    ''' The design object a control belongs to: the control itself when it sits in a design
    ''' container, else its nearest such ancestor; a tab page or split panel stands for its tab or
    ''' split control. Nothing for the page itself.
    ''' </summary>
    Public Function FindDesignObject(ByVal c As Control) As Control
        Dim f As Object = c.FindForm
        If f Is Nothing Then Return Nothing
        If c Is f.Page Then Return Nothing
        If TypeOf c Is TabPage OrElse TypeOf c Is SplitterPanel Then Return c.Parent
        Do While c.Parent IsNot Nothing AndAlso Not IsDesignContainer(c.Parent)
            c = c.Parent
        Loop
        If c.Parent Is Nothing Then Return Nothing
        Return c
    End Function

    Public Sub DesignObject_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left AndAlso e.Button <> MouseButtons.Right Then Exit Sub
        Dim Obj As Control = FindDesignObject(sender)
        If Obj Is Nothing Then Exit Sub
        Dim f As Object = Obj.FindForm
        Dim Page As Object = f.Page
        If txtEditor IsNot Nothing Then EditorEndEdit()
        If Control.ModifierKeys And Keys.Control Then
            If Obj.Tag Is Nothing Then
                SelObj(Obj)
                Obj.Tag.Main = True
            Else
                Dim WasMain As Boolean = Obj.Tag.Main
                DisSelObj(Obj)
                If WasMain AndAlso GetSelCount(Page) > 0 Then GetSelObj(Page, False).Tag.Main = True
            End If
        Else
            If Obj.Tag Is Nothing Then
                DisSelAllObj(Page)
                SelObj(Obj)
            End If
            Obj.Tag.Main = True
        End If
        ' New objects go into the container clicked, or beside the object clicked.
        If IsDesignContainer(Obj) Then
            f.ActiveContainer = Obj
        ElseIf TypeOf Obj Is System.Windows.Forms.TabControl AndAlso CType(Obj, System.Windows.Forms.TabControl).SelectedTab IsNot Nothing Then
            f.ActiveContainer = CType(Obj, System.Windows.Forms.TabControl).SelectedTab
        ElseIf TypeOf Obj Is SplitContainer Then
            f.ActiveContainer = IIf(TypeOf sender Is SplitterPanel, sender, CType(Obj, SplitContainer).Panel1)
        Else
            f.ActiveContainer = Obj.Parent
        End If
        f.SelectionChanged()
        StarX = Cursor.Position.X
        StarY = Cursor.Position.Y
        IsMouseMove = False
        _MouseDowned = (e.Button = MouseButtons.Left) AndAlso Not f.Locked
    End Sub

    Public Sub DesignObject_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not _MouseDowned OrElse e.Button <> MouseButtons.Left Then Exit Sub
        Dim Obj As Control = FindDesignObject(sender)
        If Obj Is Nothing Then Exit Sub
        Dim f As Object = Obj.FindForm
        Dim dx As Integer = Cursor.Position.X - StarX
        Dim dy As Integer = Cursor.Position.Y - StarY
        If Not IsMouseMove Then
            If Math.Abs(dx) < 3 AndAlso Math.Abs(dy) < 3 Then Exit Sub
            IsMouseMove = True
            AddUnDoProcess(f, "Move", GetProcessObjInfos(GetSelObjs(f.Page)))
        End If
        If dx <> 0 OrElse dy <> 0 Then
            MoveSelectedObject(f.Page, dx, dy)
            StarX += dx
            StarY += dy
        End If
    End Sub

    Public Sub DesignObject_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If _MouseDowned AndAlso IsMouseMove Then
            Dim Obj As Control = FindDesignObject(sender)
            If Obj IsNot Nothing Then
                Dim f As Object = Obj.FindForm
                f.Edited = True
                f.SelectionChanged()
            End If
        End If
        _MouseDowned = False
        IsMouseMove = False
    End Sub

    Private Sub Page_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim Page As Control = sender
        If txtEditor IsNot Nothing Then EditorEndEdit()
        If Not (Control.ModifierKeys And Keys.Control) Then DisSelAllObj(Page)
        Dim f As Object = Page.FindForm
        f.ActiveContainer = Page
        f.SelectionChanged()
        LassoStart = e.Location
        LassoLine = New SelLine
        LassoLine.SetCorners(LassoStart, LassoStart)
        Page.Controls.Add(LassoLine)
        LassoLine.BringToFront()
    End Sub

    Private Sub Page_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If LassoLine IsNot Nothing AndAlso e.Button = MouseButtons.Left Then
            LassoLine.SetCorners(LassoStart, e.Location)
        End If
    End Sub

    Private Sub Page_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If LassoLine Is Nothing Then Exit Sub
        Dim Page As Control = sender
        Dim SelRectangle As Rectangle = Page.RectangleToScreen(LassoLine.Bounds)
        Page.Controls.Remove(LassoLine)
        LassoLine.Dispose()
        LassoLine = Nothing
        If SelRectangle.Width < 3 AndAlso SelRectangle.Height < 3 Then Exit Sub
        Dim First As Object = Nothing
        For Each c As Control In Page.Controls
            If TypeOf c Is Selector OrElse TypeOf c Is SelLine Then Continue For
            If c.Tag Is Nothing AndAlso ObjectInSelRectangle(SelRectangle, c) Then
                SelObj(c)
                If First Is Nothing Then First = c
            End If
        Next
        If First IsNot Nothing AndAlso GetSelObj(Page, True) Is Nothing Then First.Tag.Main = True
        CObj(Page.FindForm).SelectionChanged()
    End Sub

    ''' <summary>
    ''' Arrow keys move the selected objects (Ctrl: by one pixel), Shift+arrows size them, Delete
    ''' deletes them; each change is one undo step. Returns True when the key was used.
    ''' </summary>
    Public Function DesignKeyDown(ByVal Form As Object, ByVal e As KeyEventArgs) As Boolean
        If txtEditor IsNot Nothing Then Return False
        Dim Page As Object = Form.Page
        If GetSelCount(Page) = 0 Then Return False
        Select Case e.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                If Form.Locked Then Return True
                AddUnDoProcess(Form, IIf(e.Shift, "Resize", "Move"), GetProcessObjInfos(GetSelObjs(Page)))
                ProcessKeyDown(Page, e)
                Form.Edited = True
                Form.SelectionChanged()
                Return True
            Case Keys.Delete
                Form.DeleteSelected()
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Shows an object a check stopped at: selects it (a grid column selects its grid), brings its
    ''' tab pages to the front, scrolls it into view and shows it in the property window.
    ''' </summary>
    Public Sub LocateObject(ByVal Page As Object, ByVal Obj As Object)
        Dim ctl As Control
        If TypeOf Obj Is Easy.Win.EasyGrid.Column Then
            ctl = CType(Obj, Easy.Win.EasyGrid.Column).Parent
        Else
            ctl = Obj
        End If
        If ctl Is Nothing Then Exit Sub
        Dim p As Control = ctl.Parent
        Do While p IsNot Nothing AndAlso p IsNot Page
            If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is System.Windows.Forms.TabControl Then
                CType(p.Parent, System.Windows.Forms.TabControl).SelectedTab = p
            End If
            p = p.Parent
        Loop
        DisSelAllObj(Page)
        SelObj(ctl)
        ctl.Tag.Main = True
        Try
            Page.ScrollControlIntoView(ctl)
        Catch ex As Exception
        End Try
        Dim f As Object = ctl.FindForm
        f.SelectionChanged(Obj)
    End Sub

End Module
