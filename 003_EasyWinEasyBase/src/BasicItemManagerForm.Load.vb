' Runs the load and command logic of a basic-item manager form, which can act as a maintenance
' window or as a selection window. On load it applies language texts and builds the filter state
' from the fast filter and an optional saved filter project. It then asks the external event
' handler for a grouping table, which decides whether the left tree panel is shown. Next it reads
' command rows from t_itemcommand into commands, context menu links and toolbar links, and finally
' selects a start node in the tree. Command clicks first go through UnDoDefault, so the event
' handler can replace the form's default action.
Imports System.IO
Imports C1.Win.C1Command
Imports System.Data.SqlClient
Imports Easy.Win.EasyReport
Imports C1.C1Excel

Partial Public Class BasicItemManagerForm
    Inherits System.Windows.Forms.Form

#Region "事件"
    ''' <summary>
    ''' Assigned ModMain.IEventHandler only when the handler supplies a non-empty custom group table
    ''' name; WithEvents lets Handles clauses in the class bind to its events.
    ''' </summary>
    Private WithEvents BaseEvent As EventHandler
    ''' <summary>
    ''' Set near the end of Load together with WhereEvent, so their events are hooked only after the
    ''' form is fully built.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    Private WithEvents WhereEvent As Easy.Win.EasyWhere.EventHandler

#End Region

    ''' <summary>
    ''' In manager mode, copies this form's state text to the shared main status bar panel so that
    ''' it shows the active form's state; nothing happens if that panel has not been set.
    ''' </summary>
    Private Sub BasicItemManagerForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Manager AndAlso ModMain.StatusBarStatePanel IsNot Nothing Then
            ModMain.StatusBarStatePanel.Text = stbState.Text
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the fast filter must be initialised before its Parameters are used, and the
    ''' handler's CustomGroupTableName must settle AllowGroup before the panel visibility and the
    ''' tree selection below.
    ''' </summary>
    Private Sub FrmBasicItemManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ModMain.EasyUser.IsDefaultLanguage = False Then
            ModMain.EasyUser.SetCommandLanguage("Basic.frmBasicItemManager.Commands", C1CommandHolder1)
            ModMain.EasyUser.SetToolBarLanguage("Basic.frmBasicItemManager.ToolBar", C1ToolBar1)
            stbState.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState1", "就绪")
            ' The translated class name is stored under the key 't_ItemClass.<TableName>' with
            ' FClass=1; an empty result keeps the current ItemClassName.
            Dim sTemp As String = ModMain.CnnMain.GetSingleValue("Select FText from t_LanguageData Where FKey='t_ItemClass." & EasyFC.SQLEncode(TableName) & "' And FClass=1 And FLanguageName='" & EasyFC.SQLEncode(ModMain.EasyUser.Language) & "'")
            If sTemp <> "" Then ItemClassName = sTemp
        End If

        ModMain.EasyUser.SetSkin(Me)

        '解决行业系统图片不显示
        Grid.SynLoadImage = True

        ' Batch modify is hidden when no property of this item class allows batch modification.
        If ModMain.CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "' And FAllowBatchModi=1") = 0 Then
            cmdBatchModi.Visible = False
        End If

        ' QueryID must be set and InitFastFilter called before Parameters is read.
        FastFilter1.QueryID = ItemClassID
        FastFilter1.InitFastFilter()
        FilterParameters = FastFilter1.Parameters

        ' A saved filter project contributes its filter SQL, description and order-by; when the
        ' fast filter has parameters, they are filled from the project, and the custom where,
        ' order and having strings are cleared so that only the parameter values apply.
        If FilterProjID <> "" Then
            Dim dRow As DataRow = ModMain.CnnMain.GetSingleRow("Select FFilterSQL,FFilterDesc,FOrderBySQL from t_filterexpand where FProjID='" & EasyFC.SQLEncode(FilterProjID) & "'")
            If Not dRow Is Nothing Then
                If Not FilterParameters Is Nothing Then
                    AttachFilterDesc = ModMain.EasyWhere.SetParametersForProj(Win.EasyWhere.QueryTypeEnum.Basic, ItemClassID, "", FilterProjID, FilterParameters, FastFilter1.FilterParaDescFormat, AttachFilterSQL, "")
                    FastFilter1.SetValues()
                    FastFilter1.SetWhereStringCustom("")
                    FastFilter1.SetWhereDepictionCustom("")
                    FastFilter1.SetOrderByString("")
                    FastFilter1.SetOrderByDepiction("")
                    FastFilter1.SetHavingStringCustom("")
                End If
                ' " And " is added only when both parts are non-empty: "FA=1" plus "FB=2" gives
                ' "FA=1 And FB=2", while an empty existing part gives just "FB=2". The description
                ' is joined the same way with " 并且 ".
                AttachFilterSQL = AttachFilterSQL & IIf(AttachFilterSQL <> "" AndAlso dRow("FFilterSQL") <> "", " And ", "") & dRow("FFilterSQL")
                AttachFilterDesc = AttachFilterDesc & IIf(AttachFilterDesc <> "" AndAlso dRow("FFilterDesc") <> "", " 并且 ", "") & dRow("FFilterDesc")
                ' The order-by is replaced by the project's value, not appended.
                AttachOrderBy = dRow("FOrderBySQL")
            End If
        End If

        If Manager Then CreateFilterExpandMenu() '创建查询方案菜单
        ReadRegOption()

        'Handle Event
        Dim oArgs As New EventHandler.BasicItemManagerFormLoadEventArgs
        oArgs._ItemClassID = ItemClassID
        ' The handler may set CustomGroupTableName. Nothing keeps the default table, a non-empty
        ' name groups by that table and hooks BaseEvent, and an empty string turns grouping off.
        ModMain.IEventHandler._BasicItemManagerFormLoad(Me, oArgs)
        CustomGroupTableName = oArgs.CustomGroupTableName
        oArgs = Nothing

        If IsNothing(CustomGroupTableName) Then
            '如果没有取得用户自定义的树表名，则采用缺省的树表名
            TreeView1.BasicTableName = TableName
        ElseIf CustomGroupTableName <> "" Then
            '如果取得用户自定义的树表名，并且不等于空串，则采用用户自定义的树表名
            TreeView1.BasicTableName = CustomGroupTableName
            BaseEvent = ModMain.IEventHandler
        Else
            '如果取得用户自定义的树表名，并且等于空串，则不分组
            TreeView1.BasicTableName = TableName
            AllowGroup = False
        End If

        '初始化工具条
        Dim sCommand As String
        ' The default language reads raw texts. Other languages left-join t_LanguageData five
        ' times on keys 't_itemcommand.<ItemClassID>.<FCommandName>.<field>', and each _l column
        ' falls back to its base column through isnull.
        If ModMain.EasyUser.IsDefaultLanguage Then
            sCommand = "Select * from t_itemcommand Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "' And FForm=0 And FUsed=1 Order by FMenuIndex,FContextMenuIndex,FButtonIndex,FIndex"
        Else
            sCommand = _
                "Select a.*,isnull(l.FText,a.FCommandText) as FCommandText_l,isnull(l2.FText,a.FButtonText) as FButtonText_l,isnull(l3.FText,a.FToolTipText) as FToolTipText_l,isnull(l4.FText,a.FContextMenuText) as FContextMenuText_l,isnull(l5.FText,a.FDisabledPrompt) as FDisabledPrompt_l" & _
                " from t_itemcommand a" & _
                " left outer join t_LanguageData l on 't_itemcommand." & EasyFC.SQLEncode(ItemClassID) & ".'+FCommandName+'.FCommandText'=l.FKey And l.FLanguageName='" & EasyFC.SQLEncode(ModMain.EasyUser.Language) & "'" & _
                " left outer join t_LanguageData l2 on 't_itemcommand." & EasyFC.SQLEncode(ItemClassID) & ".'+FCommandName+'.FButtonText'=l2.FKey And l2.FLanguageName='" & EasyFC.SQLEncode(ModMain.EasyUser.Language) & "'" & _
                " left outer join t_LanguageData l3 on 't_itemcommand." & EasyFC.SQLEncode(ItemClassID) & ".'+FCommandName+'.FToolTipText'=l3.FKey And l3.FLanguageName='" & EasyFC.SQLEncode(ModMain.EasyUser.Language) & "'" & _
                " left outer join t_LanguageData l4 on 't_itemcommand." & EasyFC.SQLEncode(ItemClassID) & ".'+FCommandName+'.FContextMenuText'=l4.FKey And l4.FLanguageName='" & EasyFC.SQLEncode(ModMain.EasyUser.Language) & "'" & _
                " left outer join t_LanguageData l5 on 't_itemcommand." & EasyFC.SQLEncode(ItemClassID) & ".'+FCommandName+'.FDisabledPrompt'=l5.FKey And l5.FLanguageName='" & EasyFC.SQLEncode(ModMain.EasyUser.Language) & "'" & _
                " Where a.FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "' And a.FForm=0 And a.FUsed=1" & _
                " Order by a.FMenuIndex,a.FContextMenuIndex,a.FButtonIndex,a.FIndex"
        End If
        ' The sort by menu, context menu, button and index makes the positional inserts below
        ' happen in ascending index order.
        Dim dt As DataTable = ModMain.CnnMain.GetDataTable(sCommand)
        Dim drCommand As DataRow
        For Each drCommand In dt.Rows
            ' A non-negative FCommandClass creates a new command. Other rows only rewrite the
            ' Category of an existing command with the same name.
            If drCommand("FCommandClass") >= 0 Then
                Dim cmdActive As New C1.Win.C1Command.C1Command

                cmdActive.Name = drCommand("FCommandName")
                If ModMain.EasyUser.IsDefaultLanguage Then
                    cmdActive.Text = drCommand("FCommandText")
                Else
                    ' For other languages, Text is set only when the localised text is non-empty;
                    ' otherwise it stays unset.
                    If drCommand("FCommandText_l") <> "" Then
                        cmdActive.Text = drCommand("FCommandText_l")
                    End If
                End If
                ' Category packs tab-separated fields: "Design:<class>", the visible expression,
                ' the enabled expression, the disabled prompt and the protect flag. For example,
                ' class 2 with "A", "B", "P" and 0 gives "Design:2<tab>A<tab>B<tab>P<tab>0".
                cmdActive.Category = "Design:" & drCommand("FCommandClass") & vbTab & _
                    drCommand("FVisibleExpress") & vbTab & drCommand("FEnabledExpress") & vbTab
                If ModMain.EasyUser.IsDefaultLanguage Then
                    cmdActive.Category = cmdActive.Category & drCommand("FDisabledPrompt")
                Else
                    If drCommand("FDisabledPrompt_l") <> "" Then
                        cmdActive.Category = cmdActive.Category & drCommand("FDisabledPrompt_l")
                    Else
                        cmdActive.Category = cmdActive.Category & drCommand("FDisabledPrompt")
                    End If
                End If
                cmdActive.Category = cmdActive.Category & vbTab & drCommand("FProtect")

                cmdActive.Visible = drCommand("FUsed")

                ' A non-null FIcon holds icon bytes, which are loaded as a 16x16 icon.
                If Not IsDBNull(drCommand("FIcon")) Then
                    Dim tempBytes() As Byte = DirectCast(drCommand("FIcon"), Byte())
                    Dim memstr As New System.IO.MemoryStream(tempBytes)
                    cmdActive.Icon = New System.Drawing.Icon(memstr, 16, 16)
                    tempBytes = Nothing
                    memstr = Nothing
                End If
                C1CommandHolder1.Commands.Add(cmdActive)

                ' A context menu link is created only for a non-blank context menu text. An index
                ' past the end is clamped: index 5 with 3 links inserts at position 3, which
                ' appends.
                If Trim(drCommand("FContextMenuText")) <> "" Then
                    Dim imnu As New C1.Win.C1Command.C1CommandLink(cmdActive)
                    If ModMain.EasyUser.IsDefaultLanguage Then
                        imnu.Text = drCommand("FContextMenuText")
                    Else
                        If drCommand("FContextMenuText_l") <> "" Then
                            imnu.Text = drCommand("FContextMenuText_l")
                        End If
                    End If
                    imnu.Delimiter = drCommand("FContextMenuDelimiter")
                    C1ContextMenu1.CommandLinks.Insert(IIf(drCommand("FContextMenuIndex") <= C1ContextMenu1.CommandLinks.Count, _
                                                                                 drCommand("FContextMenuIndex"), _
                                                                                 C1ContextMenu1.CommandLinks.Count), imnu)
                End If

                ' The toolbar uses the same rule: a button only for non-blank button text, with
                ' its index clamped to the current link count.
                If Trim(drCommand("FButtonText")) <> "" Then
                    Dim imnu As New C1.Win.C1Command.C1CommandLink(cmdActive)
                    If ModMain.EasyUser.IsDefaultLanguage Then
                        imnu.Text = drCommand("FButtonText")
                        imnu.ToolTipText = drCommand("FToolTipText")
                    Else
                        If drCommand("FButtonText_l") <> "" Then
                            imnu.Text = drCommand("FButtonText_l")
                        End If
                        If drCommand("FToolTipText_l") <> "" Then
                            imnu.ToolTipText = drCommand("FToolTipText_l")
                        End If
                    End If
                    imnu.Delimiter = drCommand("FButtonDelimiter")
                    C1ToolBar1.CommandLinks.Insert(IIf(drCommand("FButtonIndex") <= C1ToolBar1.CommandLinks.Count, _
                                                                             drCommand("FButtonIndex"), _
                                                                             C1ToolBar1.CommandLinks.Count), imnu)
                End If
            Else
                ' The command is looked up by name, so a command of that name must already be in
                ' the holder.
                Dim cmdActive As C1.Win.C1Command.C1Command = C1CommandHolder1.Commands.Item(drCommand("FCommandName"))
                ' This Category has only the enabled expression, a tab and the disabled prompt,
                ' unlike the "Design:" form used for new commands.
                cmdActive.Category = drCommand("FEnabledExpress") & vbTab
                If ModMain.EasyUser.IsDefaultLanguage Then
                    cmdActive.Category = cmdActive.Category & drCommand("FDisabledPrompt")
                Else
                    If drCommand("FDisabledPrompt_l") <> "" Then
                        cmdActive.Category = cmdActive.Category & drCommand("FDisabledPrompt_l")
                    Else
                        cmdActive.Category = cmdActive.Category & drCommand("FDisabledPrompt")
                    End If
                End If
            End If
        Next
        dt.Dispose()
        dt = Nothing

        'Handle Event
        Dim iArgs As New EventHandler.BasicManagerFormInsertCommandEventArgs
        iArgs._ItemClassID = ItemClassID
        ' Called after every command row is built, so the handler can add its own commands to the
        ' finished set.
        ModMain.IEventHandler._BasicManagerFormInsertCommand(Me, iArgs)
        iArgs = Nothing

        ' AllowGroup may have been turned off by an empty custom group table name.
        PanelLeft.Visible = AllowGroup
        Splitter1.Visible = AllowGroup

        stbClientName.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbClientName", "使用单位:") & ModMain.EasyUser.ClientName
        stbUserName.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbUserName", "操作员:") & ModMain.EasyUser.GetLoginUserRealName()
        If ModMain.EasyUser.AccountAction Then
            stbAccountName.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbAccountName", "帐套:") & ModMain.EasyUser.AccountName
        End If
        stbAccountName.Visible = ModMain.EasyUser.AccountAction

        ' Manager mode hides More and Select and makes Edit the default menu item; selection mode
        ' makes Select the default.
        If Manager Then
            cmdMore.Visible = False
            cmdSelect.Visible = False
            mniEdit.DefaultItem = True
        Else
            mniSelect.DefaultItem = True
        End If

        Me.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料") & "-" & ItemClassName
        cmdNew.ToolTipText = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.String2", "新增") & ItemClassName
        cmdEdit.ToolTipText = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.String3", "修改") & ItemClassName
        cmdDelete.ToolTipText = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.String4", "删除") & ItemClassName

        Grid.Connection = ModMain.CnnAccount
        ' Multi-select uses ListBox selection so that several rows can be chosen. Single-select
        ' hides Select All and sets a delimiter on tlbSelect instead.
        If MultiSelect Then
            Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Else
            cmdSelAll.Visible = False
            tlbSelect.Delimiter = True

        End If

        '对于选择界面或生产、因采购等表单里面引用的，只允许查询，不允许维护
        If ManageEnable = False Then
            cmdNew.Enabled = False
            cmdEdit.Enabled = False
            cmdBatchModi.Enabled = False
            cmdDelete.Enabled = False
            cmdDisable.Enabled = False
            cmdUnDisable.Enabled = False
            cmdCheck.Enabled = False
            cmdUnCheck.Enabled = False
            cmdImport.Enabled = False

        End If

        cmdCheck.Visible = CheckActive
        cmdUnCheck.Visible = CheckActive

        ' The width is stored per table, with "-Sel" added in selection mode so the two modes keep
        ' separate widths; the current width is the default, and Val turns non-numeric text into
        ' 0.
        PanelLeft.Width = Val(ModMain.EasyUser.ReadLocalValue("EasyBase-" & TableName & "-FormPanelLeftWidth" & IIf(Manager, "", "-Sel"), PanelLeft.Width))

        ' Without grouping the root node is selected, so the grid shows the whole class.
        If AllowGroup = False Then
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0)
        End If

        UserEvent = ModMain.EasyUser.EventHandler
        WhereEvent = ModMain.EasyWhere.EventHandler

        ' More is hidden when no temporary filter was passed in.
        m_TempAttachFilter = TempAttachFilter
        If TempAttachFilter = "" Then
            cmdMore.Visible = False
        End If

        ModMain.EasyUser.LoadGridSettingMenu(cmdGridSet, Grid, "EasyBase-" & TableName)

        ' LocationCode may carry "code<tab>id". When it has two parts, "A01<tab>15" becomes
        ' LocationID 15 and LocationCode "A01".
        Dim LocationID = 0
        If EasyFC.GetSubStringN(LocationCode, vbTab) = 2 Then
            LocationID = Val(EasyFC.GetSubString(LocationCode, vbTab, 2))
            LocationCode = EasyFC.GetSubString(LocationCode, vbTab, 1)
        End If

        ' With only a code, the FParentID of the record having that code becomes the node to
        ' select.
        If LocationCode <> "" AndAlso LocationID = 0 Then
            Dim oResult As Object = ModMain.CnnAccount.GetSingleValue("Select FParentID from " & TableName & " Where FCode='" & EasyFC.SQLEncode(LocationCode) & "'")
            LocationID = CInt(oResult)
        End If

        ' LocationID 0 selects the root node; otherwise the tree node with that ID is selected.
        If LocationID = 0 Then
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0)
        Else
            TreeView1.SelectNode(LocationID)
        End If

    End Sub

    ''' <summary>
    ''' Adds one command for each saved filter project of this class marked FExpandToForm, with
    ''' Category "FilterExpand:&lt;ProjID&gt;". Rows come in descending FIndex and each is inserted
    ''' at a fixed position, so FIndex 3, 2, 1 end up ordered 1, 2, 3. A project with button text
    ''' goes to toolbar position 9; a project without it goes to the top of the dropdown.
    ''' </summary>
    Private Sub CreateFilterExpandMenu()
        '菜单过滤
        Dim dt As DataTable = ModMain.CnnMain.GetDataTable("Select FProjID,FProjName,FFormButtonText from t_filterexpand Where FFilterID='e-3-" & EasyFC.SQLEncode(ItemClassID) & "' And FExpandToForm=1 Order by FIndex desc")
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            '加入cmdActive到CommandHolder里
            Dim cmdActive As New C1.Win.C1Command.C1Command()
            cmdActive.Text = dt.Rows(i).Item("FProjName")
            cmdActive.Category = "FilterExpand:" & dt.Rows(i).Item("FProjID")
            cmdActive.ImageIndex = 19

            C1CommandHolder1.Commands.Add(cmdActive)

            '增加菜单项
            Dim imnu As New C1.Win.C1Command.C1CommandLink(cmdActive)

            If dt.Rows(i).Item("FFormButtonText") = "" Then
                cmdFilterExpandMenu.CommandLinks.Insert(0, imnu)
            Else
                Dim imnuTool As New C1.Win.C1Command.C1CommandLink(cmdActive)
                imnuTool.Text = dt.Rows(i).Item("FFormButtonText")
                C1ToolBar1.CommandLinks.Insert(9, imnuTool)
            End If

        Next
        dt.Dispose()
        dt = Nothing

        ' The dropdown arrow is hidden when no project was added to it.
        cmdFilterExpandMenu.Visible = cmdFilterExpandMenu.CommandLinks.Count > 0 '没有方案时，不显示查询下箭头
    End Sub

    ''' <summary>
    ''' Raises the command click event with the class, command name and grid. True means the handler
    ''' has dealt with the click and the caller must skip its default action.
    ''' </summary>
    Private Function UnDoDefault(ByVal CommandName As String) As Boolean
        'Handle Event
        Dim uArgs As New EventHandler.BasicManagerFormCommandClickEventArgs
        uArgs._ItemClassID = ItemClassID
        uArgs._CommandName = CommandName
        uArgs._Grid = Grid
        ModMain.IEventHandler._BasicManagerFormCommandClick(Me, uArgs)
        UnDoDefault = uArgs.Handled
        uArgs = Nothing
    End Function

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        TreeView1.RefreshTree()
    End Sub

    ''' <summary>
    ''' The new item's parent is the selected group ID if positive, else the NID if positive, else
    ''' the item ID; with a custom group table, 0 is passed.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNew.Click
        If UnDoDefault(sender.Name) Then Exit Sub
        If CustomGroupTableName = "" Then
            EditItemID = BasicItemAdd(ItemClassID, IIf(TreeView1.SelectedGroupID > 0, TreeView1.SelectedGroupID, IIf(TreeView1.SelectedNID > 0, TreeView1.SelectedNID, TreeView1.SelectedItemID)), Grid, True, Nothing)
        Else
            EditItemID = BasicItemAdd(ItemClassID, 0, Grid, True, Nothing)
        End If
        ' The edit menu and the count of records are updated only when the add returned a new
        ' positive ID.
        If EditItemID > 0 Then
            SetEditMenu()
            ' As after a retrieve; with no tree node chosen the class is named.
            Dim Node As System.Windows.Forms.TreeNode = Me.TreeView1.SelectedNode
            Dim Desc As String = Me.ItemClassName
            ' At the root node with a filter description, only that description is shown;
            ' otherwise it is the node text plus " 并且 " and the description, for example "[East 并且
            ' Active]".
            If Node IsNot Nothing Then Desc = IIf(Me.AttachFilterDesc <> "" AndAlso Node.Parent Is Nothing, Me.AttachFilterDesc, Node.Text & IIf(Me.AttachFilterDesc = "", "", " 并且 " & Me.AttachFilterDesc))
            Me.lblRight.Text = "[" & Desc & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ") & Me.Grid.Rows.Count & EasyUser.GetLanguageText("Basic.frmBase.String2", " 条记录")
        End If
    End Sub

    ''' <summary>
    ''' Editing needs at least one grid row; the item ID passed on is read from the grid's FID
    ''' column.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEdit.Click
        If UnDoDefault(sender.Name) Then Exit Sub
        If Grid.Rows.Count > 0 Then
            BasicItemEdit(ItemClassID, Grid.Item(Nothing, "FID"), Grid, False)
        End If
    End Sub
End Class
