' Handles the editor form's image display menu, the work done when switching tabs, approving and
' unapproving the current record, and printing it. Each property tab keeps its content control in
' Tag. That control is either an EasyGrid of field rows or an Input.EasyImage. The first tab's
' grid holds the row whose SQLColumnName is FCheck. Approve and unapprove first read the stored
' FCheck flag from the database, then call BasicItemCheck or BasicItemUnCheck. On success they
' copy the new state into the grids, the image buttons, the tab caption and the window title, and
' refresh the row in RecLocateGrid. Every print command passes through CheckPrintEnabled and a
' chosen print format before PrintBasicItem runs.
Imports Easy.Win.MiriBex

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

#Region " 图片属性设置 "
    ''' <summary>
    ''' Each size-mode command expects the selected tab's Tag to be an Input.EasyImage, because the
    ''' Tag is converted straight to that type. Use this menu only on image tabs; a grid Tag would
    ''' make the conversion throw.
    ''' </summary>
    Private Sub cmdImageSizeMode_Normal_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Normal.Click
        Dim ctlEasyImage As Input.EasyImage = PropPage.SelectedTab.Tag
        ctlEasyImage.SizeMode = PictureBoxSizeMode.Normal
    End Sub

    Private Sub cmdImageSizeMode_Center_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Center.Click
        Dim ctlEasyImage As Input.EasyImage = PropPage.SelectedTab.Tag
        ctlEasyImage.SizeMode = PictureBoxSizeMode.CenterImage
    End Sub

    Private Sub cmdImageSizeMode_Zoom_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Zoom.Click
        Dim ctlEasyImage As Input.EasyImage = PropPage.SelectedTab.Tag
        ctlEasyImage.SizeMode = PictureBoxSizeMode.Zoom
    End Sub

    Private Sub cmdImageSizeMode_Stretch_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Stretch.Click
        Dim ctlEasyImage As Input.EasyImage = PropPage.SelectedTab.Tag
        ctlEasyImage.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    ''' <summary>
    ''' All four checks are cleared first, so at most one item shows the control's current mode. A
    ''' mode outside these four, such as AutoSize, leaves every item unchecked.
    ''' </summary>
    Private Sub C1ContextMenuImage_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles C1ContextMenuImage.Popup
        Dim ctlEasyImage As Input.EasyImage = PropPage.SelectedTab.Tag

        cmdImageSizeMode_Normal.Checked = False
        cmdImageSizeMode_Center.Checked = False
        cmdImageSizeMode_Zoom.Checked = False
        cmdImageSizeMode_Stretch.Checked = False

        Select Case ctlEasyImage.SizeMode
            Case PictureBoxSizeMode.Normal
                cmdImageSizeMode_Normal.Checked = True
            Case PictureBoxSizeMode.StretchImage
                cmdImageSizeMode_Stretch.Checked = True
            Case PictureBoxSizeMode.CenterImage
                cmdImageSizeMode_Center.Checked = True
            Case PictureBoxSizeMode.Zoom
                cmdImageSizeMode_Zoom.Checked = True
        End Select
    End Sub
#End Region

#Region " TAB页切换 "
    ''' <summary>
    ''' Before the grid tab is left, its pending cell edit is committed and EasyGrid_LeaveCell runs
    ''' with no event arguments, as if the cursor had left the cell. This keeps a typed value from
    ''' being lost on the tab switch.
    ''' </summary>
    Private Sub PropPage_SelectedIndexChanging(ByVal sender As Object, ByVal e As C1.Win.C1Command.SelectedIndexChangingEventArgs) Handles PropPage.SelectedIndexChanging
        ' SelectedTab can be Nothing when no tab is selected, so both tab handlers stop early in
        ' that case.
        If PropPage.SelectedTab Is Nothing Then Exit Sub
        If TypeOf PropPage.SelectedTab.Tag Is EasyGrid Then
            PropPage.SelectedTab.Tag.FinishEditing()
            EasyGrid_LeaveCell(PropPage.SelectedTab.Tag, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The image toolbar is hidden on grid tabs. On image tabs it follows the image control's own
    ''' Visible value.
    ''' </summary>
    Private Sub PropPage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropPage.SelectedIndexChanged
        If PropPage.SelectedTab Is Nothing Then Exit Sub
        If TypeOf PropPage.SelectedTab.Tag Is EasyGrid Then
            C1ToolBarImage.Visible = False
        ElseIf TypeOf PropPage.SelectedTab.Tag Is Input.EasyImage Then
            C1ToolBarImage.Visible = PropPage.SelectedTab.Tag.Visible
            ' The get-image button needs three things: the form is editable, editing is not
            ' cancelled, and the image field is marked DB_Editable.
            cmdGetImageMenu.Visible = Editable And (Not CancelEdit) And PropPage.SelectedTab.Tag.DB_Editable
            '选中审批后是否允许修改复选框,才判断审批
            If CheckActive = True Then
                ' FindRow looks up the FCheck row by its SQLColumnName in the first tab's grid. A
                ' negative result means there is no approval row, and the approval limit is
                ' skipped. Example: Value 1 with EditableAfterCheck False hides the button even
                ' when everything else allows editing.
                Dim intRow As Integer = CType(PropPage.TabPages(0).Tag, EasyGrid).FindRow("FCheck", 0, "SQLColumnName", False, True, True)
                If intRow >= 0 AndAlso CType(PropPage.TabPages(0).Tag, EasyGrid).Item(intRow, "Value") = 1 Then
                    cmdGetImageMenu.Visible = cmdGetImageMenu.Visible And EditableAfterCheck
                End If
            End If
            ' The clear button is always shown or hidden together with the get-image button.
            cmdImageClear.Visible = cmdGetImageMenu.Visible
        End If
    End Sub
#End Region

#Region " 数据审批 "
    ''' <summary>
    ''' Setting BaseEvent to Nothing on dispose unhooks the WithEvents handlers below.
    ''' </summary>
    Private Sub BasicItemEditorForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        BaseEvent = Nothing
    End Sub
    ''' <summary>
    ''' Each after-save, after-delete and after-undelete event this object raises, for both
    ''' assistant and basic items, does only one thing: it sets ComboDataChanged to True.
    ''' </summary>
    Private WithEvents BaseEvent As EventHandler

    Private Sub BaseEvent_AssistantAfterDelete(ByVal sender As Object, ByVal e As EventHandler.AssistantDeleteEventArgs) Handles BaseEvent.AssistantAfterDelete
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_AssistantAfterSave(ByVal sender As System.Object, ByVal e As EventHandler.AssistantSaveEventArgs) Handles BaseEvent.AssistantAfterSave
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_AssistantAfterUnDelete(ByVal sender As Object, ByVal e As EventHandler.AssistantUnDeleteEventArgs) Handles BaseEvent.AssistantAfterUnDelete
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterDelete(ByVal sender As System.Object, ByVal e As EventHandler.BasicDeleteEventArgs) Handles BaseEvent.BasicAfterDelete
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterSave(ByVal sender As System.Object, ByVal e As EventHandler.BasicSaveEventArgs) Handles BaseEvent.BasicAfterSave
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterUnDelete(ByVal sender As System.Object, ByVal e As EventHandler.BasicUnDeleteEventArgs) Handles BaseEvent.BasicAfterUnDelete
        ComboDataChanged = True
    End Sub

    ''' <summary>
    ''' Approval needs a record that already exists and has no unsaved changes, shown by the Save
    ''' button being disabled. Otherwise the user is asked to save first.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheck.Click
        If EditMode <> OperateModeEnum.Add AndAlso Not cmdSave.Enabled Then
            If MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt10", "确定审批当前") & ClassName & "？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' The flag is read from the database, not from the grid, so a record approved
                ' elsewhere is caught here. isnull turns NULL into 0, which compares equal to
                ' False. If the record is already approved, only the buttons are brought into
                ' line.
                If CnnMain.GetSingleValue("Select isnull(FCheck,0) from " & SQLTableName & " Where FID=" & ItemID) = False Then
                    '获取数据审批权限
                    If BasicItemCheck(ItemClassID, ItemID, True) Then
                        MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt11", "当前") & ClassName & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt12", "审批成功！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        cmdCheck.Visible = False
                        cmdUnCheck.Visible = True
                        '更改grid值
                        Dim ctlEasyGrid As EasyGrid = CType(PropPage.TabPages(0).Tag, EasyGrid)
                        Dim intRow As Integer = ctlEasyGrid.FindRow("FCheck", 0, "SQLColumnName", False, True, True)
                        If intRow >= 0 Then
                            ' Setting the FCheck row to 1 means later checks, such as the
                            ' image-tab logic in PropPage_SelectedIndexChanged, see the record as
                            ' approved.
                            ctlEasyGrid.Item(intRow, "Value", , False) = 1
                        End If
                        Dim J As Integer
                        ' Every tab is visited. Grid tabs get the checker and check date reread
                        ' from the table and their editing limited by EditableAfterCheck. Any
                        ' other tab is treated as an image tab whose Tag has DB_Editable.
                        For I As Integer = 0 To PropPage.TabPages.Count - 1
                            If TypeOf PropPage.TabPages(I).Tag Is EasyGrid Then
                                ctlEasyGrid = CType(PropPage.TabPages(I).Tag, EasyGrid)
                                For J = 0 To ctlEasyGrid.Rows.Count - 1
                                    ' LCase makes the column-name match ignore case, so FChecker
                                    ' and fchecker both match.
                                    Select Case LCase(ctlEasyGrid.Item(J, "SQLColumnName"))
                                        Case "fchecker"
                                            ctlEasyGrid.Item(J, "Value", , False) = CnnAccount.GetSingleValue("Select FChecker from " & SQLTableName & " Where FID=" & ItemID)
                                        Case "fcheckdate"
                                            ctlEasyGrid.Item(J, "Value", , False) = CnnAccount.GetSingleValue("Select FCheckDate from " & SQLTableName & " Where FID=" & ItemID)
                                    End Select
                                Next
                                ctlEasyGrid.AllowEditing = Editable And (Not CancelEdit) And EditableAfterCheck
                                ctlEasyGrid = Nothing
                            Else
                                ' The image buttons are shared by all image tabs, so the last
                                ' image tab in tab order decides whether they are visible.
                                cmdGetImageMenu.Visible = (Editable And (Not CancelEdit) And PropPage.TabPages(I).Tag.DB_Editable) And EditableAfterCheck
                                cmdImageClear.Visible = (Editable And (Not CancelEdit) And PropPage.TabPages(I).Tag.DB_Editable) And EditableAfterCheck
                            End If
                        Next
                        ' The caption is the base text kept in TabPage1.Tag. A read-only suffix is
                        ' added when the first grid no longer allows editing.
                        TabPage1.Text = TabPage1.Tag & IIf(PropPage.TabPages(0).Tag.AllowEditing = False, "(" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String4", "只读") & ")", "")
                        ' Example: with editing now blocked and stbHelp.Tag empty, the title
                        ' becomes ClassName, a dash, then the bracketed read-only text. If
                        ' stbHelp.Tag is not empty, its text is used instead. If editing is still
                        ' allowed, the edit caption follows the dash.
                        Me.Text = ClassName & "—" & IIf(PropPage.TabPages(0).Tag.AllowEditing = False, IIf(stbHelp.Tag = "", "(" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String4", "只读") & ")", stbHelp.Tag), EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strEdit", "修改"))
                        ' Reloads the matching row in the record grid by FID, so that list shows
                        ' the new approval state.
                        If Not RecLocateGrid Is Nothing Then RecLocateGrid.RetrieveRow(RecLocateGrid.Row, SQLTableName & ".FID", ItemID)
                    End If
                Else
                    ' The record was already approved in the database, so no change is made and
                    ' the buttons are switched to the approved layout.
                    MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt11", "当前") & ClassName & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt13", "已经审批！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    cmdCheck.Visible = False
                    cmdUnCheck.Visible = True
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Sub

    ''' <summary>
    ''' Follows cmdCheck_Click step for step, except the database flag must already be set and the
    ''' grids are put back to plain editability.
    ''' </summary>
    Private Sub cmdUnCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnCheck.Click
        If EditMode <> OperateModeEnum.Add AndAlso Not cmdSave.Enabled Then
            If MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt14", "确定反审批当前") & ClassName & "？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' Goes on only when the stored FCheck is nonzero, which converts to True.
                If CnnMain.GetSingleValue("Select isnull(FCheck,0) from " & SQLTableName & " Where FID=" & ItemID) = True Then
                    '反审批数据锁检查
                    If EditMode = OperateModeEnum.Brow AndAlso EasyUser.IsDataLocked(SQLTableName, ItemID, True, Nothing, Nothing, Nothing) Then Exit Sub
                    If BasicItemUnCheck(ItemClassID, ItemID) Then
                        MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt11", "当前") & ClassName & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt15", "反审批成功！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        cmdCheck.Visible = True
                        cmdUnCheck.Visible = False
                        '更改grid值
                        Dim ctlEasyGrid As EasyGrid = CType(PropPage.TabPages(0).Tag, EasyGrid)
                        Dim intRow As Integer = ctlEasyGrid.FindRow("FCheck", 0, "SQLColumnName", False, True, True)
                        If intRow >= 0 Then
                            ' Setting the FCheck row back to 0 lets later tab switches treat the
                            ' record as not approved.
                            ctlEasyGrid.Item(intRow, "Value", , False) = 0
                        End If
                        Dim J As Integer
                        For I As Integer = 0 To PropPage.TabPages.Count - 1
                            If TypeOf PropPage.TabPages(I).Tag Is EasyGrid Then
                                ctlEasyGrid = CType(PropPage.TabPages(I).Tag, EasyGrid)
                                For J = 0 To ctlEasyGrid.Rows.Count - 1
                                    Select Case LCase(ctlEasyGrid.Item(J, "SQLColumnName"))
                                        Case "fchecker"
                                            ' The checker and check date are blanked locally
                                            ' instead of being reread from the database.
                                            ctlEasyGrid.Item(J, "Value", , False) = ""
                                        Case "fcheckdate"
                                            ctlEasyGrid.Item(J, "Value", , False) = ""
                                    End Select
                                Next
                                ' Editability no longer depends on EditableAfterCheck once the
                                ' record is unapproved.
                                ctlEasyGrid.AllowEditing = Editable And (Not CancelEdit)
                                ctlEasyGrid = Nothing
                            Else
                                cmdGetImageMenu.Visible = Editable And (Not CancelEdit) And PropPage.TabPages(I).Tag.DB_Editable
                                cmdImageClear.Visible = Editable And (Not CancelEdit) And PropPage.TabPages(I).Tag.DB_Editable
                            End If
                        Next
                        ' EditMode becomes Edit only if the first grid allows editing. This
                        ' happens before the captions below are rebuilt.
                        If PropPage.TabPages(0).Tag.AllowEditing Then
                            EditMode = OperateModeEnum.Edit
                        End If
                        TabPage1.Text = TabPage1.Tag & IIf(PropPage.TabPages(0).Tag.AllowEditing = False, "(" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String4", "只读") & ")", "")
                        Me.Text = ClassName & "—" & IIf(PropPage.TabPages(0).Tag.AllowEditing = False, IIf(stbHelp.Tag = "", "(" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String4", "只读") & ")", stbHelp.Tag), EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strEdit", "修改"))
                        ' Reloads the matching row in the record grid by FID, so that list shows
                        ' the record as unapproved.
                        If Not RecLocateGrid Is Nothing Then RecLocateGrid.RetrieveRow(RecLocateGrid.Row, SQLTableName & ".FID", ItemID)
                    End If
                Else
                    MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt11", "当前") & ClassName & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt16", "已经反审批！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    cmdCheck.Visible = True
                    cmdUnCheck.Visible = False
                End If
            End If
        Else
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Sub
#End Region

