''' <summary>
''' The skin schemes (t_skinproj): their order, which one is the default and which the users may
''' pick; a scheme can be made or changed (frmSkinsSet), deleted with its settings (t_skindetail)
''' or exported (.skn). OK writes the list.
''' </summary>
Public Class frmSkinsMgr
    Inherits System.Windows.Forms.Form

    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnOk As System.Windows.Forms.Button

    Public Sub New()
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.EasyGrid1.Name = "EasyGrid1"
        ' The grid's rows come from t_skinproj in FIndex order.
        ModReportData.SetupGrid(Me.EasyGrid1, "t_skinproj", "Select * from t_skinproj Order by FIndex")
        ' Dragging moves whole rows, so the user can change the order in which schemes are listed.
        Me.EasyGrid1.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        ' The scheme name is read-only here because edit, delete and export all use it as the
        ' scheme's key.
        ModReportData.AddCol(Me.EasyGrid1, "FProjName", "皮肤方案", , 200, True).AllowEditing = False
        ModReportData.AddCol(Me.EasyGrid1, "FIsDefault", "默认", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 50)
        ModReportData.AddCol(Me.EasyGrid1, "FVisible", "可选", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 50)
        ModReportData.AddCol(Me.EasyGrid1, "FIndex", "顺序", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, , False)
        Me.btnOk = ModReportData.NewButton("btnOk", "确定", AddressOf btnOk_Click)
        Me.Controls.Add(ModReportData.GridWithButtons(Me.EasyGrid1, Me.btnOk, _
            ModReportData.NewButton("btnNew", "新建", AddressOf btnNew_Click), _
            ModReportData.NewButton("btnEdit", "修改", AddressOf btnEdit_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnExport", "导出", AddressOf btnExport_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click)))
        ' Controls(0) is the panel from GridWithButtons, the only control added so far, so grid
        ' and buttons fill the form.
        Me.Controls(0).Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(480, 320)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "皮肤方案管理"
    End Sub

    Private Sub frmSkinsMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection is set in Load, before Retrieve, which needs it to read the rows.
        Me.EasyGrid1.Connection = Cnn
        Me.EasyGrid1.Retrieve()
    End Sub

    Private Sub EasyGrid1_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles EasyGrid1.ItemChanged
        ' Only one scheme is the default.
        If e.Col = Me.EasyGrid1.Cols.IndexOf("FIsDefault", True) AndAlso ModReportData.CellBool(e.NewValue) Then
            For i As Integer = 0 To Me.EasyGrid1.Rows.Count - 1
                ' The edited row is skipped so that its new True value is kept.
                If i <> e.Row AndAlso ModReportData.CellBool(Me.EasyGrid1.Item(i, "FIsDefault")) Then Me.EasyGrid1.Item(i, "FIsDefault") = 0
            Next
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The form closes only when Update reports success; otherwise it stays open with the edits
        ' still in the grid.
        If Me.EasyGrid1.Update() Then Me.Close()
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSkinsSet(Nothing)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With no rows there is no scheme to open.
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        ShowSkinsSet(ModReportData.CellText(Me.EasyGrid1.Item(, "FProjName")))
    End Sub

    ''' <summary>
    ''' The scheme's settings (frmSkinsSet): a new scheme is named and saved by its "save as", the
    ''' selected one is chosen in its list; the list here is read again afterwards.
    ''' </summary>
    Private Sub ShowSkinsSet(ByVal ProjName As String)
        Dim frm As New frmSkinsSet
        ' The action runs on Shown, after frmSkinsSet's Load has filled its controls, so loading
        ' cannot overwrite the save-as click or the chosen name; Nothing means a new scheme.
        AddHandler frm.Shown, Sub()
                                  If ProjName Is Nothing Then frm.btnSaveAs.PerformClick() Else frm.cmbSkinProj.Text = ProjName
                              End Sub
        frm.ShowDialog(Me)
        frm.Dispose()
        Me.EasyGrid1.RefreshData()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        Dim ProjName As String = ModReportData.CellText(Me.EasyGrid1.Item(, "FProjName"))
        If MsgBox("确定删除皮肤方案""" & ProjName & """？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
        ' One named parameter serves both deletes, so quotes in a scheme name cannot break the SQL
        ' text.
        Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
        Paras.Add("@Name", ProjName, SqlDbType.NVarChar)
        Cnn.BeginTrans()
        Try
            ' Details go before the scheme, inside one transaction, so either both are removed or
            ' neither is.
            Cnn.Execute("Delete from t_skindetail Where FProjName=@Name", Paras)
            Cnn.Execute("Delete from t_skinproj Where FProjName=@Name", Paras)
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("删除皮肤方案出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' The list is reread only after a commit; a failed delete exits above and leaves it as it
        ' was.
        Me.EasyGrid1.RefreshData()
    End Sub

    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        Dim ProjName As String = ModReportData.CellText(Me.EasyGrid1.Item(, "FProjName"))
        Dim sfd As New System.Windows.Forms.SaveFileDialog
        sfd.Filter = "皮肤设置文件(*.skn)|*.skn|所有文件(*.*)|*.*"
        sfd.FileName = ProjName
        If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The existing file is removed before ExportSkin writes, so the export starts from no
            ' file.
            If IO.File.Exists(sfd.FileName) Then IO.File.Delete(sfd.FileName)
            ' The success message appears only when ExportSkin returns True.
            If ModData.ExportSkin(sfd.FileName, ProjName) Then MsgBox("导出成功！", MsgBoxStyle.Information, "提示")
        End If
        sfd.Dispose()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
