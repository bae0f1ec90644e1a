''' <summary>
''' Picks a bill type (template) that Grid does not list yet; the caller reads EasyComboBox1 after
''' OK.
''' </summary>
Public Class frmSelBillType
    Inherits System.Windows.Forms.Form

    Friend WithEvents EasyComboBox1 As Easy.Win.Input.EasyComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Public Grid As Easy.Win.EasyGrid

    Public Sub New()
        MyBase.New()
        ' The query offers only templates whose FClass is 0, in FIndex order; FTemplateID is both
        ' the shown code and the value the caller reads.
        Me.EasyComboBox1 = ModDesign.NewPickCombo("FTemplateID:代码|FTemplateName:名称", "Select FTemplateID,FTemplateName from t_m_form Where FClass=0 Order by FIndex", "FTemplateID", "FTemplateID")
        ModDesign.AddDialogLine(Me, "单据类型：", Me.EasyComboBox1, 16)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "选择单据类型", 340, 86)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Appending "" turns a Nothing value into an empty string, so the empty check below also
        ' catches a combo with no pick.
        Dim ID As String = EasyComboBox1.Value(True) & ""
        If ID = "" Then
            MsgBox("请选择单据类型！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        ' Without a Grid only the empty check applies; with one, any row whose FTemplateID equals
        ' the pick (FindRow returns an index of 0 or more) refuses the choice.
        If Grid IsNot Nothing AndAlso Grid.FindRow(ID, 0, "FTemplateID", False, True, False) >= 0 Then
            MsgBox("指定的单据类型已存在！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        ' Setting DialogResult on a modal form closes it, so OK closes only after both checks
        ' pass.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
