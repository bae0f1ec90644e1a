' Implements the Delete, Disable, Enable and Approve menu commands for the item grid, each
' following the same flow. Each command refuses to run when the open account connection is not the
' main one, and stops when UnDoDefault returns True. It then counts the selected rows and either
' acts on the current row after a named confirmation, or runs a batch over every selected row.
' Batch runs set the shared BatchProcessing, CancelBatchProcess and BatchProcessFirst flags around
' the loop, refresh the edit menu and report how many rows succeeded unless the batch was
' cancelled.
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyBase.ModMain
Imports Easy.Win.EasyBase.ModBase

Partial Public Class BasicItemManagerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 删除
    ''' </summary>
	Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
		Dim i As Integer
		Dim n As Integer	'计数选定行数
		Dim Firsted As Boolean

		'检查账户是否可以修改,只有单据方法才检查
		If CnnAccount IsNot CnnMain Then
			MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Sub
		End If
		'使重做失效
		If UnDoDefault(sender.Name) Then
			Exit Sub
		End If

		'计算选定行数（判断是否只有一行选定）
		For i = 0 To Grid.Rows.Count - 1
			If Grid.Rows(i).Selected Then
				n = n + 1
			End If
		Next

        '删除一行
		If n = 1 Or Grid.SelectionMode = SelectionModeEnum.Row Then
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt2", "确定删除") & """" & Grid.Item(, "FName") & """？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' Calls with the row argument omitted act on the current row. If BasicItemDelete
                ' fails, the grid row is kept so the grid still matches the stored data.
                If Not BasicItemDelete(ItemClassID, Grid.Item(, "FID")) Then Exit Sub
				Grid.Rows.Delete()
				SetEditMenu()
			End If
        '删除一组
		ElseIf n > 1 Then
			' The permission is checked once for the whole batch before asking for confirmation,
			' so a refused user is not prompted.
			If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Easy.Win.EasyUser.Operate1Enum.Delete) Then Exit Sub
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt1", "确定删除选定的") & ItemClassName & "？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                BatchProcessing = True
                ' The flag is cleared before the loop so that a cancel left over from an earlier
                ' batch cannot stop this one or hide its summary.
                CancelBatchProcess = False
                n = 0
                For i = 0 To Grid.Rows.Count - 1
                    ' The For bound is evaluated once, but deletions shrink Rows.Count, so this
                    ' guard skips indexes past the end. With 5 rows where rows 1 and 2 are
                    ' selected, two deletions leave 3 rows while i still runs to 4.
                    If i < Grid.Rows.Count AndAlso Grid.Rows(i).Selected Then
                        ' BatchProcessFirst is True only for the first selected row reached and
                        ' False for every later one.
                        If Firsted Then
                            BatchProcessFirst = False
                        Else
                            Firsted = True
                            BatchProcessFirst = True
                        End If
                        ' The fourth argument False differs from the single-row call, which leaves
                        ' it at its default.
                        If BasicItemDelete(ItemClassID, Grid.Item(i, "FID"), , False) Then
                            Grid.Rows.Delete(i)
                            n += 1
                            ' Rows below shift up after a deletion, so stepping back makes the
                            ' next pass re-read the same index. For example, after deleting row 1,
                            ' i returns to 0 and then examines the former row 2 at index 1.
                            i -= 1
                        ElseIf CancelBatchProcess Then
                            Exit For
                        End If
                    End If
                Next
                BatchProcessing = False
                SetEditMenu()
                ' n counts only rows that succeeded. For example, 5 selected rows with 2 failures
                ' and no cancel report 3.
                If Not CancelBatchProcess Then MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt2", "成功删除") & n & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
		End If
	End Sub

    ''' <summary>
    ''' 禁用
    ''' </summary>
	Private Sub cmdDisable_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDisable.Click
		Dim i As Integer
		Dim n As Integer	'计数选定行数
		Dim Firsted As Boolean
		'检查账户是否可以修改,只有单据方法才检查
		If CnnAccount IsNot CnnMain Then
			MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Sub
		End If

		'使重做失效
		If UnDoDefault(sender.Name) Then
			Exit Sub
		End If

		'计算选定行数（判断是否只有一行选定）
		For i = 0 To Grid.Rows.Count - 1
			If Grid.Rows(i).Selected Then
				n = n + 1
			End If
		Next

        '禁用一行
        If n = 1 Or Grid.SelectionMode = SelectionModeEnum.Row Then
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt3", "确定禁用") & _
				"""" & Grid.Item(, "FName") & """？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' The third argument True is what separates disabling from the plain delete call
                ' in cmdDelete_Click.
                If Not BasicItemDelete(ItemClassID, Grid.Item(, "FID"), True) Then Exit Sub
				' When disabled items are shown, the row is reloaded by its FID and painted red
				' instead of being removed.
				If ShowDisabled Then
					' The key column is qualified with UpdateTableName so that RetrieveRow
					' re-reads only this record.
					Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(, "FID"))
					'一个单据不能修改整行属性，新增行样式一部分为Datastatus=0,Datastatus在Retrieverow会自动判断，不需要在这设置
					Grid.Rows.Item(Grid.Row).Style.ForeColor = System.Drawing.Color.Red
				Else
					Grid.Rows.Delete()
				End If
				SetEditMenu()
			End If
		ElseIf n > 1 Then	'禁用多行
			' The batch path checks the LogicDelete operation, matching the disable call.
			If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Easy.Win.EasyUser.Operate1Enum.LogicDelete) Then Exit Sub
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt4", "确定禁用选定的") & ItemClassName & "？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                BatchProcessing = True
                CancelBatchProcess = False
                n = 0
                For i = 0 To Grid.Rows.Count - 1
                    ' The guard is needed for the same reason as in cmdDelete_Click, but only when
                    ' ShowDisabled is False and rows are being removed.
                    If i < Grid.Rows.Count AndAlso Grid.Rows(i).Selected Then
                        If Firsted Then
                            BatchProcessFirst = False
                        Else
                            Firsted = True
                            BatchProcessFirst = True
                        End If
                        If BasicItemDelete(ItemClassID, Grid.Item(i, "FID"), True, False) Then
                            If ShowDisabled Then
                                Grid.RetrieveRow(i, Grid.UpdateTableName & ".FID", Grid.Item(i, "FID"))
                                '一个单据不能修改整行属性，新增行样式一部分为Datastatus=0,Datastatus在Retrieverow会自动判断，不需要在这设置
                                Grid.Rows.Item(i).Style.ForeColor = System.Drawing.Color.Red
                            Else
                                Grid.Rows.Delete(i)
                                ' The index steps back only after a removal. Refreshed rows stay
                                ' in place, so the loop simply moves on.
                                i = i - 1
                            End If
                            ' A disabled row counts toward the summary whether it was refreshed or
                            ' removed.
                            n = n + 1
                        ElseIf CancelBatchProcess Then
                            Exit For
                        End If
                    End If
                Next
                BatchProcessing = False
                SetEditMenu()
                If Not CancelBatchProcess Then MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt5", "成功禁用") & n & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
		End If
	End Sub

    ''' <summary>
    ''' 启用
    ''' </summary>
	Private Sub cmdUnDisable_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnDisable.Click
		Dim i As Integer
		Dim n As Integer	'计数选定行数
		Dim Firsted As Boolean
		'检查账户是否可以修改,只有单据方法才检查
		If CnnAccount IsNot CnnMain Then
			MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Sub
		End If

		'使重做失效
		If UnDoDefault(sender.Name) Then
			Exit Sub
		End If

		'计算选定行数（判断是否只有一行选定）
		For i = 0 To Grid.Rows.Count - 1
			If Grid.Rows(i).Selected Then
				n = n + 1
			End If
		Next

        '启用一行
		If n = 1 Or Grid.SelectionMode = SelectionModeEnum.Row Then
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt4", "确定启用") & _
				"""" & Grid.Item(, "FName") & """？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' The row is reloaded and recoloured only if BasicItemUnDelete succeeds. Black
                ' reverses the red applied by cmdDisable_Click.
                If BasicItemUnDelete(ItemClassID, Grid.Item(, "FID")) Then
                    Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(, "FID"))
                    '一个单据不能修改整行属性，新增行样式一部分为Datastatus=0,Datastatus在Retrieverow会自动判断，不需要在这设置
                    Grid.Rows.Item(Grid.Row).Style.ForeColor = System.Drawing.Color.Black
                    SetEditMenu()
                End If
			End If
        '启用多行
		ElseIf n > 1 Then
			' Enabling checks the same LogicDelete permission as disabling.
			If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Easy.Win.EasyUser.Operate1Enum.LogicDelete) Then Exit Sub
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt6", "确定启用选定的") & ItemClassName & "？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                BatchProcessing = True
                CancelBatchProcess = False
                n = 0
                ' No row-count guard or index step-back is needed here because enabled rows are
                ' refreshed in place and never removed.
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        If Firsted Then
                            BatchProcessFirst = False
                        Else
                            Firsted = True
                            BatchProcessFirst = True
                        End If
                        ' Unlike the batch delete and disable calls, no extra argument is passed
                        ' here, so this call matches the single-row one.
                        If BasicItemUnDelete(ItemClassID, Grid.Item(i, "FID")) Then
                            Grid.RetrieveRow(i, Grid.UpdateTableName & ".FID", Grid.Item(i, "FID"))
                            '一个单据不能修改整行属性，新增行样式一部分为Datastatus=0,Datastatus在Retrieverow会自动判断，不需要在这设置
                            Grid.Rows.Item(i).Style.ForeColor = System.Drawing.Color.Black
                            n = n + 1
                        ElseIf CancelBatchProcess Then
                            Exit For
                        End If
                    End If
                Next
                BatchProcessing = False
                SetEditMenu()
                ' The summary is skipped on cancel, even when some rows were already enabled
                ' before the cancel.
                If Not CancelBatchProcess Then MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt7", "成功启用") & n & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' 审批
    ''' </summary>
	Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheck.Click
		Dim i As Integer
		Dim n As Integer	'计数选定行数
		Dim Firsted As Boolean
		'检查账户是否可以修改,只有单据方法才检查
		If CnnAccount IsNot CnnMain Then
			MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Sub
		End If

		'使重做失效
		If UnDoDefault(sender.Name) Then
			Exit Sub
		End If

		'计算选定行数（判断是否只有一行选定）
		For i = 0 To Grid.Rows.Count - 1
			If Grid.Rows(i).Selected Then
				n = n + 1
			End If
		Next

        '审批一行
        If n = 1 Or Grid.SelectionMode = SelectionModeEnum.Row Then
			If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt5", "确定审批") & _
				"""" & Grid.Item(, "FName") & """？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' After a successful approval the row is re-read, so approval state shown in the
                ' grid comes from the stored record. No colour is changed here.
                If BasicItemCheck(ItemClassID, Grid.Item(, "FID")) Then
                    Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(, "FID"))
                    SetEditMenu()
                End If
			End If
        '审批多行
		ElseIf n > 1 Then
			' The batch path checks the Check permission once before confirmation.
			If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Easy.Win.EasyUser.Operate1Enum.Check) Then Exit Sub
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt8", "确定审批选定的") & ItemClassName & "？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                BatchProcessing = True
                CancelBatchProcess = False
                n = 0
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        If Firsted Then
                            BatchProcessFirst = False
                        Else
                            Firsted = True
                            BatchProcessFirst = True
                        End If
                        ' The extra False argument is passed only in the batch, as in the delete
                        ' and disable loops.
                        If BasicItemCheck(ItemClassID, Grid.Item(i, "FID"), False) Then
                            ' Approved rows stay in the grid, so the loop index is never adjusted.
                            Grid.RetrieveRow(i, Grid.UpdateTableName & ".FID", Grid.Item(i, "FID"))
                            n = n + 1
                        ElseIf CancelBatchProcess Then
                            Exit For
                        End If
                    End If
                Next
                BatchProcessing = False
                SetEditMenu()
                ' If the batch was cancelled, no count is shown, even though rows approved before
                ' the cancel remain approved.
                If Not CancelBatchProcess Then MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt9", "成功审批") & n & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Sub

End Class
