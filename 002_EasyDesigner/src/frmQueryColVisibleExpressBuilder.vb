''' <summary>
''' Dialog for building an expression as text. On load it lists each row of dtSysParas as its FKey
''' and FName joined by a space. Double-clicking an entry inserts that entry's key, the text before
''' the first space, at the caret in txtExpress. OK closes with DialogResult.OK so the caller can
''' read txtExpress.
''' </summary>
Public Class frmQueryColVisibleExpressBuilder
    '-------------------------------------------------------------------------
    Private Sub frmQueryColVisibleExpressBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---------------------------
        Dim dtSys As DataTable
        Dim drsys As DataRow
        '---------------------------
        dtSys = dtSysParas()
        For Each drsys In dtSys.Rows
            ListBox1.Items.Add(drsys("FKey") & " " & drsys("FName"))
        Next
        ' The rows were copied into the list as strings, so the table is no longer needed.
        dtSys.Dispose()
        dtSys = Nothing
    End Sub
    '-------------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '-------------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    '-------------------------------------------------------------------------
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        '---------------------------------------------------------------------
        Dim ResultText As String
        Dim j As Integer
        Dim TxtPosition As Integer
        '-------------------------------------
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        ' The caret is saved first because assigning Text resets the selection.
        TxtPosition = txtExpress.SelectionStart
        j = InStr(ListBox1.SelectedItem(), " ")
        If j > 0 Then
            ResultText = Mid(ListBox1.SelectedItem, 1, InStr(ListBox1.SelectedItem(), " ") - 1)
        Else
            ResultText = ListBox1.SelectedItem
        End If
        ' The inserted key replaces any selected text.
        txtExpress.Text = txtExpress.Text.Substring(0, txtExpress.SelectionStart) + ResultText + txtExpress.Text.Substring(txtExpress.SelectionStart + txtExpress.SelectionLength)
        '------------------------------------
        Dim ss As String
        ss = Mid(ListBox1.SelectedItem, 1, InStr(ListBox1.SelectedItem(), " ") - 1)
        ' The caret goes after the inserted key, or one step back when the key ends with ")". For
        ' example, "SUM()" inserted at 3 puts the caret at 3+5-1=7, between the parentheses.
        txtExpress.SelectionStart = (TxtPosition + Len(ss)) - IIf(Strings.Right(ss, 1) = ")", 1, 0)
        txtExpress.Focus()
        '------------------------------------
    End Sub
    '-------------------------------------------------------------------------
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clears only the expression. The list of entries is left as it is.
        txtExpress.Text = ""
    End Sub
    '-------------------------------------------------------------------------
End Class
