' Shows user groups and their users as a tree that loads level by level. Root groups come from
' t_UserGroup with parent 0, optionally limited by TopGroupIDFilter. Each group gets an unnamed
' placeholder child, which AfterExpand replaces with the subgroups and member users. Groups are
' keyed "G<groupID>" and users "G<groupID>U<userID>", so the same user can appear under several
' groups. SelectOrgnizeNode loads the ancestors of a node that is not yet in the tree, and
' CheckedUsers collects ticked users, reading group members from the database.
Imports Easy.Win.EasyGrid
Imports System.Data.SqlClient

Friend Class OrgnizeTreeView

    Private Sub OrgnizeTreeView_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterExpand
        ' An unnamed first child is the placeholder; a named one means this level is already
        ' loaded, so expanding again does not query the database twice.
        If e.Node.FirstNode.Name <> "" Then
            Exit Sub
        End If

        e.Node.FirstNode.Remove()
        ' Mid(Name, 2) drops the leading G, so key "G15" gives group ID 15.
        Dim dt As DataTable = Cnn.GetDataTable("Select FID,FGroupName from t_UserGroup Where FParentID=" & Val(Mid(e.Node.Name, 2)) & " Order By FIndex")
        For Each dr As DataRow In dt.Rows
            ' Each subgroup gets a placeholder child so it shows an expand sign before its
            ' contents are loaded.
            With e.Node.Nodes.Add("G" & dr("FID"), dr("FGroupName"), 0, 0)
                .Nodes.Add("")
            End With
        Next
        dt.Dispose()

        dt = Cnn.GetDataTable("Select a.FUserID,u.FUserName,IsNull(e.FName,'') as FEmpName from t_UserGroupRelation a inner join t_User u on a.FUserID=u.FID left outer join t_Employee e on u.FEmpID=e.FID Where a.FUserGroupID=" & Val(Mid(e.Node.Name, 2)))
        For Each dr As DataRow In dt.Rows
            '在EasyOA中要实现人员多群组显示，所以可以不用担心不同组下人员ID上的重复，也方便了上下移操作和避免了选人时的一些Bug
            e.Node.Nodes.Add("G" & Mid(e.Node.Name, 2) & "U" & dr("FUserID"), dr("FUserName") & IIf(dr("FEmpName") <> "" AndAlso dr("FEmpName") <> dr("FUserName"), "[" & dr("FEmpName") & "]", ""), 1, 1)
        Next
        dt.Dispose()
        dt = Nothing
    End Sub


    ''' <summary>
    ''' Roots are loaded only when Cnn is set, so an instance created at design time stays empty.
    ''' </summary>
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        If Not Cnn Is Nothing Then
            LoadRoot()
        End If
    End Sub

    Private m_TopGroupIDFilter As String
    ''' <summary>
    ''' 顶级组ID过滤（多个组ID用英文状态的逗号分开）
    ''' 
    ''' </summary>
    Public Property TopGroupIDFilter() As String
        Get
            Return m_TopGroupIDFilter
        End Get
        Set(ByVal Value As String)
            ' LoadRoot splices this value into an IN list as written, so it must be
            ' comma-separated numeric group IDs. The roots loaded by New are loaded again under a
            ' changed value; the designer's empty value leaves them as they are.
            If Value = m_TopGroupIDFilter Then Exit Property
            m_TopGroupIDFilter = Value
            If Not Cnn Is Nothing Then LoadRoot()
        End Set
    End Property

    
    Private Sub LoadRoot()
        ' Reloading clears the whole tree, dropping every expanded level and the current
        ' selection.
        Me.Nodes.Clear()
        'FID>2 是过滤Root组和集团管理员组
        Dim dt As DataTable = Cnn.GetDataTable("Select FID,FGroupName from t_UserGroup Where FParentID=0 And FID>2" & IIf(m_TopGroupIDFilter = "", "", " And FID In (" & m_TopGroupIDFilter & ")") & _
                                               " Order By FIndex")
        For Each dr As DataRow In dt.Rows
            With Me.Nodes.Add("G" & dr("FID"), dr("FGroupName"), 0, 0)
                .Nodes.Add("")
            End With
        Next
        dt.Dispose()
        dt = Nothing

        ' Expanding the first root fires AfterExpand, which loads its children at once.
        If Me.Nodes.Count > 0 Then Me.Nodes(0).Expand()
    End Sub

    ''' <summary>
    ''' 选择组织结构节点
    ''' </summary>
    ''' <param name="OrgnizeID">组织结构ID</param>
    ''' <returns>节点</returns>
    Public Function SelectOrgnizeNode(ByVal OrgnizeID As String) As Windows.Forms.TreeNode
        ' Find only searches nodes already loaded, so a miss falls back to LocateNode, which loads
        ' the path down to the node.
        Dim nodes As TreeNode() = Me.Nodes.Find(OrgnizeID, True)
        If nodes.Length() > 0 Then
            SelectOrgnizeNode = nodes(0)
        Else
            SelectOrgnizeNode = LocateNode(OrgnizeID)
        End If
        Me.SelectedNode = SelectOrgnizeNode
        If Not Me.SelectedNode Is Nothing Then Me.SelectedNode.EnsureVisible()
    End Function

    Private Function LocateNode(ByVal OrgnizeID As String) As Windows.Forms.TreeNode
        LocateNode = Nothing
        Dim ParentID As String = ""
        ' For a user key, the parent is the group part before U ("G15U7" gives "G15"); for a group
        ' key, the parent ID is read from the database, and 0 or empty leaves ParentID empty, so
        ' Nothing is returned.
        If InStr(OrgnizeID, "U") > 0 Then
            ParentID = Microsoft.VisualBasic.Left(OrgnizeID, InStr(OrgnizeID, "U") - 1)
        Else
            ParentID = Cnn.GetSingleValue("Select FParentID from t_UserGroup Where FID=" & Val(Mid(OrgnizeID, 2)))
            If Val(ParentID) > 0 Then
                ParentID = "G" & ParentID
            End If
        End If

        If ParentID <> "" Then
            Dim nodes As TreeNode() = Me.Nodes.Find(ParentID, True)
            If nodes.Length() > 0 Then
                LocateNode = nodes(0)
            Else
                ' The recursion climbs until it finds a loaded ancestor, and each level is
                ' expanded on the way back down, which loads the next level through AfterExpand.
                LocateNode = LocateNode(ParentID)
            End If
            If Not LocateNode Is Nothing Then
                LocateNode.Expand()
                nodes = LocateNode.Nodes.Find(OrgnizeID, True)
                If nodes.Length() > 0 Then
                    Return nodes(0)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The users ticked (CheckBoxes) as "G&lt;group&gt;U&lt;user&gt;" keys, each once; a ticked group gives every
    ''' user of it and of the groups below it, loaded or not.
    ''' </summary>
    Friend Function CheckedUsers() As List(Of String)
        Dim Users As New List(Of String)
        AddCheckedUsers(Me.Nodes, Users)
        Return Users
    End Function

    Private Sub AddCheckedUsers(ByVal Nodes As TreeNodeCollection, ByVal Users As List(Of String))
        For Each Node As TreeNode In Nodes
            ' Placeholder nodes have no name and are skipped.
            If Node.Name = "" Then Continue For
            If Node.Checked Then
                If InStr(Node.Name, "U") > 0 Then
                    If Not Users.Contains(Node.Name) Then Users.Add(Node.Name)
                Else
                    ' A ticked group is resolved from the database rather than from its child
                    ' nodes, so members of levels never expanded are still included.
                    AddGroupUsers(CInt(Val(Mid(Node.Name, 2))), Users)
                End If
            End If
            ' Children are visited even under a ticked group, and the Contains checks stop a user
            ' already added from this group key being added twice.
            AddCheckedUsers(Node.Nodes, Users)
        Next
    End Sub

    Private Sub AddGroupUsers(ByVal GroupID As Integer, ByVal Users As List(Of String))
        ' The key uses the group the membership row belongs to, so a user in two subgroups yields
        ' two distinct keys.
        For Each dr As DataRow In ModMain.GetTable(Cnn, "Select FUserID from t_UserGroupRelation Where FUserGroupID=@p0", GroupID).Rows
            If Not Users.Contains("G" & GroupID & "U" & dr("FUserID")) Then Users.Add("G" & GroupID & "U" & dr("FUserID"))
        Next
        ' Each child group is collected in turn through the same method.
        For Each dr As DataRow In ModMain.GetTable(Cnn, "Select FID from t_UserGroup Where FParentID=@p0", GroupID).Rows
            AddGroupUsers(dr("FID"), Users)
        Next
    End Sub

End Class
