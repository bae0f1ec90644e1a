''' <summary>
''' Dialog that checks a new code and name before saving report parameters. It returns OK only when
''' the code is non-empty and free of quotes and spaces, the name is non-empty, and neither matches
''' an existing t_r_sql_para row of the same QueryType.
''' </summary>
Public Class frmReportParameterSaveAs
    ''' <summary>
    ''' Scopes both uniqueness checks through the FQueryType filter.
    ''' </summary>
    Friend QueryType As Integer
    Friend ParentID As Integer
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Trim(txtQueryID.Text) = "" Then
            MsgBox("请输入代码！", vbExclamation, "提示")
            txtQueryID.Focus()
            Exit Sub
        ElseIf InStr(txtQueryID.Text, "'") > 0 _
              Or InStr(txtQueryID.Text, """") _
              Or InStr(Trim(txtQueryID.Text), " ") > 0 Then
            MsgBox("代码中不能有空格、引号之类字符！", vbExclamation, "提示")
            txtQueryID.Focus()
            Exit Sub
        ElseIf Trim(txtQueryName.Text) = "" Then
            MsgBox("请输入名称！", vbExclamation, "提示")
            txtQueryName.Focus()
            Exit Sub
        End If

        ' Uniqueness is checked only within the current QueryType, so the same code may exist
        ' under another type; on a duplicate, focus returns to the offending box.
        If EasyUser.IsUnique(Cnn, "t_r_sql_para", "FQueryID", Trim(txtQueryID.Text), Win.EasyUser.DBKeyAddOrEdit.Add, "", "FQueryType=" & QueryType, "指定代码已存在！", Win.EasyUser.DBKeyDataType.String) = False Then txtQueryID.Focus() : Exit Sub

        If EasyUser.IsUnique(Cnn, "t_r_sql_para", "FQueryName", Trim(txtQueryName.Text), Win.EasyUser.DBKeyAddOrEdit.Add, "", "FQueryType=" & QueryType, "指定的名称已存在！", Win.EasyUser.DBKeyDataType.String) = False Then txtQueryName.Focus() : Exit Sub

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmReportSaveAs_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus forward through every control, not only tab stops, and wraps after
            ' the last control.
            Me.SelectNextControl(Me.ActiveControl, True, False, True, True)
        End If
    End Sub

    Private Sub frmReportParameterSaveAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtParentCode.Connection = Cnn
        ' ParentID is shown in the parent-code box, which uses the shared connection.
        txtParentCode.Value = ParentID
    End Sub
End Class
