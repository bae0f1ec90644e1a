''' <summary>
''' 我的报表管理 (EasyMenu.MyReportsMgr) and, with FClass 1, the work tasks of "我的工作": the
''' commands of the menu on the left, the user's groups and items (t_menu_tvw_user_command) on the
''' right. Items are added to the selected group, removed and put in order (FIndex); groups are
''' edited from the menu's context commands. The left tree and the item captions are loaded by
''' the menu's own loaders, so the texts, rights and icons are those of the menu.
''' </summary>
Partial Friend Class frmMyReportsMgr

    ''' <summary>
    ''' The caller sets it; the items shown are those of the menu's user (ModMainMenu.UserID).
    ''' </summary>
    Friend UserID As Integer = ModMainMenu.UserID
    Friend FClass As Integer = 2    '分类 1，工作任务 2，报表
    Friend FParentID As Integer     '打开时选中的组
    ''' <summary>
    ''' The menu whose loaders fill the trees; without one (EasyMenu.MyReportsMgr) the form makes
    ''' its own and disposes it on close.
    ''' </summary>
    Friend OwnerMenu As MainMenu
    Private m_OwnMenu As Boolean

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub frmMyReportsMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetFormLanguage("MainWin.EasyMenu.frmMyReportsMgr", Me)
        EasyUser.SetSkin(Me)
        If OwnerMenu Is Nothing Then
            OwnerMenu = New MainMenu
            m_OwnMenu = True
        End If
        tvwCommands.ImageList = OwnerMenu.TreeView.ImageList
        tvwMine.ImageList = OwnerMenu.TreeView.ImageList

        If FClass = 1 Then
            Me.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.frmMyReportsMgr.Text1", "我的工作--管理")
            AddRoot("基础设置", "MainWin.EasyMenu.BasicSet", 4)
            AddRoot("管理模块", "MainWin.EasyMenu.Work", 10)
            If Cnn.GetSingleValue("Select count(*) from t_menu_tvw_udf_command Where FUsed=1 And FParentID>=0") > 0 Then AddRoot("辅助模块", "MainWin.EasyMenu.AssWork", 16)
            AddRoot("批量处理", "MainWin.EasyMenu.BillList", 11)
        Else
            Me.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.frmMyReportsMgr.Text2", "我的报表--管理")
        End If
        AddRoot("报表查询", "MainWin.EasyMenu.Report", 13)

        ' The root is tagged as in the menu, so the menu's loader fills it and its groups.
        Dim Root As TreeNode
        If FClass = 1 Then
            Root = tvwMine.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.MyWork", "我的工作"))
        Else
            Root = tvwMine.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.MyReport", "我的报表"))
        End If
        Root.Tag = "User" & FClass
        Root.ImageIndex = FClass - 1
        Root.SelectedImageIndex = FClass - 1
        Root.Nodes.Add("")
        OwnerMenu.LoadNode(Root)
        Root.Expand()
        tvwMine.SelectedNode = FindGroup(Root, FParentID)
    End Sub

    Private Sub AddRoot(ByVal Key As String, ByVal LanguageKey As String, ByVal ImageIndex As Integer)
        Dim Node As TreeNode = tvwCommands.Nodes.Add(Key, EasyUser.GetLanguageText(LanguageKey, Key))
        Node.Tag = Key
        Node.ImageIndex = ImageIndex
        Node.SelectedImageIndex = ImageIndex
        Node.Nodes.Add("")
    End Sub

    ''' <summary>
    ''' Opens the groups from the root down to the group FID and returns its node; the root when the
    ''' group is 0 or not found.
    ''' </summary>
    Private Function FindGroup(ByVal Root As TreeNode, ByVal FID As Integer) As TreeNode
        Dim Path As New List(Of Integer)
        Do While FID > 0 AndAlso Not Path.Contains(FID)
            Path.Insert(0, FID)
            FID = Val(Cnn.GetSingleValue("Select FParentID from t_menu_tvw_user_group Where FID=" & FID) & "")
        Loop
        Dim Node As TreeNode = Root, Found As TreeNode
        For Each ID As Integer In Path
            OwnerMenu.LoadNode(Node)
            Found = Nothing
            For Each Child As TreeNode In Node.Nodes
                If Child.Tag = "User" & FClass & "-Group" & ID Then
                    Found = Child
                    Exit For
                End If
            Next
            If Found Is Nothing Then Exit For
            Node.Expand()
            Node = Found
        Next
        Return Node
    End Function

    Private Sub tvwCommands_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwCommands.AfterExpand
        OwnerMenu.LoadNode(e.Node)
    End Sub

    Private Sub tvwMine_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwMine.AfterExpand
        OwnerMenu.LoadNode(e.Node)
    End Sub

    Private Shared Function IsItem(ByVal Node As TreeNode) As Boolean
        Return Node IsNot Nothing AndAlso Strings.Left(Node.Tag & "", 11) Like "User#-Item:"
    End Function

    ''' <summary>
    ''' Adds the command selected on the left to the selected group (or to the group of the selected
    ''' item) as its last item; a command already in that group is only selected.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim CommandType As String = "", CommandID As String = ""
        Dim Source As TreeNode = tvwCommands.SelectedNode
        If Source Is Nothing OrElse Not MainMenu.GetCommand(Source.Tag & "", CommandType, CommandID) Then
            MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.frmMyReportsMgr.Prompt1", "请在左边选择要添加的项目！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        Dim Group As TreeNode = tvwMine.SelectedNode
        If Group Is Nothing Then Group = tvwMine.Nodes(0)
        If IsItem(Group) Then Group = Group.Parent
        OwnerMenu.LoadNode(Group)

        Dim Tag As String = "User" & FClass & "-Item:" & CommandType & ":" & CommandID
        For Each Child As TreeNode In Group.Nodes
            If Child.Tag = Tag Then
                tvwMine.SelectedNode = Child
                Exit Sub
            End If
        Next

        Dim Params As New EasyDBConnection.ParameterCollection
        Params.Add("@UserID", UserID, System.Data.SqlDbType.Int)
        Params.Add("@Class", FClass, System.Data.SqlDbType.Int)
        Params.Add("@ParentID", MainMenu.GroupID(Group), System.Data.SqlDbType.Int)
        Params.Add("@Type", CommandType, System.Data.SqlDbType.NVarChar)
        Params.Add("@ID", CommandID, System.Data.SqlDbType.NVarChar)
        Params.Add("@Index", Group.Nodes.Count + 1, System.Data.SqlDbType.Int)
        Cnn.Execute("Insert Into t_menu_tvw_user_command(FUserID,FClass,FParentID,FCommandType,FCommandID,FIndex) Values(@UserID,@Class,@ParentID,@Type,@ID,@Index)", Params)

        Dim Node As TreeNode = Group.Nodes.Add(Source.Text)
        Node.Tag = Tag
        Node.ImageIndex = Source.ImageIndex
        Node.SelectedImageIndex = Source.SelectedImageIndex
        Group.Expand()
        tvwMine.SelectedNode = Node
        SaveOrder(Group)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim CommandType As String = "", CommandID As String = ""
        Dim Node As TreeNode = tvwMine.SelectedNode
        If Not IsItem(Node) OrElse Not MainMenu.GetCommand(Node.Tag, CommandType, CommandID) Then Exit Sub
        If MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.Prompt.DelWorkItem", "删除此项目吗？") & vbCrLf & Node.Text, MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        MainMenu.DeleteUserCommand(UserID, FClass, MainMenu.GroupID(Node.Parent), CommandType, CommandID)
        Node.Remove()
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveItem(True)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveItem(False)
    End Sub

    ''' <summary>
    ''' Swaps the selected item with the item above or below it. Groups stay above the items (the
    ''' menu lists them first), so an item only changes places with another item.
    ''' </summary>
    Private Sub MoveItem(ByVal Up As Boolean)
        Dim Node As TreeNode = tvwMine.SelectedNode
        If Not IsItem(Node) Then Exit Sub
        Dim Other As TreeNode
        If Up Then Other = Node.PrevNode Else Other = Node.NextNode
        If Not IsItem(Other) Then Exit Sub
        Dim Group As TreeNode = Node.Parent
        Dim Index As Integer = Other.Index
        Node.Remove()
        Group.Nodes.Insert(Index, Node)
        tvwMine.SelectedNode = Node
        SaveOrder(Group)
    End Sub

    ''' <summary>
    ''' Numbers the items of a group 1, 2, … in the order shown (the menu lists them by FIndex).
    ''' </summary>
    Private Sub SaveOrder(ByVal Group As TreeNode)
        Dim Index As Integer, CommandType As String = "", CommandID As String = ""
        For Each Child As TreeNode In Group.Nodes
            If IsItem(Child) AndAlso MainMenu.GetCommand(Child.Tag, CommandType, CommandID) Then
                Index += 1
                Dim Params As New EasyDBConnection.ParameterCollection
                Params.Add("@Index", Index, System.Data.SqlDbType.Int)
                Params.Add("@UserID", UserID, System.Data.SqlDbType.Int)
                Params.Add("@Class", FClass, System.Data.SqlDbType.Int)
                Params.Add("@ParentID", MainMenu.GroupID(Group), System.Data.SqlDbType.Int)
                Params.Add("@Type", CommandType, System.Data.SqlDbType.NVarChar)
                Params.Add("@ID", CommandID, System.Data.SqlDbType.NVarChar)
                Cnn.Execute("Update t_menu_tvw_user_command Set FIndex=@Index Where FUserID=@UserID And FClass=@Class And FParentID=@ParentID And FCommandType=@Type And FCommandID=@ID", Params)
            End If
        Next
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmMyReportsMgr_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_OwnMenu Then
            OwnerMenu.Dispose()
            OwnerMenu = Nothing
        End If
    End Sub
End Class
