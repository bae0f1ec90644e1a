''' <summary>
''' The order of a bill template's commands (pForm.Grid): the rows are dragged into place and OK
''' moves the commands of pForm into that order.
''' </summary>
Public Class frmCommandSeqMgr

    Friend pForm As frmCommandDefined

    Private Sub frmCommandSeqMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For i As Integer = 0 To pForm.Grid.Rows.Count - 1
            Dim r As Integer = EasyGrid1.Rows.Add().Index
            EasyGrid1.Item(r, "FCommandName") = pForm.Grid.Item(i, "FCommandName")
            EasyGrid1.Item(r, "FCommandText") = pForm.Grid.Item(i, "FCommandText")
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For i As Integer = 0 To EasyGrid1.Rows.Count - 1
            Dim r As Integer = pForm.Grid.FindRow(EasyGrid1.Item(i, "FCommandName") & "", 0, "FCommandName", False, True, True)
            If r <> i Then pForm.Grid.Rows.Move(r, i)
        Next
        If pForm.pForm IsNot Nothing Then pForm.pForm.Edited = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The result stays Cancel, set on this button in the designer.
        Me.Close()
    End Sub
End Class
