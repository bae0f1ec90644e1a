''' <summary>
''' The business functions usable in report expressions (t_r_ud_fc): a name with its parameters
''' mapped to a SQL Server function. New, edit and delete go through
''' frmReportStyle3_OperationFCEdit; with btnSelect shown it also picks a function, whose
''' FFunctionDesc ("name(paras)") the caller reads from EasyGrid1.
''' </summary>
Public Class frmReportStyle3_OperationFCMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid is read-only. All changes go through the edit dialog and direct SQL, followed by
    ''' RefreshData.
    ''' </summary>
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnSelect As System.Windows.Forms.Button

    Public Sub New()
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.AllowEditing = False
        Me.EasyGrid1.ShowRowNumber = True
        ' FFunctionDesc is the name plus the parameters in brackets when FParas is not empty. For
        ' example, name "Sum" with FParas "a,b" gives "Sum(a,b)". An empty or NULL FParas fails
        ' the <>'' test and gives just "Sum".
        Me.EasyGrid1.SourceString = "Select FFunctionName,FParas,FSQLFNName,FDescript,FIndex," & _
            "FFunctionDesc=FFunctionName+case when FParas<>'' then '('+FParas+')' else '' end from t_r_ud_fc Order by FIndex"
        ModReportData.AddCol(Me.EasyGrid1, "FFunctionName", "业务函数", , 120).Update = False
        ModReportData.AddCol(Me.EasyGrid1, "FParas", "参数", , 120).Update = False
        ModReportData.AddCol(Me.EasyGrid1, "FSQLFNName", "SQL函数", , 120).Update = False
        ModReportData.AddCol(Me.EasyGrid1, "FDescript", "说明", , 200).Update = False
        ModReportData.AddCol(Me.EasyGrid1, "FFunctionDesc", "函数", , 120, , False).Update = False
        Me.btnSelect = ModReportData.NewButton("btnSelect", "选择", AddressOf btnSelect_Click)
        ' Hidden unless a caller shows it to use the form as a picker. In that mode a double-click
        ' selects instead of editing.
        Me.btnSelect.Visible = False
        Me.Controls.Add(ModReportData.GridWithButtons(Me.EasyGrid1, Me.btnSelect, _
            ModReportData.NewButton("btnNew", "新建", AddressOf btnNew_Click), _
            ModReportData.NewButton("btnEdit", "修改", AddressOf btnEdit_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click)))
        ' The panel is the first control added to the form, so Controls(0) is that panel.
        Me.Controls(0).Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(700, 380)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "业务函数"
    End Sub

    Private Sub frmReportStyle3_OperationFCMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.EasyGrid1.Connection = Cnn
        Me.EasyGrid1.Retrieve()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With no rows nothing is selected, and DialogResult is left unset.
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        If Me.btnSelect.Visible Then btnSelect_Click(sender, e) Else btnEdit_Click(sender, e)
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlg As New frmReportStyle3_OperationFCEdit
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Paras As Easy.Win.EasyDBConnection.ParameterCollection = FunctionParas(dlg)
            ' The new FIndex is one past the current maximum, or 1 in an empty table, so a new
            ' function sorts last.
            Paras.Add("@Index", CInt(Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_r_ud_fc")), SqlDbType.Int)
            ' FDescript is not set by the insert.
            Cnn.Execute("Insert into t_r_ud_fc(FFunctionName,FParas,FSQLFNName,FIndex) Values(@Name,@Paras,@SQLName,@Index)", Paras)
            Me.EasyGrid1.RefreshData()
        End If
        dlg.Dispose()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        Dim dlg As New frmReportStyle3_OperationFCEdit
        ' The dialog is filled from the current row before it is shown.
        dlg.FN_Name = ModReportData.CellText(Me.EasyGrid1.Item(, "FFunctionName"))
        dlg.FN_Paras = ModReportData.CellText(Me.EasyGrid1.Item(, "FParas"))
        dlg.FN_SQLName = ModReportData.CellText(Me.EasyGrid1.Item(, "FSQLFNName"))
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Paras As Easy.Win.EasyDBConnection.ParameterCollection = FunctionParas(dlg)
            ' The update matches rows by name, using the dialog's FN_Name once the dialog has
            ' closed.
            Paras.Add("@OldName", dlg.FN_Name, SqlDbType.NVarChar)
            Cnn.Execute("Update t_r_ud_fc Set FFunctionName=@Name,FParas=@Paras,FSQLFNName=@SQLName Where FFunctionName=@OldName", Paras)
            Me.EasyGrid1.RefreshData()
        End If
        dlg.Dispose()
    End Sub

    ''' <summary>The values the edit dialog returns, as parameters of the insert or update.</summary>
    Private Function FunctionParas(ByVal dlg As frmReportStyle3_OperationFCEdit) As Easy.Win.EasyDBConnection.ParameterCollection
        Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
        ' Name and parameters are trimmed, while the SQL function name is taken exactly as shown
        ' in cmbFN.
        Paras.Add("@Name", Trim(dlg.txtName.Text), SqlDbType.NVarChar)
        Paras.Add("@Paras", Trim(dlg.txtParas.Text), SqlDbType.NVarChar)
        Paras.Add("@SQLName", dlg.cmbFN.Text, SqlDbType.NVarChar)
        Return Paras
    End Function

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        Dim Name As String = ModReportData.CellText(Me.EasyGrid1.Item(, "FFunctionName"))
        ' After confirmation the delete matches by name, so every row with that FFunctionName is
        ' removed.
        If MsgBox("确定删除业务函数""" & Name & """？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
        Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
        Paras.Add("@Name", Name, SqlDbType.NVarChar)
        Cnn.Execute("Delete from t_r_ud_fc Where FFunctionName=@Name", Paras)
        Me.EasyGrid1.RefreshData()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
