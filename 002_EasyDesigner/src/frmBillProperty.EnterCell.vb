' Fills the value column of the property grid with a drop-down choice list each time the user
' enters a cell, choosing the list by the row's PropEnum code. The enter-cell handler first shows
' the row's description in the comment label. Then, for column 3 on rows that are not nodes, it
' clears the previous list and editor. It builds a pipe-separated list from database tables, table
' fields, controls on the designed page, grid or combo box columns, or literal text after a
' prefix. Several cases read the object currently chosen through objs indexed by Combo_Obj's
' selection, or the page of DesignerForm. GetTemplateEditableGrid walks nested containers
' recursively to collect grid names for one of those cases.
Imports Easy
Imports Easy.Win
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Designer.ModDesign
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command


Partial Public Class frmBillProperty
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Serves as the custom cell editor for rows whose PropEnum is "Anchor"; its Tag receives the
    ''' cell's current value when the row is entered.
    ''' </summary>
    Friend WithEvents C1DropDownControl1 As C1.Win.C1Input.C1DropDownControl
    ''' <summary>
    ''' Shows the explanation of whichever property row the user has just entered.
    ''' </summary>
    Friend WithEvents LblComment As System.Windows.Forms.Label


    Private Sub PropGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.EnterCell
        Dim Combo As String
        Dim FieldStr1 As String
        Dim FieldStr2 As String
        Dim strList As String
        Dim tStr As String
        Dim ColStr As String
        Dim AliasStr As String
        ' Holds the controls collected for the TabIndexEditor case, grown one slot at a time while
        ' ii counts them.
        Dim BubbleSort() As Object
        Dim TabIndexEditorList As String
        Dim ii As Integer
        With Me.PropGrid
            If .Row >= 0 Then
                ' With no description, the label falls back to the property text plus a closing
                ' punctuation mark.
                If Trim(.Item(.Row, "PropDesc")) = "" Then
                    Me.LblComment.Text = .Item(.Row, "PropText") & "。"
                Else
                    Me.LblComment.Text = .Item(.Row, "PropDesc")
                End If
                ' Only the value column gets a choice list; entering any other column just updates
                ' the label.
                If .Col = 3 Then
                    If .Rows(.Row).IsNode Then
                        Exit Sub
                    End If
                    ' Clearing both settings first stops a list or drop-down from the previously
                    ' entered row carrying over; rows that match no case below are then edited as
                    ' plain text.
                    .Cols(3).ComboList = ""
                    .Cols(3).Editor = Nothing
                    ' Cases are tested in order and the first true one wins; prefix tests compare
                    ' exact leading characters, so "Button:" and "Button-ReadOnly:" cannot both
                    ' match.
                    Select Case True
                        Case .Item(.Row, "PropEnum") = "Anchor"
                            .Cols(3).Editor = Me.C1DropDownControl1

                            Me.C1DropDownControl1.Tag = .Item(.Row, 3)
                        Case .Item(.Row, "PropEnum") = "Table"
                            ' Each list built below starts with "|", which in the grid's ComboList
                            ' makes the cell an editable combo, so a value not in the list can
                            ' still be typed.
                            Dim dt As DataTable = GetSysTables(0)
                            If Not dt Is Nothing Then
                                Dim i As Integer
                                For i = 0 To dt.Rows.Count - 1
                                    Combo = Combo & "|" & dt.Rows(i).Item("FSQLTableName")
                                Next i
                                dt.Dispose()
                                dt = Nothing
                            End If
                            .Cols(3).ComboList = Combo
                        ' Mid from position 11 skips "FieldName" and one separator character and
                        ' passes the remainder to GetFields as its second argument.
                        Case Strings.Left(.Item(.Row, "PropEnum"), 9) = "FieldName"
                            Dim oo As Object = objs(Me.Combo_Obj.SelectedIndex)
                            Dim TableName As String
                            ' A grid column takes its table from its parent grid's
                            ' UpdateTableName; any other object uses the designed form's table.
                            If oo.GetType.Name = "Column" Then
                                TableName = oo.Parent.UpdateTableName
                            Else
                                TableName = Me.DesignerForm.UpdateTableName
                            End If
                            Dim dt As DataTable = GetFields(TableName, Mid(.Item(.Row, "PropEnum"), 11))
                            If Not dt Is Nothing Then
                                Dim i As Integer
                                For i = 0 To dt.Rows.Count - 1
                                    FieldStr1 = FieldStr1 & "|" & dt.Rows(i).Item("FSQLColumnName")
                                Next i
                                dt.Dispose()
                                dt = Nothing
                            End If
                            .Cols(3).ComboList = FieldStr1
                        Case Strings.Left(.Item(.Row, "PropEnum"), 8) = "SrcField"
                            ' Fields come from the table named by the DB_SrcTable row unless the
                            ' object is an EasyComboBox whose DB_AttachFilter begins with "list:"
                            ' in any letter case. In that case its own named columns are offered
                            ' instead.
                            If Not TypeOf objs(Me.Combo_Obj.SelectedIndex) Is EasyComboBox OrElse Strings.Left(LCase(CType(objs(Me.Combo_Obj.SelectedIndex), EasyComboBox).DB_AttachFilter), 5) <> "list:" Then
                                Dim strTable As String = GetPropertyFromPropGrid("DB_SrcTable")
                                ' Mid from position 10 skips "SrcField" and one separator
                                ' character.
                                Dim dt As DataTable = GetFields(strTable, Mid(.Item(.Row, "PropEnum"), 10))
                                If Not dt Is Nothing Then
                                    Dim i As Integer
                                    For i = 0 To dt.Rows.Count - 1
                                        FieldStr2 = FieldStr2 & "|" & dt.Rows(i).Item("FSQLColumnName")
                                    Next i
                                    dt.Dispose()
                                    dt = Nothing
                                End If
                            Else
                                With CType(objs(Me.Combo_Obj.SelectedIndex), EasyComboBox)
                                    Dim i As Integer
                                    For i = 0 To .Cols.Count - 1
                                        If .Cols(i).Name <> "" Then
                                            FieldStr2 = FieldStr2 & "|" & .Cols(i).Name
                                        End If
                                    Next i
                                End With
                            End If
                            .Cols(3).ComboList = FieldStr2
                        Case Strings.Left(.Item(.Row, "PropEnum"), 17) = "TemplateBaseField"
                            ' The text after "TemplateBaseField" and one separator is read as a
                            ' numeric type code; Val gives 0 for an empty or non-numeric suffix,
                            ' which disables type filtering. For example, a suffix of "3" keeps
                            ' only controls whose DataType is 3.
                            Dim dt As Short = Val(Mid(.Item(.Row, "PropEnum"), 19))
                            For Each ctlcurrent As Object In GetControls(DesignerForm.Page)
                                ' Types are matched by name string, so DB_FieldName and DataType
                                ' below are read late-bound; unlike the TabIndexEditor case,
                                ' EasyColor is included and grids are not.
                                If ctlcurrent.GetType.Name = "EasyTextBox" Or ctlcurrent.GetType.Name = "EasyComboBox" Or ctlcurrent.GetType.Name = "EasyDatePicker" Or ctlcurrent.GetType.Name = "EasyCheckBox" Or ctlcurrent.GetType.Name = "EasyRadioButton" Or ctlcurrent.GetType.Name = "EasyNumericBox" Or ctlcurrent.GetType.Name = "EasyColor" Then
                                    If ctlcurrent.DB_FieldName <> "" AndAlso (dt = 0 Or ctlcurrent.DataType = dt) Then
                                        strList = strList & "|" & ctlcurrent.DB_FieldName
                                    End If
                                End If
                            Next
                            .Cols(3).ComboList = strList
                        Case Strings.Left(.Item(.Row, "PropEnum"), 19) = "TemplateDetailField"
                            Dim dt As Short = Val(Mid(.Item(.Row, "PropEnum"), 21))
                            Dim detailGrid As Easy.Win.EasyGrid
                            ' The selected object is either the grid itself or one of its columns,
                            ' whose Parent is the grid.
                            If TypeOf objs(Me.Combo_Obj.SelectedIndex) Is Easy.Win.EasyGrid Then
                                detailGrid = CType(objs(Me.Combo_Obj.SelectedIndex), Easy.Win.EasyGrid)
                            Else
                                detailGrid = CType(objs(Me.Combo_Obj.SelectedIndex), Easy.Win.EasyGrid.Column).Parent
                            End If
                            With detailGrid
                                Dim i As Integer
                                For i = 0 To .Cols.Count - 1
                                    If .Cols(i).FieldName <> "" AndAlso (dt = 0 Or .Cols(i).FieldType = dt) Then
                                        tStr = tStr & "|" & .Cols(i).FieldName
                                    End If
                                Next i
                            End With
                            .Cols(3).ComboList = tStr
                        Case .Item(.Row, "PropEnum") = "ComboBoxColumnName"
                            With CType(objs(Me.Combo_Obj.SelectedIndex), EasyComboBox)
                                ' Query-backed combos offer only columns marked Query; list-backed
                                ' combos offer every named column.
                                If Strings.Left(LCase(.DB_AttachFilter), 5) <> "list:" Then
                                    Dim i As Integer
                                    For i = 0 To .Cols.Count - 1
                                        If .Cols(i).Name <> "" And .Cols(i).Query = True Then
                                            ColStr = ColStr & "|" & .Cols(i).Name
                                        End If
                                    Next i
                                Else
                                    Dim i As Integer
                                    For i = 0 To .Cols.Count - 1
                                        If .Cols(i).Name <> "" Then
                                            ColStr = ColStr & "|" & .Cols(i).Name
                                        End If
                                    Next i
                                End If
                            End With
                            .Cols(3).ComboList = ColStr
                        Case .Item(.Row, "PropEnum") = "ComboBoxColumnAlias"
                            With CType(objs(Me.Combo_Obj.SelectedIndex), EasyComboBox)
                                Dim i As Integer
                                For i = 0 To .Cols.Count - 1
                                    If .Cols(i).Alias <> "" And .Cols(i).Query = True Then
                                        AliasStr = AliasStr & "|" & .Cols(i).Alias
                                    End If
                                Next i
                            End With
                            .Cols(3).ComboList = AliasStr
                        Case Strings.Left(.Item(.Row, "PropEnum"), 5) = "LIST:"
                            ' Everything after "LIST:" is used verbatim as the ComboList, so its
                            ' own pipes decide the items and whether typing is allowed. This
                            ' prefix test is case-sensitive, unlike the "list:" check above.
                            Dim ss As String = Mid(.Item(.Row, "PropEnum"), 6)
                            .Cols(3).ComboList = ss
                        Case Strings.Left(.Item(.Row, "PropEnum"), 7) = "Button:"
                            ' "|..." shows an ellipsis button while still allowing the text to be
                            ' edited.
                            .Cols(3).ComboList = "|..."
                        Case Strings.Left(.Item(.Row, "PropEnum"), 16) = "Button-ReadOnly:"
                            ' "..." without a leading pipe shows only the ellipsis button, so the
                            ' cell text cannot be typed into.
                            .Cols(3).ComboList = "..."
                        Case .Item(.Row, "PropEnum") = "TabIndexEditor"
                            '控件数组先排序
                            For Each ctlcurrent As Object In GetControls(DesignerForm.Page)
                                ' Collects editable inputs and grids so the list can be offered in
                                ' tab order.
                                If TypeOf ctlcurrent Is EasyTextBox Or TypeOf ctlcurrent Is EasyComboBox Or TypeOf ctlcurrent Is EasyDatePicker Or TypeOf ctlcurrent Is EasyCheckBox Or TypeOf ctlcurrent Is EasyRadioButton Or TypeOf ctlcurrent Is EasyNumericBox Or TypeOf ctlcurrent Is Easy.Win.EasyGrid Then
                                    ReDim Preserve BubbleSort(ii)
                                    BubbleSort(ii) = ctlcurrent
                                    ii = ii + 1
                                End If
                            Next
                            ' BubbleSort stays Nothing when no matching control exists, leaving
                            ' the list empty.
                            If Not BubbleSort Is Nothing Then
                                Dim jj As Integer
                                ' Exchange sort. Each outer pass leaves the smallest remaining
                                ' TabIndex at position ii; for example, TabIndex values 5, 2, 7
                                ' become 2, 5, 7 after the first pass swaps the first two.
                                For ii = 0 To BubbleSort.Length - 1
                                    For jj = ii + 1 To BubbleSort.Length - 1
                                        If BubbleSort(ii).TabIndex > BubbleSort(jj).TabIndex Then
                                            Dim temp As Object = BubbleSort(ii)
                                            BubbleSort(ii) = BubbleSort(jj)
                                            BubbleSort(jj) = temp
                                        End If
                                    Next
                                Next ii
                            End If

                            '控件列表排序完成,开始排序
                            If Not BubbleSort Is Nothing Then
                                For ii = 0 To BubbleSort.Length - 1
                                    Select Case True
                                        Case TypeOf BubbleSort(ii) Is EasyTextBox, TypeOf BubbleSort(ii) Is EasyComboBox, TypeOf BubbleSort(ii) Is EasyCheckBox, TypeOf BubbleSort(ii) Is EasyDatePicker, TypeOf BubbleSort(ii) Is EasyRadioButton, TypeOf BubbleSort(ii) Is EasyNumericBox
                                            ' The control's Name is shown when set; otherwise its
                                            ' bound field name identifies it.
                                            TabIndexEditorList = TabIndexEditorList & "|" & IIf(BubbleSort(ii).Name <> "", BubbleSort(ii).Name, BubbleSort(ii).DB_FieldName)
                                        Case TypeOf BubbleSort(ii) Is Easy.Win.EasyGrid
                                            ' Unnamed grids are identified by their
                                            ' UpdateTableName.
                                            TabIndexEditorList = TabIndexEditorList & "|" & IIf(BubbleSort(ii).Name <> "", BubbleSort(ii).Name, BubbleSort(ii).UpdateTableName)
                                    End Select
                                Next ii
                            End If
                            .Cols(3).ComboList = TabIndexEditorList
                        Case .Item(.Row, "PropEnum") = "ActionCmd"
                            .Cols(3).ComboList = GetCmdComboList(DesignerForm)
                        Case .Item(.Row, "PropEnum") = "TemplateEditableGrid"
                            .Cols(3).ComboList = Me.GetTemplateEditableGrid(DesignerForm.Page)
                    End Select
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns "|name" for each EasyGrid found under Container, recursing into docking tab pages,
    ''' group boxes, panels and both halves of a split container. Other controls, including grids
    ''' inside other container types, are skipped. With no grid found the result stays Nothing, so
    ''' the list is empty.
    ''' </summary>
    Private Function GetTemplateEditableGrid(ByVal Container As Object) As String
        For Each obj As Object In Container.Controls
            If TypeOf obj Is Easy.Win.EasyGrid Then
                ' A grid is not searched inside; its name, or its UpdateTableName when unnamed, is
                ' appended directly.
                GetTemplateEditableGrid = GetTemplateEditableGrid & "|" & IIf(obj.Name <> "", obj.Name, obj.UpdateTableName)
            ElseIf TypeOf obj Is C1DockingTab Then
                Dim i As Integer
                For i = 0 To obj.TabCount - 1
                    ' Each recursive result already carries its own leading "|", so plain
                    ' concatenation keeps the separators intact.
                    GetTemplateEditableGrid = GetTemplateEditableGrid + Me.GetTemplateEditableGrid(obj.TabPages(i))
                Next i
            ElseIf TypeOf obj Is GroupBox OrElse TypeOf obj Is Panel Then
                GetTemplateEditableGrid = GetTemplateEditableGrid + Me.GetTemplateEditableGrid(obj)
            ElseIf TypeOf obj Is SplitContainer Then
                ' Both panels are searched, Panel1 first, so its grids come earlier in the list.
                GetTemplateEditableGrid = GetTemplateEditableGrid + Me.GetTemplateEditableGrid(obj.Panel1)
                GetTemplateEditableGrid = GetTemplateEditableGrid + Me.GetTemplateEditableGrid(obj.Panel2)
            End If
        Next obj
    End Function

End Class
