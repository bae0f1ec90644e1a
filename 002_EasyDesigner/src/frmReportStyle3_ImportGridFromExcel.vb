''' <summary>
''' Lets the user pick an .xls path into txtImportFile, then closes with OK or Cancel; no file is
''' read here, so the caller must check DialogResult and the path.
''' </summary>
Public Class frmReportStyle3_ImportGridFromExcel

    Private Sub btnGetExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetExcelFile.Click
        Dim ofd As New OpenFileDialog()

        ofd.Filter = "Excel文档(*.xls)|*.xls"
        ' If the picker is cancelled, any path already in the text box stays unchanged.
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtImportFile.Text = ofd.FileName
        End If

        ofd.Dispose()
        ofd = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' DialogResult is not set here, so a modal form closed this way reports Cancel.
        Me.Close()
    End Sub
End Class
