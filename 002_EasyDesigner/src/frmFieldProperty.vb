' Edits the properties of the form fields in the designer's active document, backed by the
' designer's field table. The designer form must be assigned before the form loads, because
' loading takes the document and both tables from it. ReadObjectList fills a field picker from the
' document's fields and adds default rows for new fields. Picking a field makes ReadProperty
' rebuild a grouped property grid. Edits come back through PropGrid_AfterEdit, which writes them
' to the table and, for a rename, to the document itself. The array objs runs parallel to the
' picker's items, so every picker index also indexes objs.
Imports FlexGrid = C1.Win.C1FlexGrid

Public Class frmFieldProperty
    Public DesignerForm As frmDesignDocModel
    ''' <summary>
    ''' True while the left button drags the divider at the right edge of the grid's column 1; set
    ''' in MouseDown and cleared in MouseUp.
    ''' </summary>
    Private MouseMoveing As Boolean
    ''' <summary>
    ''' Field names in the same order as Combo_Obj items; slot 0 is always the blank entry "", so
    ''' index 0 means no field is selected.
    ''' </summary>
    Public objs() As Object
    Private dtField As DataTable
    Private dtFieldSrc As DataTable
    Private DOC As AxDSOFramer.AxFramerControl
    Public SetMainLocate As Boolean = True
    ''' <summary>
    ''' While true, Combo_Obj_SelectedIndexChanged does nothing; the rename branch in AfterEdit sets
    ''' it around replacing a picker item so that the grid is not reloaded in the middle of an edit.
    ''' </summary>
    Public EditorEndEdit As Boolean
    Private Sub frmFieldProperty_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Keeps the designer's show-property checkbox in step with the window, which is now going
        ' away; Top and Left are stored per form name under the product name.
        DesignerForm.chkShowProperty.Checked = False
        SaveSetting(Application.ProductName, Me.Name, "Top", CStr(Me.Top))
        SaveSetting(Application.ProductName, Me.Name, "Left", CStr(Me.Left))
    End Sub
    Private Sub frmBillProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckForIllegalCrossThreadCalls = False
        DOC = DesignerForm.Doc
        dtField = DesignerForm.dtFieldList
        dtFieldSrc = DesignerForm.dtFieldListSrc
        ' Subtotal0 is the style of the group header rows made by Subtotal in ReadProperty; giving
        ' it the normal colours makes the headers look like ordinary rows.
        With Me.PropGrid.Styles(FlexGrid.CellStyleEnum.Subtotal0)
            .BackColor = Me.PropGrid.Styles.Normal.BackColor
            .ForeColor = Me.PropGrid.Styles.Normal.ForeColor
        End With
        ReadObjectList(DesignerForm.SelField)

    End Sub
    Sub ReadObjectList(Optional ByVal FieldName As String = Nothing)
        ' Commits any open cell edit first, so the edit is not lost when the grid is rebuilt.
        PropGrid.FinishEditing()
        Dim FieldList As Collection = ModDoc.GetDocControls(Me.DOC.ActiveDocument)
        Dim rows() As DataRow
        Dim row As DataRow
        With Me.Combo_Obj
            ' When no name is passed and the picker is already filled, the current selection is
            ' kept across the refresh.
            If FieldName Is Nothing AndAlso .Items.Count > 0 Then FieldName = objs(.SelectedIndex)
            Try
                .Items.Clear()
            Catch ex As Exception

            End Try
            ' Items and objs are rebuilt together, each starting with the blank entry, so that
            ' their indexes stay aligned.
            .Items.Add("")
            ReDim objs(0)
            objs(0) = ""
            For Each col In FieldList
                .Items.Add(col)
                ReDim Preserve objs(objs.Length)
                objs(objs.Length - 1) = col
                ' A document field with no row in dtField gets a row with defaults: data type 1,
                ' release-after-fill on, not a grid (FGrid -1), every text empty. Rows are only
                ' added here and never removed.
                rows = dtField.Select("FFieldName='" & col & "'")
                If rows.Length = 0 Then
                    row = dtField.NewRow
                    row.Item("FFieldName") = col
                    row.Item("FSrcDataSet") = ""
                    row.Item("FSrcDataSetDesc") = ""
                    row.Item("FSrcField") = ""
                    row.Item("FSrcFieldDesc") = ""
                    row.Item("FDataType") = 1
                    row.Item("FExpression") = ""
                    row.Item("FFillExpress") = ""
                    row.Item("FMultiLine") = 0
                    row.Item("FStopField") = 1
                    row.Item("FScript") = ""
                    row.Item("FStatusText") = ""
                    row.Item("FGrid") = -1
                    dtField.Rows.Add(row)
                End If

            Next
        End With
        ' Changing the selection raises SelectedIndexChanged, which loads the grid and tells the
        ' designer which field is selected.
        LocateToObject(FieldName)
        FieldList = Nothing
    End Sub
    ''' <summary>
    ''' Selects the picker entry whose objs value equals FieldName. A null name, or a name no longer
    ''' in the document, falls back to index 0, the blank entry.
    ''' </summary>
    Private Sub LocateToObject(ByVal FieldName As Object)
        PropGrid.FinishEditing()
        If FieldName Is Nothing Then
            Combo_Obj.SelectedIndex = 0
        Else
            For I As Integer = 0 To objs.Length - 1
                If objs(I) = FieldName Then
                    Combo_Obj.SelectedIndex = I
                    Return

                End If
            Next
            Combo_Obj.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid for one field. The selected property and the scroll position are recorded
    ''' before the clear and restored after it. If the field has no row in dtField (for example the
    ''' blank entry), the grid stays empty.
    ''' </summary>
    Private Sub ReadProperty(ByVal FieldName As Object)
        Dim FieldInfos() As DataRow
        Dim SelPropName As String
        Dim Rowtopindex As Integer
        With Me.PropGrid
            .Redraw = False
            FieldInfos = Me.dtField.Select("FFieldName='" & FieldName & "'")
            SelPropName = ""
            If .Row >= 0 Then SelPropName = .Item(.Row, "PropName")
            Rowtopindex = .TopRow
            ' Each AddItem fills the columns in order: category, display text, property key
            ' (PropName), value, editor hint (PropEnum) and description. EnterCell and BeforeEdit
            ' read the hint to choose the editor.
            .Rows.Count = 0
            If FieldInfos.Length > 0 Then
                .AddItem("数据" & vbTab & "名称" & vbTab & "FFieldName" & vbTab & FieldInfos(0).Item("FFieldName") & vbTab & "" & vbTab & "域名称，须唯一。")
                ' The bound item is shown as "data set description.field description"; the dot
                ' appears only when the data set description is non-empty.
                .AddItem("数据" & vbTab & "绑定项" & vbTab & "FSrcFieldDesc" & vbTab & FieldInfos(0).Item("FSrcDataSetDesc") & IIf(FieldInfos(0).Item("FSrcDataSetDesc") <> "", ".", "") & FieldInfos(0).Item("FSrcFieldDesc") & vbTab & "FieldName" & vbTab & "指定绑定的数据项。")
                .AddItem("数据" & vbTab & "数据集" & vbTab & "FSrcDataSet" & vbTab & FieldInfos(0).Item("FSrcDataSet") & vbTab & "ReadOnly" & vbTab & "")
                .AddItem("数据" & vbTab & "数据字段" & vbTab & "FSrcField" & vbTab & FieldInfos(0).Item("FSrcField") & vbTab & "" & vbTab & "")
                .AddItem("数据" & vbTab & "数据类型" & vbTab & "FDataType" & vbTab & GetDataTypeName(FieldInfos(0).Item("FDataType")) & vbTab & "LIST:字符|数值|日期|逻辑|图像" & vbTab)
                ' FGrid is stored as 0 for a grid field and -1 otherwise, so any value of zero or
                ' more shows as yes.
                .AddItem("数据" & vbTab & "表格" & vbTab & "FGrid" & vbTab & IIf(FieldInfos(0).Item("FGrid") >= 0, "是", "否") & vbTab & "LIST:是|否" & vbTab & "")
                .AddItem("数据" & vbTab & "填充表达式" & vbTab & "FExpression" & vbTab & FieldInfos(0).Item("FExpression") & vbTab & "Button:Text" & vbTab & "可以是@开头的系统变量或参数，也可以是@DB:语法。如果是表格数据源，Footer1()、Footer2()表示取脚注值。")
                .AddItem("数据" & vbTab & "多行" & vbTab & "FMultiLine" & vbTab & IIf(FieldInfos(0).Item("FMultiLine"), "是", "否") & vbTab & "LIST:是|否" & vbTab & "")
                .AddItem("数据" & vbTab & "填充后释放域" & vbTab & "FStopField" & vbTab & IIf(FieldInfos(0).Item("FStopField"), "是", "否") & vbTab & "LIST:是|否" & vbTab & "")
                .AddItem("数据" & vbTab & "填充格式" & vbTab & "FFillExpress" & vbTab & FieldInfos(0).Item("FFillExpress") & vbTab & "LIST:|0.00|#,##0.00|#,##0.##|0.##|#,###.##|#,###|#.##|#.##%|0.00%|Currency|中文金额|中文金额(#.##)|中文数字|中文数字(#.##)|支票金额|支票日期|yyyy-MM-dd|yyyy-MM-dd HH:mm:ss|yyyy年MM月dd日|yyyy年MM月dd日HH时mm分ss秒|yyyy-MMM-dd|yyyy-MMMM-dd|yyyy-MM-dd dddd|English yyyy-MMM-dd|English MMM.dd,yyyy" & vbTab & "填充的格式。")
                ' Subtotal(1) clears any earlier grouping. The second call groups on column 0 and
                ' inserts a collapsible header row above each category, so property rows come
                ' after row 0.
                .Subtotal(1)
                .Subtotal(0, 0, 0, 0, "{0}")
                .TopRow = Rowtopindex
                If SelPropName <> "" Then
                    ' Exact, case-sensitive search on the property key, wrapping around; the old
                    ' selection is restored only if that property still exists.
                    Dim R As Integer = .FindRow(SelPropName, 0, .Cols("PropName").Index, True, True, True)
                    If R >= 0 Then .Row = R
                End If
            End If
            .Redraw = True
        End With
    End Sub
    Private Sub PropGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.DoubleClick
        With Me.PropGrid
            If .Row < 0 Then Exit Sub
            ' A double-click on a header row expands or collapses its group. On a LIST property in
            ' the display-text column it moves the value one step through the list.
            If .Rows(.Row).IsNode Then
                .Rows(.Row).Node.Expanded = Not .Rows(.Row).Node.Expanded
            ElseIf Strings.Left(.Item(.Row, "PropEnum"), 16) = "Button-ReadOnly:" Then
                PropGrid_CellButtonClick(sender, Nothing)
            ElseIf .Col = .Cols.IndexOf("PropText") And Strings.Left(.Item(.Row, "PropEnum"), 5) = "LIST:" Then
                Me._BeforeEditValue = .Item(.Row, "PropValue")
                ' Cycles to the next list item and wraps. Example: the list "字符|数值|日期|逻辑|图像" with
                ' value "图像" finds index 4, moves to 5, wraps to 0 and gives "字符". A value not in
                ' the list leaves the loop at Length, so it also wraps to the first item.
                Dim strSPlit As String() = Split(Mid(.Item(.Row, "PropEnum"), 6), "|")
                Dim Index As Integer
                For Index = 0 To strSPlit.Length - 1
                    If strSPlit(Index) = .Item(.Row, "PropValue") Then Exit For
                Next
                index += 1
                If index >= strSPlit.Length Then index = 0
                .Item(.Row, "PropValue") = strSPlit(index)
                ' _BeforeEditValue is set just above, so AfterEdit sees a real change and saves it
                ' as if the user had edited the cell.
                Me.PropGrid_AfterEdit(sender, New FlexGrid.RowColEventArgs(.Row, .Cols.IndexOf("PropValue")))
            End If
        End With
    End Sub
    Private Sub PropGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Try
                ' The hit zone reaches from 15 px left to 5 px right of column 1's right edge,
                ' shifted by the horizontal scroll position. MouseMove checks the same zone for
                ' its cursor.
                If (e.X >= (Me.PropGrid.Cols(1).Right - 15 + Me.PropGrid.ScrollPosition.X)) And ((e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X)) Then
                    Me.MouseMoveing = True
                End If
            Catch

            End Try

        End If
    End Sub
    Private Sub PropGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseMove
        If (e.X >= (Me.PropGrid.Cols(1).Right - 15 + Me.PropGrid.ScrollPosition.X)) And ((e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X)) Then
            Me.PropGrid.Cursor = Cursors.VSplit
        Else
            Me.PropGrid.Cursor = Cursors.Default
        End If
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso Me.MouseMoveing Then
            ' The new width is measured from the cursor to the end of column 0, corrected for
            ' scrolling, plus 10 px to offset the zone's bias to the left.
            Me.PropGrid.Cols(1).Width = e.X - Me.PropGrid.Cols(0).Width - Me.PropGrid.ScrollPosition.X + 10
        End If
    End Sub
    Private Sub PropGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.MouseMoveing = False
        End If
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Me.PropGrid.Row >= 0 AndAlso Me.PropGrid.Item(Me.PropGrid.Row, "PropName") = "Image" Then
            Me.C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub
    Private Sub Combo_Obj_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_Obj.SelectedIndexChanged
        If EditorEndEdit Then Exit Sub
        ' objs and the picker share indexes, so SelectedIndex maps straight to the field name.
        Me.ReadProperty(objs(Me.Combo_Obj.SelectedIndex))
        Me.DesignerForm.FieldSelect(objs(Me.Combo_Obj.SelectedIndex))
    End Sub
    Private Sub PropGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.AfterEdit
        Dim value As String = Me.PropGrid.Item(e.Row, e.Col)
        ' _BeforeEditValue comes from EnterCell, DoubleClick or an earlier edit; an unchanged
        ' value ends here and nothing is written.
        If value = Me._BeforeEditValue Then Exit Sub
        Dim FieldName As Object = objs(Me.Combo_Obj.SelectedIndex)
        Select Case Me.PropGrid.Item(e.Row, "PropName")
            Case "FFieldName"
                ' A new name must be non-empty and must not already be a field in the document;
                ' otherwise the cell goes back to the old name and the reason is shown in
                ' LblComment.
                If value <> "" Then
                    If Me.ContainerNameExist(value) Then
                        Me.PropGrid.Item(e.Row, "PropValue") = Me._BeforeEditValue
                        Me.LblComment.Text = "[" & value & "]已存在!"
                        Exit Sub
                    End If
                Else
                    Me.PropGrid.Item(e.Row, "PropValue") = Me._BeforeEditValue
                    Me.LblComment.Text = "名称不能为空!"
                    Exit Sub
                End If
                Try
                    ' The document field is renamed first. If the document rejects the name, the
                    ' grid is reverted and dtField is left as it was, so the two never disagree.
                    Me.DOC.ActiveDocument.FormFields(Me._BeforeEditValue).name = value
                Catch ex As Exception
                    Me.SetPropertyToPropGrid(Me.PropGrid.Item(e.Row, "PropName"), Me._BeforeEditValue, False)
                    Exit Sub
                End Try

                Dim row() As DataRow = Me.dtField.Select("FFieldName='" & Me._BeforeEditValue & "'")
                row(0).Item("FFieldName") = value
                ' The guard keeps the item replacement from reloading the grid; objs is updated
                ' next so the index still maps to the new name.
                Me.EditorEndEdit = True
                Me.Combo_Obj.Items.Item(Me.Combo_Obj.SelectedIndex) = value
                Me.EditorEndEdit = False
                Me.objs(Me.Combo_Obj.SelectedIndex) = value
            Case "FSrcFieldDesc"
                ' The chosen text is looked up by its full description in the source field table,
                ' with single quotes doubled for the filter. A match fills the data set, field and
                ' type cells without raising another AfterEdit.
                Dim rows() As DataRow = Me.dtFieldSrc.Select("FFieldFullDesc='" & Replace(value, "'", "''") & "'")
                If rows.Length > 0 Then
                    Me.SetPropertyToPropGrid("FSrcDataSet", rows(0).Item("FDataSet"), False)
                    Me.SetPropertyToPropGrid("FSrcField", rows(0).Item("FFieldName"), False)
                    Me.SetPropertyToPropGrid("FDataType", GetDataTypeName(rows(0).Item("FDataType")), False)
                Else
                    Me.SetPropertyToPropGrid("FSrcDataSet", "", False)
                    Me.SetPropertyToPropGrid("FSrcField", "", False)
                    Me.SetPropertyToPropGrid("FDataType", "", False)
                End If
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                ' The field's row gets the source's data set, field, descriptions and type. With
                ' no match the source columns are cleared and the type goes back to 1, while the
                ' grid type cell is left blank.
                If rows.Length > 0 Then
                    rowParent(0).Item("FSrcDataSet") = rows(0).Item("FDataSet")
                    rowParent(0).Item("FSrcDataSetDesc") = rows(0).Item("FDataSetDesc")
                    rowParent(0).Item("FSrcField") = rows(0).Item("FFieldName")
                    rowParent(0).Item("FSrcFieldDesc") = rows(0).Item("FFieldDesc")
                    rowParent(0).Item("FDataType") = rows(0).Item("FDataType")
                Else
                    rowParent(0).Item("FSrcDataSet") = ""
                    rowParent(0).Item("FSrcDataSetDesc") = ""
                    rowParent(0).Item("FSrcField") = ""
                    rowParent(0).Item("FSrcFieldDesc") = ""
                    rowParent(0).Item("FDataType") = 1
                End If
            Case "FSrcField"
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                If rowParent.Length > 0 Then
                    rowParent(0).Item("FSrcField") = value
                End If
            Case "FDataType"
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                If rowParent.Length > 0 Then
                    rowParent(0).Item("FDataType") = GetDataTypeID(value)
                End If
            Case "FGrid"
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                If rowParent.Length > 0 Then
                    ' Yes is stored as 0 and no as -1; ReadProperty treats any value of zero or
                    ' more as yes.
                    rowParent(0).Item("FGrid") = IIf(value = "是", 0, -1)
                End If
            Case "FExpression"
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                rowParent(0).Item("FExpression") = value
            Case "FMultiLine"
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                ' Multi-line and release-after-fill are stored as Boolean values, which
                ' ReadProperty passes to IIf to show yes or no.
                rowParent(0).Item("FMultiLine") = IIf(value = "是", True, False)
            Case "FFillExpress"
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                rowParent(0).Item("FFillExpress") = value
            Case "FStopField"
                Dim FFieldName As String = Me.GetPropertyFromPropGrid("FFieldName")
                Dim rowParent() As DataRow = Me.dtField.Select("FFieldName='" & FFieldName & "'")
                rowParent(0).Item("FStopField") = IIf(value = "是", True, False)
        End Select
    End Sub
    ''' <summary>
    ''' Checks the document's current field list rather than dtField, so names of rows without a
    ''' field in the document do not count.
    ''' </summary>
    Private Function ContainerNameExist(ByVal FieldName As String) As Boolean
        Dim FieldList As Collection = ModDoc.GetDocControls(Me.DOC.ActiveDocument)
        Return FieldList.Contains(FieldName)
    End Function
    Private Sub PropGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.EnterCell
        With Me.PropGrid
            If .Row >= 0 Then
                ' The help label shows the property's description, or its display text followed by
                ' "。" when there is none.
                If Trim(.Item(.Row, "PropDesc")) = "" Then
                    Me.LblComment.Text = .Item(.Row, "PropText") & "。"
                Else
                    Me.LblComment.Text = .Item(.Row, "PropDesc")
                End If
                ' Column 3 holds the values. Entering it records the value as the before-edit
                ' baseline and clears any earlier combo list or editor, so the editor chosen below
                ' matches only this row.
                If .Col = 3 Then
                    If .Rows(.Row).IsNode Then Exit Sub
                    _BeforeEditValue = .Item(Me.PropGrid.Row, Me.PropGrid.Col)
                    CType(.Cols(3), C1.Win.C1FlexGrid.RowCol).ComboList = ""
                    CType(.Cols(3), C1.Win.C1FlexGrid.RowCol).Editor = Nothing
                    Select Case True
                        ' In the C1 grid's ComboList syntax, a leading "|" gives an editable
                        ' dropdown and "..." gives a cell button. Bound items list every
                        ' FFieldFullDesc of the source table, "Button:" rows get editable text
                        ' plus a button, and "Button-ReadOnly:" rows get only the button.
                        Case Strings.Left(.Item(.Row, "PropEnum"), 9) = "FieldName"
                            Dim ComboList As String = ""
                            If dtFieldSrc Is Nothing = False Then
                                For I As Integer = 0 To dtFieldSrc.Rows.Count - 1
                                    ComboList &= "|" & dtFieldSrc.Rows(I).Item("FFieldFullDesc")
                                Next
                            End If
                            CType(.Cols(3), C1.Win.C1FlexGrid.RowCol).ComboList = ComboList
                        Case Strings.Left(.Item(.Row, "PropEnum"), 5) = "LIST:"
                            Dim ComboList As String = Mid(.Item(.Row, "PropEnum"), 6)
                            CType(.Cols(3), C1.Win.C1FlexGrid.RowCol).ComboList = ComboList
                        Case Strings.Left(.Item(.Row, "PropEnum"), 7) = "Button:"
                            CType(.Cols(3), C1.Win.C1FlexGrid.RowCol).ComboList = "|..."
                        Case Strings.Left(.Item(.Row, "PropEnum"), 16) = "Button-ReadOnly:"
                            CType(.Cols(3), C1.Win.C1FlexGrid.RowCol).ComboList = "..."
                    End Select
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Walks a control tree depth-first and collects one "|"-prefixed name for each EasyGrid: its
    ''' UpdateTableName when set, or else its control name. It goes into docking-tab pages, panels,
    ''' group boxes and both halves of split containers; other controls are skipped.
    ''' </summary>
    Private Function GetTemplateEditableGrid(ByVal Container As Object) As String
        Dim rtn As String
        For Each Ctrl As Object In Container.Controls
            If TypeOf Ctrl Is Easy.Win.EasyGrid Then
                rtn &= "|" & IIf(Ctrl.UpdateTableName <> "", Ctrl.UpdateTableName, Ctrl.Name)
            ElseIf TypeOf Ctrl Is C1.Win.C1Command.C1DockingTab Then
                For I As Integer = 0 To Ctrl.TabCount - 1
                    rtn &= GetTemplateEditableGrid(Ctrl.TabPages(I))
                Next
            ElseIf TypeOf Ctrl Is Panel OrElse TypeOf Ctrl Is GroupBox Then
                rtn &= GetTemplateEditableGrid(Ctrl)
            ElseIf TypeOf Ctrl Is SplitContainer Then
                rtn &= GetTemplateEditableGrid(Ctrl.Panel1)
                rtn &= GetTemplateEditableGrid(Ctrl.Panel2)
            End If
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Finds the property by its key in column 2. Row 0 is the group header after subtotalling, so
    ''' only rows above 0 are written. With DoItemChange the change goes through AfterEdit and is
    ''' saved to dtField.
    ''' </summary>
    Sub SetPropertyToPropGrid(ByVal PropertyName As String, ByVal PropertyValue As String, Optional ByVal DoItemChange As Boolean = False)
        With Me.PropGrid
            Dim R As Integer = Me.PropGrid.FindRow(PropertyName, 0, 2, True, True, True)
            If R > 0 Then
                .Item(R, "PropValue") = PropertyValue
                If DoItemChange Then Me.PropGrid_AfterEdit(PropGrid, New FlexGrid.RowColEventArgs(R, .Cols("PropValue").Index))
            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns the value cell for the property key. With no such row the function returns Nothing,
    ''' so AfterEdit's table lookups then find no row.
    ''' </summary>
    Function GetPropertyFromPropGrid(ByVal PropertyName As String)
        Dim R As Integer = Me.PropGrid.FindRow(PropertyName, 0, 2, True, True, True)
        If R >= 0 Then
            Return Me.PropGrid.Item(R, "PropValue")
        End If
    End Function
    ''' <summary>
    ''' Value of the current cell before editing; AfterEdit compares against it and rolls back to
    ''' it.
    ''' </summary>
    Private _BeforeEditValue As String
    Private Sub PropGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.BeforeEdit
        With Me.PropGrid
            If e.Col = 3 Then
                ' Header rows and a hint of exactly "ReadOnly", as on the data-set row, cannot be
                ' edited.
                If .Rows(e.Row).IsNode Then e.Cancel = True
                If Strings.Left(.Item(e.Row, "PropEnum"), 9) = "ReadOnly" Then e.Cancel = True
            End If
        End With
    End Sub
    Private Sub btnExpandedAndCollapsedAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandedAndCollapsedAll.Click
        With Me.PropGrid
            Dim i As Integer

            For i = 0 To .Rows.Count - 1
                If .Rows(i).IsNode Then
                    ' A tag of "Expanded" expands every group; any other tag collapses them. The
                    ' tag then flips between "" and "Expanded", so each click does the opposite of
                    ' the one before.
                    If sender.tag = "Expanded" Then
                        .Rows(i).Node.Expanded = True
                    Else
                        .Rows(i).Node.Collapsed = True
                    End If
                End If
            Next

            If sender.tag = "" Then
                sender.tag = "Expanded"
            Else
                sender.tag = ""
            End If
        End With
    End Sub
    Private Sub PropGrid_CellButtonClick(ByVal sender As Object, ByVal e As FlexGrid.RowColEventArgs) Handles PropGrid.CellButtonClick
        Dim FieldName As Object = objs(Me.Combo_Obj.SelectedIndex)
        ' The action is the part of the hint after the first colon, so "Button:Text" and
        ' "Button-ReadOnly:Text" both give "Text".
        Dim Enum1 As String = Mid(PropGrid.Item(PropGrid.Row, "PropEnum"), InStr(PropGrid.Item(PropGrid.Row, "PropEnum"), ":") + 1)
        Select Case Enum1
            Case "Text"
                Dim TextEditor As New frmTextEditor(PropGrid.Item(PropGrid.Row, "PropValue"))
                With TextEditor
                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If .TextBox1.Text <> PropGrid.Item(e.Row, "PropValue") Then
                            ' A changed text goes through SetPropertyToPropGrid with DoItemChange,
                            ' so AfterEdit saves it against the EnterCell baseline, as a typed
                            ' edit would be.
                            Me.SetPropertyToPropGrid(Me.PropGrid.Item(e.Row, "PropName"), .TextBox1.Text, True)
                        End If
                    End If
                End With
                TextEditor.Dispose()
        End Select
    End Sub
    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        ' The grid's height follows the splitter, so the grid ends where the splitter was dropped.
        Me.PropGrid.Height = e.Y - Me.PropGrid.Top
    End Sub
    Private Sub C1DropDownControl1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1DropDownControl1.ValueChanged
        ' Any change is undone at once by restoring the value kept in Tag, so the control always
        ' shows Tag.
        Me.C1DropDownControl1.Value = Me.C1DropDownControl1.Tag
    End Sub

    Private Sub frmBillProperty_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' While the window is active, its Tag is "Actived"; Deactivate clears it to "".
        Me.Tag = "Actived"
    End Sub
    Private Sub frmBillProperty_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Me.Tag = ""
    End Sub
End Class
