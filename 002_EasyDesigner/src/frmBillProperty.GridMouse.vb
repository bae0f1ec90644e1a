' The object combo box and the property grid drive each other here. Choosing an entry in Combo_Obj
' changes the selection on the designer page and reloads the grid. LocateToObject first sets the
' combo's Tag to "locate", so moving the combo only reloads properties and leaves the selection
' alone. Mouse handlers let the user drag the right edge of grid column 1 to resize it, with
' MouseMoveing carrying the drag from MouseDown to MouseUp. Double-clicks toggle node rows, reuse
' the cell button handler, or step through LIST values.
Imports System.Data.SqlClient
Imports Easy.Win.EasyBase
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic

Partial Public Class frmBillProperty
    Inherits System.Windows.Forms.Form

    Public DesignerForm As frmBillDesigner
    Public objs() As Object
    ''' <summary>
    ''' Set only by a left press near column 1's right edge and cleared on left release; MouseMove
    ''' resizes only while it is True.
    ''' </summary>
    Private MouseMoveing As Boolean
    Public SetMainLocate As Boolean
    Public EditorEndEdit As Boolean
    Private _BeforeEditValue As String

#Region "属性状态栏"

    ''' <summary>
    ''' FinishEditing commits any open cell edit before the grid is reloaded for another object.
    ''' Nothing, or an object not found in objs, falls back to index 0.
    ''' </summary>
    Public Sub LocateToObject(ByVal obj As Object)
        Me.Combo_Obj.Tag = "locate"
        Me.PropGrid.FinishEditing()
        If obj Is Nothing Then
            Me.Combo_Obj.SelectedIndex = 0
        Else
            For i As Integer = 0 To objs.Length - 1
                If Object.Equals(objs(i), obj) Then
                    Me.Combo_Obj.SelectedIndex = i
                    Me.Combo_Obj.Tag = ""
                    Exit Sub
                End If
            Next
            Me.Combo_Obj.SelectedIndex = 0
        End If
        Me.Combo_Obj.Tag = ""
    End Sub

    Private Sub PropGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.DoubleClick
        With Me.PropGrid
            If .Rows(.Row).IsNode Then
                .Rows(.Row).Node.Expanded = Not .Rows(.Row).Node.Expanded
            ElseIf VB.Left(CStr(.Item(.Row, "PropEnum")), 16) = "Button-ReadOnly:" Then
                Me.PropGrid_CellButtonClick(sender, Nothing)
            ElseIf .Col = .Cols.IndexOf("PropText") AndAlso VB.Left(CStr(.Item(.Row, "PropEnum")), 5) = "LIST:" Then
                Me._BeforeEditValue = .Item(.Row, "PropValue")
                ' Text after the 5-character "LIST:" prefix holds "|"-separated options. For
                ' "LIST:A|B|C" with value B, the loop stops at 1 and i becomes 2, giving C. With
                ' value C, i becomes 3 and wraps to 0. An unmatched value ends the loop at
                ' arr.Length, so it wraps to the first option.
                Dim arr() As String = Split(Mid(CStr(.Item(.Row, "PropEnum")), 6), "|")
                Dim i As Integer
                For i = 0 To arr.Length - 1
                    If arr(i) = .Item(.Row, "PropValue") Then
                        Exit For
                    End If
                Next
                i = i + 1
                If i >= arr.Length Then
                    i = 0
                End If
                .Item(.Row, "PropValue") = arr(i)
                ' The value was set in code, so AfterEdit is raised by hand to run the same
                ' follow-up as a user edit.
                Me.PropGrid_AfterEdit(sender, New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Cols.IndexOf("PropValue")))
            End If
        End With
    End Sub

    Private Sub PropGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseDown
        If e.Button = MouseButtons.Left Then
            Try
                ' The hot zone runs from 15 px left to 5 px right of column 1's right edge, offset
                ' by ScrollPosition.X. Any exception is swallowed and leaves dragging off.
                If e.X >= Me.PropGrid.Cols(1).Right - 15 + Me.PropGrid.ScrollPosition.X And e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X Then
                    Me.MouseMoveing = True
                End If
            Catch
            End Try
        End If
    End Sub

    Private Sub PropGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseMove
        If e.X >= Me.PropGrid.Cols(1).Right - 15 + Me.PropGrid.ScrollPosition.X And e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X Then
            Me.PropGrid.Cursor = Cursors.VSplit
        Else
            Me.PropGrid.Cursor = Cursors.Default
        End If
        If e.Button = MouseButtons.Left AndAlso Me.MouseMoveing Then
            ' Example: X=200, column 0 width 20 and scroll 0 give a width of 200-20-0+10 = 190.
            Me.PropGrid.Cols(1).Width = e.X - Me.PropGrid.Cols(0).Width - Me.PropGrid.ScrollPosition.X + 10
        End If
    End Sub

    Private Sub PropGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseUp
        If e.Button = MouseButtons.Left Then
            Me.MouseMoveing = False
        End If
        ' The context menu appears only when the current row's PropName is "Image".
        If e.Button = MouseButtons.Right AndAlso Me.PropGrid.Item(Me.PropGrid.Row, "PropName") = "Image" Then
            Me.C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub Combo_Obj_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_Obj.SelectedIndexChanged
        ' While EditorEndEdit is set, the whole handler is skipped, including the property reload.
        If EditorEndEdit Then Exit Sub
        If Me.Combo_Obj.Tag = "" Then
            ' Index 0 clears every selection. With one object selected, that selection is cleared.
            ' With several selected, each stays selected but loses its Main flag.
            If Me.Combo_Obj.SelectedIndex > 0 Then
                Dim sc As Integer = ModDesign.GetSelCount(Me.DesignerForm.Page)
                If sc = 1 Then
                    Call ModDesign.DisSelAllObj(Me.DesignerForm.Page)
                Else
                    For Each obj As Object In ModDesign.GetSelObjs(Me.DesignerForm.Page)
                        obj.tag.Main = False
                    Next
                End If
                ' A Column cannot be selected alone, so its parent grid is selected and made Main,
                ' with SetMainLocate False during the assignment. The grid's current column moves
                ' to it only when its Index is within Cols.
                If Me.objs(Me.Combo_Obj.SelectedIndex).GetType.Name = "Column" Then
                    Call ModDesign.SelObj(Me.objs(Me.Combo_Obj.SelectedIndex).Parent)
                    Me.SetMainLocate = False
                    Me.objs(Me.Combo_Obj.SelectedIndex).Parent.Tag.Main = True
                    Me.SetMainLocate = True
                    If CType(Me.objs(Me.Combo_Obj.SelectedIndex), Easy.Win.EasyGrid.Column).Index <= CType(Me.objs(Me.Combo_Obj.SelectedIndex), Easy.Win.EasyGrid.Column).Parent.Cols.Count - 1 Then
                        CType(Me.objs(Me.Combo_Obj.SelectedIndex), Easy.Win.EasyGrid.Column).Parent.Col = CType(Me.objs(Me.Combo_Obj.SelectedIndex), Easy.Win.EasyGrid.Column).Index
                    End If
                Else
                    Call ModDesign.SelObj(Me.objs(Me.Combo_Obj.SelectedIndex))
                    Me.objs(Me.Combo_Obj.SelectedIndex).tag.Main = True
                End If
            Else
                Call ModDesign.DisSelAllObj(Me.DesignerForm.Page)
            End If
            ' Menus are refreshed to match the new selection count.
            Call ModDesign.SetMenuForSel(Me.DesignerForm, ModDesign.GetSelCount(Me.DesignerForm.Page))
        End If
        ' This runs whatever the Tag is, so a "locate" change still reloads the grid.
        Me.ReadProperty(Me.objs(Me.Combo_Obj.SelectedIndex))
    End Sub

#End Region


#Region "Control创建"
#Region " Windows 窗体设计器生成的代码 "


    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Public WithEvents PropGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents Combo_Obj As System.Windows.Forms.ComboBox

#End Region
#End Region



End Class
