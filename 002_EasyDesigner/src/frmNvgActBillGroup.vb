Imports System.Windows.Forms

''' <summary>
''' Picks the main-menu nodes that show a navigation layer. TreeView1.Nodes(0) holds the menu nodes
''' with their codes in Tag (UserMgr, AccountMgr, CodeFormatSet, BasicSet, Bas, Ass and the groups
''' "B-Group:id", "A-Group:id", "T-Group:id", "T-Group-List:id", "R-Group:id", "UDF-Group:id");
''' checking Nodes(1) ("无") means no node. ActiveNodeID, when set before showing, pre-checks its codes.
''' </summary>
Public Class frmNvgActBillGroup
    Inherits Form

    ''' <summary>
    ''' Holds the codes to pre-check, comma separated, or "无" to check Nodes(1). It is read only in
    ''' Load, so it must be set before the form is shown; an empty value checks nothing.
    ''' </summary>
    Public ActiveNodeID As String = ""

    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        Me.Text = "激活节点"
        Me.ClientSize = New Size(340, 440)
        Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        TreeView1 = New TreeView With {.Location = New Point(8, 8), .Size = New Size(324, 384), .CheckBoxes = True, _
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        ' The OK button closes the dialog with OK without any checks; the caller reads the check
        ' states straight from TreeView1.
        btnOK = New System.Windows.Forms.Button With {.Text = "确定", .Location = New Point(176, 404), .Size = New Size(75, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .DialogResult = DialogResult.OK}
        btnCancel = New System.Windows.Forms.Button With {.Text = "取消", .Location = New Point(256, 404), .Size = New Size(75, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {TreeView1, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub frmNvgActBillGroup_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The order of the root nodes matters: the menu root must be Nodes(0) and "无" Nodes(1),
        ' because AfterCheck and the caller find them by index.
        Dim Menu As TreeNode = TreeView1.Nodes.Add("主菜单")
        TreeView1.Nodes.Add("无")
        ' Each entry is "Code|Caption": the caption becomes the node text and the code its Tag, so
        ' the first entry gives Tag "UserMgr".
        For Each s As String In New String() {"UserMgr|操作用户及权限设置", "AccountMgr|帐套管理", "CodeFormatSet|编码格式管理", "BasicSet|所有基础资料"}
            Menu.Nodes.Add(New TreeNode(Split(s, "|")(1)) With {.Tag = Split(s, "|")(0)})
        Next
        Dim Bas As New TreeNode("基础资料") With {.Tag = "Bas"}
        Dim Ass As New TreeNode("辅助资料") With {.Tag = "Ass"}
        Menu.Nodes.Add(Bas)
        Menu.Nodes.Add(Ass)
        AddGroups(Bas, "Basic", "B-Group:", "")
        AddGroups(Ass, "Ass", "A-Group:", "")
        ' These container nodes get no Tag, so CheckCodes never checks them. The Bill groups are
        ' loaded twice, once as bills and once as bill lists with their own prefix and the "(列表)"
        ' suffix.
        AddGroups(Menu.Nodes.Add("单据"), "Bill", "T-Group:", "")
        AddGroups(Menu.Nodes.Add("单据列表"), "Bill", "T-Group-List:", "(列表)")
        AddGroups(Menu.Nodes.Add("报表"), "Report", "R-Group:", "")
        AddGroups(Menu.Nodes.Add("自定义命令"), "UDFCmd", "UDF-Group:", "")
        ' Other values are wrapped in commas so that only whole codes match. For example,
        ' ",Bas,B-Group:12," matches Tag "B-Group:12" but not "B-Group:1".
        If ActiveNodeID = "无" Then
            TreeView1.Nodes(1).Checked = True
        ElseIf ActiveNodeID <> "" Then
            CheckCodes(Menu, "," & ActiveNodeID & ",")
        End If
        Menu.ExpandAll()
    End Sub

    Private Sub AddGroups(ByVal Parent As TreeNode, ByVal FClass As String, ByVal Prefix As String, ByVal Suffix As String)
        Try
            ' FClass comes only from the fixed strings in Load. A failing query is swallowed,
            ' which leaves that group empty.
            For Each dr As DataRow In ModMain.Cnn.GetDataTable("Select FID,FName from t_menu_tvw_group Where FClass='" & FClass & "' Order by FCode").Rows
                Parent.Nodes.Add(New TreeNode(dr("FName") & Suffix) With {.Tag = Prefix & dr("FID")})
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckCodes(ByVal Parent As TreeNode, ByVal Codes As String)
        For Each n As TreeNode In Parent.Nodes
            ' The walk recurses into every child whether or not it matched, so codes are found at
            ' any depth.
            If n.Tag IsNot Nothing AndAlso InStr(Codes, "," & n.Tag & ",") > 0 Then n.Checked = True
            CheckCodes(n, Codes)
        Next
    End Sub

    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        ' "无" and the menu nodes exclude each other.
        If e.Action = TreeViewAction.Unknown OrElse Not e.Node.Checked Then Exit Sub
        If e.Node Is TreeView1.Nodes(1) Then
            UncheckAll(TreeView1.Nodes(0))
        Else
            TreeView1.Nodes(1).Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Clears every descendant, not only the direct children. Each change made here returns early
    ''' in AfterCheck.
    ''' </summary>
    Private Sub UncheckAll(ByVal Parent As TreeNode)
        For Each n As TreeNode In Parent.Nodes
            n.Checked = False
            UncheckAll(n)
        Next
    End Sub

End Class
