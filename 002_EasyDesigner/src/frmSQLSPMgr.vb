''' <summary>
''' Lists a database's stored procedures, functions, triggers and views in four grids, one per tab,
''' all sharing the connection Cnn, and lets the user create, edit, refresh or drop the object on
''' the current tab. The tab's SelectedIndex (0 procedure, 1 function, 2 trigger, 3 view) picks the
''' grid a button acts on and is passed to frmSQLSPEdit as _Type. Edit and Delete are enabled only
''' while the active grid has a current row, and this is re-checked after retrieves, deletions and
''' tab switches. New and Edit refresh the current grid when their dialog returns OK, while Delete
''' runs a DROP statement and then removes the grid row.
''' </summary>
Public Class frmSQLSPMgr

    Private Sub frmReportSQLSPMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All four grids are given Cnn before any of them retrieves.
        GridSP.Connection = Cnn
        GridFN.Connection = Cnn
        GridTrigger.Connection = Cnn
        GridView.Connection = Cnn
        GridFN.Retrieve()
        GridSP.Retrieve()
        GridTrigger.Retrieve()
        GridView.Retrieve()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Only the visible tab's grid is refreshed, so this index-to-grid mapping must match the
        ' tab order.
        Select Case TabControl1.SelectedIndex
            Case 0
                GridSP.RefreshData()
            Case 1
                GridFN.RefreshData()
            Case 2
                GridTrigger.RefreshData()
            Case 3
                GridView.RefreshData()
        End Select
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles GridFN.RetrieveEnd, GridSP.RetrieveEnd, GridTrigger.RetrieveEnd, GridView.RetrieveEnd
        ' sender is late-bound, so Row is resolved at run time; -1 means there is no current row,
        ' and then Edit and Delete are disabled.
        If sender.Row = -1 Then
            btnEdit.Enabled = False
            btnDel.Enabled = False
        Else
            btnEdit.Enabled = True
            btnDel.Enabled = True
        End If
    End Sub

    Private Sub GridSP_AfterDeleteRow(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.AfterDeleteRowEventArgs) Handles GridView.AfterDeleteRow, GridTrigger.AfterDeleteRow, GridSP.AfterDeleteRow, GridFN.AfterDeleteRow
        ' Re-runs the row check after a deletion so the buttons follow the grid's new current row.
        Grid_RetrieveEnd(sender, Nothing)
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The buttons reflect whichever grid last fired, so switching tabs re-checks them against
        ' the newly shown grid.
        Select Case TabControl1.SelectedIndex
            Case 0
                Grid_RetrieveEnd(GridSP, Nothing)
            Case 1
                Grid_RetrieveEnd(GridFN, Nothing)
            Case 2
                Grid_RetrieveEnd(GridTrigger, Nothing)
            Case 3
                Grid_RetrieveEnd(GridView, Nothing)
        End Select
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim frmEdit As New frmSQLSPEdit
        ' Unlike btnEdit_Click, no _Name is set; only the object kind is passed.
        frmEdit._Type = TabControl1.SelectedIndex
        If frmEdit.ShowDialog() = Windows.Forms.DialogResult.OK Then
            btnRefresh_Click(btnRefresh, e)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' whatever the result.
        frmEdit.Dispose()
        frmEdit = Nothing
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim frmEdit As New frmSQLSPEdit
        ' Assumes the first control on each tab page is its EasyGrid; the name column of the
        ' current row identifies the object to edit.
        frmEdit._Name = CStr(CType(TabControl1.SelectedTab.Controls(0), Easy.Win.EasyGrid).Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True))
        frmEdit._Type = TabControl1.SelectedIndex
        If frmEdit.ShowDialog() = Windows.Forms.DialogResult.OK Then
            btnRefresh_Click(btnRefresh, e)
        End If
        frmEdit.Dispose()
        frmEdit = Nothing
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView.DoubleClick, GridTrigger.DoubleClick, GridSP.DoubleClick, GridFN.DoubleClick
        ' A double-click with no current row does nothing, matching the disabled Edit button.
        If sender.Row >= 0 Then
            btnEdit_Click(btnEdit, e)
        End If
    End Sub

    Private Function QuoteSqlName(ByVal name As Object) As String
        ' Wraps the name in square brackets and doubles any ], so a]b becomes [a]]b] and the name
        ' cannot close the identifier early.
        Return "[" & Replace(CStr(name), "]", "]]") & "]"
    End Function

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                If MsgBox("确定删除存储过程""" & GridSP.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    Try
                        ' The grid row is removed only after the DROP succeeds; if Execute throws,
                        ' the message is shown and the grid is left unchanged.
                        Cnn.Execute("drop procedure " & QuoteSqlName(GridSP.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                        GridSP.Rows.Delete()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                    End Try
                End If
            Case 1
                If MsgBox("确定删除函数""" & GridFN.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    Try
                        ' Same drop-then-remove order as the procedure case.
                        Cnn.Execute("drop function " & QuoteSqlName(GridFN.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                        GridFN.Rows.Delete()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                    End Try
                End If
            Case 2
                If MsgBox("确定删除触发器""" & GridTrigger.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    Try
                        ' Same drop-then-remove order, for the current trigger.
                        Cnn.Execute("drop trigger " & QuoteSqlName(GridTrigger.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                        GridTrigger.Rows.Delete()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                    End Try
                End If
            Case 3
                If MsgBox("确定删除视图""" & GridView.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    Try
                        ' Same drop-then-remove order, for the current view.
                        Cnn.Execute("drop view " & QuoteSqlName(GridView.Item(Nothing, "name", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                        GridView.Rows.Delete()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                    End Try
                End If
        End Select
    End Sub

End Class
