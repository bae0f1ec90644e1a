' Edits one system parameter (key, name, value) and closes with OK only when the key and name are
' non-empty and the key passes a uniqueness check against the t_r_syspara table. The caller must
' set AddOrEdit and, when editing, fill the text boxes before showing the form, because the
' existing key is captured on Load. The form writes nothing itself; the caller reads the values
' from the text boxes after OK.
Imports Easy.Win.EasyUser

Public Class frmReportSysParaEdit

    Public AddOrEdit As DBKeyAddOrEdit

    Private OldParaKey As String

    Private Sub frmReportSysParaEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If AddOrEdit = DBKeyAddOrEdit.Add Then
            Me.Text = "添加系统参数"
        Else
            ' Keep the key as it was on opening so the edit-mode uniqueness check below can be
            ' given it alongside the new key.
            OldParaKey = Me.txtKey.Text
            Me.Text = "修改系统参数"
            txtValue.Select()
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim ParaKey As String  '参数代码
        Dim ParaName As String '参数名称
        Dim ParaValue As String '参数值

        ParaKey = Trim(Me.txtKey.Text)
        ParaName = Trim(Me.txtName.Text)
        ParaValue = Trim(Me.txtValue.Text)

        ' Checks run in order key, name, uniqueness; the first failure focuses its field and keeps
        ' the dialog open.
        If ParaKey = "" Then
            MsgBox("请指定参数代码！", MsgBoxStyle.Exclamation, "提示")
            Me.txtKey.Focus()
            Exit Sub
        End If

        If ParaName = "" Then
            MsgBox("请指定参数名称！", MsgBoxStyle.Exclamation, "提示")
            Me.txtName.Focus()
            Exit Sub
        End If

        If AddOrEdit = DBKeyAddOrEdit.Add Then
            If Not EasyUser.IsUnique(Cnn, "t_r_syspara", "FKey", ParaKey, DBKeyAddOrEdit.Add, "", "", "该参数代码已存在！", DBKeyDataType.String) Then
                Me.txtKey.Focus()
                Exit Sub
            End If
        Else
            If Not EasyUser.IsUnique(Cnn, "t_r_syspara", "FKey", ParaKey, DBKeyAddOrEdit.Edit, OldParaKey, "", "该参数代码已存在！", DBKeyDataType.String) Then
                Me.txtKey.Focus()
                Exit Sub
            End If
        End If

        ' Reached only after every check passes, so the caller sees OK only for complete input.
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKey.TextChanged
        ' Matches "PeriodDay" in any letter case and ignoring outer spaces, then overwrites the
        ' name; other keys leave the name unchanged.
        If LCase(Trim(txtKey.Text)) = "periodday" Then
            txtName.Text = "统计日"
        End If
    End Sub
End Class
