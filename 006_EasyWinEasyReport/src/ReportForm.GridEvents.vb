' Event handlers for the report form's grid, toolbar and header. When a retrieval finishes without
' RetrieveFromServer set, the handler updates the status text and subtotals, raises the
' after-refresh event with the form's report state, and redraws the chart if it is shown. A
' right-click first moves the current row on MouseDown, then shows the context menu on MouseUp.
' The description viewer toggle is saved per report, and the header height follows the header
' message.
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase
Imports Easy.Win.FC
Imports Easy.Win.EasyWhere
Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports C1.Win.C1Command
Imports C1.Win.C1Chart
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid


#Region "报表窗体"
Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

#Region "外部变量"
#End Region

#Region "内部变量"
#End Region


    Private Sub cmdGridSet_DropDownClicked(ByVal sender As Object, ByVal e As C1.Win.C1Command.DropDownEventArgs) Handles cmdGridSet.DropDownClicked
        ' Turns the link bounds, which are relative to the toolbar and dock, into screen
        ' coordinates so the menu opens directly under the drop-down button.
        Me.cmdGridSetMenu.ShowContextMenu(Nothing, Me.PointToScreen(New Point(e.CallerLink.Bounds.Left + Me.C1ToolBar1.Left, e.CallerLink.Bounds.Top + Me.C1CommandDock1.Top + Me.C1ToolBar1.Height - 1)))
    End Sub
    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RetrieveEnd
        ' All post-retrieval work runs only when RetrieveFromServer is False; otherwise the
        ' handler does nothing.
        If RetrieveFromServer = False Then
            Me.StatusBarStateText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbState2", "状态：数据查询完毕(返回记录") & Grid.Rows.Count & ")"
            ' An empty SubtotalFields skips the subtotal recalculation.
            If SubtotalFields <> "" Then
                UpdateSubtotal(Me, Grid, SubtotalFields, SubtotalTexts)
            End If
            ' Hands the report ID, source, tree, grid, attached filter and parameters to whatever
            ' is listening on IEventHandler after each refresh.
            Dim objEventArgs As New EventHandler.AfterRefreshDataEventArgs
            objEventArgs._ReportID = ReportID
            objEventArgs.m_SourceString = SourceString
            objEventArgs._BasicTree = TreeView1
            objEventArgs._ReportGrid = Grid
            objEventArgs.m_AttachFilterSQL = AttachFilterSQL
            objEventArgs.m_AttachFilterDescribe = AttachFilterDescribe
            objEventArgs.m_Parameters = Parameters
            IEventHandler._AfterRefreshData(Me, objEventArgs)
            objEventArgs = Nothing
            ' The chart is rebuilt from the grid only while the chart button is pressed.
            If cmdShowChart.Pressed = True Then RefreshChartData(Me, ReportID, Chart, Grid, -1)
        End If
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseDown
        ' In ListBox selection mode the current row is not moved, so the existing multi-row
        ' selection stays as it is.
        If e.Button = MouseButtons.Right Then If Grid.SelectionMode <> C1.Win.C1FlexGrid.SelectionModeEnum.ListBox Then Grid.Row = Grid.MouseRow
    End Sub
    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
        ' Runs after MouseDown has moved the current row, so menu commands act on the clicked row;
        ' an empty menu is not shown.
        If e.Button = MouseButtons.Right Then If C1ContextMenu1.CommandLinks.Count > 0 Then C1ContextMenu1.ShowContextMenu(Grid, e.Location)
    End Sub

    Private Sub cmdSumSelectionNum_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSumSelectionNum.Click
        Dim frmSumSelectionNumSet As New frmSumSelectionNumSet
        frmSumSelectionNumSet.Grid = Grid
        frmSumSelectionNumSet.cmdSumSelectionNum = cmdSumSelectionNum
        frmSumSelectionNumSet.ReportID = ReportID
        ' tsSum is cleared only when the dialog returns OK; the dialog is disposed either way.
        If frmSumSelectionNumSet.ShowDialog() = Windows.Forms.DialogResult.OK Then
            tsSum.Text = ""
        End If
        frmSumSelectionNumSet.Dispose()
        frmSumSelectionNumSet = Nothing
    End Sub

    Private Sub cmdShowGridDynDescViewer_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowGridDynDescViewer.Click
        Me.cmdShowGridDynDescViewer.Checked = Not Me.cmdShowGridDynDescViewer.Checked
        Me.GridDynStyleDescViewer1.Show = Me.cmdShowGridDynDescViewer.Checked
        ' Stored under a key that includes ReportID, so each report remembers its own choice as
        ' "1" or "0".
        EasyUser.SaveLocalValue("EasyReport" & "-" & ReportID & "-ShowGridDynDescViewer", IIf(Me.cmdShowGridDynDescViewer.Checked, "1", "0"))
    End Sub
    Private Sub cmdViewMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles cmdViewMenu.Popup
        ' The toggle is hidden whenever the viewer has no dynamic style descriptions.
        Me.cmdShowGridDynDescViewer.Visible = Me.GridDynStyleDescViewer1.HaveDynStyleDesc
    End Sub

    Private Sub ReportForm_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Runs the activation logic again each time the form becomes visible.
        If Me.Visible = True Then Me.ReportForm_Activated(sender, e)
    End Sub
    Private Sub lblHeaderMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHeaderMessage.TextChanged
        If Me.lblHeaderMessage.Text <> "" Then
            Me.lblHeaderMessage.Height = 15
            ' The title adds 28 when it is visible, so a title plus a message gives 45; with no
            ' message and no title the header is only 2 high.
            Me.PanelHeader.Height = IIf(Me.lblReportTitle.Visible = True, 28, 0) + 17
        Else
            Me.lblHeaderMessage.Height = 2
            Me.PanelHeader.Height = IIf(Me.lblReportTitle.Visible = True, 28, 0) + 2
        End If
    End Sub

    '自动选中所有行
    Private Sub cmdSelAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelAll.Click
        Dim i As Integer
        ' Loops from index 0 to Count-1 and marks each row as selected.
        For i = 0 To Me.Grid.Rows.Count - 1
            Me.Grid.Rows(i).Selected = True
        Next
    End Sub

End Class
#End Region
