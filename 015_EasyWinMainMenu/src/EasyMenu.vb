''' <summary>
''' Exposes the shared menu state and routines of ModMainMenu through an instance API. Its
''' properties read and write ModMainMenu members by type name, not fields of this object, so every
''' EasyMenu instance sees the same user, path, layout style and event sink. The dialog methods
''' create a form, show it modally and dispose it, while the other methods pass their work straight
''' to ModMainMenu. The EventHandler class below gives each public event a Friend raiser, so code in
''' this assembly fires the events and outside code only subscribes.
''' </summary>
Public Class EasyMenu

#Region "属性"
    Public Property Connection() As Easy.Win.EasyDBConnection
        Get
            Return Cnn
        End Get
        Set(ByVal value As Easy.Win.EasyDBConnection)
            Cnn = value
        End Set
    End Property

    Public Property UserID() As Integer
        Get
            Return ModMainMenu.UserID
        End Get
        Set(ByVal value As Integer)
            ModMainMenu.UserID = value
        End Set
    End Property

    Public Property AppPath() As String
        Get
            Return ModMainMenu.AppPath
        End Get
        Set(ByVal value As String)
            ModMainMenu.AppPath = value
        End Set
    End Property

    Public Property EventHandler() As EventHandler
        Get
            Return ModMainMenu.IEventHandler
        End Get
        Set(ByVal value As EventHandler)
            ModMainMenu.IEventHandler = value
        End Set
    End Property

#End Region


    Public Sub NavigationSaveSet()
        ' ShowDialog blocks until the dialog closes, so Dispose runs only after the user is done.
        ' A form shown modally is not disposed when it closes, which is why the explicit Dispose
        ' is needed.
        Dim frmNvgSaveSet As New frmNvgSaveSet
        frmNvgSaveSet.ShowDialog()
        frmNvgSaveSet.Dispose()
        frmNvgSaveSet = Nothing
    End Sub

    Public Sub ReDownloadNvgMenu()
        Call ModMainMenu.ReDownloadNvgMenu()
    End Sub

    ''' <summary>
    ''' The UserID parameter shadows the UserID property, so the argument is passed on, not the
    ''' shared ModMainMenu.UserID.
    ''' </summary>
    Public Sub MyReportsMgr(ByVal UserID As Integer)
        Call ModMainMenu.MyReportsMgr(UserID)
    End Sub


    ''' <summary>
    ''' 选项设置
    ''' </summary>
    ''' <param name="NavigationPanel"></param>
    ''' <remarks></remarks>
    Public Sub ShowOption(ByVal NavigationPanel As NavigationPanel)
        Dim frmOpt As New frmOption2
        ' The panel is assigned before ShowDialog, so the option form has it for the whole time it
        ' is open.
        frmOpt.nvg = NavigationPanel
        frmOpt.ShowDialog()
        frmOpt.Dispose()
        frmOpt = Nothing

    End Sub


    Public Property WindowsLayoutStyle() As WindowsLayoutStyleEnum
        Get
            Return ModMainMenu.WindowsLayoutStyle
        End Get
        Set(ByVal value As WindowsLayoutStyleEnum)
            ModMainMenu.WindowsLayoutStyle = value
        End Set
    End Property


    ''' <summary>
    ''' 自定义form->数据和用户权限的绑定
    ''' </summary>
    ''' <param name="form"></param>
    ''' <remarks></remarks>
    Public Sub ShowForm(ByVal form As Form, Optional ByVal Modal As Easy.Win.EasyUser.FormShowConstants = 0,
                        Optional ByVal Owner As Object = Nothing)
        ' Modal defaults to 0 and Owner to Nothing, and both are passed on unchanged.
        ModMainMenu.ShowForm(form, Modal, Owner)
    End Sub

    Public Enum ActionStyleEnum
        Click = 0

        ''' <summary>
        ''' 双击命令项或缩小为 Icon 的项时执行命令并且合上跳出窗体。
        ''' </summary>
        ''' <remarks></remarks>
        DblClick = 1
    End Enum

    Public Enum WindowsLayoutStyleEnum
        ''' <summary>
        ''' 多文档模式，以TabPage选项卡方式显示多个窗体
        ''' </summary>
        ''' <remarks></remarks>
        OptionTabPage = 0

        ''' <summary>
        ''' 多文档模式，新打开的文档默认窗体最大化，窗体排列同Outlook一样。
        ''' </summary>
        ''' <remarks></remarks>
        WindowsTask = 1
    End Enum

End Class


Public Class EventHandler
    Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    ''' <summary>
    ''' Friend, so only this assembly can raise CommandClick, although any caller can handle it.
    ''' </summary>
    Friend Sub _CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        RaiseEvent CommandClick(sender, e)
    End Sub

    Public Class CommandClickEventArgs
#Region "属性"
        ''' <summary>
        ''' Friend with a read-only property, so code in this assembly sets the name and outside
        ''' handlers can only read it.
        ''' </summary>
        Friend _CommandName As String
        Public ReadOnly Property CommandName() As String
            Get
                Return _CommandName
            End Get
        End Property
#End Region
    End Class

    ''' <summary>
    ''' 加载完菜单后触发
    ''' </summary>
    ''' <remarks></remarks>
    Public Event AfterLoadMenu(ByVal sender As Object, ByVal e As AfterLoadMenuEventArgs)
    Friend Sub _AfterLoadMenu(ByVal sender As Object, ByVal e As AfterLoadMenuEventArgs)
        RaiseEvent AfterLoadMenu(sender, e)
    End Sub
    Public Class AfterLoadMenuEventArgs
        Public TreeView As TreeView
    End Class

    ''' <summary>
    ''' 菜单显示用户自定义命令的事件
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnLoadUDFCommand(ByVal sender As Object, ByVal e As OnLoadUDFCommandEventArgs)
    Friend Sub _OnLoadUDFCommand(ByVal sender As Object, ByVal e As OnLoadUDFCommandEventArgs)
        ' The event is raised only when EasyUser.HiddenNotAbleData is true. Otherwise handlers
        ' never run, and Cancel keeps whatever value it had, which is False for a new args object.
        If Easy.Win.MainMenu.ModMainMenu.EasyUser.HiddenNotAbleData Then
            RaiseEvent OnLoadUDFCommand(sender, e)
        End If
    End Sub

    Public Class OnLoadUDFCommandEventArgs
#Region "属性"
        Friend m_CommandName As String
        ''' <summary>
        ''' Typed As Object although the backing field is a String.
        ''' </summary>
        Public ReadOnly Property CommandName() As Object
            Get
                Return m_CommandName
            End Get
        End Property

        Private m_Cancel As Boolean
        ''' <summary>
        ''' This is the only writable member. A handler sets it on the same args object, so the
        ''' raiser can read it after RaiseEvent returns.
        ''' </summary>
        Public Property Cancel() As Boolean
            Get
                Return m_Cancel
            End Get
            Set(ByVal value As Boolean)
                m_Cancel = value
            End Set
        End Property

#End Region
    End Class

    Public Event OnLoadNavigation(ByVal sender As Object, ByVal e As OnLoadNavigationEventArgs)
    Friend Sub _OnLoadNavigation(ByVal sender As Object, ByVal e As OnLoadNavigationEventArgs)
        RaiseEvent OnLoadNavigation(sender, e)
    End Sub
    Public Class OnLoadNavigationEventArgs
        ''' <summary>
        ''' Public fields, so a handler can fill them in for the raiser to read once the event
        ''' returns.
        ''' </summary>
        Public LayerID As String
        Public ShowForm As Form
    End Class

End Class
