Partial Friend Class frmFunctionSet2
    Inherits System.Windows.Forms.Form

    Private Sub frmFunctionSet2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetFormLanguage("User.frmFunctionSet2", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)

        ' Each root's Name is the Case of tvwModule_AfterExpand that fills it; Tag 0 lists the top level, and the
        ' empty child gives the root an expand sign until then.
        AddModuleRoot("Basics", "基础资料", "Basic")
        AddModuleRoot("Asss", "辅助资料", "Ass")
        AddModuleRoot("Bills", "单据", "Bill")
        AddModuleRoot("Reports", "报表", "Report")
        AddModuleRoot("CustomFunctions", "其它权限", "CustomFunction")

        LoadUsers()
    End Sub

    Private Sub AddModuleRoot(ByVal NodeName As String, ByVal NodeText As String, ByVal ImageKey As String)
        Dim Node As TreeNode = tvwModule.Nodes.Add(NodeName, NodeText, ImageKey, ImageKey)
        Node.Tag = 0
        Node.Nodes.Add("")
    End Sub

    ''' <summary>
    ''' All users, then the user groups (without the reserved groups 1 and 2, as in frmUser) with their subgroups and
    ''' members. Tags are "U" or "G" followed by the FID, as in frmUser.
    ''' </summary>
    Private Sub LoadUsers()
        Dim dtbUser As DataTable
        Dim dtbGroup As DataTable
        Dim dtbRelation As DataTable
        Dim drUser As DataRow
        Dim Node As TreeNode

        dtbUser = m_Cnn.GetDataTable("Select FID,FUserName from t_User Order by FID")
        Node = tvwUsers.Nodes.Add("Users", "用户", "User", "User")
        For Each drUser In dtbUser.Rows
            Node.Nodes.Add("User", drUser("FUserName") & "", "User", "User").Tag = "U" & drUser("FID")
        Next
        Node.Expand()
        dtbUser.Dispose()

        dtbGroup = m_Cnn.GetDataTable("Select FID,FGroupName,IsNull(FParentID,0) as FParentID,FIndex from t_UserGroup Where FID>2")
        dtbRelation = m_Cnn.GetDataTable("Select a.FUserGroupID,u.FID,u.FUserName from t_UserGroupRelation a inner join t_User u on a.FUserID=u.FID")
        Node = tvwUsers.Nodes.Add("UserGroups", "用户组", "UserGroup", "UserGroup")
        AddUserGroupNodes(Node, 0, dtbGroup, dtbRelation)
        Node.Expand()
        dtbGroup.Dispose()
        dtbRelation.Dispose()
    End Sub

    Private Sub AddUserGroupNodes(ByVal ParentNode As TreeNode, ByVal ParentID As Integer, ByVal dtbGroup As DataTable, ByVal dtbRelation As DataTable)
        Dim drGroup As DataRow
        Dim drUser As DataRow
        Dim Node As TreeNode
        For Each drGroup In dtbGroup.Select("FParentID=" & ParentID, "FIndex,FID")
            Node = ParentNode.Nodes.Add("UserGroup", drGroup("FGroupName") & "", "UserGroup", "UserGroup")
            Node.Tag = "G" & drGroup("FID")
            AddUserGroupNodes(Node, drGroup("FID"), dtbGroup, dtbRelation)
            For Each drUser In dtbRelation.Select("FUserGroupID=" & drGroup("FID"), "FID")
                Node.Nodes.Add("User", drUser("FUserName") & "", "User", "User").Tag = "U" & drUser("FID")
            Next
        Next
    End Sub

End Class
