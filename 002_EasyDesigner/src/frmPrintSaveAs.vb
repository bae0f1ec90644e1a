' Checks the template code and name typed into the save-as dialog, and closes it with OK only when
' every check passes. FormatClass and ParentID must be set before OK is pressed, because they
' scope both uniqueness queries. On each failure a message is shown, focus returns to the failing
' box and the dialog stays open.
Partial Public Class frmPrintSaveAs

    Friend FormatClass As Short     '模板类别
    Friend ParentID As String       '所属单据ID

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Trim(txtFormatID.Text) = "" Then
            MsgBox("请输入模板代码！", MsgBoxStyle.Exclamation, "提示")
            txtFormatID.Focus()
            Exit Sub
        End If
        ' Only the trimmed text is tested, so outer spaces are allowed but an inner one, as in "A
        ' 1", is rejected.
        If InStr(Trim(txtFormatID.Text), "'") > 0 Or InStr(Trim(txtFormatID.Text), " ") > 0 Then
            MsgBox("代码中不能有空格、单引号之类的字符！", MsgBoxStyle.Exclamation, "提示")
            txtFormatID.Focus()
            Exit Sub
        End If
        If Trim(txtFormatName.Text) = "" Then
            MsgBox("请输入模板名称！", MsgBoxStyle.Exclamation, "提示")
            txtFormatName.Focus()
            Exit Sub
        End If
        ' The code must be unique within FormatClass. For any class but 3, it must also be unique
        ' within ParentID, for example "FClass=2 And FParentID='X'". Quotes in ParentID are
        ' doubled to keep the filter literal intact.
        If Not ModMain.EasyUser.IsUnique(ModMain.Cnn, "t_pnt_form", "FFormatID", Trim(txtFormatID.Text), Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass=" & FormatClass & IIf(FormatClass <> 3, " And FParentID='" & Replace(ParentID, "'", "''") & "'", ""), "指定的模板代码已存在！", Easy.Win.EasyUser.DBKeyDataType.[String]) Then
            txtFormatID.Focus()
            Exit Sub
        End If
        ' The name uses the same uniqueness scope as the code.
        If Not ModMain.EasyUser.IsUnique(ModMain.Cnn, "t_pnt_form", "FFormatName", Trim(txtFormatName.Text), Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass=" & FormatClass & IIf(FormatClass <> 3, " And FParentID='" & Replace(ParentID, "'", "''") & "'", ""), "指定的模板名称已存在！", Easy.Win.EasyUser.DBKeyDataType.[String]) Then
            txtFormatName.Focus()
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub frmSaveAs_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Return Then
            ' Enter moves focus forward, including to controls without a tab stop, and wraps past
            ' the last control.
            Me.SelectNextControl(Me.ActiveControl, True, False, True, True)
        End If

    End Sub

End Class
