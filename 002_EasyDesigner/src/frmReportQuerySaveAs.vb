' Collects a code and name for saving a query, then closes with an OK result once both pass
' validation. The caller sets QueryType and ParentID before showing the form, because Load uses
' them to fill the parent-group picker and uniqueness is checked within one FQueryType.
Imports Easy.Win.EasyUser
Imports Easy.DB.EasyBase

Public Class frmReportQuerySaveAs

    Friend QueryType As Int32
    Friend ParentID As Int32

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Trim(Me.txtQueryID.Text) = "" Then
            MsgBox("请输入代码！", MsgBoxStyle.Exclamation, "提示")
            Me.txtQueryID.Focus()
            Exit Sub
        End If

        ' The space test trims first, so leading or trailing blanks are allowed but inner spaces
        ' are not.
        If InStr(Me.txtQueryID.Text, "'") > 0 Or InStr(Me.txtQueryID.Text, """") Or InStr(Trim(Me.txtQueryID.Text), " ") > 0 Then
            MsgBox("代码中不能有空格、引号之类字符！", MsgBoxStyle.Exclamation, "提示")
            Me.txtQueryID.Focus()
            Exit Sub
        End If


        If Trim(Me.txtQueryName.Text) = "" Then
            MsgBox("请输入名称！", MsgBoxStyle.Exclamation, "提示")
            txtQueryName.Focus()
            Exit Sub
        End If

        ' Both checks run in ADD mode, scoped to rows of this QueryType, so a code may repeat
        ' under another type.
        If Not EasyUser.IsUnique(Cnn, "t_r_sql_query", "FQueryID", Trim(Me.txtQueryID.Text), DBKeyAddOrEdit.ADD, "", "FQueryType=" & Me.QueryType, "指定代码已存在！", DBKeyDataType.String) Then
            Me.txtQueryID.Focus()
            Exit Sub
        End If

        If Not EasyUser.IsUnique(Cnn, "t_r_sql_query", "FQueryName", Trim(Me.txtQueryName.Text), DBKeyAddOrEdit.ADD, "", "FQueryType=" & Me.QueryType, "指定的名称已存在！", DBKeyDataType.String) Then
            txtQueryName.Focus()
            Exit Sub
        End If


        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub frmReportSaveAs_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus to the next control, including nested ones, and wraps after the
            ' last.
            Me.SelectNextControl(Me.ActiveControl, True, False, True, True)
        End If

    End Sub

    Private Sub frmReportQuerySaveAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtParentCode.Connection = Cnn
        ' QueryType 1 lists Query groups and any other value lists Where groups.
        txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='" & IIf(QueryType = 1, "Query", "Where") & "' Order by FCode"
        txtParentCode.Value() = ParentID

    End Sub

End Class
