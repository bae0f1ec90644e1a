' Lets the user reorder a tree node collection: each node's text is listed in a grid row tagged
' with that node, the move buttons shift the selected row, and OK rebuilds the collection in grid
' order.
Imports Easy.Win
Public Class frmNodeSort

    ''' <summary>
    ''' Must be set before the form loads, since Load reads it.
    ''' </summary>
    Friend Nodes As TreeNodeCollection
    Private Sub frmNodeSort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nd As TreeNode

        For Each nd In Nodes
            Dim dr As EasyGrid.RowCollection.Row = Me.EasyGrid1.Rows.Add()
            dr.Item(0, True) = nd.Text
            ' Keeping the node itself lets OK re-add the same objects in the new order.
            dr.Tag = nd
            dr = Nothing
        Next
        EasyGrid1.ScrollToRow(0)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim i As Integer
        ' Clearing first keeps each node from appearing twice when the tagged nodes are re-added.
        Nodes.Clear()
        For i = 0 To EasyGrid1.Rows.Count - 1
            Nodes.Add(EasyGrid1.Rows(i).Tag)
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nodes is left untouched, so the original order stays.
        Me.Close()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' The first row cannot move further up.
        If EasyGrid1.Row > 0 Then
            EasyGrid1.Rows.Move(EasyGrid1.Row, EasyGrid1.Row - 1)
        End If
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If EasyGrid1.Row < EasyGrid1.Rows.Count - 1 Then
            EasyGrid1.Rows.Move(EasyGrid1.Row, EasyGrid1.Row + 1)
        End If
    End Sub
End Class
