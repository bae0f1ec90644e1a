' Moves and resizes the selection frames on a design surface, collects the design objects behind
' those frames, and records snapshots of their property values in bounded undo and redo lists on
' the form passed in. Selection frames are recognised by the runtime type name "Selector", and
' each one exposes the object it wraps through BindingObject. GetProcessObjInfos builds the
' snapshots. AddUnDoProcess records a new action and empties redo history, while AddUnDoList and
' AddReDoList take fresh snapshots of an existing process's objects. The form must expose
' UndoList, ReDoList, cmdUnDo and cmdReDo, and MaxUnDoCount caps both lists.
Option Explicit On 

Imports System.Data
Imports System.Data.DataView
Imports System.Reflection
Imports Easy.Win

Partial Module ModDesign

    ''' <summary>
    ''' Shifts only the Selector frames by the offsets; the bound objects are not moved here.
    ''' </summary>
    Public Sub MoveSelectedObject(ByVal Container As Object, ByVal offMovex As Single, ByVal offMovey As Single)
        Dim SelObj As Object
        For Each SelObj In GetControls(Container)
            With SelObj
                If .GetType.Name = "Selector" Then
                    .Top = .Top + offMovey
                    .Left = .Left + offMovex
                End If
            End With
        Next
    End Sub
    Public Sub ResizeSelectedObject(ByVal Container As Object, ByVal offResizew As Single, ByVal offResizeh As Single)
        Dim SelObj As Object
        Dim SelH1, SelH2 As Integer
        For Each SelObj In GetControls(Container)
            With SelObj
                If SelObj.GetType.Name = "Selector" Then
                    ' Probes whether the bound object accepts a height change by adding the
                    ' offset, reading the height back, then subtracting the offset again. If the
                    ' object keeps its height, SelH2 equals SelH1 and the frame's height is left
                    ' alone, so only the width can change.
                    With .BindingObject
                        SelH1 = .height
                        .height = .height + offResizeh
                        SelH2 = .height
                        .height = .height - offResizeh
                    End With
                    ' Neither dimension may drop below 21. For example, shrinking a 30-high frame
                    ' by 15 would give 15, so that dimension is skipped.
                    If SelH2 <> SelH1 And .Height + offResizeh >= 21 Then
                        .Height = .Height + offResizeh
                    End If
                    If .Width + offResizew >= 21 Then
                        .Width = .Width + offResizew
                    End If
                End If
            End With
        Next
    End Sub
    Public Function GetSelObjs(ByVal Container As Object) As Object()
        Dim i As Int16
        i = 0
        Dim SelObj
        ' The array is sized from GetSelCount, which must match the number of Selector frames
        ' found. With a count of 0, the bound is -1, which gives an empty array.
        Dim objs(GetSelCount(Container) - 1)
        For Each SelObj In GetControls(Container)
            If SelObj.GetType.Name = "Selector" Then
                objs(i) = SelObj.BindingObject
                i = i + 1
            End If
        Next
        Return objs
    End Function
    ''' <summary>
    ''' For each object, stores the object, its parent, and the current value of each writable
    ''' property that both TypeDescriptor and reflection report, so the object's state can be
    ''' recorded.
    ''' </summary>
    Public Function GetProcessObjInfos(ByVal ProcessObjs() As Object) As objInfoCollection
        Dim ProcessObjInfos As New objInfoCollection
        Dim objInfo As ObjInfo
        Dim pi As PropertyInfo
        Dim proObj As Object
        Dim propertyDescriptor As System.ComponentModel.PropertyDescriptor
        Dim propertyDescriptorCollection As System.ComponentModel.PropertyDescriptorCollection
        Dim Type As Type
        For Each proObj In ProcessObjs
            objInfo = New ObjInfo
            objInfo.obj = proObj
            objInfo.parent = proObj.Parent
            Type = proObj.GetType
            propertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(proObj)
            For Each propertyDescriptor In propertyDescriptorCollection
                Select Case propertyDescriptor.Name
                    ' Properties named in these cases jump to Cont and are never captured.
                    Case "Tag" : GoTo Cont
                    Case "AcceptsReturn" : GoTo Cont
                    Case "AcceptsTab" : GoTo Cont
                    Case "AccessibleDescription" : GoTo Cont
                    Case "AccessibleName" : GoTo Cont
                    Case "AccessibleRole" : GoTo Cont
                    Case "AllowDrop" : GoTo Cont
                    Case "Cursor" : GoTo Cont
                    Case "Capture" : GoTo Cont
                    Case "Location" : GoTo Cont
                    Case "Size" : GoTo Cont
                    Case "Site" : GoTo Cont
                    Case "WindowTarget" : GoTo Cont
                    Case "RightToLeft" : GoTo Cont                 '------以上排除的属性必须设置为可写----'
                    Case "ActiveControl" : GoTo Cont
                    Case "LabelBackColor" : GoTo Cont
                    Case "Cols" : GoTo Cont
                End Select
                ' Type.GetProperty throws AmbiguousMatchException when a type has more than one
                ' property of that name. Such properties are treated as not found.
                Try
                    pi = Type.GetProperty(propertyDescriptor.Name)
                Catch
                    pi = Nothing
                End Try
                If Not pi Is Nothing Then
                    If pi.CanWrite Then
                        Try
                            ' If reading a value throws, that property is silently left out of the
                            ' snapshot.
                            objInfo.objPropertyInfos.Add(propertyDescriptor.GetValue(proObj), propertyDescriptor.Name, Nothing, Nothing)
                        Catch ex As Exception
                        End Try
                    End If
                End If
