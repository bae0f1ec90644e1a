''' <summary>
''' 权限委托：登录用户把自己的权限在一段时间内委托给其他用户(t_UserEntrust)；新增和修改用 frmUserEntrustEdit。
''' </summary>
Friend Class frmUserEntrustMgr
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grid As EasyGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New EasyGrid : Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnNew = New System.Windows.Forms.Button : Me.btnEdit = New System.Windows.Forms.Button : Me.btnDelete = New System.Windows.Forms.Button : Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top : Me.Panel1.Height = 36
        Me.btnNew.SetBounds(8, 6, 75, 25) : Me.btnNew.Text = "新增(&N)" : Me.btnNew.Name = "btnNew"
        Me.btnEdit.SetBounds(89, 6, 75, 25) : Me.btnEdit.Text = "修改(&E)" : Me.btnEdit.Name = "btnEdit"
        Me.btnDelete.SetBounds(170, 6, 75, 25) : Me.btnDelete.Text = "删除(&D)" : Me.btnDelete.Name = "btnDelete"
        Me.btnClose.SetBounds(251, 6, 75, 25) : Me.btnClose.Text = "关闭(&X)" : Me.btnClose.Name = "btnClose"
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnNew, Me.btnEdit, Me.btnDelete, Me.btnClose})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.Name = "Grid"
        Me.ClientSize = New System.Drawing.Size(600, 320)
        Me.Controls.Add(Me.Grid) : Me.Controls.Add(Me.Panel1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmUserEntrustMgr"
        Me.Text = "权限委托"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmUserEntrustMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmUserEntrustMgr", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        ' Each pair is field name and caption, and an empty caption hides the column.
        ' FEntrustUserID is therefore loaded but hidden, kept for the delete statement.
        For Each c As String() In New String()() {New String() {"FEntrustUserID", ""}, New String() {"FEntrustUserName", "委托给"}, New String() {"FSetDate", "设置日期"}, New String() {"FStartDate", "开始时间"}, New String() {"FEndDate", "结束时间"}, New String() {"FComment", "说明"}}
            With Grid.Cols.Add()
                .Name = c(0) : .FieldName = c(0) : .Caption = c(1) : .AllowEditing = False : .Visible = c(1) <> ""
            End With
        Next
        Grid.Connection = m_Cnn
        ' Only delegations made by the login user are listed. The name shows as "U1 [E1]" when the
        ' user has a linked employee, else plain "U1". If the t_User row is missing, the left join
        ' gives NULL and the whole name is NULL.
        Grid.SourceString = "Select a.FEntrustUserID,u.FUserName+case when not e.FName is null then ' ['+e.FName+']' else '' end as FEntrustUserName,a.FSetDate,a.FStartDate,a.FEndDate,a.FComment" & _
            " from t_UserEntrust a left outer join t_User u on a.FEntrustUserID=u.FID left outer join t_Employee e on u.FEmpID=e.FID Where a.FUserID=" & m_LoginUserID & " Order by a.FStartDate"
        Grid.Retrieve()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim frm As New frmUserEntrustEdit
        ' The grid is reloaded only when the edit dialog closes with OK; cancelling leaves it as
        ' is.
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Grid.Retrieve()
        frm.Dispose()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If Grid.Rows.Count = 0 Then Exit Sub
        Dim frm As New frmUserEntrustEdit
        ' Handing over Grid is the only difference from btnNew_Click, which leaves frm.Grid unset.
        frm.Grid = Grid
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Grid.Retrieve()
        frm.Dispose()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If Grid.Rows.Count = 0 Then Exit Sub
        If MsgBox(GetLanguageText("User.frmUserEntrustMgr.Prompt1", "确定删除该委托记录？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@UserID", m_LoginUserID, System.Data.SqlDbType.Int)
        ' No ID column is loaded, so the record is identified by owner, delegate, start and end
        ' time. Every row matching all four is deleted.
        Paras.Add("@EntrustUserID", Grid.Item(Grid.Row, "FEntrustUserID"), System.Data.SqlDbType.Int)
        Paras.Add("@StartDate", Grid.Item(Grid.Row, "FStartDate"), System.Data.SqlDbType.DateTime)
        Paras.Add("@EndDate", Grid.Item(Grid.Row, "FEndDate"), System.Data.SqlDbType.DateTime)
        m_Cnn.Execute("Delete from t_UserEntrust Where FUserID=@UserID And FEntrustUserID=@EntrustUserID And FStartDate=@StartDate And FEndDate=@EndDate", Paras)
        ' The name is read from the grid before Retrieve reloads it, so the log names the deleted
        ' row.
        WriteOperateLog("删除委托记录，委托给用户：" & IsNullValue(Grid.Item(Grid.Row, "FEntrustUserName")), 0, Nothing)
        Grid.Retrieve()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
