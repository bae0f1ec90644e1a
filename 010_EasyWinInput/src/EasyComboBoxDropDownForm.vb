' Combo box drop-down form built around a grid: the current cell follows the mouse, and a grid
' click closes the drop-down. A grid Tag of "s" cancels exactly one scroll.
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Partial Public Class EasyComboBoxDropDownForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FlexGrid1_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexGrid1.BeforeScroll
        ' The flag is cleared after use, so only the next scroll is suppressed.
        If FlexGrid1.Tag = "s" Then
            e.Cancel = True
            FlexGrid1.Tag = Nothing
        End If
    End Sub

    Private Sub FlexGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid1.Click
        ' A click on row 0 leaves the drop-down open; row -1 (no current row) still closes it.
        If FlexGrid1.Row > 0 Or FlexGrid1.Row = -1 Then
            CloseDropDown()
        End If
    End Sub

    Private Sub FlexGrid1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid1.MouseMove
        ' This makes the hovered cell current before a click is handled.
        FlexGrid1.Row = FlexGrid1.MouseRow
        FlexGrid1.Col = FlexGrid1.MouseCol
    End Sub

    Private Sub btnEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CloseDropDown()
    End Sub

    Private Sub btnOpenSrc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        CloseDropDown()
    End Sub
End Class
