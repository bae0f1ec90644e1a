' Toolbar and grid handlers for the designer's main form, reading from the current row of Grid and
' the selected TreeView1 node. The first letter of the node's Tag picks which Grid column
' identifies the chosen item. The form refuses to close until its Tag holds a value.
Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' Previews the report whose FReportID is in the grid's current row.
        EasyReport.ShowReport(CType(Me.Grid.Item("FReportID"), String))
    End Sub


    Private Sub btnCopyCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyCode.Click
        ' Only the first character of the selected node's Tag picks the column; any letter not
        ' listed below copies nothing and shows no message.
        Dim strFirst As String = Microsoft.VisualBasic.Left(CType(TreeView1.SelectedNode.Tag, String), 1)
        If strFirst = "B" Then
            Clipboard.SetDataObject(Grid.Item("FItemClassID"))
            MsgBox("已将选定基础资料内码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "A" Then
            Clipboard.SetDataObject(Grid.Item("FTypeID"))
            MsgBox("已将选定辅助资料代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "T" Then
            Clipboard.SetDataObject(Grid.Item("FTemplateID"))
            MsgBox("已将选定单据代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "Q" Then
            Clipboard.SetDataObject(Grid.Item("FQueryID"))
            MsgBox("已将选定查询代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "W" Then
            ' W and P nodes read the same FQueryID column as Q and differ only in the message
            ' shown.
            Clipboard.SetDataObject(Grid.Item("FQueryID"))
            MsgBox("已将选定查询条件代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "P" Then
            Clipboard.SetDataObject(Grid.Item("FQueryID"))
            MsgBox("已将选定查询参数代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "R" Then
            Clipboard.SetDataObject(Grid.Item("FReportID"))
            MsgBox("已将选定报表代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "M" Then
            Clipboard.SetDataObject(Grid.Item("FFormatID"))
            MsgBox("已将选定打印模板代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        ElseIf strFirst = "N" Then
            Clipboard.SetDataObject(Grid.Item("FLayerID"))
            MsgBox("已将选定导航图代码复制到剪贴板！", MsgBoxStyle.Information, "提示")
        End If
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Call ModData.Import()
    End Sub


    Private Sub Grid_AfterDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles Grid.AfterDragRow
        ' Forces the grid to repaint right after a row is dragged.
        Grid.Update()
    End Sub

    Private Sub frmRoot_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' An unset or empty Tag cancels the close, so the form closes only after other code gives
        ' Tag a value.
        If Me.Tag = "" Then e.Cancel = True
    End Sub

End Class
