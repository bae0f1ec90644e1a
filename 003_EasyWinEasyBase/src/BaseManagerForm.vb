' Handles the commands of a basic-data manager window: preview and print, opening sub-managers,
' and adding, editing, deleting, disabling, enabling and approving groups, basic items and
' auxiliary items. Most handlers choose their action from the clicked command's UserData text, so
' one handler serves a pair of commands such as cmdNew and cmdNew2. They share ClassID, ClassName,
' DataID and DataName for the current selection, and read a level digit from the selected tree
' node's Tag. After a successful change they refresh through cmdRefresh_Click, or reload, recolour
' or remove the current grid row, and then call SetEditMenu.
Imports C1.Win.C1FlexGrid


Partial Public Class BaseManagerForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    ''' <summary>
    ''' Item class being managed. It is the key for the t_ItemClass and t_pnt_form lookups and is
    ''' passed to the Basic* helpers and the print helpers.
    ''' </summary>
    Private ClassID As String
    Private ClassName As String
    ''' <summary>
    ''' Id and caption of the selected group or item. DataID is the target of edit, delete, disable,
    ''' enable and approve. DataName is quoted in the confirmation prompts.
    ''' </summary>
    Private DataID As Integer
    Private DataName As String

    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Gate shared by preview and print, both read from cmdPrint.Category as tab-separated fields.
    ''' Field 1 is an expression, after EasyWhere.SetSysPara, evaluated on the current grid row. If
    ''' it is false, field 2 is shown as a message, if there is one, and False is returned. An empty
    ''' field 1 always allows printing.
    ''' </summary>
    Private Function CheckPrintEnabled() As Boolean
        Dim strTmp As String
        strTmp = EasyFC.GetSubString(cmdPrint.Category, vbTab, 1)
        If strTmp <> "" Then
            If Not Grid.GetExpressionValue(EasyWhere.SetSysPara(strTmp), Grid.Row) Then
                strTmp = EasyFC.GetSubString(cmdPrint.Category, vbTab, 2)
                If strTmp <> "" Then
                    MsgBox(strTmp, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Lets IEventHandler take over first, then applies the print gate. PrintFormatSel returning
    ''' Nothing means the selection was cancelled. An empty string means no template was chosen, so
    ''' a plain grid preview titled "EasyBase-" plus ClassName is shown with lblRight's text.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdPreview.Click
        Dim strReportID As String

        If IEventHandler._BasicManagerFormCommandClick(ClassID, Grid, "cmdPreview") Then Exit Sub
        If CheckPrintEnabled() = False Then Exit Sub
        strReportID = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.eptcReport, ClassID, Nothing, Nothing, True)
        If IsNothing(strReportID) Then Exit Sub
        If strReportID = "" Then
            EasyPrint.Preview("EasyBase-" & ClassName, Grid, ClassName, lblRight.Text, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            ' Single quotes are doubled to keep the ids inside the SQL literals. A NULL
            ' FUserSourceString reads as '0'. Example: a stored value starting with "1" selects
            ' the row-based PrintFormatedRow, while "0" or NULL selects PrintFormated. The final
            ' True asks for a preview.
            If Strings.Left(CnnMain.GetSingleValue("Select IsNull(FUserSourceString,'0') from t_pnt_form Where FClass=2 And FParentID='" & Replace(ClassID, "'", "''") & "' And FFormatID='" & Replace(strReportID, "'", "''") & "'"), 1) = "1" Then
                PrintFormatedRow(Grid, ClassID, strReportID, True)
            Else
                PrintFormated(Grid, ClassID, strReportID, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors cmdPreview_Click with the same gate and template lookup. It calls EasyPrint.Print
    ''' instead of Preview and passes False as the last argument to the formatted printers.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdPrint.Click
        Dim strReportID As String

        If IEventHandler._BasicManagerFormCommandClick(ClassID, Grid, "cmdPrint") Then Exit Sub
        If CheckPrintEnabled() = False Then Exit Sub
        strReportID = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.eptcReport, ClassID, Nothing, Nothing, True)
        If IsNothing(strReportID) Then Exit Sub
        If strReportID = "" Then
            EasyPrint.Print("EasyBase-" & ClassName, Grid, ClassName, lblRight.Text, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        Else
            If Strings.Left(CnnMain.GetSingleValue("Select IsNull(FUserSourceString,'0') from t_pnt_form Where FClass=2 And FParentID='" & Replace(ClassID, "'", "''") & "' And FFormatID='" & Replace(strReportID, "'", "''") & "'"), 1) = "1" Then
                PrintFormatedRow(Grid, ClassID, strReportID, False)
            Else
                PrintFormated(Grid, ClassID, strReportID, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a modal BaseManager chosen by UserData: "基础资料管理" opens the class's item table, "组管理"
    ''' opens a group table and "辅助资料管理" opens t_SubMessage filtered to FTypeID = ClassID. Each
    ''' branch refreshes afterwards so that edits made in the child manager show up.
    ''' </summary>
    Private Sub cmdManager_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdManager.Click, cmdManager2.Click
        Dim strManager As String
        Dim sender2 As Object

        sender2 = sender.UserData
        If sender2 = "基础资料管理" Then
            strManager = CnnMain.GetSingleValue("Select FSQLTableName From t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
            BaseManager(strManager, "", "", "", FormShowConstants.vbModal, Nothing, RetrieveAtOpenEnum.None, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True)
            cmdRefresh_Click(cmdRefresh, e)
        ElseIf sender2 = "组管理" Then
            ' The second character of the node Tag is the level. For Tag "G1|7", Mid gives "1" and
            ' Val gives 1. Levels 0 and 1 use the class's own FSQLTableName: 0 opens
            ' NodeKeyManager and 1 opens BaseManager. Any other level opens the class's
            ' FGroupTableName.
            If Val(Mid(TreeView1.SelectedNode.Tag, 2, 1)) = 0 Or Val(Mid(TreeView1.SelectedNode.Tag, 2, 1)) = 1 Then
                strManager = CnnMain.GetSingleValue("Select FSQLTableName From t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                If Val(Mid(TreeView1.SelectedNode.Tag, 2, 1)) = 0 Then
                    NodeKeyManager(strManager, False)
                Else
                    BaseManager(strManager, "", "", "", FormShowConstants.vbModal, Nothing, RetrieveAtOpenEnum.None, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True)
                End If
            Else
                strManager = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                BaseManager(strManager, "", "", "", FormShowConstants.vbModal, Nothing, RetrieveAtOpenEnum.None, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True)
            End If
            cmdRefresh_Click(cmdRefresh, e)
        ElseIf sender2 = "辅助资料管理" Then
            BaseManager("t_SubMessage", "FTypeID='" & Replace(ClassID, "'", "''") & "'", "", "", FormShowConstants.vbModal, Nothing, RetrieveAtOpenEnum.None, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True)
            cmdRefresh_Click(cmdRefresh, e)
        End If
    End Sub
    ''' <summary>
    ''' Raises BasicManagerFormCommandClick with the class, command name and grid, and returns
    ''' Handled. True means an external handler has done the work, so callers skip their default
    ''' action. The disable, enable and approve handlers count it as success.
    ''' </summary>
    Private Function UnDoDefault(ByVal CommandName As String) As Boolean
        Dim args As New EventHandler.BasicManagerFormCommandClickEventArgs
        With args
            ._ItemClassID = ClassID
            ._CommandName = CommandName
            ._Grid = Grid
            IEventHandler._BasicManagerFormCommandClick(Me, args)
            Return .Handled
        End With
    End Function
    ''' <summary>
    ''' Dispatches on UserData: add a sub-group, a basic item or an auxiliary item. The new id goes
    ''' into EditItemID, and a value of 0 or less is treated as "nothing added".
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdNew.Click, cmdNew2.Click
        Dim sender2 As Object

        sender2 = sender.UserData
        If sender2 = "新增下级组" Then
            ' A sub-group gets parent id 0 when the selected node's parent Tag is exactly "B" or
            ' starts with "GB". Otherwise the current DataID is the parent.
            EditItemID = BasicNodeAdd(ClassID, IIf(TreeView1.SelectedNode.Parent.Tag = "B" _
                      OrElse Strings.Left(TreeView1.SelectedNode.Parent.Tag, 2) = "GB", 0, DataID))
            If EditItemID > 0 Then
                cmdRefresh_Click(cmdRefresh, e)
            End If
        ElseIf sender2 = "新增基础资料" Then
            If UnDoDefault(sender.Name) Then Exit Sub
            ' The group id is taken from the second "|"-separated field of the node Tag. Only at
            ' level 1 is a full refresh needed; otherwise the helper receives Grid and only the
            ' edit menu is updated.
            EditItemID = BasicItemAdd(ClassID, Val(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 2)), Grid, True, Nothing)
            If EditItemID > 0 Then
                If Val(Mid(TreeView1.SelectedNode.Tag, 2, 1)) = 1 Then
                    cmdRefresh_Click(cmdRefresh, e)
                End If
                SetEditMenu()
            End If
        ElseIf sender2 = "新增辅助资料" Then
            EditItemID = AssistantItemAdd(ClassID)
            If EditItemID > 0 Then
                ' Inserts a grid row and fills it from t_SubMessage by the new FID, which avoids
                ' reloading the whole grid.
                Grid.RetrieveRow(Grid.Rows.Insert, "t_SubMessage.FID", EditItemID)
                SetEditMenu()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Dispatches edit by UserData. Group edits branch on the Tag level: 0 and 1 edit a node of
    ''' ClassID, 2 and 3 work on the class that owns the group table.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdEdit.Click, cmdEdit2.Click
        Dim sender2 As Object

        sender2 = sender.UserData
        If sender2 = "修改组" Then
            Dim count As Double
            count = Val(Mid(TreeView1.SelectedNode.Tag, 2, 1))
            If count = 0 Or count = 1 Then
                If BasicNodeEdit(ClassID, DataID) Then cmdRefresh_Click(cmdRefresh, e)
            ElseIf count = 2 Then
                ' Nested lookup: the class's FGroupTableName is resolved to the t_ItemClass row
                ' whose FSQLTableName matches it, giving that class's FItemClassID. The & "" turns
                ' a Nothing result into an empty string before Replace.
                If BasicNodeEdit(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'") & "", "'", "''") & "'"), DataID) Then cmdRefresh_Click(cmdRefresh, e)
            ElseIf count = 3 Then
                If BasicItemEdit(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'") & "", "'", "''") & "'"), DataID, Nothing, False, True) Then cmdRefresh_Click(cmdRefresh, e)
            End If
        ElseIf sender2 = "修改基础资料" Then
            ' A basic-item edit requires a selected item (DataID > 0). The grid refresh is limited
            ' to level 1, as for adding.
            If DataID > 0 Then
                If UnDoDefault(sender.Name) Then Exit Sub
                If BasicItemEdit(ClassID, DataID, Grid, False, True) Then
                    If Val(Mid(TreeView1.SelectedNode.Tag, 2, 1)) = 1 Then
                        cmdRefresh_Click(cmdRefresh, e)
                    End If
                End If
            End If
        ElseIf sender2 = "修改辅助资料" Then
            If AssistantItemEdit(DataID) Then
                Grid.RetrieveRow(Grid.Row, "t_SubMessage.FID", EditItemID)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Delete, disable, enable and approve all refuse to change data when CnnAccount is a different
    ''' connection object from CnnMain. The message calls this a historic account.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdDelete.Click, cmdDelete2.Click
        Dim sender2 As Object

        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        sender2 = sender.UserData
        ' Group delete asks before branching on the level. Level 0 deletes a node, level 1 deletes
        ' an item and also drops its grid row, and levels 2 and 3 act on the class behind the
        ' group table. The third argument False selects deletion here; cmdDisable_Click passes
        ' True to disable.
        If sender2 = "删除组" Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt1", "确定删除组") & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                Dim count As Double
                count = Val(Mid(TreeView1.SelectedNode.Tag, 2, 1))
                If count = 0 Then
                    If BasicNodeDelete(ClassID, DataID, True) Then
                        cmdRefresh_Click(cmdRefresh, Nothing)
                    End If
                ElseIf count = 1 Then
                    If BasicItemDelete(ClassID, DataID, False, True, True) Then
                        cmdRefresh_Click(cmdRefresh, Nothing)
                        Grid.Rows.Delete()
                        SetEditMenu()
                    End If
                ElseIf count = 2 Then
                    If BasicNodeDelete(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'") & "", "'", "''") & "'"), DataID, True) Then cmdRefresh_Click(cmdRefresh, Nothing)
                ElseIf count = 3 Then
                    If BasicItemDelete(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'") & "", "'", "''") & "'"), DataID, False, True, True) Then cmdRefresh_Click(cmdRefresh, Nothing)
                End If
            End If
        ElseIf sender2 = "删除基础资料" Then
            ' An external handler is consulted before the confirmation prompt, so a handled
            ' command shows no prompt.
            If UnDoDefault(sender.Name) Then Exit Sub
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt2", "确定删除") & ClassName & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                If BasicItemDelete(ClassID, DataID, False, True, True) Then
                    Grid.Rows.Delete()
                    SetEditMenu()
                    If Val(Mid(TreeView1.SelectedNode.Tag, 2, 1)) = 1 Then
                        cmdRefresh_Click(cmdRefresh, e)
                    End If
                End If
            End If
        ElseIf sender2 = "删除辅助资料" Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt2", "确定删除") & ClassName & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' The second argument False selects deletion; cmdDisable_Click passes True for the
                ' same call to disable.
                If AssistantItemDelete(DataID, False, True) Then
                    Grid.Rows.Delete()
                    SetEditMenu()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Disables a basic or auxiliary item through the same delete helpers with the disable flag
    ''' set. bDisabled becomes True when the helper succeeds or an external handler took over.
    ''' </summary>
    Private Sub cmdDisable_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdDisable.Click, cmdDisable2.Click
        Dim bDisabled As Boolean
        Dim sender2 As Object

        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        sender2 = sender.UserData
        If sender2 = "禁用基础资料" Then
            If UnDoDefault(sender.Name) Then
                bDisabled = True
            ElseIf MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt3", "确定禁用") & ClassName & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                bDisabled = BasicItemDelete(ClassID, DataID, True, True, True)
            End If
        ElseIf sender2 = "禁用辅助资料" Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt3", "确定禁用") & ClassName & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                bDisabled = AssistantItemDelete(DataID, True, True)
            End If
        End If

        If bDisabled Then
            ' With ShowDisabled, the row is reloaded by its FID and painted red, including the
            ' highlight style, so it stays red while selected. Otherwise the row is removed from
            ' the grid.
            If ShowDisabled Then
                Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                Grid.Rows(Grid.Row).Style.ForeColor = Color.Red
                Grid.Styles.Highlight.ForeColor = Color.Red
            Else
                Grid.Rows.Delete()
            End If
            SetEditMenu()
        End If

    End Sub
    ''' <summary>
    ''' Reverses cmdDisable_Click. On success, or when an external handler took over, it reloads the
    ''' current row by FID and paints the row and highlight black again.
    ''' </summary>
    Private Sub cmdUnDisable_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdUnDisable.Click, cmdUnDisable2.Click
        Dim bDisabled As Boolean
        Dim sender2 As Object

        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        sender2 = sender.UserData
        If sender2 = "启用基础资料" Then
            If UnDoDefault(sender.Name) Then
                bDisabled = True
            ElseIf MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt4", "确定启用") & ClassName & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                bDisabled = BasicItemUnDelete(ClassID, DataID)
            End If
        ElseIf sender2 = "启用辅助资料" Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt4", "确定启用") & ClassName & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                bDisabled = AssistantItemUnDelete(DataID, True)
            End If
        End If

        If bDisabled Then
            Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            Grid.Rows(Grid.Row).Style.ForeColor = Color.Black
            Grid.Styles.Highlight.ForeColor = Color.Black
            SetEditMenu()
        End If

    End Sub
    ''' <summary>
    ''' Approves basic items only; there is no group or auxiliary variant. On success, or when an
    ''' external handler took over, the current row is reloaded by FID so its approval state shows,
    ''' and the edit menu is recomputed.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
            Handles cmdCheck.Click, cmdCheck2.Click
        Dim bChecked As Boolean
        Dim sender2 As Object

        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        sender2 = sender.UserData
        If sender2 = "审批基础资料" Then
            If UnDoDefault(sender.Name) Then
                bChecked = True
            ElseIf MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt5", "确定审批") & ClassName & """" & DataName & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                bChecked = BasicItemCheck(ClassID, DataID, True)
            End If
        End If

        If bChecked Then
            Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            SetEditMenu()
        End If

    End Sub

End Class
