Imports Easy.Win

''' <summary>
''' Changes the name, group and comment of a bill template (and of the other templates selected in
''' the root grid, which move to the same group); an open designer of the template takes the new
''' name.
''' </summary>
Public Class frmBillTemplateEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form loads: Load reads the t_m_form row by this ID, and the save
    ''' updates the same row.
    ''' </summary>
    Public TemplateID As String
    ''' <summary>
    ''' Optional; when set, the open designer takes the new template name and caption after a save.
    ''' </summary>
    Public DesignerForm As frmBillDesigner
    ''' <summary>
    ''' Holds the name read at load, so the uniqueness check in btnOk_Click does not reject a
    ''' template that keeps its own name.
    ''' </summary>
    Private OldName As String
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
        ' Lists the groups whose FClass is 'Bill'; the stored value is FID, which is written to
        ' FParentID.
        Me.txtParentCode = ModDesign.NewPickCombo("FCode:代码|FName:名称|FID", "Select FID,FCode,FName from t_menu_tvw_group Where FClass='Bill' Order by FCode", "FCode", "FID")
        Me.txtTemplateID.Size = New System.Drawing.Size(220, 21)
        Me.txtTemplateID.ReadOnly = True
        Me.txtTemplateName.Size = New System.Drawing.Size(220, 21)
        Me.txtComment.Size = New System.Drawing.Size(220, 60)
        Me.txtComment.Multiline = True
        ' AddDialogLine returns the next y position, so each row is placed below the previous one,
        ' starting at 12.
        Dim y As Integer = ModDesign.AddDialogLine(Me, "模板代码：", Me.txtTemplateID, 12)
        y = ModDesign.AddDialogLine(Me, "模板名称：", Me.txtTemplateName, y)
        y = ModDesign.AddDialogLine(Me, "所属组：", Me.txtParentCode, y)
        ModDesign.AddDialogLine(Me, "说明：", Me.txtComment, y)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "修改单据模板", 340, 200)
    End Sub

    Private Sub frmBillTemplateEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dt As DataTable = ModDesign.GetTable(Cnn, "Select * from t_m_form Where FTemplateID=@p0", TemplateID)
        ' With no matching row the fields stay empty and OldName stays Nothing.
        If dt.Rows.Count = 0 Then Exit Sub
        txtTemplateID.Text = TemplateID
        ' Appending "" turns a DBNull column into an empty string.
        txtTemplateName.Text = dt.Rows(0)("FTemplateName") & ""
        OldName = txtTemplateName.Text
        txtComment.Text = dt.Rows(0)("FComment") & ""
        ' Val turns a missing or empty FParentID into 0.
        txtParentCode.Value(True) = Val(dt.Rows(0)("FParentID") & "")
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim Name As String = Trim(txtTemplateName.Text)
        If Name = "" Then
            MsgBox("请输入模板名称！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' The check runs in Edit mode against OldName, only among rows with FClass=0; a False
        ' result stops the save.
        If EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateName", Name, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, OldName, "FClass=0", "指定的模板名称已存在！", Easy.Win.EasyUser.DBKeyDataType.String) = False Then Exit Sub
        ' Nothing chosen gives 0, which is saved as the group ID.
        Dim ParentID As Integer = Val(txtParentCode.Value(True) & "")
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@p0", Name, System.Data.SqlDbType.NVarChar)
        Paras.Add("@p1", ParentID, System.Data.SqlDbType.Int)
        Paras.Add("@p2", txtComment.Text, System.Data.SqlDbType.NVarChar)
        Paras.Add("@p3", TemplateID, System.Data.SqlDbType.NVarChar)
        Cnn.Execute("Update t_m_form set FTemplateName=@p0,FParentID=@p1,FComment=@p2 Where FTemplateID=@p3", Paras)
        ' The other selected rows of the root grid move to the same group, but keep their name and
        ' comment; the grid's current row is skipped.
        With MainWin.frmRoot.Grid
            For r As Integer = 0 To .Rows.Count - 1
                If .Rows(r).Selected AndAlso r <> .Row Then
                    Dim p As New EasyDBConnection.ParameterCollection
                    p.Add("@p0", ParentID, System.Data.SqlDbType.Int)
                    p.Add("@p1", .Item(r, "FTemplateID") & "", System.Data.SqlDbType.NVarChar)
                    Cnn.Execute("Update t_m_form set FParentID=@p0 Where FTemplateID=@p1", p)
                End If
            Next
            ' Reloads the grid so the new name and groups show.
            .RefreshData()
        End With
        If DesignerForm IsNot Nothing Then
            DesignerForm.TemplateName = Name
            ' With TemplateID "B01" and Name "Order" the caption becomes "单据-B01-Order".
            DesignerForm.Text = "单据-" & TemplateID & "-" & Name
        End If
        ' Setting DialogResult closes a modal dialog and reports OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
