' Opens the matching editor for a property-grid row whose cell button was clicked, then writes the
' confirmed value back to the selected design element and to the grid. The handler finds the
' editor kind from the text after the colon in the row's PropEnum cell, and the target from objs
' at Combo_Obj's selected index. Each branch that changes something first records an
' "EditProperty" undo step built from the page's current selection, then sets the element's
' property, rewrites the row's PropValue cell and sets DesignerForm.Edited. Several branches apply
' the new value to every compatible selected element rather than only the combo's object.
Imports C1.Win.C1FlexGrid


Partial Public Class frmPrintProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Since ctl is declared As Object, every property read or written on it is late-bound and
    ''' resolved by the runtime type. A type that lacks the named member raises an exception at the
    ''' moment of the call. Element kinds are told apart by comparing GetType.Name strings, so a
    ''' renamed or subclassed type falls through to a Case Else branch or to no branch at all.
    ''' </summary>
    Private Sub PropGrid_CellButtonClick(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.CellButtonClick

        ' This is the element whose current values seed each dialog. Several For Each loops below
        ' reuse ctl as their loop variable, so after such a loop it refers to the last selected
        ' element, not this one.
        Dim ctl As Object = objs(Combo_Obj.SelectedIndex) '选择对象
        ' These are the elements selected on the design page, which may differ from ctl. Every
        ' undo step below is built from this list, and the multi-element branches apply the new
        ' value across it.
        Dim selObjs() = ModDesign.GetSelObjs(DesignerForm.Page)

        ' The editor key is whatever follows the first colon. For "xx:Font", InStr gives 3 and Mid
        ' starts at 4, giving "Font". With no colon, InStr gives 0, so Mid starts at 1 and the
        ' whole cell is used as the key.
        Select Case Mid(PropGrid(PropGrid.Row, "PropEnum"), InStr(PropGrid(PropGrid.Row, "PropEnum"), ":") + 1)
            ' The dialog result is ignored. After the page-setup form closes, the row gets the
            ' page name and the dimension and margin rows are refreshed from DesignerForm, whether
            ' or not anything changed.
            Case "PageSet" '页面属性
                Dim frm As frmPrintPageSet
                frm = New frmPrintPageSet
                frm.DesignerForm = Me.DesignerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                PropGrid(PropGrid.Row, "PropValue") = DesignerForm.PageName
                ' These rows are refreshed with False as the last argument, while the Text branch
                ' passes True. No undo step is recorded in this branch.
                SetPropertyToPropGrid("PageWidth", DesignerForm.PageWidth, False)
                SetPropertyToPropGrid("PageHeight", DesignerForm.PageHeight, False)
                SetPropertyToPropGrid("PageDirection", DesignerForm.PageDirection, False)
                SetPropertyToPropGrid("PageCount", DesignerForm.PageCount, False)
                SetPropertyToPropGrid("MarginLeft", DesignerForm.MarginLeft, False)
                SetPropertyToPropGrid("MarginRight", DesignerForm.MarginRight, False)
                SetPropertyToPropGrid("MarginTop", DesignerForm.MarginTop, False)
                SetPropertyToPropGrid("MarginBottom", DesignerForm.MarginBottom, False)

            Case "Text" '内容
                Dim frm As frmTextEditor
                ' The editor starts with the row's current text. The comparison below reads the
                ' cell through e.Row, while the editor was seeded through PropGrid.Row.
                frm = New frmTextEditor(PropGrid(PropGrid.Row, "PropValue"))
                With frm
                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' Only a confirmed and actually different text records undo. The new text
                        ' goes through SetPropertyToPropGrid with the row's own PropName, not onto
                        ' ctl directly.
                        If .TextBox1.Text <> PropGrid(e.Row, "PropValue") Then
                            ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                            SetPropertyToPropGrid(PropGrid(e.Row, "PropName"), .TextBox1.Text, True)
                        End If
                    End If
                End With
                frm.Dispose()
                frm = Nothing
            Case "ExpressionBuilder"
                '表达式生成器
                Dim frm As frmExpressionBuilder
                frm = New frmExpressionBuilder
                ' The builder receives the page and the element, and its text box is filled from
                ' the grid before the dialog is shown.
                frm.DesignerPage = DesignerForm.Page

                frm.SelObj = ctl
                frm.TextBox1.Text = PropGrid(PropGrid.Row, "PropValue")
                With frm
                    ' Only these five element types show the builder; for any other type the form
                    ' is created but never displayed, and nothing changes.
                    Select Case ctl.GetType.Name
                        Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton", "BarCode", "BarCode2"
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                ' The text is trimmed both for the comparison and for storage, so
                                ' editing " a+b " when the stored value is "a+b" counts as
                                ' unchanged and records no undo.
                                If Trim(.TextBox1.Text) <> ctl.DB_Expression Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    ctl.DB_Expression = Trim(.TextBox1.Text)

                                    PropGrid(PropGrid.Row, "PropValue") = Trim(.TextBox1.Text)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        ' Grid columns keep their expression in Expression, not DB_Expression, so
                        ' they need their own branch with the same compare-trim-store steps.
                        Case "Column"
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Trim(.TextBox1.Text) <> ctl.Expression Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    ctl.Expression = Trim(.TextBox1.Text)

                                    PropGrid(PropGrid.Row, "PropValue") = Trim(.TextBox1.Text)

                                    DesignerForm.Edited = True
                                End If
                            End If

                    End Select
                End With
                frm = Nothing
            Case "VisibleExpressionBuilder"
                '布尔表达式生成器
                Dim frm As frmBooleanExpressionBuilder
                frm = New frmBooleanExpressionBuilder
                ' Unlike the expression builder, this form is given only the page and not SelObj.
                frm.DesignerPage = DesignerForm.Page
                frm.TextBox1.Text = PropGrid(PropGrid.Row, "PropValue")
                With frm
                    Select Case ctl.GetType.Name
                        ' This list is wider than the expression builder's and includes images,
                        ' grids, labels, lines and panels, all read and written through
                        ' DB_VisibleExpress.
                        Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton", "EasyImage", "EasyGrid", "Column", _
                             "EasyLabel", "Line", "Panel"
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                ' The same trim-then-compare rule applies: whitespace-only edits
                                ' are not treated as changes.
                                If Trim(.TextBox1.Text) <> ctl.DB_VisibleExpress Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    ctl.DB_VisibleExpress = Trim(.TextBox1.Text)

                                    PropGrid(PropGrid.Row, "PropValue") = Trim(.TextBox1.Text)
                                    DesignerForm.Edited = True
                                End If
                            End If
                    End Select
                End With
                frm = Nothing
            Case "Font"
                '字体
                Dim fc As New System.Drawing.FontConverter
                Dim fDilog As New FontDialog

                With fDilog
                    Select Case ctl.GetType.Name
                        Case "EasyLabel"
                            ' The original font is kept so the dialog result can be compared with
                            ' it; Font.Equals compares the font's properties, so reopening the
                            ' dialog and confirming the same font records nothing.
                            Dim Font As Font
                            Font = ctl.Font
                            .Font = ctl.Font
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Font, Font) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    ' The new font is applied to every selected label and to the
                                    ' main Font of every selected text, check and radio box; other
                                    ' selected types are skipped.
                                    For Each ctl In selObjs
                                        Select Case ctl.GetType.Name
                                            Case "EasyLabel"
                                                ctl.Font = .Font

                                            Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton"
                                                ctl.Font = .Font
                                        End Select
                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Font)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        Case "EasyGrid"
                            Dim Font As Font
                            Font = ctl.Font
                            .Font = ctl.Font
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Font, Font) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    ' A grid's body, fixed and footer fonts are all set to the one
                                    ' chosen font, on ctl alone.
                                    ctl.Font = .Font
                                    ctl.FixedFont = .Font
                                    ctl.FooterFont = .Font
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Font)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        Case "Column"
                            Dim Font As Font
                            Font = ctl.Font
                            .Font = ctl.Font
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Font, Font) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    ' A column's font is set on that column alone, even when other
                                    ' elements are selected.
                                    ctl.Font = .Font
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Font)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        Case Else
                            Dim Font As Font
                            ' Other element types carry two font rows; the row's PropName decides
                            ' which of the two seeds the dialog and which one is written.
                            Select Case PropGrid(PropGrid.Row, "PropName")
                                Case "LabelFont"
                                    Font = ctl.LabelFont
                                Case "Font"
                                    Font = ctl.Font
                            End Select
                            .Font = Font
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Font, Font) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    For Each ctl In selObjs
                                        Select Case PropGrid(PropGrid.Row, "PropName")
                                            ' For the LabelFont row, boxes take it as LabelFont,
                                            ' while selected labels take it as their main Font.
                                            Case "LabelFont"
                                                Select Case ctl.GetType.Name
                                                    Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton"
                                                        ctl.LabelFont = .Font
                                                    Case "EasyLabel"
                                                        ctl.Font = .Font
                                                End Select
                                            ' For the Font row, boxes, labels and barcodes take it
                                            ' as Font; any other selected type is left alone.
                                            Case "Font"
                                                Select Case ctl.GetType.Name
                                                    Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton"
                                                        ctl.Font = .Font
                                                    Case "EasyLabel"
                                                        ctl.Font = .Font
                                                    Case "BarCode"
                                                        ctl.Font = .Font
                                                End Select
                                        End Select

                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Font)
                                    DesignerForm.Edited = True
                                End If
                            End If
                    End Select
                End With
                fDilog = Nothing
                fc = Nothing
            Case "Color" '色彩

                ' The converter turns the chosen color into the string shown in the PropValue
                ' cell.
                Dim fc As New System.Drawing.ColorConverter
                Dim fColor As New ColorDialog
                ' Value holds the color before editing; Color.Equals compares the ARGB value and
                ' the named state, so the same ARGB reached through a named color and an unnamed
                ' one can still count as a change.
                Dim Value As Color

                With fColor
                    Select Case ctl.GetType.Name
                        Case "EasyLabel"
                            Select Case PropGrid(PropGrid.Row, "PropName")
                                ' A label's BackColor row updates BackColor on every selected
                                ' label and ignores other selected types.
                                Case "BackColor"
                                    Value = ctl.BackColor

                                    .Color = ctl.BackColor
                                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        If Not Object.Equals(.Color, Value) Then
                                            ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                            For Each ctl In selObjs
                                                Select Case ctl.GetType.Name
                                                    Case "EasyLabel"
                                                        ctl.BackColor = .Color
                                                End Select
                                            Next
                                            PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                            DesignerForm.Edited = True
                                        End If
                                    End If
                                ' Any other color row on a label is treated as a text color:
                                ' selected labels get ForeColor and selected boxes get
                                ' LabelForeColor.
                                Case Else
                                    Value = ctl.ForeColor

                                    .Color = ctl.ForeColor
                                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        If Not Object.Equals(.Color, Value) Then
                                            ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                            For Each ctl In selObjs
                                                Select Case ctl.GetType.Name
                                                    Case "EasyLabel"
                                                        ctl.ForeColor = .Color
                                                    Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton"
                                                        ctl.LabelForeColor = .Color
                                                End Select
                                            Next
                                            PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                            DesignerForm.Edited = True
                                        End If
                                    End If
                            End Select
                        Case "EasyGrid"
                            ' For a grid, the BackColor row edits FixedBackColor and every other
                            ' color row edits FixedForeColor, on ctl only.
                            Select Case PropGrid(PropGrid.Row, "PropName")
                                Case "BackColor"
                                    Value = ctl.FixedBackColor
                                Case Else
                                    Value = ctl.FixedForeColor

                            End Select
                            .Color = Value
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Color, Value) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    Select Case PropGrid(PropGrid.Row, "PropName")
                                        Case "BackColor"
                                            ctl.FixedBackColor = .Color
                                        Case Else
                                            ctl.FixedForeColor = .Color
                                    End Select
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        Case "Column"
                            ' Column colors go straight to BackColor or ForeColor on this column
                            ' only, without walking the selection.
                            Select Case PropGrid(PropGrid.Row, "PropName")
                                Case "BackColor"
                                    Value = ctl.BackColor

                                    .Color = ctl.BackColor
                                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        If Not Object.Equals(.Color, Value) Then
                                            ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                            ctl.BackColor = .Color
                                            PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                            DesignerForm.Edited = True
                                        End If
                                    End If
                                Case Else
                                    Value = ctl.ForeColor

                                    .Color = ctl.ForeColor
                                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        If Not Object.Equals(.Color, Value) Then
                                            ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                            ctl.ForeColor = .Color
                                            PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                            DesignerForm.Edited = True
                                        End If
                                    End If
                            End Select

                        ' A line has a single color, BorderColor, which is applied to every
                        ' selected Line whatever row was clicked.
                        Case "Line"
                            Value = ctl.BorderColor

                            .Color = ctl.BorderColor
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Color, Value) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    For Each ctl In selObjs
                                        If ctl.GetType.Name = "Line" Then
                                            ctl.BorderColor = .Color
                                        End If
                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        Case "BarCode"
                            ' A barcode row other than ForeColor or BackColor leaves Value at its
                            ' default.
                            Select Case PropGrid(PropGrid.Row, "PropName")
                                Case "ForeColor"
                                    Value = ctl.ForeColor
                                Case "BackColor"
                                    Value = ctl.BackColor
                            End Select

                            .Color = Value
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Color, Value) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                                    ' Only selected barcodes receive the color, into the property
                                    ' named by the row.
                                    For Each ctl In selObjs
                                        If ctl.GetType.Name = "BarCode" Then
                                            Select Case PropGrid(PropGrid.Row, "PropName")
                                                Case "ForeColor"
                                                    ctl.ForeColor = .Color
                                                Case "BackColor"
                                                    ctl.BackColor = .Color
                                            End Select
                                        End If
                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        Case Else
                            ' In the remaining case, LabelForeColor or ForeColor seeds the dialog;
                            ' a row with any other name leaves Value at its default.
                            Select Case PropGrid(PropGrid.Row, "PropName")
                                Case "LabelForeColor"
                                    Value = ctl.LabelForeColor
                                Case "ForeColor"
                                    Value = ctl.ForeColor
                            End Select

                            .Color = Value

                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Color, Value) Then
                                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))

                                    Select Case PropGrid(PropGrid.Row, "PropName")
                                        ' For LabelForeColor, labels take the color as ForeColor
                                        ' and boxes take it as LabelForeColor, so one row recolors
                                        ' the caption text of both kinds.
                                        Case "LabelForeColor"
                                            For Each ctl In selObjs
                                                Select Case ctl.GetType.Name
                                                    Case "EasyLabel"
                                                        ctl.ForeColor = .Color
                                                    Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton"
                                                        ctl.LabelForeColor = .Color
                                                End Select
                                            Next
                                        ' For ForeColor, only text, check and radio boxes are
                                        ' recolored; selected labels keep their color.
                                        Case "ForeColor"
                                            For Each ctl In selObjs
                                                Select Case ctl.GetType.Name
                                                    Case "EasyTextBox", "EasyCheckBox", "EasyRadioButton"
                                                        ctl.ForeColor = .Color
                                                End Select
                                            Next
                                    End Select
                                    PropGrid(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                                    DesignerForm.Edited = True

                                End If
                            End If
                    End Select
                End With
                fColor = Nothing
                fc = Nothing
            Case "Image"
                '图片
                Dim ofd As New System.Windows.Forms.OpenFileDialog
                With ofd
                    ' The filter offers two entries, common picture formats first and then all
                    ' files, so any file can be chosen.
                    .Filter = "图片文件（*.bmp;*.jpg;*.png;*.ico;*.gif）|*.bmp;*.jpg;*.png;*.ico;*.gif|所有文件（*.*）|*.*"
                    If .ShowDialog() = DialogResult.OK Then
                        ' The file is read and decoded before anything changes, so a file that is
                        ' no picture (all-files filter) only gives a message and leaves the element
                        ' and the undo list as they were.
                        Try
                            ' The raw bytes are kept and stored in StoreFileData next to the
                            ' decoded image, and the image is decoded from memory rather than from
                            ' the path, so the chosen file is not kept open.
                            Dim b() As Byte = System.IO.File.ReadAllBytes(.FileName)
                            Dim ms As New System.IO.MemoryStream(b)

                            Dim img As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                            ' The stream is only dereferenced, not disposed: Image.FromStream
                            ' needs its stream to stay open for as long as the image is used.
                            ms = Nothing

                            ' The old picture is not compared here, so any confirmed picture adds an
                            ' undo step. Only ctl receives the picture, and the grid cell is not
                            ' rewritten.
                            ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))
                            ctl.StoreFileData = b
                            ctl.Image = img

                            DesignerForm.Edited = True
                        Catch ex As Exception
                            ' The message shows the file name and the exception text; nothing else
                            ' happens on failure.
                            MsgBox("读取图片" & .FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                End With
                ofd.Dispose()
                ofd = Nothing
            ' The radio-button editor works on ctl, and its Changed flag, not the dialog result,
            ' decides whether anything is applied.
            Case "EasyRadioButtons"
                Dim frm As New frmRadioButtonEdit()
                frm.obj = ctl
                frm.ShowDialog()
                If frm.Changed Then
                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(selObjs))

                    With ctl
                        ' The button list is rebuilt from scratch, one button per editor grid row
                        ' in row order, each made from the row's Name, Text and Value cells in the
                        ' primary buffer; the editor grid therefore fully replaces the old
                        ' buttons, including their order.
                        .RadioButtons.Clear()
                        For i = 0 To frm.Grid1.Rows.Count - 1
                            .RadioButtons.Add(New Easy.Win.Input.EasyRadioButton.EasyRadioButton(frm.Grid1.Item(i, "Name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True), _
                                                                     frm.Grid1.Item(i, "Text", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True), _
                                                                     frm.Grid1.Item(i, "Value", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                        Next
                        ' The layout is reset after the list is refilled, so the element's display
                        ' matches the new list.
                        .ResetLayout()
                    End With

                    ' The cell shows a fixed label with the new button count in brackets; for
                    ' example, three rows give a count of 3.
                    PropGrid(PropGrid.Row, "PropValue") = "单选按钮组（" & ctl.RadioButtons.Count & "）"
                    DesignerForm.Edited = True
                End If
                frm = Nothing
        End Select
    End Sub

End Class
