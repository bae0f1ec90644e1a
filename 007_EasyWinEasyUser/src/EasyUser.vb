' Presents one object through which a host application reaches login, lock-key registration,
' permission checks, connection-string building, data locking, local and public settings, grid
' layouts, skins, translation, updates and scripts. Nearly every member forwards to a module:
' ModMain, ModSys, ModDB, ModSkin, ModLanguage, ModUpdate, ModEventHandler or ModInstallDB.
' Members reached through those type names are shared, so two EasyUser objects see the same
' connection type, logo, skin and registration values. Overloads without an EasyDBConnection
' argument usually pass the stored Connection (m_Cnn) instead, so it must be set before they run.
' Skin and Language changes are announced through the EventHandler object.
Imports Easy
Imports Easy.Win.EasyUser.ModMain
Imports Easy.Win.EasyUser.ModSys
Imports Easy.Win.EasyDB
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser.ModSkin
Imports Easy.Win.EasyUser.ModDB
Imports Easy.Win.EasyUser.ModLanguage
Imports System.ComponentModel

Public Class EasyUser

    ''' <summary>
    ''' Changes no settings. Connection type, keep mode and DBUser keep whatever values they already
    ''' hold, and the host is expected to configure them through the properties afterwards.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the engine in the shared ModMain field. Choosing Odbc here also presets the database
    ''' user to Admin. The DBConnectionType property setter does not do this, so switching to Odbc
    ''' later through the property leaves DBUser as it was.
    ''' </summary>
    Public Sub New(ByVal DBConnectionType As EasyDBConnection.ConnectionTypeEnum)
        ModMain.m_DBConnectionType = DBConnectionType
        If ModMain.m_DBConnectionType = EasyDBConnection.ConnectionTypeEnum.Odbc Then m_DBUser = "Admin"
    End Sub

    ''' <summary>
    ''' Changes only the keep mode. DBUser is left alone even when the engine already held in
    ''' ModMain is Odbc.
    ''' </summary>
    Public Sub New(ByVal DBConnectionKeepType As EasyDBConnection.ConnectionKeepTypeEnum)
        ModMain.m_DBConnectionKeepType = DBConnectionKeepType
    End Sub

    ''' <summary>
    ''' The engine is stored before the Odbc test on the last line, so that test checks the value
    ''' just passed in. The keep mode is stored in between and has no effect on the test.
    ''' </summary>
    Public Sub New(ByVal DBConnectionType As EasyDBConnection.ConnectionTypeEnum, ByVal DBConnectionKeepType As EasyDBConnection.ConnectionKeepTypeEnum)
        ModMain.m_DBConnectionType = DBConnectionType
        ModMain.m_DBConnectionKeepType = DBConnectionKeepType
        If ModMain.m_DBConnectionType = EasyDBConnection.ConnectionTypeEnum.Odbc Then m_DBUser = "Admin"
    End Sub


#Region "连接参数设置...."
    '-----------------连接数据库控制 和 参数设置-----------------------

    '读取和设置 数据库连接引擎，如ADO、ODBC等
    '     (支持的引擎参见 EasyDBConnection.ConnectionTypeEnum 的定义)
    Public Property DBConnectionType() As EasyDBConnection.ConnectionTypeEnum
        Get
            Return m_DBConnectionType
        End Get
        Set(ByVal Value As EasyDBConnection.ConnectionTypeEnum)
            ' Unlike the constructors, this setter does not preset DBUser to Admin when Value is
            ' Odbc.
            m_DBConnectionType = Value
        End Set
    End Property

    '读取和设置　是否保持数据库链接（ADO每一次查询均需要打开和关闭数据集，但如果只保持一个链接，打开和关闭数据集将变为数据集的属性，可大大提高速度。特别是影响网络速度）
    '    完整使用：m_DBConnectionKeepType=EasyDBConnection.ConnectionKeepTypeEnum.Keep
    '    (支持的方式定义使用 EasyDBConnection.ConnectionKeepTypeEnum)
    Public Property DBConnectionKeepType() As EasyDBConnection.ConnectionKeepTypeEnum
        Get
            Return m_DBConnectionKeepType
        End Get
        Set(ByVal Value As EasyDBConnection.ConnectionKeepTypeEnum)
            m_DBConnectionKeepType = Value
        End Set
    End Property

    '--------属性------------
    '数据库连接
    Public Property Connection() As EasyDBConnection
        Get
            ' m_Cnn is the connection that the no-connection overloads of the permission checks,
            ' employee lookups, WriteOperateLog, ReadPublicValue, GetLanguageText and the
            ' LoginUserID name lookup pass explicitly. Assigning another connection redirects all
            ' of them at once.
            Return m_Cnn
        End Get
        Set(ByVal Value As EasyDBConnection)
            m_Cnn = Value
        End Set
    End Property
    '账套数据库连接
    Public Property ConnectionAccount() As EasyDBConnection
        Get
            ' Kept apart from Connection. None of the forwarding methods in this class fall back
            ' to m_CnnAccount; the defaulted ones use m_Cnn.
            Return m_CnnAccount
        End Get
        Set(ByVal Value As EasyDBConnection)
            m_CnnAccount = Value
        End Set
    End Property

    '如果不指定，将使用MDI的Path，否则使用指定的Path
    Public Property AppPath() As String
        Get
            Return m_AppPath
        End Get
        Set(ByVal Value As String)
            m_AppPath = Value
        End Set
    End Property

    Public Property FixedDBInfo() As Boolean
        Get
            Return m_FixedDBInfo
        End Get
        Set(ByVal Value As Boolean)
            m_FixedDBInfo = Value
        End Set
    End Property
    Public Property FixedDBName() As Boolean
        Get
            Return m_FixedDBName
        End Get
        Set(ByVal Value As Boolean)
            m_FixedDBName = Value
        End Set
    End Property
    Public Property FixedDBServer() As Boolean
        Get
            Return m_FixedDBServer
        End Get
        Set(ByVal Value As Boolean)
            m_FixedDBServer = Value
        End Set
    End Property

    '数据库连接参数
    Public Property DBServer() As String
        Get
            ' GetSqlConnectionString(DBName) reads these values through the properties at call
            ' time, so values changed after construction are used by the next call.
            Return m_DBServer
        End Get
        Set(ByVal Value As String)
            m_DBServer = Value
        End Set
    End Property
    Public Property DBName() As String
        Get
            Return m_DBName
        End Get
        Set(ByVal Value As String)
            m_DBName = Value
        End Set
    End Property
    Public Property DBUser() As String
        Get
            Return m_DBUser
        End Get
        Set(ByVal Value As String)
            m_DBUser = Value
        End Set
    End Property
    Public Property DBPWD() As String
        Get
            Return m_DBPWD
        End Get
        Set(ByVal Value As String)
            m_DBPWD = Value
        End Set
    End Property
    Public Property DBSQLConnectType() As SQLConnectType
        Get
            Return m_DBSQLConnectType
        End Get
        Set(ByVal Value As SQLConnectType)
            m_DBSQLConnectType = Value
        End Set
    End Property

    '账套数据库连接参数
    Public Property AccountDBServer() As String
        Get
            ' None of the connection-string helpers here read the account values. The caller must
            ' pass them explicitly to get an account database string.
            Return m_AccountDBServer
        End Get
        Set(ByVal Value As String)
            m_AccountDBServer = Value
        End Set
    End Property
    Public Property AccountDBName() As String
        Get
            Return m_AccountDBName
        End Get
        Set(ByVal Value As String)
            m_AccountDBName = Value
        End Set
    End Property
    Public Property AccountDBUser() As String
        Get
            Return m_AccountDBUser
        End Get
        Set(ByVal Value As String)
            m_AccountDBUser = Value
        End Set
    End Property
    Public Property AccountDBPWD() As String
        Get
            Return m_AccountDBPWD
        End Get
        Set(ByVal Value As String)
            m_AccountDBPWD = Value
        End Set
    End Property
    Public Property AccountDBSQLConnectType() As SQLConnectType
        Get
            Return m_AccountDBSQLConnectType
        End Get
        Set(ByVal Value As SQLConnectType)
            m_AccountDBSQLConnectType = Value
        End Set
    End Property

    ' 登录用户信息
    Public ReadOnly Property LoginUserName() As String
        Get
            ' Has no setter. In this class, m_LoginUserName is filled by the LoginUserID setter.
            Return m_LoginUserName
        End Get
    End Property
    Public Property LoginUserID() As Integer
        Get
            Return m_LoginUserID
        End Get
        Set(ByVal Value As Integer)
            ' The ID is stored before the lookup. If the query throws, for example because m_Cnn
            ' has not been assigned yet, LoginUserID already holds the new value while
            ' LoginUserName keeps the old one.
            m_LoginUserID = Value
            ' The Integer is concatenated into the filter: ID 5 gives Select FUserName from t_User
            ' Where FID=5. The single value returned becomes LoginUserName.
            m_LoginUserName = m_Cnn.GetSingleValue("Select FUserName from t_User Where FID=" & Value)
        End Set
    End Property

    '登陆方式
    Public Property AdministratorOnly() As Boolean
        Get
            Return m_AdministratorOnly
        End Get
        Set(ByVal Value As Boolean)
            m_AdministratorOnly = Value
        End Set
    End Property
    '是否区分账套登陆
    Public Property AccountAction() As Boolean
        Get
            Return m_AccountAction
        End Get
        Set(ByVal Value As Boolean)
            m_AccountAction = Value
        End Set
    End Property
    '账套编号和名称（当AccountAction
    Public ReadOnly Property AccountCode() As String
        Get
            ' Read-only here. Nothing in this class assigns m_AccountCode or m_AccountName.
            Return m_AccountCode
        End Get
    End Property
    Public ReadOnly Property AccountName() As String
        Get
            Return m_AccountName
        End Get
    End Property



    Public Property FixedLogo() As Boolean
        Get
            Return m_FixedLogo
        End Get
        Set(ByVal Value As Boolean)
            m_FixedLogo = Value
        End Set
    End Property

    ' 设置软件使用者的主窗体LOGO
    Public Property LogoImage() As Image
        Get
            ' Stored on ModMain, so the logo image is shared by every EasyUser instance rather
            ' than held per object.
            Return ModMain.LogoImage
        End Get
        Set(ByVal Value As Image)
            ModMain.LogoImage = Value
        End Set
    End Property

    '外部窗体的事件应用此EventHandler来处理
    Public ReadOnly Property EventHandler() As EventHandler
        Get
            ' The Skin and Language setters raise SkinChanged and LanguageChanged through this
            ' same object. Subscribe here to react to either change.
            Return m_EventHandler
        End Get
    End Property

