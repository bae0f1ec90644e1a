' Holds the menu and toolbar handlers of the item selection form, which shows a tree of item
' classes beside a grid of items. SetEditMenu is the hub: the tree selection, the grid's current
' row and ManageEnable decide the command captions, visibility and enabled state, and every
' handler that changes data calls it again afterwards. Delete, disable and enable share one
' pattern. They first refuse to change a historical account set. They then take a single-row path
' with one confirmation, or a batch path that sets the shared BatchProcessing, BatchProcessFirst
' and CancelBatchProcess flags around a loop over the selected rows.
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid

Partial Public Class frmBasicItemPublicSel
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Each caption is the localized verb, then the class name, then an access-key suffix, so
	''' "(&amp;N)..." makes N the mnemonic of the new command. The uncheck caption and the three
	''' tooltips get no suffix.
	''' </summary>
	Private Sub SetEditMenuCaption(ByVal ItemClassName As String)
		cmdNew.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & ItemClassName & "(&N)..."
		cmdEdit.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdEdit", "修改") & ItemClassName & "(&E)..."
		cmdDelete.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDelete", "删除") & ItemClassName & "(&R)"
		cmdDisable.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDisable", "禁用") & ItemClassName & "(&D)"
		cmdUnDisable.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdUnDisable", "启用") & ItemClassName & "(&U)"
		cmdCheck.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdCheck", "审批") & ItemClassName & "(&C)"
		cmdUnCheck.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdUnCheck", "反审批") & ItemClassName
		tlbNew.ToolTipText = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & ItemClassName
		tlbDelete.ToolTipText = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDelete", "删除") & ItemClassName
		tlbEdit.ToolTipText = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdEdit", "修改") & ItemClassName
	End Sub

	Private Sub SetEditMenu()
		Dim blnNewEnabled As Boolean = True
		Dim blnEditEnabled As Boolean

        ' A node with no parent is the root, which stands for all item classes. It gets the
        ' generic caption, New, Search and Locate are disabled, and the disable and check commands
        ' are hidden.
        If TreeView1.SelectedNode.Parent Is Nothing Then
            SetEditMenuCaption(EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料"))
            cmdNew.Enabled = False
            cmdSearch.Enabled = False
            cmdLocate.Enabled = False
            cmdDisable.Visible = False
            cmdUnDisable.Visible = False
            cmdCheck.Visible = False
            cmdUnCheck.Visible = False
        Else
            cmdSearch.Enabled = True
            cmdLocate.Enabled = True
            ItemClassID = TreeView1.SelectedItemClassID
            ' Single quotes in the ID are doubled so the value stays inside the SQL string
            ' literal. Check and uncheck are shown only when the class row's FCheckActive converts
            ' to True.
            If CBool(CnnMain.GetSingleValue("Select FCheckActive from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")) Then
                cmdCheck.Visible = True
                cmdUnCheck.Visible = True
            Else
                cmdCheck.Visible = False
                cmdUnCheck.Visible = False
            End If

            If EasyUser.IsDefaultLanguage Then
                ItemClassName = CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
            Else
                ' In a non-default language the class name comes from t_LanguageData, keyed as
                ' "t_ItemClass." plus the class's table name. IsNull falls back to FName when no
                ' translation row matches.
                ItemClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
            End If

            SetEditMenuCaption(ItemClassName)

            If TreeView1.SelectedDataStyle = 2 Then
                cmdNew.Enabled = False
            Else
                ' blnNewEnabled is never changed here, so New follows ManageEnable alone except on
                ' data-style-2 nodes, where it stays off.
                cmdNew.Enabled = blnNewEnabled And ManageEnable
            End If
        End If
		' Row-level commands need a current row (Row >= 0) and ManageEnable. Select needs only the
		' row, so a read-only user can still pick an item.
		blnEditEnabled = (IIf(Grid.Row >= 0, True, False) And ManageEnable)
		cmdEdit.Enabled = blnEditEnabled
		cmdDelete.Enabled = blnEditEnabled
		cmdDisable.Enabled = blnEditEnabled
		cmdUnDisable.Enabled = blnEditEnabled
		cmdCheck.Enabled = blnEditEnabled
		cmdUnCheck.Enabled = blnEditEnabled
		cmdSelect.Enabled = IIf(Grid.Row >= 0, True, False)
	End Sub

	Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
		' This re-runs the selection logic when the left click lands on the node that is already
		' selected, which would raise no new AfterSelect. Setting Tag to "2" stops further re-runs
		' until Tag is "1" again.
		If e.Button = Windows.Forms.MouseButtons.Left AndAlso TreeView1.Tag = "1" _
		AndAlso TreeView1.GetNodeAt(e.X, e.Y) Is TreeView1.SelectedNode Then
			TreeView1_AfterSelect(sender, New TreeViewEventArgs(TreeView1.SelectedNode))
			TreeView1.Tag = "2"
		End If
	End Sub

	Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
		If e.Button = Windows.Forms.MouseButtons.Right Then
			C1ContextMenu1.ShowContextMenu(sender, New System.Drawing.Point(e.X, e.Y))
		End If
	End Sub

	Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseDown
		' In single-select mode a right click first moves the current row under the mouse, so the
		' context menu shown on MouseUp acts on the row that was clicked.
		If Not MultiSelect And e.Button = Windows.Forms.MouseButtons.Right AndAlso Grid.MouseRow >= 0 Then
			Grid.Row = Grid.MouseRow
		End If
	End Sub

	Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
		cmdSelect_Click(cmdSelect, Nothing)
	End Sub

	Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
		TreeView1.RefreshTree()
	End Sub

	Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNew.Click
		If CustomGroupTableName = "" Then
			' The parent passed to the new item is the first positive value of group ID, then NID,
			' then item ID. For example, group 0 and NID 15 give 15. With a custom group table the
			' parent is always 0.
			EditItemID = BasicItemAdd(ItemClassID, IIf(TreeView1.SelectedGroupID > 0, TreeView1.SelectedGroupID, IIf(TreeView1.SelectedNID > 0, TreeView1.SelectedNID, TreeView1.SelectedItemID)), Grid, True, Nothing)
		Else
			EditItemID = BasicItemAdd(ItemClassID, 0, Grid, True, Nothing)
		End If
		If EditItemID > 0 Then
			' Only a successful add (an ID above 0) refreshes anything. The tree is reloaded only
			' for data style 1, because there the nodes themselves list the items.
			If TreeView1.SelectedDataStyle = 1 Then cmdRefresh_Click(cmdRefresh, e)
			SetEditMenu()
		End If
	End Sub

	Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEdit.Click
		' At the root the grid mixes classes, so the class is read from the row itself. There the
		' edited row is reloaded here on success; otherwise the grid is handed to BasicItemEdit.
		If TreeView1.SelectedNode.Parent Is Nothing Then
			ItemClassID = Grid.Item(, "FItemClassID")
		End If
		If TreeView1.SelectedNode.Parent Is Nothing Then
			If BasicItemEdit(ItemClassID, Grid.Item(, "FID"), Nothing, True, True) Then
				Grid.RetrieveRow(Grid.Row, "t_Item.FID", Grid.Item(, "FID"))
			End If
		Else
			BasicItemEdit(ItemClassID, Grid.Item(, "FID"), Grid, False, True)
		End If
	End Sub

	Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
		Dim i As Integer
		Dim iSelectCount As Integer
		Dim blnIsFirstItem As Boolean

		' A connection other than the main one means a historical account set is open. The user is
		' told and nothing is changed.
		If CnnAccount IsNot CnnMain Then
			MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Sub
		End If

		For i = 0 To Grid.Rows.Count - 1
			If Grid.Rows(i).Selected Then iSelectCount += 1
		Next
		' With row selection mode, or exactly one selected row, only the row that Grid.Item gives
		' without a row index is handled.
		If (iSelectCount = 1) Or (Grid.SelectionMode = SelectionModeEnum.Row) Then
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt2", "确定删除") & """" & Grid.Item(, "FName") & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
				If TreeView1.SelectedNode.Parent Is Nothing Then
					ItemClassID = Grid.Item(, "FItemClassID")
				Else
					ItemClassID = TreeView1.SelectedItemClassID
				End If
				If BasicItemDelete(ItemClassID, Grid.Item(, "FID"), False, True, True) Then
					Grid.Rows.Delete()
					SetEditMenu()
				End If
			End If
		ElseIf iSelectCount > 1 Then
			' The permission check in the batch path uses only the class of the row that Grid.Item
			' gives without a row index, not the class of each selected row.
			If Not EasyUser.CheckEnabledBasicClass(Grid.Item(, "FItemClassID"), Operate1Enum.Edit, False, True, 0) Then Exit Sub
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Folder.Prompt1", "确定删除选定的数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
				' BatchProcessFirst is True only for the first selected row handled and False
				' after that. CancelBatchProcess is cleared first and read after each failed row
				' to stop the batch.
				BatchProcessing = True
				CancelBatchProcess = False
				iSelectCount = 0

				' The upper bound is fixed when the loop starts, so after deletions the i < Count
				' guard skips indexes that no longer exist.
				For i = 0 To Grid.Rows.Count - 1
					If i < Grid.Rows.Count AndAlso Grid.Rows(i).Selected Then
						If blnIsFirstItem Then
							BatchProcessFirst = False
						Else
							blnIsFirstItem = True
							BatchProcessFirst = True
						End If
						If TreeView1.SelectedNode.Parent Is Nothing Then
							ItemClassID = Grid.Item(i, "FItemClassID")
						Else
							ItemClassID = TreeView1.SelectedItemClassID
						End If
						If BasicItemDelete(ItemClassID, Grid.Item(i, "FID"), False, False, True) Then
							Grid.Rows.Delete(i)
							iSelectCount += 1
							' Stepping back re-examines the same index, which now holds the next
							' row. For example, with rows 2 and 3 selected, deleting row 2 moves
							' row 3 to index 2, i falls back to 1, and the next pass finds it at
							' 2.
							i = i - 1
						Else
							If CancelBatchProcess Then Exit For
						End If
					End If
				Next i
				BatchProcessing = False
				SetEditMenu()
				' The success count is reported only when the user did not cancel the batch.
				If Not CancelBatchProcess Then
					MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt2", "成功删除") & iSelectCount & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
				End If
			End If
		End If
	End Sub

	Private Sub cmdDisable_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDisable.Click
		Dim i As Integer
		Dim iSelectCount As Integer
		Dim blnIsFirstItem As Boolean

		If CnnAccount IsNot CnnMain Then
			MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Sub
		End If

		For i = 0 To Grid.Rows.Count - 1
			If Grid.Rows(i).Selected Then iSelectCount += 1
		Next
		If (iSelectCount = 1) Or (Grid.SelectionMode = SelectionModeEnum.Row) Then
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt3", "确定禁用") & """" & Grid.Item(, "FName") & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
				If TreeView1.SelectedNode.Parent Is Nothing Then
					ItemClassID = Grid.Item(, "FItemClassID")
				Else
					ItemClassID = TreeView1.SelectedItemClassID
				End If
				' Disabling calls the same routine as delete, but with True as its third argument.
				' With ShowDisabled on, the row is reloaded and painted red instead of being
				' removed.
				If BasicItemDelete(ItemClassID, Grid.Item(, "FID"), True, True, True) Then
					If ShowDisabled Then
						Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID"))
						Grid.Rows(Grid.Row).Style.ForeColor = Color.Red
					Else
						Grid.Rows.Delete()
					End If
					SetEditMenu()
				End If
			End If
		ElseIf iSelectCount > 1 Then
			If Not EasyUser.CheckEnabledBasicClass(Grid.Item(, "FItemClassID"), Operate1Enum.LogicDelete, False, True, 0) Then Exit Sub
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Folder.Prompt2", "确定禁用选定的数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
				BatchProcessing = True
				CancelBatchProcess = False
				iSelectCount = 0

				For i = 0 To Grid.Rows.Count - 1
					If i < Grid.Rows.Count AndAlso Grid.Rows(i).Selected Then
						If blnIsFirstItem Then
							BatchProcessFirst = False
						Else
							blnIsFirstItem = True
							BatchProcessFirst = True
						End If
						If TreeView1.SelectedNode.Parent Is Nothing Then
							ItemClassID = Grid.Item(i, "FItemClassID")
						Else
							ItemClassID = TreeView1.SelectedItemClassID
						End If
						' Unlike in the delete loop, the index steps back only when the row is
						' actually removed, which happens only when ShowDisabled is off. The count
						' rises either way.
						If BasicItemDelete(ItemClassID, Grid.Item(i, "FID"), True, False, True) Then
							If ShowDisabled Then
								Grid.RetrieveRow(i, Grid.UpdateTableName & ".FID", Grid.Item(i, "FID"))
								Grid.Rows(i).Style.ForeColor = Color.Red
							Else
								Grid.Rows.Delete(i)
								i = i - 1
							End If
							iSelectCount += 1
						Else
							If CancelBatchProcess Then Exit For
						End If
					End If
				Next
				BatchProcessing = False
				SetEditMenu()
				If Not CancelBatchProcess Then
					MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt5", "成功禁用") & iSelectCount & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
				End If
			End If
		End If
	End Sub

	Private Sub cmdUnDisable_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnDisable.Click
		Dim i As Integer
		Dim iSelectCount As Integer
		Dim blnIsFirstItem As Boolean

		If CnnAccount IsNot CnnMain Then
			MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Sub
		End If

		For i = 0 To Grid.Rows.Count - 1
			If Grid.Rows(i).Selected Then iSelectCount += 1
		Next
		If (iSelectCount = 1) Or (Grid.SelectionMode = SelectionModeEnum.Row) Then
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt4", "确定启用") & """" & Grid.Item(, "FName") & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
				If TreeView1.SelectedNode.Parent Is Nothing Then
					ItemClassID = Grid.Item(, "FItemClassID")
				Else
					ItemClassID = TreeView1.SelectedItemClassID
				End If
				' Enabling never removes a row, so the row is reloaded and its colour reset to
				' black in place.
				If BasicItemUnDelete(ItemClassID, Grid.Item(, "FID")) Then
					Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID"))
					Grid.Rows(Grid.Row).Style.ForeColor = Color.Black
					SetEditMenu()
				End If
			End If
		ElseIf iSelectCount > 1 Then
			If Not EasyUser.CheckEnabledBasicClass(Grid.Item(, "FItemClassID"), Operate1Enum.LogicDelete, False, True, 0) Then Exit Sub
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Folder.Prompt3", "确定启用选定的数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
				BatchProcessing = True
				CancelBatchProcess = False
				iSelectCount = 0

				' No row is deleted in this loop, so indexes stay valid and no bounds guard or
				' step-back is needed.
				For i = 0 To Grid.Rows.Count - 1
					If Grid.Rows(i).Selected Then
						If blnIsFirstItem Then
							BatchProcessFirst = False
						Else
							blnIsFirstItem = True
							BatchProcessFirst = True
						End If
						If TreeView1.SelectedNode.Parent Is Nothing Then
							ItemClassID = Grid.Item(i, "FItemClassID")
						Else
							ItemClassID = TreeView1.SelectedItemClassID
						End If
						If BasicItemUnDelete(ItemClassID, Grid.Item(i, "FID")) Then
							Grid.RetrieveRow(i, Grid.UpdateTableName & ".FID", Grid.Item(i, "FID"))
							Grid.Rows(i).Style.ForeColor = Color.Black
							iSelectCount += 1
						Else
							If CancelBatchProcess Then Exit For
						End If
					End If
				Next
				' BatchProcessing is cleared, and the menu is refreshed, whether the loop finished
				' or was cancelled.
				BatchProcessing = False
				SetEditMenu()
				If Not CancelBatchProcess Then
					MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt7", "成功启用") & iSelectCount & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
				End If
			End If
		End If
	End Sub

End Class
