''' <summary>
''' 帐套管理：已注册的帐套数据库(t_AccountInfo)列表；可还原(frmActRestore)、附加(frmActAttachDB)、备份、注销和结转新帐套。
''' </summary>
Friend Class frmActMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the active account sets from t_AccountInfo in a read-only grid, with buttons to
    ''' restore, attach, back up, roll over and retire a set. Actions that can change the registry
    ''' requery the grid afterwards through RefreshList. Retiring only sets FDisabled=1, so the row
    ''' stays in the table but drops out of the grid's filter.
    ''' </summary>
    Friend WithEvents EasyGrid1 As EasyGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnAttach As System.Windows.Forms.Button
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.EasyGrid1 = New EasyGrid : Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnRestore = New System.Windows.Forms.Button : Me.btnAttach = New System.Windows.Forms.Button : Me.btnBackup = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button : Me.btnDelete = New System.Windows.Forms.Button : Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top : Me.Panel1.Height = 36
        Dim x As Integer = 8
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.btnRestore, Me.btnAttach, Me.btnBackup, Me.btnCreate, Me.btnDelete, Me.btnClose}
            b.SetBounds(x, 6, 80, 25) : x += 86
        Next
        Me.btnRestore.Text = "还原(&R)" : Me.btnRestore.Name = "btnRestore"
        Me.btnAttach.Text = "附加(&A)" : Me.btnAttach.Name = "btnAttach"
        Me.btnBackup.Text = "备份(&B)" : Me.btnBackup.Name = "btnBackup"
        Me.btnCreate.Text = "结转(&N)" : Me.btnCreate.Name = "btnCreate"
        Me.btnDelete.Text = "注销(&D)" : Me.btnDelete.Name = "btnDelete"
        Me.btnClose.Text = "关闭(&X)" : Me.btnClose.Name = "btnClose"
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnRestore, Me.btnAttach, Me.btnBackup, Me.btnCreate, Me.btnDelete, Me.btnClose})
        Me.EasyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.ClientSize = New System.Drawing.Size(640, 360)
        Me.Controls.Add(Me.EasyGrid1) : Me.Controls.Add(Me.Panel1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmActMgr"
        Me.Text = "帐套管理"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmActMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmActMgr", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        ' Each pair is a field name followed by its caption. The field name serves as both the
        ' column Name and the FieldName, and every column is read-only.
        For Each c As String() In New String()() {New String() {"FCode", "代码"}, New String() {"FName", "名称"}, New String() {"FDBServerName", "服务器"}, New String() {"FDBName", "数据库"}, New String() {"FStartDate", "起始日期"}, New String() {"FEndDate", "截止日期"}}
            With EasyGrid1.Cols.Add()
                .Name = c(0) : .FieldName = c(0) : .Caption = c(1) : .AllowEditing = False
            End With
        Next
        EasyGrid1.Connection = m_Cnn
        ' Disabled sets are hidden. Rows are sorted by FIndex, so sets with the same FIndex appear
        ' in ID order.
        EasyGrid1.SourceString = "Select * from t_AccountInfo Where IsNull(FDisabled,0)=0 Order by FIndex,FID"
        RefreshList()
    End Sub

    Friend Sub RefreshList()
        EasyGrid1.Retrieve()
    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim frm As New frmActRestore
        ' The restore dialog receives this manager through pForm.
        frm.pForm = Me
        frm.ShowDialog()
        frm.Dispose()
        ' The grid is requeried after the dialog closes, whatever DialogResult it returned.
        RefreshList()
    End Sub

    Private Sub btnAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttach.Click
        Dim frm As New frmActAttachDB
        frm.ShowDialog()
        frm.Dispose()
        RefreshList()
    End Sub

    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        ModDB.DBBackup()
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        ' A rollover may register a new history set, so the list is reread afterwards.
        ModDB.CreateAccountDB()
        RefreshList()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' An empty grid has no current row to read, so the button does nothing.
        If EasyGrid1.Rows.Count = 0 Then Exit Sub
        ' The name is read only for the confirmation prompt and the log entry; the update matches
        ' on FCode.
        Dim Name As String = IsNullValue(EasyGrid1.Item(EasyGrid1.Row, "FName"))
        If MsgBox(GetLanguageText("User.frmActMgr.Prompt1", "确定注销帐套") & "【" & Name & "】？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@Code", IsNullValue(EasyGrid1.Item(EasyGrid1.Row, "FCode")), System.Data.SqlDbType.NVarChar)
        ' Matching is by FCode, so every row with that code is marked disabled.
        m_Cnn.Execute("Update t_AccountInfo Set FDisabled=1 Where FCode=@Code", Paras)
        WriteOperateLog("注销帐套：" & Name, 0, Nothing)
        RefreshList()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
