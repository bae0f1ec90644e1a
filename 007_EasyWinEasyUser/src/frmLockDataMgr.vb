''' <summary>
''' 锁定数据管理：列出 t_LockData 中被锁定的数据(LockData 写入)，选中的可解锁。
''' </summary>
Friend Class frmLockDataMgr
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnUnLock As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New System.Windows.Forms.DataGridView : Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button : Me.btnUnLock = New System.Windows.Forms.Button : Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top : Me.Panel1.Height = 36
        Me.btnRefresh.SetBounds(8, 6, 75, 25) : Me.btnRefresh.Text = "刷新(&R)" : Me.btnRefresh.Name = "btnRefresh"
        Me.btnUnLock.SetBounds(89, 6, 75, 25) : Me.btnUnLock.Text = "解锁(&U)" : Me.btnUnLock.Name = "btnUnLock"
        Me.btnClose.SetBounds(170, 6, 75, 25) : Me.btnClose.Text = "关闭(&X)" : Me.btnClose.Name = "btnClose"
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnRefresh, Me.btnUnLock, Me.btnClose})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.ReadOnly = True : Me.Grid.AllowUserToAddRows = False : Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.Grid.Name = "Grid"
        Me.ClientSize = New System.Drawing.Size(600, 380)
        Me.Controls.Add(Me.Grid) : Me.Controls.Add(Me.Panel1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmLockDataMgr"
        Me.Text = "锁定数据管理"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmLockDataMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmLockDataMgr", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        ' Load reuses the refresh handler, so the grid is filled as soon as the window opens.
        btnRefresh_Click(btnRefresh, Nothing)
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' The whole table is rebound each time, oldest lock first. Its column names become the
        ' cell keys that btnUnLock_Click reads.
        Grid.DataSource = m_Cnn.GetDataTable("Select FTableName,FDataKey,FComputerName,FUserName,FLockTime,FDescript from t_LockData Order by FLockTime")
    End Sub

    Private Sub btnUnLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnLock.Click
        ' With FullRowSelect, a selected cell selects its whole row, so SelectedRows is never
        ' empty when something is highlighted.
        If Grid.SelectedRows.Count = 0 Then Exit Sub
        If MsgBox(GetLanguageText("User.frmLockDataMgr.Prompt1", "确定解锁选中的数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        For Each Row As System.Windows.Forms.DataGridViewRow In Grid.SelectedRows
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@Table", Row.Cells("FTableName").Value, System.Data.SqlDbType.NVarChar)
            Paras.Add("@Key", Row.Cells("FDataKey").Value, System.Data.SqlDbType.NVarChar)
            Paras.Add("@Computer", Row.Cells("FComputerName").Value, System.Data.SqlDbType.NVarChar)
            ' A lock is matched by table, key and computer only; FUserName is ignored, so every
            ' lock on that key from that computer goes. Each delete runs as its own statement.
            m_Cnn.Execute("Delete from t_LockData Where FTableName=@Table And FDataKey=@Key And FComputerName=@Computer", Paras)
        Next
        ' The grid is reloaded once, after all the deletes, so removed locks disappear together.
        btnRefresh_Click(btnRefresh, Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
