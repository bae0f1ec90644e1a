''' <summary>
''' The main window that Sub Main opens after login: the program's menu tree (EasyMenu's MainMenu control, whose
''' commands reach ModMain.MenuEvent_CommandClick), the navigation panel (frmNvg) as an MDI child, and a status
''' bar whose panels the libraries write. The forms EasyBase, MiriBex and EasyReport open become its MDI children.
''' The 系统 and 帮助 menus hold EasyUser's commands for a main window (skins, languages, lock, registration, update)
''' and EasyMenu's navigation cache.
''' </summary>
Public Class frmMain

    Private m_Nvg As frmNvg
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        EasyBase.MdiParent = Me
        MiriBex.MdiParent = Me
        EasyReport.MdiParent = Me
        EasyBase.StatusBarStatePanel = Me.stbState
        MiriBex.StatusBarStatePanel = Me.stbState
        MiriBex.StatusBarHelpPanel = Me.stbHelp
        EasyReport.StatusBarStatePanel = Me.stbState
        EasyReport.StatusBarHelpPanel = Me.stbHelp
        Me.MainMenu1.MainFormMenu = Me.C1MainMenu1
        Me.MainMenu1.MainFormToolBar = Me.C1ToolBar1
        Me.stbUser.Text = "操作员：" & EasyUser.GetLoginUserRealName
        Me.stbAccount.Text = EasyUser.AccountName
        Me.stbDate.Text = Format(EasyUser.GetServerDate, "yyyy-MM-dd")
        ' The skin and language kept from the last choice; the menu tree, loaded after this, shows them.
        EasyUser.LoadSkin()
        EasyUser.LoadSkinsMenu(Me.cmdSkinMenu)
        EasyUser.LoadLanguagesMenu(Me.cmdLanguageMenu)
        NewNavigation()
    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ShowNavigation()
    End Sub

    ''' <summary>The navigation window, linked both ways with the menu tree.</summary>
    Private Sub NewNavigation()
        If m_Nvg IsNot Nothing Then m_Nvg.NavigationPanel1.MainMenu = Nothing
        m_Nvg = New frmNvg
        m_Nvg.MdiParent = Me
        m_Nvg.NavigationPanel1.MainMenu = Me.MainMenu1
        Me.MainMenu1.NavigationPanel = m_Nvg.NavigationPanel1
    End Sub

    ''' <summary>
    ''' Shows the navigation window, made again if it was closed. It fills the MDI area as a normal window: under
    ''' Mono a window opened while another MDI child is maximized is not drawn.
    ''' </summary>
    Private Sub ShowNavigation()
        If m_Nvg Is Nothing OrElse m_Nvg.IsDisposed Then NewNavigation()
        If Not m_Nvg.Visible Then
            m_Nvg.Show()
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is MdiClient Then m_Nvg.Bounds = ctl.ClientRectangle
            Next
        End If
        m_Nvg.Activate()
    End Sub

    Private Sub MainMenu1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainMenu1.VisibleChanged
        ' The tree can hide itself (its own close button, or a saved setting).
        Me.Splitter1.Visible = Me.MainMenu1.Visible
    End Sub

    Private Sub cmdOption_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOption.Click
        ShowNavigation()
        EasyMenu.ShowOption(m_Nvg.NavigationPanel1)
    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdNavigation_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNavigation.Click
        ShowNavigation()
    End Sub

    Private Sub cmdShowMenu_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowMenu.Click
        Me.MainMenu1.Visible = Not Me.MainMenu1.Visible
    End Sub

    Private Sub cmdCascade_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCascade.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub cmdTileHorizontal_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTileHorizontal.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub cmdTileVertical_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTileVertical.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub cmdCloseAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCloseAll.Click
        ' The navigation window stays; each other window may refuse to close (unsaved data).
        For Each frm As Form In Me.MdiChildren
            If frm IsNot m_Nvg Then frm.Close()
        Next
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        OpenHelp()
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        EasyUser.SetSkin(Me, e.NewSkin)
    End Sub

    Private Sub cmdNvgSaveSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNvgSaveSet.Click
        EasyMenu.NavigationSaveSet()
    End Sub

    Private Sub cmdReDownloadNvg_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdReDownloadNvg.Click
        EasyMenu.ReDownloadNvgMenu()
    End Sub

    Private Sub cmdLockSystem_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLockSystem.Click
        EasyUser.LockSystem()
    End Sub

    Private Sub cmdRegister_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRegister.Click
        EasyUser.Register()
    End Sub

    Private Sub cmdUpdateOnLine_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUpdateOnLine.Click
        EasyUser.UpdateOnLine()
    End Sub

    Private Sub cmdUpdateModeSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUpdateModeSet.Click
        EasyUser.UpdateModeSet()
    End Sub

    Private Sub cmdAbout_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        Dim fmAbout As New frmAbout
        fmAbout.ShowDialog()
        fmAbout.Dispose()
    End Sub
End Class
