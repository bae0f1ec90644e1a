''' <summary>
''' Chooses the operators of a workflow step: user groups ("G" + group ID) and users of a group
''' ("G" + group ID + "U" + user ID) checked in a tree. Orgnize holds the choice going in and out.
''' </summary>
Public Class frmOrgnizeMultiSel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the keys to check when the tree is built and, after OK, the keys of the nodes checked
    ''' at that moment. A caller fills it before showing the form and reads it afterwards.
    ''' </summary>
    Public Orgnize As New List(Of String)
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents btnOk As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.SetBounds(8, 8, 324, 330)
        Me.TreeView1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.Add(Me.TreeView1)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "选择操作员", 340, 380)
    End Sub

    Private Sub frmOrgnizeMultiSel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starting at parent ID 0 means only groups whose FParentID is 0 become root nodes. Deeper
        ' groups arrive through the recursion.
        AddGroups(TreeView1.Nodes, 0)
        TreeView1.ExpandAll()
    End Sub

    Private Sub AddGroups(ByVal Nodes As TreeNodeCollection, ByVal ParentID As Integer)
        ' Each group becomes a node keyed "G" plus its ID. Its users are added beneath it first,
        ' and then its child groups recurse under the same node, so users are listed before
        ' subgroups.
        For Each dr As DataRow In ModDesign.GetTable(Cnn, "Select FID,FGroupName from t_UserGroup Where FParentID=@p0 Order by FIndex", ParentID).Rows
            Dim Key As String = "G" & dr("FID")
            Dim Node As TreeNode = Nodes.Add(Key, dr("FGroupName") & "")
            Node.Checked = Orgnize.Contains(Key)
            For Each du As DataRow In ModDesign.GetTable(Cnn, "Select a.FID,a.FUserName from t_User a inner join t_UserGroupRelation r on a.FID=r.FUserID Where r.FUserGroupID=@p0 Order by r.FIndex", dr("FID")).Rows
                ' A user who belongs to two groups gets two nodes with different keys, e.g. "G3U7"
                ' and "G5U7", and each is checked on its own.
                Dim UserKey As String = Key & "U" & du("FID")
                Nodes(Key).Nodes.Add(UserKey, du("FUserName") & "").Checked = Orgnize.Contains(UserKey)
            Next
            AddGroups(Node.Nodes, dr("FID"))
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Clearing first makes the result exactly what is checked now. Keys the caller passed in
        ' but the user unchecked are dropped.
        Orgnize.Clear()
        CollectChecked(TreeView1.Nodes)
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Walks depth first and adds a parent's key before those of its children, so group keys come
    ''' before the user keys below them.
    ''' </summary>
    Private Sub CollectChecked(ByVal Nodes As TreeNodeCollection)
        For Each n As TreeNode In Nodes
            If n.Checked Then Orgnize.Add(n.Name)
            CollectChecked(n.Nodes)
        Next
    End Sub

End Class
