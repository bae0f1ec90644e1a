' Keeps the form's row buttons and status label in step with the grid's contents. After the grid
' finishes loading, the buttons are enabled only when a current row exists. The label shows a
' caption chosen by the first character of the selected tree node's Tag, plus the grid's row
' count. Deleting a row runs the same refresh, so the count and buttons follow the change.
Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnEditName As System.Windows.Forms.Button
    Friend WithEvents btnCopyCode As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents lblRight As System.Windows.Forms.Label

#Region "TreeView和Grid响应事件"
    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Grid.RetrieveEnd
        ' A Row of -1 means there is no current row, as in an empty grid, so all five buttons are
        ' switched off together; otherwise they are all switched on together.
        If Grid.Row = -1 Then
            Me.btnOpen.Enabled = False
            Me.btnDelete.Enabled = False
            Me.btnEditName.Enabled = False
            Me.btnCopyCode.Enabled = False
            Me.btnTest.Enabled = False
        Else
            Me.btnOpen.Enabled = True
            Me.btnDelete.Enabled = True
            Me.btnEditName.Enabled = True
            Me.btnCopyCode.Enabled = True
            Me.btnTest.Enabled = True
        End If

        ' The first character of the selected node's Tag picks the caption, so a node must be
        ' selected here. A letter not listed below leaves the label text unchanged.
        Dim strFlag As String = Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1)
        Select Case strFlag
            Case "B"
                Me.lblRight.Text = "[基础资料]的内容——共计： " + CStr(Me.Grid.Rows.Count) + " 条记录"
            Case "A"
                Me.lblRight.Text = "[辅助资料]的内容——共计： " + CStr(Me.Grid.Rows.Count) + " 条记录"
            Case "T"
                ' When the grandparent is Nothing, the caption is just the category. Deeper nodes
                ' append their own text, e.g. a node "Sales" gives "[单据模板-Sales]".
                Me.lblRight.Text = "[单据模板" & IIf(Me.TreeView1.SelectedNode.Parent.Parent Is Nothing, "", "-" + Me.TreeView1.SelectedNode.Text) & "]的内容——共计： " & Me.Grid.Rows.Count & " 条记录"
            Case "Q"
                Me.lblRight.Text = "[查询]的内容——共计： " + CStr(Me.Grid.Rows.Count) + " 条记录"
            Case "W"
                Me.lblRight.Text = "[查询条件]的内容——共计： " + CStr(Me.Grid.Rows.Count) + " 条记录"
            Case "P"
                Me.lblRight.Text = "[查询参数]的内容——共计： " + CStr(Me.Grid.Rows.Count) + " 条记录"
            Case "R"
                Me.lblRight.Text = "[报表" & IIf(Me.TreeView1.SelectedNode.Parent.Parent Is Nothing, "", "-" + Me.TreeView1.SelectedNode.Text) & "]的内容——共计： " & Me.Grid.Rows.Count & " 条记录"
            Case "M"
                Me.lblRight.Text = "[打印模板" & IIf(Me.TreeView1.SelectedNode.Parent.Parent Is Nothing, "", "-" + Me.TreeView1.SelectedNode.Text) & "]的内容——共计： " & Me.Grid.Rows.Count & " 条记录"
            Case "N"
                Me.lblRight.Text = "[图形导航层]的内容——共计： " + CStr(Me.Grid.Rows.Count) + " 条记录"
        End Select
    End Sub

    Private Sub Grid_AfterDeleteRow(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.AfterDeleteRowEventArgs) Handles Grid.AfterDeleteRow
        ' Runs the load handler again so the button states and record count reflect the deleted
        ' row; that handler does not use its event argument, so Nothing is passed.
        Grid_RetrieveEnd(sender, Nothing)
    End Sub

#End Region
End Class
