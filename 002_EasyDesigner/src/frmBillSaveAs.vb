Imports Easy.Win

''' <summary>
''' Asks for the code, name, group and comment a bill template is saved under (ModData.SaveAs).
''' </summary>
Public Class frmBillSaveAs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read once in Load to preselect the group combo; appending "" turns Nothing into an empty
    ''' string, which Val maps to 0.
    ''' </summary>
    Public ParentID As Object
    Friend WithEvents txtTemplateID As System.Windows.Forms.TextBox
    Friend WithEvents txtTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.txtTemplateID = New System.Windows.Forms.TextBox
        Me.txtTemplateName = New System.Windows.Forms.TextBox
        Me.txtComment = New System.Windows.Forms.TextBox
        ' The picker displays FCode and takes FID as its value, so the group is set and read by
        ' ID.
        Me.txtParentCode = ModDesign.NewPickCombo("FCode:代码|FName:名称|FID", "Select FID,FCode,FName from t_menu_tvw_group Where FClass='Bill' Order by FCode", "FCode", "FID")
        Me.txtTemplateID.Size = New System.Drawing.Size(220, 21)
        Me.txtTemplateName.Size = New System.Drawing.Size(220, 21)
        Me.txtComment.Size = New System.Drawing.Size(220, 60)
        Me.txtComment.Multiline = True
        ' Each AddDialogLine call returns the y where the next row goes, so the rows stack down
        ' from 12 in the order written.
        Dim y As Integer = ModDesign.AddDialogLine(Me, "模板代码：", Me.txtTemplateID, 12)
        y = ModDesign.AddDialogLine(Me, "模板名称：", Me.txtTemplateName, y)
        y = ModDesign.AddDialogLine(Me, "所属组：", Me.txtParentCode, y)
        ModDesign.AddDialogLine(Me, "说明：", Me.txtComment, y)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "单据模板另存为", 340, 200)
    End Sub

    Private Sub frmBillSaveAs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Val returns 0 for an empty or non-numeric ParentID, e.g. "12" gives 12 and Nothing gives
        ' 0.
        txtParentCode.Value(True) = Val(ParentID & "")
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim Code As String = Trim(txtTemplateID.Text), Name As String = Trim(txtTemplateName.Text)
        If Code = "" OrElse Name = "" Then
            MsgBox("请输入模板代码和名称！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' The code must not contain a single quote, space or colon; any one of these rejects it.
        If InStr(Code, "'") > 0 Or InStr(Code, " ") > 0 Or InStr(Code, ":") > 0 Then
            MsgBox("代码中不能有空格、单引号、冒号之类的字符！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        ' The code must be unique across every t_m_form row, but the name check on the next line
        ' is limited to FClass=0 rows.
        If EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateID", Code, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定的模板代码已存在！", Easy.Win.EasyUser.DBKeyDataType.String) = False Then Exit Sub
        If EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateName", Name, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass=0", "指定的模板名称已存在！", Easy.Win.EasyUser.DBKeyDataType.String) = False Then Exit Sub
        ' Every check passed, so the dialog reports OK; on any failure above it stays open with no
        ' result set.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
