' Edits a condition made of a SQL filter expression and its readable description for the template
' in TemplateID, which the caller must set first. The expression can be built with the EasyWhere
' picker, checked against the template's bill query, or cleared. OK accepts the dialog only when
' both boxes are filled or both are empty.
Imports Easy.Win.EasyWhere

Friend Class frmSetMustProcCondition
    Friend TemplateID As String
    Private Sub btnClearCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearCondition.Click
        Me.txtConditionExpr.Text = ""
        Me.txtConditionDesc.Text = ""
    End Sub

    Private Sub btnSetCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCondition.Click
        Dim frmWhere As New Easy.Win.EasyWhere.EasyWhere
        frmWhere.Connection = Cnn
        frmWhere.UserID = UserID
        ' The text boxes change only when GetWhere returns True; otherwise the earlier values
        ' stay.
        If frmWhere.GetWhere(Me.TemplateID, QueryTypeEnum.BillBase, Nothing, True, Nothing) Then
            Me.txtConditionExpr.Text = frmWhere.WhereString
            Me.txtConditionDesc.Text = frmWhere.WhereDepiction
        End If
        frmWhere = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The expression is trimmed but the description is not, so a description of only spaces
        ' counts as filled.
        If Trim(Me.txtConditionExpr.Text) <> "" And Me.txtConditionDesc.Text = "" Then
            MsgBox("请输入条件描述！", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        If (Trim(Me.txtConditionExpr.Text) = "" And Me.txtConditionDesc.Text <> "") Then
            MsgBox("请输入条件表达式！", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnTestCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestCondition.Click
        If Trim(Me.txtConditionExpr.Text) = "" Then
            Exit Sub
        End If
        Dim strSQL As String
        Dim strBillID As String
        ' The update table name from t_m_form qualifies FBillID below; quotes in TemplateID are
        ' doubled.
        strBillID = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form where FTemplateID='" & Replace(Me.TemplateID, "'", "''") & "'")
        Dim tBill As New Easy.Win.MiriBex.MiriBex
        tBill.Connection = Cnn
        tBill.UserID = UserID
        strSQL = tBill.GetBillBaseSQL(Me.TemplateID, True)
        tBill = Nothing
        ' FindSQLWhere returning 0 adds " Where ", otherwise " And ". For example, "Select … From
        ' T" becomes "Select … From T Where T.FBillID=0 And (expr)". The parentheses keep an OR
        ' inside expr under the FBillID filter.
        strSQL = strSQL & IIf(ModMain.EasyWhere.FindSQLWhere(strSQL) = 0, " Where ", " And ") & strBillID & ".FBillID=0 And (" & Trim(Me.txtConditionExpr.Text) & ")"
        ' Only validity is checked here. On failure, Cnn.ErrDescription supplies the reason shown.
        If Cnn.ValiditySQL(strSQL) Then
            MsgBox("条件表达式正确！", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "提示")
        Else
            MsgBox("条件表达式错误，原因：" & Cnn.ErrDescription, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "提示")
        End If
    End Sub
End Class
