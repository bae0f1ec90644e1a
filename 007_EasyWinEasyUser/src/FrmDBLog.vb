''' <summary>
''' 数据库日志：连接写下的执行日志(t_DBExecuteLog)和执行错误日志(t_DBExecuteErrLog)中一段日期内的记录，管理员可删除。
''' </summary>
Friend Class FrmDBLog
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkErrLog As System.Windows.Forms.CheckBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New System.Windows.Forms.DataGridView : Me.Panel1 = New System.Windows.Forms.Panel
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker : Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.btnRefresh = New System.Windows.Forms.Button : Me.btnDelete = New System.Windows.Forms.Button : Me.btnClose = New System.Windows.Forms.Button
        Me.chkErrLog = New System.Windows.Forms.CheckBox
        Me.chkErrLog.SetBounds(510, 9, 110, 20) : Me.chkErrLog.Text = "错误日志" : Me.chkErrLog.Name = "chkErrLog"
        Me.SuspendLayout()
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top : Me.Panel1.Height = 36
        Me.dtpFrom.SetBounds(8, 7, 120, 21) : Me.dtpTo.SetBounds(136, 7, 120, 21)
        Me.btnRefresh.SetBounds(264, 6, 75, 25) : Me.btnRefresh.Text = "刷新(&R)" : Me.btnRefresh.Name = "btnRefresh"
        Me.btnDelete.SetBounds(345, 6, 75, 25) : Me.btnDelete.Text = "删除(&D)" : Me.btnDelete.Name = "btnDelete"
        Me.btnClose.SetBounds(426, 6, 75, 25) : Me.btnClose.Text = "关闭(&X)" : Me.btnClose.Name = "btnClose"
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.dtpFrom, Me.dtpTo, Me.btnRefresh, Me.btnDelete, Me.btnClose, Me.chkErrLog})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.ReadOnly = True : Me.Grid.AllowUserToAddRows = False : Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.Grid.Name = "Grid"
        Me.ClientSize = New System.Drawing.Size(640, 420)
        Me.Controls.Add(Me.Grid) : Me.Controls.Add(Me.Panel1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "FrmDBLog"
        Me.Text = "数据库日志"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FrmDBLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.FrmDBLog", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        ' By default the range is the month up to today, and both ends are whole days.
        dtpTo.Value = Now.Date
        dtpFrom.Value = Now.Date.AddMonths(-1)
        ' Only administrators get the delete button; anyone who opens the form can see the list.
        btnDelete.Visible = ModSys.CheckIsAdministrator(Nothing, 0, False)
        btnRefresh_Click(btnRefresh, Nothing)
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' The aliases become the grid's column headers, and the error log adds the source and
        ' message columns. Both queries share the same date filter and order.
        Dim Command As Object = m_Cnn.NewCommand(IIf(chkErrLog.Checked, "Select FDatetime as 日期,FMachine as 计算机,FSource as 来源,FCommandText as 语句,FMessage as 错误 from t_DBExecuteErrLog", "Select FDatetime as 日期,FMachine as 计算机,FCommandText as 语句 from t_DBExecuteLog") & " Where FDatetime>=@p0 And FDatetime<@p1 Order by FDatetime")
        Command.Connection = m_Cnn.Connection
        Command.Parameters.AddWithValue("@p0", dtpFrom.Value.Date)
        ' The upper bound is the day after dtpTo and is exclusive, so this half-open range covers
        ' all of the last day. An entry at 23:59 on that day is shown; one at midnight of the next
        ' day is not.
        Command.Parameters.AddWithValue("@p1", dtpTo.Value.Date.AddDays(1))
        Dim Table As New DataTable
        Try
            Table.Load(Command.ExecuteReader())
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        Finally
            ' This runs after success or failure alike. The connection is closed here only when
            ' its keep type says it must not stay open.
            If m_Cnn.ConnectionKeepType = EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose Then m_Cnn.Close()
        End Try
        ' After a failed read, the grid is bound to the empty table.
        Grid.DataSource = Table
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If MsgBox(GetLanguageText("User.FrmDBLog.Prompt1", "确定删除这段日期的数据库日志？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@From", dtpFrom.Value.Date, System.Data.SqlDbType.DateTime)
        Paras.Add("@To", dtpTo.Value.Date.AddDays(1), System.Data.SqlDbType.DateTime)
        ' Uses the same table choice and half-open range as the refresh, so exactly the rows on
        ' screen are deleted.
        m_Cnn.Execute("Delete from " & IIf(chkErrLog.Checked, "t_DBExecuteErrLog", "t_DBExecuteLog") & " Where FDatetime>=@From And FDatetime<@To", Paras)
        btnRefresh_Click(btnRefresh, Nothing)
    End Sub

    Private Sub chkErrLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkErrLog.CheckedChanged
        ' Switching between the two logs reloads the grid at once.
        btnRefresh_Click(btnRefresh, Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
