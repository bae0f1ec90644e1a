''' <summary>
''' Dialog for choosing a table: loading hands the shared Cnn connection to the combo box, and OK
''' closes with an OK result only once a value is selected.
''' </summary>
Public Class frmSelSQLTable

    Private Sub frmSelSQLTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyComboBox1.Connection = Cnn
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' An empty value shows a warning and keeps the dialog open.
        If EasyComboBox1.Value = "" Then
            MsgBox("请选择表！", MsgBoxStyle.Exclamation, "提示")
            Return
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
