Imports Easy.Win

''' <summary>
''' Changes the name and comment of a print format (and, for a free template, its group); an open
''' designer of the format takes the new name.
''' </summary>
Public Class frmPrintFormatEdit
    Inherits System.Windows.Forms.Form

    Public FormatClass As Integer
    Public ParentID As String
    Public FormatID As String
    ''' <summary>
    ''' An open frmPrintDesigner of this format, or Nothing. It is used late bound to pass on the
    ''' new name.
    ''' </summary>
    Public DesignerForm As Object
    Friend WithEvents txtFormatID As System.Windows.Forms.TextBox
    Friend WithEvents txtFormatName As System.Windows.Forms.TextBox
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    ''' <summary>
    ''' The name as loaded. It is given to the uniqueness check so that keeping the current name
    ''' does not count as a clash.
    ''' </summary>
    Private OldName As String

    Public Sub New()
        MyBase.New()
        Me.txtFormatID = New System.Windows.Forms.TextBox
        Me.txtFormatName = New System.Windows.Forms.TextBox
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.txtParentCode = ModDesign.NewPickCombo("FCode:代码|FName:名称|FID", "Select FID,FCode,FName from t_menu_tvw_group Where FClass='UDFPrintTemplate' Order by FCode", "FCode", "FID")
        Me.txtFormatID.Size = New System.Drawing.Size(220, 21)
        Me.txtFormatID.ReadOnly = True
        Me.txtFormatName.Size = New System.Drawing.Size(220, 21)
        Me.txtComment.Size = New System.Drawing.Size(220, 60)
        Me.txtComment.Multiline = True
        Dim y As Integer = ModDesign.AddDialogLine(Me, "模板代码：", Me.txtFormatID, 12)
        y = ModDesign.AddDialogLine(Me, "模板名称：", Me.txtFormatName, y)
        y = ModDesign.AddDialogLine(Me, "所属组：", Me.txtParentCode, y)
        ModDesign.AddDialogLine(Me, "说明：", Me.txtComment, y)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "修改打印模板", 340, 200)
    End Sub

    Private Sub GetKeys(ByRef KeyFields() As String, ByRef KeyValues() As Object)
        ' ModPrintDesign.FormatKeys supplies the key fields and values, so loading and saving
        ' address the same row of t_pnt_form.
        ModPrintDesign.FormatKeys(FormatClass, ParentID, FormatID, KeyFields, KeyValues)
    End Sub

    Private Sub frmPrintFormatEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim KeyFields() As String = Nothing, KeyValues() As Object = Nothing
        GetKeys(KeyFields, KeyValues)
        Dim dt As DataTable = ModDesign.GetTableKeys(Cnn, "Select * from t_pnt_form", KeyFields, KeyValues)
        ' Only a free template (class 3) can change its group. If no row is found, the fields stay
        ' empty.
        txtParentCode.Enabled = FormatClass = 3
        If dt.Rows.Count = 0 Then Exit Sub
        txtFormatID.Text = FormatID
        txtFormatName.Text = dt.Rows(0)("FFormatName") & ""
        OldName = txtFormatName.Text
        txtComment.Text = dt.Rows(0)("FComment") & ""
        ' FParentID goes through Val, so an empty value becomes 0.
        If FormatClass = 3 Then txtParentCode.Value(True) = Val(dt.Rows(0)("FParentID") & "")
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim Name As String = Trim(txtFormatName.Text)
        If Name = "" Then
            MsgBox("请输入模板名称！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' The name must be unique among formats of the same class and, except for free templates,
        ' the same parent. Free templates share one name space across all groups.
        If Not EasyUser.IsUnique(Cnn, "t_pnt_form", "FFormatName", Name, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, OldName, "FClass=" & FormatClass & IIf(FormatClass <> 3, " And FParentID='" & EasyFC.SQLEncode(ParentID) & "'", ""), "指定的模板名称已存在！", Easy.Win.EasyUser.DBKeyDataType.String) Then Exit Sub
        Dim KeyFields() As String = Nothing, KeyValues() As Object = Nothing
        GetKeys(KeyFields, KeyValues)
        ' Where 1=0 returns no rows, only the column layout, so NewRow holds just the columns to
        ' write. FParentID is among them only for class 3, so other classes never change their
        ' parent.
        Dim Row As DataRow = Cnn.GetDataTable("Select FFormatName,FComment" & IIf(FormatClass = 3, ",FParentID", "") & " from t_pnt_form Where 1=0").NewRow
        Row("FFormatName") = Name
        Row("FComment") = txtComment.Text
        If FormatClass = 3 Then Row("FParentID") = Val(txtParentCode.Value(True) & "")
        ModDesign.UpdateRowKeys(Cnn, "t_pnt_form", Row, KeyFields, KeyValues)
        ' The open designer's name and title are updated so it matches without being reopened.
        If DesignerForm IsNot Nothing Then
            DesignerForm.FormatName = Name
            DesignerForm.ApplyPageSize()
        End If
        MainWin.frmRoot.Grid.RefreshData()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
