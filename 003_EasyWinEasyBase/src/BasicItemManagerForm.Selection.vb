' Handles the form's selection-side commands: un-approving one or many grid rows, handing the
' chosen rows back as a DataTable, enabling commands by whether a current row exists, and routing
' tree and grid mouse actions. Un-approval calls BasicItemUnCheck for each row, reloads every row
' that succeeded with RetrieveRow, then calls SetEditMenu. The batch path sets the form's
' BatchProcessing, BatchProcessFirst and CancelBatchProcess fields around its loop. Selecting
' fills ReturnDt and then closes the form, so ReturnDt holds the result once the form is gone.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Imports C1.Win.C1Command
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyWhere

Partial Public Class BasicItemManagerForm
    Inherits System.Windows.Forms.Form

    Private Sub cmdUnCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnCheck.Click
        ' Connections are compared by reference, so any account connection other than the main one
        ' blocks changes.
        If Not CnnAccount Is CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        ' When UnDoDefault returns True for this command's name, the handler stops before touching
        ' the grid.
        If Me.UnDoDefault(sender.Name) Then
            Exit Sub
        End If

        ' K first counts the selected rows. First stays False until the batch loop reaches its
        ' first selected row.
        Dim i As Integer, K As Integer, First As Boolean

        For i = 0 To Grid.Rows.Count - 1
            If Grid.Rows(i).Selected Then K += 1
        Next

        ' The single-row path runs when exactly one row is selected, or whenever the grid is in
        ' Row mode whatever the count. It acts on the current row, so in Row mode with zero
        ' selected rows the current row is still used.
        If K = 1 Or Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt6", "确定反审批") & """" & _
                Grid.Item(Col:="FName") & """？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
                EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
            ' On success the row is reloaded by its FID key, so columns that show approval state
            ' reflect the change.
            If BasicItemUnCheck(ItemClassID, Grid.Item(Col:="FID")) Then
                Grid.RetrieveRow( _
                    Grid.Row, _
                    Grid.UpdateTableName & ".FID", _
                    Grid.Item(Col:="FID"))
                Me.SetEditMenu()
            End If
        ElseIf K > 1 Then
            ' The batch path also requires CheckEnabledBasicClass with Operate1Enum.Delete to pass
            ' for this item class; if it does not, the handler ends here without the confirmation
            ' prompt.
            If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Delete) Then Exit Sub
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt10", "确定反审批选定的") & ItemClassName & "？", _
                MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
                EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            ' A failed row stops the loop only if CancelBatchProcess has become True by the time
            ' that row is checked. Otherwise the loop goes on to the next row.
            BatchProcessing = True
            CancelBatchProcess = False
            ' K is reused to count successful un-approvals.
            K = 0
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    ' BatchProcessFirst is True only for the first selected row. For selected rows
                    ' 2, 5 and 7 it is True, False, False.
                    If First Then
                        BatchProcessFirst = False
                    Else
                        First = True
                        BatchProcessFirst = True
                    End If
                    ' Rows are addressed by index i here, not by the current row.
                    If BasicItemUnCheck(ItemClassID, Grid.Item(i, Col:="FID")) Then
                        Grid.RetrieveRow( _
                            i, _
                            Grid.UpdateTableName & ".FID", _
                            Grid.Item(i, Col:="FID"))
                        K += 1
                    ElseIf CancelBatchProcess Then
                        Exit For
                    End If
                End If
            Next
            ' Cleared after the loop, even when it was cancelled.
            BatchProcessing = False
            Me.SetEditMenu()
            ' The count reports successes only. With 3 selected rows and 1 failure, the message
            ' says 2.
            If Not CancelBatchProcess Then
                MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt11", "成功反审批") & _
                    K & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), _
                    MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Sub
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelect.Click
        Dim i As Integer, j As Integer
        Dim dr As DataRow
        Dim ImageTemp As Image, bPic() As Byte
        Dim stream As System.IO.MemoryStream

        ' Cloning the data source gives ReturnDt its column layout without rows, and values are
        ' then copied in by each column's FieldName.
        ReturnDt = Grid.DataSource.Clone

        ' In ListBox mode every selected row is copied. In any other mode only the current row is
        ' copied.
        If Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox Then
            For j = 0 To Grid.Rows.Count - 1
                If Grid.Rows(j).Selected Then
                    dr = ReturnDt.NewRow
                    For i = 0 To Grid.Cols.Count - 1
                        Select Case Grid.Cols.Item(i).FieldType
                            Case Column.FieldTypeEnum.[Date]
                                ' A date cell that IsDate rejects, such as an empty one, is stored
                                ' as DBNull.
                                If IsDate(Grid.Item(j, i)) Then
                                    dr.Item(Grid.Cols.Item(i).FieldName) = Grid.Item(j, i)
                                Else
                                    dr.Item(Grid.Cols.Item(i).FieldName) = DBNull.Value
                                End If
                            Case Column.FieldTypeEnum.Image
                                ' Standard-editor image cells hold Image objects, which are
                                ' re-encoded as JPEG bytes for the table.
                                If Grid.Cols(i).DB_EditorType = Column.EditorTypeEnum.Standard Then
                                    ImageTemp = Grid.Item(j, i)
                                    If ImageTemp Is Nothing Then
                                        ' Continue For skips to the next column, so that field
                                        ' keeps the new row's default value.
                                        Continue For
                                    End If
                                    stream = New System.IO.MemoryStream
                                    ImageTemp.Save(stream, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    ReDim bPic(stream.Length - 1)
                                    ' ToArray returns the whole stream, so bPic ends up with
                                    ' exactly stream.Length bytes.
                                    bPic = stream.ToArray()
                                    dr.Item(Grid.Cols.Item(i).FieldName) = bPic
                                Else
                                    dr.Item(Grid.Cols.Item(i).FieldName) = Grid.Item(j, i)
                                End If
                            Case Else
                                dr.Item(Grid.Cols.Item(i).FieldName) = Grid.Item(j, i)
                        End Select
                    Next
                    ReturnDt.Rows.Add(dr)
                End If
            Next
        Else
            ' Only the current row is copied, using the same per-type rules as above.
            dr = ReturnDt.NewRow
            For i = 0 To Grid.Cols.Count - 1
                Select Case Grid.Cols.Item(i).FieldType
                    Case Column.FieldTypeEnum.[Date]
                        If IsDate(Grid.Item(Col:=i)) Then
                            dr.Item(Grid.Cols.Item(i).FieldName) = Grid.Item(Col:=i)
                        Else
                            dr.Item(Grid.Cols.Item(i).FieldName) = DBNull.Value
                        End If
                    Case Column.FieldTypeEnum.Image
                        If Grid.Cols(i).DB_EditorType = Column.EditorTypeEnum.Standard Then
                            ImageTemp = Grid.Item(Col:=i)
                            If ImageTemp Is Nothing Then
                                Continue For
                            End If
                            stream = New System.IO.MemoryStream
                            ImageTemp.Save(stream, System.Drawing.Imaging.ImageFormat.Jpeg)
                            ReDim bPic(stream.Length - 1)
                            bPic = stream.ToArray()
                            dr.Item(Grid.Cols.Item(i).FieldName) = bPic
                        Else
                            dr.Item(Grid.Cols.Item(i).FieldName) = Grid.Item(Col:=i)
                        End If
                    Case Else
                        dr.Item(Grid.Cols.Item(i).FieldName) = Grid.Item(Col:=i)
                End Select
            Next
            ReturnDt.Rows.Add(dr)
        End If

        ' If no row was selected in ListBox mode, ReturnDt is returned empty.
        Me.Close()
    End Sub

    Private Sub SetEditMenu()
        Dim EnabledFlag As Boolean
        ' Grid.Row is -1 when there is no current row, and then all eight commands are disabled.
        If Grid.Row >= 0 Then EnabledFlag = True

        cmdSelect.Enabled = EnabledFlag
        ' The management commands also need ManageEnable, while Select depends only on a current
        ' row.
        cmdEdit.Enabled = EnabledFlag And Me.ManageEnable
        cmdBatchModi.Enabled = EnabledFlag And Me.ManageEnable
        cmdDelete.Enabled = EnabledFlag And Me.ManageEnable
        cmdDisable.Enabled = EnabledFlag And Me.ManageEnable
        cmdUnDisable.Enabled = EnabledFlag And Me.ManageEnable
        cmdCheck.Enabled = EnabledFlag And Me.ManageEnable
        cmdUnCheck.Enabled = EnabledFlag And Me.ManageEnable
    End Sub

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        If e.Button = MouseButtons.Left Then
            ' Clicking the already selected node while Tag is "1" re-runs AfterSelect once. Tag
            ' then becomes "2", so later clicks do nothing here until Tag is "1" again.
            If TreeView1.Tag = "1" Then
                If TreeView1.GetNodeAt(e.X, e.Y) Is TreeView1.SelectedNode Then
                    Me.TreeView1_AfterSelect(sender, New System.Windows.Forms.TreeViewEventArgs(TreeView1.SelectedNode))
                    TreeView1.Tag = "2"
                End If
            End If
        End If
    End Sub

    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
        If e.Button = MouseButtons.Right Then
            ' The context menu opens at the mouse position within the grid.
            C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseDown
        ' In single-select mode, a right-click first moves the current row to the clicked row so
        ' the menu acts on it. MouseRow below 0, as with a click outside the rows, is ignored. In
        ' multi-select mode the current selection is kept.
        If Not Me.MultiSelect And e.Button = MouseButtons.Right Then
            If Grid.MouseRow >= 0 Then Grid.Row = Grid.MouseRow
        End If
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        ' In manager mode a double-click edits the row. Otherwise it selects the row only when
        ' tlbSelect is enabled, passing Nothing as the event args.
        If Me.Manager Then
            Call Me.cmdEdit_Click(cmdEdit, Nothing)
        Else
            If Me.tlbSelect.Enabled Then
                Call Me.cmdSelect_Click(cmdSelect, Nothing)
            End If
        End If
    End Sub
End Class
