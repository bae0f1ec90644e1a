''' <summary>
''' Manages the rows of table t_r_syspara through a grid bound to the shared connection Cnn. Add and
''' edit open frmReportSysParaEdit, and only on OK run an SQL statement built from the trimmed,
''' SQLEncode-escaped text boxes, then refresh the grid. Edit and delete act on the grid's current
''' row, found by FKey, and do nothing when no row is selected (Row &lt; 0).
''' </summary>
Public Class frmSysParaMgr
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#End Region

    Private Sub frmReportSysParaMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection must be set before Retrieve loads the rows.
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim fm As New frmReportSysParaEdit
        fm.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Add
        If fm.ShowDialog = DialogResult.OK Then
            ' New rows always get FVisible = 1, since the dialog has no field for it.
            Cnn.Execute("Insert Into t_r_syspara(FKey,FName,FValue,FVisible)values('" & EasyFc.SQLEncode(Trim(fm.txtKey.Text)) & "','" & _
            EasyFc.SQLEncode(Trim(fm.txtName.Text)) & "','" & EasyFc.SQLEncode(Trim(fm.txtValue.Text)) & "',1)")
            EasyGrid1.RefreshData()
        End If
        fm.Dispose()
        fm = Nothing
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If EasyGrid1.Row < 0 Then Return

        Dim fm As New frmReportSysParaEdit
        fm.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Edit

        fm.txtKey.Text = EasyGrid1.Item(, "FKey")
        fm.txtName.Text = EasyGrid1.Item(, "FName")
        fm.txtValue.Text = EasyGrid1.Item(, "FValue")

        If fm.ShowDialog = DialogResult.OK Then
            ' The Where clause matches the key still in the grid, so changing FKey in the dialog
            ' renames that row.
            Cnn.Execute("Update t_r_syspara set FKey='" & EasyFc.SQLEncode(Trim(fm.txtKey.Text)) & "',FName='" & _
             EasyFc.SQLEncode(Trim(fm.txtName.Text)) & "',FValue='" & EasyFc.SQLEncode(Trim(fm.txtValue.Text)) & "' Where FKey='" & EasyFc.SQLEncode(EasyGrid1.Item(, "FKey")) & "'")
            EasyGrid1.RefreshData()
        End If
        fm.Dispose()
        fm = Nothing
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If EasyGrid1.Row < 0 Then Return
        ' Any answer but Yes cancels the delete.
        If MsgBox("确定删除选定参数信息？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
        Cnn.Execute("Delete from t_r_syspara Where FKey='" & EasyFc.SQLEncode(EasyGrid1.Item(, "FKey")) & "'")
        EasyGrid1.RefreshData()
    End Sub

End Class
