' Rebuilds the designer's object selector. ReadObjectList gathers the controls on the designer
' page and lists them in Combo_Obj, grouped by kind. It keeps the array objs in step with the
' combo, so combo item N always refers to objs(N). The page itself is always entry 0. The
' selection is captured before the rebuild and passed to LocateToObject afterwards.
Imports IrisSkin2
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports C1.Win.C1Command
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex

Partial Public Class frmBillProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The optional mainSelObj names the object to reselect after the rebuild. When it is Nothing,
    ''' the object currently selected in the combo is used instead.
    ''' </summary>
    Public Sub ReadObjectList(Optional ByVal mainSelObj As Object = Nothing)
        ' Ends any edit in progress in PropGrid before objs is replaced, while the object being
        ' edited is still referenced.
        PropGrid.FinishEditing()
        Dim cols As Collection = GetControls(DesignerForm.Page)
        Dim obj As Object
        Dim i As Integer
        With Combo_Obj
            ' The previous selection is read from objs before the list is cleared. After the
            ' clear, SelectedIndex no longer maps to the old entries.
            If mainSelObj Is Nothing Then
                If .Items.Count > 0 Then
                    mainSelObj = objs(.SelectedIndex)
                End If
            End If
            .Items.Clear()
            .Items.Add("页面")
            ' Resets objs to a single slot. That slot holds the designer form, matching the first
            ' combo item added just above.
            ReDim objs(0)
            objs(0) = DesignerForm

            ' Each kind gets its own pass over cols. The combo is therefore grouped by kind in
            ' this fixed order, not in page order. Within a kind, items keep the order GetControls
            ' returned.
            For Each obj In cols
                ' Matching on the type's simple Name means any class with that name qualifies,
                ' whatever its namespace. Members such as name and Text are reached late-bound
                ' through Object.
                If obj.GetType().Name = "EasyLabel" Then
                    ' For example, name "lblTitle" with Text "Total" gives "标签<lblTitle> Total".
                    ' An empty name gives "标签 Total".
                    .Items.Add("标签" & IIf(obj.name <> "", "<" & obj.name & ">", "") & " " & obj.Text)
                    ' Grows objs by one element. For example, Length 3 becomes upper bound 3, so
                    ' Length 4. The new slot objs(3) lines up with the combo item just added.
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyTextBox" Then
                    ' The caption prefers the bracketed DB_FieldName, then the angle-bracketed
                    ' name, then nothing, and ends with LabelText. For example, field "Qty" and
                    ' label "Quantity" give "文本框[Qty] Quantity". IIf evaluates both branches
                    ' either way.
                    .Items.Add("文本框" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyComboBox" Then
                    .Items.Add("下拉列表框" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyDatePicker" Then
                    .Items.Add("日期选择框" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyCheckBox" Then
                    .Items.Add("复选框" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyRadioButton" Then
                    .Items.Add("单选钮" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyNumericBox" Then
                    .Items.Add("数字输入框" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyGrid" Then
                    ' Grids are identified by UpdateTableName rather than DB_FieldName, and their
                    ' caption has no trailing label text.
                    .Items.Add("表格" & IIf(obj.UpdateTableName <> "", "[" & obj.UpdateTableName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")))
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                    ' Each grid column follows its grid as an indented item. The objs slot holds
                    ' the column object itself, so choosing it targets that column rather than the
                    ' grid. The index i starts at 0 and is displayed as i + 1.
                    For i = 0 To obj.Cols.Count - 1
                        .Items.Add("  列" & (i + 1) & IIf(obj.Cols(i).FieldName <> "", "[" & obj.cols(i).FieldName & "]", IIf(obj.cols(i).name <> "", "<" & obj.Cols(i).name & ">", "")))
                        ReDim Preserve objs(objs.Length)
                        objs(objs.Length - 1) = obj.cols(i)
                    Next
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyImage" Then
                    .Items.Add("图片" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")))
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyDocument" Then
                    .Items.Add("文档" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "EasyColor" Then
                    .Items.Add("颜色" & IIf(obj.DB_FieldName <> "", "[" & obj.DB_FieldName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.LabelText)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "Button" Then
                    ' Buttons are identified by CommandName first, and their caption ends with
                    ' Text.
                    .Items.Add("按钮" & IIf(obj.CommandName <> "", "[" & obj.CommandName & "]", IIf(obj.name <> "", "<" & obj.name & ">", "")) & " " & obj.Text)
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If obj.GetType().Name = "Line" Then
                    .Items.Add("线条" & IIf(obj.name <> "", "<" & obj.name & ">", ""))
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                ' From here on, containers are matched with TypeOf. Unlike the Name comparisons
                ' above, this also accepts derived types.
                If TypeOf obj Is TabControl Then
                    .Items.Add("页框<" & obj.Name & ">")
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If TypeOf obj Is Easy.Win.Input.GroupBox Then
                    .Items.Add("分组框<" & obj.Name & ">")
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If TypeOf obj Is Easy.Win.Input.Panel Then
                    .Items.Add("容器<" & obj.Name & ">")
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
            For Each obj In cols
                If TypeOf obj Is Easy.Win.Input.SplitContainer Then
                    .Items.Add("分割容器<" & obj.Name & ">")
                    ReDim Preserve objs(objs.Length)
                    objs(objs.Length - 1) = obj
                End If
            Next
        End With
        ' Runs after objs and the combo are fully rebuilt, so the remembered object can be found
        ' among the new entries.
        LocateToObject(mainSelObj)
    End Sub

End Class
