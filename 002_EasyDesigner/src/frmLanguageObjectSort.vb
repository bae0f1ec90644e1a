' Shows the rows retrieved for Key in EasyGrid1 through the shared Cnn connection, lets the user
' reorder them by dragging or with the up and down buttons, and saves after each move; Key must be
' set before the form loads.
Imports C1.Win.C1FlexGrid

Public Class frmLanguageObjectSort
    Inherits System.Windows.Forms.Form

    Friend Key As String

    Private Sub frmLanguageObjectMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve(Key)
    End Sub

    Private Sub EasyGrid1_AfterDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles EasyGrid1.AfterDragRow
        EasyGrid1.Update()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Moves only when Row - 1 is still a valid row index.
        If EasyGrid1.Row > 0 Then
            EasyGrid1.Rows(EasyGrid1.Row).Move(EasyGrid1.Row - 1)
            EasyGrid1.Update()
        End If
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        ' With 5 rows, Row 4 is the last one, so no move happens.
        If EasyGrid1.Row < EasyGrid1.Rows.Count - 1 Then
            EasyGrid1.Rows(EasyGrid1.Row).Move(EasyGrid1.Row + 1)
            EasyGrid1.Update()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub EasyGrid1_UpdateEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.UpdateEnd
        ' Marks the form once any grid update finishes.
        Me.Tag = "Moved"
    End Sub
End Class
