''' <summary>
''' Builds a tree of user groups and users from which one approver is picked for a document's check
''' step, and hands the chosen node key back through LeaderID. Keys take three forms: "G&lt;id&gt;"
''' for a group, "U&lt;id&gt;" for a user, and "G&lt;group&gt;U&lt;user&gt;" for a user under a
''' group. The Load handler decides which keys are candidates, and AddLeader and AddChild gather
''' them. AddOperatorToTvw turns each key into a node, creating any missing parent groups first.
''' Only user nodes enable OK, and a double-click goes through the same OK path.
''' </summary>
Friend Class frmSelExamineLeader
    Friend DocInfoID As String
    Friend ChkStep As Short
    ''' <summary>
    ''' The key of the approver chosen with OK. Mono's TreeView no longer answers SelectedNode once
    ''' the closed dialog's handle is gone, so callers read the choice here.
    ''' </summary>
    Friend LeaderID As String = ""

    Private Sub frmSelExamineLeader_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        ' When there is no document, or the step is flagged to go to the direct leader, the
        ' candidate is the current user's leader; otherwise the step's configured organisations
        ' are listed.
        If DocInfoID = "" Then
            AddLeader("U" & UserID)
        ElseIf CBool(Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "' And FStep=" & ChkStep)) Then
            AddLeader("U" & UserID)
        Else
            ' FOrgnizeID joins the type letter to the number, e.g. "G5" or "U7". A group entry
            ' also gets its whole subtree through AddChild, while a user entry gets only its own
            ' node.
            Dim dt As DataTable = Cnn.GetDataTable("Select FOrgnizeID=FOrgnizeType+cast(FOrgnizeID as varchar(10)) from t_OA_DocChkStepOrg Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "' And FStep=" & ChkStep)
            If dt.Rows.Count > 0 Then
                Dim row As DataRow
                For Each row In dt.Rows
                    If InStr(CStr(row("FOrgnizeID")), "U") > 0 Then
                        AddOperatorToTvw(row("FOrgnizeID"))
                    Else
                        AddOperatorToTvw(row("FOrgnizeID"))
                        AddChild(CInt(Mid(row("FOrgnizeID"), 2)))
                    End If
                Next
            Else
                AddLeader("U" & UserID)
            End If
        End If

        tvwOperator.ExpandAll()
    End Sub

    ''' <summary>
    ''' Adds the leader of ID, which may be a user or a group key. A user leader is placed under
    ''' each of their groups with an ID above 2, so leader "U7" in group 5 gives "G5U7". A group
    ''' leader adds the group and every member. A leader equal to ID, or no leader at all, adds
    ''' nothing.
    ''' </summary>
    Private Sub AddLeader(ByVal ID As String)
        Dim strLeaderID As String

        If Microsoft.VisualBasic.Left(ID, 1) = "U" Then
            strLeaderID = Cnn.GetSingleValue("Select FLeaderID from t_User Where FID=" & Val(Mid(ID, 2)))

            ' Without a personal leader, the query falls back to the leader of any group of the
            ' current user (UserID, not ID) that has one set.
            If strLeaderID = "" Then
                strLeaderID = Cnn.GetSingleValue("Select FLeaderID from t_UserGroupRelation a left outer join t_UserGroup b on a.FUserGroupID=b.FID Where a.FUserID=" & UserID & " And IsNull(b.FLeaderID,'')<>''")
            End If
        Else
            strLeaderID = Cnn.GetSingleValue("Select FLeaderID from t_UserGroup Where FID=" & Val(Mid(ID, 2)))
        End If

        Dim rst As DataTable
        Dim row As DataRow
        Dim rstGroupUser As DataTable
        Dim rowGroupUser As DataRow

        If strLeaderID <> "" Then
            If strLeaderID = ID Then
                Exit Sub
            ElseIf Microsoft.VisualBasic.Left(strLeaderID, 1) = "U" Then
                rst = Cnn.GetDataTable("Select a.FUserGroupID,b.FGroupName from t_UserGroupRelation a inner join t_UserGroup b on a.FUserGroupID=b.FID Where a.FUserID=" & Val(Mid(strLeaderID, 2)) & " And FUserGroupID>2")

                For Each row In rst.Rows
                    AddOperatorToTvw("G" & row("FUserGroupID") & strLeaderID)
                Next

                rst.Dispose()
                rst = Nothing
            Else
                AddOperatorToTvw(strLeaderID)
                rstGroupUser = Cnn.GetDataTable("Select FUserID from t_UserGroupRelation Where FUserGroupID=" & Val(Mid(strLeaderID, 2)))
                For Each rowGroupUser In rstGroupUser.Rows
                    AddOperatorToTvw(strLeaderID & "U" & rowGroupUser("FUserID"))
                Next
                rstGroupUser.Dispose()
                rstGroupUser = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the node for ID, creating it only if the key is not already somewhere in the tree.
    ''' The result starts as the TreeView itself, so a parent of 0 adds the node at the root; Nodes
    ''' is reached late-bound on either a TreeView or a TreeNode. A missing row adds nothing and
    ''' returns the TreeView.
    ''' </summary>
    Private Function AddOperatorToTvw(ByVal ID As String) As Object
        AddOperatorToTvw = tvwOperator

        Dim arrNode() As TreeNode = tvwOperator.Nodes.Find(ID, True)
        If arrNode.Length = 0 Then
            Dim rowItem As DataRow
            Dim sqlString As String

            If InStr(ID, "U") = 0 Then
                sqlString = "Select FType=0,FParentID,FGroupName As FName from t_UserGroup Where FID=" & Val(Mid(ID, 2))
            Else
                ' For "G5U7", Val("5U") gives parent group 5 ("U7" gives 0, the root), and the text
                ' after "U" gives user 7.
                sqlString = "Select FType=1,FParentID=" & Val(Mid(ID, 2, InStr(ID, "U") - 1)) & ",a.FUserName+case when not e.FName is null and a.FUserName<>e.FName then '['+e.FName+']' else '' end As FName from t_User a left outer join t_Employee e on a.FEmpID=e.FID Where a.FID=" & Val(Mid(ID, InStr(ID, "U") + 1))
            End If

            rowItem = Cnn.GetSingleRow(sqlString)
            If Not rowItem Is Nothing Then
                Dim arrParentNode() As TreeNode = tvwOperator.Nodes.Find("G" & rowItem("FParentID"), True)
                ' A missing parent group is created first by recursion, so "G5U7", whose group 5
                ' sits under root group 2, builds G2, then G5, then the user.
                If arrParentNode.Length = 0 Then
                    If rowItem("FParentID") <> 0 Then
                        AddOperatorToTvw = AddOperatorToTvw("G" & rowItem("FParentID"))
                    End If
                Else
                    AddOperatorToTvw = arrParentNode(0)
                End If

                ' FType (0 for a group, 1 for a user) serves as both the image index and the
                ' selected image index.
                AddOperatorToTvw = AddOperatorToTvw.Nodes.Add(ID, rowItem("FName"), rowItem("FType"), rowItem("FType"))
            End If
        Else
            AddOperatorToTvw = arrNode(0)
        End If
    End Function

    ''' <summary>
    ''' Works depth-first: each child group in FIndex order with its own subtree, then this group's
    ''' users keyed "G&lt;group&gt;U&lt;user&gt;", so users follow subgroups.
    ''' </summary>
    Private Sub AddChild(ByVal GroupID As Integer)
        Dim rsTable As DataTable = Cnn.GetDataTable("Select FID,FGroupName from t_UserGroup Where FParentID=" & GroupID & " Order By FIndex")
        Dim row As DataRow

        For Each row In rsTable.Rows
            AddOperatorToTvw("G" & row("FID"))
            AddChild(CInt(row("FID")))
        Next
        rsTable.Dispose()

        rsTable = Cnn.GetDataTable("Select FUserID from t_UserGroupRelation Where FUserGroupID=" & GroupID & " Order By FIndex")
        For Each row In rsTable.Rows
            AddOperatorToTvw("G" & GroupID & "U" & row("FUserID"))
        Next

        rsTable.Dispose()
        rsTable = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        If tvwOperator.SelectedNode Is Nothing Then
            MsgBox("请选择一个审批人！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If

        ' The key may be "G5U7" or "U7"; the user number is the text after "U".
        LeaderID = tvwOperator.SelectedNode.Name
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        ' Cancel leaves LeaderID unchanged.
        Me.Close()
    End Sub

    Private Sub tvwOperator_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwOperator.AfterSelect
        ' Group keys contain no "U", so only user nodes can be confirmed.
        btnOK.Enabled = tvwOperator.SelectedNode.Name.IndexOf("U") >= 0
    End Sub

    Private Sub tvwOperator_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwOperator.DoubleClick
        If btnOK.Enabled Then btnOK_Click(btnOK, e)
    End Sub
End Class
