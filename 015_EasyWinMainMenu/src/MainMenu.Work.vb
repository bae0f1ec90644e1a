Imports Easy.Win.EasyUser

''' <summary>
''' The tree's own work: the saved selection, refreshing, running the command of a node, and the
''' context commands of "我的工作" (FClass 1) and "我的报表" (FClass 2), whose groups and items are
''' the user's rows in t_menu_tvw_user_group and t_menu_tvw_user_command.
''' </summary>
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region " 选中结点与刷新 "
    ''' <summary>
    ''' Selects again the node whose FullPath TreeView1_AfterSelect saved for this user, loading each
    ''' level on the way. A path that no longer matches stops at the last level found. The Tag of
    ''' TreeView1 is set meanwhile, so that this selection is not saved once more.
    ''' </summary>
    Private Sub LoadSelected()
        Dim FullPath As String = EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Selected-" & Me.UserID, "")
        If FullPath = "" Then Exit Sub
        Dim Nodes As TreeNodeCollection = Me.TreeView1.Nodes
        Dim Node As TreeNode = Nothing, Found As TreeNode
        For Each Text As String In Split(FullPath, Me.TreeView1.PathSeparator)
            If Node IsNot Nothing Then
                Me.LoadNode(Node)
                If Node.Nodes.Count > 0 Then Node.Expand()
                Nodes = Node.Nodes
            End If
            Found = Nothing
            For Each Child As TreeNode In Nodes
                If Child.Text = Text Then
                    Found = Child
                    Exit For
                End If
            Next
            If Found Is Nothing Then Exit For
            Node = Found
        Next
        If Node IsNot Nothing AndAlso Node IsNot Me.TreeView1.SelectedNode Then
            Me.TreeView1.Tag = "LoadSelected"
            Me.TreeView1.SelectedNode = Node
            Me.TreeView1.Tag = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds the tree again (texts in the current language, rights as they are now) and selects the
    ''' saved node. IsRefreshMenu makes a NavigationPanel reload its layer even when it is the one
    ''' shown.
    ''' </summary>
    Private Sub RefreshMenu()
        IsRefreshMenu = True
        Try
            Me.AddRoot()
            Me.LoadSelected()
        Finally
            IsRefreshMenu = False
        End Try
    End Sub

    ''' <summary>
    ''' Fills a node that still holds its empty placeholder child, as expanding it does; Node may
    ''' belong to another tree that uses this menu's ImageList (frmMyReportsMgr).
    ''' </summary>
    Friend Sub LoadNode(ByVal Node As TreeNode)
        If Node.Nodes.Count > 0 AndAlso Node.FirstNode.Text = "" Then
            Me.TreeView1_AfterExpand(Me.TreeView1, New TreeViewEventArgs(Node, TreeViewAction.Expand))
        End If
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        Me.RefreshMenu()
    End Sub
#End Region

#Region " 执行命令 "
    ''' <summary>
    ''' In Click mode TreeView1_MouseUp starts the timer; one tick runs the selected node once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Action(TreeView1.SelectedNode)
    End Sub

    ''' <summary>
    ''' Runs the command of a node; roots and group nodes run nothing.
    ''' </summary>
    Private Sub Action(ByVal Node As TreeNode)
        Dim CommandType As String = "", CommandID As String = ""
        If Node Is Nothing Then Exit Sub
        If GetCommand(Node.Tag & "", CommandType, CommandID) Then Open(CommandType, CommandID)
    End Sub

    ''' <summary>
    ''' Splits the tag of a command node into its type and ID, as t_menu_tvw_user_command stores
    ''' them: "Report:R01" gives "Report" and "R01", "UserMgr" gives "" and "UserMgr", and
    ''' "User1-Item:Basic:t_Item" gives "Basic" and "t_Item". False for roots and groups.
    ''' </summary>
    Friend Shared Function GetCommand(ByVal Tag As String, ByRef CommandType As String, ByRef CommandID As String) As Boolean
        If Strings.Left(Tag, 11) = "User1-Item:" OrElse Strings.Left(Tag, 11) = "User2-Item:" Then Tag = Mid(Tag, 12)
        Select Case Tag
            Case "UserMgr", "UserEntrustMgr", "AccountMgr", "CodeFormatSet", "BasicSet"
                CommandType = ""
                CommandID = Tag
                Return True
        End Select
        Dim i As Integer = InStr(Tag, ":")
        If i = 0 Then Return False
        Select Case Strings.Left(Tag, i - 1)
            Case "", "Basic", "Ass", "Template", "Template-List", "Report", "UDFBill", "UDFReport", "UDF", "FilterExpand"
                CommandType = Strings.Left(Tag, i - 1)
                CommandID = Mid(Tag, i + 1)
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The same dispatch as NavigationPanel.Open and MenuCommandAction_Click. Bills and reports open
    ''' modeless; in tab-page style the managers open inside MdiTabControl, otherwise with the host
    ''' form as owner.
    ''' </summary>
    Private Sub Open(ByVal CommandType As String, ByVal CommandID As String)
        Dim Owner As Object = Me.ParentForm
        If Not (WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse MdiTabControl Is Nothing) Then Owner = MdiTabControl
        Select Case CommandType
            Case ""
                Select Case CommandID
                    Case "UserMgr"
                        EasyUser.ShowUser(Me.ParentForm)
                    Case "UserEntrustMgr"
                        EasyUser.UserEntrustMgr()
                    Case "AccountMgr"
                        EasyUser.AccountMgr(Me.ParentForm)
                    Case "CodeFormatSet"
                        EasyUser.DataCodeFormatSet(Me.ParentForm)
                    Case "BasicSet"
                        EasyBase.Show(Owner)
                End Select
            Case "Basic"
                EasyBase.BaseManager(Owner, CommandID, "", "", "")
            Case "Ass"
                EasyBase.BaseManager(Me.ParentForm, "t_SubMessage", "FTypeID='" & Replace(CommandID, "'", "''") & "'", "", "")
            Case "Template"
                MiriBex.ShowBill(CommandID)
            Case "Template-List"
                Dim RetrieveAtOpen As Easy.Win.MiriBex.RetrieveAfterOpenEnum = Cnn.GetSingleValue("Select FListRetrieveAfterOpen from t_m_form Where FTemplateID='" & Replace(CommandID, "'", "''") & "'")
                MiriBex.BillList(Owner, CommandID, Nothing, "列表", RetrieveAtOpen)
            Case "Report"
                EasyReport.ShowReport(CommandID)
            Case "UDFBill", "UDFReport", "UDF"
                ' A stored program or address is started; without one the host gets CommandClick.
                Dim UDFProg As String
                If CommandType = "UDFBill" Then
                    UDFProg = Cnn.GetSingleValue("Select IsNull(FUserSourceString,'') from t_m_form Where FTemplateID='" & Replace(CommandID, "'", "''") & "'")
                ElseIf CommandType = "UDFReport" Then
                    UDFProg = Cnn.GetSingleValue("Select isnull(FFilterSQLDefault,'') from t_r_main Where FReportID='" & Replace(CommandID, "'", "''") & "'")
                Else
                    UDFProg = Cnn.GetSingleValue("Select FNavigateUrl from t_menu_tvw_udf_command Where FCommandName='" & Replace(CommandID, "'", "''") & "'")
                End If
                If UDFProg = "" Then
                    Dim e As New EventHandler.CommandClickEventArgs
                    e._CommandName = CommandID
                    IEventHandler._CommandClick(Me, e)
                    e = Nothing
                Else
                    Try
                        System.Diagnostics.Process.Start(UDFProg)
                    Catch ex As Exception
                    End Try
                End If
            Case "FilterExpand"
                OpenFilterExpand(Owner, CommandID)
        End Select
    End Sub
