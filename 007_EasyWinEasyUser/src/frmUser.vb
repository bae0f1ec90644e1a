' Manages users and user groups in one window. A tree with a Users root and a User Groups root
' decides what an editable grid shows, and commands open property, permission, sort and log
' dialogs for the selected tree node or grid row. Tree nodes are tagged with a branch letter, "U"
' or "G", followed by a group ID, and the handlers read that tag to choose between user and group
' behaviour. Group nodes load their children lazily through an empty placeholder child. Refresh
' rebuilds the roots and replays the saved expansion parent-first so that those lazy loads run
' again. Deletions run in a transaction on the shared connection, fire cancellable before and
' after events on the shared handler, and strip the deleted ID from permission lists in several
' tables.
Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyBase

Friend Class frmUser

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

#Region "变量定义"

    ''' <summary>
    ''' Holds the shared event handler once Load assigns it, which hooks the language, skin, login
    ''' and client-registration handlers below. Closed sets it back to Nothing, which detaches those
    ''' WithEvents handlers so the shared handler no longer calls into a closed form.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    Private CurGrid As String
#End Region

    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        SetLanguage()
    End Sub

    ''' <summary>
    ''' Relabels the form, menus, toolbar, both roots and the status bar in the current language. It
    ''' picks the grid caption set from the first letter of the selected node's tag, so it needs a
    ''' node to be selected; AddRoot always leaves one selected before Load calls this.
    ''' </summary>
    Private Sub SetLanguage()
        Me.Text = GetLanguageText("User.frmUser", "用户管理")
        SetCommandLanguage("User.frmUser.Menu", LanguageName, Me.C1CommandHolder1)
        SetToolBarLanguage("User.frmUser.ToolBar", LanguageName, Me.C1ToolBar1)
        TreeView1.Nodes(0).Text = GetLanguageText("User.frmUser.User", "用户")
        TreeView1.Nodes(1).Text = GetLanguageText("User.frmUser.UserGroup", "用户组")
        Select Case Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1)
            Case "U"
                SetGridLanguage("User.frmUser.Grid1", LanguageName, Me.Grid)
            Case "G"
                SetGridLanguage("User.frmUser.Grid2", LanguageName, Me.Grid)
        End Select
        ' 初始化状态条------------------------------------------
        stbCount.Text = GetLanguageText("User.frmUser.StatusBar.stbCount", "记录数:") & Me.Grid.Rows.Count
        stbUserName.Text = GetLanguageText("User.frmUser.StatusBar.stbUserName", "操作员:") & GetLoginUserRealName(m_LoginUserID)
        stbClientName.Text = GetLanguageText("User.frmUser.StatusBar.stbClientName", "使用单位:") & ClientName
    End Sub

    ''' <summary>
    ''' Reapplies the skin when the shared handler reports a change, the same call Load makes once
    ''' on open.
    ''' </summary>
    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        SetSkin(Me, ModSkin.Skin)
    End Sub

    ''' <summary>
    ''' Order matters here. The grid gets its connection before AddRoot, because AddRoot queries the
    ''' connection and selects the Users root, and that selection loads the grid. The event handler
    ''' is hooked only after the tree exists, and captions are reapplied only when a non-default
    ''' language is active.
    ''' </summary>
    Private Sub FrmUser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '设置皮肤
        If Not ModSkin.Skin Is Nothing Then SetSkin(Me, ModSkin.Skin)

        '指定用户信息表的数据连接,可用数据库控件或类来指定
        Me.Grid.Connection = m_Cnn
        ' 初始化根节点
        AddRoot()
        ' 初始化状态条------------------------------------------------------------------------------------------------
        stbClientName.Text = GetLanguageText("User.frmUser.stbClient", "使用单位:") & ClientName
        stbUserName.Text = GetLanguageText("User.frmUser.stbUserName", "操作员:") & GetLoginUserRealName(m_LoginUserID)
        ' The database log command is shown only when the connection writes an error log or an
        ' execution log.
        cmdDBExecuteLog.Visible = m_Cnn.WriteErrLog Or m_Cnn.WriteExeLog
        ' 初始化用户事件
        UserEvent = m_EventHandler
        If Not IsDefaultLanguage() Then
            SetLanguage()
        End If
    End Sub

    ''' <summary>
    ''' Clears the tree and recreates the two roots tagged "U" and "G", leaving the Users root
    ''' selected. A root gets an empty, untagged child only when groups may lie beneath it; this
    ''' shows the expand glyph, and TreeView1_AfterExpand swaps the placeholder for real groups on
    ''' first expand. The Users root always gets one. The User Groups root gets one only when a
    ''' top-level group with FID above 2 exists, matching the filter AfterExpand uses for that root.
    ''' </summary>
    Private Sub AddRoot()
        Dim NodeUser As System.Windows.Forms.TreeNode

        TreeView1.Nodes.Clear()

        NodeUser = TreeView1.Nodes.Add(GetLanguageText("User.frmUser.User", "用户"))
        NodeUser.Tag = "U"
        NodeUser.ImageIndex = 0
        NodeUser.SelectedImageIndex = 0
        NodeUser.Nodes.Add("")
        ' Selecting here raises AfterSelect, which fills the grid with all users.
        TreeView1.SelectedNode = NodeUser
        NodeUser = TreeView1.Nodes.Add(GetLanguageText("User.frmUser.UserGroup", "用户组"))
        NodeUser.Tag = "G"
        NodeUser.ImageIndex = 1
        NodeUser.SelectedImageIndex = 1
        If m_Cnn.GetSingleValue("Select count(*) from t_UserGroup Where FParentID=0 And FID>2") > 0 Then NodeUser.Nodes.Add("")
    End Sub

    ''' <summary>
    ''' Opens the user or the group property dialog, depending on the selected branch, and passes
    ''' the group ID from the node tag as ParentID. On a root the tag holds only the letter, so Val
    ''' of the empty remainder gives 0. The tree and grid are reloaded only when the dialog returns
    ''' OK.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNew.Click
        Dim frmUser As frmUserProperty
        Dim frmUserGroup As frmUserGroupProperty

        If Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1) = "U" Then
            frmUser = New frmUserProperty
            frmUser.ParentID = Val(Mid(CStr(TreeView1.SelectedNode.Tag), 2))

            If frmUser.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.cmdRefresh_Click(cmdRefresh, Nothing)
            End If
            frmUser = Nothing
        Else
            frmUserGroup = New frmUserGroupProperty
            frmUserGroup.ParentID = Val(Mid(CStr(TreeView1.SelectedNode.Tag), 2))

            If frmUserGroup.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.cmdRefresh_Click(cmdRefresh, Nothing)
            End If
            frmUserGroup = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Edits the record in the grid's current row, passing its FId as UserID or GroupID according
    ''' to the branch. A double-click on the grid also routes here.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEdit.Click
        Dim frmUser As frmUserProperty
        Dim frmUserGroup As frmUserGroupProperty

        If Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1) = "U" Then
            frmUser = New frmUserProperty
            frmUser.UserID = Me.Grid.Item(Grid.Row, "FId")

            If frmUser.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.cmdRefresh_Click(cmdRefresh, Nothing)
            End If
            frmUser = Nothing
        Else
            frmUserGroup = New frmUserGroupProperty
            frmUserGroup.GroupID = Me.Grid.Item(Grid.Row, "FId")

            If frmUserGroup.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.cmdRefresh_Click(cmdRefresh, Nothing)
            End If
            frmUserGroup = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Permission columns hold two segments around a semicolon, the first for users (Type 1) and
    ''' the second for groups (Type 2). Only the segment matching Type goes through DelID, and the
    ''' value is rebuilt around one semicolon. With Type 1 and ID 5, "3,5,7;2,5" becomes "3,7;2,5",
    ''' leaving group 5 untouched. A value that IsNull turns into an empty string comes back empty.
    ''' </summary>
    Private Function DeleteID(ByVal List As Object, ByVal Type As Integer, ByVal ID As Integer) As String
        If IsNull(List, "") = "" Then Return ""
        If Type = 1 Then
            Return DelID(GetSubString(CStr(List), ";", 1), ID) & ";" & GetSubString(CStr(List), ";", 2)
        Else
            Return GetSubString(CStr(List), ";", 1) & ";" & DelID(GetSubString(CStr(List), ";", 2), ID)
        End If
    End Function

    ' Type:1-用户，2-用户组
    Private Sub BuildList(ByVal Type As Integer, ByVal ID As Integer)
        ' Removes the ID from the permission lists of item classes, document types, form templates
        ' (only FClass=0 and FModel=0), reports and custom functions (only FIsFunction=1). Every
        ' row read is rewritten by one UPDATE keyed on its own ID column, including rows that
        ' never held the ID. Those rows still come back with DelID's trimming applied and empty
        ' entries dropped. Both callers run it after BeginTrans on the same connection and before
        ' they decide between commit and rollback.
        Dim DataTable As DataTable
        Dim DataRow As DataRow

        ' 删除项目分类权限
        DataTable = m_Cnn.GetDataTable("Select FItemClassID,FViewableUsers,FAddableUsers,FEditableUsers,FDelableUsers,FLogicDelableUsers,FGroupAddableUsers,FGroupEditableUsers,FGroupDelableUsers from t_itemclass")
        For Each DataRow In DataTable.Rows
            ' A NULL list comes back from DeleteID as an empty string, so this write turns NULL
            ' columns into empty text.
            m_Cnn.Execute("Update t_itemclass set FViewableUsers='" & DeleteID(DataRow("FViewableUsers"), Type, ID) & "',FAddableUsers='" & DeleteID(DataRow("FAddableUsers"), Type, ID) & "'," & _
                          "FEditableUsers='" & DeleteID(DataRow("FEditableUsers"), Type, ID) & "',FDelableUsers='" & DeleteID(DataRow("FDelableUsers"), Type, ID) & "',FLogicDelableUsers='" & DeleteID(DataRow("FLogicDelableUsers"), Type, ID) & "'," & _
                          "FGroupAddableUsers='" & DeleteID(DataRow("FGroupAddableUsers"), Type, ID) & "',FGroupEditableUsers='" & DeleteID(DataRow("FGroupEditableUsers"), Type, ID) & "'," & _
                          "FGroupDelableUsers='" & DeleteID(DataRow("FGroupDelableUsers"), Type, ID) & "' Where FItemClassID='" & DataRow("FItemClassID") & "'")
        Next
        ' 删除单据权限
        DataTable = m_Cnn.GetDataTable("Select FTypeID,FViewableUsers,FAddableUsers,FEditableUsers,FDelableUsers,FLogicDelableUsers from t_SubMesType")
        For Each DataRow In DataTable.Rows
            m_Cnn.Execute("Update t_SubMesType set FViewableUsers='" & DeleteID(DataRow("FViewableUsers"), Type, ID) & "',FAddableUsers='" & DeleteID(DataRow("FAddableUsers"), Type, ID) & "'," & _
                          "FEditableUsers='" & DeleteID(DataRow("FEditableUsers"), Type, ID) & "',FDelableUsers='" & DeleteID(DataRow("FDelableUsers"), Type, ID) & "',FLogicDelableUsers='" & DeleteID(DataRow("FLogicDelableUsers"), Type, ID) & "'" & _
                          " Where FTypeID='" & DataRow("FTypeID") & "'")
        Next
        ' 删除单据模板权限
        DataTable = m_Cnn.GetDataTable("Select FTemplateID,FViewableUsers from t_m_form Where FClass=0 And FModel=0")
        For Each DataRow In DataTable.Rows
            m_Cnn.Execute("Update t_m_form set FViewableUsers='" & DeleteID(DataRow("FViewableUsers"), Type, ID) & "' Where FTemplateID='" & DataRow("FTemplateID") & "'")
        Next
        ' 删除报表权限
        DataTable = m_Cnn.GetDataTable("Select FReportID,FViewableUsers from t_r_main")
        For Each DataRow In DataTable.Rows
            m_Cnn.Execute("Update t_r_main set FViewableUsers='" & DeleteID(DataRow("FViewableUsers"), Type, ID) & "' Where FReportID='" & DataRow("FReportID") & "'")
        Next
        ' 删除自定义功能权限
        DataTable = m_Cnn.GetDataTable("Select FID,FAbleUsers from t_CustomFunctions Where FIsFunction=1")
        For Each DataRow In DataTable.Rows
            m_Cnn.Execute("Update t_CustomFunctions set FAbleUsers='" & DeleteID(DataRow("FAbleUsers"), Type, ID) & "' Where FID='" & DataRow("FID") & "'")
        Next
    End Sub

    ''' <summary>
    ''' Deletes a user or, on the group branch, hands off to DeleteGroup. For a user the checks run
    ''' in this order: preset IDs 2 and below are refused, the user must confirm with No as the
    ''' default button, the logged-in user cannot delete itself, and the before-delete event may
    ''' cancel. Only after that are the user's rows removed from the settings, message, menu,
    ''' grid-layout and membership tables. The grid row is then dropped and the ID stripped from the
    ''' permission lists, all before the after-delete event decides between commit and rollback.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
        Dim UserID As Integer

        If Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1) = "U" Then
            If Me.Grid.Item(, "FId") <= 2 Then
                MsgBox(GetLanguageText("User.frmUser.Prompt1", "不能修改或删除系统预设用户！"), MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
                Exit Sub
            Else
                If MsgBox(GetLanguageText("User.frmUser.Prompt2", "确定删除用户") & """" & Trim(CStr(Me.Grid.Item(, "FUserName"))) & """", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then
                    Exit Sub
                Else
                    Dim EventArgs As Easy.Win.EasyUser.EventHandler.DeleteUserEventArgs

                    UserID = Me.Grid.Item(, "FId")
                    If UserID = m_LoginUserID Then
                        MsgBox(GetLanguageText("User.frmUser.Prompt3", "不能删除当前操作用户，若要删除请使用Admin用户登录！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                        Exit Sub
                    End If

                    EventArgs = New Easy.Win.EasyUser.EventHandler.DeleteUserEventArgs
                    EventArgs.UserID = UserID
                    m_EventHandler._BeforeDeleteUser(EventArgs)
                    If EventArgs.Cancel Then
                        EventArgs = Nothing
                        Exit Sub
                    End If

                    ' No second BeginTrans is issued when a transaction is already active, and the
                    ' commit and rollback below are likewise guarded by TransBegined.
                    If Not m_Cnn.TransBegined Then m_Cnn.BeginTrans()
                    Try
                        m_Cnn.Execute("Delete from t_private_para Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_Message Where FSendUserID=" & UserID & " Or FReceUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_menu_tvw_user_group Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_menu_tvw_user_command Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_m_def_base Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_m_def_gridcol Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_gridstyleproj Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_gridstyleproj_col Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_gridstyleproj_web Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete from t_gridstyleproj_col_web Where FUserID=" & UserID)
                        m_Cnn.Execute("Delete From t_UserGroupRelation Where FUserId=" & UserID)
                        WriteOperateLog("删除用户：" & Me.Grid.Item(, "FUserName") & "，内码：" & UserID, 0, Nothing)
                        ' The row is removed from the grid and Update is called inside the
                        ' transaction, so a successful delete does not reload the grid; on failure
                        ' the catch block refreshes to bring it back in line with the database.
                        Me.Grid.Rows.Delete(Me.Grid.Row)
                        Me.Grid.Update()
                        BuildList(1, UserID)
                        EventArgs.UserID = UserID
                        ' Listeners get a second chance to veto here. Setting Cancel in the
                        ' after-delete event rolls back all the deletes above.
                        m_EventHandler._AfterDeleteUser(EventArgs)
                        If Not EventArgs.Cancel Then
                            If m_Cnn.TransBegined Then m_Cnn.CommitTrans()
                        Else
                            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                        End If
                    Catch ex As Exception
                        ' A failure in any delete, in the log write or in the event handler rolls
                        ' back and reloads the tree and grid from the database.
                        If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                        MsgBox("删除用户失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                        Me.cmdRefresh_Click(cmdRefresh, Nothing)
                    End Try
                    EventArgs = Nothing
                End If
            End If
        Else
            ' Group rows carry FID and FGroupName, the columns AfterSelect sets up for the group
            ' branch.
            DeleteGroup(Me.Grid.Item(, "FID"), CStr(Me.Grid.Item(, "FGroupName")))
        End If
    End Sub

    ''' <summary>
    ''' Deletes one user group after confirmation. It refuses preset groups with ID 2 or below and
    ''' groups that still have direct child groups, so a subtree must be removed from its leaves
    ''' upward. Unlike user deletion, the confirmation comes before these checks. Memberships are
    ''' removed, the group row deleted and its ID stripped from permission segment 2, all inside one
    ''' transaction, and the after-delete event can still force a rollback. Both the grid's delete
    ''' command and the tree's group context menu call it.
    ''' </summary>
    Private Sub DeleteGroup(ByVal ID As Integer, ByVal Name As String)
        If MsgBox(GetLanguageText("User.frmUser.Prompt4", "确定删除用户组") & """" & Name & """", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then
            Exit Sub
        End If

        If ID <= 2 Then
            MsgBox(GetLanguageText("User.frmUser.Prompt5", "不能修改或删除系统预设用户组！"), MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If m_Cnn.GetSingleValue("Select count(*) from t_UserGroup Where FParentID=" & ID) > 0 Then
            MsgBox("存在下级子组，请先删除下级子组！", MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        Dim EventArgs As New Easy.Win.EasyUser.EventHandler.DeleteUserGroupEventArgs

        EventArgs.UserGroupID = ID
        m_EventHandler._BeforeDeleteUserGroup(EventArgs)
        If EventArgs.Cancel Then
            EventArgs = Nothing
            Exit Sub
        End If

        If Not m_Cnn.TransBegined Then m_Cnn.BeginTrans()
        Try
            m_Cnn.Execute("Delete from t_UserGroupRelation Where FUserGroupId=" & ID)
            WriteOperateLog("删除用户组：" & Name & "，内码：" & ID, 0, Nothing)
            m_Cnn.Execute("Delete from t_UserGroup Where FID=" & ID)
            BuildList(2, ID)
            EventArgs.UserGroupID = ID
            m_EventHandler._AfterDeleteUserGroup(EventArgs)
            If Not EventArgs.Cancel Then
                If m_Cnn.TransBegined Then m_Cnn.CommitTrans()
            Else
                If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            End If
            ' The tree and grid are reloaded after both commit and rollback, since the group may
            ' appear as a node under either root.
            Me.cmdRefresh_Click(cmdRefresh, Nothing)
        Catch ex As Exception
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            MsgBox("删除用户组失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Me.cmdRefresh_Click(cmdRefresh, Nothing)
        End Try
        EventArgs = Nothing
    End Sub

    ''' <summary>
    ''' Opens the permission dialog for the grid's current record with Type 1 for a user and 2 for a
    ''' group, the same codes BuildList uses.
    ''' </summary>
    Private Sub cmdFunctionSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFunctionSet.Click
        Dim Frm As FrmFunctionSet
        Dim ID As Integer
        Dim Type As Short

        If Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1) = "U" Then
            Type = 1
            ID = Me.Grid.Item(, "FId")
        Else
            ID = Me.Grid.Item(, "FId")
            Type = 2
        End If

        Frm = New FrmFunctionSet
        Frm.Type = Type
        Frm.ID = ID
        Frm.ShowDialog()
        Frm = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the database while keeping the view. It records the grid row, the
    ''' selected tag and the tags of expanded nodes, recreates the roots, expands the saved nodes
    ''' again, reselects the old node and scrolls back to the row. AddRoot itself selects the Users
    ''' root, so that root stays selected when the old node no longer exists, for example after its
    ''' group was deleted. Other handlers call it with a Nothing event argument after dialogs and
    ''' deletes.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        Dim CurRow As Integer
        Dim CurPath As String
        Dim i As Integer
        Dim Node As System.Windows.Forms.TreeNode
        Dim ExpandedNodeArr() As String


        ' 获取当前行数
        CurRow = Me.Grid.Row
        CurPath = TreeView1.SelectedNode.Tag
        ' 获取节点状态
        GetExpandedNodes(TreeView1.Nodes, ExpandedNodeArr)
        ' 初始化根节点
        AddRoot()
        ' 刷新节点
        If Not ExpandedNodeArr Is Nothing Then
            ' GetExpandedNodes lists each parent before its descendants, so a child tag is looked
            ' up only after its parent has been expanded and AfterExpand has loaded it. For
            ' example, "U", "U3", "U7" with group 7 under group 3 expands the root, then group 3,
            ' then group 7.
            For i = 0 To ExpandedNodeArr.Length - 1
                Node = GetNode(TreeView1.Nodes, ExpandedNodeArr(i))
                If Not Node Is Nothing Then
                    Node.Expand()
                End If
            Next
        End If
        ' Selecting the found node raises AfterSelect when it differs from the current selection,
        ' reloading the grid for it.
        Node = GetNode(TreeView1.Nodes, CurPath)
        If Node Is Nothing Then
            Node = TreeView1.SelectedNode
        End If
        TreeView1.SelectedNode = Node
        Grid.ScrollToRow(CurRow)
    End Sub

    ''' <summary>
    ''' Searches depth-first, testing each node before its children, and returns the first node
    ''' whose tag equals nodeTag. It returns Nothing when no node matches. The branch letter keeps a
    ''' group's node under Users ("U5") apart from its node under User Groups ("G5").
    ''' </summary>
    Private Function GetNode(ByVal Nodes As System.Windows.Forms.TreeNodeCollection, ByVal nodeTag As String) As System.Windows.Forms.TreeNode
        Dim RNodes As System.Windows.Forms.TreeNode
        Dim Node As System.Windows.Forms.TreeNode

        For Each Node In Nodes
            If Node.Tag = nodeTag Then
                GetNode = Node
                Exit Function
            End If
            RNodes = GetNode(Node.Nodes, nodeTag)
            If Not RNodes Is Nothing Then
                GetNode = RNodes
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Appends, in pre-order, the tag of each expanded node and recurses only into expanded nodes,
    ''' since collapsed subtrees need no re-expansion. The ByRef array starts as Nothing and grows
    ''' one slot per hit through ReDim Preserve. It stays Nothing when no node is expanded, which
    ''' cmdRefresh checks for.
    ''' </summary>
    Private Sub GetExpandedNodes(ByVal Nodes As System.Windows.Forms.TreeNodeCollection, ByRef ExpandedNodeArr() As String)
        Dim i As Integer
        Dim Node As System.Windows.Forms.TreeNode

        For Each Node In Nodes
            If Node.IsExpanded Then
                If ExpandedNodeArr Is Nothing Then
                    ReDim Preserve ExpandedNodeArr(0)
                    i = 0
                Else
                    i = ExpandedNodeArr.Length
                    ReDim Preserve ExpandedNodeArr(ExpandedNodeArr.Length)
                End If
                ExpandedNodeArr(i) = CStr(Node.Tag)
                GetExpandedNodes(Node.Nodes, ExpandedNodeArr)
            End If
        Next
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reloads the grid for the selected node. Columns and saved settings are rebuilt only when the
    ''' grid switches between the user table and the group table, which UpdateTableName detects.
    ''' Moving between nodes of the same branch therefore keeps the layout.
    ''' cmdOnlyShowCurGroup_Click calls this directly to reload after toggling its check.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim Type As String

        Type = Strings.Left(CStr(e.Node.Tag), 1)
        If Type = "U" Then
            With Me.Grid
                If .UpdateTableName <> "t_User" Then
                    tlbNew.ToolTipText = GetLanguageText("User.frmUser.tlbNewToolTipText1", "新建用户")

                    ' FID is flagged DBKey, and the fields read from t_User itself are flagged
                    ' Update. The joined employee and leader names are not flagged Update.
                    .Cols.Clear()
                    With .Cols.Add
                        .Caption = "<内码"
                        .FieldName = "FID"
                        .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                        .Visible = False
                        .Update = True
                        .DBKey = True
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid1.FUserName", "用户名")
                        .FieldName = "FUserName"
                        .Width = 120
                        .Update = True
                    End With
                    With .Cols.Add
                        .Caption = "<对应人员内码"
                        .FieldName = "FEmpID"
                        .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                        .Update = True
                        .Visible = False
                    End With
                    With .Cols.Add
                        .Caption = "<对应人员编码"
                        .FieldName = "FEmpCode"
                        .Visible = False
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid1.FEmpName", "对应人员")
                        .FieldName = "FEmpName"
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid2.FLeaderName", "直接领导")
                        .FieldName = "FLeaderName"
                        .Visible = False
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid1.FComment", "说明")
                        .FieldName = "FComment"
                        .Update = True
                    End With
                    With .Cols.Add
                        ' The password is loaded and flagged Update but hidden, with both Visible
                        ' and Visible2 turned off.
                        .Caption = "<密码"
                        .FieldName = "FPwd"
                        .Update = True
                        .Visible = False
                        .Visible2 = False
                    End With
                    With .Cols.Add
                        .Caption = "<禁用"
                        .FieldName = "FDisabled"
                        .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean
                        .Visible = False
                        .Update = True
                    End With
                    .UpdateTableName = "t_User"

                    ' Saved layout is read under the key "EasyUser.User", the same key
                    ' cmdGridSet_Click edits for this branch.
                    ReadGridSetting(Grid, "EasyUser.User", False, False, True, True, False, True, True)
                End If

                If e.Node.Parent Is Nothing Then
                    ' FLeaderID holds a letter plus an ID. "G" plus a group ID shows that group's
                    ' full name. "U" plus a user ID shows the user name, followed by the bracketed
                    ' employee name when one exists and differs; for example, "U12" for user "li"
                    ' with employee "Li Lei" shows "li[Li Lei]". The joins cast each ID to text so
                    ' it can be compared with FLeaderID.
                    Me.Grid.SourceString = "Select a.FID,a.FUserName,a.FComment,a.FDisabled,a.FPwd,a.FEmpID,b.FCode as FEmpCode," & _
                        "b.FName as FEmpName,case when left(a.FLeaderID,1)='G' then g.FFullName else u2.FUserName+case when not e2.FName is null and u2.FUserName<>e2.FName then '['+e2.FName+']' else '' end end as FLeaderName " & _
                        "from t_User a left outer join t_Employee  b on a.FEmpID=b.FID left outer join t_UserGroup g on a.FLeaderID='G'+cast(g.FID as varchar(10)) " & _
                        "left outer join t_User u2 on a.FLeaderID='U'+cast(u2.FID as varchar(10)) " & _
                        "left outer join t_Employee e2 on u2.FEmpID=e2.FID order by a.FID"
                    .Retrieve()
                Else
                    If Me.cmdOnlyShowCurGroup.Checked Then
                        ' Lists direct members only. The group ID from the node tag is passed to
                        ' Retrieve for the @ in the subquery; for example, tag "U7" passes 7.
                        Me.Grid.SourceString = "Select a.FID,a.FUserName,a.FComment,a.FDisabled,a.FPwd,a.FEmpID,b.FCode as FEmpCode," & _
                        "b.FName as FEmpName,case when left(a.FLeaderID,1)='G' then g.FFullName else u2.FUserName+case when not e2.FName is null and u2.FUserName<>e2.FName then '['+e2.FName+']' else '' end end as FLeaderName " & _
                        "from t_User a left outer join t_Employee b on a.FEmpID=b.FID left outer join t_UserGroup g on a.FLeaderID='G'+cast(g.FID as varchar(10)) " & _
                        "left outer join t_User u2 on a.FLeaderID='U'+cast(u2.FID as varchar(10)) " & _
                        "left outer join t_Employee e2 on u2.FEmpID=e2.FID " & _
                        "Where a.FID in (select FUserID from t_UserGroupRelation Where FUserGroupID=@)" & _
                        " order by a.FID"
                        .Retrieve(Val(Mid(CStr(e.Node.Tag), 2)))
                    Else
                        Me.Grid.SourceString = "Select a.FID,a.FUserName,a.FComment,a.FDisabled,a.FPwd,a.FEmpID,b.FCode as FEmpCode," & _
                        "b.FName as FEmpName,case when left(a.FLeaderID,1)='G' then g.FFullName else u2.FUserName+case when not e2.FName is null and u2.FUserName<>e2.FName then '['+e2.FName+']' else '' end end as FLeaderName " & _
                        "from t_User a left outer join t_Employee b on a.FEmpID=b.FID left outer join t_UserGroup g on a.FLeaderID='G'+cast(g.FID as varchar(10)) " & _
                        "left outer join t_User u2 on a.FLeaderID='U'+cast(u2.FID as varchar(10)) " & _
                        "left outer join t_Employee e2 on u2.FEmpID=e2.FID " & _
                        "Where a.FID in (select a.FUserID from t_UserGroupRelation a inner join t_UserGroup b on a.FUserGroupID=b.FID Where b.FFullName+'\' like '@\%')" & _
                        " order by a.FID"
                        ' The group path is the node's FullPath with the root caption and the
                        ' separator after it cut off. With root caption "Users" and FullPath
                        ' "Users\Sales\East", Mid from position 7 gives "Sales\East". The filter
                        ' FFullName+'\' like 'Sales\East\%' then matches that group and its
                        ' descendants but not a sibling "Sales\Eastern", provided FFullName uses
                        ' the same backslash-joined names as the tree.
                        .Retrieve(Mid(e.Node.FullPath, Len(TreeView1.Nodes(0).Text) + 2))
                    End If
                End If

            End With
        ElseIf Type = "G" Then
            With Me.Grid
                ' Unlike the user branch, the group query is set together with the columns,
                ' because from node to node it differs only in the prefix passed to Retrieve.
                If .UpdateTableName <> "t_Usergroup" Then
                    tlbNew.ToolTipText = GetLanguageText("User.frmUser.tlbNewToolTipText2", "新建用户组")

                    .Cols.Clear()
                    With .Cols.Add
                        .Caption = "<内码"
                        .FieldName = "FID"
                        .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                        .Visible = False
                        .Update = True
                        .DBKey = True
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid2.FGroupName", "用户组")
                        .FieldName = "FGroupName"
                        .Width = 120
                        .Update = True
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid2.FDefUserName", "默认用户")
                        .FieldName = "FDefUserName"
                        .Visible = False
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid2.FLeaderName", "直接领导")
                        .FieldName = "FLeaderName"
                        .Visible = False
                    End With
                    With .Cols.Add
                        .Caption = "<" & GetLanguageText("User.frmUser.Grid2.FComment", "说明")
                        .FieldName = "FComment"
                        .Update = True
                    End With
                    .UpdateTableName = "t_Usergroup"
                    ' Shows the full name when present, resolves the default user and the leader
                    ' the same way as the user query, and sorts by the parent's FIndex, then the
                    ' group's own FIndex, then FID.
                    .SourceString = "Select a.FID,IsNull(a.FFullName,a.FGroupName) as FGroupName,a.FComment,u1.FUserName+case when not e1.FName is null and u1.FUserName<>e1.FName then '['+e1.FName+']' else '' end as FDefUserName," & _
                        "case when left(a.FLeaderID,1)='G' then g.FFullName else u2.FUserName+case when not e2.FName is null and u2.FUserName<>e2.FName then '['+e2.FName+']' else '' end end as FLeaderName " & _
                        "from t_UserGroup a left outer join t_UserGroup p on a.FParentID=p.FID" & _
                        " left outer join t_User u1 on a.FDefUserID=u1.FID" & _
                        " left outer join t_Employee e1 on u1.FEmpID=e1.FID" & _
                        " left outer join t_UserGroup g on a.FLeaderID='G'+cast(g.FID as varchar(10))" & _
                        "left outer join t_User u2 on a.FLeaderID='U'+cast(u2.FID as varchar(10))" & _
                        " left outer join t_Employee e2 on u2.FEmpID=e2.FID" & _
                        " Where IsNull(a.FFullName,'') like '@%' order by p.FIndex,a.FIndex,a.FID"

                    ReadGridSetting(Grid, "EasyUser.UserGroup", False, False, True, True, False, True, True)
                End If

                If e.Node.Parent Is Nothing Then
                    ' An empty prefix makes the filter like '%', and IsNull maps a missing full
                    ' name to empty text, so the root lists all groups.
                    .Retrieve("")
                Else
                    ' A child passes its path plus "\", so with root caption "Groups" the path
                    ' "Groups\Sales" yields 'Sales\%', listing the groups below Sales but not
                    ' Sales itself.
                    .Retrieve(Mid(e.Node.FullPath, Len(TreeView1.Nodes(1).Text) + 2) & "\")
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Loads a node's child groups on its first expansion. A node not yet loaded has one untagged
    ''' placeholder child, and its missing tag compares equal to an empty string; real children
    ''' carry non-empty tags, so later expansions return at once. The Users root lists all top-level
    ''' groups (FParentID 0 or NULL), the User Groups root only those with FID above 2, and a group
    ''' node the groups whose FParentID equals the ID in its tag.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        If e.Node.FirstNode.Tag <> "" Then Exit Sub

        e.Node.FirstNode.Remove()

        Dim DataTable As DataTable
        Dim i As Integer
        Dim Node As System.Windows.Forms.TreeNode
        Dim CmdText As String

        If e.Node.Parent Is Nothing Then
            If Strings.Left(CStr(e.Node.Tag), 1) = "U" Then
                CmdText = "Select FID,FGroupName from t_UserGroup Where IsNull(FParentID,0)=0 Order by FIndex,FID"
            Else
                CmdText = "Select FID,FGroupName from t_UserGroup Where FID>2 And IsNull(FParentID,0)=0 Order by FIndex"
            End If
        Else
            CmdText = "Select FID,FGroupName from t_UserGroup Where IsNull(FParentID,0)=" & Val(Mid(CStr(e.Node.Tag), 2)) & " Order by FIndex,FID"
        End If
        DataTable = m_Cnn.GetDataTable(CmdText)
        For i = 0 To DataTable.Rows.Count - 1
            Node = e.Node.Nodes.Add(DataTable.Rows(i)("FGroupName"))
            ' Each child takes its root's letter, so the same group is tagged "U5" under Users and
            ' "G5" under User Groups, which tells the other handlers which grid to show.
            Node.Tag = Strings.Left(CStr(e.Node.Tag), 1) & DataTable.Rows(i)("FID")
            Node.ImageIndex = 1
            Node.SelectedImageIndex = 1
            ' One count query per child decides whether it gets a placeholder, so a group without
            ' subgroups shows no expand glyph.
            If m_Cnn.GetSingleValue("Select count(*) from t_UserGroup Where FParentID=" & DataTable.Rows(i)("FID")) > 0 Then
                Node.Nodes.Add("")
            End If
        Next
        DataTable.Dispose()
        DataTable = Nothing
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        Me.cmdEdit_Click(cmdEdit, Nothing)
    End Sub

    ''' <summary>
    ''' Moves the current row to the row under a right-click so the context menu acts on the clicked
    ''' record; the MouseRow check skips clicks outside the rows.
    ''' </summary>
    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Grid.MouseRow >= 0 Then
            Grid.Row = Grid.MouseRow
        End If
    End Sub

    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Commands that need a current record are enabled only while the grid has rows.
    ''' </summary>
    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RetrieveEnd
        ' 更新状态条的记录数显示
        stbCount.Text = GetLanguageText("User.frmUser.StatusBar.stbCount", "记录数:") & Me.Grid.Rows.Count

        If Me.Grid.Rows.Count > 0 Then
            cmdEdit.Enabled = True
            cmdDelete.Enabled = True
            cmdFunctionSet.Enabled = True
        Else
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdFunctionSet.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Raises the about-click event first. A listener that sets UnDoDefault suppresses the built-in
    ''' about box.
    ''' </summary>
    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        Dim EventArgs As EventHandler.CommandClickEventArgs

        EventArgs = New EventHandler.CommandClickEventArgs
        m_EventHandler._OnAboutClick(EventArgs)
        If Not EventArgs.UnDoDefault Then
            Dim Frm As FrmAbout
            Frm = New FrmAbout
            Frm.ShowDialog()
            Frm = Nothing
        End If
        EventArgs = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as cmdAbout_Click, with the built-in help opened for this form's name and
    ''' caption unless a listener sets UnDoDefault.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        Dim EventArgs As EventHandler.CommandClickEventArgs


        EventArgs = New EventHandler.CommandClickEventArgs
        m_EventHandler._OnHelpClick(EventArgs)
        If Not EventArgs.UnDoDefault Then
            Help(Me, "EasyUser", Me.Name, "", Me.Text)
        End If
        EventArgs = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors Grid_RetrieveEnd for the grid's UpdateEnd event, keeping the count and the command
    ''' states current.
    ''' </summary>
    Private Sub Grid_UpdateEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.UpdateEnd
        ' 更新状态条的记录数显示
        stbCount.Text = GetLanguageText("User.frmUser.StatusBar.stbCount", "记录数:") & Me.Grid.Rows.Count

        If Me.Grid.Rows.Count > 0 Then
            cmdEdit.Enabled = True
            cmdDelete.Enabled = True
            cmdFunctionSet.Enabled = True
        Else
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdFunctionSet.Enabled = False
        End If
    End Sub

    Private Sub cmdOperateLog_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOperateLog.Click
        Dim Frm As FrmOperateLog
        Frm = New FrmOperateLog
        Frm.ShowDialog()
        Frm.Dispose()
        Frm = Nothing
    End Sub

    Private Sub cmdDBExecuteLog_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDBExecuteLog.Click
        Dim Frm As FrmDBLog
        Frm = New FrmDBLog
        Frm.ShowDialog()
        Frm.Dispose()
        Frm = Nothing
    End Sub

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        ' 获取数据并预览
        Dim Printer As Easy.Win.EasyPrint.EasyPrint

        Printer = New Easy.Win.EasyPrint.EasyPrint
        If Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1) = "U" Then
            Printer.Preview("UserList", Me.Grid, GetLanguageText("User.frmUser.PrintTitle1", "用户列表"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            Printer.Preview("UserGroupList", Me.Grid, GetLanguageText("User.frmUser.PrintTitle2", "用户组列表"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If

        Printer = Nothing
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        ' 获取数据并打印
        Dim Printer As Easy.Win.EasyPrint.EasyPrint

        Printer = New Easy.Win.EasyPrint.EasyPrint
        If Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1) = "U" Then
            Printer.Print("UserList", Me.Grid, GetLanguageText("User.frmUser.PrintTitle1", "用户列表"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        Else
            Printer.Print("UserGroupList", Me.Grid, GetLanguageText("User.frmUser.PrintTitle2", "用户组列表"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        End If

        Printer = Nothing
    End Sub

    Private Sub cmdUnLockData_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnLockData.Click
        Dim frm As New frmLockDataMgr

        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub frmUser_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        UserEvent = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the operator shown in the status bar current when the shared handler reports a new
    ''' login.
    ''' </summary>
    Private Sub UserEvent_AfterLogin(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.AfterLogin
        ' 初始化状态条
        stbUserName.Text = GetLanguageText("User.frmUser.StatusBar.stbUserName", "操作员:") & GetLoginUserRealName(m_LoginUserID)
    End Sub

    Private Sub UserEvent_AfterRegisterClient(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserEvent.AfterRegisterClient
        ' 初始化状态条
        stbClientName.Text = GetLanguageText("User.frmUser.StatusBar.stbClientName", "使用单位:") & ClientName
    End Sub

    ''' <summary>
    ''' A right-click selects the node under the pointer, keeping the current selection when it hits
    ''' no node, and then shows the group context menu. The edit, delete and permission entries are
    ''' hidden on the two roots, whose tags carry no group ID. Group sort stays available on roots,
    ''' where its ParentID becomes 0.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim Node As TreeNode

        If e.Button = MouseButtons.Right Then
            Node = TreeView1.GetNodeAt(e.X, e.Y)
            If Not Node Is Nothing Then TreeView1.SelectedNode = Node
            If TreeView1.SelectedNode.Parent Is Nothing Then
                Me.cmdEditGroup.Visible = False
                Me.cmdDeleteGroup.Visible = False
                Me.cmdGroupFuncSet.Visible = False
            Else
                Me.cmdEditGroup.Visible = True
                Me.cmdDeleteGroup.Visible = True
                Me.cmdGroupFuncSet.Visible = True
            End If
            Me.C1ContextMenuGroup.ShowContextMenu(sender, e.Location)

        End If
    End Sub

    ''' <summary>
    ''' Edits the saved layout under the same key AfterSelect reads for the current branch.
    ''' </summary>
    Private Sub cmdGridSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        If Strings.Left(CStr(Me.TreeView1.SelectedNode.Tag), 1) = "U" Then
            ModSkin.GridSet(Me.Grid, "EasyUser.User", False, False, True, False, True)
        Else
            ModSkin.GridSet(Me.Grid, "EasyUser.UserGroup", False, False, True, False, True)
        End If

    End Sub

    ''' <summary>
    ''' Edits the group behind the selected tree node and reads its ID from the tag; for example,
    ''' "U7" or "G7" gives 7. The menu entry is hidden on roots.
    ''' </summary>
    Private Sub cmdEditGroup_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditGroup.Click
        Dim frmUserGroup As frmUserGroupProperty

        frmUserGroup = New frmUserGroupProperty
        frmUserGroup.GroupID = Val(Mid(CStr(TreeView1.SelectedNode.Tag), 2))

        If frmUserGroup.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cmdRefresh_Click(cmdRefresh, Nothing)
        End If
        frmUserGroup = Nothing
    End Sub

    Private Sub cmdDeleteGroup_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteGroup.Click
        ' The remainder of the tag is a numeric string converted implicitly to DeleteGroup's
        ' Integer parameter, and the node text serves as the name in the prompt and the log.
        DeleteGroup(Mid(CStr(Me.TreeView1.SelectedNode.Tag), 2), Me.TreeView1.SelectedNode.Text)
    End Sub

    ''' <summary>
    ''' Always opens group permissions (Type 2), even when the node sits under the Users root.
    ''' </summary>
    Private Sub cmdGroupFuncSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGroupFuncSet.Click
        Dim Frm As FrmFunctionSet
        Dim ID As Integer

        ID = Val(Mid(CStr(TreeView1.SelectedNode.Tag), 2))
        Frm = New FrmFunctionSet
        Frm.Type = 2
        Frm.ID = ID
        Frm.ShowDialog()
        Frm = Nothing
    End Sub

    ''' <summary>
    ''' Sorts the children of the selected node. ParentID comes from its tag and is 0 on a root, so
    ''' the top-level groups are sorted there.
    ''' </summary>
    Private Sub cmdGroupSort_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGroupSort.Click
        Dim frmUserGroupSort As frmUserGroupSort
        Dim ID As Integer

        ID = Val(Mid(CStr(TreeView1.SelectedNode.Tag), 2))
        frmUserGroupSort = New frmUserGroupSort
        frmUserGroupSort.ParentID = ID
        If frmUserGroupSort.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.cmdRefresh_Click(cmdRefresh, Nothing)
        End If
        frmUserGroupSort.Dispose()
        frmUserGroupSort = Nothing
    End Sub

    ''' <summary>
    ''' Switches a group node under Users between showing its direct members and the members of its
    ''' whole subtree. AfterSelect is rerun by hand because the selection itself does not change,
    ''' and on other nodes the check does not affect the query.
    ''' </summary>
    Private Sub cmdOnlyShowCurGroup_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOnlyShowCurGroup.Click
        cmdOnlyShowCurGroup.Checked = Not cmdOnlyShowCurGroup.Checked

        Me.TreeView1_AfterSelect(Me.TreeView1, New System.Windows.Forms.TreeViewEventArgs(Me.TreeView1.SelectedNode))
    End Sub

    Private Sub cmdFuctionSet2_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFuctionSet2.Click
        Dim Frm As frmFunctionSet2

        Frm = New frmFunctionSet2
        Frm.ShowDialog()
        Frm.Dispose()
        Frm = Nothing
    End Sub
    '从逗号分隔的 ID 列表中去掉 ID
    Private Function DelID(ByVal List As String, ByVal ID As Integer) As String
        ' Splits on commas, trims each entry and keeps it only if it is non-empty and its Val
        ' differs from ID, then rejoins with commas. List & "" turns a Nothing list into empty
        ' text. Example: " 3, 5,,7" with ID 5 yields "3,7", and an entry "05" would also be
        ' dropped because Val reads it as 5.
        Dim IDs As New List(Of String)
        For Each s As String In Split(List & "", ",")
            If Trim(s) <> "" AndAlso Val(s) <> ID Then IDs.Add(Trim(s))
        Next
        Return Join(IDs.ToArray(), ",")
    End Function

End Class