#End Region



#Region "登录等操作...."

    '登录系统
    '进行数据库 -> Cnn 和 用户连接的初始化，
    Public Function Login() As Boolean
        ' Equivalent to Login(False), so the flash window is not requested.
        Return ModMain.Login(False)
    End Function

    '登录系统
    Public Function Login(ByVal ShowFlashWin As Boolean) As Boolean
        Return ModMain.Login(ShowFlashWin)
    End Function

    '登录系统
    '根据指定的用户代码和用户密码
    Public Function Login(ByVal UserID As Integer, ByVal ShowFlashWin As Boolean) As Boolean
        ' Forwards a fixed user ID together with the flash flag. Unlike the longer overload, it
        ' supplies no database parameters of its own.
        Return ModMain.Login(UserID, ShowFlashWin)
    End Function

    '登陆系统
    '根据指定的用户代码和用户密码及数据库信息
    Public Function Login(ByVal UserID As Integer, ByVal DBServer As String, ByVal DBUser As String, ByVal DBPWD As String, ByVal DBSQLConnectType As SQLConnectType, ByVal DBName As String, ByVal ShowFlashWin As Boolean) As Boolean
        ' All seven values go to ModMain in the order received. In this order DBName follows the
        ' connect type, which differs from GetSqlConnectionString, where DBName also comes last
        ' but after the connect type and without the flag.
        Return ModMain.Login(UserID, DBServer, DBUser, DBPWD, DBSQLConnectType, DBName, ShowFlashWin)
    End Function

    '指定登录窗体
    Public Property LoginForm() As LoginFormEnum
        Get
            Return m_LoginForm
        End Get
        Set(ByVal Value As LoginFormEnum)
            m_LoginForm = Value
        End Set
    End Property

    '密码加密算法
    Public Function Cryptogram(ByVal PWD As String) As String
        Return ModMain.Cryptogram(PWD)
    End Function

    '--------------------------------------------------------------------------------------------------------

    '如果注册加密机验证错误，则激活备用的SN进行验证
    '在打包（使用EXE转换工具）的过程中，总会出现一个时间台加密机不准的情况
    '所以，增加备用的SN来进行验证
    Public Property ActiveSpareSN() As Boolean
        Get
            Return ModMain.ActiveSpareSN
        End Get
        Set(ByVal Value As Boolean)
            ModMain.ActiveSpareSN = Value
        End Set
    End Property

    '------------跟加密锁相关----如果不需要加密锁注册，可以不使用以下的属性和方法

    '验证码
    Public ReadOnly Property RegisterAttachKey() As String
        Get
            Return ModMain.RegisterAttachKey
        End Get
    End Property
    '需要验证码时，是否显示验证码
    Public Property RegisterAttachKeyShow() As Boolean
        Get
            Return ModMain.RegisterAttachKeyShow
        End Get
        Set(ByVal Value As Boolean)
            ModMain.RegisterAttachKeyShow = Value
        End Set
    End Property

    '需要验证码时，是否显示加密机时间
    Public Property RegisterDateShow() As Boolean
        Get
            Return ModMain.RegisterDateShow
        End Get
        Set(ByVal Value As Boolean)
            ModMain.RegisterDateShow = Value
        End Set
    End Property

    ' ==================加密狗注册==============================
    '注册公司信息，该信息用于加密锁的注册
    ' Designer 是产品的开发机构/个人/等等， 在注册窗体会自动显示。 必要项
    ' ClientName    是使用该软件的客户名称。  可选项，将自动对该值验证，不填写时，不验证。
    ' key           是加密锁的验证key，      必要项
    '               请保证同一软件的Key不会被窃取，否则会被虚假注册
    ' ClientSN      是加密锁的序列号，      必要项
    '               目前暂没有作用，请保持和Key一样。
    '               请保证同一软件的SN不会和其他软件的SN相同，该项在虚假注册的时候将会影响到其他SN。

    '返回是否检索到加密锁
    Public Function Register( _
        ByVal Designer As String, _
        ByVal ClientName As String, _
        ByVal ClientSN As String) As Boolean
        ' Fills ClientShortName and Key with empty strings and passes True as the final argument,
        ' as all function overloads of Register here do.
        Return ModMain.Register(Designer, ClientName, "", "", ClientSN, True)
    End Function

    Public Function Register( _
        ByVal Designer As String, _
        ByVal ClientName As String, _
        ByVal ClientShortName As String, _
        ByVal ClientSN As String) As Boolean
        Return ModMain.Register(Designer, ClientName, ClientShortName, "", ClientSN, True)
    End Function

    ''' <summary>
    ''' The EditorBrowsable attribute hides this overload from editor member lists, but it can still
    ''' be called. It is the only Register overload here that forwards a caller-supplied Key.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function Register( _
        ByVal Designer As String, _
        ByVal ClientName As String, _
        ByVal ClientShortName As String, _
        ByVal Key As String, _
        ByVal ClientSN As String) As Boolean
        Return ModMain.Register(Designer, ClientName, ClientShortName, Key, ClientSN, True)
    End Function

    '如果需要自己弹出注册信息窗口，调用他。传入 开发者名称。
    Public Sub Register(ByVal Designer As String)
        ' Discards ModMain.Register's result. Client name, short name, key and SN all go as empty
        ' strings; only Designer is supplied.
        ModMain.Register(Designer, "", "", "", "", True)
    End Sub

    '如果需要自己弹出注册信息窗口，调用不带参数的。
    Public Sub Register()
        ' Calls ModMain's parameterless Register, not the six-argument form that the other
        ' overloads use.
        ModMain.Register()
    End Sub

    '数据库注册，主要是把注册信息存储在数据库内
    Public Function RegisterWithDB() As Boolean
        Return ModMain.RegisterWithDB()
    End Function

    '返回读取到的加密锁的值
    Public ReadOnly Property Designer() As String
        Get
            Return ModMain.Designer
        End Get
    End Property

    '开发者的第二个名称
    Public Property Designer2() As String
        Get
            Return ModMain.Designer2
        End Get
        Set(ByVal Value As String)
            ModMain.Designer2 = Value
        End Set
    End Property
    '开发者的网站
    Public Property DesignerWebSit() As String
        Get
            ' Reached from outside as DesignerWebSit, but reads and writes
            ' ModMain.DesignerWebSite.
            Return ModMain.DesignerWebSite
        End Get
        Set(ByVal Value As String)
            ModMain.DesignerWebSite = Value
        End Set
    End Property
    '用于购买软件和升级的网站
    Public Property BuyOnLine() As String
        Get
            Return ModMain.BuyOnLine
        End Get
        Set(ByVal Value As String)
            ModMain.BuyOnLine = Value
        End Set
    End Property

    '使用该登录界面的软件名称
    Public Property ProgramName() As String
        Get
            Return ModMain.ProgramName
        End Get
        Set(ByVal Value As String)
            ModMain.ProgramName = Value
        End Set
    End Property
    Public Property ProgramNameFont() As Font
        Get
            Return ModMain.ProgramNameFont
        End Get
        Set(ByVal Value As Font)
            ModMain.ProgramNameFont = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as ProgrameForeColor but backed by ModMain.ProgramNameForeColor, the colour paired
    ''' with ProgramNameFont.
    ''' </summary>
    Public Property ProgrameForeColor() As Color
        Get
            Return ModMain.ProgramNameForeColor
        End Get
        Set(ByVal Value As Color)
            ModMain.ProgramNameForeColor = Value
        End Set
    End Property

    Public Property LoginFormText() As String
        Get
            Return ModMain.LoginFormText
        End Get
        Set(ByVal Value As String)
            ModMain.LoginFormText = value
        End Set
    End Property


    '返回读取到的加密锁的值
    '客户名称
    Public ReadOnly Property ClientName() As String
        Get
            ' These client values have no setters here. They enter ModMain only as Register
            ' arguments.
            Return ModMain.ClientName
        End Get
    End Property
    '客户简称
    Public ReadOnly Property ClientShortName() As String
        Get
            Return ModMain.ClientShortName
        End Get
    End Property
    '序列号
    Public ReadOnly Property ClientSN() As String
        Get
            Return ModMain.ClientSN
        End Get
    End Property

    '在注册窗体中是否显示客户名称
    Public Property ClientNameShow() As Boolean
        Get
            Return ModMain.ClientNameShow
        End Get
        Set(ByVal Value As Boolean)
            ModMain.ClientNameShow = Value
        End Set
    End Property
    '在注册窗体中是否显示客户简称
    Public Property ClientShortNameShow() As Boolean
        Get
            Return ModMain.ClientShortNameShow
        End Get
        Set(ByVal Value As Boolean)
            ModMain.ClientShortNameShow = Value
        End Set
    End Property

    Public Property ProgramVersion() As String
        Get
            ' Unlike the surrounding program and designer settings, the version is held in
            ' m_ProgramVersion rather than on ModMain.
            Return m_ProgramVersion
        End Get
        Set(ByVal Value As String)
            m_ProgramVersion = Value
        End Set
    End Property


#End Region


#Region "权限等操作...."


    Public Property EnabledEditCustomPower() As Boolean
        Get
            ' Stored on ModMain, like the four power-class labels and visibility flags below. Each
            ' numbered class has one text property and one visible property with the same number.
            Return ModMain.EnabledEditCustomPower
        End Get
        Set(ByVal Value As Boolean)
            ModMain.EnabledEditCustomPower = Value
        End Set
    End Property

    '定制权限分类的名称
    Public Property PowerClass1Text() As String
        Get
            Return ModMain.PowerClass1Text
        End Get
        Set(ByVal Value As String)
            ModMain.PowerClass1Text = Value
        End Set
    End Property

    Public Property PowerClass2Text() As String
        Get
            Return ModMain.PowerClass2Text
        End Get
        Set(ByVal Value As String)
            ModMain.PowerClass2Text = Value
        End Set
    End Property

    Public Property PowerClass3Text() As String
        Get
            Return ModMain.PowerClass3Text
        End Get
        Set(ByVal Value As String)
            ModMain.PowerClass3Text = Value
        End Set
    End Property

    Public Property PowerClass4Text() As String
        Get
            Return ModMain.PowerClass4Text
        End Get
        Set(ByVal Value As String)
            ModMain.PowerClass4Text = Value
        End Set
    End Property


    '定制权限分类类是否可见
    Public Property PowerClass1Visible() As Boolean
        Get
            Return ModMain.PowerClass1Visible
        End Get
        Set(ByVal Value As Boolean)
            ModMain.PowerClass1Visible = Value
        End Set
    End Property
    Public Property PowerClass2Visible() As Boolean
        Get
            Return ModMain.PowerClass2Visible
        End Get
        Set(ByVal Value As Boolean)
            ModMain.PowerClass2Visible = Value
        End Set
    End Property
    Public Property PowerClass3Visible() As Boolean
        Get
            Return ModMain.PowerClass3Visible
        End Get
        Set(ByVal Value As Boolean)
            ModMain.PowerClass3Visible = Value
        End Set
    End Property
    Public Property PowerClass4Visible() As Boolean
        Get
            Return ModMain.PowerClass4Visible
        End Get
        Set(ByVal Value As Boolean)
            ModMain.PowerClass4Visible = Value
        End Set
    End Property


    '----登录窗体的设置--------------------
    Public Property LoginWindowBackColor() As System.Drawing.Color
        Get
            Return ModMain.m_LoginWindowBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ModMain.m_LoginWindowBackColor = Value
        End Set
    End Property

#End Region


#Region "数据库相关...."

    '以下函数,ADO专用
    Public ReadOnly Property IsDBServer() As Boolean
        Get
            ' The parameterless form passes True. GetServerID makes the same
            ' ModMain.IsDBServer(True) call to decide whether it may proceed.
            Return ModMain.IsDBServer(True)
        End Get
    End Property
    Public ReadOnly Property IsDBServer(ByVal DBServerName As String) As Boolean
        Get
            ' A parameterised ReadOnly property, so callers write IsDBServer(name) just as they
            ' would a function call.
            Return ModMain.IsDBServer(DBServerName)
        End Get
    End Property
    '----返回 DBServerName--
    Public Function GetDBServerName(Optional ByVal DBCenter As Boolean = True) As String
        Return ModMain.GetDBServerName(DBCenter)
    End Function

    '返回登陆用户的用户代码
    Public Function GetLoginUserRealName() As String
        ' Passes m_Cnn and 0 as UserID. The Cnn overload below also passes 0, so the two differ
        ' only in which connection is used.
        Return ModMain.GetLoginUserRealName(m_Cnn, 0)
    End Function
    Public Function GetLoginUserRealName(ByVal Cnn As EasyDBConnection) As String
        Return ModMain.GetLoginUserRealName(Cnn, 0)
    End Function
    Public Function GetLoginUserRealName(ByVal UserID As Integer) As String
        ' Unlike its siblings, this overload calls the ModMain form that takes only a user ID,
        ' with no connection argument at all.
        Return ModMain.GetLoginUserRealName(UserID)
    End Function
    Public Function GetLoginUserRealName(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As String
        Return ModMain.GetLoginUserRealName(Cnn, UserID)
    End Function

    '返回登陆用户的用户代码
    Public Function GetLoginEmployeeID() As Integer
        Return ModMain.GetLoginEmployeeID(m_Cnn, 0)
    End Function
    Public Function GetLoginEmployeeID(ByVal Cnn As EasyDBConnection) As Integer
        Return ModMain.GetLoginEmployeeID(Cnn, 0)
    End Function
    ''' <summary>
    ''' Unlike GetLoginUserRealName(UserID), this UserID-only overload still passes m_Cnn to
    ''' ModMain. The same holds for GetLoginEmployeeName(UserID) below.
    ''' </summary>
    Public Function GetLoginEmployeeID(ByVal UserID As Integer) As Integer
        Return ModMain.GetLoginEmployeeID(m_Cnn, UserID)
    End Function
    Public Function GetLoginEmployeeID(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As Integer
        Return ModMain.GetLoginEmployeeID(Cnn, UserID)
    End Function
    '返回登陆用户员工姓名
    Public Function GetLoginEmployeeName() As String
        Return ModMain.GetLoginEmployeeName(m_Cnn, 0)
    End Function
    Public Function GetLoginEmployeeName(ByVal Cnn As EasyDBConnection) As String
        Return ModMain.GetLoginEmployeeName(Cnn, 0)
    End Function
    Public Function GetLoginEmployeeName(ByVal UserID As Integer) As String
        Return ModMain.GetLoginEmployeeName(m_Cnn, UserID)
    End Function
    Public Function GetLoginEmployeeName(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As String
        Return ModMain.GetLoginEmployeeName(Cnn, UserID)
    End Function
#End Region


#Region "用户和权限操作...."


    '可以选择弹出窗体方式，默认是 ShowModal 缺省为模式窗体，还可以选 Show 即无模式方式窗体
    '另外，以上方式可以在关闭对话框后，Me.ShowResult,返回ShowModal的返回值，也就是点击的窗体上对话按钮的值
    '目前属性都只能返回值，不能设值。目的是获取演示时的语言翻译。避免因为代码翻译得不完全而不利于在线演示
    Public Sub ShowUser()
        ' The parameterless overloads of ShowUser, ShowOperateLog and ShowDBLog all pass
        ' vbModeless. Pass a FormShowConstants value or an owner form to change that.
        ModMain.ShowUser(FormShowConstants.vbModeless)
    End Sub
    Public Sub ShowUser(ByVal Modal As FormShowConstants)
        ModMain.ShowUser(Modal)
    End Sub
    Public Sub ShowUser(ByVal Owner As System.Windows.Forms.Form)
        ModMain.ShowUser(Owner)
    End Sub

    '操作日志
    '可以选择弹出窗体方式，默认是 ShowModal 缺省为模式窗体，还可以选 Show 即无模式方式窗体
    '另外，以上方式可以在关闭对话框后，Me.ShowResult,返回ShowModal的返回值，也就是点击的窗体上对话按钮的值
    '目前属性都只能返回值，不能设值。目的是获取演示时的语言翻译。避免因为代码翻译得不完全而不利于在线演示
    Public Sub ShowOperateLog()
        ModMain.ShowOperateLog(FormShowConstants.vbModeless)
    End Sub
    Public Sub ShowOperateLog(ByVal Modal As FormShowConstants)
        ModMain.ShowOperateLog(Modal)
    End Sub
    Public Sub ShowOperateLog(ByVal Owner As System.Windows.Forms.Form)
        ModMain.ShowOperateLog(Owner)
    End Sub

    '用户数据库操作日志
    '可以选择弹出窗体方式，默认是 ShowModal 缺省为模式窗体，还可以选 Show 即无模式方式窗体
    '另外，以上方式可以在关闭对话框后，Me.ShowResult,返回ShowModal的返回值，也就是点击的窗体上对话按钮的值
    '目前属性都只能返回值，不能设值。目的是获取演示时的语言翻译。避免因为代码翻译得不完全而不利于在线演示
    Public Sub ShowDBLog()
        ModMain.ShowDBLog(FormShowConstants.vbModeless)
    End Sub
    Public Sub ShowDBLog(ByVal Modal As FormShowConstants)
        ModMain.ShowDBLog(Modal)
    End Sub
    Public Sub ShowDBLog(ByVal Owner As System.Windows.Forms.Form)
        ModMain.ShowDBLog(Owner)
    End Sub

    '权限转移
    Public Sub UserEntrustMgr()
        ModSys.UserEntrustMgr()
    End Sub
#End Region


#Region "系统日志写入，获取服务器时间，....."
    ' 操作日志写入
    Public Property OperateLogWrite() As Boolean
        Get
            ' WriteOperateLog below does not test this flag itself; it forwards every call to
            ' ModMain.
            Return ModMain.OperateLogWrite
        End Get
        Set(ByVal Value As Boolean)
            ModMain.OperateLogWrite = Value
        End Set
    End Property
    Public Sub WriteOperateLog(ByVal OperateDescript As String, Optional ByVal UserID As Integer = 0)
        ' Reorders the arguments for ModMain, which takes the description, then the user ID, then
        ' the connection. The default UserID of 0 is passed through unchanged.
        ModMain.WriteOperateLog(OperateDescript, UserID, m_Cnn)
    End Sub
    Public Sub WriteOperateLog(ByVal Cnn As EasyDBConnection, ByVal OperateDescript As String, Optional ByVal UserID As Integer = 0)
        ModMain.WriteOperateLog(OperateDescript, UserID, Cnn)
    End Sub

    '获取服务器时间
    Public Function GetServerDate() As Date
        ' Calls ModMain's no-argument overload rather than passing m_Cnn.
        Return ModMain.GetServerDate()
    End Function
    Public Function GetServerDate(ByVal Cnn As EasyDBConnection) As Date
        Return ModMain.GetServerDate(Cnn)
    End Function
#End Region


#Region "用户权限检查...."

    '各种特殊权限的检查,返回 True or False
    Public Function CheckEnabled(ByVal PowerString As String, Optional ByVal UserID As Integer = 0) As Boolean
        ' Neither this overload nor the Object overload below hands a connection to ModSys. Only
        ' the third overload forwards one.
        Return ModSys.CheckEnabled(PowerString, UserID)

    End Function
    Public Function CheckEnabled(ByVal PowerString As Object, Optional ByVal UserID As Integer = 0) As Boolean
        ' A DBNull power string, such as a field read straight from a data row, becomes an empty
        ' string before the check; any other value is passed on as Object. IIf evaluates both of
        ' its branches before choosing one.
        Return ModSys.CheckEnabled(IIf(IsDBNull(PowerString), "", PowerString), UserID)

    End Function
    Public Function CheckEnabled(ByVal Cnn As EasyDBConnection, ByVal PowerString As Object, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabled(Cnn, IIf(IsDBNull(PowerString), "", PowerString), UserID)

    End Function

    '基础数据权限检查
    Public Function CheckEnabledBasicClass(ByVal ItemClassID As String, ByVal Operate As Operate1Enum, Optional ByVal GroupNode As Boolean = False, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        ' The no-connection overloads of the Basic, Assistant, Bill, Report, NodeView and Extend
        ' checks all pass m_Cnn. Prompt defaults to True for the class, command, view, report,
        ' node and extend checks, and to False for the field and detail checks.
        Return ModSys.CheckEnabledBasicClass(m_Cnn, ItemClassID, Operate, GroupNode, Prompt, UserID)

    End Function
    Public Function CheckEnabledBasicClass(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal Operate As Operate1Enum, Optional ByVal GroupNode As Boolean = False, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBasicClass(Cnn, ItemClassID, Operate, GroupNode, Prompt, UserID)

    End Function
    '基础数据字段操作权限检查
    Public Function CheckEnabledBasicField(ByVal ItemClassID As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        ' Prompt defaults to False here, as it does in CheckEnabledBillBaseField,
        ' CheckEnabledBillDetail and CheckEnabledBillDetailField, so a caller who wants a prompt
        ' must pass True.
        Return ModSys.CheckEnabledBasicField(m_Cnn, ItemClassID, FieldName, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledBasicField(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBasicField(Cnn, ItemClassID, FieldName, Operate, Prompt, UserID)

    End Function
    '基础数据命令权限检查
    Public Function CheckEnabledBasicCommand(ByVal ItemClassID As String, ByVal Form As Short, ByVal CommandName As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBasicCommand(m_Cnn, ItemClassID, Form, CommandName, Prompt, UserID)

    End Function
    Public Function CheckEnabledBasicCommand(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal Form As Short, ByVal CommandName As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBasicCommand(Cnn, ItemClassID, Form, CommandName, Prompt, UserID)

    End Function
    '辅助操作权限检查
    Public Function CheckEnabledAssistantClass(ByVal TypeID As String, ByVal Operate As Operate1Enum, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledAssistantClass(m_Cnn, TypeID, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledAssistantClass(ByVal Cnn As EasyDBConnection, ByVal TypeID As String, ByVal Operate As Operate1Enum, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledAssistantClass(Cnn, TypeID, Operate, Prompt, UserID)

    End Function
    '单据查看的权限检查
    Public Function CheckEnabledBillView(ByVal TemplateID As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillView(m_Cnn, TemplateID, Prompt, UserID)

    End Function
    Public Function CheckEnabledBillView(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillView(Cnn, TemplateID, Prompt, UserID)

    End Function
    '单据命令的权限检查
    Public Function CheckEnabledBillCommand(ByVal TemplateID As String, ByVal CommandName As String, Optional ByVal Prompt As Boolean = True, Optional ByRef ReturnPromptMessage As String = Nothing, Optional ByVal UserID As Integer = 0) As Boolean
        ' ReturnPromptMessage is declared ByRef and handed straight to ModSys, so a caller's
        ' variable can receive a message back. When omitted it starts as Nothing.
        Return ModSys.CheckEnabledBillCommand(m_Cnn, TemplateID, CommandName, Prompt, ReturnPromptMessage, UserID)

    End Function
    Public Function CheckEnabledBillCommand(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal CommandName As String, Optional ByVal Prompt As Boolean = True, Optional ByRef ReturnPromptMessage As String = Nothing, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillCommand(Cnn, TemplateID, CommandName, Prompt, ReturnPromptMessage, UserID)

    End Function
    '单据主字段的权限检查
    Public Function CheckEnabledBillBaseField(ByVal TemplateID As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillBaseField(m_Cnn, TemplateID, FieldName, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledBillBaseField(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillBaseField(Cnn, TemplateID, FieldName, Operate, Prompt, UserID)

    End Function

    '单据明细表的权限检查的权限检查,GridID 用的是单据模版引用的 Grid 模版ID(t_Template_Bill_Grid.FSubID)
    Public Function CheckEnabledBillDetail(ByVal TemplateID As String, ByVal GridID As Integer, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        ' The detail table can be named by the grid template ID (an Integer, FSubID) or by
        ' DetailTableName (a String). Overload resolution picks by argument type, so a numeric
        ' string such as "3" still selects the table-name form.
        Return ModSys.CheckEnabledBillDetail(m_Cnn, TemplateID, GridID, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledBillDetail(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal GridID As Integer, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillDetail(Cnn, TemplateID, GridID, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledBillDetail(ByVal TemplateID As String, ByVal DetailTableName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillDetail(m_Cnn, TemplateID, DetailTableName, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledBillDetail(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal DetailTableName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillDetail(Cnn, TemplateID, DetailTableName, Operate, Prompt, UserID)

    End Function
    '单据明细表的字段,GridID 用的是单据模版引用的 Grid 模版ID(t_Template_Bill_Grid.FSubID)
    Public Function CheckEnabledBillDetailField(ByVal TemplateID As String, ByVal DetailTableName As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillDetailField(m_Cnn, TemplateID, DetailTableName, FieldName, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledBillDetailField(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal DetailTableName As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillDetailField(Cnn, TemplateID, DetailTableName, FieldName, Operate, Prompt, UserID)

    End Function
    ''' <summary>
    ''' The same Integer-versus-String split as CheckEnabledBillDetail: a GridID of type Integer
    ''' selects this form, and a String table name selects the earlier one.
    ''' </summary>
    Public Function CheckEnabledBillDetailField(ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillDetailField(m_Cnn, TemplateID, GridID, FieldName, Operate, Prompt, UserID)

    End Function
    Public Function CheckEnabledBillDetailField(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String, ByVal Operate As Operate2Enum, Optional ByVal Prompt As Boolean = False, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBillDetailField(Cnn, TemplateID, GridID, FieldName, Operate, Prompt, UserID)

    End Function
    '报表的权限检查
    Public Function CheckEnabledReport(ByVal ReportID As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledReport(m_Cnn, ReportID, Prompt, UserID)

    End Function
    Public Function CheckEnabledReport(ByVal Cnn As EasyDBConnection, ByVal ReportID As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledReport(Cnn, ReportID, Prompt, UserID)

    End Function
    '基础分类树查看的权限检查
    Public Function CheckEnabledBasicNodeView(ByVal ItemClassID As String, ByVal GroupID As Integer, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBasicNodeView(m_Cnn, ItemClassID, GroupID, Prompt, UserID)

    End Function
    Public Function CheckEnabledBasicNodeView(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal GroupID As Integer, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledBasicNodeView(Cnn, ItemClassID, GroupID, Prompt, UserID)

    End Function
    '独立功能的权限检查
    Public Function CheckEnabledExtend(ByVal FunctionID As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledExtend(m_Cnn, FunctionID, Prompt, UserID)

    End Function
    Public Function CheckEnabledExtend(ByVal Cnn As EasyDBConnection, ByVal FunctionID As String, Optional ByVal Prompt As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
        Return ModSys.CheckEnabledExtend(Cnn, FunctionID, Prompt, UserID)

    End Function
    '是否是管理员用户的权限检查
    Public Function CheckIsAdministrator(Optional ByVal UserID As Integer = 0, Optional ByVal Prompt As Boolean = True) As Boolean
        ' Passes Nothing as the connection instead of m_Cnn, the only check here that does so. Its
        ' parameters are UserID then Prompt, the reverse of the other checks.
        Return ModSys.CheckIsAdministrator(Nothing, UserID, Prompt)

    End Function
    Public Function CheckIsAdministrator(ByVal Cnn As EasyDBConnection, Optional ByVal UserID As Integer = 0, Optional ByVal Prompt As Boolean = True) As Boolean
        Return ModSys.CheckIsAdministrator(Cnn, UserID, Prompt)

    End Function

#End Region


#Region "数据库连接和链接字符串获取...."

    'Sql的数据库链接串
    Public Function GetSqlConnectionString(ByVal DBName As String) As String
        ' Takes the engine, server, user, password and connect type from the instance properties,
        ' so only the database name varies between calls. With the WebService engine the short
        ' form below is returned.
        Return GetSqlConnectionString(DBConnectionType, DBServer, DBUser, DBPWD, DBSQLConnectType, DBName)
    End Function
    'Sql的数据库链接串
    Public Function GetSqlConnectionString(ByVal DBServer As String, ByVal DBUser As String, ByVal DBPWD As String, ByVal ConnectType As SQLConnectType, ByVal DBName As String) As String
        ' Windows authentication ignores DBUser and DBPWD. Server SRV with database Acc gives
        ' workstation id=SRV;packet size=4096;integrated security=SSPI;data source=SRV;persist
        ' security info=False;initial catalog=Acc. In both forms the server name doubles as the
        ' workstation id.
        If ConnectType = SQLConnectType.Windows身份 Then
            Return "workstation id=" & DBServer & ";packet size=4096;integrated security=SSPI;data source=" & DBServer & ";persist security info=False;initial catalog=" & DBName
        Else
            ' The SQL login form sets persist security info to True and appends the password last.
            ' User U, password P and database Acc end the string with ;initial
            ' catalog=Acc;password=P.
            Return "workstation id=" & DBServer & ";packet size=4096;user id=" & DBUser & ";data source=" & DBServer & ";persist security info=True;initial catalog=" & DBName & ";password=" & DBPWD
        End If
    End Function

    '连接的数据库引擎
    Public Function GetSqlConnectionString(ByVal DBConnectionType As EasyDBConnection.ConnectionTypeEnum, ByVal DBServer As String, ByVal DBUser As String, ByVal DBPWD As String, ByVal ConnectType As SQLConnectType, ByVal DBName As String) As String
        ' For WebService the server value becomes the leading segment: DBServer X, DBName Acc and
        ' DBPWD P give X;database=Acc;pwd=P, and DBUser and ConnectType are ignored. Any other
        ' engine falls through to the SQL Server form above.
        If EasyDBConnection.ConnectionTypeEnum.WebService = DBConnectionType Then
            Return DBServer & ";database=" & DBName & ";pwd=" & DBPWD
        Else
            Return GetSqlConnectionString(DBServer, DBUser, DBPWD, ConnectType, DBName)
        End If

    End Function

    'Access的数据库链接串
    Public Function GetAccessConnectionString(ByVal DBName As String, ByVal DBUser As String, ByVal DBPWD As String) As String
        ' A Jet 4.0 OLE DB string for an Access file. DBName is the file path placed in Data
        ' Source, and DBPWD goes to the Jet database password keyword.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;User ID=" & DBUser & ";Jet OLEDB:Database Password=" & DBPWD & ";Data Source=" & DBName
    End Function

    'Access的ODBC数据库链接串
    Public Function GetOdbcConnectionString(ByVal DBName As String, ByVal DBUser As String, ByVal DBPWD As String) As String
        ' An ODBC variant in which DBName is a DSN name rather than a file path. The password
        ' comes first and UID last.
        Return "PageTimeout=5;PWD=" & DBPWD & ";DSN=" & DBName & ";DriverId=25;FIL=MS Access;MaxBufferSize=2048;UID=" & DBUser
    End Function

    Public Function GetOracleConnectionString(ByVal DBServer As String, ByVal DBUser As String, ByVal DBPWD As String) As String
        ' Takes no database name; DBServer alone fills data source.
        Return "user id=" & DBUser & ";data source=" & DBServer & ";password=" & DBPWD
    End Function

    Public Function BuildSrcConnection(ByVal CnnMain As EasyDBConnection, ByVal SystemID As Integer) As EasyDBConnection
        Return ModDB.BuildSrcConnection(CnnMain, SystemID)
    End Function
#End Region


#Region "数据库锁定和解锁...."

    '是否被锁定
    Public Function IsDataLocked(ByVal TableName As String, ByVal DataKey As String, Optional ByVal Prompt As Boolean = True, Optional ByRef ComputerName As String = Nothing, Optional ByRef UserName As String = Nothing, Optional ByRef Descript As String = Nothing) As Boolean
        ' ComputerName, UserName and Descript are ByRef, so a caller can pass variables to receive
        ' those details back. Prompt defaults to True.
        Return ModDB.IsDataLocked(TableName, DataKey, Prompt, ComputerName, UserName, Descript)
    End Function

    '锁定数据
    '如果数据保存的时间过长，则锁定数据
    Public Sub LockData(ByVal TableName As String, ByVal DataKey As String, Optional ByVal Descript As String = Nothing)
        ModDB.LockData(TableName, DataKey, Descript)
    End Sub
    '解锁某条数据
    Public Sub UnLockData(ByVal TableName As String, ByVal DataKey As String)
        ' The three UnLockData overloads differ by argument count: one keyed row, a whole table,
        ' or with no arguments the set described in the comment above.
        ModDB.UnLockData(TableName, DataKey)
    End Sub
    '解锁某个表的数据
    Public Sub UnLockData(ByVal TableName As String)
        ModDB.UnLockData(TableName)
    End Sub
    '解锁当前用户所在计算机锁定的所有数据
    Public Sub UnLockData()
        ModDB.UnLockData()
    End Sub

#End Region


#Region "本地配置文件数据库的存取读..... "
    '本地配置文件数据库的读和保存
    '每个机器使用每个系统的配置信息，此数据库存储在每台客户机器的每个目录中
    '其他软件可以调用此库地配置信息
    '本地配置信息(每个用户的不同桌面配置）
    '每个用户各自的系统桌面配置文件
    '本地配置文件的存取控制
    Public Function GetLocalConfigConnection(ByVal AccessCnn As EasyDBConnection) As Boolean
        Return ModDB.GetLocalConfigConnection(AccessCnn)

    End Function

    '保存
    Public Function SaveLocalValue(ByVal Key As String, ByVal Value As String) As Boolean
        ' The overloads without a connection leave the choice of store to ModDB. The
        ' LocalConfigConnection overloads target a specific store.
        Return ModDB.SaveLocalValue(Key, Value)

    End Function
    Public Function SaveLocalValue(ByVal LocalConfigConnection As EasyDBConnection, ByVal Key As String, ByVal Value As String) As Boolean
        Return ModDB.SaveLocalValue(LocalConfigConnection, Key, Value)

    End Function

    '读取
    Public Function ReadLocalValue(ByVal Key As String, Optional ByVal DefaultValue As Object = "") As String
        ' DefaultValue is typed Object and defaults to an empty string, whereas ReadPublicValue
        ' defaults to Nothing. LoadSkin passes an explicit empty default for the Skin key.
        Return ModDB.ReadLocalValue(Key, DefaultValue)

    End Function
    Public Function ReadLocalValue(ByVal LocalConfigConnection As EasyDBConnection, ByVal Key As String, Optional ByVal DefaultValue As Object = "") As String
        Return ModDB.ReadLocalValue(LocalConfigConnection, Key, DefaultValue)
    End Function


    '删除
    Public Sub DeleteLocalValue(ByVal Key As String)
        ModDB.DeleteLocalValue(Key)

    End Sub
    Public Sub DeleteLocalValue(ByVal LocalConfigConnection As EasyDBConnection, ByVal Key As String)
        ModDB.DeleteLocalValue(LocalConfigConnection, Key)

    End Sub

    '删除
    Public Sub DeleteLocalValues(ByVal KeyLike As String)
        ' Takes a KeyLike pattern rather than an exact key, so one call can remove several
        ' entries. DeleteLocalValue removes a single key.
        ModDB.DeleteLocalValues(KeyLike)

    End Sub
    Public Sub DeleteLocalValues(ByVal LocalConfigConnection As EasyDBConnection, ByVal KeyLike As String)
        ModDB.DeleteLocalValues(LocalConfigConnection, KeyLike)

    End Sub
#End Region


#Region "数据库公共信息的存取..."
    '数据库公用区的存储，在此数据保存公共信息,所有的用户均能访问。
    '注意: 用户私有信息也在公用区保存，但要加密并包含用户代码信息。

    '公有信息
    '写入
    Public Sub SavePublicValue(ByVal Key As String, ByVal Value As Object)
        ' Has no overload that takes a connection, while the matching ReadPublicValue without Cnn
        ' passes m_Cnn explicitly.
        ModDB.SavePublicValue(Key, Value)

    End Sub
    '读取
    Public Function ReadPublicValue(ByVal Key As String, Optional ByVal DefaultValue As Object = Nothing) As String
        Return ModDB.ReadPublicValue(m_Cnn, Key, DefaultValue)

    End Function
    Public Function ReadPublicValue(ByVal Cnn As EasyDBConnection, ByVal Key As String, Optional ByVal DefaultValue As Object = Nothing) As String
        Return ModDB.ReadPublicValue(Cnn, Key, DefaultValue)

    End Function

    '私有信息
    '读取
    Public Function ReadUserPrivateValue(ByVal Key As String, Optional ByVal DefaultValue As Object = "") As String
        ' Like ReadLocalValue, the default is an empty string rather than Nothing.
        Return ModDB.ReadUserPrivateValue(Key, DefaultValue)

    End Function
    '写入
    Public Sub SaveUserPrivateValue(ByVal Key As String, ByVal Value As Object)
        ModDB.SaveUserPrivateValue(Key, Value)

    End Sub
    '删除
    Public Sub DeleteUserPrivateValue(ByVal Key As String)
        ModDB.DeleteUserPrivateValue(Key)

    End Sub

    '删除
    Public Sub DeleteUserPrivateValues(ByVal KeyLike As String)
        ModDB.DeleteUserPrivateValues(KeyLike)

    End Sub
#End Region


#Region "列宽读写...."

    'GridID 默认为窗体名和Grid的名称
    '如：frmName.GrdMain
    Public Sub ReadGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String)
        ' Sends CreateGridCols as False and all four column permissions as True. The two trailing
        ' ModSkin arguments are also True.
        ModSkin.ReadGridSetting(Grid, GridID, False, True, True, True, True, True, True)
    End Sub
    'AllowSetColFooter
    'AllowSetColCaption
    'AllowSetColVisible
    'AllowSetColFormat
    Public Sub ReadGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String, ByVal AllowSetColFooter As Boolean, ByVal AllowSetColCaption As Boolean, ByVal AllowSetColVisible As Boolean, ByVal AllowSetColFormat As Boolean)
        ' Lets the caller choose the four column permissions. CreateGridCols stays False and both
        ' trailing arguments stay True.
        ModSkin.ReadGridSetting(Grid, GridID, False, AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, True, True)
    End Sub
    'CreateGridCols  是否根据保存的信息，重新创建表的Cols，否则只读取和Grid相符的信息
    Public Sub ReadGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String, ByVal CreateGridCols As Boolean)
        ModSkin.ReadGridSetting(Grid, GridID, CreateGridCols, True, True, True, True, True, True)
    End Sub
    'CreateGridCols  是否根据保存的信息，重新创建表的Cols，否则只读取和Grid相符的信息
    'AllowSetColFooter
    'AllowSetColCaption
    'AllowSetColVisible
    'AllowSetColFormat
    Public Sub ReadGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String, ByVal CreateGridCols As Boolean, ByVal AllowSetColFooter As Boolean, ByVal AllowSetColCaption As Boolean, ByVal AllowSetColVisible As Boolean, ByVal AllowSetColFormat As Boolean)
        ModSkin.ReadGridSetting(Grid, GridID, CreateGridCols, AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, True, True)
    End Sub
    'CreateGridCols  是否根据保存的信息，重新创建表的Cols，否则只读取和Grid相符的信息
    'AllowSetColFooter
    'AllowSetColCaption
    'AllowSetColVisible
    'AllowSetColFormat
    Public Sub ReadGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String, ByVal CreateGridCols As Boolean, ByVal AllowSetColFooter As Boolean, ByVal AllowSetColCaption As Boolean, ByVal AllowSetColVisible As Boolean, ByVal AllowSetColFormat As Boolean, ByVal AllowMoveCol As Boolean)
        ' The only overload that exposes the final ModSkin argument, AllowMoveCol. The argument
        ' just before it is True in every ReadGridSetting overload.
        ModSkin.ReadGridSetting(Grid, GridID, CreateGridCols, AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, True, AllowMoveCol)
    End Sub


    Public Sub SaveGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String)
        ' Use the same GridID string as ReadGridSetting, for example frmName.GrdMain, so that a
        ' saved layout is found again.
        ModSkin.SaveGridSetting(Grid, GridID)
    End Sub

#End Region


#Region "  网格设置 ...."


    Public Property GridSetAutoPrivate() As Boolean
        Get
            Return ModSkin.GridSetAutoPrivate
        End Get
        Set(ByVal Value As Boolean)
            ModSkin.GridSetAutoPrivate = Value
        End Set
    End Property
    '列的自定义
    Public Sub GridSet(ByVal Grid As EasyGrid, ByVal GridID As String, Optional ByVal AllowSetColFooter As Boolean = True, Optional ByVal AllowSetColCaption As Boolean = True, Optional ByVal AllowSetColVisible As Boolean = True, Optional ByVal AllowSetColFormat As Boolean = True)
        ' All four column permissions default to True, and the final ModSkin argument is fixed at
        ' True.
        ModSkin.GridSet(Grid, GridID, AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, True)
    End Sub

    '载入自定义菜单
    Public Sub LoadGridSettingMenu(ByVal cmdGridSet As C1.Win.C1Command.C1Command, ByVal Grid As EasyGrid, ByVal GridID As String)
        ' ClearMenu is False in this shorter overload; use the four-argument form to clear the
        ' menu first.
        ModSkin.LoadGridSettingMenu(cmdGridSet, Grid, GridID, False)
    End Sub
    Public Sub LoadGridSettingMenu(ByVal cmdGridSet As C1.Win.C1Command.C1Command, ByVal Grid As EasyGrid, ByVal GridID As String, ByVal ClearMenu As Boolean)
        ModSkin.LoadGridSettingMenu(cmdGridSet, Grid, GridID, ClearMenu)
    End Sub

    '重新使用原来菜单设置网格（主要用于单据的显示格式设置发生变化时设置和菜单设置发生变化时）
    Public Sub ReloadGridSettingMenu(ByVal Grid As EasyGrid, ByVal GridID As String)
        ModSkin.ReloadGridSettingMenu(Grid, GridID)
    End Sub


    '设置行的动态样式
    Public Sub SetGridDynamicStyle(ByVal Grid As EasyGrid)
        ' Passes -1 in place of a row index. The overload below takes an explicit row.
        ModSkin.SetGridDynamicStyle(Grid, -1)
    End Sub
    Public Sub SetGridDynamicStyle(ByVal Grid As EasyGrid, ByVal Row As Integer)
        ModSkin.SetGridDynamicStyle(Grid, Row)
    End Sub
    Public Sub SetGridDynStyleDescViewer(ByVal GridDynStyleDescViewer As GridDynStyleDescViewer, ByVal Grid As EasyGrid)
        ModSkin.SetGridDynStyleDescViewer(GridDynStyleDescViewer, Grid)
    End Sub
#End Region


#Region "设置单据和数据的代码编码（主要是单据的编号和数据代码）...."
    <EditorBrowsable(EditorBrowsableState.Never)> _
      Public Function CheckEnabled() As Integer
        ' Hidden from editor member lists. It returns an Integer from ModMain, unlike the Boolean
        ' permission checks that share its name.
        Return ModMain.CheckEnabled()
    End Function


    '代码格式检查和下一代码计算
    '  根据 CodeStr 的 该 FormatStr 格式最后字符下一位置的字符
    Public Function GetNextFormatCode( _
        ByVal CodeStr As String, _
        ByVal FormatStr As String, _
        Optional ByVal Desc As Boolean = False) As String

        Return ModDB.GetNextFormatCode(CodeStr, FormatStr, Desc)
    End Function


    '自动获取数据主键，没有考虑分布式（多机查询服务器生成主键）
    'DBKeyDataType   缺省为 String , int 为整数
    'Desc            缺省为 正序排列，可使用该值来反序排列！
    Public Function GetDBKey( _
        ByVal TableName As String, _
        ByVal FieldName As String, _
        Optional ByVal FieldType As DBKeyDataType = DBKeyDataType.String, _
        Optional ByVal DBKey As String = "自动", _
        Optional ByVal Format As String = "", _
        Optional ByVal hStr As String = "", _
        Optional ByVal CheckFormat As Boolean = False, _
        Optional ByVal IsRegister As Boolean = True, _
        Optional ByVal AddOrEdit As DBKeyAddOrEdit = DBKeyAddOrEdit.recAdd, _
        Optional ByVal OldDBKey As String = "", _
        Optional ByVal AttachFilter As String = "", _
        Optional ByVal StartKey As String = "", _
        Optional ByVal ExistPromptMsg As String = "此代码已使用！") As String
        ' The thirteen arguments are forwarded in declaration order. By default the key is a
        ' string, the mode is recAdd, the DBKey text is the Chinese word for automatic, and the
        ' format, hStr, filter and start key are all empty.
        Return ModDB.GetDBKey(TableName, FieldName, FieldType, DBKey, Format, hStr, CheckFormat, IsRegister, AddOrEdit, OldDBKey, AttachFilter, StartKey, ExistPromptMsg)
    End Function

    '单据编号自动生成
    '输入类别呼号
    '目前仅限关键字检查，不考虑关责对象检查数据是否被更改
    Public Function GetBillNo(ByVal TemplateID As String, _
        Optional ByVal DBKey As String = "自动", _
        Optional ByVal Format As String = "", _
        Optional ByVal CheckFormat As Boolean = False, _
        Optional ByVal IsRegister As Boolean = True, _
        Optional ByVal AddOrEdit As DBKeyAddOrEdit = DBKeyAddOrEdit.recAdd, _
        Optional ByVal OldDBKey As String = "", _
        Optional ByVal AttachFilter As String = "", _
        Optional ByVal ExistPromptMsg As String = "此单号已使用！") As String
        ' The same pattern as GetDBKey without the table, field, field type, hStr and start key.
        ' The bill template ID is passed in their place.
        Return ModDB.GetBillNo(TemplateID, DBKey, Format, CheckFormat, IsRegister, AddOrEdit, OldDBKey, AttachFilter, ExistPromptMsg)

    End Function

    '代码格式检查
    '  根据 CodeStr 的 该 FormatStr 格式是否符合输入 Format 规格
    Public Function CodeIsFormated(ByVal CodeStr As String, ByVal Format As String) As Boolean
        Return ModDB.CodeIsFormated(CodeStr, Format)
    End Function

    '唯一性检查
    Public Function IsUnique(ByVal Cnn As EasyDBConnection, _
        ByVal TableName As String, _
        ByVal FieldName As String, _
        ByVal Value As String, _
        Optional ByVal AddOrEdit As DBKeyAddOrEdit = DBKeyAddOrEdit.recAdd, _
        Optional ByVal OldValue As String = "", _
        Optional ByVal AttachFilter As String = "", _
        Optional ByVal ExistPromptMsg As String = "该数据信息已存在！", _
        Optional ByVal FieldType As DBKeyDataType = DBKeyDataType.String) As Boolean
        ' The one method in this region that requires an explicit connection. FieldType is the
        ' last parameter here, whereas it is the third in GetDBKey.
        Return ModDB.IsUnique(Cnn, TableName, FieldName, Value, AddOrEdit, OldValue, AttachFilter, ExistPromptMsg, FieldType)
    End Function

#End Region


#Region "系统界面皮肤设置...."

    '皮肤属性，包含 标题栏，菜单，工具条等组件的的风格样式设置，具体结构参见 Skin.XML 的定义编写。
    Public Property Skin() As Easy.Win.EasyUser.Skin.Skin
        Get
            Return ModSkin.Skin
        End Get
        Set(ByVal Value As Easy.Win.EasyUser.Skin.Skin)
            ' The skin is stored before the event is raised. Handlers that read Skin, or call
            ' SetSkin without a skin argument, therefore already see the new value.
            ModSkin.Skin = Value
            m_EventHandler.RaiseEventSkinChanged(Value)
        End Set
    End Property

    '设置窗体皮肤样式
    Public Sub SetSkin(ByVal Form As System.Windows.Forms.Form)
        ' Applies the current shared skin. The two-argument overloads apply a given skin without
        ' changing the Skin property or raising SkinChanged.
        ModSkin.SetSkin(Form, ModSkin.Skin)

    End Sub
    Public Sub SetSkin(ByVal Container As Object)
        ' A Form argument binds to the more specific Form overload above. Other containers reach
        ' ModSkin through this Object overload.
        ModSkin.SetSkin(Container, ModSkin.Skin)

    End Sub
    Public Sub SetSkin(ByVal Form As System.Windows.Forms.Form, ByVal Skin As Easy.Win.EasyUser.Skin.Skin)
        ModSkin.SetSkin(Form, Skin)

    End Sub
    Public Sub SetSkin(ByVal Container As Object, ByVal Skin As Easy.Win.EasyUser.Skin.Skin)
        ModSkin.SetSkin(Container, Skin)

    End Sub

    '载入皮肤信息到菜单
    Public Sub LoadSkinsMenu(ByVal Menu As C1.Win.C1Command.C1CommandMenu)
        ModSkin.LoadSkinsMenu(Menu)

    End Sub

    '   加载皮肤:
    '   如果读取不到皮肤，则使用缺省皮肤 Default，并保存。
    Public Sub LoadSkin()
        ' Reads the saved name from the local store under the key Skin, with an empty default.
        ' This overload and LoadSkin(SkinName) both pass False as the second argument.
        ModSkin.LoadSkin(ModDB.ReadLocalValue("Skin", ""), False)

    End Sub
    Public Sub LoadSkin(ByVal SkinName As String)
        ModSkin.LoadSkin(SkinName, False)

    End Sub

#End Region


#Region "语言设置...."

    '载入语言信息到菜单
    Public Sub LoadLanguagesMenu(ByVal Menu As C1.Win.C1Command.C1CommandMenu)
        ModLanguage.LoadLanguagesMenu(Menu)

    End Sub

#End Region


#Region " 账套等操作...."

    'DB账套设置，要求： 有系统管理员权限
    Public Sub AccountMgr(Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless)
        ' Defaults to vbModeless. The Owner overload supplies a parent form instead of a mode.
        ModDB.AccountMgr(Modal)
    End Sub
    Public Sub AccountMgr(ByVal Owner As Form)
        ModDB.AccountMgr(Owner)

    End Sub

    'DB备份和恢复，要求： 有系统管理员权限
    Public Sub DBBackup()
        ModDB.DBBackup()

    End Sub


#End Region


#Region "设置－加密狗（ 需要加密狗 ） "

    '试用天数
    '设置试用天数，并自动设置 试用到期前的提示天数
    Public WriteOnly Property TryDays() As Integer
        Set(ByVal Value As Integer)
            ' Values above 365 are ignored entirely. An accepted value also resets
            ' TryAdvancePromptDays to the same number, so set TryDays first and
            ' TryAdvancePromptDays after it. For example, TryDays = 30 followed by
            ' TryAdvancePromptDays = 7 leaves 30 and 7; the reverse order leaves 30 and 30;
            ' TryDays = 400 changes neither.
            If Value <= 365 Then
                ModMain.TryDays = Value
                ModMain.TryAdvancePromptDays = Value
            End If
        End Set
    End Property

    '试用到期前的提示天数
    Public WriteOnly Property TryAdvancePromptDays() As Integer
        Set(ByVal Value As Integer)
            ' Negative values are ignored, and zero is accepted.
            If Value >= 0 Then ModMain.TryAdvancePromptDays = Value
        End Set
    End Property

    '使用时间限制
    '添加时间限制的加密锁记录
    '加密锁注册信息中：
    '   ModSoftKey   保存时间加密的KEY
    '   UKey         保存 时间加密锁的序列号
    '加密锁中主要是保存了 允许使用的时间。其他信息和验证码在此保存
    Public Property SoftKey() As String
        Get
            Return ModMain.SoftKey
        End Get
        Set(ByVal Value As String)
            ModMain.SoftKey = Value
        End Set
    End Property
    '使用时间限制加密锁的序列号
    Public Property UKey() As String
        Get
            Return ModMain.UKey
        End Get
        Set(ByVal Value As String)
            ModMain.UKey = Value
        End Set
    End Property

#End Region


#Region "数据库登录或初始化"

    '登陆数据库，能自动登录则自动登录，否则手动登录
    Public Function LoginDB(Optional ByVal AutoLoginFailureShowLogin As Boolean = True) As Boolean
        ' AutoLoginFailureShowLogin defaults to True and is passed on unchanged.
        Return ModMain.LoginDB(AutoLoginFailureShowLogin)
    End Function


    '从 LogDBInfo.ini 登录数据库
    '该文件内容是数据库参数，用于自动登录数据库，通常在基于多数据库的软件中使用
    Public Function LoginDBWithLogDBInfo() As Boolean
        ' Appends a backslash and the fixed file name to AppPath, so C:\App gives
        ' C:\App\LogDBInfo.ini. Use the overload below for any other file.
        Return ModMain.LoginDBWithLogDBInfo(m_AppPath & "\LogDBInfo.ini")
    End Function
    '从 LogDBInfo.ini 登录数据库
    '该文件内容是数据库参数，用于自动登录数据库，通常在基于多数据库的软件中使用
    Public Function LoginDBWithLogDBInfo(ByVal DBInfo_FileName As String) As Boolean
        Return ModMain.LoginDBWithLogDBInfo(DBInfo_FileName)
    End Function


    '独立版（单机版）
    Public Property StandAlone() As Boolean
        Get
            Return ModMain.m_StandAlone
        End Get
        Set(ByVal Value As Boolean)
            ' Shared ModMain field; StandAloneBySN below is a separate flag on the same module.
            ModMain.m_StandAlone = Value
        End Set
    End Property
    '独立版（单机版）使用加密锁的序列号验证登陆用户，而不是用户密码
    Public Property StandAloneBySN() As Boolean
        Get
            Return ModMain.m_StandAloneBySN
        End Get
        Set(ByVal Value As Boolean)
            ModMain.m_StandAloneBySN = Value
        End Set
    End Property

    '开发商信息
    '开发商电话
    Public Property DesignerTel() As String
        Get
            Return ModMain.DesignerTel
        End Get
        Set(ByVal Value As String)
            ModMain.DesignerTel = Value
        End Set
    End Property
    '开发商传真
    Public Property DesignerFax() As String
        Get
            Return ModMain.DesignerFax
        End Get
        Set(ByVal Value As String)
            ModMain.DesignerFax = Value
        End Set
    End Property
    '开发商QQ
    Public Property DesignerQQ() As String
        Get
            Return ModMain.DesignerQQ
        End Get
        Set(ByVal Value As String)
            ModMain.DesignerQQ = Value
        End Set
    End Property
    '开发商EMail
    Public Property DesignerEMail() As String
        Get
            Return ModMain.DesignerEMail
        End Get
        Set(ByVal Value As String)
            ModMain.DesignerEMail = Value
        End Set
    End Property


    '获取服务器硬件ID
    '该值通常用于注册
    '这个值唯一标识了该服务器，基于计算机硬件信息生成
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function GetServerID() As String
        ' Proceeds only when ModMain.IsDBServer(True) reports this machine as the connected
        ' database server. Otherwise it shows a warning box titled with the MsgBoxTitle
        ' translation and leaves the function without a Return, so the caller receives Nothing.
        If ModMain.IsDBServer(True) Then
            Return ModMain.GetServerID()
        Else
            MsgBox("本机不是当前连接的数据库服务器，请到数据库端执行本操作！", MsgBoxStyle.Exclamation, ModLanguage.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function

    '创建账套数据库
    '注意：仅用于软件安装阶段，创建账套数据库
    Public Sub CreateAccountDB()
        ModDB.CreateAccountDB()
    End Sub

    '权限版主窗体
    '闪示窗体，用于在后台初始化权限信息
    Public Property FlashWinWidth() As Integer
        Get
            ' Width, height and image of the flash window are three separate ModMain settings,
            ' each read and written on its own.
            Return ModMain.FlashWinWidth
        End Get
        Set(ByVal Value As Integer)
            ModMain.FlashWinWidth = Value
        End Set
    End Property
    Public Property FlashWinHeight() As Integer
        Get
            Return ModMain.FlashWinHeight
        End Get
        Set(ByVal Value As Integer)
            ModMain.FlashWinHeight = Value
        End Set
    End Property
    Public Property FlashWinImage() As Image
        Get
            Return ModMain.FlashWinImage
        End Get
        Set(ByVal Value As Image)
            ModMain.FlashWinImage = Value
        End Set
    End Property
    '锁定系统的主窗体图片
    Public Property LockSystemWinImage() As Image
        Get
            Return ModMain.LockSystemWinImage
        End Get
        Set(ByVal Value As Image)
            ModMain.LockSystemWinImage = Value
        End Set
    End Property
    Public Sub LockSystem()
        ModMain.LockSystem()
    End Sub
#End Region

#Region "语言翻译 ................................."

    '获取翻译的字符串
    '  主要是把指定字符串翻译为指定语言的文字
    '  如果 LanguageName 是缺省语言，则返回指定的默认字符串
    '  如果不是缺省语言，则去查找在 t_Language 中是否有翻译，有就返回翻译语言的字符串，否则返回指定的默认字符串
    Public Function GetLanguageText(ByVal Key As String, ByVal DefaultText As String) As String
        ' Returns DefaultText without a database lookup when the current language equals the
        ' default language. The other GetLanguageText overloads skip this test and call
        ' ModLanguage every time, even for the default language.
        If LanguageName = DefaultLanguageName Then Return DefaultText
        ' Passes class 0 and the current LanguageName. The [Class] overloads below let the caller
        ' choose another class.
        Return ModLanguage.GetLanguageText(m_Cnn, Key, 0, LanguageName, DefaultText)
    End Function
    Public Function GetLanguageText(ByVal Key As String, ByVal LanguageName As String, ByVal DefaultText As String) As String
        Return ModLanguage.GetLanguageText(m_Cnn, Key, 0, LanguageName, DefaultText)

    End Function
    '获取翻译的字符串
    '  主要是把指定字符串翻译为指定语言的文字
    '  如果 LanguageName 是缺省语言，则返回指定的默认字符串
    '  如果不是缺省语言，则去查找在 t_Language 中是否有翻译，有就返回翻译语言的字符串，否则返回指定的默认字符串
    Public Function GetLanguageText(ByVal Key As String, ByVal [Class] As Integer, ByVal DefaultText As String) As String
        Return ModLanguage.GetLanguageText(m_Cnn, Key, [Class], LanguageName, DefaultText)
    End Function
    Public Function GetLanguageText(ByVal Key As String, ByVal [Class] As Integer, ByVal LanguageName As String, ByVal DefaultText As String) As String
        Return ModLanguage.GetLanguageText(m_Cnn, Key, [Class], LanguageName, DefaultText)

    End Function
    '获取翻译的字符串
    '  主要是把指定字符串翻译为指定语言的文字
    '  如果 LanguageName 是缺省语言，则返回指定的默认字符串
    '  如果不是缺省语言，则去查找在 t_Language 中是否有翻译，有就返回翻译语言的字符串，否则返回指定的默认字符串
    Public Function GetLanguageText(ByVal Cnn As EasyDBConnection, ByVal Key As String, ByVal DefaultText As String) As String
        ' Uses ModLanguage's three-argument form, which passes neither a class nor a language
        ' name.
        Return ModLanguage.GetLanguageText(Cnn, Key, DefaultText)

    End Function


    '自动翻译窗体的语言
    Public Sub SetFormLanguage(ByVal Key As String, ByVal Form As Windows.Forms.Form)
        ' The overloads without LanguageName read the current LanguageName at call time, the value
        ' behind the Language property. The LanguageName overloads translate into a chosen
        ' language without changing Language.
        ModLanguage.SetFormLanguage(Key, LanguageName, Form)

    End Sub
    '自动指定的翻译语言
    Public Sub SetFormLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal Form As Windows.Forms.Form)
        ModLanguage.SetFormLanguage(Key, LanguageName, Form)

    End Sub

    '自动翻译Command工具条信息
    Public Sub SetCommandLanguage(ByVal Key As String, ByVal CommandHolder As C1.Win.C1Command.C1CommandHolder)
        ModLanguage.SetCommandLanguage(Key, LanguageName, CommandHolder)

    End Sub
    '自动翻译指定语言Command工具条信息
    Public Sub SetCommandLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal CommandHolder As C1.Win.C1Command.C1CommandHolder)
        ModLanguage.SetCommandLanguage(Key, LanguageName, CommandHolder)

    End Sub

    '自动翻译工具条信息
    Public Sub SetToolBarLanguage(ByVal Key As String, ByVal ToolBar As C1.Win.C1Command.C1ToolBar)
        ModLanguage.SetToolBarLanguage(Key, LanguageName, ToolBar)

    End Sub


    '自动翻译工具条信息
    Public Sub SetToolBarLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal ToolBar As C1.Win.C1Command.C1ToolBar)
        ModLanguage.SetToolBarLanguage(Key, LanguageName, ToolBar)

    End Sub

    '状态栏
    Public Sub SetStatusStripLanguage(ByVal Key As String, ByVal StatusStrip As StatusStrip)
        ModLanguage.SetStatusStripLanguage(Key, LanguageName, StatusStrip)

    End Sub
    '状态栏
    Public Sub SetStatusStripLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal StatusStrip As StatusStrip)
        ModLanguage.SetStatusStripLanguage(Key, LanguageName, StatusStrip)

    End Sub

    '页控件翻译
    Public Sub SetTabControlLanguage(ByVal Key As String, ByVal TabControl As Object)
        ModLanguage.SetTabControlLanguage(Key, LanguageName, TabControl)

    End Sub
    '页控件翻译
    Public Sub SetTabControlLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal TabControl As Object)
        ModLanguage.SetTabControlLanguage(Key, LanguageName, TabControl)

    End Sub
    '页面翻译
    Public Sub SetTabPageLanguage(ByVal Key As String, ByVal TabPage As Object)
        ModLanguage.SetTabPageLanguage(Key, LanguageName, TabPage)

    End Sub
    '页面翻译
    Public Sub SetTabPageLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal TabPage As Object)
        ModLanguage.SetTabPageLanguage(Key, LanguageName, TabPage)

    End Sub

    '组框的翻译
    Public Sub SetGroupBoxLanguage(ByVal Key As String, ByVal GroupBox As System.Windows.Forms.GroupBox)
        ModLanguage.SetGroupBoxLanguage(Key, LanguageName, GroupBox)

    End Sub
    '组框的翻译
    Public Sub SetGroupBoxLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal GroupBox As System.Windows.Forms.GroupBox)
        ModLanguage.SetGroupBoxLanguage(Key, LanguageName, GroupBox)

    End Sub

    Public Sub SetGridLanguage(ByVal Key As String, ByVal Grid As EasyGrid)
        ModLanguage.SetGridLanguage(Key, LanguageName, Grid)

    End Sub
    Public Sub SetGridLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal Grid As EasyGrid)
        ModLanguage.SetGridLanguage(Key, LanguageName, Grid)

    End Sub

    '根据控件的 name 自动翻译
    '自动翻译对象 Command, ToolBar, Label, Button等标准控件
    '自动翻译 TabControl, Grid的标准
    Public Sub SetObjectLanguage(ByVal Key As String, ByVal Container As Object)
        ModLanguage.SetObjectLanguage(Key, LanguageName, Container)

    End Sub
    '根据控件的 name 自动翻译
    '自动翻译对象 Command, ToolBar, Label, Button等标准控件
    '自动翻译 TabControl, Grid的标准
    Public Sub SetObjectLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal Container As Object)
        ModLanguage.SetObjectLanguage(Key, LanguageName, Container)

    End Sub

    '翻译语言
    Public Property Language() As String
        Get
            Return LanguageName
        End Get
        Set(ByVal Value As String)
            ' The event fires only on an actual change; assigning the current language again
            ' raises nothing. The name is stored before the event, so handlers that call the
            ' Set...Language methods pick up the new language.
            If LanguageName <> Value Then
                LanguageName = Value
                m_EventHandler.RaiseEventLanguageChanged(LanguageName)
            End If
        End Set
    End Property

    '缺省语言
    Public Property DefaultLanguage()
        Get
            ' Declared without a type, so the property is Object. Whatever is assigned goes
            ' straight into DefaultLanguageName, which GetLanguageText(Key, DefaultText) compares
            ' with LanguageName.
            Return DefaultLanguageName
        End Get
        Set(ByVal Value)
            DefaultLanguageName = Value
        End Set
    End Property
    Public ReadOnly Property IsDefaultLanguage() As Boolean
        Get
            ' Computed by ModLanguage rather than by comparing Language with DefaultLanguage in
            ' this class.
            Return ModLanguage.IsDefaultLanguage()
        End Get
    End Property


#End Region

#Region " 数据编码设置..... "
    Public Sub DataCodeFormatSet(Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless)
        ' Passes Nothing as the owner. The Owner overload fixes the mode at vbModeless.
        ModDB.DataCodeFormatSet(Nothing, Modal)
    End Sub
    Public Sub DataCodeFormatSet(ByVal Owner As Form)
        ModDB.DataCodeFormatSet(Owner, FormShowConstants.vbModeless)
    End Sub

#End Region


#Region "检查自动更新网站是否有新版本 ................................"
    '检查自动更新设置
    Public Sub UpdateModeSet()
        ModUpdate.UpdateModeSet()
    End Sub

    '从网站下载更新文件
    Public Sub UpdateOnLine()
        ModUpdate.UpdateOnLine()
    End Sub

    '从网站下载皮肤文件
    Public Sub UpdateSkin()
        ModUpdate.UpdateSkin()
    End Sub


#End Region


#Region "脚本函数（根据授权的代码函数） ................."

    '脚本函数使用
    Public Property ScriptEnable() As Boolean
        Get
            ' Stored on ModEventHandler. The two Run...Script methods below do not test this flag
            ' themselves.
            Return ModEventHandler.ScriptEnable
        End Get
        Set(ByVal Value As Boolean)
            ModEventHandler.ScriptEnable = Value
        End Set
    End Property

    Public Sub RunApplicationStartScript()
        ' Passes 0 with the fixed event name Application Start; the exit script uses Application
        ' Exit in the same way.
        ModEventHandler.RunScript(0, "Application Start")
    End Sub

    Public Sub RunApplicationExitScript()
        ModEventHandler.RunScript(0, "Application Exit")
    End Sub

#End Region


#Region "登陆和退出...."

    '默认不关闭最后一个编辑窗体，由用户选择是否关闭
    Public Function CloseEditorForms() As Boolean
        Return ModDB.CloseEditorForms()
    End Function

#End Region

#Region "安装数据库 ...."

    Public Function InstallDB(ByVal DBName As String, ByVal BackFile As String, ByVal DefaultDBPath As String) As Boolean
        Return ModInstallDB.InstallDB(DBName, BackFile, DefaultDBPath)
    End Function

#End Region


#Region "隐藏因为权限不可以操作的数据，普通用户有效 ........... "

    '注意，设置该属性，有三种情况需要考虑，Select 、update 、delete
    '   update delete 由 u_t_Power_... 视图控制
    '   select 更复杂一些，要求对字段保密的表，在查询时，不能显示该字段

    Public Property HiddenNotAbleData() As Boolean
        Get
            Return ModMain.HiddenNotAbleData
        End Get
        Set(ByVal Value As Boolean)
            ModMain.HiddenNotAbleData = Value
        End Set
    End Property

#End Region


#Region "选择用户，主要用于权限转移......"
    '人员选择
    Public Function SelUser(ByVal MultiSelect As Boolean) As ArrayList
        ' Passes 0 as SelUserID. The overload below forwards a caller-given ID, and both return
        ' the ArrayList that ModSys produces.
        Return ModSys.SelUser(MultiSelect, 0)

    End Function

    '人员选择
    Public Function SelUser(ByVal MultiSelect As Boolean, ByVal SelUserID As Integer) As ArrayList
        Return ModSys.SelUser(MultiSelect, SelUserID)

    End Function
#End Region

#Region "帮助文件"
    '打开软件帮助文件
    '软件帮助文件组织方式：
    '系统分类，  如财务管理、进销管理、生产管理、人力资源系统、报表系统、基础数据等等
    '模块分类，  如辅助操作、数据操作、单据操作、报表操作、其他操作等等
    '模块中，按模块的功能分开，如，总账、固定资产、工资、往来款等等，在总账操作中，包含总账的管理操作，总账的设置操作，科目的自定义，默认显示，常用等等分类
    '操作分解为小项
    '========================================================================
    '文件编号规则如下：
    '文件名:  系统分类编号-操作分类编号-分类序号-操作编号.htm
    '例如:
    '       财务管理系统-账务操作-001-001.htm
    '       财务管理系统-账务操作-001-002.htm
    '       财务基础数据管理-总帐-001.htm
    '       财务基础数据管理-往来-001.htm
    '       财务基础数据管理-往来-002.htm
    '       财务基础数据管理-自定义分类-001.htm
    '======
    '系统分类编号
    'FI001   总帐
    'FI011   固定资产
    'FI002   现金银行
    'FI020   决算
    'FI021   预算
    'FI041   成本
    'FI008   往来
    'FI003   工资
    'FI042   自定义分类
    'ST040   工资
    'IN010   采购
    'IN011   采购订单
    'IN012   采购申请
    'IN020   进货
    'SL010   销售
    'SL011   销售单
    'IV040   存货现存
    'IV051   仓库调拨
    'IV052   仓库库单
    'IV053   仓库盘点单
    'PR010   生产
    'PR011   生产单
    'SL011   自定义分类
    'COMMON  基础数据

    '操作分类编号：
    '基础含义 TM 标题栏菜单，  M 菜单  CT 工具条（底层定义的）  CP 工具条（程序员附加的）   T 工具条（操作员自定义的）  S 快捷条  G 格件条  C 命令  F 界面打开列显示的字段  EF 过滤栏  FO 浮动框或窗体 P  打印等操作 Q 取数条件 O 其他功能 G 生成 F 过滤  V 凭证 
    '       目前只定义 TM、M、F、C、O、P、S、T、G、Q、FO、V

    Public Sub Help(ByVal Owner As System.Windows.Forms.Form)
        ' Uses the shared ProgramName as SystemName. Each shorter overload fills the remaining
        ' arguments with empty strings.
        ModSys.Help(Owner, ModMain.ProgramName, "", "", "")

    End Sub
    Public Sub Help(ByVal Owner As System.Windows.Forms.Form, ByVal SystemName As String)
        ModSys.Help(Owner, SystemName, "", "", "")

    End Sub
    Public Sub Help(ByVal Owner As System.Windows.Forms.Form, ByVal SystemName As String, ByVal FormName As String)
        ModSys.Help(Owner, SystemName, FormName, "", "")

    End Sub
    Public Sub Help(ByVal Owner As System.Windows.Forms.Form, ByVal SystemName As String, ByVal FormName As String, ByVal TopicText As String)
        ' Leaves TopicName empty but forwards TopicText, so a topic can be given as text without a
        ' topic name.
        ModSys.Help(Owner, SystemName, FormName, "", TopicText)

    End Sub
    Public Sub Help(ByVal Owner As System.Windows.Forms.Form, ByVal SystemName As String, ByVal FormName As String, ByVal TopicName As String, ByVal TopicText As String)
        ModSys.Help(Owner, SystemName, FormName, TopicName, TopicText)

    End Sub


#End Region

End Class