Cont:
            Next
            ' An EasyGrid's BorderStyle is added after the loop, whatever the loop captured.
            If TypeOf proObj Is Easy.Win.EasyGrid Then
                objInfo.objPropertyInfos.Add(proObj.BorderStyle, "BorderStyle", Nothing, Nothing)
            End If
            ProcessObjInfos.Add(objInfo)
        Next
        Return ProcessObjInfos
    End Function
    Public Sub AddUnDoProcess(ByVal ProcessForm As Object, ByVal ProcessName As String, ByVal ProcessObjInfos As objInfoCollection)

        Dim Process As Process
        ' When the list is full, the oldest entry at index 0 is dropped to keep the cap.
        If ProcessForm.UndoList.Count = MaxUnDoCount Then
            ProcessForm.UndoList.RemoveAt(0)
        End If
        Process = New Process
        Process.ProcessName = ProcessName
        Process.ProcessObjInfos = ProcessObjInfos
        ProcessForm.UndoList.Add(Process)
        ProcessForm.cmdUnDo.Enabled = True
        ' A new action makes earlier redo steps invalid, so redo history is cleared and its button
        ' disabled.
        ProcessForm.ReDoList.Clear()
        ProcessForm.cmdReDo.Enabled = False
        Process = Nothing
    End Sub
    ''' <summary>
    ''' Snapshots the current state of the given process's objects and pushes it onto undo without
    ''' clearing redo.
    ''' </summary>
    Public Sub AddUnDoList(ByVal ProcessForm As Object, ByVal Process As Process)
        Dim Process1 As Process
        If ProcessForm.UndoList.Count = MaxUnDoCount Then
            ProcessForm.UndoList.RemoveAt(0)
        End If
        Process1 = New Process

        Dim proObjs(Process.ProcessObjInfos.Count - 1) As Object, objInfo As ObjInfo
        Dim i As Int16 = 0
        For Each objInfo In Process.ProcessObjInfos
            proObjs(i) = objInfo.obj
            i = i + 1
        Next
        ' AddControl and DeleteControl swap names so the recorded step is the inverse. Any other
        ' name is kept unchanged.
        Select Case Process.ProcessName
            Case "AddControl" : Process1.ProcessName = "DeleteControl"
            Case "DeleteControl" : Process1.ProcessName = "AddControl"
            Case Else
                Process1.ProcessName = Process.ProcessName
        End Select
        Process1.ProcessObjInfos = GetProcessObjInfos(proObjs)
        ProcessForm.UndoList.Add(Process1)
        ProcessForm.cmdUnDo.Enabled = True
        Process1 = Nothing
    End Sub
    ''' <summary>
    ''' Mirrors AddUnDoList, but pushes onto the redo list and enables the redo button.
    ''' </summary>
    Public Sub AddReDoList(ByVal ProcessForm As Object, ByVal Process As Process)
        Dim Process1 As Process
        If ProcessForm.ReDoList.Count = MaxUnDoCount Then
            ProcessForm.ReDoList.RemoveAt(0)
        End If
        Process1 = New Process

        Dim proObjs(Process.ProcessObjInfos.Count - 1) As Object, objInfo As ObjInfo
        Dim i As Int16 = 0
        For Each objInfo In Process.ProcessObjInfos
            proObjs(i) = objInfo.obj
            i = i + 1
        Next
        Select Case Process.ProcessName
            Case "AddControl" : Process1.ProcessName = "DeleteControl"
            Case "DeleteControl" : Process1.ProcessName = "AddControl"
            Case Else
                Process1.ProcessName = Process.ProcessName
        End Select
        Process1.ProcessObjInfos = GetProcessObjInfos(proObjs)
        ProcessForm.ReDoList.Add(Process1)
        ProcessForm.cmdReDo.Enabled = True
        Process1 = Nothing
    End Sub
End Module
