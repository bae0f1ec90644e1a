' Builds extra report commands from the filter-expansion rows for this report, and lets an outside
' handler veto closing the form. Rows without button text go into the filter-expand submenu, while
' rows with text go into the View menu and the toolbar.
Imports C1.Win.C1Command

Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

    Private Sub CreateFilterExpandMenu()
        ' Quotes in ReportID are doubled to keep the SQL literal intact. Rows come in FIndex
        ' descending and each is inserted at 0, so FIndex 3, 2, 1 ends up ordered 1, 2, 3.
        Dim dt As DataTable = CnnMain.GetDataTable("Select FProjID,FProjName,FFormButtonText from t_filterexpand Where FFilterID='e-0-" & Replace(ReportID, "'", "''") & "' And FExpandToForm=1 Order by FIndex desc")
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            Dim ct As New C1Command
            ct.Text = dt.Rows(i).Item("FProjName")
            ct.Category = "FilterExpand:" & dt.Rows(i).Item("FProjID")
            ct.ImageIndex = 14
            Me.C1CommandHolder1.Commands.Add(ct)
            Dim t As New C1CommandLink(ct)
            If dt.Rows(i).Item("FFormButtonText") = "" Then
                Me.cmdFilterExpandMenu.CommandLinks.Insert(0, t)
            Else
                '如果设定了按钮文字,则插入到工具栏及"查看"菜单中
                Me.cmdViewMenu.CommandLinks.Insert(7, t)
                ' A second link to the same command lets the toolbar show the button text instead
                ' of the project name.
                Dim tool As New C1CommandLink(ct)
                tool.Text = dt.Rows(i).Item("FFormButtonText")
                Me.C1ToolBar1.CommandLinks.Insert(8, tool)
            End If
        Next
        dt.Dispose()
        dt = Nothing
        ' The submenu is hidden when every row went to the toolbar.
        Me.cmdFilterExpandMenu.Visible = Me.cmdFilterExpandMenu.CommandLinks.Count > 0
    End Sub

    Private Sub ReportForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' 增加窗体退出事件
        Dim tEvent As New EventHandler.ClosingEventArgs
        tEvent._ReportID = Me.ReportID
        IEventHandler._Closing(Me, tEvent)
        ' The handler's Cancel flag decides whether the form stays open.
        e.Cancel = tEvent.Cancel
        tEvent = Nothing
    End Sub

End Class
