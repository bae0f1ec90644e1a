' Dialog for editing text, where OK strips tabs from the text, returns an OK result and closes.
Imports Easy.Win.MainMenu

Public Class frmReportTextEditor

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Tabs are removed before closing, so "a<Tab>b" leaves "ab" in TextBox1.Text for the
        ' caller.
        TextBox1.Text = Replace(TextBox1.Text, vbTab, "")
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
