''' <summary>
''' Double-clicking EasyGrid1 closes this form with DialogResult set to OK, so a modal caller
''' receives OK.
''' </summary>
Public Class frmReportParameterNameSel

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
