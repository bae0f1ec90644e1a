''' <summary>
''' An MDI child window for editing SQL text that keeps its parent FrmReportSQLQuery's toolbar in
''' step with it. Editing adds "*" to the caption, and activating the window enables the parent's
''' file, execute and result commands. Closing it disables those commands again. Text dragged in is
''' inserted where the pointer is and left selected.
''' </summary>
Public Class frmSQLQueryFrame
    Friend FileName As String
    Private Sub txtSQL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSQL.TextChanged
        ' The caption is Tag, then FileName or "无标题" when FileName is empty, then "*". For
        ' example, Tag "SQL - " with no file gives "SQL - 无标题*".
        Me.Text = Me.Tag & IIf(FileName = "", "无标题", FileName) & "*"
        Me.StatusBar1.Text = ""
    End Sub

    Private Sub FrmReportSQLQueryFrame_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' CType throws InvalidCastException if the MDI parent is not a FrmReportSQLQuery.
        With CType(Me.MdiParent, FrmReportSQLQuery)
            .cmdOpenFile.Enabled = True
            .cmdSave.Enabled = True
            .cmdSaveAs.Enabled = True
            .cmdSelAll.Enabled = True
            .cmdExecute.Enabled = True
            .cmdExportResult.Enabled = True
            .cmdClear.Enabled = True
            .cmdHideResultWindow.Enabled = True
            ' The button shows as pressed while the result panel is visible, and its caption names
            ' the opposite action.
            .cmdHideResultWindow.Pressed = PanelResult.Visible
            If .cmdHideResultWindow.Pressed = True Then
                .cmdHideResultWindow.Text = "隐藏结果窗口(&R)"
            Else
                .cmdHideResultWindow.Text = "显示结果窗口(&R)"
            End If
        End With
    End Sub

    Private Sub FrmReportSQLQueryFrame_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        With CType(Me.MdiParent, FrmReportSQLQuery)
            .cmdOpenFile.Enabled = False
            .cmdSave.Enabled = False
            .cmdSaveAs.Enabled = False
            .cmdSelAll.Enabled = False
            .cmdExecute.Enabled = False
            .cmdExportResult.Enabled = False
            .cmdClear.Enabled = False
            .cmdHideResultWindow.Enabled = False
        End With
    End Sub

    Private Sub txtSQL_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtSQL.DragEnter
        ' Only string data gets the Copy effect; with None, DragDrop is not raised.
        If e.Data.GetDataPresent(GetType(String)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txtSQL_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtSQL.DragOver
        ' Moving the caret to the character under the pointer sets the insertion point that
        ' DragDrop reads.
        txtSQL.SelectionStart = txtSQL.GetCharIndexFromPosition(txtSQL.PointToClient(New Point(e.X, e.Y)))
    End Sub

    Private Sub txtSQL_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtSQL.DragDrop
        ' The caret is saved because assigning Text resets it; it is then restored and the dropped
        ' length is selected.
        Dim SelectStart As Integer = txtSQL.SelectionStart
        txtSQL.Text = txtSQL.Text.Insert(txtSQL.SelectionStart, CStr(e.Data.GetData(GetType(String))))
        txtSQL.SelectionStart = SelectStart
        txtSQL.SelectionLength = Len(e.Data.GetData(GetType(String)))
    End Sub
End Class
