' Builds and restyles the main menu control from per-user settings that are stored locally under
' keys made of a fixed prefix plus UserID. MainMenu_Load reads the settings, builds the tree,
' restores the last selection and only then sets m_Loaded, which lets later visibility changes be
' written back. The options dialog re-runs ReadSetting, and the skin/language handlers re-apply
' colours, images and captions at runtime. The MDI tab control lives in the module-level
' ModMainMenu, so every menu instance and every command control shares the same window-hosting
' choice.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Assigned in MainMenu_Load only when a skin exists; until then the LanguageChanged and
    ''' SkinChanged handlers below never fire.
    ''' </summary>
    Private WithEvents SkinEvent As Easy.Win.EasyUser.EventHandler
    ''' <summary>
    ''' Runs on load and again after the options dialog closes with OK, so each step must be safe to
    ''' repeat; every read supplies a default for a user with no stored value.
    ''' </summary>
    Private Sub ReadSetting()
        Me.ActionStyle = CType(EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Action-" & Me.UserID, 1), EasyMenu.ActionStyleEnum)

        If MdiTabControl IsNot Nothing Then
            ' The default is 1. The value is written to module-level ModMainMenu so
            ' MenuCommandAction sees the same layout when it picks a parent for new windows.
            ModMainMenu.WindowsLayoutStyle = CType(EasyUser.ReadLocalValue("EasyMainMenu-WinLayoutStyle-" & Me.UserID, 1), EasyMenu.WindowsLayoutStyleEnum)
            ' In tab-page layout the three modules get the tab control as their MDI parent,
            ' otherwise the parent is cleared; the tab strip is toggled only when HideTabWhenSDI
            ' is set.
            If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.OptionTabPage Then
                ModMainMenu.EasyBase.MdiParent = MdiTabControl
                ModMainMenu.MiriBex.MdiParent = MdiTabControl
                ModMainMenu.EasyReport.MdiParent = MdiTabControl

                If MdiTabControl.HideTabWhenSDI Then
                    MdiTabControl.TabVisible = True
                End If
            Else
                ModMainMenu.EasyBase.MdiParent = Nothing
                ModMainMenu.MiriBex.MdiParent = Nothing
                ModMainMenu.EasyReport.MdiParent = Nothing

                If MdiTabControl.HideTabWhenSDI Then
                    MdiTabControl.TabVisible = False
                End If
            End If
        End If

        Dim s As String
        ' The font is stored as a FontConverter string; an empty value keeps whatever font the
        ' tree already has.
        s = EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Font-" & Me.UserID, "")
        If s <> "" Then
            Dim ff As System.Drawing.FontConverter = New System.Drawing.FontConverter()
            Me.TreeView1.Font = CType(ff.ConvertFromString(s), System.Drawing.Font)
            ff = Nothing
        End If

        ' Only 2 hides the menu; 0 and 1 do nothing, so this step never makes a hidden menu
        ' visible again. Val turns a non-numeric stored value into 0.
        Select Case CInt(Val(EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Hide-" & Me.UserID, 0)))
            Case 0
            Case 1
            Case 2
                Me.Visible = False
        End Select

        If Me.m_NavigationPanel IsNot Nothing Then
            ' A stored "0", which is also the default, gives List view; any other value gives
            ' Tile.
            Me.m_NavigationPanel.lvwCorrelative.View = IIf(EasyUser.ReadLocalValue("EasyMainMenu_Lvw-View" & Me.UserID, 0) = "0", View.List, View.Tile)
        End If
    End Sub
    Private Sub cmdOption_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOption.Click
        Dim Dlg As frmOption
        Dlg = New frmOption
        ' The icon options only affect the navigation panel's list view, so the group is hidden
        ' when no panel is attached.
        Dlg.grpIcon.Visible = (Me.m_NavigationPanel IsNot Nothing)
        ' Settings are re-read and OptionChanged raised only on OK; the dialog is disposed on
        ' either result.
        If Dlg.ShowDialog = DialogResult.OK Then
            Me.ReadSetting()
            RaiseEvent OptionChanged(Me, New EventArgs)
        End If
        Dlg.Dispose()
        Dlg = Nothing
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Visible = False
    End Sub
    Private Sub MainMenu_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Stores 2 when hidden and 0 when shown, matching the values ReadSetting checks. The
        ' m_Loaded guard skips changes made before Load has read the settings, and UserID must be
        ' positive for anything to be written.
        If Me.UserID > 0 AndAlso Me.m_Loaded Then
            EasyUser.SaveLocalValue("EasyMainMenu-Tvw-Hide-" & Me.UserID, IIf(Me.Visible = False, 2, 0))
        End If
    End Sub
    Private Sub MainMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a connection the tree is not built and m_Loaded stays false, so visibility
        ' changes are never saved.
        If ModMainMenu.Cnn IsNot Nothing Then
            Me.ReadSetting()
            Me.AddRoot()
            Me.LoadSelected()
            Me.m_Loaded = True
        End If
        If EasyUser.Skin IsNot Nothing Then
            Me.ToolbarBackColor = EasyUser.Skin.CommandBackColor
            Me.C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
            Me.BackColor = EasyUser.Skin.ContainerBackColor
            Me.lblTop.Image = EasyUser.Skin.MainForm_MenuButtonImage
            Me.LeftBar.Image = EasyUser.Skin.MainForm_MenuLeftBar
            Me.TreeView1.BorderStyle = EasyUser.Skin.ControlBorderStyle
            ' Attaching the shared handler through the WithEvents field is what connects the skin
            ' and language handlers below.
            Me.SkinEvent = EasyUser.EventHandler
        End If
        ' Under the default language the captions set in the designer stay as they are.
        If Not EasyUser.IsDefaultLanguage Then
            Me.cmdOption.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.ToolBar.cmdOption", "选项")
            Me.cmdRefresh.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.ToolBar.cmdRefresh", "刷新")
            Me.cmdClose.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.ToolBar.cmdClose", "关闭")
        End If
    End Sub
    Public Sub SetSelectedNode()
        Me.LoadSelected()
    End Sub
    Private Sub SkinEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles SkinEvent.LanguageChanged
        ' The menu is rebuilt first so node texts follow the new language, then the toolbar
        ' captions use the same keys and defaults as MainMenu_Load.
        Me.RefreshMenu()

        Me.cmdOption.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.ToolBar.cmdOption", "选项")
        Me.cmdRefresh.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.ToolBar.cmdRefresh", "刷新")
        Me.cmdClose.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.ToolBar.cmdClose", "关闭")
    End Sub
    Private Sub SkinEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles SkinEvent.SkinChanged
        ' Same assignments as MainMenu_Load, taken from the event's new skin; the BackColor change
        ' also recolours the tree through MainMenu_BackColorChanged.
        Me.ToolbarBackColor = e.NewSkin.CommandBackColor
        Me.C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel
        Me.BackColor = e.NewSkin.ContainerBackColor
        Me.lblTop.Image = e.NewSkin.MainForm_MenuButtonImage
        Me.LeftBar.Image = e.NewSkin.MainForm_MenuLeftBar
        Me.TreeView1.BorderStyle = e.NewSkin.ControlBorderStyle
    End Sub
    Private Sub MainMenu_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        Me.TreeView1.BackColor = Me.BackColor
    End Sub
    ''' <summary>
    ''' The getter reports only the panel colour; the setter keeps the panel, toolbar and context
    ''' menu in step.
    ''' </summary>
    Public Property ToolbarBackColor() As Color
        Get
            Return Me.pnlToolbar.BackColor
        End Get
        Set(ByVal Value As Color)
            Me.pnlToolbar.BackColor = Value
            Me.C1ToolBar1.BackColor = Value
            Me.C1ContextMenu1.BackColor = Value
        End Set
    End Property
    Public Property LeftMenuButtonImage() As Image
        Get
            Return Me.lblTop.Image
        End Get
        Set(ByVal Value As Image)
            Me.lblTop.Image = Value
        End Set
    End Property
    Public Property LeftBarImage() As Image
        Get
            Return Me.LeftBar.Image
        End Get
        Set(ByVal Value As Image)
            Me.LeftBar.Image = Value
        End Set
    End Property
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' An empty Tag marks an ordinary selection, whose full path is saved for LoadSelected to
        ' restore; a non-empty Tag skips one save and is then cleared. AfterSelect is raised in
        ' both cases.
        If TreeView1.Tag = "" Then
            EasyUser.SaveLocalValue("EasyMainMenu-Tvw-Selected-" & Me.UserID, Me.TreeView1.SelectedNode.FullPath)
        Else
            TreeView1.Tag = ""
        End If
        RaiseEvent AfterSelect(Me, e)
    End Sub
    ''' <summary>
    ''' Shadows the base Enabled: it switches only the toolbar and the tree, and the getter reads
    ''' the tree's state.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Overloads Property Enabled() As Boolean
        Get
            Return Me.TreeView1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.C1ToolBar1.Enabled = Value
            Me.TreeView1.Enabled = Value
        End Set
    End Property
    Public ReadOnly Property TreeView() As TreeView
        Get
            Return Me.TreeView1
        End Get
    End Property
    Public Property NavigationPanel() As NavigationPanel
        Get
            Return Me.m_NavigationPanel
        End Get
        Set(ByVal Value As NavigationPanel)
            Me.m_NavigationPanel = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by module-level ModMainMenu.MdiTabControl, so one value is shared by all menu
    ''' instances and by MenuCommandAction; it is typed Object and assigned to MdiParent as is.
    ''' </summary>
    Public Property MdiTabControl() As Object
        Get
            Return ModMainMenu.MdiTabControl
        End Get
        Set(ByVal Value As Object)
            ModMainMenu.MdiTabControl = Value
        End Set
    End Property
    Public Delegate Sub AfterSelectEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Delegate Sub AutoHideChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub OptionChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
End Class
