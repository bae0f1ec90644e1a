''' <summary>
''' Dialog that makes the user pick one entry in a data combo box, preselected from the number kept
''' in the combo's Tag; OK closes with DialogResult.OK only when the chosen value is positive,
''' otherwise it prompts using the form caption and stays open.
''' </summary>
Public Class frmBasicSelectSingle

    Private Sub frmBasicSelectSingle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetFormLanguage("Basic.frmBasicSelectSingle", Me)
        EasyUser.SetSkin(Me)
        ' Val gives 0 for an empty or non-numeric Tag, so nothing is preselected and OK refuses.
        BasicDataComboBox1.Value = Val(BasicDataComboBox1.Tag)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If BasicDataComboBox1.Value > 0 Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        Else
            MsgBox(EasyUser.GetLanguageText("Basic.frmBasicSelectSingle.Prompt1", "请") & Text & "！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            BasicDataComboBox1.Focus()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
