' Supports a form-design surface: it moves and resizes selected controls from the keyboard, marks
' controls as selected, flattens nested containers into one list, and finds containers by name. A
' control counts as selected when its Tag holds a Selector, and that Selector is added to the same
' parent as the control. GetControls walks the whole container tree on every call, and the
' counting and lookup functions build on it. One selected control can carry a Main flag on its
' Selector, and SelAllObj sets that flag when no control has it.
Imports Easy.Win.Input.PropsDialog.ItemCollectionEditor
Imports System.Windows.Forms
Imports System.Resources
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Module ModDesign
    Public CtrlKeyDown As Boolean
    Public ProcessObjInfos As objInfoCollection
    Public Const MaxUnDoCount As Integer = 50
    ''' <summary>
    ''' Step in pixels for arrow-key moves and resizes when Control is not held; with Control held
    ''' the step is 1.
    ''' </summary>
    Public Const offSet As Integer = 5
    Public txtEditor As TextBox
    Public PropForm As Object
    Private StarX As Single
    Private StarY As Single
    Private IsMouseMove As Boolean
    Public CopyObjInfos As objInfoCollection
    Private _MouseDowned As Boolean
    Public Const Space As Integer = 10

    ''' <summary>
    ''' Shift chooses resize over move, and Control chooses a 1-pixel step over offSet. For example,
    ''' Shift+Right widens the selection by 5, while Ctrl+Shift+Right widens it by 1. Keys other
    ''' than the four arrows do nothing.
    ''' </summary>
    Sub ProcessKeyDown(ByVal Page As Easy.Win.Input.Panel, ByVal e As KeyEventArgs)
        If e.Shift Then
            If e.Control Then
                Select Case e.KeyCode
                    Case Keys.Left
                        ResizeSelectedObject(Page, -1, 0)
                    Case Keys.Right
                        ResizeSelectedObject(Page, 1, 0)
                    Case Keys.Up
                        ResizeSelectedObject(Page, 0, -1)
                    Case Keys.Down
                        ResizeSelectedObject(Page, 0, 1)
                End Select
            Else
                Select Case e.KeyCode
                    Case Keys.Left
                        ResizeSelectedObject(Page, -offSet, 0)
                    Case Keys.Right
                        ResizeSelectedObject(Page, offSet, 0)
                    Case Keys.Up
                        ResizeSelectedObject(Page, 0, -offSet)
                    Case Keys.Down
                        ResizeSelectedObject(Page, 0, offSet)
                End Select
            End If
            ' Runs only after a resize, not after a move. It is late-bound, so the form must
            ' expose Page and ScrollPosition members.
            Dim f As Object = Page.FindForm
            f.Page.AutoScrollPosition = f.ScrollPosition
        Else
            If e.Control Then
                Select Case e.KeyCode
                    Case Keys.Left
                        MoveSelectedObject(Page, -1, 0)
                    Case Keys.Right
                        MoveSelectedObject(Page, 1, 0)
                    Case Keys.Up
                        MoveSelectedObject(Page, 0, -1)
                    Case Keys.Down
                        MoveSelectedObject(Page, 0, 1)
                End Select
            Else
                Select Case e.KeyCode
                    Case Keys.Left
                        MoveSelectedObject(Page, -offSet, 0)
                    Case Keys.Right
                        MoveSelectedObject(Page, offSet, 0)
                    Case Keys.Up
                        MoveSelectedObject(Page, 0, -offSet)
                    Case Keys.Down
                        MoveSelectedObject(Page, 0, offSet)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing if Tag is already set, so repeated calls never stack Selectors. The Selector
    ''' takes its Locked state from the hosting form and is placed in the object's parent, beside
    ''' the object.
    ''' </summary>
    Sub SelObj(ByVal Obj)
        If Obj.tag Is Nothing Then
            Dim sel As New Selector
            sel.BindingObject = Obj
            sel.Locked = Obj.FindForm.Locked
            Obj.Tag = sel
            Obj.Parent.Controls.Add(sel)
            Obj.Select()
        End If
    End Sub

    Function GetControls(ByVal Container) As Collection
        Dim c As Collection
        c = New Collection
        InsertControls(c, Container)
        GetControls = c
    End Function
    ''' <summary>
    ''' Recurses depth-first through the tree. TabControls, GroupBoxes, Panels and SplitContainers
    ''' are listed themselves, while tab pages and C1DockingTabPages contribute only their children.
    ''' SelLine controls are left out, but Selector controls are not filtered here.
    ''' </summary>
    Private Sub InsertControls(ByVal Controls As Collection, ByVal Container As Object)
        Dim ctrl
        For Each ctrl In Container.Controls
            If TypeOf ctrl Is TabControl Then
                Controls.Add(ctrl)
                For Each tp As TabPage In ctrl.TabPages
                    InsertControls(Controls, tp)
                Next
            ElseIf TypeOf ctrl Is C1.Win.C1Command.C1DockingTabPage Then
                InsertControls(Controls, ctrl)
            ElseIf TypeOf ctrl Is Easy.Win.Input.GroupBox OrElse TypeOf ctrl Is Easy.Win.Input.Panel Then
                Controls.Add(ctrl)
                InsertControls(Controls, ctrl)
            ElseIf TypeOf ctrl Is Easy.Win.Input.SplitContainer Then
                Controls.Add(ctrl)
                ' Gives the split panels the names "<name>.1" and "<name>.2". GetContainer relies
                ' on these names to find a panel, so it only matches them after this walk has run.
                ctrl.Panel1.Name = ctrl.Name & ".1"
                ctrl.Panel2.Name = ctrl.Name & ".2"
                InsertControls(Controls, ctrl.Panel1)
                InsertControls(Controls, ctrl.Panel2)
            ElseIf TypeOf ctrl Is SelLine Then

            Else
                Controls.Add(ctrl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one "Name;Text" entry per page, joined by tab characters. For example, pages
    ''' p1/General and p2/Detail give "p1;General" + tab + "p2;Detail". With no pages, ts is never
    ''' assigned and the function returns Nothing.
    ''' </summary>
    Function GetTabPagesStr(ByVal TabControl As TabControl) As String
        Dim i As Integer
        Dim ts As String
        For i = 0 To TabControl.TabPages.Count - 1
            ts = ts & IIf(ts <> "", chr(9), "") & TabControl.TabPages(i).Name + ";" + TabControl.TabPages(i).Text
        Next
        Return ts
    End Function

    ''' <summary>
    ''' Searches depth-first and returns the first match, or Nothing if no container has that name.
    ''' </summary>
    Function GetContainer(ByVal Container As Object, ByVal Name As String)
        Dim Ctrl
        For Each ctrl In Container.Controls
            If TypeOf ctrl Is TabControl Then
                Dim i As Integer
                ' The TabControl name is compared without regard to case and resolves to its first
                ' page, or to the form's Page when it has no pages. Tab page names below are
                ' compared with case.
                If LCase(ctrl.Name) = LCase(Name) Then
                    If ctrl.TabPages.Count > 0 Then
                        Return ctrl.TabPages(0)
                    Else
                        Return Container.FindForm.Page
                    End If
                End If
                For i = 0 To ctrl.TabPages.Count - 1
                    If ctrl.TabPages(i).Name = Name Then
                        Return ctrl.TabPages(i)
                    Else
                        Dim con = GetContainer(ctrl.TabPages(i), Name)
                        If con IsNot Nothing Then
                            Return con
                        End If
                    End If
                Next
            ElseIf TypeOf ctrl Is Easy.Win.Input.GroupBox OrElse TypeOf ctrl Is Easy.Win.Input.Panel Then
                If ctrl.Name = Name Then
                    Return ctrl
                Else
                    Dim con As Object
                    con = GetContainer(ctrl, Name)
                    If con IsNot Nothing Then
                        Return con
                    End If
                End If
            ElseIf TypeOf ctrl Is SplitContainer Then
                If ctrl.Name = Name Then
                    Return ctrl
                Else
                    If ctrl.Panel1.Name = Name Then
                        Return ctrl.Panel1
                    Else
                        Dim con As Object
                        con = GetContainer(ctrl.Panel1, Name)
                        If con IsNot Nothing Then
                            Return con
                        End If
                        If ctrl.Panel2.Name = Name Then
                            Return ctrl.Panel2
                        Else
                            con = GetContainer(ctrl.Panel2, Name)
                            If con IsNot Nothing Then
                                Return con
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Layout is suspended while Selectors are added so that many insertions trigger only one
    ''' relayout. Controls whose type is SelLine or Selector are skipped by type name, and controls
    ''' that are already selected are left alone.
    ''' </summary>
    Function SelAllObj(ByVal Container) As Integer
        Container.SuspendLayout()
        Dim Obj
        For Each Obj In GetControls(Container)
            If Obj IsNot Nothing AndAlso (Not Obj.GetType.Name = "SelLine" And Not Obj.GetType.Name = "Selector") AndAlso Obj.tag Is Nothing Then
                SelObj(Obj)
            End If
        Next
        Dim i As Short = GetSelCount(Container)
        ' Ensures exactly one main selection exists when none was marked, choosing the first
        ' selected control in GetControls order.
        If i > 0 AndAlso GetSelObj(Container, True) Is Nothing Then
            Obj = GetSelObj(Container, False)
            Obj.tag.main = True
        End If
        Container.ResumeLayout()
        SelAllObj = i
    End Function

    ''' <summary>
    ''' The Selector is detached from the parent first and Tag is cleared before disposal, so later
    ''' Tag checks treat the control as unselected.
    ''' </summary>
    Sub DisSelObj(ByVal Obj)
        If Obj.Tag Is Nothing = False Then
            Dim sel As Object = Obj.Tag
            Obj.Parent.Controls.Remove(sel)
            Obj.Tag = Nothing
            sel.Dispose()
        End If
    End Sub

    Sub DisSelAllObj(ByVal Container)
        Dim Obj
        For Each Obj In GetControls(Container)
            If Obj IsNot Nothing Then
                DisSelObj(Obj)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The implicit return variable starts at 0, so an empty or unselected tree returns 0.
    ''' </summary>
    Function GetSelCount(ByVal Container) As Integer
        Dim Obj
        For Each Obj In GetControls(Container)
            If Obj.Tag Is Nothing = False Then
                GetSelCount += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' With MainSel False, returns the first selected control in tree order. With MainSel True, the
    ''' loop does not stop early, so the last control whose Selector has Main set wins. Returns
    ''' Nothing when nothing matches.
    ''' </summary>
    Function GetSelObj(ByVal Container As Object, ByVal MainSel As Boolean)
        Dim Obj
        For Each Obj In GetControls(Container)
            If Obj.tag Is Nothing = False Then
                If MainSel Then
                    If Obj.tag.Main Then
                        GetSelObj = Obj
                    End If
                Else
                    GetSelObj = Obj
                End If
                If Not MainSel Then
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Hidden controls fall through and return the default False. The control's client area is
    ''' converted to screen coordinates, so SelRectangle must also be given in screen coordinates.
    ''' </summary>
    Function ObjectInSelRectangle(ByVal SelRectangle As Rectangle, ByVal Obj As Object) As Boolean
        If Obj.Visible Then
            Return SelRectangle.IntersectsWith(Obj.RectangleToScreen(Obj.ClientRectangle))
        End If
    End Function

End Module
