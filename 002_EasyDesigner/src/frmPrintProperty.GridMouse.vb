' Mouse and combo-box events for the property grid and the object selector. A double-click expands
' or collapses a node row, routes read-only button rows to the cell-button handler, or steps a
' LIST row to its next value. Dragging near the right edge of column 1 resizes it: MouseDown sets
' the MouseMoveing flag, MouseMove resizes while the flag is set, and MouseUp clears it. Choosing
' an entry in Combo_Obj changes the designer's selection and main object, then reloads the grid's
' properties.
Partial Public Class frmPrintProperty
	Inherits System.Windows.Forms.Form

#Region "窗体变量"

    ''' <summary>
    ''' True only from a left press inside the splitter zone until the left button is released.
    ''' MouseMove resizes only while this is set.
    ''' </summary>
    Private MouseMoveing As Boolean
    Public SetMainLocate As Boolean
    Public EditorEndEdit As Boolean
    ''' <summary>
    ''' Holds PropValue as it was before a double-click cycles it.
    ''' </summary>
    Private _BeforeEditValue As String

    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu

#End Region

#Region "属性表格事件及操作"
    Private Sub PropGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.DoubleClick

        With Me.PropGrid
            If .Rows(.Row).IsNode Then
                .Rows(.Row).Node.Expanded = Not .Rows(.Row).Node.Expanded
            ElseIf Strings.Left(.Item(.Row, "PropEnum"), 16) = "Button-ReadOnly:" Then
                Me.PropGrid_CellButtonClick(sender, Nothing)
            ElseIf .Col = .Cols.IndexOf("PropText") Then
                If Strings.Left(.Item(.Row, "PropEnum"), 5) = "LIST:" Then
                    ' If the list part starts with "|", the double-click does nothing.
                    If Mid(.Item(.Row, "PropEnum"), 6, 1) <> "|" Then
                        Dim idx As Integer
                        _BeforeEditValue = .Item(.Row, "PropValue")
                        Dim list() As String = Split(Mid(.Item(.Row, "PropEnum"), 6), "|")
                        For idx = 0 To list.Length - 1
                            If list(idx) = .Item(.Row, "PropValue") Then
                                Exit For
                            End If
                        Next
                        ' Example with list "A|B|C". Value "C" exits at 2, then 3 wraps to 0,
                        ' giving "A". A value not in the list leaves idx at Length, so it also
                        ' wraps to the first item.
                        idx += 1
                        If idx >= list.Length Then idx = 0
                        .Item(.Row, "PropValue") = list(idx)
                        ' Calls AfterEdit directly, as if the user had edited the PropValue
                        ' column, so the change goes through the normal edit path.
                        Me.PropGrid_AfterEdit(sender, New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Cols.IndexOf("PropValue")))
                    End If
                End If
            End If
        End With
    End Sub
    '在列宽改变时记录下来，准备直接改变输入和输出框的位置
    Private Sub PropGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Try
                ' The zone runs from 15 px left to 5 px right of column 1's edge, offset by the
                ' scroll position. Any exception leaves the flag unchanged.
                If e.X >= (Me.PropGrid.Cols(1).Right - 15) + Me.PropGrid.ScrollPosition.X And e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X Then
                    MouseMoveing = True
                End If
            Catch
            End Try
        End If
    End Sub
    Private Sub PropGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseMove
        If e.X >= (Me.PropGrid.Cols(1).Right - 15) + Me.PropGrid.ScrollPosition.X And e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X Then
            Me.PropGrid.Cursor = Cursors.VSplit
        Else
            Me.PropGrid.Cursor = Cursors.Default
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If MouseMoveing Then
                '记录在拖动过程中的数据随时移动
                Me.PropGrid.Cols(1).Width = e.X - Me.PropGrid.Cols(0).Width - Me.PropGrid.ScrollPosition.X + 10
            End If
        End If
    End Sub
    Private Sub PropGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            MouseMoveing = False
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' The context menu appears only on the Image row, at the click point.
            If Me.PropGrid.Item(Me.PropGrid.Row, "PropName") = "Image" Then
                Me.C1ContextMenu1.ShowContextMenu(CType(sender, Control), New System.Drawing.Point(e.X, e.Y))
            End If
        End If
    End Sub
    Private Sub Combo_Obj_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_Obj.SelectedIndexChanged
        If EditorEndEdit Then Exit Sub '如果直接从editor改的，就不管combo中的选择
        ' The selection changes only when Tag is empty. Properties are reread in either case.
        If Combo_Obj.Tag = "" Then
            ' Index 0 stands for the whole report. Other indices map into objs.
            If Combo_Obj.SelectedIndex > 0 Then
                Dim oldcount As Integer
                Dim selObj As Object
                '清除所有选择的对象，只选择要选择的对象
                oldcount = ModDesign.GetSelCount(Me.DesignerForm.Page)
                ' With several objects selected, they stay selected but lose Main, so the chosen
                ' object becomes the main one.
                If oldcount = 1 Then
                    ModDesign.DisSelAllObj(Me.DesignerForm.Page)
                Else
                    For Each selObj In ModDesign.GetSelObjs(Me.DesignerForm.Page)
                        selObj.tag.Main = False
                    Next
                End If
                If objs(Combo_Obj.SelectedIndex).GetType.Name = "Column" Then
                    ModDesign.SelObj(objs(Combo_Obj.SelectedIndex).Parent)
                    ' For a Column, the parent grid is made main with SetMainLocate off, and then
                    ' the grid's Col is moved to that column.
                    Me.SetMainLocate = False
                    objs(Combo_Obj.SelectedIndex).Parent.Tag.Main = True
                    Me.SetMainLocate = True
                    CType(objs(Combo_Obj.SelectedIndex), Easy.Win.EasyGrid.Column).Parent.Col = CType(objs(Combo_Obj.SelectedIndex), Easy.Win.EasyGrid.Column).Index
                Else
                    ModDesign.SelObj(objs(Combo_Obj.SelectedIndex))
                    objs(Combo_Obj.SelectedIndex).tag.Main = True
                End If
            Else
                '选择整个报表
                ModDesign.DisSelAllObj(Me.DesignerForm.Page)
            End If
            ModDesign.SetMenuForSel(Me.DesignerForm, CShort(ModDesign.GetSelCount(Me.DesignerForm.Page)))

        End If
        ' Runs even when Tag is non-empty. Index 0 reads objs(0).
        ReadProperty(objs(Combo_Obj.SelectedIndex))
    End Sub

#End Region
End Class
