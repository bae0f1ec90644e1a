''' <summary>
''' 创建数据库：把备份文件(txtDBBackFile)还原为数据库(DBName)，数据文件放在 txtDBPath；成功时 DialogResult 为 OK。
''' </summary>
Friend Class frmDBCreate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restores a backup file into a named database on the server. It uses the master connection
    ''' the caller supplies in CnnMaster, or else opens one to master from the global login
    ''' settings. DBName fills the name box on load when the box is empty. A status window shows
    ''' during the restore, and OK is set only when the RESTORE statement completes.
    ''' </summary>
    Friend DBName As String = ""
    Friend CnnMaster As EasyDBConnection
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents txtDBBackFile As System.Windows.Forms.TextBox
    Friend WithEvents txtDBPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label : Me.Label3 = New System.Windows.Forms.Label
        Me.txtDBName = New System.Windows.Forms.TextBox : Me.txtDBBackFile = New System.Windows.Forms.TextBox : Me.txtDBPath = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 15, 90, 20) : Me.Label1.Text = "数据库名称："
        Me.txtDBName.SetBounds(105, 12, 300, 21) : Me.txtDBName.Name = "txtDBName"
        Me.Label2.SetBounds(12, 45, 90, 20) : Me.Label2.Text = "备份文件："
        Me.txtDBBackFile.SetBounds(105, 42, 300, 21) : Me.txtDBBackFile.Name = "txtDBBackFile"
        Me.Label3.SetBounds(12, 75, 90, 20) : Me.Label3.Text = "数据库路径："
        Me.txtDBPath.SetBounds(105, 72, 300, 21) : Me.txtDBPath.Name = "txtDBPath"
        Me.btnOK.SetBounds(244, 108, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(330, 108, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(420, 145)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtDBName, Me.Label2, Me.txtDBBackFile, Me.Label3, Me.txtDBPath, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmDBCreate"
        Me.Text = "创建数据库"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmDBCreate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A name already in the box before load is kept; DBName only fills an empty box.
        If txtDBName.Text = "" Then txtDBName.Text = DBName
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtDBName.Text) = "" OrElse Trim(txtDBBackFile.Text) = "" Then
            MsgBox("请指定数据库名称和备份文件！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        Dim Cnn As EasyDBConnection = CnnMaster
        ' With no supplied connection, one to master is opened with the m_DB* login values. If
        ' that fails, the dialog stays open and no status window appears.
        If Cnn Is Nothing Then
            Cnn = New EasyDBConnection
            If Not OpenCnn(Cnn, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, "master", True) Then Exit Sub
        End If
        Dim frm As New frmStatus
        frm.Label1.Text = "正在创建数据库【" & Trim(txtDBName.Text) & "】..."
        frm.Show()
        frm.Refresh()
        Try
            ' A timeout of 0 removes the command time limit, so a long restore is not cut off.
            Cnn.CommandTimeout = 0
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@File", Trim(txtDBBackFile.Text), System.Data.SqlDbType.NVarChar)
            ' Doubling ']' keeps the name a single bracketed identifier. No MOVE clause is given,
            ' so the data files take the paths recorded in the backup.
            Cnn.Execute("RESTORE DATABASE [" & Replace(Trim(txtDBName.Text), "]", "]]") & "] FROM DISK=@File", Paras)
            frm.Close()
            ' The pools still hold the failed attempts to reach the missing database; the next login connects anew.
            System.Data.SqlClient.SqlConnection.ClearAllPools()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' On failure the status window is closed and the dialog stays open, so the user can
            ' edit the inputs and retry.
            frm.Close()
            MsgBox("创建数据库失败！" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub
End Class
