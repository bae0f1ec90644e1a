' Builds the report window from the report's configuration rows and gets it ready for its first
' query. The load handler applies the skin and language, then restores per-report local
' preferences. It creates commands, menu links, context-menu links and toolbar buttons from
' t_r_command, then adds commands for related reports. Next it reads the t_r_main row to set up
' the left tree, grid options, titles, filter parameters and chart. Calls to
' ModMain.IEventHandler._BeforeLoad and _AfterLoad surround the grid-setting and column-visibility
' steps. Finally it joins the filter SQL and its description, and may start the first retrieval.
Imports System.IO
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Easy.Win.DB
Imports Easy.Win.FC
Imports Easy.Win.Input
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports Easy.Win.EasyPrint

Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

#Region "事件处理"
    ''' <summary>
    ''' Layout stays suspended until the ResumeLayout call further down, so all the visibility,
    ''' width and docking changes are applied together. The event-handler calls and the retrieval
    ''' run only after layout resumes.
    ''' </summary>
    Private Sub ReportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SuspendLayout()

        '皮肤
        If Not EasyUser.Skin Is Nothing Then
            ' The skin is applied only when EasyUser.Skin is set; otherwise the designer colours
            ' and border styles stay as they are.
            Me.BackColor = EasyUser.Skin.FormBackColor
            Me.C1CommandDock1.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1MainMenu1.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1ToolBar1.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
            Me.cmdFilterExpandMenu.BackColor = EasyUser.Skin.CommandBackColor
            Me.cmdGridSetMenu.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1ContextMenu1.BackColor = EasyUser.Skin.CommandBackColor
            Me.TreeView1.BackColor = EasyUser.Skin.ContainerBackColor
            Me.StatusStrip1.BackColor = EasyUser.Skin.CommandBackColor
            Me.TreeView1.BorderStyle = EasyUser.Skin.ControlBorderStyle
            Me.Grid.BorderStyle = EasyUser.Skin.ControlBorderStyle
            EasyUser.Skin.GridStyle.SetSkin(Me.Grid)
        End If

        '6-1.用户语言处理
        If EasyUser.IsDefaultLanguage = False Then
            ' The resource keys "Report.frmReport.Menu" and "Report.frmReport.ToolBar" name the
            ' text groups applied to the designer-made commands and toolbar. For the default
            ' language the designer text is kept.
            EasyUser.SetCommandLanguage("Report.frmReport.Menu", Me.C1CommandHolder1)
            EasyUser.SetToolBarLanguage("Report.frmReport.ToolBar", Me.C1ToolBar1)
        End If

        '6-2.状态栏处理
        Me.stbLoginUser.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName()
        Me.stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
        If EasyUser.AccountAction = True Then
            Me.stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        End If
        Me.stbAccountName.Visible = EasyUser.AccountAction

        Me.UserEvent = EasyUser.EventHandler
        Me.WhereEvent = EasyWhere.EventHandler
        ' Grid data comes through the account connection, while every configuration query in this
        ' method goes through ModMain.CnnMain.
        Me.Grid.Connection = ModMain.CnnAccount

        '6-3.菜单和工具栏处理
        '显示或隐藏
        Me.cmdShowTree.Pressed = IIf(EasyUser.ReadLocalValue("EasyReport-" + Me.ReportID + "-ShowTree", 1) = 1, True, False)
        Me.cmdShowToolbar.Checked = IIf(EasyUser.ReadLocalValue("EasyReport-" + Me.ReportID + "-ShowToolbar", 1) = 1, True, False)
        Me.cmdShowStatusBar.Checked = IIf(EasyUser.ReadLocalValue("EasyReport-" + Me.ReportID + "-ShowStatusBar", 1) = 1, True, False)
        ' The splitter width is restored per report, and the designer width is the fallback when
        ' nothing has been stored yet.
        Me.PanelBasic.Width = EasyUser.ReadLocalValue("EasyReport-" + Me.ReportID + "-PanelBasicWidth", Me.PanelBasic.Width)
        Me.C1CommandDock1.Visible = Me.cmdShowToolbar.Checked
        Me.StatusStrip1.Visible = Me.cmdShowStatusBar.Checked
        ' As an MDI child, the status bar is hidden whatever the stored preference says, and its
        ' menu item is hidden too so it cannot be switched back on.
        If Not (ModMain.MdiParent Is Nothing) Then
            '作为MDI子窗体的处理
            Me.StatusStrip1.Visible = False
            Me.cmdShowStatusBar.Visible = False
        End If

        '读取数据
        Me.Grid.SynLoadImage = True
        ' Single quotes are doubled so the report ID and language name can sit inside the SQL
        ' string literals built below. For example, a'b becomes a''b.
        Dim sqlReportID As String = Replace(Me.ReportID, "'", "''")
        Dim sqlLanguage As String = Replace(EasyUser.Language, "'", "''")
        '6-3.设置菜单和工具条
        Dim dt As DataTable
        ' The order by FMenuIndex then FIndex makes the menu inserts below run in ascending index
        ' order, which the clamped Insert calls depend on.
        If EasyUser.IsDefaultLanguage = True Then
            dt = ModMain.CnnMain.GetDataTable("Select * from t_r_command Where FReportID='" + sqlReportID + "' Order by FMenuIndex,FIndex")
        Else
            ' Each of the six left joins looks up one translated column in t_LanguageData. The key
            ' has the form 't_r_Command.<ReportID>.<FCommandName>.<column>', for example
            ' 't_r_Command.R1.cmdPrint.FMenuText', and is restricted to the current language.
            ' isnull falls back to the base-language column, so an _l column is empty only when
            ' the translation or the base text is empty.
            dt = ModMain.CnnMain.GetDataTable("Select a.*,isnull(l.FText,a.FCommandText) as FCommandText_l,isnull(l1.FText,a.FMenuText) as FMenuText_l,isnull(l2.FText,a.FButtonText) as FButtonText_l,isnull(l3.FText,a.FToolTipText) as FToolTipText_l,isnull(l4.FText,a.FContextMenuText) as FContextMenuText_l,isnull(l5.FText,a.FDisabledPrompt) as FDisabledPrompt_l from t_r_Command a left outer join t_LanguageData l on 't_r_Command." & sqlReportID & ".'+FCommandName+'.FCommandText'=l.FKey And l.FLanguageName='" & sqlLanguage & "' left outer join t_LanguageData l1 on 't_r_Command." & sqlReportID & ".'+FCommandName+'.FMenuText'=l1.FKey And l1.FLanguageName='" & sqlLanguage & "' left outer join t_LanguageData l2 on 't_r_Command." & sqlReportID & ".'+FCommandName+'.FButtonText'=l2.FKey And l2.FLanguageName='" & sqlLanguage & "' left outer join t_LanguageData l3 on 't_r_Command." & sqlReportID & ".'+FCommandName+'.FToolTipText'=l3.FKey And l3.FLanguageName='" & sqlLanguage & "' left outer join t_LanguageData l4 on 't_r_Command." & sqlReportID & ".'+FCommandName+'.FContextMenuText'=l4.FKey And l4.FLanguageName='" & sqlLanguage & "' left outer join t_LanguageData l5 on 't_r_Command." & sqlReportID & ".'+FCommandName+'.FDisabledPrompt'=l5.FKey And l5.FLanguageName='" & sqlLanguage & "' Where a.FReportID='" + sqlReportID + "' Order by a.FMenuIndex,a.FIndex")
        End If
        ' A row with FCommandClass >= 0 creates a new command with a menu link. A negative class
        ' reconfigures a command the designer already placed in C1CommandHolder1, found by
        ' FCommandName. Both kinds can also get a context-menu link.
        For Each CommandRow As DataRow In dt.Rows
            Dim C1Command As C1Command
            If CommandRow("FCommandClass") >= 0 Then
                C1Command = New C1.Win.C1Command.C1Command
                C1Command.Name = CommandRow("FCommandName")
                If EasyUser.IsDefaultLanguage = True Then
                    C1Command.Text = CommandRow("FCommandText")
                Else
                    ' With a non-default language, an empty translated text leaves Text unset
                    ' instead of falling back to FCommandText.
                    If CommandRow("FCommandText_l") <> "" Then
                        C1Command.Text = CommandRow("FCommandText_l")
                    End If
                End If
                ' Category carries tab-separated design data: "Design:", the command class, the
                ' enabled expression and then the disabled prompt appended below. For example,
                ' class 2, expression X>0 and prompt P give "Design:2<TAB>X>0<TAB>P".
                C1Command.Category = "Design:" & CommandRow("FCommandClass") & vbTab & CommandRow("FEnabledExpress") & vbTab
                If EasyUser.IsDefaultLanguage = True Then
                    C1Command.Category = C1Command.Category & CommandRow("FDisabledPrompt")
                Else
                    If CommandRow("FDisabledPrompt_l") <> "" Then
                        C1Command.Category = C1Command.Category & CommandRow("FDisabledPrompt_l")
                    Else
                        C1Command.Category = C1Command.Category & CommandRow("FDisabledPrompt")
                    End If
                End If
                ' An unused command is still created and linked; FUsed only controls its
                ' visibility.
                C1Command.Visible = CommandRow("FUsed")
                ' The icon is stored as a binary column and decoded at 16×16 from an in-memory
                ' stream.
                If Not IsDBNull(CommandRow("FIcon")) Then
                    Dim bytes As Byte()
                    bytes = CommandRow("FIcon")
                    Dim ems As MemoryStream
                    ems = New MemoryStream(bytes)
                    C1Command.Icon = New Icon(ems, 16, 16)
                    bytes = Nothing
                    ems = Nothing
                End If
                ' The command must be in C1CommandHolder1 before the toolbar pass, because that
                ' pass finds commands by name with Commands.Item.
                Me.C1CommandHolder1.Commands.Add(C1Command)

                Dim C1Menu As C1CommandLink
                C1Menu = New C1CommandLink(C1Command)
                If EasyUser.IsDefaultLanguage = True Then
                    C1Menu.Text = CommandRow("FMenuText")
                Else
                    If CommandRow("FMenuText_l") <> "" Then
                        C1Menu.Text = CommandRow("FMenuText_l")
                    End If
                End If
                C1Menu.Delimiter = CommandRow("FMenuDelimiter")
                ' FInMenuBar is an index into the top-level main-menu links, and the command
                ' behind that link must be a C1CommandMenu for the cast to succeed. The insert
                ' position is clamped to the current count. For example, if the submenu holds 3
                ' links and FMenuIndex is 5, the link is appended at position 3.
                With CType(Me.C1MainMenu1.CommandLinks(CommandRow("FInMenuBar")).Command, C1CommandMenu).CommandLinks
                    .Insert(IIf(CommandRow("FMenuIndex") <= .Count, CommandRow("FMenuIndex"), .Count), C1Menu)
                End With
            Else
                ' For designer commands only the Category is rewritten, as "<enabled
                ' expression><TAB><disabled prompt>" without the "Design:" prefix and class. No
                ' main-menu link is added.
                C1Command = Me.C1CommandHolder1.Commands.Item(CommandRow("FCommandName"))
                C1Command.Category = CommandRow("FEnabledExpress") & vbTab
                If EasyUser.IsDefaultLanguage = True Then
                    C1Command.Category = C1Command.Category & CommandRow("FDisabledPrompt")
                Else
                    If CommandRow("FDisabledPrompt_l") <> "" Then
                        C1Command.Category = C1Command.Category & CommandRow("FDisabledPrompt_l")
                    Else
                        C1Command.Category = C1Command.Category & CommandRow("FDisabledPrompt")
                    End If
                End If
            End If

            '右键菜单项
            If Not Trim(CommandRow("FContextMenuText")) = "" Then
                Dim C1Menu As C1CommandLink
                C1Menu = New C1CommandLink(C1Command)
                If EasyUser.IsDefaultLanguage = True Then
                    C1Menu.Text = CommandRow("FContextMenuText")
                Else
                    If CommandRow("FContextMenuText_l") <> "" Then
                        C1Menu.Text = CommandRow("FContextMenuText_l")
                    End If
                End If
                ' Delimiter comes straight from the row, so FContextMenuDelimiter is expected to
                ' be a non-null boolean.
                C1Menu.Delimiter = CommandRow("FContextMenuDelimiter")
                With Me.C1ContextMenu1.CommandLinks
                    ' Same clamping as the main menu: an index beyond the current count appends
                    ' the item at the end.
                    .Insert(IIf(CommandRow("FContextMenuIndex") <= .Count, CommandRow("FContextMenuIndex"), .Count), C1Menu)
                End With
            End If
        Next

        '设置工具条
        dt.DefaultView.Sort = "FButtonIndex"
        dt = dt.DefaultView.ToTable
        For Each CommandRow As DataRow In dt.Rows
            If Not Trim(CommandRow("FButtonText")) = "" Then
                Dim C1Tool As C1CommandLink
                ' The lookup by name works for both commands created above and commands placed by
                ' the designer.
                Dim C1Command As C1Command = Me.C1CommandHolder1.Commands.Item(CommandRow("FCommandName"))
                C1Tool = New C1CommandLink(C1Command)
                If EasyUser.IsDefaultLanguage = True Then
                    C1Tool.Text = CommandRow("FButtonText")
                    ' In the default language the tooltip is always overwritten. In other
                    ' languages the text and tooltip change only when a translation exists.
                    C1Tool.ToolTipText = CommandRow("FToolTipText")
                Else
                    If CommandRow("FButtonText_l") <> "" Then
                        C1Tool.Text = CommandRow("FButtonText_l")
                    End If
                    If CommandRow("FToolTipText_l") <> "" Then
                        C1Tool.ToolTipText = CommandRow("FToolTipText_l")
                    End If
                End If
                C1Tool.Delimiter = CommandRow("FButtonDelimiter")
                With Me.C1ToolBar1.CommandLinks
                    ' An index beyond the current number of toolbar links appends the button at
                    ' the end.
                    .Insert(IIf(CommandRow("FButtonIndex") <= .Count, CommandRow("FButtonIndex"), .Count), C1Tool)
                End With
            End If
        Next

        '设置关联报表
        dt.Dispose()
        dt = Nothing
        ' Related reports are joined to t_r_main for their names and read by FIndex descending.
        ' Each one is inserted right after the same separator, which reverses that order on
        ' screen. For example, FIndex 1, 2, 3 are read as 3, 2, 1; inserting 3, then 2 before it,
        ' then 1 before that leaves 1, 2, 3 below the separator.
        Dim dtrel As DataTable = ModMain.CnnMain.GetDataTable("Select a.FRelReportID,b.FReportName as FRelReportName,a.FMenuText,a.FButtonText,a.FCommandIcon,a.FActiveCondition,a.FDblClickActive from t_r_relreports a inner join t_r_main b on a.FRelReportID=b.FReportID Where a.FReportID='" + sqlReportID + "' Order by a.FIndex desc")
        If dtrel.Rows.Count > 0 Then
            ' The menu separator is shown only when at least one related report exists.
            cmdSepRelReportMenu.Visible = True
            Dim mpos As Integer
            Dim tpos As Integer
            ' Both positions are captured once before the loop, so every related report goes
            ' directly after its separator rather than after the previous related report.
            mpos = Me.cmdViewMenu.CommandLinks.IndexOf(Me.SepRelReportMenu)
            tpos = Me.C1ToolBar1.CommandLinks.IndexOf(Me.SepRelReportTool)
            For Each dtrelrow As DataRow In dtrel.Rows
                Dim C1Command As New C1Command
                C1Command.Text = dtrelrow("FRelReportName")
                ' Category for a related-report command is
                ' "RelReport:<FRelReportID><TAB><FActiveCondition>", which keeps it apart from the
                ' "Design:" commands.
                C1Command.Category = "RelReport:" & dtrelrow("FRelReportID") & vbTab & dtrelrow("FActiveCondition")
                ' Rows come by FIndex descending: the first related report marked for it wins.
                If EasyFC.IsNull(dtrelrow("FDblClickActive"), False) Then DblClickRelReport = C1Command
                If Not IsDBNull(dtrelrow("FCommandIcon")) Then
                    Dim bytes As Byte()
                    bytes = dtrelrow("FCommandIcon")
                    Dim ems As MemoryStream
                    ems = New MemoryStream(bytes)
                    C1Command.Icon = New Icon(ems, 16, 16)
                    bytes = Nothing
                    ems = Nothing
                End If
                ' The new command is registered in C1CommandHolder1 before links to it are added
                ' to the View menu and toolbar.
                Me.C1CommandHolder1.Commands.Add(C1Command)
                Dim C1Menu As New C1CommandLink(C1Command)
                ' The menu text replaces the command text only when FMenuText is non-empty.
                If dtrelrow("FMenuText") <> "" Then
                    C1Menu.Text = dtrelrow("FMenuText")
                End If
                Me.cmdViewMenu.CommandLinks.Insert(mpos + 1, C1Menu)
                ' A toolbar button, and the toolbar separator with it, appear only for related
                ' reports that have a button text.
                If dtrelrow("FButtonText") <> "" Then
                    Me.cmdSepRelReportTool.Visible = True
                    Dim C1Tool As New C1CommandLink(C1Command)
                    C1Tool.Text = dtrelrow("FButtonText")
                    Me.C1ToolBar1.CommandLinks.Insert(tpos + 1, C1Tool)
                End If
            Next
        End If
        dtrel.Dispose()
        dtrel = Nothing

        Call CreateFilterExpandMenu() '条件扩充菜单

        '7.规则判断处理
        '7-1.读取数据
        Dim drMain As DataRow = ModMain.CnnMain.GetSingleRow("Select * from t_r_main Where FReportID='" + sqlReportID + "'")
        Me.SystemID = drMain("FSystemID")

        '7-2.左边栏
        Me.ReportStyle = drMain("FReportStyle")

        ' The left tree is used only when a basic table is configured. Otherwise its command is
        ' hidden and the tree holds a single placeholder node, added in the Else branch below.
        Me.FilterBasicTableName = Trim(EasyFC.IsNull(drMain("FFilterBasicTableName"), "", "", False))
        If Not Me.FilterBasicTableName = "" Then
            ' When no display fields are configured, the tree shows "FCode,FName".
            Me.TreeView1.TextField = IIf(EasyFC.IsNull(drMain("FFilterBasicDisplayFields"), "", "", False) = "", "FCode,FName", EasyFC.IsNull(drMain("FFilterBasicDisplayFields"), "", "", False))

            ' If the name is a mapped view, the physical table and an item-class filter come from
            ' t_view_mapping. Otherwise the name is used as the table itself.
            Dim drMapping As DataRow = ModMain.CnnMain.GetSingleRow("Select FTableName,FFilter from t_view_mapping Where FViewName='" & Replace(Me.FilterBasicTableName, "'", "''") & "'")
            If drMapping Is Nothing Then
                '如果没有定义视图映射时，FilterBasicTableName即是物理表名
                Dim pos As Integer = InStrRev(LCase(drMain("FFilterBasicAttachFilter")), "order by ")
                ' The attach filter is taken only when the text starts with "where ", but an
                ' order-by part is used either way.
                If LCase(Strings.Left(Trim(drMain("FFilterBasicAttachFilter")), 6)) = "where " Then
                    If pos > 0 Then
                        Me.TreeView1.AttachFilter = ModMain.EasyWhere.SetSysPara(Mid(Trim(drMain("FFilterBasicAttachFilter")), 7, pos - 7))
                    Else
                        Me.TreeView1.AttachFilter = ModMain.EasyWhere.SetSysPara(Mid(Trim(drMain("FFilterBasicAttachFilter")), 7))
                    End If
                End If
                If pos > 0 Then '有排序需求
                    Me.TreeView1.OrderByFields = Mid(drMain("FFilterBasicAttachFilter"), pos + 9)
                End If
                Me.TreeView1.BasicTableName = Me.FilterBasicTableName
            Else
                If Not drMapping("FFilter") = "" Then
                    ' The mapping's FFilter is a list of item class IDs, and the tree is further
                    ' limited to detail items that are not disabled.
                    Me.TreeView1.AttachFilter = "t_Item.FItemClassID In (" & drMapping("FFilter") & ") And t_Item.FDetail=1 And t_Item.FDisabled=0"
                End If
                ' From here on FilterBasicTableName holds the mapped physical table, not the view
                ' name read from t_r_main.
                Me.FilterBasicTableName = drMapping("FTableName")
                Me.TreeView1.BasicTableName = Me.FilterBasicTableName
            End If

            Me.FilterBasicTableAlias = EasyFC.IsNull(drMain("FFilterBasicTableAlias"), "", "", False)
            ' An empty alias defaults to the table name itself.
            If Me.FilterBasicTableAlias = "" Then
                Me.FilterBasicTableAlias = Me.FilterBasicTableName
            End If
            Me.FilterBasicGroupTableAlias = EasyFC.IsNull(drMain("FFilterBasicGroupTableAlias"), "", "", False)
            ' For a table other than t_item, its t_itemclass row, matched by FSQLTableName, must
            ' exist, because drTable is indexed without a check.
            If Not LCase(Me.FilterBasicTableName) = "t_item" Then
                Dim drTable As DataRow = ModMain.CnnMain.GetSingleRow("Select FItemClassID,FName,FGroupTableName,FRecordViewProtect,FDataStyle from t_itemclass Where FSQLTableName='" & Replace(Me.FilterBasicTableName, "'", "''") & "'")
                ' With data style 0 the group table comes from the item class; otherwise the table
                ' is its own group table.
                Me.FilterBasicDataStyle = CShort(drTable("FDataStyle"))
                If Me.FilterBasicDataStyle = 0 Then
                    Me.FilterBasicGroupTableName = drTable("FGroupTableName")
                Else
                    Me.FilterBasicGroupTableName = Me.FilterBasicTableName
                End If
                ' Appending "" to FGroupTableName turns a DBNull into an empty string before
                ' quoting. This branch covers group tables that are t_itemgroup or whose own item
                ' class has data style 1.
                If LCase(drTable("FGroupTableName")) = "t_itemgroup" Or ModMain.CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & Replace(drTable("FGroupTableName") & "", "'", "''") & "'") = 1 Then
                    ' An empty group alias becomes the group table name. A given alias is resolved
                    ' per ReportStyle: for query tables through this report's query table
                    ' definitions, and for styles 1 and 2 by checking that t_ItemPropDesc has an
                    ' FID source for it.
                    If Me.FilterBasicGroupTableAlias = "" Then
                        Me.FilterBasicGroupTableAlias = Me.FilterBasicGroupTableName
                    Else
                        Select Case Me.ReportStyle
                            Case 0
                                ' The first query checks the alias against every query's tables.
                                ' The second resolves it only among this report's own query
                                ' (FQueryID, FQueryType 0), matching either the alias or the table
                                ' name.
                                If Not ModMain.CnnMain.GetSingleValue("Select FTableName from t_r_sql_query_table Where FTableAlias='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "' Or FTableName='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "'") = "" Then
                                    Me.FilterBasicGroupTableName = ModMain.CnnMain.GetSingleValue("Select FTableName from t_r_sql_query_table Where FQueryID='" & sqlReportID & "' And FQueryType=0 And (FTableAlias='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "' Or FTableName='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "')")
                                End If
                            Case 1, 2
                                If ModMain.CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FSrcTable='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "' And FSrcField='FID'") > 0 Then
                                    Me.FilterBasicGroupTableName = Me.FilterBasicGroupTableAlias
                                End If
                        End Select
                    End If
                Else
                    ' When the group table is neither t_itemgroup nor a data-style-1 class, the
                    ' alias defaults to "t_ItemGroup".
                    If Me.FilterBasicGroupTableAlias = "" Then
                        Me.FilterBasicGroupTableAlias = "t_ItemGroup"
                    Else
                        Select Case Me.ReportStyle
                            Case 0
                                If Not ModMain.CnnMain.GetSingleValue("Select FTableName from t_r_sql_query_table Where FTableAlias='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "' Or FTableName='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "'") = "" Then
                                    Me.FilterBasicGroupTableName = ModMain.CnnMain.GetSingleValue("Select FTableName from t_r_sql_query_table Where FQueryID='" & sqlReportID & "' And FQueryType=0 And (FTableAlias='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "' Or FTableName='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "')")
                                End If
                            Case 1, 2
                                If ModMain.CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FSrcTable='" & Replace(Me.FilterBasicGroupTableAlias, "'", "''") & "' And FSrcField='FID'") > 0 Then
                                    Me.FilterBasicGroupTableName = Me.FilterBasicGroupTableAlias
                                End If
                        End Select
                    End If
                End If
            Else
                ' For t_item the group alias defaults to "t_Item", and FilterBasicGroupTableName
                ' is not assigned in this branch.
                If Me.FilterBasicGroupTableAlias = "" Then
                    Me.FilterBasicGroupTableAlias = "t_Item"
                End If
            End If
        Else
            Me.cmdShowTree.Visible = False
            Me.TreeView1.Nodes.Add("无")
        End If
        ' The tree panel shows only when its command is visible (a basic table exists) and pressed
        ' (the stored preference), and the splitter follows the panel.
        Me.PanelBasic.Visible = Me.cmdShowTree.Visible And Me.cmdShowTree.Pressed
        Me.Splitter1.Visible = Me.PanelBasic.Visible

        Me.FilterQueryID = EasyFC.IsNull(drMain("FFilterQueryID"), "", "", False)
        Me.FilterQueryIDAsAppendFilter = EasyFC.IsNull(drMain("FFilterQueryIDAsAppendFilter"), False, "", False)
        ' Level grouping starts pressed only when it is both allowed and the report is flagged as
        ' a level-group report. It stays visible for toggling only when it is allowed and the
        ' report is not flagged, so a flagged report is always grouped.
        Me.cmdLevelGroup.Pressed = EasyFC.IsNull(drMain("FAllowLeverGroup"), False, "", False) And EasyFC.IsNull(drMain("FLeverGroupReport"), False, "", False)
        Me.cmdLevelGroup.Visible = EasyFC.IsNull(drMain("FAllowLeverGroup"), False, "", False) And Not EasyFC.IsNull(drMain("FLeverGroupReport"), False, "", False)
        Me.cmdSepView_1.Visible = EasyFC.IsNull(drMain("FAllowLeverGroup"), False, "", False) And Not EasyFC.IsNull(drMain("FLeverGroupReport"), False, "", False)
        Grid.ShowRowNumber = EasyFC.IsNull(drMain("FShowRowNumber"), True, "", False)
        Me.ShowFooter = EasyFC.IsNull(drMain("FShowFooter"), True, "", False)
        ' Only the first tab segment and then the first semicolon segment of FSubtotalFields are
        ' kept. A per-user private value stored under "EasyReport.SubtotalFields.<ReportID>" can
        ' then replace it.
        Me.SubtotalFields = EasyFC.GetSubString(EasyFC.IsNull(drMain("FSubtotalFields"), "", "", False), vbTab, 1)
        If Not Me.SubtotalFields = "" Then
            Me.SubtotalFields = EasyFC.GetSubString(Me.SubtotalFields, ";", 1)
            Me.SubtotalFields = ModMain.EasyUser.ReadUserPrivateValue("EasyReport.SubtotalFields." & Me.ReportID, Me.SubtotalFields)
            ' With subtotal fields configured, subtotals are placed below their data with a
            ' complete-leaf tree; without them the subtotal-field setting command is hidden.
            Me.Grid.FlexGrid.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
            Me.Grid.FlexGrid.Tree.Style = TreeStyleFlags.CompleteLeaf
        Else
            Me.cmdSubtotalFieldSet.Visible = False
        End If
        Me.SubtotalTexts = EasyFC.IsNull(drMain("FSubtotalTexts"), "", "", False)
        ' FDefCollapseLevel is read without a null fallback, so the column must hold a value.
        Me.DefCollapseLevel = drMain("FDefCollapseLevel")
        Me.Grid.AllowSorting = EasyFC.IsNull(drMain("FAllowSort"), True, "", False)
        ' Only column dragging is ever enabled; rows can never be dragged.
        Me.Grid.AllowDragging = IIf(EasyFC.IsNull(drMain("FAllowDragColumn"), True, "", False), C1.Win.C1FlexGrid.AllowDraggingEnum.Columns, C1.Win.C1FlexGrid.AllowDraggingEnum.None)
        Me.AllowSetGrid = EasyFC.IsNull(drMain("FAllowSetGrid"), True, "", False)
        ' When grid setting is not allowed, the command is disabled and the saved grid settings
        ' are not loaded further down.
        cmdGridSet.Enabled = Me.AllowSetGrid
        Me.AllowSetGridColFooter = drMain("FAllowSetGridColFooter")
        Me.AllowSetGridColCaption = drMain("FAllowSetGridColCaption")
        Me.AllowSetGridColFormat = drMain("FAllowSetGridColFormat")
        Me.Grid.HideZero = EasyFC.IsNull(drMain("FHideZero"), True, "", False)
        Me.Grid.SelectionMode = drMain("FSelectionMode")
        ' Select-all and the selection sum apply only in ListBox selection mode.
        Me.cmdSelAll.Visible = Me.Grid.SelectionMode = SelectionModeEnum.ListBox
        If Me.Grid.SelectionMode = SelectionModeEnum.ListBox Then
            Dim temp As String
            ' The first character of the stored value sets the sum option: "0" unchecks it and
            ' anything else checks it. A leading "2" also carries data after the second character;
            ' for "2,FQty", UserData becomes "FQty".
            temp = EasyUser.ReadLocalValue("EasyReport-" + Me.ReportID + "-SumSelection", "1")
            Me.cmdSumSelectionNum.Checked = IIf(Strings.Left(temp, 1) = "0", False, True)
            If Strings.Left(temp, 1) = "2" Then
                Me.cmdSumSelectionNum.UserData = Mid(temp, 3)
            End If
        Else
            Me.cmdSumSelectionNum.Visible = False
        End If
        ' This local value is the report's configured open action. It is consulted only when the
        ' form's own RetrieveAfterOpen property is None, at the end of the method.
        Dim RetrieveAfterOpen As Short = EasyFC.IsNull(drMain("FRetrieveAtOpen"), 0, "", False)
        Me.RetrieveAtSelectedBasicNode = EasyFC.IsNull(drMain("FRetrieveAtSelectedBasicNode"), False, "", False)

        '7-3.标题、报表头信息
        Dim temptext As String
        ' In the default language temptext stays Nothing, and VB treats Nothing = "" as true, so
        ' the report name is used for the title label below as well.
        If EasyUser.IsDefaultLanguage = True Then
            Me.Text = "报表-" & drMain("FReportName")
        Else
            ' The translated report name is stored in t_LanguageData under key
            ' 't_r_main.<ReportID>' with FClass 1, and an empty result falls back to FReportName.
            temptext = ModMain.CnnMain.GetSingleValue("Select FText from t_LanguageData Where FKey='t_r_main." & sqlReportID & "' And FClass=1")
            Me.Text = EasyUser.GetLanguageText("Report.frmReport", "报表") & "-" & IIf(temptext = "", drMain("FReportName"), temptext)
        End If
        Dim reporttext As String = EasyFC.IsNull(drMain("FReportTitle"), "", "", False)
        ' FReportTitle holds two tab-separated parts: a title template, which may contain
        ' placeholders filled later in this method, and the header message text.
        ReportTitle = EasyFC.GetSubString(reporttext, vbTab, 1)
        If ReportTitle = "" Then
            Me.lblReportTitle.Text = IIf(temptext = "", drMain("FReportName"), temptext)
        End If
        reporttext = EasyFC.GetSubString(reporttext, vbTab, 2)
        ' A leading marker sets the header alignment and is stripped from the text. "<"
        ' left-aligns and "^" centres, while ">" keeps the current alignment. For example, "<Unit:
        ' yuan" shows "Unit: yuan" aligned left; text without a marker is shown unchanged.
        Select Case Strings.Left(reporttext, 1) '获取标题栏文字的起始符判断(报表类时起作用，图表类用原始的系统逻辑)
            Case "<"
                lblHeaderMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                lblHeaderMessage.Text = Mid(reporttext, 2)
            Case ">"
                lblHeaderMessage.Text = Mid(reporttext, 2)
            Case "^"
                lblHeaderMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                lblHeaderMessage.Text = Mid(reporttext, 2)
            Case Else
                lblHeaderMessage.Text = reporttext
        End Select


        ' The report ID shown in the status help text uses the translated "报表:" label.
        Me.StatusBarHelpText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbReportID", "报表:") & Me.ReportID

        '7-4.报表条件信息
        Me.SourceString = EasyFC.IsNull(drMain("FSourceString"), "", "", False)
        Me.FilterParaDescFormat = EasyFC.IsNull(drMain("FFilterParaDescFormat"), "", "", False)
        ' Parameters is created only in the cases below. When it stays Nothing, the fast filter is
        ' hidden and the parameter-copy step near the end is skipped.
        Select Case Me.ReportStyle
            Case 0
                '查询表
                If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=0 And FQueryID='" & sqlReportID & "'") > 0 Then   '有参数
                    Me.HasFilterParas = True
                End If
                If Me.HasFilterParas = True OrElse Not Me.FilterQueryID = "" Then
                    '清空过滤方案的默认方案
                    Dim cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
                    ' Rows of the default scheme are deleted from the local SQLite configuration
                    ' before the parameters are rebuilt. The key is "w-<Report enum
                    ' value>-<ReportID>", and only rows with a null FJoin go. Any error is
                    ' swallowed so that loading continues.
                    If EasyUser.GetLocalConfigConnection(cnn) Then
                        Try
                            cnn.Execute("delete from t_filterprojDetail Where FFilterID='" & "w-" & CInt(Easy.Win.EasyWhere.QueryTypeEnum.Report) & "-" & sqlReportID & "' And FProjName='默认方案' And FJoin is null")
                        Catch ex As Exception

                        End Try
                    End If
                    cnn.Dispose()
                    cnn = Nothing
                    Me.Parameters = New ParameterCollection
                    If Not Me.FilterQueryID = "" Then
                        ' With a filter query, the parameters are built from that query together
                        ' with the report's own query table. The fast filter is given both IDs, so
                        ' it searches both definitions.
                        Me.AttachFilterDescribe = EasyWhere.SetInitParameter(Me.FilterQueryID, QueryTypeEnum.FilterQuery, Me.ReportID, QueryTypeEnum.SQLTable, Me.Parameters, Me.FilterParaDescFormat, Me.AttachFilterSQL, Me.AttachFilterSQLHaving)
                        Me.FastFilter1.QueryID = Me.FilterQueryID
                        Me.FastFilter1.QueryType = QueryTypeEnum.FilterQuery
                        Me.FastFilter1.QueryID2 = Me.ReportID
                        Me.FastFilter1.QueryType2 = QueryTypeEnum.SQLTable
                    Else
                        Me.AttachFilterDescribe = EasyWhere.SetInitParameter(Me.ReportID, QueryTypeEnum.SQLTable, Me.Parameters, Me.FilterParaDescFormat, Me.AttachFilterSQL, Me.AttachFilterSQLHaving)
                        Me.FastFilter1.QueryID = Me.ReportID
                        Me.FastFilter1.QueryType = QueryTypeEnum.SQLTable
                    End If
                End If
            Case 1
                '存储过程
                If Me.FilterQueryID = "" Or (Not Me.FilterQueryID = "" AndAlso Me.FilterQueryIDAsAppendFilter) Then
                    Me.Parameters = New ParameterCollection
                    Me.AttachFilterDescribe = EasyWhere.SetInitParameter(Me.ReportID, QueryTypeEnum.SQLTable, Me.Parameters, Me.FilterParaDescFormat, Me.AttachFilterSQL, Me.AttachFilterSQLHaving)
                    Me.FastFilter1.QueryID = Me.ReportID
                    Me.FastFilter1.QueryType = QueryTypeEnum.SQLTable
                End If
            Case 2
                '用户自定义表
                If Me.FilterQueryID = "" Or (Not Me.FilterQueryID = "" AndAlso Me.FilterQueryIDAsAppendFilter) Then
                    Me.Parameters = New ParameterCollection
                    Me.AttachFilterDescribe = EasyWhere.SetInitParameter(Me.ReportID, QueryTypeEnum.SQLTable, Me.Parameters, Me.FilterParaDescFormat, Me.AttachFilterSQL, Me.AttachFilterSQLHaving)
                    Me.FastFilter1.QueryID = Me.ReportID
                    Me.FastFilter1.QueryType = QueryTypeEnum.SQLTable
                End If

                Me.Grid.Redraw = False
                ' User-defined reports build their grid columns here with redraw off, so the
                ' column setup below finds them.
                Call LoadReport3Grid(Me.ReportID, Me.Grid, True)
                Me.Grid.Redraw = True
        End Select

        If Not ReportTitle = "" Then
            If Me.Parameters Is Nothing Then
                ' Tree-node placeholders in the title are always replaced, and parameter
                ' placeholders only when a parameter collection exists.
                Me.lblReportTitle.Text = ReplaceNodeText(Me.ReportTitle, Me.TreeView1)
            Else
                Me.lblReportTitle.Text = EasyWhere.ExplainParameterInDescString(ReplaceNodeText(Me.ReportTitle, Me.TreeView1), Me.Parameters, True)
            End If
        End If

        '关联图表
        If drMain("FChartLoad") > 0 Then
            Me.cmdShowChart.Visible = True
            If drMain("FChartLoad") = 2 Then
                Me.cmdShowChart.Pressed = True
            End If
            ' The stored ShowChart preference overwrites Pressed either way, and its default of 1
            ' shows the chart the first time.
            If Val(EasyUser.ReadLocalValue("EasyReport-" + Me.ReportID + "-ShowChart", 1)) = 1 Then
                Me.cmdShowChart.Pressed = True
            Else
                Me.cmdShowChart.Pressed = False
            End If
            Call Me.ShowChart(Me.cmdShowChart.Pressed, False)
            Me.cmdChartSet.Visible = True
            Me.ChartDataBindType = drMain("FChartDataBindType")
        End If

        ' When no basic table is configured, this selects the placeholder node added above.
        Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0)

        ' Layout is resumed before the load events, so handlers see the final control layout.
        Me.ResumeLayout()

        Dim e_load As New EventHandler.LoadEventArgs
        e_load._ReportID = Me.ReportID
        e_load._ReportGrid = Me.Grid
        ' A _BeforeLoad handler can set AttachDynID, which becomes part of the grid-setting key
        ' used just below.
        ModMain.IEventHandler._BeforeLoad(Me, e_load)
        Me.AttachDynID = e_load.AttachDynID

        '7-5加载网格设置
        If Me.AllowSetGrid Then
            EasyUser.SetGridDynStyleDescViewer(Me.GridDynStyleDescViewer1, Me.Grid)
            ' The settings key is "EasyReport-<ReportID>" with "-<AttachDynID>" added when it is
            ' non-empty. For example, report R1 with dynamic ID A uses "EasyReport-R1-A".
            EasyUser.ReadGridSetting(Me.Grid, "EasyReport-" & Me.ReportID & IIf(Not Me.AttachDynID = "", "-", "") & Me.AttachDynID, True, Me.AllowSetGridColFooter, Me.AllowSetGridColCaption, True, Me.AllowSetGridColFormat)
            ' The description viewer defaults to shown because the default stored value is 1.
            Me.cmdShowGridDynDescViewer.Checked = EasyUser.ReadLocalValue("EasyReport-" & Me.ReportID & "-ShowGridDynDescViewer", 1) = "1"
            Me.GridDynStyleDescViewer1.Show = Me.cmdShowGridDynDescViewer.Checked
            EasyUser.LoadGridSettingMenu(Me.cmdGridSet, Me.Grid, "EasyReport-" & Me.ReportID & IIf(Not Me.AttachDynID = "", "-", "") & Me.AttachDynID)
        End If

        '7-6合并单元格
        Me.Merging = EasyFC.IsNull(drMain("FMerging"), False, "", False)
        If Me.Merging = True Then
            Me.MergingColsName = Trim(EasyFC.IsNull(drMain("FMergingColsName"), "", "", False))
            ' With merging on, rows merge only within restricted ranges. When a column list is
            ' given, every column is first switched off, and only the listed names that exist in
            ' the grid are switched back on.
            Me.Grid.FlexGrid.AllowMerging = AllowMergingEnum.RestrictRows
            If Not Me.MergingColsName = "" Then
                Dim i As Integer
                For i = 0 To Me.Grid.Cols.Count - 1
                    Me.Grid.Cols(i).AllowMerging = False
                Next
                ' Names are split on commas without trimming, so "FDept, FType" looks up " FType"
                ' and does not find it.
                Dim mCols As String() = Split(Me.MergingColsName, ",")
                For i = 0 To mCols.Length - 1
                    If Not Me.Grid.Cols.IndexOf(mCols(i), False) < 0 Then
                        Me.Grid.Cols(mCols(i)).AllowMerging = True
                    End If
                Next
            End If
        Else
            ' Without merging, only fixed cells merge.
            Me.Grid.FlexGrid.AllowMerging = AllowMergingEnum.FixedOnly
        End If

        '7-7.获取列属性设置数据（列的可视属性）
        Dim dt_c As DataTable
        ' Column visibility settings come from the table that matches ReportStyle. For query
        ' tables, the alias is the grid column name when one is set.
        Select Case Me.ReportStyle
            Case 0
                dt_c = ModMain.CnnMain.GetDataTable("Select FFieldName=case FFieldAlias When '' then FFieldName else FFieldAlias End,FVisible,FVisibleExpress,FProtect,FViewableUsers from t_r_sql_query_field Where FQueryID='" + sqlReportID + "' And FQueryType=0 And FOutPut=1")
            Case 1
                dt_c = ModMain.CnnMain.GetDataTable("Select FFieldName,FVisible,FVisibleExpress,FProtect,FViewableUsers from t_r_sp_colset Where FReportID='" + sqlReportID + "'")
            Case 2
                dt_c = ModMain.CnnMain.GetDataTable("Select FFieldName,FVisible,FVisibleExpress,FProtect,FViewableUsers from t_r_ud_grid_col Where FReportID='" + sqlReportID + "'")
        End Select
        For Each col As DataRow In dt_c.Rows
            Dim index As Integer = Me.Grid.Cols.IndexOf(col("FFieldName"), False)
            ' Settings for columns the grid does not contain are skipped.
            If index < 0 Then
                Continue For
            End If
            ' A column is hidden when FVisible is false, or when it is protected and the current
            ' user is not among FViewableUsers. Visible2 is kept equal to Visible in every case.
            If Not col("FVisible") Then
                Me.Grid.Cols(index).Visible = False
                Me.Grid.Cols(index).Visible2 = False
            ElseIf (col("FProtect") AndAlso Not EasyUser.CheckEnabled(col("FViewableUsers"), UserTableTypeEnum.Users)) Then
                Me.Grid.Cols(index).Visible = False
                Me.Grid.Cols(index).Visible2 = False
            Else
                If Not col("FVisibleExpress") = "" Then
                    Me.Grid.Cols(index).DB_VisibleExpress = col("FVisibleexpress")
                    ' The visibility expression has its parameters substituted, with "1=1" used in
                    ' the two filter positions, and then system parameters filled in before it is
                    ' evaluated.
                    Me.Grid.Cols(index).Visible = EasyFC.Evaluate(EasyWhere.SetSysPara(ModRefreshData.SetPara(Me.Grid.Cols(index).DB_VisibleExpress, Me.Parameters, "1=1", "1=1", False)))
                    Me.Grid.Cols(index).Visible2 = Me.Grid.Cols(index).Visible
                End If
            End If
        Next
        dt_c = Nothing

        ' _AfterLoad runs after columns are configured, and AttachDynID is read back again because
        ' this handler can change it too.
        ModMain.IEventHandler._AfterLoad(Me, e_load)
        Me.AttachDynID = e_load.AttachDynID
        e_load = Nothing

        '8-1 查询时需要的变量初始化，如果存在过滤面板，则以过滤面板的过滤参数值为准，这些变量的值在过滤面板显示时会替换掉
        If Not Me.Parameters Is Nothing Then
            Dim i As Integer
            ' ParametersInit is copied by position, so it must hold at least as many parameters,
            ' in the same order, as Parameters.
            If Not Me.ParametersInit Is Nothing Then
                For i = 0 To Me.Parameters.Count - 1
                    Me.Parameters(i).InputValue = Me.ParametersInit(i).InputValue
                    Me.Parameters(i).Operator = Me.ParametersInit(i).Operator
                    Me.Parameters(i).Value = Me.ParametersInit(i).Value
                    Me.Parameters(i).Descript = Me.ParametersInit(i).Descript
                Next
                ' A non-empty "@ID" parameter marks the tree "Open" and selects the item with that
                ' numeric ID.
                If Not Me.Parameters.IndexOf("@ID") < 0 Then
                    If Not Me.Parameters("@ID").Value = "" Then
                        Me.TreeView1.Tag = "Open"
                        Me.TreeView1.SelectedItemID = Val(Me.Parameters("@ID").Value)
                    End If
                End If
                ' The filter SQL and description are cleared and rebuilt from the copied values,
                ' so nothing built earlier in this method remains.
                Me.AttachFilterSQL = ""
                Me.AttachFilterSQLHaving = ""
                Me.AttachFilterDescribe = EasyWhere.GetParametersFilter(Me.Parameters, Me.FilterParaDescFormat, Me.AttachFilterSQL, Me.AttachFilterSQLHaving)
            End If
            ' A given filter scheme ID overrides both the initial values and the description.
            If Not Me.FilterProjID = "" Then
                Me.AttachFilterDescribe = EasyWhere.SetParametersForProj(QueryTypeEnum.SQLTable, Me.ReportID, "", Me.FilterProjID, Me.Parameters, Me.FilterParaDescFormat, Me.AttachFilterSQL, Me.AttachFilterSQLHaving)
            End If
            ' The fast filter shares the same parameter collection, so changes made in either
            ' place are seen by the other.
            FastFilter1.Parameters = Me.Parameters
            FastFilter1.FilterParaDescFormat = Me.FilterParaDescFormat
            FastFilter1.InitFastFilter()
        Else
            Me.FastFilter1.Visible = False
        End If

        '8-2.检查一下是否有缺省过滤器
        Dim FilterSQLDefaultTemp As String = EasyWhere.BuildInitFilter(EasyFC.IsNull(drMain("FFilterSQLDefault"), "", "", False))
        If Not FilterSQLDefaultTemp = "" Then
            Me.FilterSQLInitTemp = Me.FilterSQLInitTemp & IIf(Not Me.FilterSQLInitTemp = "", " And ", "") & "(" & FilterSQLDefaultTemp & ")"
        End If
        Dim FilterDescDefaultTemp As String = EasyWhere.BuildInitFilter(EasyFC.IsNull(drMain("FFilterDescDefault"), "", "", False))
        If Not FilterDescDefaultTemp = "" Then
            Me.FilterDescInitTemp = Me.FilterDescInitTemp & IIf(Not Me.FilterDescInitTemp = "", " 并且 ", "") & FilterDescDefaultTemp
        End If
        '8-3.重新合成过滤串
        If Not Me.FilterSQLInitFixed = "" Then
            Me.FilterSQLInitFixed = "(" & Me.FilterSQLInitFixed & ")"
        End If
        If Not Me.FilterSQLInitTemp = "" Then
            Me.FilterSQLInitTemp = "(" & Me.FilterSQLInitTemp & ")"
        End If
        Dim wk_filterSQLInit As String
        wk_filterSQLInit = Me.FilterSQLInitFixed & IIf(Not Me.FilterSQLInitTemp = "" And Not Me.FilterSQLInitFixed = "", " And ", "") & Me.FilterSQLInitTemp

        If Not Me.AttachFilterSQL = "" Then
            Me.AttachFilterSQL = "(" & Me.AttachFilterSQL & ")"
        End If
        Me.AttachFilterSQL = Me.AttachFilterSQL & IIf(Not Me.AttachFilterSQL = "" And Not wk_filterSQLInit = "", " And ", "") & wk_filterSQLInit

        Dim wk_FilterDescribeInit As String
        ' The descriptions are joined the same way but without parentheses.
        wk_FilterDescribeInit = Me.FilterDescInitFixed & IIf(Not Me.FilterDescInitTemp = "" And Not Me.FilterDescInitFixed = "", " 并且 ", "") & Me.FilterDescInitTemp
        Me.AttachFilterDescribe = Me.AttachFilterDescribe & IIf(Not Me.AttachFilterDescribe = "" And Not wk_FilterDescribeInit = "", " 并且 ", "") & wk_FilterDescribeInit
        '8-4.处理装载后执行
        Select Case Me.RetrieveAfterOpen
            Case RetrieveAfterOpenEnum.None  '原逻辑
                Select Case RetrieveAfterOpen
                    Case 1
                        Me.CmdSearch_Click(Me.CmdSearch, Nothing)
                    Case 2
                        Me.RefreshData()
                End Select
            Case RetrieveAfterOpenEnum.ShowFilterDialog
                Me.RefreshData()
            Case Else
                Me.RefreshData()
        End Select

        '8-5设置表格行上的过滤控制是否可见
        Select Case drMain("FGridFilterRow")
            Case 0
                Me.cmdFilterRow.Visible = False
                Me.cmdFilterRow.Enabled = False
            Case 2
                Me.Grid.ShowFilterRow = True
        End Select

    End Sub


#End Region

End Class
