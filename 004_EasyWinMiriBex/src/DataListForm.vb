Imports C1.Win.C1Command

''' <summary>
''' What the list windows of bills (BillListForm) and of custom data (CustomDataListForm) share: the
''' data name above the grid, the menu, toolbar and status bar, the query the grid shows (its
''' Where, Group By, Having and Order By parts kept apart, so a search can add its conditions), and
''' the list commands: search (F3), refresh (F5), locate, filter row, grid settings, preview, print,
''' export and exit. A derived list adds its own commands and says how a search is done.
''' </summary>
Public Class DataListForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the form's components and is disposed with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1CommandHolder1 As C1CommandHolder
    Friend WithEvents C1MainMenu1 As C1MainMenu
    Friend WithEvents C1ToolBar1 As C1ToolBar
    Friend WithEvents lblDataName As System.Windows.Forms.Label
    Friend WithEvents Grid As EasyGrid
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbFilterMsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbClientName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbAccountName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbUserName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdFileMenu As C1CommandMenu
    Friend WithEvents cmdEditMenu As C1CommandMenu
    Friend WithEvents cmdViewMenu As C1CommandMenu
    Friend WithEvents cmdHelpMenu As C1CommandMenu
    Friend WithEvents cmdPreview As C1Command
    Friend WithEvents cmdPrint As C1Command
    Friend WithEvents cmdExport As C1Command
    Friend WithEvents cmdExit As C1Command
    Friend WithEvents cmdSearch As C1Command
    Friend WithEvents cmdRefresh As C1Command
    Friend WithEvents cmdLocate As C1Command
    Friend WithEvents cmdFilterRow As C1Command
    Friend WithEvents cmdGridSet As C1Command
    Friend WithEvents cmdHelp As C1Command

    ''' <summary>
    ''' The list's query without its Group By, Having and Order By parts; WithSQLWhere tells whether
    ''' it already has a Where.
    ''' </summary>
    Public SourceString As String
    ''' <summary>
    ''' Group By, Having and Order By parts are appended to the query as they are, so each must
    ''' carry its own keyword and leading space, such as " Order By FDate".
    ''' </summary>
    Public GroupByString As String
    Public HavingString As String
    Public OrderByString As String
    ''' <summary>
    ''' Decides whether a search's conditions are joined to SourceString with And or start a new
    ''' Where.
    ''' </summary>
    Public WithSQLWhere As Boolean
    ''' <summary>
    ''' Together with QueryType, names the key settings are kept under and the query the locate
    ''' dialog uses.
    ''' </summary>
    Public QueryID As String
    Public QueryType As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' A command of the holder; derived lists add theirs the same way.
    ''' </summary>
    Protected Function NewCommand(ByVal Name As String, ByVal Text As String, Optional ByVal Shortcut As Shortcut = Shortcut.None) As C1Command
        ' Each command goes into the holder, so its clicks reach the holder's CommandClick
        ' handler.
        Dim c As New C1Command
        c.Name = Name
        c.Text = Text
        If Shortcut <> Shortcut.None Then c.Shortcut = Shortcut
        C1CommandHolder1.Commands.Add(c)
        Return c
    End Function

    ''' <summary>
    ''' Items are inserted one after another from Index and Nothing entries are skipped without
    ''' using a place: Index 2 with a, Nothing, b puts a at 2 and b at 3.
    ''' </summary>
    Protected Sub AddLinks(ByVal Menu As C1CommandMenu, ByVal Index As Integer, ByVal ParamArray Items() As C1Command)
        For Each c As C1Command In Items
            If c Is Nothing Then Continue For
            Menu.CommandLinks.Insert(Index, New C1CommandLink(c))
            Index += 1
        Next
    End Sub

    ''' <summary>
    ''' Toolbar buttons show text only; unlike AddLinks, no Nothing entry is skipped.
    ''' </summary>
    Protected Sub AddButtons(ByVal Index As Integer, ByVal ParamArray Items() As C1Command)
        For Each c As C1Command In Items
            Dim l As New C1CommandLink(c)
            l.ButtonLook = ButtonLookFlags.Text
            C1ToolBar1.CommandLinks.Insert(Index, l)
            Index += 1
        Next
    End Sub

    ''' <summary>
    ''' The menu is added to the holder before its links, so its commands appear in the order given.
    ''' </summary>
    Private Function NewMenu(ByVal Name As String, ByVal Text As String, ByVal ParamArray Items() As C1Command) As C1CommandMenu
        Dim m As New C1CommandMenu
        m.Name = Name
        m.Text = Text
        C1CommandHolder1.Commands.Add(m)
        AddLinks(m, 0, Items)
        Return m
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1CommandHolder
        Me.C1MainMenu1 = New C1MainMenu
        Me.C1ToolBar1 = New C1ToolBar
        Me.lblDataName = New System.Windows.Forms.Label
        Me.Grid = New EasyGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbFilterMsg = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbAccountName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbUserName = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()

        Me.cmdPreview = NewCommand("cmdPreview", "打印预览(&V)")
        Me.cmdPrint = NewCommand("cmdPrint", "打印(&P)", Shortcut.CtrlP)
        Me.cmdExport = NewCommand("cmdExport", "导出(&O)...")
        Me.cmdExit = NewCommand("cmdExit", "退出(&X)")
        Me.cmdSearch = NewCommand("cmdSearch", "查询(&F)...", Shortcut.F3)
        Me.cmdRefresh = NewCommand("cmdRefresh", "刷新(&R)", Shortcut.F5)
        Me.cmdLocate = NewCommand("cmdLocate", "定位(&L)...", Shortcut.CtrlF)
        Me.cmdFilterRow = NewCommand("cmdFilterRow", "过滤行")
        Me.cmdGridSet = NewCommand("cmdGridSet", "表格设置(&G)...")
        Me.cmdHelp = NewCommand("cmdHelp", "帮助(&H)", Shortcut.F1)
        Me.cmdFileMenu = NewMenu("cmdFileMenu", "文件(&F)", cmdPreview, cmdPrint, cmdExport, cmdExit)
        Me.cmdEditMenu = NewMenu("cmdEditMenu", "编辑(&E)")
        Me.cmdViewMenu = NewMenu("cmdViewMenu", "查看(&V)", cmdSearch, cmdRefresh, cmdLocate, cmdFilterRow, cmdGridSet)
        Me.cmdHelpMenu = NewMenu("cmdHelpMenu", "帮助(&H)", cmdHelp)
        Me.cmdFileMenu.CommandLinks(3).Delimiter = True

        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1CommandLink() {New C1CommandLink(cmdFileMenu), New C1CommandLink(cmdEditMenu), New C1CommandLink(cmdViewMenu), New C1CommandLink(cmdHelpMenu)})
        Me.C1MainMenu1.Dock = DockStyle.Top
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.Dock = DockStyle.Top
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        AddButtons(0, cmdSearch, cmdRefresh, cmdLocate, cmdPreview, cmdPrint, cmdGridSet, cmdExit)
        Me.C1CommandHolder1.Owner = Me

        Me.lblDataName.Dock = DockStyle.Top
        Me.lblDataName.Height = 28
        Me.lblDataName.Font = New Font(SystemFonts.DefaultFont.FontFamily, 12.0!, FontStyle.Bold)
        Me.lblDataName.TextAlign = ContentAlignment.MiddleCenter
        Me.lblDataName.Name = "lblDataName"

        Me.Grid.Dock = DockStyle.Fill
        Me.Grid.Name = "Grid"
        Me.Grid.AllowEditing = False
        Me.Grid.TabIndex = 0

        Me.stbState.Name = "stbState"
        Me.stbState.Text = "就绪"
        Me.stbFilterMsg.Name = "stbFilterMsg"
        Me.stbFilterMsg.Spring = True
        Me.stbFilterMsg.TextAlign = ContentAlignment.MiddleLeft
        Me.stbClientName.Name = "stbClientName"
        Me.stbAccountName.Name = "stbAccountName"
        Me.stbUserName.Name = "stbUserName"
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {stbState, stbFilterMsg, stbClientName, stbAccountName, stbUserName})
        Me.StatusStrip1.Name = "StatusStrip1"

        Me.AutoScaleMode = AutoScaleMode.None
        Me.ClientSize = New Size(800, 520)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.lblDataName)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.C1MainMenu1
        Me.StartPosition = FormStartPosition.CenterScreen
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