#End Region

#Region " 我的工作与我的报表 "
    ''' <summary>
    ''' 1 below "我的工作", 2 below "我的报表", 0 elsewhere.
    ''' </summary>
    Friend Shared Function UserClass(ByVal Node As TreeNode) As Integer
        If Node Is Nothing Then Return 0
        Do While Node.Parent IsNot Nothing
            Node = Node.Parent
        Loop
        Select Case Node.Tag
            Case "User1"
                Return 1
            Case "User2"
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' The FID of the user group a node stands for or lies in ("User1-Group15" gives 15); 0 at the
    ''' root.
    ''' </summary>
    Friend Shared Function GroupID(ByVal Node As TreeNode) As Integer
        Do While Node IsNot Nothing
            If Strings.Left(Node.Tag & "", 11) Like "User#-Group" Then Return CInt(Val(Mid(Node.Tag, 12)))
            Node = Node.Parent
        Loop
        Return 0
    End Function

    ''' <summary>
    ''' Loads the groups and items of a root or group node afresh and opens it.
    ''' </summary>
    Private Sub ReloadUserNode(ByVal Node As TreeNode)
        Node.Nodes.Clear()
        Me.LoadUserCommand(UserClass(Node), GroupID(Node), Node)
        If Node.Nodes.Count > 0 Then Node.Expand()
    End Sub

    Private Sub cmdAddWorkGroup_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddWorkGroup.Click
        Dim Node As TreeNode = TreeView1.SelectedNode
        If UserClass(Node) = 0 Then Exit Sub
        Dim frm As New frmWorkGroupEdit
        frm.UserID = Me.UserID
        frm.FClass = UserClass(Node)
        frm.FParentID = GroupID(Node)
        frm.EditMode = Win.EasyUser.DBKeyAddOrEdit.Add
        If frm.ShowDialog() = DialogResult.OK Then
            ' The dialog may have put the new group below another parent.
            If frm.FParentID <> GroupID(Node) Then
                Do While Node.Parent IsNot Nothing
                    Node = Node.Parent
                Loop
            End If
            ReloadUserNode(Node)
        End If
        frm.Dispose()
    End Sub

    Private Sub cmdEditWorkGroup_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditWorkGroup.Click
        Dim Node As TreeNode = TreeView1.SelectedNode
        If Node Is Nothing OrElse Not Strings.Left(Node.Tag & "", 11) Like "User#-Group" Then Exit Sub
        Dim frm As New frmWorkGroupEdit
        frm.UserID = Me.UserID
        frm.FClass = UserClass(Node)
        frm.FItemID = GroupID(Node)
        frm.EditMode = Win.EasyUser.DBKeyAddOrEdit.Edit
        If frm.ShowDialog() = DialogResult.OK Then
            Node = Node.Parent
            If frm.FParentID <> GroupID(Node) Then
                Do While Node.Parent IsNot Nothing
                    Node = Node.Parent
                Loop
            End If
            ReloadUserNode(Node)
        End If
        frm.Dispose()
    End Sub

    Private Sub cmdDelWorkGroup_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelWorkGroup.Click
        Dim Node As TreeNode = TreeView1.SelectedNode
        If Node Is Nothing OrElse Not Strings.Left(Node.Tag & "", 11) Like "User#-Group" Then Exit Sub
        If MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.Prompt.DelWorkGroup", "删除此组及其下级组和其中的项目吗？") & vbCrLf & Node.Text, MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Cnn.BeginTrans()
        Try
            DeleteUserGroup(Me.UserID, UserClass(Node), GroupID(Node))
            Cnn.CommitTrans()
            Node.Remove()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    Private Sub cmdDelWorkItem_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelWorkItem.Click
        Dim Node As TreeNode = TreeView1.SelectedNode
        Dim CommandType As String = "", CommandID As String = ""
        If UserClass(Node) = 0 OrElse Not Strings.Left(Node.Tag & "", 11) Like "User#-Item:" OrElse Not GetCommand(Node.Tag, CommandType, CommandID) Then Exit Sub
        If MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.Prompt.DelWorkItem", "删除此项目吗？") & vbCrLf & Node.Text, MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        DeleteUserCommand(Me.UserID, UserClass(Node), GroupID(Node.Parent), CommandType, CommandID)
        Node.Remove()
    End Sub

    Private Sub cmdAddWorkItem_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddWorkItem.Click
        ShowWorkItemMgr()
    End Sub

    Private Sub cmdWorkItemMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdWorkItemMgr.Click
        ShowWorkItemMgr()
    End Sub

    ''' <summary>
    ''' Items are added, removed and ordered in frmMyReportsMgr, opened on the group of the selected
    ''' node; the root is loaded afresh when it closes.
    ''' </summary>
    Private Sub ShowWorkItemMgr()
        Dim Node As TreeNode = TreeView1.SelectedNode
        If UserClass(Node) = 0 Then Exit Sub
        Dim frm As New frmMyReportsMgr
        frm.UserID = Me.UserID
        frm.FClass = UserClass(Node)
        frm.FParentID = GroupID(Node)
        frm.OwnerMenu = Me
        frm.ShowDialog()
        frm.Dispose()
        Do While Node.Parent IsNot Nothing
            Node = Node.Parent
        Loop
        ReloadUserNode(Node)
    End Sub

    ''' <summary>
    ''' Deletes a group with its subgroups (by FParentID) and the items in all of them. The caller
    ''' holds the transaction.
    ''' </summary>
    Friend Shared Sub DeleteUserGroup(ByVal UserID As Integer, ByVal FClass As Integer, ByVal FID As Integer)
        Dim dt As DataTable = Cnn.GetDataTable("Select FID from t_menu_tvw_user_group Where FUserID=" & UserID & " And FClass=" & FClass & " And FParentID=" & FID & " And FID<>" & FID)
        For Each dr As DataRow In dt.Rows
            DeleteUserGroup(UserID, FClass, dr("FID"))
        Next
        dt.Dispose()
        Dim Params As New EasyDBConnection.ParameterCollection
        Params.Add("@UserID", UserID, System.Data.SqlDbType.Int)
        Params.Add("@Class", FClass, System.Data.SqlDbType.Int)
        Params.Add("@ID", FID, System.Data.SqlDbType.Int)
        Cnn.Execute("Delete from t_menu_tvw_user_command Where FUserID=@UserID And FClass=@Class And FParentID=@ID", Params)
        Cnn.Execute("Delete from t_menu_tvw_user_group Where FUserID=@UserID And FClass=@Class And FID=@ID", Params)
    End Sub

    Friend Shared Sub DeleteUserCommand(ByVal UserID As Integer, ByVal FClass As Integer, ByVal ParentID As Integer, ByVal CommandType As String, ByVal CommandID As String)
        Dim Params As New EasyDBConnection.ParameterCollection
        Params.Add("@UserID", UserID, System.Data.SqlDbType.Int)
        Params.Add("@Class", FClass, System.Data.SqlDbType.Int)
        Params.Add("@ParentID", ParentID, System.Data.SqlDbType.Int)
        Params.Add("@Type", CommandType, System.Data.SqlDbType.NVarChar)
        Params.Add("@ID", CommandID, System.Data.SqlDbType.NVarChar)
        Cnn.Execute("Delete from t_menu_tvw_user_command Where FUserID=@UserID And FClass=@Class And FParentID=@ParentID And FCommandType=@Type And FCommandID=@ID", Params)
    End Sub
#End Region

End Class
