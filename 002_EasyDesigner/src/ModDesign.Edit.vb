Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' The edit commands of the design surfaces: add, delete, copy, cut and paste objects, undo and
''' redo (Process entries in the form's UndoList and ReDoList), align, size and order the
''' selected objects.
''' </summary>
Partial Module ModDesign

    ''' <summary>
    ''' Adds a new design object to Container; SelectIt makes it the only selected object. The
    ''' caller records the undo step ("DeleteControl": undoing removes it), so that several
    ''' objects built together are taken back together.
    ''' </summary>
    Public Sub AddObj(ByVal Container As Object, ByVal Obj As Object, ByVal SelectIt As Boolean)
        If Container Is Nothing Then Exit Sub
        Dim f As Object = Container.FindForm
        Container.Controls.Add(Obj)
        Obj.BringToFront()
        AttachDesignObject(Obj)
        f.Edited = True
        If SelectIt Then
            DisSelAllObj(f.Page)
            SelObj(Obj)
            Obj.Tag.Main = True
            f.SelectionChanged()
        End If
    End Sub

    ''' <summary>
    ''' A name no object of the page has yet: Prefix followed by the first free number.
    ''' </summary>
    Public Function NewObjectName(ByVal Page As Object, ByVal Prefix As String) As String
        Dim Names As New Hashtable
        For Each o As Object In GetControls(Page)
            Names(LCase(o.Name & "")) = True
            If TypeOf o Is System.Windows.Forms.TabControl Then
                For Each tp As Control In o.TabPages
                    Names(LCase(tp.Name)) = True
                Next
            End If
        Next
        Dim i As Integer = 1
        Do While Names.ContainsKey(LCase(Prefix & i))
            i += 1
        Loop
        Return Prefix & i
    End Function

    Public Sub DeleteSelectedObjects(ByVal Form As Object)
        Dim objs() As Object = GetSelObjs(Form.Page)
        If objs.Length = 0 Then Exit Sub
        ' The name says what undoing does: the deleted objects come back.
        AddUnDoProcess(Form, "AddControl", GetProcessObjInfos(objs))
        For Each o As Object In objs
            DisSelObj(o)
            o.Parent.Controls.Remove(o)
        Next
        Form.Edited = True
        Form.SelectionChanged()
    End Sub

    Public Sub CopySelectedObjects(ByVal Form As Object)
        Dim objs() As Object = GetSelObjs(Form.Page)
        If objs.Length = 0 Then Exit Sub
        CopyObjInfos = GetProcessObjInfos(objs)
    End Sub

    ''' <summary>
    ''' New objects of the copied types with the copied properties, 10 pixels lower and to the
    ''' right, in the active container; they become the selection.
    ''' </summary>
    Public Sub PasteObjects(ByVal Form As Object)
        If CopyObjInfos Is Nothing OrElse CopyObjInfos.Count = 0 Then Exit Sub
        Dim Container As Object = Form.ActiveContainer
        If Container Is Nothing Then Container = Form.Page
        Dim NewInfos As New objInfoCollection
        Dim NewObjs(CopyObjInfos.Count - 1) As Object
        Dim i As Integer = 0
        For Each Info As ObjInfo In CopyObjInfos
            Dim o As Object = Activator.CreateInstance(Info.obj.GetType)
            Dim NewInfo As New ObjInfo
            NewInfo.obj = o
            NewInfo.objPropertyInfos = Info.objPropertyInfos
            NewInfos.Add(NewInfo)
            NewObjs(i) = o
            i += 1
        Next
        SetObjectsProperty(NewInfos, False)
        DisSelAllObj(Form.Page)
        For i = 0 To NewObjs.Length - 1
            Dim o As Object = NewObjs(i), Info As ObjInfo = CopyObjInfos(i)
            o.Left = Info.objPropertyInfos("Left") + 10
            o.Top = Info.objPropertyInfos("Top") + 10
            o.Width = Info.objPropertyInfos("Width")
            o.Height = Info.objPropertyInfos("Height")
            If o.Name <> "" Then o.Name = NewObjectName(Form.Page, o.Name & "_")
            Try
                If Form.CtlRows.ContainsKey(Info.obj) Then Form.CtlRows(o) = Form.CtlRows(Info.obj)
            Catch ex As Exception
            End Try
            Container.Controls.Add(o)
            o.BringToFront()
            AttachDesignObject(o)
            SelObj(o)
        Next
        NewObjs(0).Tag.Main = True
        AddUnDoProcess(Form, "DeleteControl", GetProcessObjInfos(NewObjs))
        Form.Edited = True
        Form.SelectionChanged()
    End Sub

    ''' <summary>
    ''' Takes back the last step. An entry's name says what taking it back does: "DeleteControl"
    ''' removes the objects (they were added), "AddControl" puts them back (they were deleted), any
    ''' other name restores the recorded properties. The inverse goes to the redo list.
    ''' </summary>
    Public Sub UnDoProcess(ByVal Form As Object)
        If Form.UndoList.Count = 0 Then Exit Sub
        Dim p As Process = Form.UndoList(Form.UndoList.Count - 1)
        Form.UndoList.RemoveAt(Form.UndoList.Count - 1)
        AddReDoList(Form, p)
        ApplyProcess(Form, p)
        Form.cmdUnDo.Enabled = Form.UndoList.Count > 0
    End Sub

    Public Sub ReDoProcess(ByVal Form As Object)
        If Form.ReDoList.Count = 0 Then Exit Sub
        Dim p As Process = Form.ReDoList(Form.ReDoList.Count - 1)
        Form.ReDoList.RemoveAt(Form.ReDoList.Count - 1)
        AddUnDoList(Form, p)
        ApplyProcess(Form, p)
        Form.cmdReDo.Enabled = Form.ReDoList.Count > 0
    End Sub

    Private Sub ApplyProcess(ByVal Form As Object, ByVal p As Process)
        DisSelAllObj(Form.Page)
        Select Case p.ProcessName
            Case "DeleteControl"
                For Each Info As ObjInfo In p.ProcessObjInfos
                    If Info.obj.Parent IsNot Nothing Then Info.obj.Parent.Controls.Remove(Info.obj)
                Next
            Case "AddControl"
                For Each Info As ObjInfo In p.ProcessObjInfos
                    If Info.obj.Parent Is Nothing AndAlso Info.parent IsNot Nothing Then Info.parent.Controls.Add(Info.obj)
                    SelObj(Info.obj)
                Next
                SetObjectsProperty(p.ProcessObjInfos, True)
            Case Else
                For Each Info As ObjInfo In p.ProcessObjInfos
                    If Info.obj.Parent IsNot Nothing AndAlso TypeOf Info.obj Is Control Then SelObj(Info.obj)
                Next
                SetObjectsProperty(p.ProcessObjInfos, True)
        End Select
        If GetSelCount(Form.Page) > 0 Then GetSelObj(Form.Page, False).Tag.Main = True
        Form.Edited = True
        Form.SelectionChanged()
    End Sub

    ''' <summary>
    ''' Aligns, sizes, spaces or centres the selected objects after the main one: Left, Right, Top,
    ''' Bottom, HC (same centre column), VC (same centre line), Width, Height, SameAll, SH/SV (even
    ''' gaps across/down), SH2/SV2 (no gaps across/down), CH/CV (centred in the container).
    ''' </summary>
    Public Sub AlignSelectedObjects(ByVal Form As Object, ByVal How As String)
        Dim Page As Object = Form.Page
        Dim objs() As Object = GetSelObjs(Page)
        If objs.Length = 0 OrElse Form.Locked Then Exit Sub
        Dim Main As Object = GetSelObj(Page, True)
        If Main Is Nothing Then Main = objs(0)
        AddUnDoProcess(Form, "Align", GetProcessObjInfos(objs))
        Dim Sorted As New List(Of Object)(objs)
        Select Case How
            Case "SH", "SH2"
                Sorted.Sort(Function(a As Object, b As Object) CInt(a.Left).CompareTo(CInt(b.Left)))
            Case "SV", "SV2"
                Sorted.Sort(Function(a As Object, b As Object) CInt(a.Top).CompareTo(CInt(b.Top)))
        End Select
        Dim Gap As Integer = 0
        If (How = "SH" OrElse How = "SV") AndAlso Sorted.Count > 2 Then
            Dim Total As Integer = 0
            For Each o As Object In Sorted
                Total += IIf(How = "SH", o.Width, o.Height)
            Next
            Dim Span As Integer
            If How = "SH" Then
                Span = Sorted(Sorted.Count - 1).Left + Sorted(Sorted.Count - 1).Width - Sorted(0).Left
            Else
                Span = Sorted(Sorted.Count - 1).Top + Sorted(Sorted.Count - 1).Height - Sorted(0).Top
            End If
            Gap = (Span - Total) \ (Sorted.Count - 1)
        End If
        Dim Pos As Integer = -1
        For Each o As Object In Sorted
            Dim l As Integer = o.Left, t As Integer = o.Top, w As Integer = o.Width, h As Integer = o.Height
            Select Case How
                Case "Left" : l = Main.Left
                Case "Right" : l = Main.Left + Main.Width - w
                Case "Top" : t = Main.Top
                Case "Bottom" : t = Main.Top + Main.Height - h
                Case "HC" : l = Main.Left + (Main.Width - w) \ 2
                Case "VC" : t = Main.Top + (Main.Height - h) \ 2
                Case "Width" : w = Main.Width
                Case "Height" : h = Main.Height
                Case "SameAll" : w = Main.Width : h = Main.Height
                Case "CH" : l = (o.Parent.ClientSize.Width - w) \ 2
                Case "CV" : t = (o.Parent.ClientSize.Height - h) \ 2
                Case "SH", "SH2"
                    If Pos >= 0 Then l = Pos
                    Pos = l + w + Gap
                Case "SV", "SV2"
                    If Pos >= 0 Then t = Pos
                    Pos = t + h + Gap
            End Select
            o.SetBounds(l, t, w, h)
            If o.Tag IsNot Nothing Then o.Tag.BindingObject = o
        Next
        Form.Edited = True
        Form.SelectionChanged()
    End Sub

    ''' <summary>
    ''' Puts the selected objects in front of, or behind, the other objects of their containers.
    ''' </summary>
    Public Sub OrderSelectedObjects(ByVal Form As Object, ByVal ToFront As Boolean)
        Dim objs() As Object = GetSelObjs(Form.Page)
        If objs.Length = 0 Then Exit Sub
        For Each o As Object In objs
            If ToFront Then
                o.BringToFront()
            Else
                o.SendToBack()
            End If
            If TypeOf o.Tag Is Selector Then o.Tag.PlaceBehindObject()
        Next
        Form.Edited = True
    End Sub

    ''' <summary>
    ''' Inserts a page into a tab control of the design surface (frmTabPagesEdit); the page holds
    ''' design objects like any container.
    ''' </summary>
    Public Sub AddTabPage(ByVal Form As Object, ByVal TabControl As System.Windows.Forms.TabControl, ByVal Page As TabPage, ByVal Index As Integer)
        If Index < 0 OrElse Index > TabControl.TabPages.Count Then Index = TabControl.TabPages.Count
        TabControl.TabPages.Insert(Index, Page)
        AttachMouse(Page)
        Form.Edited = True
    End Sub

    ''' <summary>
    ''' Removes a page of a tab control together with the design objects on it.
    ''' </summary>
    Public Sub RemoveTabPage(ByVal Form As Object, ByVal TabControl As System.Windows.Forms.TabControl, ByVal Page As TabPage)
        DisSelAllObj(Page)
        TabControl.TabPages.Remove(Page)
        Page.Dispose()
        Form.Edited = True
    End Sub

End Module
