''' <summary>
''' The list of the auxiliary data of one type (t_SubMessage rows of TypeID) that BaseSelect opens:
''' the caller sets Grid.SourceString; items are picked (ReturnDt holds the picked rows, Nothing
''' when none) or, with ManageEnable, added, edited, disabled, enabled and deleted through the
''' ModBase.AssistantItem* functions. In manager mode (Manager) there is nothing to pick.
''' </summary>
Friend Class FrmAssistantItemManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Manager mode hides the Select button, and a double-click then edits the item instead of
    ''' picking it.
    ''' </summary>
    Friend Manager As Boolean
    ''' <summary>
    ''' When set, Load puts the grid in ListBox selection mode, and btnSelect_Click gathers the FID
    ''' of every selected row.
    ''' </summary>
    Friend MultiSelect As Boolean
    ''' <summary>
    ''' An FCode to scroll to once the data is loaded; it is ignored when blank after trimming.
    ''' </summary>
    Friend LocationCode As String
    ''' <summary>
    ''' Only shows or hides the FDisabled column; it does not filter which rows are retrieved.
    ''' </summary>
    Friend ShowDisabled As Boolean
    ''' <summary>
    ''' Shows or hides New, Edit, Disable, Enable and Delete together.
    ''' </summary>
    Friend ManageEnable As Boolean = True
    ''' <summary>
    ''' Passed to AssistantItemAdd, and part of the key under which the grid layout is read and
    ''' saved.
    ''' </summary>
    Friend TypeID As String
    ''' <summary>
    ''' FInput of the type: 2 or more means multi-line names, so rows are sized to their text.
    ''' </summary>
    Friend Input As Short
    Friend ReturnDt As DataTable

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDisable As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEnable As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents Grid As EasyGrid

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnSelect = New System.Windows.Forms.ToolStripButton("选择")
        Me.btnNew = New System.Windows.Forms.ToolStripButton("新增")
        Me.btnEdit = New System.Windows.Forms.ToolStripButton("修改")
        Me.btnDisable = New System.Windows.Forms.ToolStripButton("禁用")
        Me.btnEnable = New System.Windows.Forms.ToolStripButton("启用")
        Me.btnDelete = New System.Windows.Forms.ToolStripButton("删除")
        Me.btnRefresh = New System.Windows.Forms.ToolStripButton("刷新")
        Me.btnClose = New System.Windows.Forms.ToolStripButton("关闭")
        Me.Grid = New EasyGrid
        Me.SuspendLayout()
        Me.btnSelect.Name = "btnSelect"
        Me.btnNew.Name = "btnNew"
        Me.btnEdit.Name = "btnEdit"
        Me.btnDisable.Name = "btnDisable"
        Me.btnEnable.Name = "btnEnable"
        Me.btnDelete.Name = "btnDelete"
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnClose.Name = "btnClose"
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.btnSelect, Me.btnNew, Me.btnEdit, Me.btnDisable, Me.btnEnable, Me.btnDelete, Me.btnRefresh, Me.btnClose})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.Grid.Dock = DockStyle.Fill
        Me.Grid.Name = "Grid"
        Me.Grid.TabIndex = 0
        Me.ClientSize = New System.Drawing.Size(480, 400)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "FrmAssistantItemManager"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' The caller's fields must be set before the form is shown, because they are read here. The
    ''' order matters: columns and connection first, then the data, then the saved layout, then
    ''' scrolling to LocationCode.
    ''' </summary>
    Private Sub FrmAssistantItemManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.FrmAssistantItemManager", Me)
        btnSelect.Visible = Not Manager
        btnNew.Visible = ManageEnable
        btnEdit.Visible = ManageEnable
        btnDisable.Visible = ManageEnable
        btnEnable.Visible = ManageEnable
        btnDelete.Visible = ManageEnable
        With Grid
            .Cols.Clear()
            With .Cols.Add()
                .Caption = EasyUser.GetLanguageText("t_SubMessage.FID", "内码")
                .FieldName = "FID"
                .Visible = False
            End With
            With .Cols.Add()
                .Caption = EasyUser.GetLanguageText("t_SubMessage.FCode", "代码")
                .FieldName = "FCode"
            End With
            With .Cols.Add()
                .Caption = EasyUser.GetLanguageText("t_SubMessage.FName", "名称")
                .FieldName = "FName"
            End With
            With .Cols.Add()
                .FieldName = "FTypeID"
                .Visible = False
            End With
            With .Cols.Add()
                .Caption = EasyUser.GetLanguageText("t_SubMessage.FDisabled", "禁用")
                .FieldName = "FDisabled"
                .FieldType = EasyGrid.Column.FieldTypeEnum.Boolean
                .TextAlign = EasyGrid.Column.AlignEnum.Center
                .Visible = ShowDisabled
            End With
            .UpdateTableName = "t_SubMessage"
            ' The grid stays read-only; every change goes through the ModBase functions and is
            ' followed by RefreshData.
            .AllowEditing = False
            If MultiSelect Then .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
            ' The connection is set before RefreshData below calls Retrieve.
            .Connection = CnnAccount
        End With
        RefreshData()
        ' The key holds TypeID, so each type keeps its own layout; FormClosed saves under the same
        ' key.
        EasyUser.ReadGridSetting(Grid, "EasyBase-t_SubMessage-" & TypeID)
        If Trim(LocationCode & "") <> "" Then
            Dim r As Integer = Grid.FindRow(LocationCode, 0, "FCode", False, True, False)
            ' A negative result means the code was not found, and the view is left where it is.
            If r >= 0 Then Grid.ScrollToRow(r)
        End If
    End Sub

    ''' <summary>
    ''' Called after every successful change so the grid shows the current rows. Rows are sized to
    ''' multi-line names only when Input is 2 or more.
    ''' </summary>
    Private Sub RefreshData()
        Grid.Retrieve()
        If Input >= 2 Then Grid.AutoSizeRows()
    End Sub

    Private ReadOnly Property CurrentID() As Integer
        Get
            ' Returns 0 when there is no current row; a non-numeric FID also becomes 0 through
            ' Val. Callers treat 0 as "nothing to act on".
            If Grid.Row < 0 OrElse Grid.Rows.Count = 0 Then Return 0
            Return CInt(Val(Grid.Item(Grid.Row, "FID") & ""))
        End Get
    End Property

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim IDs As String = ""
        For i As Integer = 0 To Grid.Rows.Count - 1
            ' Only multi-select mode collects selected rows. For example, rows with FID 3, 8 and
            ' 12 give "3,8,12".
            If MultiSelect AndAlso Grid.Rows(i).Selected Then IDs = IDs & IIf(IDs = "", "", ",") & CInt(Val(Grid.Item(i, "FID") & ""))
        Next
        ' Falls back to the current row in single-select mode, or when no row is selected.
        If IDs = "" AndAlso CurrentID > 0 Then IDs = CStr(CurrentID)
        If IDs = "" Then Exit Sub
        ' The list holds only the integers built above. The returned rows are ordered by FCode,
        ' not by selection order.
        ReturnDt = CnnAccount.GetDataTable("SELECT FID, FCode, FName, FTypeID, FDisabled FROM t_SubMessage Where FID In (" & IDs & ") Order by FCode")
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        ' Ignored when there is no current item. In manager mode without ManageEnable, a
        ' double-click does nothing.
        If CurrentID = 0 Then Exit Sub
        If Manager Then
            If ManageEnable Then btnEdit_Click(btnEdit, e)
        Else
            btnSelect_Click(btnSelect, e)
        End If
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim ID As Integer = ModBase.AssistantItemAdd(TypeID)
        ' A positive ID means the item was added. The data is reloaded and the view scrolls to the
        ' new FID.
        If ID > 0 Then
            RefreshData()
            Dim r As Integer = Grid.FindRow(CStr(ID), 0, "FID", False, True, False)
            If r >= 0 Then Grid.ScrollToRow(r)
        End If
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If CurrentID > 0 AndAlso ModBase.AssistantItemEdit(CurrentID) Then RefreshData()
    End Sub

    Private Sub btnDisable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        ' Disable and Delete call the same function and differ only in the second argument: True
        ' here, False in btnDelete_Click.
        If CurrentID > 0 AndAlso ModBase.AssistantItemDelete(CurrentID, True, True) Then RefreshData()
    End Sub

    Private Sub btnEnable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        If CurrentID > 0 AndAlso ModBase.AssistantItemUnDelete(CurrentID, True) Then RefreshData()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If CurrentID > 0 AndAlso ModBase.AssistantItemDelete(CurrentID, False, True) Then RefreshData()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshData()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmAssistantItemManager_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the layout under the key that Load read it from.
        EasyUser.SaveGridSetting(Grid, "EasyBase-t_SubMessage-" & TypeID)
    End Sub
End Class
