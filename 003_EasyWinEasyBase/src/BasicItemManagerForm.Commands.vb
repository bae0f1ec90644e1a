' Handles the toolbar commands and form events of a window that lists the basic-data items of one
' item class in a grid, with a tree on the left. Most commands first pass the command name to
' IEventHandler._BasicManagerFormCommandClick, and when that returns True the built-in action is
' skipped. Search and filter-expand commands set the shared filter state (AttachFilterSQL,
' AttachFilterDesc, AttachOrderBy, FilterParameters) and then call TreeView1_AfterSelect for the
' current node so the filter is applied. After a retrieval, Grid_RetrieveEnd writes the status
' text, hands the rows to the retrieve hooks and colours disabled rows. Window layout is saved as
' local values keyed by TableName, with a "-Sel" suffix when the form is not in manager mode.
Imports Easy.Win.DB
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyPrint
Imports Easy.Win.FC

Partial Public Class BasicItemManagerForm
    Inherits System.Windows.Forms.Form

#Region "页面变量"

#End Region


    Private Sub cmdGridSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        ' A True result from the hook means an extension handled the command, so the built-in grid
        ' settings dialog is not shown.
        If IEventHandler._BasicManagerFormCommandClick(Me.ItemClassID, Me.Grid, "cmdGridSet") Then Exit Sub
        ' The key "EasyBase-" & TableName is the same one used by ReadGridSetting and
        ' ReloadGridSettingMenu below, so all three work on the same stored layout.
        EasyUser.GridSet(Me.Grid, "EasyBase-" & Me.TableName, True, True, True, True)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
        Return
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSearch.Click
        ' EasyWhere is shared, so its options are set just before the dialog opens; saving a
        ' filter expansion is only offered in manager mode.
        EasyWhere.FilterExpandSupport = Me.Manager
        EasyWhere.FilterExpandToMyReportsAllow = True
        EasyWhere.FilterProjName = FilterProjID
        ' A False result means the dialog was cancelled, and the current filter state is left
        ' untouched.
        If EasyWhere.GetWhere(Me.ItemClassID, Easy.Win.EasyWhere.QueryTypeEnum.Basic, Me.FilterParameters, Nothing, False, Nothing) = False Then
            Exit Sub
        End If
        Me.AttachFilterSQL = EasyWhere.WhereString
        Me.AttachFilterDesc = EasyWhere.WhereDepiction
        Me.AttachOrderBy = EasyWhere.OrderByString
        Me.FilterParameters = EasyWhere.Parameters
        cmdMore.Pressed = True
        If FastFilter1.Visible Then
            FastFilter1.SetValues()
            FastFilter1.Tag = "Search"
        End If

        ' TempAttachFilter is cleared only while the tree handler runs for this search, then
        ' restored from m_TempAttachFilter, so the temporary filter is left out of this reload.
        Me.TempAttachFilter = ""
        TreeView1_AfterSelect(Me.TreeView1, New TreeViewEventArgs(Me.TreeView1.SelectedNode))
        Me.TempAttachFilter = Me.m_TempAttachFilter
        ' Clearing the project id keeps a filter project chosen through a FilterExpand command
        ' from being passed to EasyWhere.FilterProjName on the next search.
        Me.FilterProjID = ""
    End Sub

    Private Sub cmdLocate_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        Dim F As New frmPointFind
        F.ItemClassID = Me.ItemClassID
        F.Grid = Me.Grid
        F.ShowDialog()
        F.Dispose()
        F = Nothing
    End Sub

    '打印检查
    Private Function CheckPrintEnabled() As Boolean
        ' cmdPrint.Category holds tab-separated fields: field 1 is a condition evaluated against
        ' the current grid row, and field 2 is the message shown when that condition fails. An
        ' empty condition allows printing; preview, print and export all call this check.
        Dim PrintCondition As String
        PrintCondition = GetSubString(Me.cmdPrint.Category, vbTab, 1)
        If PrintCondition <> "" Then
            ' The condition goes through EasyWhere.SetSysPara before it is evaluated for Grid.Row.
            If Not Me.Grid.GetExpressionValue(ModMain.EasyWhere.SetSysPara(PrintCondition), Me.Grid.Row) Then
                Dim Message As String
                Message = GetSubString(Me.cmdPrint.Category, vbTab, 2)
                If Message <> "" Then
                    MsgBox(Message, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If

                Return False
            End If
        End If

        Return True
    End Function

    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        If IEventHandler._BasicManagerFormCommandClick(Me.ItemClassID, Me.Grid, "cmdPreview") Then Exit Sub
        If Me.CheckPrintEnabled() = False Then Exit Sub
        Dim PrintFormatID As String
        ' Nothing from the format picker ends the command, while an empty string means no saved
        ' format was chosen and the grid itself is previewed.
        PrintFormatID = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.BasicItem, Me.ItemClassID, Nothing, Nothing, True)
        If IsNothing(PrintFormatID) Then Exit Sub
        If PrintFormatID = "" Then
            EasyPrint.Preview("EasyBase-Basic-" & Me.ItemClassID, Me.Grid, Me.ItemClassName, Me.lblRight.Text, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            ' The first character of FUserSourceString in t_pnt_form picks the mode: "1" prints
            ' per row, and anything else, including a NULL turned into '0', prints the whole grid.
            ' Quotes in the ids are doubled so the SQL literals stay valid. The last True argument
            ' means preview.
            If Strings.Left(ModMain.CnnMain.GetSingleValue("Select IsNull(FUserSourceString,'0') from t_pnt_form Where FClass=2 And FParentID='" & Replace(Me.ItemClassID, "'", "''") & "' And FFormatID='" & Replace(PrintFormatID, "'", "''") & "'"), 1) = "1" Then
                Easy.Win.EasyBase.PrintFormatedRow(Me.Grid, Me.ItemClassID, PrintFormatID, True)
            Else
                Easy.Win.EasyBase.PrintFormated(Me.Grid, Me.ItemClassID, PrintFormatID, True)
            End If

        End If


    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        If IEventHandler._BasicManagerFormCommandClick(Me.ItemClassID, Me.Grid, "cmdPrint") Then Exit Sub
        If Me.CheckPrintEnabled() = False Then Exit Sub
        Dim PrintFormatID As String
        ' Same format choice as the preview command, but the final argument False sends the output
        ' to the printer.
        PrintFormatID = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.BasicItem, Me.ItemClassID, Nothing, Nothing, True)
        If IsNothing(PrintFormatID) Then Exit Sub
        If PrintFormatID = "" Then
            EasyPrint.Print("EasyBase-Basic-" & Me.ItemClassID, Me.Grid, Me.ItemClassName, Me.lblRight.Text, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        Else
            If Strings.Left(ModMain.CnnMain.GetSingleValue("Select IsNull(FUserSourceString,'0') from t_pnt_form Where FClass=2 And FParentID='" & Replace(Me.ItemClassID, "'", "''") & "' And FFormatID='" & Replace(PrintFormatID, "'", "''") & "'"), 1) = "1" Then
                Easy.Win.EasyBase.PrintFormatedRow(Me.Grid, Me.ItemClassID, PrintFormatID, False)
            Else
                Easy.Win.EasyBase.PrintFormated(Me.Grid, Me.ItemClassID, PrintFormatID, False)
            End If

        End If

    End Sub

    Private Sub cmdSelAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelAll.Click
        Dim I As Integer
        ' sender is used late-bound; rows are selected only while the command is visible.
        If sender.Visible Then
            For I = 0 To Me.Grid.Rows.Count - 1
                Me.Grid.Rows(I).Selected = True
            Next

        End If
    End Sub

    '保存涉及到的所有本地值
    Private Sub FrmBasicItemManager_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Width and height are stored only in the normal state, so the size of a maximized window
        ' never replaces the stored normal size.
        If Me.WindowState = FormWindowState.Normal Then
            EasyUser.SaveLocalValue("EasyBase-" & Me.TableName & "-FormWidth" & IIf(Me.Manager, "", "-Sel"), Me.Width)
            EasyUser.SaveLocalValue("EasyBase-" & Me.TableName & "-FormHeight" & IIf(Me.Manager, "", "-Sel"), Me.Height)
        End If
        ' A minimized state is not saved, so the form is not reopened minimized.
        If Me.WindowState <> FormWindowState.Minimized Then EasyUser.SaveLocalValue("EasyBase-" & Me.TableName & "-FormWindowState" & IIf(Me.Manager, "", "-Sel"), Me.WindowState)
        EasyUser.SaveLocalValue("EasyBase-" & Me.TableName & "-FormPanelLeftWidth" & IIf(Me.Manager, "", "-Sel"), Me.PanelLeft.Width)

    End Sub

    Private Sub ReadRegOption()
        ' Each option defaults to 1 when no value is stored, so all three start enabled; any
        ' stored value other than 1 turns the option off.
        Me.ShowAllLever = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowAllLever-" & Me.ItemClassID, 1)) = 1, True, False)
        Me.ShowDisabled = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & Me.ItemClassID, 1)) = 1, True, False)
        Me.ShowNodeDataFullPath = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & Me.ItemClassID, 1)) = 1, True, False)
    End Sub

    Private Sub cmdOption_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOption.Click
        Dim F As New FrmOption
        F.ItemClassID = Me.ItemClassID
        If F.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' This comparison must run before ReadRegOption reloads the fields. A change to the
            ' full-path option clears CurGridID, as the language handler also does before
            ' refreshing.
            If Me.ShowNodeDataFullPath <> F.chkShowNodeDataFullPath.Checked Then
                Me.CurGridID = ""
            End If
            Me.ReadRegOption()
        End If
        F.Dispose()
        F = Nothing
    End Sub

    '框架卸载
    Private Sub FrmBasicItemManager_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Setting the WithEvents fields to Nothing detaches this form's handlers from those event
        ' sources.
        Me.BaseEvent = Nothing
        Me.UserEvent = Nothing
        Me.WhereEvent = Nothing
    End Sub

    '登录后，加载账套库中所有的单据
    Private Sub UserEvent_AfterLogin(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.AfterLogin
        Me.stbUserName.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName(e.LoginUserID)
        Me.stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbAccountName", "帐套:") & EasyUser.AccountName
        ' The shared module connections are replaced for every user of ModMain, and the grid
        ' connection is set before the refresh so the reload queries the new account.
        ModMain.CnnMain = e.ConnectionMain
        ModMain.CnnAccount = e.ConnectionAccount
        Me.Grid.Connection = e.ConnectionAccount
        Me.cmdRefresh_Click(Me.cmdRefresh, Nothing)
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub

    '注册客户单位后刷新客户单位名称
    Private Sub UserEvent_AfterRegisterClient(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserEvent.AfterRegisterClient
        Me.stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbClientName", "使用单位:") & EasyUser.ClientName
    End Sub

    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImport.Click
        If IEventHandler._BasicManagerFormCommandClick(Me.ItemClassID, Me.Grid, "cmdImport") Then Exit Sub
        ' Importing needs Add permission on the item class; the list is refreshed only when the
        ' import dialog returns OK.
        If EasyUser.CheckEnabledBasicClass(Me.ItemClassID, Operate1Enum.Add, False, True, 0) = False Then Exit Sub
        Dim F As New frmDataImport
        F.ItemClassID = Me.ItemClassID
        If F.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.cmdRefresh_Click(Me.cmdRefresh, e)
        End If
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        If IEventHandler._BasicManagerFormCommandClick(Me.ItemClassID, Me.Grid, "cmdExport") Then Exit Sub
        ' Export reuses the print condition on cmdPrint.Category.
        If Me.CheckPrintEnabled() = False Then Exit Sub
        EasyPrint.ExportData("", "", Me.Grid, False, False, Me.ItemClassName)
    End Sub

    Private Sub cmdImportExportMenu_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImportExportMenu.Click
        ' The menu opens just below the toolbar link that was clicked; the -1 makes it overlap the
        ' link's bottom edge by one pixel.
        Me.cmdImportExportMenu.ShowContextMenu(Me.C1ToolBar1, New System.Drawing.Point(e.CallerLink.Bounds.Left, e.CallerLink.Bounds.Top + e.CallerLink.Bounds.Height - 1))
    End Sub

    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        Dim FunName As String
        ' Dynamic commands are dispatched on the prefix of Category. A "Design:" category holds
        ' tab-separated fields: field 5 equal to "True" needs a command permission check, field 3
        ' is a row condition, and field 4 is its failure message.
        If Strings.Left(e.Command.Category, 7) = "Design:" Then
            If GetSubString(e.Command.Category, vbTab, 5) = "True" Then
                If EasyUser.CheckEnabledBasicCommand(Me.ItemClassID, 0, e.Command.Name, True, 0) = False Then
                    Exit Sub
                End If
            End If

            FunName = GetSubString(e.Command.Category, vbTab, 3)
            If FunName <> "" Then
                If Not Me.Grid.GetExpressionValue(ModMain.EasyWhere.SetSysPara(FunName), Me.Grid.Row) Then
                    If GetSubString(e.Command.Category, vbTab, 4) <> "" Then
                        MsgBox(GetSubString(e.Command.Category, vbTab, 4), MsgBoxStyle.Information, "提示")
                    End If
                    Exit Sub
                End If
            End If

            ' The extension hook runs before the built-in designed action and can stop it by
            ' setting Handled.
            Dim E1 As New EventHandler.BasicManagerFormCommandClickEventArgs
            E1._ItemClassID = Me.ItemClassID
            E1._CommandName = e.Command.Name
            E1._Grid = Me.Grid
            IEventHandler._BasicManagerFormCommandClick(Me, E1)
            If E1.Handled Then
                E1 = Nothing
                Exit Sub
            End If
            E1 = Nothing

            ' Field 1 starts with the 7-character "Design:" prefix, so Mid from position 8 gives
            ' the number after it; for "Design:12", Val returns 12, and for an empty remainder it
            ' returns 0.
            DoManagerFormCommandClass(Me.ItemClassID, Me.Grid, e.Command, e.Command.Name, Val(Mid(GetSubString(e.Command.Category, vbTab, 1), 8)))
        ElseIf Strings.Left(e.Command.Category, 5) = "User:" Then
            Dim FunName2 As String
            ' Everything after "User:" is an extension permission name; an empty name skips the
            ' check. Only the hook is raised, with no built-in action.
            FunName2 = Mid(e.Command.Category, 6)
            If FunName2 <> "" Then
                If EasyUser.CheckEnabledExtend(FunName2, True, 0) = False Then Exit Sub
            End If

            Dim E1 As New EventHandler.BasicManagerFormCommandClickEventArgs
            E1._ItemClassID = Me.ItemClassID
            E1._CommandName = e.Command.Name
            E1._Grid = Me.Grid
            IEventHandler._BasicManagerFormCommandClick(Me, E1)
            E1 = Nothing
        ElseIf Strings.Left(e.Command.Category, 13) = "FilterExpand:" Then
            ' The text after the 13-character "FilterExpand:" prefix is the saved filter project
            ' id. It is stored even when no row is found.
            Me.FilterProjID = Mid(e.Command.Category, 14)
            Dim DR As DataRow
            DR = ModMain.CnnMain.GetSingleRow("Select FFilterSQL,FHavingSQL,FFilterDesc,FOrderBySQL,FOrderByDesc from t_filterexpand Where FFilterID='e-3-" & Replace(Me.ItemClassID, "'", "''") & "' And FProjID='" & Replace(Me.FilterProjID, "'", "''") & "'")
            If DR IsNot Nothing Then
                Me.AttachFilterSQL = ""  '附加过滤SQL
                Me.AttachFilterDesc = ""  '附加过滤描述
                ' SetParametersForProj returns the description, and AttachFilterSQL, cleared just
                ' above, is passed in and read back afterwards for the parameter SQL.
                Me.AttachFilterDesc = ModMain.EasyWhere.SetParametersForProj(Easy.Win.EasyWhere.QueryTypeEnum.Basic, Me.ItemClassID, "", Me.FilterProjID, Me.FilterParameters, Me.FastFilter1.FilterParaDescFormat, Me.AttachFilterSQL, "")
                If Me.AttachFilterSQL <> "" Then
                    Me.AttachFilterSQL = "(" & Me.AttachFilterSQL & ")"
                End If
                ' Parts are joined with " And " only when both sides are non-empty. For example,
                ' parameter SQL "A=1", fixed filter "B=2" and saved SQL "C=3" give "(A=1) And B=2
                ' And C=3".
                Me.AttachFilterSQL = Me.AttachFilterSQL & IIf(Me.AttachFilterSQL <> "" And Me.FixedAttachFilter <> "", " And ", "") & Me.FixedAttachFilter
                Me.AttachFilterSQL = Me.AttachFilterSQL & IIf(Me.AttachFilterSQL <> "" AndAlso DR("FFilterSQL") <> "", " And ", "") & DR("FFilterSQL")
                Me.AttachFilterDesc = Me.AttachFilterDesc & IIf(Me.AttachFilterDesc <> "" AndAlso DR("FFilterDesc") <> "", " 并且 ", "") & DR("FFilterDesc")
                Me.AttachOrderBy = DR("FOrderBySQL")
                ' The fast filter bar receives the saved where, having, description and order-by,
                ' so it shows the same filter that was applied.
                If Me.FastFilter1.Visible Then
                    Me.FastFilter1.SetValues()
                    Me.FastFilter1.SetWhereStringCustom(DR("FFilterSQL"))
                    Me.FastFilter1.SetHavingStringCustom(DR("FHavingSQL"))
                    Me.FastFilter1.SetWhereDepictionCustom(DR("FFilterDesc"))
                    Me.FastFilter1.SetOrderByString(DR("FOrderBySQL"))
                    Me.FastFilter1.SetOrderByDepiction(DR("FOrderByDesc"))

                End If
                ' The grid is reloaded only when a saved row exists.
                Me.TreeView1_AfterSelect(Me.TreeView1, New TreeViewEventArgs(Me.TreeView1.SelectedNode))
            End If

        ElseIf Strings.Left(e.Command.Category, 12) = "GridSetting:" Then
            EasyUser.ReadGridSetting(Me.Grid, "EasyBase-" & Me.TableName)
        End If

    End Sub

    Private Sub cmdBatchModi_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBatchModi.Click
        ' Batch modification needs Edit permission, and the grid is passed in so the dialog can
        ' work on its rows.
        If EasyUser.CheckEnabledBasicClass(Me.ItemClassID, Operate1Enum.Edit, False, True, 0) = False Then Exit Sub
        Dim F As New frmBasicItemBatchModi
        F.ItemClassID = Me.ItemClassID
        F.Grid = Me.Grid
        If F.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.cmdRefresh_Click(Me.cmdRefresh, e)

        End If
        F.Dispose()
        F = Nothing
        Return
    End Sub

    '查询后
    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RetrieveEnd
        ' When a filter description exists and a root node is selected, only the description is
        ' shown. Otherwise the node text comes first, followed by " 并且 " and the description if
        ' there is one. For example, child node "Steel" with filter "Code=01" shows "[Steel 并且
        ' Code=01]" followed by the row count. SelectedNode is dereferenced here, so a node must
        ' be selected.
        Me.lblRight.Text = "[" & IIf(Me.AttachFilterDesc <> "" AndAlso Me.TreeView1.SelectedNode.Parent Is Nothing, Me.AttachFilterDesc, Me.TreeView1.SelectedNode.Text & IIf(Me.AttachFilterDesc = "", "", " 并且 " & Me.AttachFilterDesc)) & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ") & Me.Grid.Rows.Count & EasyUser.GetLanguageText("Basic.frmBase.String2", " 条记录")
        Me.SetEditMenu()
        Dim E1 As New EventHandler.BasicAfterRetrieveDataEventArgs
        E1._ItemClassID = Me.ItemClassID
        E1.m_Grid = Me.Grid
        IEventHandler._BasicAfterRetrieveData(E1)
        E1 = Nothing
        ' Rows whose FDisabled equals 1 are drawn in red only while the show-disabled option is
        ' on.
        If Me.ShowDisabled Then
            For I As Integer = 0 To Me.Grid.Rows.Count - 1
                If Me.Grid.Item(I, "FDisabled") = 1 Then
                    Me.Grid.Rows(I).Style.ForeColor = Color.Red
                End If
            Next
        End If

        Return
    End Sub

    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        EasyUser.SetCommandLanguage("Basic.frmBasicItemManager.Commands", Me.C1CommandHolder1)
        EasyUser.SetToolBarLanguage("Basic.frmBasicItemManager.ToolBar", Me.C1ToolBar1)
        Me.stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState1", "就绪")
        Me.stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbClientName", "使用单位:") & EasyUser.ClientName
        Me.stbUserName.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName()

        Me.stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbAccountName", "帐套:") & EasyUser.AccountName
        Dim Temp As String
        ' The translated class name is looked up by table name and the new language; when none is
        ' found, the current ItemClassName is kept.
        Temp = ModMain.CnnMain.GetSingleValue("Select FText from t_LanguageData Where FKey='t_ItemClass." & Replace(Me.TableName, "'", "''") & "' And FClass=1 And FLanguageName='" & Replace(e.NewLanguageName, "'", "''") & "'")
        If Temp <> "" Then
            Me.ItemClassName = Temp
        End If

        Me.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料") & "-" & Me.ItemClassName
        Me.cmdNew.ToolTipText = EasyUser.GetLanguageText("Basic.frmBasicItemManager.String2", "新增") & Me.ItemClassName
        Me.cmdEdit.ToolTipText = EasyUser.GetLanguageText("Basic.frmBasicItemManager.String3", "修改") & Me.ItemClassName
        Me.cmdDelete.ToolTipText = EasyUser.GetLanguageText("Basic.frmBasicItemManager.String4", "删除") & Me.ItemClassName
        ' CurGridID is cleared before the refresh, which is called with no sender, and the
        ' grid-setting menu is reloaded afterwards.
        Me.CurGridID = ""
        Me.cmdRefresh_Click(Nothing, Nothing)
        EasyUser.ReloadGridSettingMenu(Me.Grid, "EasyBase-" & Me.TableName)

    End Sub

    '过滤行
    Private Sub cmdFilterRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterRow.Click
        Me.cmdFilterRow.Pressed = Not Me.cmdFilterRow.Pressed
        ' The filter row follows the pressed state of the toggle.
        Me.Grid.ShowFilterRow = Me.cmdFilterRow.Pressed
    End Sub

    '更多
    Private Sub cmdMore_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMore.Click
        ' The pressed state is flipped first, then the list is refreshed under the new state.
        Me.cmdMore.Pressed = Not Me.cmdMore.Pressed
        Me.cmdRefresh_Click(Me.cmdRefresh, e)
    End Sub

    '查询后每行
    Private Sub Grid_RetrieveRowEnd(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RetrieveRowEventArgs) Handles Grid.RetrieveRowEnd
        ' Runs once for each retrieved row and gives extensions the row index together with the
        ' grid.
        Dim E1 As New EventHandler.BasicAfterRetrieveRowEventArgs
        E1._ItemClassID = Me.ItemClassID
        E1.m_Grid = Me.Grid
        E1.m_Row = e.Row
        IEventHandler._BasicAfterRetrieveRow(E1)
        E1 = Nothing

    End Sub

    Private Sub cmdImportExportMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImportExportMenu.Popup
        ' Visibility is worked out again each time the menu opens, so it follows the current item
        ' class.
        Me.cmdDownloadAllDoc.Visible = HaveDownloadableDoc(Me.ItemClassID)
    End Sub

    Private Sub cmdDownloadAllDoc_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDownloadAllDoc.Click
        DownloadAllDoc(Me.ItemClassID, Me.Grid)
    End Sub

    Private Sub FastFilter1_FilterValueChangedForActiveRetrieve(ByVal sender As Object, ByVal e As System.EventArgs) Handles FastFilter1.FilterValueChangedForActiveRetrieve
        ' The fast filter asks for an immediate retrieval, which goes through the same tree
        ' handler as a node change.
        Me.TreeView1_AfterSelect(Me.TreeView1, New TreeViewEventArgs(Me.TreeView1.SelectedNode))
    End Sub

End Class
