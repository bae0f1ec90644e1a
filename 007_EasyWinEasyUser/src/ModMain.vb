Imports System.IO
Imports System.Text

''' <summary>
''' The state every EasyUser instance shares (connections, event hub, login and database settings,
''' branding, registration), the login itself and the small services the other modules call.
''' </summary>
Module ModMain

#Region " 连接和事件 "
    '主数据库连接和账套数据库连接
    Public m_Cnn As EasyDBConnection
    ''' <summary>
    ''' After a login, SetAccountToMain points this field at the same object as m_Cnn, so both names
    ''' share one connection.
    ''' </summary>
    Public m_CnnAccount As EasyDBConnection
    '外部窗体的事件
    Public m_EventHandler As New EventHandler

    Public m_DBConnectionType As EasyDBConnection.ConnectionTypeEnum = EasyDBConnection.ConnectionTypeEnum.SqlClient
    ''' <summary>
    ''' With AlwaysClose, GetValue and the log form close the connection after each query.
    ''' </summary>
    Public m_DBConnectionKeepType As EasyDBConnection.ConnectionKeepTypeEnum = EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose
#End Region

#Region " 数据库和登录设置 "
    Public m_AppPath As String = System.Windows.Forms.Application.StartupPath

    ''' <summary>
    ''' When set, ReadLogInfo leaves the server, user, password, connect type and database name as
    ''' they are.
    ''' </summary>
    Public m_FixedDBInfo As Boolean
    ''' <summary>
    ''' Keeps m_DBName from being replaced by LogInfo.ini. A ReadDBInfoFile call with All set still
    ''' overrides it.
    ''' </summary>
    Public m_FixedDBName As Boolean
    ''' <summary>
    ''' The same as m_FixedDBName, for the server name.
    ''' </summary>
    Public m_FixedDBServer As Boolean

    Public m_DBServer As String = "."
    Public m_DBName As String = ""
    Public m_DBUser As String = "sa"
    Public m_DBPWD As String = ""
    ''' <summary>
    ''' Selects the connection string in OpenCnn. For Windows身份, m_DBUser and m_DBPWD are not put
    ''' into it.
    ''' </summary>
    Public m_DBSQLConnectType As SQLConnectType = SQLConnectType.SQLServer身份
    '登录前配置的用户数据库名称(数据中心登录时 m_DBName 变为 EasyDBCenter)
    Public m_OldUserDBName As String = ""

    ''' <summary>
    ''' The account fields are filled from the main database fields by SetAccountToMain at every
    ''' login or LogDBInfo connect.
    ''' </summary>
    Public m_AccountDBServer As String = ""
    Public m_AccountDBName As String = ""
    Public m_AccountDBUser As String = ""
    Public m_AccountDBPWD As String = ""
    Public m_AccountDBSQLConnectType As SQLConnectType = SQLConnectType.SQLServer身份
    Public m_AccountAction As Boolean
    Public m_AccountCode As String = ""
    Public m_AccountName As String = ""

    Public m_LoginForm As LoginFormEnum = LoginFormEnum.UserDB
    Public m_AdministratorOnly As Boolean
    ''' <summary>
    ''' Set only after BeforeLogin passes. The log and user helpers use it whenever they are given
    ''' UserID 0.
    ''' </summary>
    Public m_LoginUserID As Integer
    Public m_LoginUserName As String = ""
    '上次登录的用户名称
    Public m_LoginUserName2 As String = ""
    '自动登录(LogInfo.ini 中 AutoLogin=1)及其保存的密码(已加密)
    Public m_AutoLogin As Boolean
    ''' <summary>
    ''' LoginDB compares this value as it stands with FPwd and does not pass it through Cryptogram.
    ''' </summary>
    Public m_LoginUserPwd As String = ""
    Public m_LoginSuccessful As Boolean

    Public m_StandAlone As Boolean
    Public m_StandAloneBySN As Boolean
    Public m_ProgramVersion As String = ""
#End Region

#Region " 界面和开发者信息 "
    Public m_FixedLogo As Boolean
    Public LogoImage As Image
    Public LoginFormText As String = ""
    Public ProgramName As String = ""
    Public ProgramNameFont As Font
    Public ProgramNameForeColor As Color = SystemColors.ControlText
    Public m_LoginWindowBackColor As Color = SystemColors.Control
    Public Designer2 As String = ""
    Public DesignerWebSite As String = ""
    Public DesignerTel As String = ""
    Public DesignerFax As String = ""
    Public DesignerQQ As String = ""
    Public DesignerEMail As String = ""
    Public BuyOnLine As String = ""
    Public ClientNameShow As Boolean = True
    Public ClientShortNameShow As Boolean = True
    Public FlashWinWidth As Integer = 400
    Public FlashWinHeight As Integer = 300
    Public FlashWinImage As Image
    ''' <summary>
    ''' This image fills the upper part of the lock window; PictureBox zoom keeps its proportions.
    ''' </summary>
    Public LockSystemWinImage As Image

    Public EnabledEditCustomPower As Boolean
    Public PowerClass1Text As String = "分类1"
    Public PowerClass2Text As String = "分类2"
    Public PowerClass3Text As String = "分类3"
    Public PowerClass4Text As String = "分类4"
    Public PowerClass1Visible As Boolean
    Public PowerClass2Visible As Boolean
    Public PowerClass3Visible As Boolean
    Public PowerClass4Visible As Boolean

    ''' <summary>
    ''' While this is False, WriteOperateLog returns at once and t_OperateLog gets nothing.
    ''' </summary>
    Public OperateLogWrite As Boolean
    Public HiddenNotAbleData As Boolean
#End Region

#Region " 注册和试用 "
    Public ActiveSpareSN As Boolean
    Public RegisterAttachKeyShow As Boolean
    Public RegisterDateShow As Boolean
    Public SoftKey As String = ""
    Public UKey As String = ""
    ''' <summary>
    ''' Zero or less turns the trial check off. CheckTry then lets every login through, and
    ''' CheckEnabled returns -1.
    ''' </summary>
    Public TryDays As Integer
    ''' <summary>
    ''' Once the days left drop to this number or below, CheckTry shows a reminder at each login.
    ''' </summary>
    Public TryAdvancePromptDays As Integer

    '调用者注册时给出的信息
    Private m_RegDesigner As String = ""
    Private m_RegClientName As String = ""
    Private m_RegClientShortName As String = ""
    Private m_RegKey As String = ""
    Private m_RegClientSN As String = ""
    '从加密锁读到的信息，未检索到加密锁时为空
    Private m_KeyFound As Boolean
    ''' <summary>
    ''' Returned by RegisterAttachKey. Nothing in this module assigns it, so it stays empty.
    ''' </summary>
    Private m_RegisterAttachKey As String = ""

    Public ReadOnly Property Designer() As String
        Get
            Return m_RegDesigner
        End Get
    End Property
    Public ReadOnly Property ClientName() As String
        Get
            ' Client name, short name and serial number read as empty until a key is found,
            ' whatever the caller registered.
            Return IIf(m_KeyFound, m_RegClientName, "")
        End Get
    End Property
    Public ReadOnly Property ClientShortName() As String
        Get
            Return IIf(m_KeyFound, m_RegClientShortName, "")
        End Get
    End Property
    Public ReadOnly Property ClientSN() As String
        Get
            Return IIf(m_KeyFound, m_RegClientSN, "")
        End Get
    End Property
    Public ReadOnly Property RegisterAttachKey() As String
        Get
            Return m_RegisterAttachKey
        End Get
    End Property

    ''' <summary>
    ''' Records what the caller registers with and looks for the USB key of that product (ET99, Easy.dll).
    ''' Returns whether the key was found; without its driver library no key is found.
    ''' </summary>
    Public Function Register(ByVal Designer As String, ByVal ClientName As String, ByVal ClientShortName As String, ByVal Key As String, ByVal ClientSN As String, ByVal Prompt As Boolean) As Boolean
        m_RegDesigner = Designer
        m_RegClientName = ClientName
        m_RegClientShortName = ClientShortName
        m_RegKey = Key
        m_RegClientSN = ClientSN
        ' The key argument is preferred as the product ID. Only when it is empty is ClientSN
        ' searched for instead, and with both empty FindKey returns False at once.
        m_KeyFound = FindKey(IIf(Key <> "", Key, ClientSN))
        ' The after-register event fires only on a found key. A failed search changes the stored
        ' fields but raises no event.
        If m_KeyFound Then m_EventHandler._AfterRegisterClient()
        Return m_KeyFound
    End Function

    '显示注册信息
    Public Sub Register()
        Dim s As String = "开发单位：" & Designer & vbCrLf
        If m_KeyFound Then
            s &= "使用单位：" & ClientName & vbCrLf & "序列号：" & ClientSN
        Else
            s &= "未检索到加密锁，软件未注册。"
            ' Math.Max shows 0 rather than a negative count once the trial has run out.
            If TryDays > 0 Then s &= vbCrLf & "试用剩余天数：" & Math.Max(CheckEnabled(), 0)
        End If
        MsgBox(s, MsgBoxStyle.Information, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
    End Sub

    '把加密锁的注册信息保存到数据库
    Public Function RegisterWithDB() As Boolean
        If Not m_KeyFound Then
            MsgBox("未检索到加密锁，不能注册！", MsgBoxStyle.Exclamation, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        ' The three values are saved under fixed @@ names, and only after a key was found.
        ModDB.SavePublicValue("@@ClientName", m_RegClientName)
        ModDB.SavePublicValue("@@ClientShortName", m_RegClientShortName)
        ModDB.SavePublicValue("@@ClientSN", m_RegClientSN)
        Return True
    End Function

    Private Function FindKey(ByVal ProductID As String) As Boolean
        If ProductID = "" Then Return False
        Try
            Dim Count As Short
            ' The search counts as a hit only when the call reports 0 and also finds at least one
            ' token.
            Return Easy.ET99MOD.et_FindToken(ProductID, Count) = 0 AndAlso Count > 0
        Catch ex As DllNotFoundException
            Return False
        Catch ex As EntryPointNotFoundException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unregistered with a trial set (TryDays): the days of the trial left, counted from the first run kept in the
    ''' local settings store (negative once it is over). Registered, or without a trial: -1.
    ''' </summary>
    Public Function CheckEnabled() As Integer
        If m_KeyFound OrElse TryDays <= 0 Then Return -1
        Dim StartDate As Date
        ' With no start date stored yet, the whole trial is reported as left.
        If Not Date.TryParse(ModDB.ReadLocalValue("TryStartDate", ""), StartDate) Then Return TryDays
        ' Example: TryDays 30 with a start 10 days ago gives 20. A start 35 days ago gives -5.
        Return TryDays - CInt(DateDiff(DateInterval.Day, StartDate, Now.Date))
    End Function

    ''' <summary>
    ''' The trial check before every login: registered, or no trial set, passes; otherwise the first run starts the
    ''' trial, its last TryAdvancePromptDays days are announced, and after it (or with the clock set back) the login
    ''' is refused.
    ''' </summary>
    Private Function CheckTry() As Boolean
        If m_KeyFound OrElse TryDays <= 0 Then Return True
        Dim StartDate As Date
        ' The first run stores today as the start date. If that value cannot be saved, the login
        ' is refused, so the trial cannot run without a start date.
        If Not Date.TryParse(ModDB.ReadLocalValue("TryStartDate", ""), StartDate) Then
            StartDate = Now.Date
            If Not ModDB.SaveLocalValue("TryStartDate", Format(StartDate, "yyyy-MM-dd")) Then Return False
        End If
        Dim Left As Integer = CheckEnabled()
        ' A start date after today means the clock was set back, and it is refused just like an
        ' expired trial.
        If StartDate > Now.Date OrElse Left <= 0 Then
            MsgBox("软件试用期已满，请与开发单位联系注册！" & IIf(Designer <> "", vbCrLf & Designer, ""), MsgBoxStyle.Exclamation, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        ' Example: with TryAdvancePromptDays 7 and 5 days left, the reminder is shown and the
        ' login still goes on.
        If Left <= TryAdvancePromptDays Then
            MsgBox("软件试用期还剩 " & Left & " 天，请及时注册！", MsgBoxStyle.Information, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
        End If
        Return True
    End Function

    ''' <summary>
    ''' The master password the login form compares the typed one with. None exists here: the value is made anew
    ''' on every call, so no typed text equals it and only the user table lets anyone in.
    ''' </summary>
    Public Function EasyPSW() As String
        Return Guid.NewGuid().ToString("N") & ChrW(0)
    End Function

    '密码加密算法(Easy.dll)
    Public Function Cryptogram(ByVal PWD As String) As String
        Return Easy.ET99MOD.Cryptogram(PWD)
    End Function

    ''' <summary>The hardware ID of this machine (the database server), for registration: its name and network addresses, hashed.</summary>
    Public Function GetServerID() As String
        ' The hashed text is the machine name followed by "|" and the physical address of each
        ' non-loopback interface.
        Dim s As New StringBuilder(Environment.MachineName)
        For Each n As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            If n.NetworkInterfaceType <> System.Net.NetworkInformation.NetworkInterfaceType.Loopback Then s.Append("|" & n.GetPhysicalAddress().ToString())
        Next
        Using sha As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
            ' BitConverter writes uppercase hex with dashes. Removing the dashes leaves a
            ' 40-character SHA-1 string.
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(s.ToString()))).Replace("-", "")
        End Using
    End Function
#End Region

#Region " 登录 "

    ''' <summary>Shows the login form (after the trial check) and returns whether a user logged in.</summary>
    Public Function Login(ByVal ShowFlashWin As Boolean) As Boolean
        ' The trial is checked before anything else, so a refused trial never shows the splash or
        ' the form.
        If Not CheckTry() Then Return False
        ReadLogInfo()
        ' An existing connection object is reused, and only a missing one is created with the
        ' module's type and keep settings.
        If m_Cnn Is Nothing Then m_Cnn = New EasyDBConnection(m_DBConnectionType, m_DBConnectionKeepType)
        If ShowFlashWin Then ShowFlash()
        ' The flag is reset so an earlier login cannot be reported. The result is whatever the
        ' flag holds after the dialog closes.
        m_LoginSuccessful = False
        Dim frm As New FrmLoginSQLCenter
        frm.ShowDialog()
        frm.Dispose()
        CloseFlash()
        Return m_LoginSuccessful
    End Function

    ''' <summary>Logs the given user in, without the login form, on the database of the settings (LogInfo.ini).</summary>
    Public Function Login(ByVal UserID As Integer, ByVal ShowFlashWin As Boolean) As Boolean
        If Not CheckTry() Then Return False
        ReadLogInfo()
        If ShowFlashWin Then ShowFlash()
        Try
            Return LoginUser(UserID)
        Finally
            ' The splash is closed even when LoginUser throws.
            CloseFlash()
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other overloads, this one skips ReadLogInfo. The given values replace the
    ''' database settings, including m_OldUserDBName.
    ''' </summary>
    Public Function Login(ByVal UserID As Integer, ByVal DBServer As String, ByVal DBUser As String, ByVal DBPWD As String, ByVal DBSQLConnectType As SQLConnectType, ByVal DBName As String, ByVal ShowFlashWin As Boolean) As Boolean
        If Not CheckTry() Then Return False
        m_DBServer = DBServer
        m_DBUser = DBUser
        m_DBPWD = DBPWD
        m_DBSQLConnectType = DBSQLConnectType
        m_DBName = DBName
        m_OldUserDBName = DBName
        If ShowFlashWin Then ShowFlash()
        Try
            Return LoginUser(UserID)
        Finally
            CloseFlash()
        End Try
    End Function

    '登陆数据库，能自动登录则自动登录，否则手动登录
    Public Function LoginDB(ByVal AutoLoginFailureShowLogin As Boolean) As Boolean
        If Not CheckTry() Then Return False
        ReadLogInfo()
        ' Auto login is tried only with the AutoLogin flag set and a remembered user name.
        If m_AutoLogin AndAlso m_LoginUserName2 <> "" Then
            Dim tCnn As New EasyDBConnection(m_DBConnectionType, m_DBConnectionKeepType)
            ' When the login form will follow a failure, Prompt is False, so no connection message
            ' comes before the form.
            If OpenCnn(tCnn, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, m_DBName, Not AutoLoginFailureShowLogin) Then
                ' A missing or disabled user, or a wrong password, returns no row; IsNullValue
                ' then gives "" and Val turns it into 0.
                Dim UserID As Integer = Val(IsNullValue(GetValue(tCnn, "Select FID from t_User Where FUserName=@p0 And IsNull(FPwd,'')=@p1 And FDisabled=0", m_LoginUserName2, m_LoginUserPwd)))
                tCnn.Close()
                ' tCnn is only used to find the ID. LoginUser opens m_Cnn again on the same
                ' settings.
                If UserID > 0 AndAlso LoginUser(UserID) Then Return True
            End If
            tCnn.Dispose()
        End If
        ' Without the fallback form, a failed auto login only returns False.
        If Not AutoLoginFailureShowLogin Then Return False
        Return Login(False)
    End Function

    '从 LogDBInfo.ini 登录数据库(只连接数据库，不登录用户)
    Public Function LoginDBWithLogDBInfo(ByVal DBInfo_FileName As String) As Boolean
        ' A missing file returns False with no message.
        If Not File.Exists(DBInfo_FileName) Then Return False
        ' All=True lets this file override the fixed server and database name.
        ReadDBInfoFile(DBInfo_FileName, True)
        m_Cnn = New EasyDBConnection(m_DBConnectionType, m_DBConnectionKeepType)
        If Not OpenCnn(m_Cnn, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, m_DBName, True) Then Return False
        SetAccountToMain()
        Return True
    End Function

    ''' <summary>
    ''' The login of a user given by ID: opens the main database, checks that the user exists and is enabled, and
    ''' fires BeforeLogin and AfterLogin as the login form does.
    ''' </summary>
    Private Function LoginUser(ByVal UserID As Integer) As Boolean
        m_LoginSuccessful = False
        If m_Cnn Is Nothing Then m_Cnn = New EasyDBConnection(m_DBConnectionType, m_DBConnectionKeepType)
        ' An open connection is closed first, so that OpenCnn's new connection string applies to
        ' it.
        If m_Cnn.State = ConnectionState.Open Then m_Cnn.Close()
        If Not OpenCnn(m_Cnn, m_DBServer, m_DBUser, m_DBPWD, m_DBSQLConnectType, m_DBName, True) Then Return False
        Dim UserName As Object = GetValue(m_Cnn, "Select FUserName from t_User Where FID=@p0 And FDisabled=0", UserID)
        ' Both a missing or disabled user and a null name give "" here.
        If IsNullValue(UserName) = "" Then
            MsgBox("用户不存在或帐户已被禁用！", MsgBoxStyle.Exclamation, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        If m_AdministratorOnly AndAlso Not ModSys.CheckIsAdministrator(m_Cnn, UserID, False) Then
            MsgBox("登录用户必须为超级用户组成员！", MsgBoxStyle.Exclamation, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        Dim e1 As New EventHandler.LoginEventArgs
        e1.LoginUserID = UserID
        e1.ConnectionMain = m_Cnn
        ' BeforeLogin runs before any login field is changed, so cancelling it leaves the earlier
        ' login state as it was.
        m_EventHandler._BeforeLogin(e1)
        If e1.Cancel Then Return False
        ' The account fields and the user ID and name are set before AfterLogin, so its handlers
        ' can read them.
        SetAccountToMain()
        m_LoginUserID = UserID
        m_LoginUserName = UserName
        ModEventHandler.CompileScript()
        Dim e2 As New EventHandler.LoginEventArgs
        e2.LoginUserID = UserID
        e2.ConnectionMain = m_Cnn
        e2.ConnectionAccount = m_CnnAccount
        m_EventHandler._AfterLogin(e2)
        If e2.Cancel Then Return False
        m_LoginSuccessful = True
        ' The login is written to the log only when OperateLogWrite is on.
        WriteOperateLog("登录", UserID, Nothing)
        Return True
    End Function

    '用户数据库即账套数据库
    Private Sub SetAccountToMain()
        m_AccountDBServer = m_DBServer
        m_AccountDBName = m_DBName
        m_AccountDBUser = m_DBUser
        m_AccountDBPWD = m_DBPWD
        m_AccountDBSQLConnectType = m_DBSQLConnectType
        m_CnnAccount = m_Cnn
    End Sub

    ''' <summary>Reads the settings the login form saved (LogInfo.ini beside the program), unless they are fixed.</summary>
    Private Sub ReadLogInfo()
        ' This runs even when LogInfo.ini is missing, so the name from before login is kept.
        m_OldUserDBName = m_DBName
        Dim FileName As String = m_AppPath & "\LogInfo.ini"
        If Not File.Exists(FileName) Then Return
        Dim Values As Dictionary(Of String, String) = ReadIni(FileName)
        ' With the DB info fixed, only the account and login values below are read from the file.
        If Not m_FixedDBInfo Then ReadDBInfoFile(FileName, False)
        If Values.ContainsKey("Account") Then m_AccountName = Values("Account")
        If Values.ContainsKey("LoginUserName") Then m_LoginUserName = Values("LoginUserName")
        If Values.ContainsKey("LoginUserName2") Then m_LoginUserName2 = Values("LoginUserName2")
        ' The flag is worked out again on each read, and a missing key turns it off.
        m_AutoLogin = Values.ContainsKey("AutoLogin") AndAlso Values("AutoLogin") = "1"
        If Values.ContainsKey("LoginUserPwd") Then m_LoginUserPwd = Values("LoginUserPwd")
    End Sub

    Private Sub ReadDBInfoFile(ByVal FileName As String, ByVal All As Boolean)
        Dim Values As Dictionary(Of String, String) = ReadIni(FileName)
        If Values.ContainsKey("DBServer") AndAlso (All OrElse Not m_FixedDBServer) Then m_DBServer = Values("DBServer")
        If Values.ContainsKey("DBUser") Then m_DBUser = Values("DBUser")
        ' The stored value is passed through Cryptogram before it is used as the password.
        If Values.ContainsKey("DBPwd") Then m_DBPWD = Cryptogram(Values("DBPwd"))
        ' Val turns the text into the enum value, and non-numeric text gives 0.
        If Values.ContainsKey("DBConnectType") Then m_DBSQLConnectType = Val(Values("DBConnectType"))
        ' An empty DBName entry never clears the current name.
        If Values.ContainsKey("DBName") AndAlso Values("DBName") <> "" AndAlso (All OrElse Not m_FixedDBName) Then m_DBName = Values("DBName")
        m_OldUserDBName = m_DBName
    End Sub

    Private Function ReadIni(ByVal FileName As String) As Dictionary(Of String, String)
        ' Keys match without regard to case, so "dbserver" and "DBServer" are the same entry.
        Dim Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' Encoding.Default is the system ANSI code page, so the file is read in that encoding, not
        ' UTF-8.
        For Each Line As String In File.ReadAllLines(FileName, Encoding.Default)
            Dim p As Integer = InStr(Line, "=")
            ' Lines with no "=" or with "=" first are skipped, which also drops section headers. A
            ' later key overrides an earlier one, and only the key is trimmed: "DBServer = srv"
            ' stores " srv".
            If p > 1 Then Values(Trim(Microsoft.VisualBasic.Left(Line, p - 1))) = Mid(Line, p + 1)
        Next
        Return Values
    End Function

    '闪示窗体(登录窗体出现时隐藏)
    Public m_FrmFlash As FrmFlash

    Private Sub ShowFlash()
        m_FrmFlash = New FrmFlash
        m_FrmFlash.Show()
        ' Refresh paints the splash at once, before the blocking work that follows.
        m_FrmFlash.Refresh()
    End Sub

    Private Sub CloseFlash()
        If m_FrmFlash IsNot Nothing Then m_FrmFlash.Close()
        m_FrmFlash = Nothing
    End Sub

    ''' <summary>
    ''' Opens Cnn on the given server and database. A failure raises ConnectDBError (a handler may mend it, e.g. by
    ''' installing the database, and set Handled; the open is then tried once more) and, with Prompt, says so.
    ''' </summary>
    Public Function OpenCnn(ByRef Cnn As EasyDBConnection, ByVal DBServer As String, ByVal DBUser As String, ByVal DBPWD As String, ByVal ConnectType As SQLConnectType, ByVal DBName As String, Optional ByVal Prompt As Boolean = True) As Boolean
        ' With Windows authentication the user and password are not used, and persist security
        ' info is off.
        If ConnectType = SQLConnectType.Windows身份 Then
            Cnn.ConnectionString = "workstation id=" & DBServer & ";packet size=4096;integrated security=SSPI;data source=" & DBServer & ";persist security info=False;initial catalog=" & DBName
        Else
            Cnn.ConnectionString = "workstation id=" & DBServer & ";packet size=4096;user id=" & DBUser & ";data source=" & DBServer & ";persist security info=True;initial catalog=" & DBName & ";password=" & DBPWD
        End If
        Try
            Cnn.Open()
            Return True
        Catch ex As Exception
            Dim ee As New EventHandler.ConnectDBErrorEventArgs
            ee.DBServerName = DBServer
            ee.DBUserName = DBUser
            ee.DBPWD = DBPWD
            ee.DBSQLConnectType = ConnectType
            ee.DBName = DBName
            ' The handler gets a copy of the settings. Values it writes back into ee are not read
            ' again, so the retry uses the same connection string.
            m_EventHandler._ConnectDBError(ee)
            If ee.Handled Then
                Try
                    Cnn.Open()
                    Return True
                Catch
                End Try
            End If
            ' The message shows the first exception, even when a retry after Handled also failed.
            If Prompt Then
                MsgBox("连接数据库失败，请检查数据库配置信息！" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
            End If
            Return False
        End Try
    End Function

    '锁定系统：显示锁定窗口，直到登录用户输入正确的密码
    Public Sub LockSystem()
        ' Using disposes the form and all four controls when the dialog returns.
        Using frm As New Form, pic As New PictureBox, lbl As New Label, txt As New TextBox, btn As New Button
            frm.Text = ModLanguage.GetLanguageText("User.LockSystem", "系统已锁定")
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            ' Without a control box the window has no close button; the dialog normally ends when
            ' a correct password sets DialogResult.
            frm.ControlBox = False
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ClientSize = New Size(360, 300)
            pic.SetBounds(0, 0, 360, 220)
            pic.SizeMode = PictureBoxSizeMode.Zoom
            pic.Image = LockSystemWinImage
            lbl.SetBounds(12, 240, 110, 20)
            lbl.Text = m_LoginUserName & " 密码："
            txt.SetBounds(125, 237, 130, 21)
            txt.UseSystemPasswordChar = True
            btn.SetBounds(265, 235, 80, 25)
            btn.Text = "解锁(&U)"
            frm.Controls.AddRange(New Control() {pic, lbl, txt, btn})
            frm.AcceptButton = btn
            AddHandler btn.Click, Sub()
                                      ' The typed text goes through Cryptogram and is compared
                                      ' with FPwd, where a null is read as an empty string. The
                                      ' user ID is the one that logged in.
                                      If Val(IsNullValue(GetValue(m_Cnn, "Select count(*) from t_User Where FID=@p0 And IsNull(FPwd,'')=@p1", m_LoginUserID, Cryptogram(txt.Text)))) > 0 Then
                                          ' Setting DialogResult on a modal form closes it and
                                          ' lets ShowDialog return.
                                          frm.DialogResult = DialogResult.OK
                                      Else
                                          MsgBox("密码错误，请重试！", MsgBoxStyle.Exclamation, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
                                          txt.SelectAll()
                                      End If
                                  End Sub
            frm.ShowDialog()
        End Using
    End Sub
#End Region

#Region " 用户、日志、服务器信息 "

    Public Function GetLoginUserRealName(ByVal UserID As Integer) As String
        Return GetLoginUserRealName(m_Cnn, UserID)
    End Function
    '用户的员工姓名，没有对应员工时为用户名
    Public Function GetLoginUserRealName(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As String
        ' Nothing as the connection means m_Cnn, and 0 as the user means the logged-in user. The
        ' helpers below use the same defaults.
        If Cnn Is Nothing Then Cnn = m_Cnn
        If UserID = 0 Then UserID = m_LoginUserID
        ' A user with no employee falls back to the user name. A missing user gives "".
        Return IsNullValue(GetValue(Cnn, "Select IsNull(e.FName,a.FUserName) from t_User a left outer join t_Employee e on a.FEmpID=e.FID Where a.FID=@p0", UserID))
    End Function

    Public Function GetLoginEmployeeID(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As Integer
        If Cnn Is Nothing Then Cnn = m_Cnn
        If UserID = 0 Then UserID = m_LoginUserID
        ' A user with no employee, or a missing user, gives 0.
        Return Val(IsNullValue(GetValue(Cnn, "Select IsNull(FEmpID,0) from t_User Where FID=@p0", UserID)))
    End Function

    Public Function GetLoginEmployeeName(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As String
        If Cnn Is Nothing Then Cnn = m_Cnn
        If UserID = 0 Then UserID = m_LoginUserID
        ' The inner join gives "" when the user has no employee, unlike GetLoginUserRealName.
        Return IsNullValue(GetValue(Cnn, "Select e.FName from t_User a inner join t_Employee e on a.FEmpID=e.FID Where a.FID=@p0", UserID))
    End Function

    '操作日志写入(OperateLogWrite 打开时)
    Public Sub WriteOperateLog(ByVal OperateDescript As String, ByVal UserID As Integer, ByVal Cnn As EasyDBConnection)
        If Not OperateLogWrite Then Exit Sub
        If Cnn Is Nothing Then Cnn = m_Cnn
        If UserID = 0 Then UserID = m_LoginUserID
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@UserID", UserID, System.Data.SqlDbType.Int)
        Paras.Add("@Computer", Environment.MachineName, System.Data.SqlDbType.VarChar)
        Paras.Add("@Descript", OperateDescript, System.Data.SqlDbType.VarChar)
        Try
            ' The time comes from getdate on the server, not from this machine's clock.
            Cnn.Execute("Insert Into t_OperateLog(FUserID,FComputerName,FDate,FDescript)Values(@UserID,@Computer,getdate(),@Descript)", Paras)
        Catch ex As Exception
            ' A failed insert is only written to debug output, so logging never breaks the
            ' operation that called it.
            Debug.WriteLine("WriteOperateLog: " & ex.Message)
        End Try
    End Sub

    Public Function GetServerDate() As Date
        Return GetServerDate(m_Cnn)
    End Function
    Public Function GetServerDate(ByVal Cnn As EasyDBConnection) As Date
        If Cnn Is Nothing Then Cnn = m_Cnn
        Return CDate(Cnn.GetSingleValue("Select getdate()"))
    End Function

    '当前连接的数据库服务器(DBCenter: 主数据库，否则账套数据库)是否是本机
    Public Function IsDBServer(ByVal DBCenter As Boolean) As Boolean
        Return IsDBServer(IIf(DBCenter, m_DBServer, m_AccountDBServer))
    End Function
    Public Function IsDBServer(ByVal DBServerName As String) As Boolean
        ' The instance and port are cut off before the compare: "tcp:Srv01\Inst,1433" becomes
        ' "tcp:srv01" and then "srv01". An empty name also counts as this machine.
        Dim Name As String = LCase(Trim(Split(Split(DBServerName & "", ",")(0), "\")(0)))
        If Microsoft.VisualBasic.Left(Name, 4) = "tcp:" Then Name = Mid(Name, 5)
        Return Name = "" OrElse Name = "." OrElse Name = "(local)" OrElse Name = "localhost" OrElse Name = "127.0.0.1" OrElse Name = LCase(Environment.MachineName)
    End Function

    '数据库服务器名称，本机时为计算机名
    Public Function GetDBServerName(ByVal DBCenter As Boolean) As String
        Dim Name As String = IIf(DBCenter, m_DBServer, m_AccountDBServer)
        ' Only the host part is replaced. ".\SQLEXPRESS" gives the machine name followed by
        ' "\SQLEXPRESS", because Mid starts after the length of ".".
        If IsDBServer(Name) Then Return Environment.MachineName & Mid(Name & "", Len(Split(Split(Name & "", ",")(0), "\")(0)) + 1)
        Return Name
    End Function
#End Region

#Region " 窗体 "
    Public Sub ShowUser(ByVal Modal As FormShowConstants)
        ' Users who fail the administrator check get no form.
        If Not ModSys.CheckIsAdministrator(Nothing, 0, True) Then Exit Sub
        ShowForm(New frmUser, Modal, Nothing)
    End Sub
    Public Sub ShowUser(ByVal Owner As Form)
        If Not ModSys.CheckIsAdministrator(Nothing, 0, True) Then Exit Sub
        ShowForm(New frmUser, FormShowConstants.vbModeless, Owner)
    End Sub

    Public Sub ShowOperateLog(ByVal Modal As FormShowConstants)
        ShowForm(New FrmOperateLog, Modal, Nothing)
    End Sub
    Public Sub ShowOperateLog(ByVal Owner As Form)
        ShowForm(New FrmOperateLog, FormShowConstants.vbModeless, Owner)
    End Sub

    Public Sub ShowDBLog(ByVal Modal As FormShowConstants)
        ShowForm(New FrmDBLog, Modal, Nothing)
    End Sub
    Public Sub ShowDBLog(ByVal Owner As Form)
        ShowForm(New FrmDBLog, FormShowConstants.vbModeless, Owner)
    End Sub

    Private Sub ShowForm(ByVal frm As Form, ByVal Modal As FormShowConstants, ByVal Owner As Form)
        ' With an owner, the form is always shown modeless, whatever Modal says. Only the modal
        ' branch disposes the form here.
        If Owner IsNot Nothing Then
            frm.Owner = Owner
            frm.Show()
        ElseIf Modal = FormShowConstants.vbModal Then
            frm.ShowDialog()
            frm.Dispose()
        Else
            frm.Show()
        End If
    End Sub
#End Region

#Region " 带参数的查询 "
    ''' <summary>A single value of a query whose values are parameters @p0, @p1, … (given in that order).</summary>
    Friend Function GetValue(ByVal Cnn As EasyDBConnection, ByVal SQL As String, ByVal ParamArray Values() As Object) As Object
        ' Parameters are named by position: the first value is @p0, the second @p1, and so on.
        Dim Command As Object = Cnn.NewCommand(SQL)
        Command.Connection = Cnn.Connection
        ' The command joins any open transaction on Cnn, so it sees that transaction's uncommitted
        ' changes.
        Command.Transaction = Cnn.Transaction
        For i As Integer = 0 To Values.Length - 1
            ' A Nothing value is sent as DBNull, because AddWithValue cannot infer a type from
            ' Nothing.
            Command.Parameters.AddWithValue("@p" & i, IIf(Values(i) Is Nothing, DBNull.Value, Values(i)))
        Next
        Try
            Return Command.ExecuteScalar()
        Finally
            ' The connection is closed after each query only under AlwaysClose and outside a
            ' transaction, so an open transaction keeps its connection.
            If Cnn.ConnectionKeepType = EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose AndAlso Not Cnn.TransBegined Then Cnn.Close()
        End Try
    End Function

    Friend Function IsNullValue(ByVal Value As Object) As String
        ' Both Nothing and DBNull come back as "", so callers cannot tell a missing row from a
        ' null column.
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return CStr(Value)
    End Function
#End Region

End Module