#Region " 数据打印 "
    ''' <summary>
    ''' 预览当前资料
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        ' An ItemID of 0 means the record has not been saved yet, so there is nothing to preview.
        If ItemID = 0 Then
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If CheckPrintEnabled() Then
            Dim strFormatCode As String
            ' The user chooses a print format for this item class. Nothing is printed when the
            ' returned code is empty.
            strFormatCode = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.BasicItem, ItemClassID, Nothing, Nothing, False)
            If strFormatCode <> "" Then PrintBasicItem(ItemClassID, ItemID, strFormatCode, Easy.Win.EasyPrint.ExportTypeEnum.Preview, True, "")
        End If
    End Sub

    ''' <summary>
    ''' 打印当前资料
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        ' An ItemID of 0 means the record has not been saved yet, so there is nothing to print.
        If ItemID = 0 Then
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If CheckPrintEnabled() Then
            Dim strFormatCode As String
            strFormatCode = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.BasicItem, ItemClassID, Nothing, Nothing, False)
            If strFormatCode <> "" Then PrintBasicItem(ItemClassID, ItemID, strFormatCode, Easy.Win.EasyPrint.ExportTypeEnum.Print, True, "")
        End If
    End Sub

    ''' <summary>
    ''' 批量打印
    ''' </summary>
    Private Sub cmdBatchPrint_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBatchPrint.Click
        ' An ItemID of 0 means the record has not been saved yet, so batch printing stops here.
        If ItemID = 0 Then
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If CheckPrintEnabled() = False Then Exit Sub
        ' The batch dialog gets RecLocateGrid so the user can choose a row range from it.
        Dim frmObj As New frmBatchPrint
        frmObj.Grid = RecLocateGrid
        If frmObj.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim strFormatCode As String
            strFormatCode = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.BasicItem, ItemClassID, Nothing, Nothing, False)
            If strFormatCode <> "" Then
                Dim I As Integer
                ' The two numeric boxes count from 1 while grid rows count from 0. Example: a
                ' range of 1 to 3 prints grid rows 0, 1 and 2, each by its FID. The fifth argument
                ' is False here, while the single-record commands pass True.
                For I = CInt(frmObj.NumericUpDown1.Value - 1) To CInt(frmObj.NumericUpDown2.Value - 1)
                    PrintBasicItem(ItemClassID, RecLocateGrid.Item(I, "FID"), strFormatCode, Easy.Win.EasyPrint.ExportTypeEnum.Print, False, "")
                Next
            End If
        End If
        ' The dialog is disposed whether it returned OK or not.
        frmObj.Dispose()
        frmObj = Nothing
    End Sub
#End Region

#Region " 检查打印权限 "
    ''' <summary>
    ''' 打印权限检查
    ''' </summary>
    Private Function CheckPrintEnabled() As Boolean
        Dim strExpression As String
        ' cmdPrint.Category holds tab-separated text. The first part is an expression that permits
        ' printing, and the second is the message shown when it fails. An empty first part allows
        ' printing with no check.
        strExpression = GetSubString(cmdPrint.Category, vbTab, 1)
        If strExpression <> "" Then
            ' System parameters are filled into the expression by SetSysPara before it is
            ' evaluated. A false result shows the message, if there is one, and refuses to print.
            If Not GetExpressionValue(EasyWhere.SetSysPara(strExpression)) Then
                strExpression = GetSubString(cmdPrint.Category, vbTab, 2)
                If strExpression <> "" Then MsgBox(strExpression, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Return False
            End If
        End If
        Return True
    End Function
#End Region

End Class
