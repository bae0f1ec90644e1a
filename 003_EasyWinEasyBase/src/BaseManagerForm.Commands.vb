' Drives a two-level tree of data groups and item classes, loaded level by level from the main
' database, together with the toolbar commands that act on the grid of records shown for the
' selected node. AddRoot rebuilds the roots and LoadBasic adds one level of groups and classes
' under a node, and the two encode each node's kind and id in its Tag string. The command handlers
' read that Tag back and share the form fields ClassID, DataID, filter settings and display
' options. Refresh snapshots the expanded and selected tags, rebuilds the tree, then restores both
' by tag lookup.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Easy.Win.DB
Imports Easy.Win.MiriBex.FC.CommonBillFc
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports System.Drawing.Drawing2D
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid

Partial Public Class BaseManagerForm
    Inherits System.Windows.Forms.Form


    Private Sub cmdUnCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnCheck.Click, cmdUnCheck2.Click
        ' Data is changed only when the open account connection is the main one; any other
        ' connection is treated as a history account and the command stops here.
        If Not CnnAccount Is CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), _
                   MsgBoxStyle.Exclamation, _
                   EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        Dim UnDoAudit As Boolean
        ' UnDoAudit stays False unless the command's UserData matches, so any other command wired
        ' to this handler changes nothing.
        If sender.UserData = "反审批基础资料" Then
            ' When UnDoDefault returns True for this command name, the un-approval counts as done
            ' with no prompt and no BasicItemUnCheck call.
            If UnDoDefault(sender.Name) Then
                UnDoAudit = True
            Else
                If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt6", "确定反审批") & ClassName & """" & DataName & """？", _
                MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    UnDoAudit = BasicItemUnCheck(ClassID, DataID)
                End If
            End If
        End If
        If UnDoAudit Then
            ' After success only the current grid row is re-read by its FID, and the edit menu is
            ' rebuilt to match the row's new state.
            Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID"))
            SetEditMenu()
        End If
    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFind.Click
        Dim ClassID As String
        Dim e1 As TreeViewEventArgs
        ' The class id is the first "|" segment of the selected node's Tag with its first two
        ' characters dropped; a Tag of "B2105" gives "105". This local shadows the form's ClassID
        ' field.
        ClassID = Mid(EasyFC.GetSubString(CStr(TreeView1.SelectedNode.Tag), "|", 1), 3)

        If Not EasyUser.CheckEnabledBasicClass(ClassID, Easy.Win.EasyUser.Operate1Enum.View) Then
            Exit Sub
        End If

        ' The filter state is replaced only when GetWhere returns True, and the previous
        ' FilterParameters are passed in so the dialog starts from them.
        If EasyWhere.GetWhere(ClassID, Easy.Win.EasyWhere.QueryTypeEnum.Basic, FilterParameters) Then
            AttachFilterSQL = EasyWhere.WhereString
            AttachFilterDesc = EasyWhere.WhereDepiction
            AttachOrderBy = EasyWhere.OrderByString
            FilterParameters = EasyWhere.Parameters
            e1 = New TreeViewEventArgs(TreeView1.SelectedNode)
            ' The AfterSelect handler is called directly with the same node so the grid reloads
            ' with the new filter even though the selection has not changed.
            TreeView1_AfterSelect(TreeView1, e1)
            e1 = Nothing
        End If
    End Sub

    Private Sub cmdLocate_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        Dim ClassID As String
        ClassID = Mid(EasyFC.GetSubString(CStr(TreeView1.SelectedNode.Tag), "|", 1), 3)
        With New frmPointFind
            .ItemClassID = ClassID
            .Grid = Grid
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        Dim CurRow As Integer = Grid.Row
        Dim i As Integer
        Dim ExpandedNodeArr() As String
        Dim SelectedNodeTag As String
        Dim TreeNode As TreeNode
        ' SelectedNodeTag stays unset when nothing is selected, and the lookup below then finds no
        ' node.
        If TreeView1.SelectedNode IsNot Nothing Then
            SelectedNodeTag = CStr(TreeView1.SelectedNode.Tag)
        End If
        GetExpandedNodes(TreeView1.Nodes, ExpandedNodeArr)
        ' AddRoot clears every node, so the expanded and selected state must be captured before
        ' this call.
        AddRoot()
        ' Expansion and reselection are restored only when at least one node was expanded before
        ' the rebuild.
        If ExpandedNodeArr IsNot Nothing Then
            For i = 0 To ExpandedNodeArr.Length - 1
                ' Tags were collected parents first, so each parent is expanded before its
                ' children are searched for.
                TreeNode = GetNode(TreeView1.Nodes, ExpandedNodeArr(i))
                If TreeNode IsNot Nothing Then
                    TreeNode.Expand()
                End If
            Next
            TreeNode = GetNode(TreeView1.Nodes, SelectedNodeTag)
            ' If the old node no longer exists, the selection AddRoot made is kept, and the first
            ' root is used when there is none.
            If TreeNode Is Nothing Then
                If TreeView1.SelectedNode Is Nothing Then
                    TreeNode = TreeView1.Nodes.Item(0)
                Else
                    TreeNode = TreeView1.SelectedNode
                End If
            End If
            TreeView1.SelectedNode = TreeNode
        End If
        ' The grid is scrolled back to the row index saved before the rebuild, not to the same
        ' record.
        Grid.ScrollToRow(CurRow)
    End Sub

    ''' <summary>
    ''' Searches depth first and returns the first node in pre-order whose Tag equals nodeTag, or
    ''' Nothing when none matches.
    ''' </summary>
    Private Function GetNode(ByVal Nodes As TreeNodeCollection, ByVal nodeTag As String) As TreeNode
        Dim TreeNode As TreeNode
        Dim CurNode As TreeNode
        For Each CurNode In Nodes
            If CurNode.Tag = nodeTag Then
                Return CurNode
            Else
                TreeNode = GetNode(CurNode.Nodes, nodeTag)
                If TreeNode IsNot Nothing Then
                    Return TreeNode
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Appends tags in pre-order and descends only into expanded nodes, so children of a collapsed
    ''' node are never listed.
    ''' </summary>
    Private Sub GetExpandedNodes(ByVal Nodes As TreeNodeCollection, ByRef ExpandedNodeArr() As String)
        Dim TreeNode As TreeNode
        Dim ArrIdx As Integer
        For Each TreeNode In Nodes
            If TreeNode.IsExpanded Then
                ' The array grows by one slot per expanded node: Nothing becomes one slot at index
                ' 0, and a length of 2 becomes 3 with the new tag at index 2.
                If ExpandedNodeArr Is Nothing Then
                    ReDim Preserve ExpandedNodeArr(0)
                    ArrIdx = 0
                Else
                    ArrIdx = ExpandedNodeArr.Length
                    ReDim Preserve ExpandedNodeArr(ExpandedNodeArr.Length)
                End If
                ExpandedNodeArr(ArrIdx) = CStr(TreeNode.Tag)
                GetExpandedNodes(TreeNode.Nodes, ExpandedNodeArr)
            End If
        Next
    End Sub

    Private Sub cmdOption_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOption.Click
        With New FrmOption
            ' A leading "B" marks either the basic-data root or an item-class node; only then is
            ' the form's ClassID passed to the options dialog.
            If Microsoft.VisualBasic.Left(CStr(TreeView1.SelectedNode.Tag), 1) = "B" Then
                .ItemClassID = ClassID
            End If
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' This compares the old field value with the dialog's checkbox before the settings
                ' are re-read, and clears CurGridID when the full-path option changed.
                If ShowNodeDataFullPath <> .chkShowNodeDataFullPath.Checked AndAlso Microsoft.VisualBasic.Left(CStr(TreeView1.SelectedNode.Tag), 1) = "B" Then
                    CurGridID = ""
                End If
                If Microsoft.VisualBasic.Left(CStr(TreeView1.SelectedNode.Tag), 1) = "B" Then
                    ' Local settings default to 1, so a missing key reads as True. Item-class
                    ' nodes use per-class keys, and other nodes use only the global full-path key.
                    ShowAllLever = CBool(IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowAllLever-" & ClassID, 1)) = 1, True, False))
                    ShowDisabled = CBool(IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & ClassID, 1)) = 1, True, False))
                    ShowNodeDataFullPath = CBool(IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & ClassID, 1)) = 1, True, False))
                Else
                    ShowNodeDataFullPath = CBool(IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath", 1)) = 1, True, False))
                End If
            End If
            .Dispose()
        End With
    End Sub

    Private Sub cmdGridSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        ' The default grid setup runs only when the event handler does not report the command as
        ' handled.
        If Not IEventHandler._BasicManagerFormCommandClick(ClassID, Grid, "cmdGridSet") Then
            EasyUser.GridSet(Grid, CurGridID, True, True, True, True)
        End If
    End Sub

    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        Dim ClickArgs As New EventHandler.CommandClickEventArgs
        With ClickArgs
            .CommandName = sender.Name
            ' The handler can set UnDoDefault on the arguments to suppress the built-in About
            ' dialog.
            IEventHandler._OnAboutClick(ClickArgs)
            If Not .UnDoDefault Then
                With New FrmAbout
                    .ShowDialog()
                    .Dispose()
                End With
            End If
        End With
        ClickArgs = Nothing
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        Dim ClickArgs As New EventHandler.CommandClickEventArgs
        With ClickArgs
            .CommandName = sender.Name
            ' As with About, UnDoDefault set by the handler skips the built-in help call.
            IEventHandler._OnHelpClick(ClickArgs)
            If Not .UnDoDefault Then
                EasyUser.Help(Me, "EasyBase", Me.Name, Me.Text)
            End If
        End With
        ClickArgs = Nothing
    End Sub

    Private Sub BaseManagerForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The status panel shows this form's state text while the form is active and the ready
        ' text after it loses focus.
        If StatusBarStatePanel IsNot Nothing Then
            StatusBarStatePanel.Text = stbState.Text
        End If
    End Sub

    Private Sub BaseManagerForm_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If StatusBarStatePanel IsNot Nothing Then
            StatusBarStatePanel.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbState1", "就绪")
        End If
    End Sub

    Private Sub FrmBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not EasyUser.IsDefaultLanguage Then
            SetLanguage()
        End If
        Grid.SynLoadImage = True

        ' The tree is built before SetEditMenu so the menu state matches the initial selection.
        AddRoot()
        SetEditMenu()
        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
        stbUserName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName(UserID)
        If EasyUser.AccountAction Then
            stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        End If
        stbAccountName.Visible = EasyUser.AccountAction
        EasyUser.SetSkin(Me)

        ' Size, window state and left panel width come from local settings, falling back to the
        ' current designer values, and window state falls back to 0.
        Me.Width = CInt(Val(EasyUser.ReadLocalValue("EasyBase_MainFormWidth", Me.Width)))
        Me.Height = CInt(Val(EasyUser.ReadLocalValue("EasyBase_MainFormHeight", Me.Height)))
        Me.WindowState = CInt(Val(EasyUser.ReadLocalValue("EasyBase_MainFormWindowState", 0)))
        PanelLeft.Width = CInt(Val(EasyUser.ReadLocalValue("EasyBase-MainFormPanelLeftWidth", PanelLeft.Width)))

        UserEvent = EasyUser.EventHandler

    End Sub

    ''' <summary>
    ''' Each root gets an empty child so it shows an expand marker before its real children are
    ''' loaded.
    ''' </summary>
    Private Sub AddRoot()
        Dim TreeNode As TreeNode
        TreeView1.Nodes.Clear()
        TreeNode = TreeView1.Nodes.Add(EasyUser.GetLanguageText("Basic.Basic", "基础资料"))
        TreeNode.ImageIndex = 0
        TreeNode.SelectedImageIndex = 1
        TreeNode.Tag = "B"
        TreeNode.Nodes.Add("")
        TreeNode.Expand()

        ' The auxiliary-data root is always added when hiding is off; otherwise it needs at least
        ' one visible subtype the user may view.
        If Not EasyUser.HiddenNotAbleData OrElse (EasyUser.HiddenNotAbleData AndAlso CnnMain.GetSingleValue("Select count(FTypeID) from t_submestype Where FVisible=1 And dbo.OperateAllow(FViewableUsers," & UserID & ")=1") > 0) Then
            TreeNode = TreeView1.Nodes.Add(EasyUser.GetLanguageText("Basic.Ass", "辅助资料"))
            TreeNode.ImageIndex = 0
            TreeNode.SelectedImageIndex = 1
            TreeNode.Tag = "A"
            TreeNode.Nodes.Add("")
            TreeNode.Expand()
        End If

        TreeView1.SelectedNode = TreeView1.Nodes.Item(0)
    End Sub

    Private Sub LoadBasic(ByVal node As TreeNode)
        Dim rsTmp As DataTable
        Dim strSql As String
        Dim row As DataRow
        Dim curNode, curNode1 As TreeNode
        If EasyUser.IsDefaultLanguage Then
            ' The parent id is Val of the Tag from its third character: the root "B" gives Val("")
            ' = 0, and a group tag "GB12|001" gives Val("12|001") = 12.
            strSql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Basic' And FParentID=" & Val(Mid(CStr(node.Tag), 3)) & " Order by FCode"
        Else
            ' Names come from the language table when a translation exists for the current
            ' language, and fall back to FName. The language name is quoted by doubling single
            ' quotes.
            strSql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a" & _
                    " left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Basic.'+cast(a.FID as varchar(10))" & _
                        " And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "'" & _
                    " Where a.FClass='Basic' And a.FParentID=" & Val(Mid(CStr(node.Tag), 3)) & " Order by a.FCode"
        End If
        rsTmp = CnnMain.GetDataTable(strSql)
        For Each row In rsTmp.Rows
            ' When hiding is on, a group is skipped unless some visible, viewable item class sits
            ' under a group whose node key starts with this group's key, so classes in subgroups
            ' also count.
            If EasyUser.HiddenNotAbleData AndAlso CnnMain.GetSingleValue("Select count(FItemClassID) from t_ItemClass a left outer join t_menu_tvw_group b on a.FParentID=b.FID" & _
                    " Where b.FClass='Basic' And b.FNodeKey like '" & Replace(row("FNodeKey") & "", "'", "''") & "%'" & _
                        " And a.FVisible=1 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1") = 0 Then
                Continue For
            End If
            curNode = node.Nodes.Add(row("FName"))
            curNode.ImageIndex = 0
            curNode.SelectedImageIndex = 1
            ' Group tags have the form "GB", then FID, "|" and FNodeKey, so FID 12 with key "001"
            ' gives "GB12|001".
            curNode.Tag = "GB" & row("FID") & "|" & row("FNodeKey")
            curNode.Nodes.Add("")
        Next
        rsTmp.Dispose()
        If EasyUser.IsDefaultLanguage Then
            strSql = "select FItemClassID,FName,FDataStyle,FGroupTableName" _
                & " from t_itemclass where FParentID=" & Val(Mid(CStr(node.Tag), 3)) & " And FVisible=1" _
                & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", "") _
                & " ORDER BY FIndex"
        Else
            strSql = "select a.FItemClassID,IsNull(l.FText,a.FName) as FName,a.FDataStyle,a.FGroupTableName" _
                & " from t_itemclass a" _
                    & " left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName" _
                        & " And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1" _
                & " where a.FParentID=" & Val(Mid(CStr(node.Tag), 3)) & " and a.FVisible=1" _
                & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") _
                & " ORDER BY a.FIndex"
        End If
        rsTmp = CnnMain.GetDataTable(strSql)
        For Each row In rsTmp.Rows
            curNode1 = node.Nodes.Add(row("FName"))
            curNode1.ImageIndex = 2
            curNode1.SelectedImageIndex = 2
            ' The tag is "B" followed by FDataStyle and FItemClassID. Only a style of 0 whose
            ' group table is not t_itemgroup is checked further, and it becomes "B2" when that
            ' group table's own class also has style 0.
            If row("FDataStyle") = 0 Then
                If LCase(row("FGroupTableName")) <> "t_itemgroup" Then
                    If CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & Replace(row("FGroupTableName") & "", "'", "''") & "'") = 0 Then
                        curNode1.Tag = "B2" & row("FItemClassID")
                    Else
                        curNode1.Tag = "B" & row("FDataStyle") & row("FItemClassID")
                    End If
                Else
                    curNode1.Tag = "B" & row("FDataStyle") & row("FItemClassID")
                End If
            Else
                curNode1.Tag = "B" & row("FDataStyle") & row("FItemClassID")
            End If
            ' Each class node also gets an empty placeholder child, like the group nodes.
            curNode1.Nodes.Add("")
        Next
        rsTmp.Dispose()
        rsTmp = Nothing
    End Sub

End Class
