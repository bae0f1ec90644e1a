''' <summary>
''' Lists the scheme expansions of one query (t_filterexpand, FFilterID "e-QueryType-QueryID",
''' published by frmFilterProjExpToMenu) in FIndex order: the name and button text can be edited,
''' the form-menu flag switched, the order changed and a scheme deleted with its saved rows.
''' </summary>
Friend Class frmFilterProjExpandMgr
    Inherits System.Windows.Forms.Form

    '"w" 为过滤对话框，"p" 为参数对话框
    Friend Type As String
    Friend QueryID As String
    Friend QueryType As Integer
    Friend Parameters As ParameterCollection
    Friend FilterParaDescFormat As String
    Friend FilterExpandToMyReportsAllow As Boolean

    Friend WithEvents lvwProj As System.Windows.Forms.ListView
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    ''' <summary>
    ''' Every edit (check, rename, move, delete) sets this flag. FormClosed raises
    ''' FilterExpandSetChanged only when it is set, so closing without edits notifies nobody.
    ''' </summary>
    Private Changed As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lvwProj = New System.Windows.Forms.ListView
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lvwProj.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwProj.CheckBoxes = True
        Me.lvwProj.Columns.Add("方案名称", 160)
        Me.lvwProj.Columns.Add("按钮文字", 120)
        Me.lvwProj.FullRowSelect = True
        Me.lvwProj.HideSelection = False
        Me.lvwProj.Location = New System.Drawing.Point(12, 12)
        Me.lvwProj.MultiSelect = False
        Me.lvwProj.Name = "lvwProj"
        Me.lvwProj.Size = New System.Drawing.Size(300, 220)
        Me.lvwProj.TabIndex = 0
        Me.lvwProj.View = System.Windows.Forms.View.Details
        Me.btnEdit.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(320, 12)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "修改(&E)"
        Me.btnUp.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnUp.Location = New System.Drawing.Point(320, 41)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(75, 23)
        Me.btnUp.TabIndex = 2
        Me.btnUp.Text = "上移(&U)"
        Me.btnDown.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnDown.Location = New System.Drawing.Point(320, 70)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(75, 23)
        Me.btnDown.TabIndex = 3
        Me.btnDown.Text = "下移(&D)"
        Me.btnDelete.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(320, 99)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "删除(&R)"
        Me.btnClose.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(320, 209)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "关闭(&C)"
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(407, 244)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwProj, Me.btnEdit, Me.btnUp, Me.btnDown, Me.btnDelete, Me.btnClose})
        Me.MinimizeBox = False
        Me.Name = "frmFilterProjExpandMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "查询方案管理（勾选的方案显示到窗体菜单）"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' This is the FFilterID key of every row this form reads and writes. For example, QueryType 2
    ''' and QueryID "R01" give "e-2-R01".
    ''' </summary>
    Private ReadOnly Property ExpandID() As String
        Get
            Return "e-" & QueryType & "-" & QueryID
        End Get
    End Property

    Private Sub frmFilterProjExpandMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not EasyUser.Skin Is Nothing Then EasyUser.SetSkin(Me)
        If Not EasyUser.IsDefaultLanguage Then EasyUser.SetFormLanguage("Report.FilterDialog.FilterProjExpandMgr", Me)
        Dim Item As ListViewItem
        ' The rows arrive in FIndex order, so a row's position in the list matches its stored
        ' order, which MoveSelected rewrites later.
        For Each Row As DataRow In QueryTable(CnnMain, "Select FProjID,FProjName,FFormButtonText,FExpandToForm from t_filterexpand Where FFilterID=@p0 Order by FIndex", ExpandID).Rows
            Item = lvwProj.Items.Add(Row("FProjName") & "")
            Item.SubItems.Add(Row("FFormButtonText") & "")
            ' FProjID is kept in Tag and is the key of every later update and delete.
            Item.Tag = Row("FProjID") & ""
            ' Val of "" is 0, so a null FExpandToForm shows as unchecked.
            Item.Checked = (Val(Row("FExpandToForm") & "") <> 0)
        Next
        ' Pre-selecting the first row lets Edit, Up, Down and Delete act at once.
        If lvwProj.Items.Count > 0 Then lvwProj.Items(0).Selected = True
    End Sub

    Private Sub lvwProj_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwProj.ItemChecked
        ' Setting Checked during Load raises ItemChecked before the form is shown. This guard
        ' keeps loading from writing each flag back and from marking Changed.
        If Not Me.Visible Then Exit Sub
        ' Only the toggled row is written, as 1 or 0, keyed by its Tag.
        ExecuteSQL(CnnMain, "Update t_filterexpand set FExpandToForm=@p0 Where FFilterID=@p1 And FProjID=@p2", IIf(e.Item.Checked, 1, 0), ExpandID, e.Item.Tag)
        Changed = True
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If lvwProj.SelectedItems.Count = 0 Then Exit Sub
        Dim Item As ListViewItem = lvwProj.SelectedItems(0)
        Dim ProjName As String = Trim(InputBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxPrompt", "新方案名称："), EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxTitle", "方案名称"), Item.Text))
        ' An empty name, which is also what InputBox returns on Cancel, ends the edit before the
        ' button text is asked.
        If ProjName = "" Then Exit Sub
        ' Uniqueness is checked only when the name changed, so keeping the current name does not
        ' count as a clash with itself.
        If ProjName <> Item.Text AndAlso Val(QueryValue(CnnMain, "Select count(*) from t_filterexpand Where FFilterID=@p0 And FProjName=@p1", ExpandID, ProjName) & "") > 0 Then
            MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt16", "该方案名称已存在！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' The button text may be left empty; it is trimmed both for storage and for the list.
        Dim ButtonText As String = InputBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.ButtonTextPrompt", "按钮文字："), EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxTitle", "方案名称"), Item.SubItems(1).Text)
        ExecuteSQL(CnnMain, "Update t_filterexpand set FProjName=@p0,FFormButtonText=@p1 Where FFilterID=@p2 And FProjID=@p3", ProjName, Trim(ButtonText), ExpandID, Item.Tag)
        ' The list is changed only after the database update has run.
        Item.Text = ProjName
        Item.SubItems(1).Text = Trim(ButtonText)
        Changed = True
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveSelected(-1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveSelected(1)
    End Sub

    '移动后按列表的顺序重写 FIndex
    Private Sub MoveSelected(ByVal Offset As Integer)
        If lvwProj.SelectedItems.Count = 0 Then Exit Sub
        Dim Item As ListViewItem = lvwProj.SelectedItems(0)
        ' Up passes -1 and Down passes 1. The top row moved up gives -1 and the bottom row moved
        ' down gives Count, and both are rejected with nothing written.
        Dim NewIndex As Integer = Item.Index + Offset
        If NewIndex < 0 OrElse NewIndex >= lvwProj.Items.Count Then Exit Sub
        ' Removing and re-inserting moves the item object itself, so its Tag and check state go
        ' with it. It is selected again so repeated clicks keep moving the same row.
        lvwProj.Items.Remove(Item)
        lvwProj.Items.Insert(NewIndex, Item)
        Item.Selected = True
        ' Every row's FIndex is rewritten as 1 to n in list order, which also closes any gaps. For
        ' example, with A, B, C and C moved up, the result is A=1, C=2, B=3.
        For i As Integer = 0 To lvwProj.Items.Count - 1
            ExecuteSQL(CnnMain, "Update t_filterexpand set FIndex=@p0 Where FFilterID=@p1 And FProjID=@p2", i + 1, ExpandID, lvwProj.Items(i).Tag)
        Next
        Changed = True
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If lvwProj.SelectedItems.Count = 0 Then Exit Sub
        Dim Item As ListViewItem = lvwProj.SelectedItems(0)
        If MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt15", "确定删除选定方案：") & Item.Text & "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        ExecuteSQL(CnnMain, "Delete from t_filterexpand Where FFilterID=@p0 And FProjID=@p1", ExpandID, Item.Tag)
        ' The scheme's rows in the detail and sort-field tables are removed under the same
        ' ExpandID and matched on the Tag value.
        ExecuteSQL(CnnMain, "Delete from t_filterprojDetail Where FFilterID=@p0 And FProjName=@p1", ExpandID, Item.Tag)
        ExecuteSQL(CnnMain, "Delete from t_filterprojSortFields Where FFilterID=@p0 And FProjName=@p1", ExpandID, Item.Tag)
        ' The item leaves the list only after all three deletes have run.
        lvwProj.Items.Remove(Item)
        Changed = True
    End Sub

    Private Sub frmFilterProjExpandMgr_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not Changed Then Exit Sub
        ' The event arguments carry QueryType and QueryID so listeners know whose schemes changed.
        Dim e2 As New EventHandler.FilterExpandSetChangedEventArgs
        e2.m_QueryType = QueryType
        e2.m_QueryID = QueryID
        IEventHandler._FilterExpandSetChanged(e2)
    End Sub
End Class
