Imports Easy.Win.EasyUser

''' <summary>
''' The view mappings (t_view_mapping): which basic-data table (and, for t_Item, which classes) a
''' view of the database stands for, so a report's basic-data tree can use the view. New and edit
''' go through frmViewMappingEdit, which writes EasyGrid1 back; delete and export are here.
''' </summary>
Public Class frmViewMappingMgr
    Inherits System.Windows.Forms.Form

    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid

    Public Sub New()
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.EasyGrid1.Name = "EasyGrid1"
        ' The grid is bound to t_view_mapping for updates and reads its rows in FIndex order, but
        ' the query runs only when Load sets the connection and calls Retrieve.
        ModReportData.SetupGrid(Me.EasyGrid1, "t_view_mapping", "Select * from t_view_mapping Order by FIndex")
        Me.EasyGrid1.AllowEditing = False
        ModReportData.AddCol(Me.EasyGrid1, "FViewName", "视图", , 180, True)
        ModReportData.AddCol(Me.EasyGrid1, "FTableName", "映射表", , 150)
        ModReportData.AddCol(Me.EasyGrid1, "FFilter", "类别过滤", , 200)
        ModReportData.AddCol(Me.EasyGrid1, "FIndex", "顺序", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, , False)
        ' The grid and its five buttons go into one container, the only control on the form, so
        ' Controls(0) below refers to it.
        Me.Controls.Add(ModReportData.GridWithButtons(Me.EasyGrid1, _
            ModReportData.NewButton("btnAdd", "注册", AddressOf btnAdd_Click), _
            ModReportData.NewButton("btnEdit", "修改", AddressOf btnEdit_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnExport", "导出", AddressOf btnExport_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click)))
        Me.Controls(0).Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(680, 380)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.Text = "视图映射"
    End Sub

    Private Sub frmViewMappingMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection is set and the rows are read at Load, after the constructor has defined
        ' the columns.
        Me.EasyGrid1.Connection = Cnn
        Me.EasyGrid1.Retrieve()
    End Sub

    ''' <summary>
    ''' Add and edit share this dialog, which gets this form as pForm and the mode. It is disposed
    ''' here because a form shown with ShowDialog is not disposed on close.
    ''' </summary>
    Private Sub OpenEdit(ByVal Mode As DBKeyAddOrEdit)
        Dim frm As New frmViewMappingEdit
        frm.pForm = Me
        frm.AddOrEdit = Mode
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        OpenEdit(DBKeyAddOrEdit.Add)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Edit needs a current row, so nothing opens when the grid is empty.
        If Me.EasyGrid1.Rows.Count > 0 Then OpenEdit(DBKeyAddOrEdit.Edit)
    End Sub

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        ' A double-click goes through the edit button's handler, so the same empty-grid check
        ' applies.
        btnEdit_Click(sender, e)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        ' The prompt names the view of the current row, and any answer but Yes keeps the row.
        If MsgBox("确定删除视图""" & ModReportData.CellText(Me.EasyGrid1.Item(, "FViewName")) & """的映射？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
        ' Removing the row changes only the grid until the following Update writes the change to
        ' the database.
        Me.EasyGrid1.Rows.Delete()
        Me.EasyGrid1.Update()
    End Sub

    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count = 0 Then Exit Sub
        ' The current row's view is exported, and its name is also offered as the file name.
        Dim ViewName As String = ModReportData.CellText(Me.EasyGrid1.Item(, "FViewName"))
        Dim sfd As New System.Windows.Forms.SaveFileDialog
        sfd.Filter = "视图映射定义文件(*.vmp)|*.vmp|所有文件(*.*)|*.*"
        sfd.FileName = ViewName
        If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The save dialog has already asked before an existing file is overwritten, so the old
            ' file is removed before ExportVMP writes.
            If IO.File.Exists(sfd.FileName) Then IO.File.Delete(sfd.FileName)
            ' The success message appears only when ExportVMP returns True. A False result shows
            ' nothing here.
            If ModData.ExportVMP(sfd.FileName, ViewName) Then MsgBox("导出成功！", MsgBoxStyle.Information, "提示")
        End If
        sfd.Dispose()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