#Region "由派生列表决定"
    ''' <summary>
    ''' The key the grid's settings and the window's size are kept under.
    ''' </summary>
    Protected Overridable ReadOnly Property SettingKey() As String
        Get
            ' With QueryType 1 and QueryID "Q1" the key is "MiriBex-1-Q1-DataList"; the window
            ' state is kept under the same key with "WindowState" appended.
            Return "MiriBex-" & QueryType & "-" & QueryID & "-DataList"
        End Get
    End Property

    ''' <summary>
    ''' Asks for the conditions of the list (F3) and shows the data they select.
    ''' </summary>
    Protected Overridable Sub DoSearch()
    End Sub

    ''' <summary>
    ''' Lets the derived list handle a command first; True means it did the command.
    ''' </summary>
    Protected Overridable Function CommandHandled(ByVal Command As C1Command) As Boolean
        ' By default no command is handled by the derived list, and the shared handling runs for
        ' every command.
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Shows the data of Where (and Having, and Order By when given) and how many rows came back.
    ''' </summary>
    Friend Sub ShowData(ByVal Where As String, ByVal Having As String, ByVal OrderBy As String, ByVal Depiction As String)
        ' With SourceString "Select * From T Where FX=1", WithSQLWhere True, Where "FY=2", no
        ' Group By or Having, an empty OrderBy and OrderByString " Order By FZ", the query is
        ' "Select * From T Where FX=1 And (FY=2) Order By FZ".
        Dim Sql As String = SourceString
        If Trim(Where & "") <> "" Then Sql &= IIf(WithSQLWhere, " And ", " Where ") & "(" & Where & ")"
        Sql &= GroupByString & HavingString
        ' A search's Having starts a Having clause when the list has none, else is joined to it
        ' with And; it follows GroupByString, so it must not come before that part.
        If Trim(Having & "") <> "" Then Sql &= IIf(Trim(HavingString & "") = "", " Having ", " And ") & "(" & Having & ")"
        ' An order given by the search replaces the list's own Order By instead of adding to it.
        If Trim(OrderBy & "") <> "" Then
            Sql &= " Order By " & OrderBy
        Else
            Sql &= OrderByString
        End If
        Grid.SourceString = Sql
        stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String5", "正在读取数据...")
        ' Repaints the strip so the reading text shows while Retrieve runs.
        StatusStrip1.Refresh()
        Grid.Connection = CnnAccount
        Grid.Retrieve()
        ' An empty depiction shows the text for the whole range.
        stbFilterMsg.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围:") & IIf(Depiction & "" = "", EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部"), Depiction)
        ShowRowCount()
    End Sub

    Friend Sub ShowRowCount()
        stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & Grid.Rows.Count & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")
    End Sub

    Private Sub DataListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If EasyUser.Skin IsNot Nothing Then
            EasyUser.SetSkin(Me)
            C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
        End If
        stbUserName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName()
        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
        stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        ' The grid settings menu is built from the settings kept under SettingKey.
        EasyUser.LoadGridSettingMenu(cmdGridSet, Grid, SettingKey)
    End Sub

    Private Sub DataListForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a top-level window saves its size and state; an embedded list keeps none.
        If Not Me.TopLevel Then Exit Sub
        If Me.WindowState = FormWindowState.Normal AndAlso Me.FormBorderStyle = FormBorderStyle.Sizable Then
            EasyUser.SaveLocalValue(SettingKey, Me.Width & "," & Me.Height)
        End If
        ' A minimized window is stored as Normal, so the next window does not open minimized.
        EasyUser.SaveLocalValue(SettingKey & "WindowState", CInt(IIf(Me.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Me.WindowState)))
    End Sub

    ''' <summary>
    ''' Keeps the row count right after any retrieval of the grid, including ones the list did not
    ''' start.
    ''' </summary>
    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RetrieveEnd
        ShowRowCount()
    End Sub

    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        If TypeOf e.Command Is C1CommandMenu Then Exit Sub
        ' The derived list sees every command first; the names below are matched case-sensitively.
        If CommandHandled(e.Command) Then Exit Sub
        Select Case e.Command.Name
            Case "cmdSearch"
                DoSearch()
            Case "cmdRefresh"
                ' Refresh does nothing while the grid's SourceString is empty, such as before the
                ' first search.
                If Grid.SourceString <> "" Then
                    Grid.RefreshData()
                    ShowRowCount()
                End If
            Case "cmdLocate"
                Dim f As New frmPointFind
                f.QueryType = QueryType
                f.QueryID = QueryID
                f.Grid = Grid
                f.ShowDialog()
                f.Dispose()
            Case "cmdFilterRow"
                ' The command's pressed state and the grid's filter row are kept the same.
                cmdFilterRow.Pressed = Not cmdFilterRow.Pressed
                Grid.ShowFilterRow = cmdFilterRow.Pressed
            Case "cmdGridSet"
                EasyUser.GridSet(Grid, SettingKey, True, True, True, True)
            Case "cmdPreview"
                EasyPrint.Preview(SettingKey, Grid, Me.Text, stbFilterMsg.Text, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case "cmdPrint"
                EasyPrint.Print(SettingKey, Grid, Me.Text, stbFilterMsg.Text, Nothing, Nothing, Nothing, Nothing, Nothing, True)
            Case "cmdExport"
                EasyPrint.ExportData(Me.Text, stbFilterMsg.Text, Grid)
            Case "cmdHelp"
                EasyUser.Help(Me, "MiriBex", Me.Name, Me.Text)
            Case "cmdExit"
                Me.Close()
        End Select
    End Sub

End Class
