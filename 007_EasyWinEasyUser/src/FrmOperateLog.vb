''' <summary>
''' 操作日志：列出 t_OperateLog 中一段日期内的记录(WriteOperateLog 写入)，管理员可删除这段日期的记录。
''' </summary>
Friend Class FrmOperateLog
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New System.Windows.Forms.DataGridView : Me.Panel1 = New System.Windows.Forms.Panel
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker : Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.btnRefresh = New System.Windows.Forms.Button : Me.btnDelete = New System.Windows.Forms.Button : Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top : Me.Panel1.Height = 36
        Me.dtpFrom.SetBounds(8, 7, 120, 21) : Me.dtpTo.SetBounds(136, 7, 120, 21)
        Me.btnRefresh.SetBounds(264, 6, 75, 25) : Me.btnRefresh.Text = "刷新(&R)" : Me.btnRefresh.Name = "btnRefresh"
        Me.btnDelete.SetBounds(345, 6, 75, 25) : Me.btnDelete.Text = "删除(&D)" : Me.btnDelete.Name = "btnDelete"
        Me.btnClose.SetBounds(426, 6, 75, 25) : Me.btnClose.Text = "关闭(&X)" : Me.btnClose.Name = "btnClose"
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.dtpFrom, Me.dtpTo, Me.btnRefresh, Me.btnDelete, Me.btnClose})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.ReadOnly = True : Me.Grid.AllowUserToAddRows = False : Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.Grid.Name = "Grid"
        Me.ClientSize = New System.Drawing.Size(640, 420)
        Me.Controls.Add(Me.Grid) : Me.Controls.Add(Me.Panel1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "FrmOperateLog"
        Me.Text = "操作日志"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FrmOperateLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.FrmOperateLog", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        ' The range defaults to the month up to today. Both pickers are cut to whole dates in the
        ' queries, so any time part they carry has no effect.
        dtpTo.Value = Now.Date
        dtpFrom.Value = Now.Date.AddMonths(-1)
        ' Only a user whom ModSys.CheckIsAdministrator accepts with these arguments sees the
        ' delete button. The list itself loads for everyone who opens the form.
        btnDelete.Visible = ModSys.CheckIsAdministrator(Nothing, 0, False)
        ' The click handler is called directly so the first list appears without a click. Passing
        ' Nothing for e works because the handler never reads it.
        btnRefresh_Click(btnRefresh, Nothing)
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Command is typed Object, so its members are bound late. The left join keeps log rows
        ' whose user no longer exists, and IsNull shows an empty name for them.
        Dim Command As Object = m_Cnn.NewCommand("Select a.FDate as 日期,IsNull(u.FUserName,'') as 用户,a.FComputerName as 计算机,a.FDescript as 操作 from t_OperateLog a left outer join t_User u on a.FUserID=u.FID Where a.FDate>=@p0 And a.FDate<@p1 Order by a.FDate")
        Command.Connection = m_Cnn.Connection
        Command.Parameters.AddWithValue("@p0", dtpFrom.Value.Date)
        ' The upper bound is the day after dtpTo, compared with a strict <, so the whole last day
        ' counts. A row stamped 17:30 on the To day passes, while midnight of the next day does
        ' not.
        Command.Parameters.AddWithValue("@p1", dtpTo.Value.Date.AddDays(1))
        Dim Table As New DataTable
        Try
            Table.Load(Command.ExecuteReader())
        Catch ex As Exception
            ' On a failed read the message is shown and Table stays empty, so the grid below is
            ' cleared rather than keeping the old rows.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        Finally
            ' The connection is closed only under the AlwaysClose keep type, and this happens
            ' after both success and failure.
            If m_Cnn.ConnectionKeepType = EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose Then m_Cnn.Close()
        End Try
        Grid.DataSource = Table
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If MsgBox(GetLanguageText("User.FrmOperateLog.Prompt1", "确定删除这段日期的操作日志？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@From", dtpFrom.Value.Date, System.Data.SqlDbType.DateTime)
        Paras.Add("@To", dtpTo.Value.Date.AddDays(1), System.Data.SqlDbType.DateTime)
        ' The delete uses the same half-open range as the refresh, so it removes exactly the rows
        ' the list shows for these dates.
        m_Cnn.Execute("Delete from t_OperateLog Where FDate>=@From And FDate<@To", Paras)
        ' Refreshing afterwards shows what is left in the range, normally nothing.
        btnRefresh_Click(btnRefresh, Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
