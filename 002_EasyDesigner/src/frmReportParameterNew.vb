Option Strict Off
Option Explicit On

Imports Easy
Imports Easy.Win

''' <summary>
''' Collects a code, name and comment for a new query-parameter definition under a parent node,
''' saves it to t_r_sql_para, and opens frmReportParameter for it. Three radio buttons choose the
''' query type: a basic-data category from EasyComboBox1, a bill template from EasyComboBox2, or
''' custom. The first two fill the code and name from the selected row and lock them, while custom
''' clears and unlocks them. ParentID must be set before the form loads. btnOk validates the input,
''' inserts the row and hands code, name and type to the editor form.
''' </summary>
Public Class frmReportParameterNew
    ''' <summary>
    ''' Set by the caller before Load, which copies it into txtParentCode; that value becomes
    ''' FParentID of the inserted row.
    ''' </summary>
    Friend ParentID As Integer

    Private Sub frmReportParameterNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The shared Cnn is also used by the insert in btnOk.
        txtParentCode.Connection = Cnn
        txtParentCode.Value = ParentID
        EasyComboBox1.Connection = Cnn
        EasyComboBox2.Connection = Cnn
    End Sub

    Private Sub rdoBasic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoBasic.CheckedChanged
        ' This handler fires when rdoBasic is checked and when it is unchecked, so the combo's
        ' enabled state follows the radio button.
        EasyComboBox1.Enabled = sender.Checked
        If EasyComboBox1.Value = "" Then
            txtQueryID.Text = ""
            txtQueryName.Text = ""
        Else
            txtQueryID.Text = EasyComboBox1.Field("FItemClassID")
            txtQueryName.Text = EasyComboBox1.Field("FName") & "常用查询条件"
        End If
        ' Code and name come from the selected row, so all three text boxes are locked in this
        ' mode.
        txtQueryID.ReadOnly = True
        txtQueryName.ReadOnly = True
        txtComment.ReadOnly = True
    End Sub

    Private Sub rdoBillBase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoBillBase.CheckedChanged
        EasyComboBox2.Enabled = sender.Checked
        If EasyComboBox2.Value = "" Then
            txtQueryID.Text = ""
            txtQueryName.Text = ""
        Else
            txtQueryID.Text = EasyComboBox2.Field("FTemplateID")
            txtQueryName.Text = EasyComboBox2.Field("FTemplateName") & "常用查询条件"
        End If
        txtQueryID.ReadOnly = True
        txtQueryName.ReadOnly = True
        txtComment.ReadOnly = True
    End Sub

    Private Sub rdoCustom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCustom.CheckedChanged
        EasyComboBox1.Enabled = False
        EasyComboBox2.Enabled = False
        txtQueryID.Text = ""
        txtQueryName.Text = ""
        ' Custom mode is the only one where the user types the code, name and comment.
        txtQueryID.ReadOnly = False
        txtQueryName.ReadOnly = False
        txtComment.ReadOnly = False
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Any failed check shows a message and returns before anything is saved.
        If Trim(txtQueryID.Text) = "" Then
            MsgBox("请指定代码！", MsgBoxStyle.Exclamation, "提示")
            txtQueryID.Focus()
            Exit Sub
        End If
        ' The code is placed between single quotes in the INSERT without SQLEncode, so quote
        ' characters are rejected here.
        If InStr(txtQueryID.Text, "'") > 0 Or InStr(txtQueryID.Text, """") > 0 Then
            MsgBox("代码中不能有引号字符！", MsgBoxStyle.Exclamation, "提示")
            txtQueryID.Focus()
            Exit Sub
        End If
        If Trim(txtQueryName.Text) = "" Then
            MsgBox("请指定名称！", MsgBoxStyle.Exclamation, "提示")
            txtQueryName.Focus()
            Exit Sub
        End If
        Dim QueryType As EasyWhere.QueryTypeEnum
        ' Select Case True takes the first radio button that is checked.
        Select Case True
            Case rdoCustom.Checked
                QueryType = Win.EasyWhere.QueryTypeEnum.CustomQuery
            Case rdoBasic.Checked
                If EasyComboBox1.Value = "" Then
                    MsgBox("请指定基础资料类别！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
                QueryType = Win.EasyWhere.QueryTypeEnum.Basic
            Case rdoBillBase.Checked
                If EasyComboBox2.Value = "" Then
                    MsgBox("请指定单据代码！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
                QueryType = Win.EasyWhere.QueryTypeEnum.BillBase
        End Select
        Try
            ' The code only has to be unique among rows with the same FQueryType. If IsUnique
            ' returns False, focus returns to the code box and nothing is inserted.
            If EasyUser.IsUnique(Cnn, "t_r_sql_para", "FQueryID", Trim(txtQueryID.Text), Win.EasyUser.DBKeyAddOrEdit.Add, "", "FQueryType=" & QueryType, "代码已经存在，请改用其他代码！", Win.EasyUser.DBKeyDataType.String) Then
            Else
                txtQueryID.Focus()
                Exit Sub
            End If
            Dim strSql As String
            ' FIndex is the largest FIndex under the same parent plus one. For example, siblings
            ' at 1, 2 and 5 give 6. With no siblings, IsNull turns the NULL into 0, giving 1.
            strSql = "Insert into t_r_sql_para(FParentID,FQueryID,FQueryName,FComment,FQueryType,FIndex)" & _
                "values(" & txtParentCode.Value & ",'" & _
                Trim(txtQueryID.Text) & "','" & _
                EasyFC.SQLEncode(Trim(txtQueryName.Text)) & "','" & _
                EasyFC.SQLEncode(Trim(txtComment.Text)) & "'," & _
                QueryType & "," & _
                Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_r_sql_para where FParentID=" & txtParentCode.Value) & _
                ")"
            Cnn.Execute(strSql)
            Me.Close()
            ' The new row is then opened for editing as an MDI child of MainWin, using the trimmed
            ' code and name and the chosen type.
            Dim NewReportParameter As frmReportParameter

            NewReportParameter = New frmReportParameter
            NewReportParameter.QueryID = Trim(txtQueryID.Text)
            NewReportParameter.QueryName = Trim(txtQueryName.Text)
            NewReportParameter.QueryType = QueryType
            NewReportParameter.MdiParent = MainWin
            NewReportParameter.Show()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' Errors from the uniqueness check, the insert or opening the editor are all reported
            ' here.
            MsgBox("保存查询参数定义失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub

    Private Sub EasyComboBox1_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles EasyComboBox1.ValueChanged
        ' Choosing a new category overwrites whatever is in the code and name boxes. The name is
        ' the category name followed by a fixed suffix.
        txtQueryID.Text = EasyComboBox1.Field("FItemClassID")
        txtQueryName.Text = EasyComboBox1.Field("FName") & "常用查询条件"
    End Sub

    Private Sub EasyComboBox2_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles EasyComboBox2.ValueChanged
        ' Same as above, but the code and name come from the template row.
        txtQueryID.Text = EasyComboBox2.Field("FTemplateID")
        txtQueryName.Text = EasyComboBox2.Field("FTemplateName") & "常用查询条件"
    End Sub

End Class
