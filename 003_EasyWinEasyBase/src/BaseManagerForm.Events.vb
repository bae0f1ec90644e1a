' Handles the events of a manager form that pairs a TreeView of data classes with a grid of their
' records. Each node's Tag starts with a kind letter: "B" for detail classes, "A" for assistant
' types, and "G" followed by one of those for group nodes, and most handlers branch on its first
' one or two characters. Right clicks and double clicks first run SetGridContextMenu or
' SetTreeViewContextMenu, which fill the shared ClassID, ClassName, DataID and DataName fields
' that the command handlers then read. Grid retrieval events pass the loaded data to IEventHandler
' hooks, and login or language changes reload the data through cmdRefresh_Click.
Imports System.Windows.Forms
Imports System.Resources

Partial Public Class BaseManagerForm
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "


#End Region

    ''' <summary>
    ''' Sets which grid menu commands are visible and enabled for the selected node and the current
    ''' row, and fills ClassID, ClassName, DataID and DataName for the command handlers. New, Edit
    ''' and Delete are made visible before the root check, so with the root selected they stay
    ''' visible and their Enabled state is left as it was.
    ''' </summary>
    Private Sub SetGridContextMenu()
        Dim blnEnable As Boolean

        cmdNew2.Visible = True
        mniEdit2.DefaultItem = True
        cmdEdit2.Visible = True
        cmdDelete2.Visible = True

        ' The root node has no class, and everything below parses the class from the node's Tag.
        If TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub

        ' For a detail-class node, the ID is the first '|' field from its third character on: a
        ' Tag "B1101|..." gives field "B1101" and ClassID "101".
        If Strings.Left(TreeView1.SelectedNode.Tag, 1) = "B" Then '详细资料
            ClassID = Mid(EasyFC.GetSubString(CStr(TreeView1.SelectedNode.Tag), "|", 1), 3)
            ' Check and UnCheck appear only when the class row in t_ItemClass has FCheckActive
            ' set. Single quotes in ClassID are doubled so the ID stays inside the SQL string
            ' literal.
            If CBool(CnnMain.GetSingleValue("Select FCheckActive from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")) Then
                cmdCheck2.Visible = True
                cmdUnCheck2.Visible = True
                If Grid.Row >= 0 Then
                    ' An FCheck of 0 enables Check and an FCheck of 1 enables UnCheck; any other
                    ' value disables both.
                    cmdCheck2.Enabled = IIf(Grid.Item(Grid.Row, "FCheck") = 0, True, False)
                    cmdUnCheck2.Enabled = IIf(Grid.Item(Grid.Row, "FCheck") = 1, True, False)
                Else
                    cmdCheck2.Enabled = False
                    cmdUnCheck2.Enabled = False
                End If
            Else
                cmdCheck2.Visible = False
                cmdUnCheck2.Visible = False
            End If
            If EasyUser.IsDefaultLanguage Then
                ClassName = CStr(CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'"))
            Else
                ' In a non-default language, a t_LanguageData row keyed 't_ItemClass.' plus
                ' FSQLTableName supplies the translated name, and IsNull falls back to FName when
                ' there is none.
                ClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(ClassID, "'", "''") & "'")
            End If
            ' With no current row (Grid.Row is -1), the record fields are reset to 0 and an empty
            ' name, so handlers never act on a stale record.
            If Grid.Row >= 0 Then
                DataID = Grid.Item(Col:="FID")
                DataName = Grid.Item(Col:="FName")
            Else
                DataID = 0
                DataName = ""
            End If
            SetContextMenuCaption("基础资料")
            ' The second Tag character set to 2 disables New for this class: "B2101" disables it,
            ' "B1101" does not.
            If Val(Mid(CStr(TreeView1.SelectedNode.Tag), 2, 1)) = 2 Then
                cmdNew2.Enabled = False
            Else
                cmdNew2.Enabled = True
            End If

        ElseIf Strings.Left(TreeView1.SelectedNode.Tag, 1) = "A" Then '辅助资料
            cmdCheck2.Visible = False
            cmdUnCheck2.Visible = False
            ' Assistant-type tags carry the type ID from the second character, with no '|' split,
            ' so "A05" gives "05".
            ClassID = Mid(CStr(TreeView1.SelectedNode.Tag), 2)
            If EasyUser.IsDefaultLanguage Then
                ClassName = CStr(CnnMain.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & Replace(ClassID, "'", "''") & "'"))
            Else
                ClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType.'+a.FTypeID And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FTypeID='" & Replace(ClassID, "'", "''") & "'")
            End If
            SetContextMenuCaption("辅助资料")
            If Grid.Row >= 0 Then
                DataID = Grid.Item(Col:="FID")
                DataName = Grid.Item(Col:="FName")
            Else
                DataID = 0
                DataName = ""
            End If
        End If

        ' Disable and UnDisable follow FDisabled the same way Check and UnCheck follow FCheck.
        ' This block also runs for tags of any other letter, and in that case ClassID and the data
        ' fields are left unchanged.
        cmdDisable2.Visible = True
        cmdUnDisable2.Visible = True
        If Grid.Row >= 0 Then
            cmdDisable2.Enabled = IIf(Grid.Item(Grid.Row, "FDisabled") = 0, True, False)
            cmdUnDisable2.Enabled = IIf(Grid.Item(Grid.Row, "FDisabled") = 1, True, False)
        Else
            cmdDisable2.Enabled = False
            cmdUnDisable2.Enabled = False
        End If
        ' Edit and Delete both need a current row.
        blnEnable = IIf(Grid.Row >= 0, True, False)
        cmdEdit2.Enabled = blnEnable
        cmdDelete2.Enabled = blnEnable
    End Sub


    ''' <summary>
    ''' A right click first selects the node under the pointer, so the menu acts on the clicked node
    ''' and not on the previous selection. A click on empty space keeps the old selection. The root
    ''' and group nodes ("G" tags) get no menu.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        If e.Button = MouseButtons.Right Then
            Dim objNode As TreeNode
            objNode = TreeView1.GetNodeAt(e.X, e.Y)
            If Not objNode Is Nothing Then TreeView1.SelectedNode = objNode

            If Not (TreeView1.SelectedNode.Parent Is Nothing) Then
                If Strings.Left(CStr(TreeView1.SelectedNode.Tag), 1) <> "G" Then
                    SetTreeViewContextMenu()
                    C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Grid_MouseDown has already moved the current row to the clicked row, so SetGridContextMenu
    ''' sees the row under the pointer.
    ''' </summary>
    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
        If e.Button = MouseButtons.Right Then
            If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
            SetGridContextMenu()
            C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' MouseRow is negative outside the data rows, and then the current row stays as it was.
    ''' </summary>
    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseDown
        If e.Button = MouseButtons.Right Then
            If Grid.MouseRow >= 0 Then
                Grid.Row = Grid.MouseRow
            End If
        End If
    End Sub

   
    ''' <summary>
    ''' Searches below node for a child of the given Type whose class ID equals ClassID, and
    ''' descends into group nodes ("G" plus Type) whose key is a prefix of NodeKey. For "B" the ID
    ''' starts at the third character of the first '|' field, and for "A" at the second, which
    ''' matches the parsing in SetGridContextMenu. Returns Nothing when no child matches.
    ''' </summary>
    Private Function GetNode(ByVal node As TreeNode, ByVal Type As String, ByVal ClassID As String, ByVal NodeKey As String) As TreeNode
        ' A first child with an empty Tag is treated as a placeholder, so the node is expanded
        ' before its children are scanned.
        If node.FirstNode.Tag = "" Then node.Expand()
        Dim N As Integer
        If Type = "B" Then N = 3 Else N = 2
        For Each nodeTmp As TreeNode In node.Nodes
            If Strings.Left(CStr(nodeTmp.Tag), 1) = Type AndAlso Mid(EasyFC.GetSubString(CStr(nodeTmp.Tag), "|", 1), N) = ClassID Then
                Return nodeTmp
            ElseIf Strings.Left(nodeTmp.Tag, 2) = "G" & Type AndAlso EasyFC.GetSubString(nodeTmp.Tag, "|", 2) = Strings.Left(NodeKey, Len(EasyFC.GetSubString(nodeTmp.Tag, "|", 2))) Then
                Return GetNode(nodeTmp, Type, ClassID, NodeKey)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' When editing is enabled, a double click edits the current row. Otherwise, on a class or
    ''' group node, the row's FItemClassID or FTypeID is looked up and the tree selection moves to
    ''' that class's node.
    ''' </summary>
    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        If mniEdit.Enabled = True Then
            ' SetGridContextMenu runs first so that cmdEdit_Click sees ClassID, DataID and
            ' DataName for the current row.
            SetGridContextMenu()
            Call cmdEdit_Click(cmdEdit, Nothing)
            Exit Sub
        End If

        Select Case True
            Case Strings.Left(TreeView1.SelectedNode.Tag, 1) = "B", Strings.Left(TreeView1.SelectedNode.Tag, 2) = "GB"
                Dim ItemClassID As String = Grid.Item(Col:="FItemClassID")
                ' The FNodeKey of the class's parent group in t_menu_tvw_group (FClass 'Basic') is
                ' the path GetNode uses to choose which group nodes to enter.
                Dim NodeKey As String = CnnMain.GetSingleValue("Select p.FNodeKey from t_ItemClass a Inner Join t_menu_tvw_group p on a.FParentID=p.FID And p.FClass='Basic' Where a.FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
                TreeView1.SelectedNode = GetNode(TreeView1.SelectedNode, "B", ItemClassID, NodeKey)
            Case Strings.Left(TreeView1.SelectedNode.Tag, 1) = "A", Strings.Left(TreeView1.SelectedNode.Tag, 2) = "GA"
                Dim TypeID As String = Grid.Item(Col:="FTypeID")
                Dim NodeKey As String = CnnMain.GetSingleValue("Select p.FNodeKey from t_SubMesType a Inner Join t_menu_tvw_group p on a.FParentID=p.FID And p.FClass='Ass' Where a.FTypeID='" & Replace(TypeID, "'", "''") & "'")
                TreeView1.SelectedNode = GetNode(TreeView1.SelectedNode, "A", TypeID, NodeKey)
        End Select
    End Sub

    ''' <summary>
    ''' Only row changes matter. SetEditMenu refreshes the commands, and when the grid has an
    ''' FDisabled column, the highlight color of the new row is red for disabled records (value 1)
    ''' and black otherwise.
    ''' </summary>
    Private Sub Grid_AfterRowColChange(ByVal sender As Object, ByVal e As EasyGrid.AfterRowColChangeEventArgs) Handles Grid.AfterRowColChange
        If e.NewRow <> e.OldRow Then
            SetEditMenu()
            If Grid.Cols.IndexOf("FDisabled", False) >= 0 Then
                If Grid.Item(e.NewRow, "FDisabled") = 1 Then
                    Grid.Styles.Highlight.ForeColor = Color.Red
                Else
                    Grid.Styles.Highlight.ForeColor = Color.Black
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' UserEvent is cleared first, which detaches its handlers from the closed form. The size is
    ''' saved only in the normal window state, so a maximized size is never stored as the normal
    ''' size. The state is saved unless the form is minimized, and the left panel width is always
    ''' saved.
    ''' </summary>
    Private Sub frmBase_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        UserEvent = Nothing
        If Me.WindowState = FormWindowState.Normal Then
            EasyUser.SaveLocalValue("EasyBase_MainFormWidth", CStr(Me.Width))
            EasyUser.SaveLocalValue("EasyBase_MainFormHeight", CStr(Me.Height))
        End If
        If Me.WindowState <> FormWindowState.Minimized Then
            EasyUser.SaveLocalValue("EasyBase_MainFormWindowState", CStr(Me.WindowState))
        End If
        EasyUser.SaveLocalValue("EasyBase-MainFormPanelLeftWidth", CStr(PanelLeft.Width))
    End Sub

    ''' <summary>
    ''' Both connections are replaced before cmdRefresh_Click runs, so the reload queries go through
    ''' the newly logged-in connections.
    ''' </summary>
    Private Sub UserEvent_AfterLogin(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.AfterLogin
        stbUserName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName(e.LoginUserID)
        stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        CnnMain = e.ConnectionMain
        CnnAccount = e.ConnectionAccount
        Call cmdRefresh_Click(cmdRefresh, Nothing)
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub UserEvent_AfterRegisterClient(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserEvent.AfterRegisterClient
        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
    End Sub

    ''' <summary>
    ''' An IEventHandler hook can take the command over by returning True. Otherwise the import
    ''' dialog matches the node kind, each kind requires Add permission on the class, and the grid
    ''' is refreshed only when the dialog returns OK.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImport.Click
        If IEventHandler._BasicManagerFormCommandClick(ClassID, Grid, "cmdImport") Then Exit Sub

        If Strings.Left(TreeView1.SelectedNode.Tag, 1) = "B" Then '详细资料
            If Not EasyUser.CheckEnabledBasicClass(ClassID, Easy.Win.EasyUser.Operate1Enum.Add) Then Exit Sub
            Dim frm As frmDataImport
            frm = New frmDataImport
            frm.ItemClassID = ClassID
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then Call cmdRefresh_Click(cmdRefresh, e)
            frm.Dispose()
            frm = Nothing
        Else '辅助资料
            ' Tags other than "B" all take this assistant-data path.
            If Not EasyUser.CheckEnabledAssistantClass(ClassID, Easy.Win.EasyUser.Operate1Enum.Add) Then Exit Sub
            Dim frm As frmDataImportAss
            frm = New frmDataImportAss
            frm.TypeID = ClassID
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then Call cmdRefresh_Click(cmdRefresh, e)
            frm.Dispose()
            frm = Nothing
        End If
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        If IEventHandler._BasicManagerFormCommandClick(ClassID, Grid, "cmdExport") Then Exit Sub
        ' Export is subject to the same check as printing, and the grid contents are exported
        ' under ClassName.
        If CheckPrintEnabled() = False Then Exit Sub
        EasyPrint.ExportData("", "", Grid, False, False, ClassName)
    End Sub

    ''' <summary>
    ''' Commands whose Category starts with "User:" go to the IEventHandler hook, after a permission
    ''' check on the text after the prefix. "Design:" categories hold tab-separated fields: field 1
    ''' carries an operation number after its seven-character prefix, field 3 a row condition, field
    ''' 4 the message shown when that condition fails, and field 5 "True" when command permission
    ''' must be checked.
    ''' </summary>
    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        If Strings.Left(e.Command.Category, 5) = "User:" Then
            Dim CommandText As String
            CommandText = Mid(e.Command.Category, 6)
            If CommandText <> "" Then
                If Not EasyUser.CheckEnabledExtend(CommandText) Then Exit Sub
            End If
            Dim EventArgs As EventHandler.BasicManagerFormCommandClickEventArgs
            EventArgs = New EventHandler.BasicManagerFormCommandClickEventArgs
            EventArgs._ItemClassID = ClassID
            EventArgs._CommandName = e.Command.Name
            EventArgs._Grid = Grid
            IEventHandler._BasicManagerFormCommandClick(Me, EventArgs)
            EventArgs = Nothing
        ElseIf Strings.Left(e.Command.Category, 7) = "Design:" Then
            If EasyFC.GetSubString(e.Command.Category, vbTab, 5) = "True" Then
                If Not EasyUser.CheckEnabledBasicCommand(ClassID, 0, e.Command.Name) Then Exit Sub
            End If
            Dim ExpressionValue As String
            Dim EventArgs As EventHandler.BasicManagerFormCommandClickEventArgs

            ExpressionValue = EasyFC.GetSubString(e.Command.Category, vbTab, 3)
            ' The condition goes through EasyWhere.SetSysPara and is then evaluated on the current
            ' row. When it is false, the command stops and shows the message only if one is given.
            If ExpressionValue <> "" AndAlso Not Grid.GetExpressionValue(EasyWhere.SetSysPara(ExpressionValue), Grid.Row) Then
                If EasyFC.GetSubString(e.Command.Category, vbTab, 4) <> "" Then
                    MsgBox(EasyFC.GetSubString(e.Command.Category, vbTab, 4), MsgBoxStyle.Information, "提示")
                End If
                Exit Sub
            End If
            EventArgs = New EventHandler.BasicManagerFormCommandClickEventArgs
            EventArgs._ItemClassID = ClassID
            EventArgs._CommandName = e.Command.Name
            EventArgs._Grid = Grid
            IEventHandler._BasicManagerFormCommandClick(Me, EventArgs)
            ' A hook that sets Handled takes the place of the built-in handling in
            ' DoManagerFormCommandClass.
            If EventArgs.Handled Then
                EventArgs = Nothing
                Exit Sub
            End If
            EventArgs = Nothing

            ' A first field of "Design:3" passes 3, and an empty or non-numeric tail gives 0
            ' through Val.
            DoManagerFormCommandClass(ClassID, Grid, e.Command, e.Command.Name, CShort(Val(Mid(EasyFC.GetSubString(e.Command.Category, vbTab, 1), 8))))
        End If
    End Sub

    Private Sub SetLanguage()
        Me.Text = EasyUser.GetLanguageText("Basic.frmBase", "基础资料")
        EasyUser.SetCommandLanguage("Basic.frmBase.Menu", C1CommandHolder1)
        EasyUser.SetToolBarLanguage("Basic.frmBase.ToolBar", C1ToolBar1)
    End Sub

    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        SetLanguage()
        ' CurGridID is emptied after the texts change, so the refresh that follows starts without
        ' the previous grid ID.
        CurGridID = ""
        cmdRefresh_Click(Nothing, Nothing)
    End Sub

    Private Sub cmdFilterRow_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterRow.Click
        ' The pressed state of the command is toggled first, and the filter row then follows it.
        cmdFilterRow.Pressed = Not (cmdFilterRow.Pressed)
        Grid.ShowFilterRow = cmdFilterRow.Pressed
    End Sub

    ''' <summary>
    ''' After a full retrieve, a detail-class node gets the after-retrieve hook and, when
    ''' ShowDisabled is set, its disabled rows are colored red. Group nodes jump straight to the
    ''' menu and count update, while the root exits before both. lblRight shows its Tag text
    ''' followed by the row count.
    ''' </summary>
    Private Sub Grid_RetrieveEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid.RetrieveEnd
        Dim I As Integer
        Dim ItemClassID As String
        Dim EventArgs As EventHandler.BasicAfterRetrieveDataEventArgs

        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        If TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
        If Strings.Left(TreeView1.SelectedNode.Tag, 2) = "GB" Then GoTo Label2
        If Strings.Left(TreeView1.SelectedNode.Tag, 2) = "GA" Then GoTo Label2
        If Strings.Left(TreeView1.SelectedNode.Tag, 1) = "B" Then
            ItemClassID = Mid(EasyFC.GetSubString(CStr(TreeView1.SelectedNode.Tag), "|", 1), 3)
            EventArgs = New EventHandler.BasicAfterRetrieveDataEventArgs
            EventArgs._ItemClassID = ItemClassID
            EventArgs.m_Grid = Grid
            IEventHandler._BasicAfterRetrieveData(EventArgs)
            EventArgs = Nothing
        End If
        If ShowDisabled Then
            For I = 0 To Grid.Rows.Count - 1
                If Grid.Item(I, "FDisabled") = 1 Then
                    Grid.Rows(I).Style.ForeColor = Color.Red
                End If
            Next
        End If
Label2:
        SetEditMenu()
        lblRight.Text = lblRight.Tag & Grid.Rows.Count & EasyUser.GetLanguageText("Basic.frmBase.String2", " 条记录")
    End Sub

    ''' <summary>
    ''' Runs once for each retrieved row, and only a detail-class node passes that row to the
    ''' per-row hook. Unlike RetrieveEnd, the root still reaches SetEditMenu here; only a missing
    ''' selection skips it.
    ''' </summary>
    Private Sub Grid_RetrieveRowEnd(ByVal sender As Object, ByVal e As EasyGrid.RetrieveRowEventArgs) Handles Grid.RetrieveRowEnd
        Dim ItemClassID As String
        Dim EventArgs As EventHandler.BasicAfterRetrieveRowEventArgs

        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        If TreeView1.SelectedNode.Parent Is Nothing Then GoTo Label1
        If Strings.Left(TreeView1.SelectedNode.Tag, 2) = "GB" Then GoTo Label1
        If Strings.Left(TreeView1.SelectedNode.Tag, 2) = "GA" Then GoTo Label1
        If Strings.Left(TreeView1.SelectedNode.Tag, 1) = "B" Then
            ItemClassID = Mid(EasyFC.GetSubString(CStr(TreeView1.SelectedNode.Tag), "|", 1), 3)
            EventArgs = New EventHandler.BasicAfterRetrieveRowEventArgs
            EventArgs._ItemClassID = ItemClassID
            EventArgs.m_Grid = Grid
            EventArgs.m_Row = e.Row
            IEventHandler._BasicAfterRetrieveRow(EventArgs)
            EventArgs = Nothing
        End If
Label1:
        SetEditMenu()
    End Sub

    ''' <summary>
    ''' Before the menu shows on a detail-class node, each "Design:" command whose second tab field
    ''' holds a condition is visible only when that condition holds on the current row, and is
    ''' hidden when there is no row. Commands without a condition keep their visibility.
    ''' </summary>
    Private Sub C1ContextMenu1_CommandStateQuery(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles C1ContextMenu1.CommandStateQuery
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        If Strings.Left(TreeView1.SelectedNode.Tag, 1) = "B" Then '详细资料
            Dim objCommand As C1.Win.C1Command.C1Command
            Dim ExpressionValue As String
            For Each objCommand In C1CommandHolder1.Commands
                If Strings.Left(objCommand.Category, 7) = "Design:" Then
                    ExpressionValue = EasyFC.GetSubString(objCommand.Category, vbTab, 2)
                    If ExpressionValue <> "" Then
                        If Grid.Row >= 0 Then
                            objCommand.Visible = Grid.GetExpressionValue(ExpressionValue, Grid.Row)
                        Else
                            objCommand.Visible = False
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub stbState_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles stbState.TextChanged
        ' The status text is copied to StatusBarStatePanel only when that panel is set.
        If StatusBarStatePanel IsNot Nothing Then
            StatusBarStatePanel.Text = stbState.Text
        End If
    End Sub

    Private Sub BaseManagerForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Becoming visible runs the same handler as activation, and hiding the form does nothing.
        If Me.Visible Then BaseManagerForm_Activated(sender, e)
    End Sub

End Class
