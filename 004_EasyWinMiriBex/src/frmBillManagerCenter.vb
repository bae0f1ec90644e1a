''' <summary>
''' The bill management centre (BillMgrCenter): the bill groups (t_menu_tvw_group, class Bill) and
''' the bill templates under them (t_m_form, class 0) that the user may see, as a tree. A template
''' opens its list (double click, Enter or the list button) or a new bill.
''' </summary>
Friend Class frmBillManagerCenter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Group nodes are tagged "G" plus the group's FID and template nodes "T" plus FTemplateID; the
    ''' placeholder child under an unopened group has no Tag.
    ''' </summary>
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents PanelButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnList As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbClientName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbAccountName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbUserName As System.Windows.Forms.ToolStripStatusLabel

    ''' <summary>
    ''' The tree is added first, so it docks last and fills the space the right-hand button panel
    ''' and the status strip leave.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        TreeView1 = New System.Windows.Forms.TreeView
        PanelButtons = New System.Windows.Forms.FlowLayoutPanel
        btnList = New System.Windows.Forms.Button
        btnNew = New System.Windows.Forms.Button
        btnClose = New System.Windows.Forms.Button
        StatusStrip1 = New System.Windows.Forms.StatusStrip
        stbState = New System.Windows.Forms.ToolStripStatusLabel
        stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        stbAccountName = New System.Windows.Forms.ToolStripStatusLabel
        stbUserName = New System.Windows.Forms.ToolStripStatusLabel
        Me.SuspendLayout()
        TreeView1.Dock = DockStyle.Fill
        ' Keeps the chosen template highlighted while focus is on the buttons.
        TreeView1.HideSelection = False
        TreeView1.Name = "TreeView1"
        btnList.Text = "单据列表(&L)"
        btnList.Width = 110
        btnNew.Text = "新增单据(&N)"
        btnNew.Width = 110
        btnClose.Text = "关闭(&C)"
        btnClose.Width = 110
        PanelButtons.FlowDirection = FlowDirection.TopDown
        PanelButtons.Dock = DockStyle.Right
        PanelButtons.Width = 124
        PanelButtons.Padding = New Padding(4)
        PanelButtons.Controls.AddRange(New Control() {btnList, btnNew, btnClose})
        stbState.Spring = True
        stbState.TextAlign = ContentAlignment.MiddleLeft
        StatusStrip1.Items.AddRange(New ToolStripItem() {stbState, stbClientName, stbAccountName, stbUserName})
        Me.Controls.Add(TreeView1)
        Me.Controls.Add(PanelButtons)
        Me.Controls.Add(StatusStrip1)
        Me.ClientSize = New Size(520, 460)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "frmBillManagerCenter"
        ' Esc presses btnClose, which closes the form.
        Me.CancelButton = btnClose
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub frmBillManagerCenter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If EasyUser.Skin IsNot Nothing Then EasyUser.SetSkin(Me)
        ' The status strip gets operator, company and account before the tree is read; "就绪"
        ' appears only once loading is done.
        stbUserName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName()
        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
        stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        ' Only the top level (ParentID 0) is read now; deeper levels load when their group is
        ' first expanded.
        LoadGroup(TreeView1.Nodes, 0)
        stbState.Text = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState1", "就绪")
    End Sub

    ''' <summary>
    ''' The groups under group ParentID (each with a placeholder child until it is opened) and the
    ''' templates in it the user may see.
    ''' </summary>
    Private Sub LoadGroup(ByVal Nodes As TreeNodeCollection, ByVal ParentID As Integer)
        ' Subgroups of ParentID in FCode order, with the templates in FIndex order added after
        ' them.
        Dim dt As DataTable = CnnMain.GetDataTable("Select FID,FName from t_menu_tvw_group Where FClass='Bill' And FParentID=" & ParentID & " Order by FCode")
        For Each r As DataRow In dt.Rows
            Dim n As TreeNode = Nodes.Add(r("FName") & "")
            n.Tag = "G" & r("FID")
            ' The empty placeholder gives the group an expand sign; its missing Tag is what
            ' BeforeExpand checks.
            n.Nodes.Add("")
        Next
        dt.Dispose()
        dt = CnnMain.GetDataTable("Select FTemplateID,FTemplateName,FViewableUsers from t_m_form Where FParentID=" & ParentID & " And FVisible=1 And FClass=0 Order by FIndex")
        For Each r As DataRow In dt.Rows
            ' A template the user may not see is left out only when HiddenNotAbleData is on;
            ' otherwise it is listed regardless of FViewableUsers.
            If EasyUser.HiddenNotAbleData AndAlso Not EasyUser.CheckEnabled(r("FViewableUsers"), 0) Then Continue For
            Dim n As TreeNode = Nodes.Add(r("FTemplateName") & "")
            n.Tag = "T" & r("FTemplateID")
        Next
        dt.Dispose()
    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        ' A group is loaded once, while its only child is the untagged placeholder; e.g. Tag "G15"
        ' gives ParentID 15. A group with no subgroups and no visible templates ends up with no
        ' children.
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing AndAlso Strings.Left(e.Node.Tag & "", 1) = "G" Then
            e.Node.Nodes.Clear()
            LoadGroup(e.Node.Nodes, CInt(Val(Mid(e.Node.Tag, 2))))
        End If
    End Sub

    Private Function SelectedTemplateID() As String
        ' Empty for groups, placeholders or no selection; for Tag "T8" it gives "8".
        If TreeView1.SelectedNode Is Nothing OrElse Strings.Left(TreeView1.SelectedNode.Tag & "", 1) <> "T" Then Return ""
        Return Mid(TreeView1.SelectedNode.Tag, 2)
    End Function

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' The buttons follow the selection; the click handlers check SelectedTemplateID again
        ' anyway.
        btnList.Enabled = SelectedTemplateID() <> ""
        btnNew.Enabled = btnList.Enabled
    End Sub

    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        ' Only templates open a list here; double clicking a group is left to the tree's own
        ' expand and collapse.
        If SelectedTemplateID() <> "" Then btnList.PerformClick()
    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
        If e.KeyCode = Keys.Enter AndAlso SelectedTemplateID() <> "" Then btnList.PerformClick()
    End Sub

    Private Sub btnList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnList.Click
        Dim TemplateID As String = SelectedTemplateID()
        If TemplateID = "" Then Exit Sub
        ' The list opens modeless, owned by this form only when this form is itself shown modally,
        ' and starts with the filter dialog.
        ModBillList.BillList(FormShowConstants.vbModeless, IIf(Me.Modal, Me, Nothing), TemplateID, Nothing, EasyUser.GetLanguageText("Bill.frmBillManagerCenter.List", "列表"), RetrieveAfterOpenEnum.ShowFilterDialog)
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim TemplateID As String = SelectedTemplateID()
        If TemplateID = "" Then Exit Sub
        ' A new bill opens modally when this centre is modal, else modeless.
        ModFunctionLibs.ShowBill(TemplateID, IIf(Me.Modal, FormShowConstants.vbModal, FormShowConstants.vbModeless), OperateModeEnum.Add)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
