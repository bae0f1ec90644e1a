' Reapplies recorded property values to designer objects and lets the user edit a label's text in
' place. SetObjectsProperty walks each ObjInfo, lists the object's component-model properties,
' skips a fixed set of names, and writes the value stored under each remaining name in
' objPropertyInfos. Parent and the four geometry names are handled specially, so that the object's
' tag follows the object. LabelDoubleClick places the module-level txtEditor over a label whose
' Selector is Main. Leaving that box calls EditorEndEdit.
Imports Easy.Win.EasyGrid
Imports Easy.Win.FC
Imports System.Runtime.InteropServices
Imports Easy.Win.Input
Imports Easy.Win.EasyBase


Partial Module ModDesign

    ''' <summary>
    ''' Properties are applied in the order TypeDescriptor returns them. SetParent decides whether a
    ''' recorded Parent is reassigned at all.
    ''' </summary>
    Public Sub SetObjectsProperty(ByVal ProcessObjInfos As objInfoCollection, ByVal SetParent As Boolean)
        Dim ObjInfo As ObjInfo
        Dim obj As Object
        Dim objProp As System.Reflection.PropertyInfo
        Dim ObjType As Type
        Dim Properties As System.ComponentModel.PropertyDescriptorCollection
        Dim Prop As System.ComponentModel.PropertyDescriptor

        For Each ObjInfo In ProcessObjInfos
            obj = ObjInfo.obj
            ObjType = obj.GetType
            Properties = System.ComponentModel.TypeDescriptor.GetProperties(obj)
            For Each Prop In Properties
                ' A name with an empty Case is never written back, so values such as Location,
                ' Size, Site, Cursor and Script stay as they are.
                Select Case Prop.Name
                    Case "Tag"
                    Case "AcceptsReturn"
                    Case "AcceptsTab"
                    Case "AccessibleDescription"
                    Case "AccessibleName"
                    Case "AccessibleRole"
                    Case "AllowDrop"
                    Case "Cursor"
                    Case "Capture"
                    Case "Location"
                    Case "Size"
                    Case "Site"
                    Case "WindowTarget"
                    Case "RightToLeft"
                    Case "ActiveControl"
                    Case "LabelBackColor"
                    Case "Cols"
                    Case "HighLight"
                    Case "Parent"
                        ' A grid column's Parent (its grid) is read-only, so it was not recorded.
                        If SetParent AndAlso ObjInfo.objPropertyInfos.Contains(Prop.Name) Then
                            Dim o As Object = ObjInfo.objPropertyInfos.Item(Prop.Name)
                            If obj.Parent Is o Then
                            Else
                                obj.Parent = o
                                If obj.tag IsNot Nothing Then
                                    obj.tag.Parent = obj.Parent
                                End If
                            End If
                        End If
                    ' These values go only to the tag, never to obj itself, keeping a 6-pixel
                    ' margin on every side. For example, Left 100 and Width 50 give the tag left
                    ' 94 and width 62.
                    Case "Top", "Left", "Width", "Height"
                        If obj.tag IsNot Nothing Then
                            Select Case Prop.Name
                                Case "Top"
                                    obj.tag.top = ObjInfo.objPropertyInfos.Item(Prop.Name) - 6
                                Case "Left"
                                    obj.tag.left = ObjInfo.objPropertyInfos.Item(Prop.Name) - 6
                                Case "Width"
                                    obj.tag.width = ObjInfo.objPropertyInfos.Item(Prop.Name) + 12
                                Case "Height"
                                    obj.tag.height = ObjInfo.objPropertyInfos.Item(Prop.Name) + 12
                            End Select
                        Else
                        End If
                    ' ColumnInfo is set only when reflection finds it readable and writable, and
                    ' unlike the default case any exception here is not caught.
                    Case "ColumnInfo"
                        objProp = ObjType.GetProperty(Prop.Name)
                        If ((objProp IsNot Nothing) AndAlso _
                            (objProp.CanWrite) AndAlso _
                            (objProp.CanRead)) Then
                            Prop.SetValue(obj, ObjInfo.objPropertyInfos.Item(Prop.Name))
                        End If
                    Case "TabPagesInfo"
                    Case "Script"   'Not set Script
                    ' The default case uses the same read/write check. If reflection throws, for
                    ' example when GetProperty finds an ambiguous name, the value is still set
                    ' through the descriptor, and a second failure is ignored.
                    Case Else
                        Try
                            objProp = ObjType.GetProperty(Prop.Name)
                            If ((objProp IsNot Nothing) AndAlso _
                                (objProp.CanWrite) AndAlso _
                                (objProp.CanRead)) Then
                                Prop.SetValue(obj, ObjInfo.objPropertyInfos.Item(Prop.Name))
                            End If
                        Catch ex As Exception
                            Try
                                Prop.SetValue(obj, ObjInfo.objPropertyInfos.Item(Prop.Name))
                            Catch ex1 As Exception
                            End Try
                        End Try
                End Select
            Next
        Next
    End Sub

    ''' <summary>
    ''' A label sitting directly on an Input.Panel holds its Selector in its own tag. Otherwise the
    ''' Selector is read from the label's parent's tag, and only a Main selector starts editing.
    ''' </summary>
    Public Sub LabelDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Selector As Selector
        If (TypeOf sender.Parent Is Easy.Win.Input.Panel) Then
            Selector = sender.tag
        Else
            Selector = sender.Parent.tag
        End If
        If Selector Is Nothing Then Exit Sub
        If Not Selector.Main Then Exit Sub

        txtEditor = New System.Windows.Forms.TextBox
        With txtEditor
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .Multiline = True
            If (TypeOf sender.Parent Is Easy.Win.Input.Panel) Then
                .Top = sender.top
                .Left = sender.left
                .Height = sender.Height
                .Width = sender.Width
                sender.Parent.Controls.Add(txtEditor)
            Else
                ' Outside a Panel, the box is added to the grandparent, so the parent's offset is
                ' added. For example, a parent at Left 40 and a label at left 10 give the box a
                ' Left of 50.
                .Top = sender.Parent.Top + sender.top
                .Left = sender.Parent.Left + sender.left
                .Height = sender.Height
                .Width = sender.Width
                sender.Parent.Parent.Controls.Add(txtEditor)
            End If
            .Text = sender.Text
            .BringToFront()
            .Focus()
            .SelectAll()
            ' A new handler is attached to each newly created box, so ending the edit depends on
            ' focus leaving it.
            AddHandler .Leave, AddressOf txtEditor_Leave
        End With
    End Sub

    ''' <summary>
    ''' Focus leaving the overlay box is the point at which the edit is committed, through
    ''' EditorEndEdit.
    ''' </summary>
    Private Sub txtEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        EditorEndEdit()
    End Sub

End Module
