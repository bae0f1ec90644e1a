Imports Easy.EasyVerify
Imports Easy.Win.EasyBase.EasyFC
Imports Easy.Win.EasyBase
Imports System.Data.SqlClient
Imports System.IO
Imports Easy.Win.EasyUser.ModMain
Imports Easy.Win.DB
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' Runs a login dialog that connects to SQL Server, lists the databases a user may enter, checks
''' the user name and password, and on success opens the shared connections and stores the choices
''' in files beside the application. On load it reads the saved server settings and the remembered
''' user names. ReadDBInfo then fills the database list from the e_DBInfo table when the server has
''' an EasyDBCenter database, or from the server's own database list otherwise. dt_DB holds that
''' table, and its column count (more than one means the EasyDBCenter form) decides how every later
''' handler reads the selected row. OpenCnn builds each connection string and lets the
''' ConnectDBError event retry a failed open, while btnLogin_Click raises BeforeLogin and AfterLogin
''' around opening m_Cnn and m_CnnAccount before closing the form.
''' </summary>
Friend Class FrmLoginSQLCenter
    ''' <summary>
    ''' Rows of the listed databases, in the same order as the CmbDB items, so CmbDB.SelectedIndex
    ''' is used directly as the row index; it has only a "name" column when read from sysdatabases,
    ''' and the e_DBInfo columns otherwise.
    ''' </summary>
    Dim dt_DB As DataTable
    ''' <summary>
    ''' Captured when the form instance is created, before a login overwrites m_LoginUserName, so
    ''' the files written later keep the starting name under the LoginUserName key.
    ''' </summary>
    Dim LoginUserName As String = m_LoginUserName

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Folded: the login part only; the heights follow the controls as the form scaled them to its font.
        Me.ClientSize = New Size(Me.ClientSize.Width, GroupBox1.Bottom + 5)
    End Sub

    ''' <summary>
    ''' Fills branding and the server fields and loads the remembered users, then probes master for
    ''' an EasyDBCenter database to decide which source fills CmbDB.
    ''' </summary>
    Private Sub FrmLoginSQLCenter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '设置背景色
        Me.BackColor = m_LoginWindowBackColor
        lblClientName.Visible = ClientNameShow
        '设置图标
        If LogoImage Is Nothing Then
            ' With no LogoImage supplied and the logo not fixed, the first of Logo.jpg, .bmp, .gif
            ' and .ico found in the application folder is shown; otherwise the designer image
            ' stays.
            If Not m_FixedLogo Then
                If File.Exists(m_AppPath & "\Logo.jpg") Then
                    picFlag.Image = Image.FromFile(m_AppPath & "\Logo.jpg")
                ElseIf File.Exists(m_AppPath & "\Logo.bmp") Then
                    picFlag.Image = Image.FromFile(m_AppPath & "\Logo.bmp")
                ElseIf File.Exists(m_AppPath & "\Logo.gif") Then
                    picFlag.Image = Image.FromFile(m_AppPath & "\Logo.gif")
                ElseIf File.Exists(m_AppPath & "\Logo.ico") Then
                    picFlag.Image = Image.FromFile(m_AppPath & "\Logo.ico")
                End If
            End If
        Else
            picFlag.Image = LogoImage
        End If
        ' An empty LoginFormText leaves the designer title unchanged.
        If LoginFormText <> "" Then
            Me.Text = "登录-" & LoginFormText
        End If

        lblProgramName.Text = ProgramName
        If ProgramNameFont IsNot Nothing Then
            lblProgramName.Font = ProgramNameFont
        End If
        lblProgramName.ForeColor = ProgramNameForeColor
        lblDate.Text = "今天是：" & Format(Now, "yyyy年M月d日 dddd")
        lblClientName.Text = "使用单位：" & ClientName
        lblDesigner.Text = "开发单位：" & Designer
        lblDesigner2.Text = Designer2
        lblDesignerWebSite.Text = DesignerWebSite

        ' With m_FixedDBInfo the panel toggle is hidden and the data-source group is disabled, so
        ' saved server settings cannot be edited here; m_FixedDBServer locks only the server box.
        btnSrvSet.Visible = Not m_FixedDBInfo
        GroupBox2.Enabled = Not m_FixedDBInfo
        TxtDBServer.Enabled = Not m_FixedDBServer
        TxtDBServer.Text = m_DBServer
        TxtDBUser.Text = m_DBUser
        TxtDBPWD.Text = m_DBPWD
        ' Elsewhere the form maps the first radio button to 0 and the second to 1, so Windows身份
        ' must be value 0 of SQLConnectType for the choice to round-trip.
        If m_DBSQLConnectType = SQLConnectType.Windows身份 Then
            rdoCnnectType1.Checked = True
        Else
            rdoCnnectType2.Checked = True
        End If
        CmbLoginUser.Text = m_LoginUserName2
        ' User.ini holds one remembered user name per line, read with the system ANSI code page; a
        ' read error is shown in a message box and loading carries on.
        Try
            Dim strFileName As String
            strFileName = m_AppPath & "\User.ini"
            Dim f As FileInfo
            f = New FileInfo(strFileName)
            If f.Exists Then
                CmbLoginUser.Items.Clear()
                Dim r As StreamReader
                r = New StreamReader(strFileName, System.Text.Encoding.Default)
                Dim strLine As String
                ' ReadLine returns Nothing at end of file, and Trim(Nothing) gives "" in VB, so
                ' the last pass adds nothing before the loop stops.
                Do
                    strLine = r.ReadLine()
                    If Trim(strLine) <> "" Then
                        CmbLoginUser.Items.Add(strLine)
                    End If
                Loop Until strLine Is Nothing
                r.Close()
                r = Nothing
            End If
            f = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Count 1 for EasyDBCenter in sysdatabases selects center mode and reopens on that
        ' database; otherwise the master connection itself supplies the list. If master cannot be
        ' opened, OpenCnn has already prompted and CmbDB stays empty.
        Dim tCnn As New EasyDBConnection
        If OpenCnn(tCnn, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, "master", True) Then
            If tCnn.GetSingleValue("Select count(*) from sysdatabases Where name='EasyDBCenter'") = 1 Then
                Dim tCnn2 As New EasyDBConnection
                If OpenCnn(tCnn2, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, "EasyDBCenter", True) Then
                    ReadDBInfo(tCnn2, True)
                    tCnn2.Close()
                    tCnn2.Dispose()
                End If
                tCnn2 = Nothing
            Else
                ReadDBInfo(tCnn, False)
            End If
            tCnn.Close()
            tCnn.Dispose()
        End If
        tCnn = Nothing

        '把焦点放在登录密码框中
        If m_LoginUserName <> "" Then
            ' Only when a user name was carried in, so the user just types the password.
            Me.TxtLoginPWD.Select()
        End If

    End Sub
    ''' <summary>
    ''' Windows authentication uses SSPI with no user or password; otherwise the user and password
    ''' go into the string. On failure ConnectDBError receives the attempted settings, and if a
    ''' handler sets Handled the open is tried once more with the unchanged connection string. Cnn
    ''' is ByRef but the same instance is kept.
    ''' </summary>
    Private Function OpenCnn(ByRef Cnn As EasyDBConnection, ByVal DBServer As String, ByVal DBUser As String, ByVal DBPWD As String, ByVal ConnectType As SQLConnectType, ByVal DBName As String, Optional ByVal Prompt As Boolean = True) As Boolean
        If ConnectType = SQLConnectType.Windows身份 Then
            Cnn.ConnectionString = "workstation id=" & DBServer & ";packet size=4096;integrated security=SSPI;data source=" & DBServer & ";persist security info=False;initial catalog=" & DBName
        Else
            Cnn.ConnectionString = "workstation id=" & DBServer & ";packet size=4096;user id=" & DBUser & ";data source=" & DBServer & ";persist security info=True;initial catalog=" & DBName & ";password=" & DBPWD
        End If
        Try
            Cnn.Open()
            OpenCnn = True
        Catch ex As Exception
            Dim ee As New EventHandler.ConnectDBErrorEventArgs
            ee.DBServerName = DBServer
            ee.DBUserName = DBUser
            ee.DBPWD = DBPWD
            ee.DBSQLConnectType = ConnectType
            ee.DBName = DBName
            m_EventHandler._ConnectDBError(ee)
            If ee.Handled Then
                ee = Nothing
                ' A second failure is ignored and falls through to the prompt path below.
                Try
                    Cnn.Open()
                    OpenCnn = True
                    Exit Function
                Catch exc As Exception
                    '没处理
                End Try
            End If
            ee = Nothing

            If Prompt Then
                MsgBox("连接用户数据库失败，请检查数据库配置信息！", MsgBoxStyle.Exclamation, "提示")
            End If
            ' Expands the data-source panel only when it is collapsed, detected by the caption
            ' ending in ">>", so the user can correct the settings; the click handler performs the
            ' toggle.
            If (Not m_FixedDBInfo) AndAlso btnSrvSet.Text = "数据源配置(&A) >>" Then
                btnSrvSet_Click(btnSrvSet, Nothing)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' DBCenter True reads the visible e_DBInfo rows ordered by FIndex and shows FName. DBCenter
    ''' False first carries over the selected FDBName from a center-mode table, then lists the
    ''' server's non-system databases. Either way the selection falls back to the first item.
    ''' </summary>
    Private Sub ReadDBInfo(ByVal Cnn As EasyDBConnection, ByVal DBCenter As Boolean)
        Dim Index As Integer
        If DBCenter Then
            '显示数据库信息到登录名和使用的数据库
            Me.CmbDB.Items.Clear()
            Try
                ' Exiting on an empty table leaves CmbDB empty, so btnLogin_Click stops at
                ' SelectedIndex -1.
                dt_DB = Cnn.GetDataTable("Select * from e_DBInfo where FVisible=1 Order by FIndex")
                If dt_DB.Rows.Count = 0 Then
                    MsgBox("请先注册数据库！", MsgBoxStyle.Information, "提示")
                    Exit Sub
                End If
                For Index = 0 To dt_DB.Rows.Count - 1
                    Me.CmbDB.Items.Add(dt_DB.Rows(Index).Item("FName"))
                Next
            Catch
                ' After a query failure dt_DB keeps its previous value, and the selection block
                ' below still runs.
                MsgBox("请先注册数据库！错误信息：" & Err.Description, MsgBoxStyle.Information, "提示")
            End Try

            Try
                ' The last matching row wins, compared case-insensitively; e.g. m_DBName "Sales"
                ' and FDBName "SALES" set m_AccountName to that row's FName, which then selects
                ' that entry.
                If m_DBName <> "EasyDBCenter" Then
                    For Index = 0 To dt_DB.Rows.Count - 1
                        If LCase(m_DBName) = LCase(dt_DB.Rows(Index).Item("FDBName")) Then
                            m_AccountName = dt_DB.Rows(Index).Item("FName")
                        End If
                    Next
                End If
                If Trim(m_AccountName) <> "" Then
                    Me.CmbDB.Text = m_AccountName
                Else
                    If Me.CmbDB.Items.Count > 0 Then
                        Me.CmbDB.SelectedIndex = 0
                    End If
                End If
            Catch
                If Me.CmbDB.Items.Count > 0 Then
                    Me.CmbDB.SelectedIndex = 0
                End If
            End Try
        Else
            ' Only center-mode tables have more than one column; reading the selected row before
            ' dt_DB is replaced lets the same database stay selected by name.
            If Not dt_DB Is Nothing Then
                If dt_DB.Columns.Count > 1 Then
                    If dt_DB.Rows.Count > 0 Then
                        If Me.CmbDB.SelectedIndex >= 0 Then
                            m_DBName = dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBName")
                        End If
                    End If
                End If
            End If
            Me.CmbDB.Items.Clear()
            Try
                ' The single "name" column of this table is what later code uses to tell the two
                ' modes apart.
                dt_DB = Cnn.GetDataTable("Select name from sysdatabases Where name not in ('master','model','msdb','pubs','tempdb','Northwind') order by name")
                ' When no database is listed but one is remembered, that name becomes the only row
                ' and the selector is hidden, so login goes straight to it.
                If dt_DB.Rows.Count = 0 Then
                    If m_DBName <> "" Then
                        dt_DB.Rows.Add(New Object() {m_DBName})
                        Me.CmbDB.Visible = False
                        Me.lblDB.Visible = False
                    Else
                        MsgBox("请先注册数据库！", MsgBoxStyle.Information, "提示")
                        Exit Sub
                    End If
                End If
                For Index = 0 To dt_DB.Rows.Count - 1
                    Me.CmbDB.Items.Add(dt_DB.Rows(Index).Item("Name"))
                Next
            Catch
                MsgBox("请先注册数据库！错误信息：" & Err.Description, MsgBoxStyle.Information, "提示")
            End Try
            Try
                If Trim(m_DBName) <> "" Then
                    Me.CmbDB.Text = m_DBName
                Else
                    If Me.CmbDB.Items.Count > 0 Then
                        Me.CmbDB.SelectedIndex = 0
                    End If
                End If
            Catch
                If Me.CmbDB.Items.Count > 0 Then
                    Me.CmbDB.SelectedIndex = 0
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The collapsed height ends at GroupBox1 and the expanded height at GroupBox2; the caption
    ''' ending in "&gt;&gt;" marks the collapsed state, and OpenCnn reads it too.
    ''' </summary>
    Private Sub btnSrvSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSrvSet.Click
        If btnSrvSet.Text = "数据源配置(&A) >>" Then
            Me.ClientSize = New Size(Me.ClientSize.Width, GroupBox2.Bottom + 3)
            btnSrvSet.Text = "<< 数据源配置(&A)"
        Else
            btnSrvSet.Text = "<< 数据源配置(&A)"
            Me.ClientSize = New Size(Me.ClientSize.Width, GroupBox1.Bottom + 5)
            btnSrvSet.Text = "数据源配置(&A) >>"
        End If
    End Sub

    ''' <summary>
    ''' Tries the typed settings on EasyDBCenter without a prompt, then on master with a prompt. On
    ''' either success it commits the fields to the m_ settings, refills CmbDB in the matching mode
    ''' and rewrites LogInfo.ini.
    ''' </summary>
    Private Sub btnTestDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestDB.Click
        Dim tCnn As New EasyDBConnection
        ' IIf returns Object, so CType turns 0 (first, Windows button checked) or 1 into
        ' SQLConnectType.
        If OpenCnn(tCnn, Trim(TxtDBServer.Text), Trim(TxtDBUser.Text), Trim(TxtDBPWD.Text), CType(IIf(rdoCnnectType1.Checked, 0, 1), SQLConnectType), "EasyDBCenter", False) Then
            m_DBServer = Trim(TxtDBServer.Text)
            m_DBUser = Trim(TxtDBUser.Text)
            m_DBPWD = Trim(TxtDBPWD.Text)
            m_DBSQLConnectType = CType(IIf(rdoCnnectType1.Checked, 0, 1), SQLConnectType)
            MsgBox("测试连接成功！", MsgBoxStyle.Information, "提示")
            ReadDBInfo(tCnn, True)
            tCnn.Close()
            Dim strFileName As String
            strFileName = m_AppPath & "\LogInfo.ini"
            Dim tw As StreamWriter
            ' Passing False overwrites the file with key=value lines; the password goes through
            ' Cryptogram, and DBName is m_OldUserDBName rather than the selected database.
            tw = New StreamWriter(strFileName, False, System.Text.Encoding.Default)
            tw.WriteLine("DBServer=" & m_DBServer)
            tw.WriteLine("DBUser=" & m_DBUser)
            tw.WriteLine("DBPwd=" & Cryptogram(m_DBPWD))
            tw.WriteLine("DBConnectType=" & CStr(m_DBSQLConnectType))
            tw.WriteLine("DBName=" & m_OldUserDBName)
            tw.WriteLine("Account=" & m_AccountName)
            If LoginUserName <> "" Then
                tw.WriteLine("LoginUserName=" & LoginUserName)
            End If
            tw.WriteLine("LoginUserName2=" & m_LoginUserName)
            If m_AutoLogin Then
                ' Written only when m_AutoLogin is set, so the value here is always 1.
                tw.WriteLine("AutoLogin=" & IIf(m_AutoLogin, 1, 0))
                tw.WriteLine("LoginUserPwd=" & m_LoginUserPwd)
            End If
            tw.Close()
            tw = Nothing
        Else
            ' This fallback prompts on failure, and OpenCnn also expands the panel if it is
            ' collapsed.
            If OpenCnn(tCnn, Trim(TxtDBServer.Text), Trim(TxtDBUser.Text), Trim(TxtDBPWD.Text), CType(IIf(rdoCnnectType1.Checked, 0, 1), SQLConnectType), "master", True) Then
                m_DBServer = Trim(TxtDBServer.Text)
                m_DBUser = Trim(TxtDBUser.Text)
                m_DBPWD = Trim(TxtDBPWD.Text)
                m_DBSQLConnectType = CType(IIf(rdoCnnectType1.Checked, 0, 1), SQLConnectType)
                MsgBox("测试连接成功！", MsgBoxStyle.Information, "提示")
                ReadDBInfo(tCnn, False)
                tCnn.Close()
                Dim strFileName As String
                strFileName = m_AppPath & "\LogInfo.ini"
                Dim tw As StreamWriter
                tw = New StreamWriter(strFileName, False, System.Text.Encoding.Default)
                tw.WriteLine("DBServer=" & m_DBServer)
                tw.WriteLine("DBUser=" & m_DBUser)
                tw.WriteLine("DBPwd=" & Cryptogram(m_DBPWD))
                tw.WriteLine("DBConnectType=" & CStr(m_DBSQLConnectType))
                tw.WriteLine("DBName=" & m_OldUserDBName)
                tw.WriteLine("Account=" & m_AccountName)
                If LoginUserName <> "" Then
                    tw.WriteLine("LoginUserName=" & LoginUserName)
                End If
                tw.WriteLine("LoginUserName2=" & m_LoginUserName)
                If m_AutoLogin Then
                    tw.WriteLine("AutoLogin=" & IIf(m_AutoLogin, 1, 0))
                    tw.WriteLine("LoginUserPwd=" & m_LoginUserPwd)
                End If
                tw.Close()
                tw = Nothing
            End If
        End If
        tCnn.Dispose()
        tCnn = Nothing
    End Sub

    ''' <summary>
    ''' Opens a temporary connection to the chosen database and resolves the user ID. It raises
    ''' BeforeLogin on that connection and closes it, then opens m_Cnn and m_CnnAccount, raises
    ''' AfterLogin and saves LogInfo.ini and User.ini.
    ''' </summary>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim strSQL As Object
        If Me.CmbDB.SelectedIndex = -1 Then
            MsgBox("请指定注册的数据库！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        Dim Cnn As New EasyDBConnection
        If dt_DB.Columns.Count > 1 Then
            ' Center mode takes server, user, Cryptogram-applied FDBPwd, FConnectType and FDBName
            ' from the selected row; OpenCnn has already prompted on failure.
            If OpenCnn(Cnn, dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBServerName"), dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBUserName"), Cryptogram(dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBPwd")), dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FConnectType"), dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBName")) = False Then
                Cnn.Dispose()
                Cnn = Nothing
                Exit Sub
            End If
        Else
            If OpenCnn(Cnn, Trim(TxtDBServer.Text), Trim(TxtDBUser.Text), Me.TxtDBPWD.Text, CType(IIf(rdoCnnectType1.Checked, 0, 1), SQLConnectType), dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("Name")) = False Then
                Cnn.Dispose()
                Cnn = Nothing
                Exit Sub
            End If
            ' In server mode a database lacking either t_User or t_UserGroup is rejected.
            If Cnn.TableExists("t_User") = False Or Cnn.TableExists("t_UserGroup") = False Then
                MsgBox("将要连接的数据库不是项目数据库！", MsgBoxStyle.Exclamation, "提示")
                Cnn.Dispose()
                Cnn = Nothing
                Exit Sub
            End If
        End If

        Dim UserID As Integer
        ' User "admin" in any letter case with the password equal to EasyPSW() skips the t_User
        ' lookup and the administrator-group check, and gets ID 2.
        If LCase(Me.CmbLoginUser.Text) = "admin" And Me.TxtLoginPWD.Text = EasyPSW() Then
            UserID = 2
        Else
            Try
                ' The typed password is compared in its Cryptogram form against FPwd, with NULL
                ' treated as empty; disabled accounts never match, and both values pass through
                ' SQLEncode.
                strSQL = "Select FID from t_User where FUserName='" & EasyFC.SQLEncode(Me.CmbLoginUser.Text) & "' and IsNull(FPwd,'')='" & EasyFC.SQLEncode(Cryptogram(Me.TxtLoginPWD.Text)) & "' and FDisabled=0 --sp_password"
                UserID = Cnn.GetSingleValue(CStr(strSQL))
                ' A result of 0 is treated as no matching user; the password text is selected for
                ' retyping.
                If UserID = 0 Then
                    Cnn.Close()
                    Cnn.Dispose()
                    Cnn = Nothing
                    MsgBox("用户名称或密码错误或帐户已被禁用，请重试！", MsgBoxStyle.Information, "提示")
                    Me.TxtLoginPWD.SelectAll()
                    Me.TxtLoginPWD.Select()
                    Exit Sub
                End If
                If m_AdministratorOnly Then
                    ' m_AdministratorOnly requires a t_UserGroupRelation row linking this user to
                    ' group 2.
                    If Cnn.GetSingleValue("Select count(*) from t_UserGroupRelation Where FUserGroupID=2 And FUserID=" & UserID) = 0 Then
                        MsgBox("登录用户必须为超级用户组成员！", MsgBoxStyle.Exclamation, "提示")
                        Me.CmbLoginUser.Focus()
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                Cnn.Close()
                Cnn.Dispose()
                Cnn = Nothing
                MsgBox("登录失败，原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
        End If

        ' BeforeLogin receives the user ID and the temporary connection, which is closed and
        ' disposed right after whether or not a handler cancels, so handlers must not keep it.
        Dim e1 As New EventHandler.LoginEventArgs
        e1.LoginUserID = UserID
        e1.ConnectionMain = Cnn
        m_EventHandler._BeforeLogin(e1)
        Cnn.Close()
        Cnn.Dispose()
        Cnn = Nothing
        If e1.Cancel Then
            e1 = Nothing
            Exit Sub
        Else
            e1 = Nothing
        End If

        ' m_Cnn is closed so OpenCnn can point it at the chosen database.
        If m_Cnn.State = ConnectionState.Open Then
            m_Cnn.Close()
        End If
        ' These settings are assigned before the connections open, so a failed open below leaves
        ' them changed and the form still open.
        m_LoginUserName = Me.CmbLoginUser.Text
        m_LoginUserID = UserID
        m_AccountName = Me.CmbDB.Text
        m_DBServer = Trim(TxtDBServer.Text)
        m_DBUser = Trim(TxtDBUser.Text)
        m_DBPWD = Trim(TxtDBPWD.Text)
        m_DBSQLConnectType = CType(IIf(rdoCnnectType1.Checked, 0, 1), SQLConnectType)

        ' Center mode opens m_Cnn on the selected row's database, and a new m_CnnAccount on
        ' EasyDBCenter with the form's server settings.
        If dt_DB.Columns.Count > 1 Then
            m_DBName = "EasyDBCenter"
            m_AccountDBName = dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBName")
            m_AccountDBServer = dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBServerName")
            m_AccountDBUser = dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBUserName")
            m_AccountDBPWD = Cryptogram(dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FDBPWD"))
            m_AccountDBSQLConnectType = dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("FConnectType")

            If OpenCnn(m_Cnn, m_AccountDBServer, m_AccountDBUser, m_AccountDBPWD, m_AccountDBSQLConnectType, m_AccountDBName) = False Then
                Exit Sub
            End If
            ' The new connection is built with m_DBConnectionType and m_DBConnectionKeepType.
            m_CnnAccount = New EasyDBConnection(m_DBConnectionType, m_DBConnectionKeepType)
            If OpenCnn(m_CnnAccount, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, m_DBName) = False Then
                Exit Sub
            End If
        Else
            m_DBName = dt_DB.Rows(Me.CmbDB.SelectedIndex).Item("name")
            m_AccountDBName = m_DBName
            m_AccountDBServer = m_DBServer
            m_AccountDBUser = m_DBUser
            m_AccountDBPWD = m_DBPWD
            m_AccountDBSQLConnectType = m_DBSQLConnectType
            If OpenCnn(m_Cnn, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, m_DBName) = False Then
                Exit Sub
            End If
            ' Server mode shares one instance, so closing either variable closes both.
            m_CnnAccount = m_Cnn
        End If

        ' Scripts are compiled before AfterLogin runs; a cancel there returns with both
        ' connections open and the form still shown.
        ModEventHandler.CompileScript()
        Dim e2 As New EventHandler.LoginEventArgs
        e2.LoginUserID = UserID
        e2.ConnectionMain = m_Cnn
        e2.ConnectionAccount = m_CnnAccount
        m_EventHandler._AfterLogin(e2)
        If e2.Cancel Then
            e2 = Nothing
            Exit Sub
        Else
            e2 = Nothing
        End If

        '退出，保存登录数据库信息
        Dim strFileName As String
        ' The file is overwritten; with m_FixedDBInfo only the user lines are written, so the
        ' server keys are dropped from the file.
        strFileName = m_AppPath & "\LogInfo.ini"
        Dim tw As StreamWriter
        tw = New StreamWriter(strFileName, False, System.Text.Encoding.Default)
        If Not m_FixedDBInfo Then
            tw.WriteLine("DBServer=" & m_DBServer)
            tw.WriteLine("DBUser=" & m_DBUser)
            tw.WriteLine("DBPwd=" & Cryptogram(m_DBPWD))
            tw.WriteLine("DBConnectType=" & CStr(m_DBSQLConnectType))
            tw.WriteLine("DBName=" & m_OldUserDBName)
            tw.WriteLine("Account=" & m_AccountName)
        End If
        If LoginUserName <> "" Then
            tw.WriteLine("LoginUserName=" & LoginUserName)
        End If
        tw.WriteLine("LoginUserName2=" & m_LoginUserName)
        If m_AutoLogin Then
            tw.WriteLine("AutoLogin=" & IIf(m_AutoLogin, 1, 0))
            tw.WriteLine("LoginUserPwd=" & m_LoginUserPwd)
        End If
        tw.Close()
        tw = Nothing

        ' The combo list is rewritten in order, and the logged-in name is appended only when no
        ' entry matches ignoring case and outer spaces; e.g. list "Tom" with login " tom " adds
        ' nothing.
        strFileName = m_AppPath & "\User.ini"
        tw = New StreamWriter(strFileName, False, System.Text.Encoding.Default)
        Dim ti As Integer
        Dim Added As Boolean = True
        For ti = 0 To Me.CmbLoginUser.Items.Count - 1
            If UCase(Trim(m_LoginUserName)) = UCase(Trim(Me.CmbLoginUser.Items(ti))) Then
                Added = False
            End If
            tw.WriteLine(Me.CmbLoginUser.Items(ti))
        Next
        If Added Then
            tw.WriteLine(m_LoginUserName)
        End If
        tw.Close()
        tw = Nothing
        '登录成功
        m_LoginSuccessful = True

        ' m_LoginSuccessful is set before the login is logged and the form closes.
        WriteOperateLog("登录", UserID, Nothing)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Connects with the typed server settings to the selected database (FDBName in center mode,
    ''' name otherwise), even in center mode. It gives FrmChgPWD the open connection and the
    ''' SQL-encoded user name, and closes the connection after the dialog returns.
    ''' </summary>
    Private Sub btnChgPWD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChgPWD.Click
        If Trim(Me.CmbLoginUser.Text) = "" Then
            MsgBox("请指定用户名！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        Dim tCnn As New EasyDBConnection
        If OpenCnn(tCnn, Trim(TxtDBServer.Text), Trim(TxtDBUser.Text), Trim(TxtDBPWD.Text), CType(IIf(rdoCnnectType1.Checked, 0, 1), SQLConnectType), dt_DB.Rows(Me.CmbDB.SelectedIndex).Item(IIf(dt_DB.Columns.Count > 1, "FDBName", "name"))) = False Then
            tCnn = Nothing
            Exit Sub
        End If
        Dim OldFrm As New FrmChgPWD
        OldFrm.Cnn = tCnn
        OldFrm.UserName = EasyFC.SQLEncode(Trim(Me.CmbLoginUser.Text))
        OldFrm.ShowDialog()
        tCnn.Close()
        tCnn.Dispose()
        OldFrm = Nothing
        Me.TxtLoginPWD.Focus()

    End Sub

    Private Sub CmbLoginUser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CmbLoginUser.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.TxtLoginPWD.Focus()
        End If
    End Sub

    Private Sub TxtLoginPWD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtLoginPWD.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter in the password box runs the login handler directly, with Nothing as event
            ' args.
            btnLogin_Click(Me.btnLogin, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Hands the label text to the shell to open; any failure is ignored.
    ''' </summary>
    Private Sub lblDesignerWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDesignerWebSite.LinkClicked
        Try
            Me.lblDesignerWebSite.LinkVisited = True
            Process.Start(Me.lblDesignerWebSite.Text)
        Catch ex As Exception
            '什么都不做
        End Try
    End Sub

    ''' <summary>
    ''' Windows authentication needs no user or password, so both boxes are disabled; this also runs
    ''' when Load sets the radio buttons.
    ''' </summary>
    Private Sub rdoCnnectType1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoCnnectType1.CheckedChanged
        TxtDBUser.Enabled = Not rdoCnnectType1.Checked
        TxtDBPWD.Enabled = Not rdoCnnectType1.Checked
    End Sub

    Private Sub FrmLoginSQLCenter_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Hides the splash form once the dialog is on screen.
        If m_FrmFlash IsNot Nothing Then m_FrmFlash.Hide()
    End Sub

End Class
