''' <summary>
''' Restores a SQL Server database from a backup file on a chosen server and, in new-registration
''' mode, records it as a row in t_AccountInfo through the shared m_Cnn connection. Load fills the
''' server and login fields from the global connection settings. btnOK_Click validates the input,
''' then works over a connection to the server's master database: it checks files and names, runs
''' RESTORE DATABASE, and reads the restored database's start and end dates for the registration
''' row. chkNewReg switches the form's mode, and the two browse buttons each lend a short-lived
''' master connection to a picker dialog.
''' </summary>
Public Class frmActRestore
    ''' <summary>
    ''' Owning manager form; chkNewReg_CheckedChanged reads its EasyGrid1, so this must be assigned
    ''' before that handler can run.
    ''' </summary>
    Friend pForm As frmActMgr

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmActRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmActRestore", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)

        cmbDBServerName.Text = UCase(GetDBServerName(True))

        ' When this changes the radio's state, rdoCnnectType1_CheckedChanged enables or disables
        ' the user and password boxes to match.
        rdoCnnectType1.Checked = IIf(m_DBSQLConnectType = SQLConnectType.Windows身份, True, False)
        TxtDBUser.Text = m_DBUser
        TxtDBPWD.Text = m_DBPWD
    End Sub

    Private Sub frmActRestore_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter moves focus to the next tab stop, wrapping at the end, so the fields can
                ' be filled from the keyboard.
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End Select
    End Sub

    ''' <summary>
    ''' Checks run in order: local text, then uniqueness through m_Cnn, then server-side checks over
    ''' master, then the restore. Each failure shows a message and leaves the form open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtCode.Text) = "" Then
            txtCode.Focus()
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt1", "请指定注册代码！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        ' For example, a code of "A.01" stops here, with focus back on txtCode.
        If InStr(txtCode.Text, ".") > 0 Or InStr(txtCode.Text, ",") > 0 Or InStr(txtCode.Text, "'") > 0 Then
            MsgBox("帐套代码中不能包含"".,'""之类字符！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            txtCode.Focus()
            Exit Sub
        End If

        If Trim(txtName.Text) = "" Then
            txtName.Focus()
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt2", "请指定注册名称！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If Trim(txtDBName.Text) = "" Then
            txtDBName.Focus()
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt3", "请指定数据库实体！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If txtDBBackFile.Text = "" Then
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt4", "请指定备份文件！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        ' Uniqueness matters only when a new row will be inserted; in the other mode the values
        ' come from an already registered row.
        If chkNewReg.Checked Then
            If Not IsUnique(m_Cnn, "t_AccountInfo", "FCode", Trim(txtCode.Text), DBKeyAddOrEdit.recAdd, "", "", GetLanguageText("User.frmActRestore.StringFolder.Prompt5", "该注册代码已使用！"), DBKeyDataType.String) Then
                txtCode.Focus()
                Exit Sub
            End If

            If Not IsUnique(m_Cnn, "t_AccountInfo", "FName", Trim(txtName.Text), DBKeyAddOrEdit.recAdd, "", "", GetLanguageText("User.frmActRestore.StringFolder.Prompt6", "该注册名称已使用！"), DBKeyDataType.String) Then
                txtName.Focus()
                Exit Sub
            End If
        End If

        Dim CnnMaster As New EasyDBConnection
        '连接主服务器数据库
        If Not OpenCnn(CnnMaster, cmbDBServerName.Text, TxtDBUser.Text, TxtDBPWD.Text, IIf(rdoCnnectType1.Checked, SQLConnectType.Windows身份, SQLConnectType.SQLServer身份), "master", True) Then
            CnnMaster.Dispose()
            CnnMaster = Nothing
            Exit Sub
        End If


        Dim tb As DataTable
        Dim Str As String
        If chkNewReg.Checked Then
            ' Unless overwriting is allowed, an existing database with this name in sysdatabases
            ' stops the run. With overwriting allowed, the RESTORE below gets WITH REPLACE
            ' instead.
            If chkCoverExists.Checked = False Then
                If CnnMaster.GetSingleValue("Select Count(*) From sysdatabases Where name='" & Replace(txtDBName.Text, "'", "''") & "'") > 0 Then
                    MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt7", "你所指定的数据库实体已经存在，请重新指定！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Sub
                End If
            End If

            ' xp_fileexist returns one row whose columns report file exists, is a directory, and
            ' parent exists. For the data folder, column 1 must be nonzero.
            tb = CnnMaster.GetDataTable("xp_fileexist '" & Replace(txtDBPath.Text, "'", "''") & "'")
            If tb.Rows(0)(1) = 0 Then
                MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt8", "指定的数据库路径不存在！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
                Exit Sub
            End If
        End If

        ' For the backup, column 0 (file exists) must be nonzero. Both checks run on the SQL
        ' Server machine, so paths are as that server sees them.
        tb = CnnMaster.GetDataTable("xp_fileexist '" & Replace(txtDBBackFile.Text, "'", "''") & "'")
        If tb.Rows(0)(0) = 0 Then
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt9", "指定的备份文件不存在！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        ' The status form is shown modelessly and refreshed at once, so it paints before the
        ' synchronous restore below occupies the UI thread.
        Dim frm As New frmStatus
        frm.Label1.Text = GetLanguageText("User.frmActRestore.StringFolder.Prompt10_1", "正在从备份文件") & _
                txtDBBackFile.Text & _
                GetLanguageText("User.frmActRestore.StringFolder.Prompt10_2", "还原数据库") & _
                "【" & txtDBName.Text & "】..."
        frm.Show()
        frm.Refresh()

        ' The literal NULL stays unless the restored database yields its dates, so the insert
        ' below can still run without them.
        Dim BeginDate As String = "NULL", EndDate As String = "NULL"
        Try
            '开始执行还原
            If chkNewReg.Checked Then
                ' FILELISTONLY lists the logical files in the backup, and the first two rows'
                ' names are moved to path plus name. For example, D:\Data\ and Acct01 give
                ' D:\Data\Acct01.mdf and D:\Data\Acct01.ldf, so txtDBPath must end with a
                ' separator.
                tb = CnnMaster.GetDataTable("RESTORE FILELISTONLY FROM DISK ='" & Replace(txtDBBackFile.Text, "'", "''") & "'")
                Str = "RESTORE DATABASE [" & Replace(txtDBName.Text, "]", "]]") & "] From DISK='" & Replace(txtDBBackFile.Text, "'", "''") & "'" & _
                        " WITH MOVE '" & Replace(tb.Rows(0)(0) & "", "'", "''") & "' TO '" & Replace(txtDBPath.Text & txtDBName.Text, "'", "''") & ".mdf'," & _
                        "MOVE '" & Replace(tb.Rows(1)(0) & "", "'", "''") & "' TO '" & Replace(txtDBPath.Text & txtDBName.Text, "'", "''") & ".ldf'" & _
                        IIf(chkCoverExists.Checked, ",REPLACE", "")
            Else
                ' Without MOVE the files return to the locations recorded in the backup.
                Str = "RESTORE DATABASE [" & Replace(txtDBName.Text, "]", "]]") & "] From DISK='" & Replace(txtDBBackFile.Text, "'", "''") & "'"
            End If
            CnnMaster.Execute(Str)

            Dim CnnAccount As New EasyDBConnection
            ' The restored database is opened by name only to read its usage period; a failure
            ' here just warns, since the restore already succeeded.
            If OpenCnn(CnnAccount, cmbDBServerName.Text, TxtDBUser.Text, TxtDBPWD.Text, IIf(rdoCnnectType1.Checked, SQLConnectType.Windows身份, SQLConnectType.SQLServer身份), Trim(txtDBName.Text), True) Then
                Dim drAccount As DataRow
                Try
                    ' This reads t_AccountInfo inside the restored database, not the registry
                    ' behind m_Cnn. Any exception leaves both dates as NULL.
                    drAccount = CnnAccount.GetSingleRow("Select FStartDate,FEndDate from t_AccountInfo")
                    '帐套数据库已连接，则获取帐套使用期限
                    BeginDate = "'" & Replace(drAccount("FStartDate") & "", "'", "''") & "'"
                    EndDate = "'" & Replace(drAccount("FEndDate") & "", "'", "''") & "'"
                Catch ex As Exception
                    MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt11", "无效的帐套数据库，请核对！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
                End Try
            Else
                MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt12", "无法连接帐套数据库，导致系统无法读取帐套起始和截止日期！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
            End If
            CnnAccount.Dispose()
            CnnAccount = Nothing

            frm.Close()
            frm = Nothing

            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt13", "还原成功！"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
        Catch ex As Exception
            frm.Close()
            frm = Nothing
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt14", "数据还原失败！") & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try

        If chkNewReg.Checked Then
            ' FConnectType stores 0 for Windows authentication and 1 otherwise, the same mapping
            ' the browse buttons pass to OpenCnn. The password goes through Cryptogram before
            ' storage, and FVersion and FDisabled start as '' and 0.
            Str = "Insert Into t_AccountInfo(FID,FCode,FName,FDBServerName,FConnectType,FDBUserName,FDBPWD,FDBName,FVersion,FDisabled,FIndex,FStartDate,FEndDate)values(" & GetDBKey("t_AccountInfo", "FID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.recAdd, "", "", "", "此代码已使用！") & _
                        ",'" & SQLEncode(Trim(txtCode.Text)) & _
                        "','" & SQLEncode(Trim(txtName.Text)) & _
                        "','" & SQLEncode(Trim(cmbDBServerName.Text)) & "'," & IIf(rdoCnnectType1.Checked, 0, 1) & _
                        ",'" & SQLEncode(Trim(TxtDBUser.Text)) & _
                        "','" & SQLEncode(Cryptogram(TxtDBPWD.Text)) & _
                        "','" & SQLEncode(Trim(txtDBName.Text)) & "','',0,"

            ' FIndex is one past the current maximum, so an empty table gives 1 and a maximum of 4
            ' gives 5.
            Str = Str & m_Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_AccountInfo") & "," & BeginDate & "," & EndDate & ")"
            m_Cnn.Execute(Str)
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens a temporary master connection, resolving a "." server name through
    ''' GetDBServerName(True), and lets frmActBackFile browse the server's files. The chosen folder
    ''' and file name are joined into txtDBBackFile.
    ''' </summary>
    Private Sub btnGetBackFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetBackFile.Click
        Dim CnnMaster As New EasyDBConnection
        '连接主服务器数据库
        If OpenCnn(CnnMaster, IIf(Trim(cmbDBServerName.Text) = ".", GetDBServerName(True), Trim(cmbDBServerName.Text)), TxtDBUser.Text, TxtDBPWD.Text, IIf(rdoCnnectType1.Checked, 0, 1), "master", True) Then
            Dim frm As New frmActBackFile
            frm.CnnMaster = CnnMaster
            frm.ServerName = IIf(Trim(cmbDBServerName.Text) = ".", GetDBServerName(True), Trim(cmbDBServerName.Text))
            frm.txtFile.ReadOnly = True
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtDBBackFile.Text = frm.txtPath.Text + frm.txtFile.Text
            End If
            frm.Dispose()
            frm = Nothing
        End If

        ' Disposal happens after the picker closes, and also when OpenCnn failed.
        CnnMaster.Dispose()
        CnnMaster = Nothing
    End Sub

    Private Sub rdoCnnectType1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoCnnectType1.CheckedChanged
        ' The boxes are only disabled, so their text is still passed to OpenCnn.
        TxtDBUser.Enabled = Not rdoCnnectType1.Checked
        TxtDBPWD.Enabled = Not rdoCnnectType1.Checked
    End Sub

    Private Sub cmbDBServerName_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDBServerName.DropDown
    End Sub

    ''' <summary>
    ''' Switches between registering a new database and re-restoring the one already registered in
    ''' pForm's grid.
    ''' </summary>
    Private Sub chkNewReg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNewReg.CheckedChanged
        txtCode.ReadOnly = Not chkNewReg.Checked
        txtName.ReadOnly = Not chkNewReg.Checked
        txtDBName.ReadOnly = Not chkNewReg.Checked
        lblDBPath.Visible = chkNewReg.Checked
        txtDBPath.Visible = chkNewReg.Checked
        btnGetDBPath.Visible = chkNewReg.Checked
        chkCoverExists.Visible = chkNewReg.Checked
        ' Entering new-registration mode always clears the overwrite option, so replacing an
        ' existing database must be chosen again each time.
        If chkNewReg.Checked Then chkCoverExists.Checked = False
        chkCoverExists.Enabled = chkNewReg.Checked

        ' If the grid is empty, the three fields are cleared and stay read-only, so the
        ' empty-field checks in btnOK_Click block the restore.
        If Not chkNewReg.Checked AndAlso pForm.EasyGrid1.Rows.Count > 0 Then
            '连接本帐套已注册信息
            txtCode.Text = pForm.EasyGrid1.Item(Nothing, "FCode", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            txtName.Text = pForm.EasyGrid1.Item(Nothing, "FName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            txtDBName.Text = pForm.EasyGrid1.Item(Nothing, "FDBName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
        Else
            txtCode.Text = ""
            txtName.Text = ""
            txtDBName.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as btnGetBackFile_Click, but frmActServerDir returns only a folder,
    ''' which becomes the target for the new .mdf and .ldf files.
    ''' </summary>
    Private Sub btnGetDBPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetDBPath.Click
        Dim CnnMaster As New EasyDBConnection
        '连接主服务器数据库
        If OpenCnn(CnnMaster, IIf(Trim(cmbDBServerName.Text) = ".", GetDBServerName(True), Trim(cmbDBServerName.Text)), TxtDBUser.Text, TxtDBPWD.Text, IIf(rdoCnnectType1.Checked, 0, 1), "master", True) Then
            Dim frm As New frmActServerDir
            frm.CnnMaster = CnnMaster
            frm.ServerName = IIf(Trim(cmbDBServerName.Text) = ".", GetDBServerName(True), Trim(cmbDBServerName.Text))
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtDBPath.Text = frm.txtPath.Text
            End If
            frm.Dispose()
            frm = Nothing
        End If

        CnnMaster.Dispose()
        CnnMaster = Nothing
    End Sub
End Class
