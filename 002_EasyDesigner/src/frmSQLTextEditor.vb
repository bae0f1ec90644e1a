''' <summary>
''' Modal SQL text editor: OK strips tabs and returns OK, and a helper opens the operation-function
''' manager in select mode to insert a function placeholder.
''' </summary>
Public Class frmSQLTextEditor

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Removes every tab, including any inside quoted literals.
        txtSQL.Text = Replace(txtSQL.Text, vbTab, "")
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnTestSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestSQL.Click

    End Sub

    Private Sub btnInsertOperationFN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertOperationFN.Click
        Dim frm As New frmReportStyle3_OperationFCMgr
        frm.btnSelect.Visible = True

        If (frm.ShowDialog() = DialogResult.OK) Then
            ' Inserts at the caret without replacing selected text; a description "Sum" becomes
            ' "<Sum>".
            Me.txtSQL.Text = Me.txtSQL.Text.Insert(Me.txtSQL.SelectionStart, "<" & frm.EasyGrid1.Item(, "FFunctionDesc") & ">")
        End If

        frm.Dispose()
        frm = Nothing
    End Sub
End Class
