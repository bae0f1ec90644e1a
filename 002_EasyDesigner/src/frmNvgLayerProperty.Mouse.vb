' Handles mouse and selection input for the property grid and the object combo box. A double-click
' expands or collapses a tree node, runs the cell button handler for read-only button rows, or
' cycles a LIST: value and sends it through PropGrid_AfterEdit. MouseDown, MouseMove and MouseUp
' share the MouseMoveing flag, so dragging the right edge of column 1 resizes it; a right-click on
' an image row opens the context menu. Choosing an entry in Combo_Obj changes the selection on the
' designer page, then reloads properties through ReadProperty.
Imports Microsoft.Office.Interop
Imports Easy.Designer.ModDesignBase
Imports Easy.Designer.modDesign
Imports Easy.Designer.ModGridDesign
Imports Easy.Designer.ModFCDesign
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyReport
Imports Easy.commonFun
Partial Public Class frmNvgLayerProperty
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set when the left button goes down in the splitter zone and cleared when it comes up; while
    ''' it is true, MouseMove resizes column 1.
    ''' </summary>
    Private MouseMoveing As Boolean

    Public SetMainLocate As Boolean
    Public EditorEndEdit As Boolean
    Private _BeforeEditValue As String

    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu

    Private Sub PropGrid_DoubleClick(sender As Object, e As EventArgs) Handles PropGrid.DoubleClick
        With PropGrid
            If .Rows(.Row).IsNode Then
                '父
                .Rows(.Row).Node.Expanded = Not .Rows(.Row).Node.Expanded
            ElseIf Strings.Left(.Item(.Row, "PropEnum"), 16) = "Button-ReadOnly:" Then
                PropGrid_CellButtonClick(sender, Nothing)
            ElseIf .Col = .Cols.IndexOf("PropText") And Strings.Left(.Item(.Row, "PropEnum"), 5) = "LIST:" Then
                _BeforeEditValue = .Item(.Row, "PropValue")
                ' PropEnum holds text like LIST:a|b|c; Mid from position 6 drops the prefix, and
                ' the options are split on the bar.
                Dim LISTs() As String = Split(Mid(.Item(.Row, "PropEnum"), 6), "|")
                Dim i As Integer
                For i = 0 To LISTs.Length - 1
                    If LISTs(i) = .Item(.Row, "PropValue") Then Exit For
                Next
                ' Moves to the option after the current value. With options a|b|c and value c, i
                ' becomes 3 and wraps to 0, which gives a. If the value is not in the list, the
                ' loop ends at Length, so it also wraps to the first option.
                i += 1
                If i >= LISTs.Length Then
                    i = 0
                End If
                .Item(.Row, "PropValue") = LISTs(i)
                ' Calls AfterEdit directly so the cycled value follows the same path as a typed
                ' edit.
                PropGrid_AfterEdit(sender, New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Cols.IndexOf("PropValue")))
            End If
        End With
    End Sub
    Private Sub PropGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Try
                ' The zone runs from 15 pixels left to 5 pixels right of column 1's right edge,
                ' shifted by ScrollPosition.X. Any exception here is swallowed.
                If e.X >= PropGrid.Cols(1).Right - 15 + PropGrid.ScrollPosition.X And e.X <= PropGrid.Cols(1).Right + 5 + PropGrid.ScrollPosition.X Then
                    MouseMoveing = True
                End If
            Catch

            End Try
        End If
    End Sub

    Private Sub PropGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseMove
        If e.X >= PropGrid.Cols(1).Right - 15 + PropGrid.ScrollPosition.X And e.X <= PropGrid.Cols(1).Right + 5 + PropGrid.ScrollPosition.X Then
            PropGrid.Cursor = System.Windows.Forms.Cursors.VSplit
        Else
            PropGrid.Cursor = System.Windows.Forms.Cursors.Default
        End If
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso MouseMoveing Then
            ' Keeps column 1's right edge about 10 pixels past the pointer. For example, X 200,
            ' column 0 width 20 and scroll 0 give a width of 190.
            PropGrid.Cols(1).Width = e.X - PropGrid.Cols(0).Width - PropGrid.ScrollPosition.X + 10
        End If
    End Sub

    Private Sub PropGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MouseMoveing = False
        End If
        '改变图象
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso (PropGrid(PropGrid.Row, "PropName") = "Image" Or PropGrid(PropGrid.Row, "PropName") = "ActiveImage") Then
            ' Only the Image and ActiveImage rows open the menu, shown at the click point.
            C1ContextMenu1.ShowContextMenu(CType(sender, Control), New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub Combo_Obj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Obj.SelectedIndexChanged
        If EditorEndEdit Then Exit Sub
        ' The page selection changes only when Tag is empty; the properties are reloaded in every
        ' case.
        If Combo_Obj.Tag = "" Then
            '得到已选择个数
            If Combo_Obj.SelectedIndex > 0 Then
                ' With one object selected, it is deselected. With several, each stays selected
                ' but loses Main, so the new pick becomes the main object of the group.
                Dim Count As Integer = modDesign.GetSelCount(DesignerForm.Page)
                If Count = 1 Then
                    DisSelAllObj(DesignerForm.Page)
                Else
                    For Each Obj As Object In modDesign.GetSelObjs(DesignerForm.Page)
                        Obj.tag.Main = False
                    Next
                End If
                ' For a Column, its parent is selected and marked Main, and the parent's current
                ' column is set to the column's index.
                If objs(Combo_Obj.SelectedIndex).GetType.Name = "Column" Then
                    modDesign.SelObj(objs(Combo_Obj.SelectedIndex).Parent)
                    SetMainLocate = False
                    objs(Combo_Obj.SelectedIndex).Parent.Tag.Main = True
                    SetMainLocate = True
                    DirectCast(objs(Combo_Obj.SelectedIndex), Column).Parent.Col = DirectCast(objs(Combo_Obj.SelectedIndex), Column).Index
                Else
                    SelObj(objs(Combo_Obj.SelectedIndex))
                    objs(Combo_Obj.SelectedIndex).tag.Main = True
                End If
            Else
                DisSelAllObj(DesignerForm.Page)
            End If
            SetMenuForSel(DesignerForm, GetSelCount(DesignerForm.Page))
        End If
        Call ReadProperty(objs(Combo_Obj.SelectedIndex))
    End Sub

End Class
