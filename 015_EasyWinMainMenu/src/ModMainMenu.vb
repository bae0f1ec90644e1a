' Shared state and helpers for the main menu: one database connection, the user, base-data, bill,
' report and flow components, a DPI scale factor, and references to the menu, toolbar and tab
' container. The helpers clear cached local navigation tables, open items by project type, show
' the report manager, and place forms either as separate windows or as tab pages, depending on the
' layout style.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.FC
Imports Easy.Win.DB

Module ModMainMenu
    Public Cnn As EasyDBConnection '数据库连接器
    Public AppPath As String = Application.StartupPath() '应用程序所在路径
    Public EasyUser As New Win.EasyUser.EasyUser '用户
    Public EasyBase As New Win.EasyBase.EasyBase '基础字典
    Public MiriBex As New Win.MiriBex.MiriBex '单据
    Public EasyReport As New Win.EasyReport.EasyReport '报表
    Public EasyFc As New EasyFC '流程定制器

    Public UserID As Integer

    Public IEventHandler As New EventHandler
    ''' <summary>
    ''' A missing registry key makes the value Nothing, which converts to 0.
    ''' </summary>
    Private dpi As Integer = CType(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Control Panel\Desktop\WindowMetrics")?.GetValue("AppliedDPI"), Integer)
    ''' <summary>
    ''' Scale factor is never below 1; for example 144 DPI gives 144 / 96 = 1.5.
    ''' </summary>
    Public rt = IIf(dpi > 96, dpi, 96) / 96

    Public MainMenu As C1.Win.C1Command.C1MainMenu
    Public ToolBar As C1.Win.C1Command.C1ToolBar
    Public MdiTabControl As Object
    Public WindowsLayoutStyle As EasyMenu.WindowsLayoutStyleEnum
    Public IsRefreshMenu As Boolean
    ''' <summary>
    ''' 删除本地导航菜单表，以便重新下载
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReDownloadNvgMenu()
        Dim localCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(localCnn) Then
            ' All three tables are dropped only when the first one exists.
            If localCnn.TableExists("t_menu_nvg_layer") Then
                localCnn.Execute("drop table t_menu_nvg_layer")
                localCnn.Execute("drop table t_menu_nvg_layer_ctl")
                localCnn.Execute("drop table t_menu_nvg_layer_correlative")
            End If
        End If
        ' The local connection is disposed whether or not the config connection succeeded.
        localCnn.Dispose()
        localCnn = Nothing
    End Sub
    ''' <summary>
    ''' 打开过滤器查询条件打开的表单
    ''' </summary>
    ''' <param name="Owner"></param>
    ''' <param name="ProjID">表单或报表或者单据的项目编码</param>
    ''' <remarks></remarks>
    Public Sub OpenFilterExpand(ByVal Owner As Object, ByVal ProjID As String)
        ' Single quotes are doubled so the ID stays inside the SQL literal.
        Dim QueryID As String = Cnn.GetSingleValue("Select FQueryID from t_filterexpand where FProjID='" & Replace(ProjID, "'", "''") & "'")
        ' The third character picks the type. For example, "AB3x" gives 3 and opens the base
        ' manager. A non-digit gives 0 and opens a report, and other digits do nothing.
        Dim iProjType As Double = Val(Mid(ProjID, 3, 1))
        If iProjType = 0 Then
            EasyReport.ShowReport(QueryID, ProjID, Win.EasyReport.FormShowConstants.Modaless, Win.EasyReport.RetrieveAfterOpenEnum.DoNothing)
        ElseIf iProjType = 3 Then
            ' The base table name comes from t_ItemClass, keyed by the query ID.
            EasyBase.BaseManager(Owner, Easy.Win.EasyBase.FormShowConstants.vbModeless, _
                                 Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(QueryID, "'", "''") & "'"), ProjID, Easy.Win.EasyBase.RetrieveAtOpenEnum.Retrieve)
        ElseIf iProjType = 4 Then
            MiriBex.BillList(Owner, Win.MiriBex.FormShowConstants.vbModeless, QueryID, ProjID, "列表")
        End If

    End Sub

    ''' <summary>
    ''' 我的报表管理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MyReportsMgr(ByVal UserID As Integer)
        Dim frm As New frmMyReportsMgr
        frm.UserID = UserID
        frm.ShowDialog()
        ' The dialog is disposed only after it closes.
        frm.Dispose()

        frm = Nothing

    End Sub

    Public Sub ShowForm(ByVal form As Form, Optional ByVal Modal As Win.EasyUser.FormShowConstants = Win.EasyUser.FormShowConstants.vbModeless, Optional ByVal Owner As Object = Nothing)
        ' Without a tab container, forms fall back to standalone windows.
        If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse MdiTabControl Is Nothing Then
            If Modal = Win.EasyUser.FormShowConstants.vbModal Then
                form.ShowDialog()
            Else
                form.Show(Owner)
            End If


        Else

            ' In tab mode, Modal and Owner are ignored.
            form.ShowInTaskbar = False
            MdiTabControl.TabPages.Add(form)

        End If


    End Sub
End Module
