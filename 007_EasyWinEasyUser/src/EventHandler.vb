''' <summary>
''' Defines the public events that host code can subscribe to, with the argument classes they carry.
''' The events cover user and group maintenance, login, database connection failures, account
''' database creation and archiving, skin and language changes, and script compilation. Code inside
''' the assembly fires each event through a Friend helper, so outside code can only listen. Handlers
''' run synchronously and receive the argument object the raising code holds, so any flag a handler
''' sets, such as Cancel, Handled, ProcessError or AttachFilter, is visible to that code once the
''' helper returns.
''' </summary>
Public Class EventHandler
    ''' <summary>
    ''' Shared by BeforeDeleteUser and AfterDeleteUser. Cancel starts False and only handlers change
    ''' it; what it stops is up to the raising code.
    ''' </summary>
    Public Class DeleteUserEventArgs
        Public UserID As Integer
        Public Cancel As Boolean
    End Class

    Public Class DeleteUserGroupEventArgs
        Public UserGroupID As Integer
        Public Cancel As Boolean
    End Class

    Public Class SaveUserEventArgs
        Public UserID As Integer
        Public EmployeeID As Integer
        Public Disable As Boolean
        ''' <summary>
        ''' An unassigned EditMode is 0, which is neither Add (1) nor Edit (2), so a handler testing
        ''' for either matches neither unless the raising code sets it.
        ''' </summary>
        Public EditMode As EditModeEnum
        Public Cancel As Boolean
    End Class

    Public Enum EditModeEnum
        Add = 1
        Edit = 2
    End Enum

    Public Class SaveUserGroupEventArgs
        Public UserGroupID As Integer
        Public EditMode As EditModeEnum
        Public Cancel As Boolean
    End Class

    Public Class LoginEventArgs
        Public LoginUserID As Integer
        Public ConnectionMain As EasyDBConnection
        Public ConnectionAccount As EasyDBConnection
        Public Cancel As Boolean
    End Class

    Public Class CommandClickEventArgs
        Public UnDoDefault As Boolean
    End Class

    Public Class ConnectDBErrorEventArgs
        Public DBServerName As String
        Public DBSQLConnectType As SQLConnectType
        Public DBUserName As String
        Public DBPWD As String
        Public DBName As String
        ''' <summary>
        ''' Handled is the result a handler reports. The server, user, password and database fields
        ''' are plain public fields too, so a handler can also overwrite them before the raising
        ''' code reads the instance back.
        ''' </summary>
        Public Handled As Boolean
    End Class
    Public Class BeforeCreateAccountDBEventArgs
        ''' <summary>
        ''' The Friend backing field lets code in the assembly fill StartDate before raising, while
        ''' outside handlers see only the read-only property; the later argument classes use the
        ''' same pattern.
        ''' </summary>
        Friend m_StartDate As Date
        Public ReadOnly Property StartDate() As Date
            Get
                Return m_StartDate
            End Get
        End Property
        Public Cancel As Boolean
    End Class

    Public Class AfterCreateAccountDBEventArgs
        Friend m_AccountCode As String
        Friend m_AccountName As String
        Friend m_StartDate As Date
        Friend m_CnnHistoryAccount As EasyDBConnection
        Public ProcessError As Boolean
        ''' <summary>
        ''' The raising code supplies this progress form. ProgressText reads and writes its Label1,
        ''' so using that property fails with a null reference if this is left unset.
        ''' </summary>
        Friend frmProgress As frmStatus

        Public ReadOnly Property AccountCode() As String
            Get
                Return m_AccountCode
            End Get
        End Property
        Public ReadOnly Property AccountName() As String
            Get
                Return m_AccountName
            End Get
        End Property
        Public ReadOnly Property StartDate() As Date
            Get
                Return m_StartDate
            End Get
        End Property
        Public ReadOnly Property ConnectionHistoryAccount() As EasyDBConnection
            Get
                Return m_CnnHistoryAccount
            End Get
        End Property
        Public Property ProgressText() As String
            Get
                Return frmProgress.Label1.Text
            End Get
            Set(ByVal value As String)
                frmProgress.Label1.Text = value
                frmProgress.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End Set
        End Property
    End Class

    Public Class SkinChangedEventArgs
        Friend m_NewSkin As Easy.Win.EasyUser.Skin.Skin
        Public ReadOnly Property NewSkin() As Easy.Win.EasyUser.Skin.Skin
            Get
                Return m_NewSkin
            End Get
        End Property
    End Class

    Public Class LanguageChangedEventArgs
        Friend m_NewLanguageName As String
        Public ReadOnly Property NewLanguageName() As String
            Get
                Return m_NewLanguageName
            End Get
        End Property
    End Class

    Public Class OnCopyDataToHistoryAccountDBEventArgs
        Friend m_EndDate As Date
        Public ReadOnly Property EndDate() As Date
            Get
                Return m_EndDate
            End Get
        End Property
        Friend m_TableName As String
        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property
        ''' <summary>
        ''' AttachFilter is the only member a handler can change here; the raising code can read it
        ''' from the same instance after the event returns.
        ''' </summary>
        Public AttachFilter As String
    End Class

    Public Class OnDeleteWorkAccountDBEventArgs
        Friend m_EndDate As Date
        Public ReadOnly Property EndDate() As Date
            Get
                Return m_EndDate
            End Get
        End Property
        Friend m_TableName As String
        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property
        ''' <summary>
        ''' Beside AttachFilter, this class adds Cancel and ProcessError as flags a handler can set.
        ''' </summary>
        Public AttachFilter As String
        Public Cancel As Boolean
        Public ProcessError As Boolean
    End Class

    Public Class OnBeforeVBAEngineCompileEventArgs
        ''' <summary>
        ''' This is a public field, so a handler can use the engine object it is given or replace
        ''' it.
        ''' </summary>
        Public Engine As VBAEngineBase
    End Class

    Public Event BeforeDeleteUser(ByVal sender As Object, ByVal e As DeleteUserEventArgs)
    Public Event AfterDeleteUser(ByVal sender As Object, ByVal e As DeleteUserEventArgs)
    Public Event BeforeDeleteUserGroup(ByVal sender As Object, ByVal e As DeleteUserGroupEventArgs)
    Public Event AfterDeleteUserGroup(ByVal sender As Object, ByVal e As DeleteUserGroupEventArgs)
    Public Event BeforeSaveUser(ByVal sender As Object, ByVal e As SaveUserEventArgs)
    Public Event AfterSaveUser(ByVal sender As Object, ByVal e As SaveUserEventArgs)
    Public Event BeforeSaveUserGroup(ByVal sender As Object, ByVal e As SaveUserGroupEventArgs)
    Public Event AfterSaveUserGroup(ByVal sender As Object, ByVal e As SaveUserGroupEventArgs)
    Public Event BeforeLogin(ByVal sender As Object, ByVal e As LoginEventArgs)
    Public Event AfterLogin(ByVal sender As Object, ByVal e As LoginEventArgs)
    Public Event ConnectDBError(ByVal sender As Object, ByVal e As ConnectDBErrorEventArgs)
    ''' <summary>
    ''' This event carries no data, so its helper builds a plain EventArgs itself.
    ''' </summary>
    Public Event AfterRegisterClient(ByVal sender As Object, ByVal e As EventArgs)
    Friend Sub _AfterRegisterClient()
        RaiseEvent AfterRegisterClient(Me, New EventArgs)
    End Sub
    Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    ''' <summary>
    ''' Each underscore helper forwards an argument object the caller created and passes Me as
    ''' sender. Keeping that object lets the caller see what handlers changed.
    ''' </summary>
    Friend Sub _BeforeDeleteUser(ByVal e As DeleteUserEventArgs)
        RaiseEvent BeforeDeleteUser(Me, e)
    End Sub
    Friend Sub _AfterDeleteUser(ByVal e As DeleteUserEventArgs)
        RaiseEvent AfterDeleteUser(Me, e)
    End Sub
    Friend Sub _BeforeDeleteUserGroup(ByVal e As DeleteUserGroupEventArgs)
        RaiseEvent BeforeDeleteUserGroup(Me, e)
    End Sub
    Friend Sub _AfterDeleteUserGroup(ByVal e As DeleteUserGroupEventArgs)
        RaiseEvent AfterDeleteUserGroup(Me, e)
    End Sub
    Friend Sub _BeforeSaveUser(ByVal e As SaveUserEventArgs)
        RaiseEvent BeforeSaveUser(Me, e)
    End Sub
    Friend Sub _AfterSaveUser(ByVal e As SaveUserEventArgs)
        RaiseEvent AfterSaveUser(Me, e)
    End Sub
    Friend Sub _BeforeSaveUserGroup(ByVal e As SaveUserGroupEventArgs)
        RaiseEvent BeforeSaveUserGroup(Me, e)
    End Sub
    Friend Sub _AfterSaveUserGroup(ByVal e As SaveUserGroupEventArgs)
        RaiseEvent AfterSaveUserGroup(Me, e)
    End Sub
    Friend Sub _BeforeLogin(ByVal e As LoginEventArgs)
        RaiseEvent BeforeLogin(Me, e)
    End Sub
    Friend Sub _AfterLogin(ByVal e As LoginEventArgs)
        RaiseEvent AfterLogin(Me, e)
    End Sub
    Friend Sub _OnAboutClick(ByVal e As CommandClickEventArgs)
        RaiseEvent OnAboutClick(Me, e)
    End Sub
    Friend Sub _OnHelpClick(ByVal e As CommandClickEventArgs)
        RaiseEvent OnHelpClick(Me, e)
    End Sub

    Public Event BeforeCreateAccountDB(ByVal sender As Object, ByVal e As BeforeCreateAccountDBEventArgs)
    Public Event AfterCreateAccountDB(ByVal sender As Object, ByVal e As AfterCreateAccountDBEventArgs)
    ''' <summary>
    ''' OnAfterCreateAccountDB and AfterCreateAccountDB share one argument type but are separate
    ''' events raised by separate helpers, so a handler attached to one is not called for the other.
    ''' </summary>
    Public Event OnAfterCreateAccountDB(ByVal sender As Object, ByVal e As AfterCreateAccountDBEventArgs)
    Friend Sub _OnAfterCreateAccountDB(ByVal e As AfterCreateAccountDBEventArgs)
        RaiseEvent OnAfterCreateAccountDB(Me, e)
    End Sub

    Friend Sub _BeforeCreateAccountDB(ByVal e As BeforeCreateAccountDBEventArgs)
        RaiseEvent BeforeCreateAccountDB(Me, e)
    End Sub
    Friend Sub _AfterCreateAccountDB(ByVal e As AfterCreateAccountDBEventArgs)
        RaiseEvent AfterCreateAccountDB(Me, e)
    End Sub

    Public Event SkinChanged(ByVal sender As Object, ByVal e As SkinChangedEventArgs)
    ''' <summary>
    ''' Unlike the underscore helpers, this builds the arguments itself, so handlers get the new
    ''' skin only through the read-only NewSkin. Clearing e afterwards only drops the local
    ''' reference.
    ''' </summary>
    Friend Sub RaiseEventSkinChanged(ByVal NewSkin As Easy.Win.EasyUser.Skin.Skin)
        Dim e As New SkinChangedEventArgs
        e.m_NewSkin = NewSkin
        RaiseEvent SkinChanged(Me, e)
        e = Nothing
    End Sub
    Public Event LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs)
    ''' <summary>
    ''' Follows the same pattern as RaiseEventSkinChanged, carrying the new language name.
    ''' </summary>
    Friend Sub RaiseEventLanguageChanged(ByVal NewLanguageName As String)
        Dim e As New LanguageChangedEventArgs
        e.m_NewLanguageName = NewLanguageName
        RaiseEvent LanguageChanged(Me, e)
        e = Nothing
    End Sub
    Friend Sub _ConnectDBError(ByVal e As ConnectDBErrorEventArgs)
        RaiseEvent ConnectDBError(Me, e)
    End Sub

    Public Event OnCopyDataToHistoryAccountDB(ByVal sender As Object, ByVal e As OnCopyDataToHistoryAccountDBEventArgs)
    Friend Sub _OnCopyDataToHistoryAccountDB(ByVal e As OnCopyDataToHistoryAccountDBEventArgs)
        RaiseEvent OnCopyDataToHistoryAccountDB(Me, e)
    End Sub

    Public Event OnDeleteWorkAccountDB(ByVal sender As Object, ByVal e As OnDeleteWorkAccountDBEventArgs)
    Friend Sub _OnDeleteWorkAccountDB(ByVal e As OnDeleteWorkAccountDBEventArgs)
        RaiseEvent OnDeleteWorkAccountDB(Me, e)
    End Sub

    Public Event OnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As OnBeforeVBAEngineCompileEventArgs)
    ''' <summary>
    ''' The helper name lacks the On prefix of the event it raises, so search for
    ''' OnBeforeVBAEngineCompile when wiring handlers.
    ''' </summary>
    Friend Sub _BeforeVBAEngineCompile(ByVal e As OnBeforeVBAEngineCompileEventArgs)
        RaiseEvent OnBeforeVBAEngineCompile(Me, e)
    End Sub

End Class
