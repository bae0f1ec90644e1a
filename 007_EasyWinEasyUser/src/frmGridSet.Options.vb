' Event handlers for the grid settings form, keeping a preview grid in step with the editing
' controls. Each row of the settings grid stands for one preview column: changing the selected
' preview column moves the settings row, and dragging a settings row moves the matching preview
' column. Font, subtotal position, subtotal style, row-height and column-extension choices are
' applied straight to the preview grids. The dynamic row style expression is kept in
' DynamicRowStyleExpress.
Imports Easy.Win.Input

Partial Friend Class frmGridSet
    Inherits System.Windows.Forms.Form

    Private Sub PreviewGrid_AfterRowColChange(ByVal sender As Object, _
        ByVal e As Easy.Win.EasyGrid.AfterRowColChangeEventArgs) Handles PreviewGrid.AfterRowColChange
        ' The FlexGrid column index is one higher than the event's column index. Clearing the old
        ' column's border before drawing the new one leaves only the current column outlined.
        If e.OldCol >= 0 Then PreviewGrid.FlexGrid.Cols(e.OldCol + 1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Border)
        If e.NewCol >= 0 Then
            PreviewGrid.FlexGrid.Cols(e.NewCol + 1).StyleNew.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Double
            PreviewGrid.FlexGrid.Cols(e.NewCol + 1).StyleNew.Border.Color = Color.Blue
        End If
        ' Selects the settings row that describes the newly selected preview column, so both grids
        ' point at the same column.
        If Not e.NewCol = e.OldCol Then grid.Row = e.NewCol
    End Sub

    Private Sub grid_AfterDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles grid.AfterDragRow
        PreviewGrid.Cols(e.Row).Move(e.Position)
    End Sub

    Private Sub btnRemoveCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Since settings rows stand for preview columns, removing a column means deleting rows
        ' from the settings grid.
        grid.Rows.Delete()
    End Sub

    Private Sub lblGridFont_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As New FontDialog
        ' sender is late-bound, so this works for any control with a Font property. The label
        ' keeps the chosen font, and it is also copied to the preview's body, fixed and footer
        ' fonts.
        frm.Font = sender.Font
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            sender.Font = frm.Font
            PreviewGrid.Font = frm.Font
            PreviewGrid.FixedFont = frm.Font
            PreviewGrid.FooterFont = frm.Font
        End If
    End Sub

    Private Sub btnResetGridFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lblGridFont.Font = grid.Font
        PreviewGrid.Font = grid.Font
        PreviewGrid.FixedFont = grid.Font
        PreviewGrid.FooterFont = grid.Font
    End Sub

    Private Sub rdoSubtotalPosition_ValueChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        ' Rebuilding the totals right away lets the preview show subtotal rows in the new
        ' position.
        PreviewGridSubtotal.SubtotalPosition = CInt(e.NewValue)
        BuildTotals()
    End Sub

    Private Sub PreviewGridSubtotal_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Subtotal levels 1 to 6 always use styles 13 to 18. Above the data, row r is level r+1
        ' and uses style 13+r, for example row 2 gives level 3 and style 15. Below the data the
        ' order is reversed: row r is level 7-r and uses style 19-r, for example row 1 gives level
        ' 6 and style 18. Row 0 is skipped in that case.
        If PreviewGridSubtotal.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.AboveData Then
            If PreviewGridSubtotal.Row <= 5 Then
                Dim f As New frmGridSubtotalStyle

                f.Text = ModLanguage.GetLanguageText("User.FrmGridSet.String4", "合计行") & "[" & CStr(PreviewGridSubtotal.Row + 1) & "]" & ModLanguage.GetLanguageText("User.FrmGridSet.String5", "样式")
                f.PropertyGrid1.SelectedObject = PreviewGridSubtotal.Styles(13 + PreviewGridSubtotal.Row)
                f.ShowDialog()
                f.Dispose()
                f = Nothing
            End If
        ElseIf PreviewGridSubtotal.Row > 0 Then
            Dim f As New frmGridSubtotalStyle

            f.Text = ModLanguage.GetLanguageText("User.FrmGridSet.String4", "合计行") & "[" & CStr(7 - PreviewGridSubtotal.Row) & "]" & ModLanguage.GetLanguageText("User.FrmGridSet.String5", "样式")
            f.PropertyGrid1.SelectedObject = PreviewGridSubtotal.Styles(19 - PreviewGridSubtotal.Row)
            f.ShowDialog()
            f.Dispose()
            f = Nothing
        End If
    End Sub

    Private Sub btnDynStyleMgr_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim f As New frmGridDynStyleMgr
        f.Type = "行"
        f.DynamicStyleExpress = DynamicRowStyleExpress
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            DynamicRowStyleExpress = f.DynamicStyleExpress
            ' Tag holds the button's base caption. "(*)" is added while an expression is set and
            ' dropped once it is empty.
            btnDynStyleMgr.Text = btnDynStyleMgr.Tag & IIf(Not DynamicRowStyleExpress = "", "(*)", "")
        End If
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ModSys.Help(Me, "EasyUser", Me.Name, "", Text)
    End Sub

    Private Sub chkAutoSizeRows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' A fixed row height only matters when rows are not sized automatically.
        numRowHeight.Enabled = Not chkAutoSizeRows.Checked
    End Sub

    Private Sub rdoExtendCol0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The four extend options are exclusive: none, last column, all columns, or one named
        ' column. Each handler clears the other settings, and the column combo is enabled only for
        ' the named-column option.
        If rdoExtendCol0.Checked Then
            PreviewGrid.ExtendColName(False) = ""
            PreviewGrid.ExtendCols(False) = False
            PreviewGrid.ExtendLastCol = False
            cmbExtendCol.Enabled = False
        End If
    End Sub

    Private Sub rdoExtendCol1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If rdoExtendCol1.Checked Then
            PreviewGrid.ExtendColName(False) = ""
            PreviewGrid.ExtendCols(False) = False
            PreviewGrid.ExtendLastCol = True
            cmbExtendCol.Enabled = False
        End If
    End Sub

    Private Sub rdoExtendCol2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If rdoExtendCol2.Checked Then
            PreviewGrid.ExtendColName(False) = ""
            PreviewGrid.ExtendCols(False) = True
            PreviewGrid.ExtendLastCol = False
            cmbExtendCol.Enabled = False
        End If
    End Sub

    Private Sub rdoExtendCol3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If rdoExtendCol3.Checked Then
            PreviewGrid.ExtendCols(False) = False
            PreviewGrid.ExtendLastCol = False
            cmbExtendCol.Enabled = True
            PreviewGrid.ExtendColName(False) = CStr(cmbExtendCol.SelectedValue)
        End If
    End Sub

    Private Sub cmbExtendCol_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A combo change is applied only while the named-column option is selected.
        If rdoExtendCol3.Checked Then
            PreviewGrid.ExtendColName(False) = CStr(cmbExtendCol.SelectedValue)
        End If
    End Sub

End Class
