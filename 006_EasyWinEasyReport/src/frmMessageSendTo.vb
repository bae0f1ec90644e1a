' Lets the user pick message recipients from a tree of user groups and their members, then inserts
' one unread t_Message row per recipient. Groups load when the form opens, each with an empty
' placeholder child, and a group's members are fetched only when it is first expanded. Checking a
' node copies its state to all nodes below it. The caller sets Message and Links before pressing
' OK.
Imports Easy.Win.EasyBase
Friend Class frmMessageSendTo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message and Links are written into every inserted row.
    ''' </summary>
    Friend Message As String
    Friend Links As String

    Private Sub frmMessageSendTo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Report.frmMessageSendTo", Me)

        ' btnOK walks this root's children, so all groups must hang under it.
        Dim Node As TreeNode = tvwUsers.Nodes.Add("全部")
        Node.ImageIndex = 0
        Dim DT As DataTable = CnnMain.GetDataTable("Select FID,FGroupName from t_UserGroup Order By FID")
        For Each R As DataRow In DT.Rows
            ' The key is "UG" plus the group ID; Mid(Name, 3) later removes the prefix, so "UG12"
            ' gives 12.
            Dim SubNode As TreeNode = Node.Nodes.Add("UG" & R("FID"), R("FGroupName"), 0)
            ' An empty-text child makes the group expandable and marks its members as not yet
            ' loaded.
            SubNode.Nodes.Add("")
        Next
        DT.Dispose()
        DT = Nothing
        Node.Expand()

    End Sub

    ''' <summary>
    ''' Setting Checked here raises AfterCheck with Action Unknown, which the handler ignores, so
    ''' the recursion runs only once.
    ''' </summary>
    Private Sub SetChildNodeChecked(ByVal Node As TreeNode)
        Dim SubNode As TreeNode
        For Each SubNode In Node.Nodes
            SubNode.Checked = Node.Checked
            SetChildNodeChecked(SubNode)
        Next
    End Sub

    Private Sub tvwUsers_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwUsers.AfterCheck
        If Not e.Action = TreeViewAction.Unknown Then
            SetChildNodeChecked(e.Node)
        End If
    End Sub

    Private Sub tvwUsers_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwUsers.AfterExpand
        ' A non-empty first child means the members are already loaded.
        If Not e.Node.FirstNode.Text = "" Then Exit Sub
        e.Node.FirstNode.Remove()
        Dim DT As DataTable = CnnMain.GetDataTable("Select a.FUserID,b.FUserName from t_UserGroupRelation a left outer join t_User b on a.FUserID=b.FID Where a.FUserGroupID=" & Val(Mid(e.Node.Name, 3)) & " And b.FDisabled=0 Order by a.FUserID")
        For i As Integer = 0 To DT.Rows.Count - 1
            ' The member node's key is the user ID, which btnOK uses as the receiver.
            Dim SubNode As TreeNode = e.Node.Nodes.Add(DT.Rows(i)("FUserID"), DT.Rows(i)("FUserName"))
            SubNode.ImageIndex = 1
            SubNode.SelectedImageIndex = 1
            ' New members take the group's current check state.
            SubNode.Checked = e.Node.Checked
        Next
        DT.Dispose()
        DT = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Num As Integer
        For Each Node As TreeNode In tvwUsers.Nodes(0).Nodes
            ' A group whose member list loaded empty has no children and is skipped.
            If Node.FirstNode Is Nothing Then Continue For
            ' Groups that were expanded send only to the members checked one by one.
            If Not Node.FirstNode.Text = "" Then
                For Each SubNode As TreeNode In Node.Nodes
                    If SubNode.Checked Then
                        CnnMain.Execute("Insert Into t_Message(FSendTime,FSendUserID,FReceUserID,FMessageText,FLinks,FRead)Values(convert(varchar(19),getdate(),120)," & UserID & "," & SubNode.Name & ",'" & EasyFc.SQLEncode(Message) & "','" & EasyFc.SQLEncode(Links) & "',0)")
                        Num += 1
                    End If
                Next
            Else
                ' For an unexpanded group, a check means every enabled member, queried now.
                If Node.Checked Then
                    Dim DT As DataTable = CnnMain.GetDataTable("Select a.FUserID from t_UserGroupRelation a left outer join t_User b on a.FUserID=b.FID Where a.FUserGroupID=" & Val(Mid(Node.Name, 3)) & " And b.FDisabled=0")
                    For Each R As DataRow In DT.Rows
                        CnnMain.Execute("Insert Into t_Message(FSendTime,FSendUserID,FReceUserID,FMessageText,FLinks,FRead)Values(convert(varchar(19),getdate(),120)," & UserID & "," & R("FUserID") & ",'" & EasyFc.SQLEncode(Message) & "','" & EasyFc.SQLEncode(Links) & "',0)")
                    Next
                    Num += DT.Rows.Count
                    DT.Dispose()
                    DT = Nothing
                End If
            End If
        Next
        ' The dialog closes with OK only after at least one message was inserted; otherwise it
        ' stays open.
        If Num > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
