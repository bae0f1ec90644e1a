' Keeps tree views held in the base grid's row tags aligned with the grid after scrolling, and
' opens this form's help.
Imports Easy.Win.FC
Imports Easy.Win.EasyGrid

Partial Friend Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

    Private WithEvents flexgrid As C1.Win.C1FlexGrid.C1FlexGrid

    Private Sub flexgrid_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexgrid.AfterScroll
        ' Row 0 is skipped, and only rows whose tag holds a visible TreeView are moved.
        For i As Integer = 1 To Me.flxgrdBase.Rows.Count - 1
            Dim trv As TreeView = CType(Me.flxgrdBase.Rows(i).Tag, TreeView)
            If Not trv Is Nothing AndAlso trv.Visible Then
                trv.Top = Me.flxgrdBase.FlexGrid.Rows(i + 2).Bottom + Me.flxgrdBase.FlexGrid.ScrollPosition.Y
                ' The tree's right edge lands half a column plus 8 pixels right of the column's
                ' left edge, so left 100, width 60 and tree width 150 give -12 before the scroll
                ' offset.
                trv.Left = CInt(Me.flxgrdBase.FlexGrid.Cols("RecordViewPowerSet").Left - trv.Width + Me.flxgrdBase.Cols("RecordViewPowerSet").Width / 2 + 8 + Me.flxgrdBase.FlexGrid.ScrollPosition.X)
            End If
        Next
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        ModSys.Help(Me, "EasyUser", Name, "", "授权")
    End Sub
End Class
