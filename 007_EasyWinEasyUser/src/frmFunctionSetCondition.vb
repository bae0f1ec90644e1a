Imports Easy.Win.EasyBase
Friend Class frmFunctionSetCondition

    ''' <summary>
    ''' The caller sets this before showing the form. It selects the template for both the condition
    ''' picker and the test query.
    ''' </summary>
    Friend TemplateID As String
    Private EasyWhere As New Global.Easy.Win.EasyWhere.EasyWhere
    ''' <summary>
    ''' This holds the expression and the description joined by a tab, with commas and semicolons
    ''' escaped. It is read on load and rewritten only by OK, so Cancel leaves the caller's value
    ''' unchanged.
    ''' </summary>
    Friend Condition As String

    Private Sub btnClearCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearCondition.Click
        txtConditionExpr.Text = "" : txtConditionDesc.Text = ""
    End Sub

    Private Sub btnSetCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCondition.Click
        ' The text boxes are replaced only when GetWhere returns True; otherwise they keep their
        ' current text.
        If EasyWhere.GetWhere(TemplateID, Global.Easy.Win.EasyWhere.QueryTypeEnum.BillBase, Nothing, True) Then
            txtConditionExpr.Text = EasyWhere.WhereString : txtConditionDesc.Text = EasyWhere.WhereDepiction
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The expression and the description must be both filled or both empty. Only the
        ' expression is trimmed for this check.
        If Trim(txtConditionExpr.Text) <> "" And txtConditionDesc.Text = "" Then
            MsgBox("请输入条件描述！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示")) : Exit Sub
        End If
        If Trim(txtConditionExpr.Text) = "" And txtConditionDesc.Text <> "" Then
            MsgBox("请输入条件表达式！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示")) : Exit Sub
        End If
        If Trim(txtConditionExpr.Text) <> "" And txtConditionDesc.Text <> "" Then
            ' For example, expression "A,B;C" and description "x" become "A′B″C", a tab, then "x".
            Condition = ESCCondition(Trim(txtConditionExpr.Text)) & vbTab & ESCCondition(txtConditionDesc.Text)
        Else
            Condition = ""
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmFunctionSetCondition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmFunctionSetCondition", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        Dim iCondition As String

        ' This reverses the escaping and then takes the first and second tab-separated pieces.
        iCondition = UnESCCondition(Condition)
        txtConditionExpr.Text = EasyFc.GetSubString(iCondition, vbTab, 1)
        txtConditionDesc.Text = EasyFc.GetSubString(iCondition, vbTab, 2)
    End Sub

    Private Function ESCCondition(ByVal value As String) As String
        Dim iInd As Integer

        iInd = InStr(value, ",")
        While iInd > 0
            ' Each pass rebuilds the string around the first comma, changing it to ′, and searches
            ' again until no comma is left. Semicolons are then changed to ″ the same way.
            value = Microsoft.VisualBasic.Left(value, iInd - 1) & "′" & Mid(value, iInd + 1)
            iInd = InStr(value, ",")
        End While
        iInd = InStr(value, ";")
        While iInd > 0
            value = Microsoft.VisualBasic.Left(value, iInd - 1) & "″" & Mid(value, iInd + 1)
            iInd = InStr(value, ";")
        End While
        Return value
    End Function

    Private Sub btnTestCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestCondition.Click
        Dim iSQL As String, iUpdateTableName As String
        If Trim(txtConditionExpr.Text) = "" Then Exit Sub
        ' Single quotes in TemplateID are doubled so that it fits in the SQL literal.
        iUpdateTableName = m_Cnn.GetSingleValue("Select FUpdateTableName from t_m_form where FTemplateID='" & Replace(TemplateID, "'", "''") & "'")
        ' The user's expression is wrapped in parentheses so that an Or inside it stays grouped
        ' under the FBillID=0 filter. Validity is judged only by ValiditySQL, whose error text is
        ' shown when it fails.
        iSQL = MiriBex.GetBillBaseSQL(TemplateID, True) & " Where " & iUpdateTableName & ".FBillID=0 And (" & Trim(txtConditionExpr.Text) & ")"
        If m_Cnn.ValiditySQL(iSQL) Then
            MsgBox("条件表达式正确！", MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
        Else
            MsgBox("条件表达式错误，原因：" & m_Cnn.ErrDescription, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Sub
    '还原 ESCCondition 替换的逗号和分号
    Private Function UnESCCondition(ByVal value As String) As String
        ' Appending "" turns Nothing into an empty string before the replacements run.
        Return Replace(Replace(value & "", "′", ","), "″", ";")
    End Function

End Class
