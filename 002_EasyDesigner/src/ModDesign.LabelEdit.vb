' Commits an in-place caption edit from the designer's floating text box (txtEditor) back to the
' selected control, and manages the double-click handlers that start such edits. EditorEndEdit
' writes Text for an EasyLabel or LabelText for other controls. It adds an undo step only when the
' value changed, mirrors the new value into the property grid and its object combo when PropForm
' exists, then detaches and disposes the editor. The add and remove helpers wire LabelDoubleClick
' onto the caption label of eight input control types.
Imports Easy
Imports C1.Win.C1Input
Imports System.Security.Cryptography
Imports Easy.Win.Input
Imports Easy.Win
Partial Friend Module ModDesign
    Public Sub EditorEndEdit()
        Dim subpos As Short
        ' txtEditor is shared module state, and Nothing means no edit is open, so a repeated call
        ' does nothing.
        If txtEditor Is Nothing Then Exit Sub
        Dim objob = GetSelObj(txtEditor.Parent, True)
        If objob Is Nothing Then Exit Sub
        If TypeOf (objob) Is Easy.Win.Input.EasyLabel Then
            ' The undo snapshot is taken before the assignment below, so it captures the old text.
            ' Unchanged text adds no undo step and leaves the form's Edited flag alone.
            If objob.Text <> txtEditor.Text Then
                AddUnDoProcess(txtEditor.FindForm, "EditProperty", GetProcessObjInfos(GetSelObjs(txtEditor.Parent)))
                CObj(txtEditor.FindForm).Edited = True
            End If
            objob.Text = txtEditor.Text

            If Not PropForm Is Nothing Then
                PropForm.SetPropertyToPropGrid("Text", txtEditor.Text)
                ' The EditorEndEdit flag is raised only around the combo item replacement and
                ' lowered right after it.
                PropForm.EditorEndEdit = True
                ' The combo entry is rebuilt as "标签", an optional "<name>", a space and the text.
                ' For example, name lbl1 and text Total give "标签<lbl1> Total".
                PropForm.Combo_Obj.Items.Item(PropForm.Combo_Obj.SelectedIndex) = "标签" & IIf(objob.name <> "", "<" & objob.name & ">", "") & " " & objob.Text
                PropForm.EditorEndEdit = False
            End If

        Else
            If objob.LabelText <> txtEditor.Text Then
                AddUnDoProcess(txtEditor.FindForm, "EditProperty", GetProcessObjInfos(GetSelObjs(txtEditor.Parent)))
                CObj(txtEditor.FindForm).Edited = True
                ' Clearing a caption detaches its double-click handler and hides the label, but
                ' only when the text actually changed.
                If txtEditor.Text = "" Then
                    RemoveLabelDoubleClickHandler(objob)
                    objob.ShowLabel = False
                End If
            End If
            objob.LabelText = txtEditor.Text

            If Not PropForm Is Nothing Then
                PropForm.SetPropertyToPropGrid("LabelText", txtEditor.Text)
                PropForm.EditorEndEdit = True
                ' This finds where the combo entry's type prefix ends: at the first "[", else the
                ' first "<", else the first space. InStr is 1-based and returns 0 when nothing is
                ' found.
                subpos = InStr(PropForm.Combo_Obj.Items.Item(PropForm.Combo_Obj.SelectedIndex), "[")
                If subpos = 0 Then
                    subpos = InStr(PropForm.Combo_Obj.Items.Item(PropForm.Combo_Obj.SelectedIndex), "<")
                End If
                If subpos = 0 Then
                    subpos = InStr(PropForm.Combo_Obj.Items.Item(PropForm.Combo_Obj.SelectedIndex), " ")
                End If
                ' Example: for "Box[Qty] Old" with field Qty and new caption New, subpos is 4,
                ' Left keeps "Box", and the result is "Box[Qty] New". A field name wins over the
                ' control name. If no marker is found, the entry is left as it was.
                If subpos > 0 Then
                    PropForm.Combo_Obj.Items.Item(PropForm.Combo_Obj.SelectedIndex) = Left(PropForm.Combo_Obj.Items.Item(PropForm.Combo_Obj.SelectedIndex), subpos - 1) & IIf(objob.DB_FieldName <> "", "[" & objob.DB_FieldName & "]", IIf(objob.name <> "", "<" & objob.name & ">", "")) & _
                        " " & objob.LabelText
                End If
                PropForm.EditorEndEdit = False
            End If
        End If
        ' The Leave handler is detached first, so removing and disposing a focused editor cannot
        ' run txtEditor_Leave again.
        RemoveHandler txtEditor.Leave, AddressOf txtEditor_Leave
        objob.Parent.SuspendLayout()
        objob.Parent.Controls.Remove(txtEditor)
        objob.Parent.ResumeLayout()
        txtEditor.Dispose()
        ' Resetting the shared field ends the edit, so the next call to EditorEndEdit exits at
        ' once.
        txtEditor = Nothing
        ' Focus goes back to the edited control only when its container sits directly on a Form.
        If TypeOf objob.Parent.Parent Is Form Then
            objob.Focus()
        End If
    End Sub
    ''' <summary>
    ''' obj is late-bound, and Select Case True takes the first type that matches. Other types get
    ''' no handler, and controls whose Label is Nothing are skipped.
    ''' </summary>
    Public Sub AddLabelDoubleClickHandler(ByVal obj)
        Select Case True
            Case TypeOf obj Is Easy.Win.Input.EasyTextBox
                If CType(obj, Easy.Win.Input.EasyTextBox).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyTextBox).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
            Case TypeOf obj Is Easy.Win.Input.EasyComboBox
                If CType(obj, Easy.Win.Input.EasyComboBox).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyComboBox).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
            Case TypeOf obj Is Easy.Win.Input.EasyDatePicker
                If CType(obj, Easy.Win.Input.EasyDatePicker).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyDatePicker).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
            Case TypeOf obj Is Easy.Win.Input.EasyNumericBox
                If CType(obj, Easy.Win.Input.EasyNumericBox).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyNumericBox).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
            Case TypeOf obj Is Easy.Win.Input.EasyRadioButton
                If CType(obj, Easy.Win.Input.EasyRadioButton).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyRadioButton).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
            Case TypeOf obj Is Easy.Win.Input.EasyCheckBox
                If CType(obj, Easy.Win.Input.EasyCheckBox).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyCheckBox).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
            Case TypeOf obj Is Easy.Win.Input.EasyDocument
                If CType(obj, Easy.Win.Input.EasyDocument).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyDocument).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
            Case TypeOf obj Is Easy.Win.Input.EasyColor
                If CType(obj, Easy.Win.Input.EasyColor).Label IsNot Nothing Then
                    AddHandler CType(obj, Easy.Win.Input.EasyColor).Label.DoubleClick, AddressOf LabelDoubleClick
                End If
        End Select
    End Sub
    ''' <summary>
    ''' This covers the same eight types as AddLabelDoubleClickHandler. RemoveHandler for a delegate
    ''' that was never added leaves the event unchanged.
    ''' </summary>
    Public Sub RemoveLabelDoubleClickHandler(ByVal obj)
        Select Case True
            Case TypeOf obj Is Easy.Win.Input.EasyTextBox
                RemoveHandler CType(obj, Easy.Win.Input.EasyTextBox).Label.DoubleClick, AddressOf LabelDoubleClick
            Case TypeOf obj Is Easy.Win.Input.EasyComboBox
                RemoveHandler CType(obj, Easy.Win.Input.EasyComboBox).Label.DoubleClick, AddressOf LabelDoubleClick
            Case TypeOf obj Is Easy.Win.Input.EasyDatePicker
                RemoveHandler CType(obj, Easy.Win.Input.EasyDatePicker).Label.DoubleClick, AddressOf LabelDoubleClick
            Case TypeOf obj Is Easy.Win.Input.EasyNumericBox
                RemoveHandler CType(obj, Easy.Win.Input.EasyNumericBox).Label.DoubleClick, AddressOf LabelDoubleClick
            Case TypeOf obj Is Easy.Win.Input.EasyRadioButton
                RemoveHandler CType(obj, Easy.Win.Input.EasyRadioButton).Label.DoubleClick, AddressOf LabelDoubleClick
            Case TypeOf obj Is Easy.Win.Input.EasyCheckBox
                RemoveHandler CType(obj, Easy.Win.Input.EasyCheckBox).Label.DoubleClick, AddressOf LabelDoubleClick
            Case TypeOf obj Is Easy.Win.Input.EasyDocument
                RemoveHandler CType(obj, Easy.Win.Input.EasyDocument).Label.DoubleClick, AddressOf LabelDoubleClick
            Case TypeOf obj Is Easy.Win.Input.EasyColor
                RemoveHandler CType(obj, Easy.Win.Input.EasyColor).Label.DoubleClick, AddressOf LabelDoubleClick
        End Select
    End Sub
End Module
