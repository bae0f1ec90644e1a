' Handles the report window's menus, toolbar and user-level events. Command clicks are routed by
' the prefix of each command's Category text: filter-expansion commands rebuild the attached
' filter and order-by state and reload the data, and user and design-time commands go through
' IEventHandler. Login, skin and language events keep the connections, colours, captions and
' status texts in step. The chart is built above the grid on its first show and only toggled
' afterwards. Pie charts get their labels placed on paint, and filter-expansion commands are
' rebuilt whenever their settings change for this report.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1Chart

Imports Easy.Win.FC


Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each branch compares a fixed-length prefix of Category, and the text after the prefix is the
    ''' branch's key; for example "FilterExpand:P1" is 13 characters of prefix, so Mid from 14
    ''' yields "P1".
    ''' </summary>
    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        If Strings.Left(e.Command.Category, 10) = "RelReport:" Then
            OpenRelReport(e.Command)
        ElseIf Strings.Left(e.Command.Category, 13) = "FilterExpand:" Then
            Dim Row As DataRow

            FilterProjID = Mid(e.Command.Category, 14)

            ' Both IDs have single quotes doubled before being placed in the SQL text. If no
            ' expansion row exists, the current filter state and data are left untouched.
            Row = CnnMain.GetSingleRow("Select FFilterSQL,FHavingSQL,FFilterDesc,FOrderBySQL,FOrderByDesc from t_filterexpand Where FFilterID='e-0-" & Replace(ReportID, "'", "''") & "' And FProjID='" & Replace(FilterProjID, "'", "''") & "'")
            If Row IsNot Nothing Then
                ' The attached filter is rebuilt from scratch, so choosing a second expansion
                ' replaces the first instead of stacking on it.
                AttachFilterSQL = ""
                AttachFilterSQLHaving = ""
                AttachFilterDescribe = ""
                If Parameters IsNot Nothing Then
                    ' The parameter parts are wrapped in parentheses so that an Or inside them
                    ' keeps its grouping once further conditions are joined with And.
                    AttachFilterDescribe = EasyWhere.SetParametersForProj(Easy.Win.EasyWhere.QueryTypeEnum.Report, ReportID, "", FilterProjID, Parameters, FilterParaDescFormat, AttachFilterSQL, AttachFilterSQLHaving)
                    If AttachFilterSQL <> "" Then AttachFilterSQL = "(" & AttachFilterSQL & ")"
                    If AttachFilterSQLHaving <> "" Then AttachFilterSQLHaving = "(" & AttachFilterSQLHaving & ")"
                End If
                ' Each join adds the separator only when both sides are non-empty; for example ""
                ' plus "A=1" gives "A=1", while "(X)" plus "A=1" gives "(X) And A=1". The order is
                ' parameters, then the fixed initial filter, then the expansion row.
                AttachFilterSQL = AttachFilterSQL & IIf(AttachFilterSQL <> "" And FilterSQLInitFixed <> "", " And ", "") & FilterSQLInitFixed
                AttachFilterDescribe = AttachFilterDescribe & IIf(AttachFilterDescribe <> "" And FilterDescInitFixed <> "", " 并且 ", "") & FilterDescInitFixed

                AttachFilterSQL = AttachFilterSQL & IIf(AttachFilterSQL <> "" AndAlso Row("FFilterSQL") <> "", " And ", "") & Row("FFilterSQL")
                AttachFilterSQLHaving = AttachFilterSQLHaving & IIf(AttachFilterSQLHaving <> "" AndAlso Row("FHavingSQL") <> "", " And ", "") & Row("FHavingSQL")
                AttachFilterDescribe = AttachFilterDescribe & IIf(AttachFilterDescribe <> "" AndAlso Row("FFilterDesc") <> "", " 并且 ", "") & Row("FFilterDesc")
                ' Order-by text is replaced by the row's values rather than appended.
                AttachOrderBySQL = Row("FOrderBySQL")
                AttachOrderByDescribe = Row("FOrderByDesc")

                ' When the fast filter is shown, it is given the same custom where, having and
                ' order-by text so that its display matches what RefreshData will use.
                If FastFilter1.Visible = True Then
                    FastFilter1.SetValues()
                    FastFilter1.SetWhereStringCustom(Row("FFilterSQL"))
                    FastFilter1.SetHavingStringCustom(Row("FHavingSQL"))
                    FastFilter1.SetWhereDepictionCustom(Row("FFilterDesc"))
                    FastFilter1.SetOrderByString(Row("FOrderBySQL"))
                    FastFilter1.SetOrderByDepiction(Row("FOrderByDesc"))
                End If
                ' The refresh comes last, after every Attach field has been set.
                RefreshData()
            End If
        ElseIf Strings.Left(e.Command.Category, 12) = "GridSetting:" Then  'Grid格式设置
            ' The settings key is "EasyReport-" plus ReportID, with "-" and AttachDynID added when
            ' that is set; for example R1 and D2 give "EasyReport-R1-D2", and R1 alone gives
            ' "EasyReport-R1". The language handler below uses the same key.
            EasyUser.ReadGridSetting(Grid, "EasyReport-" & ReportID & IIf(AttachDynID <> "", "-", "") & AttachDynID, True, AllowSetGridColFooter, AllowSetGridColCaption, True, AllowSetGridColFormat)
        ElseIf Strings.Left(e.Command.Category, 5) = "User:" Then  '用户自定义按钮
            Dim KeyName As String
            KeyName = Mid(e.Command.Category, 6)
            ' An empty key after "User:" skips the permission check entirely.
            If KeyName = "" OrElse EasyUser.CheckEnabledExtend(KeyName, True, 0) Then
                Dim Args As EventHandler.CommandClickEventArgs
                Args = New EventHandler.CommandClickEventArgs
                Args._ReportID = ReportID
                Args._CommandName = e.Command.Name
                ' The handler's UnDoDefault flag is not read here, because user commands have no
                ' built-in action to cancel.
                IEventHandler._CommandClick(Me, Args)
                Args = Nothing
            End If
        ElseIf Strings.Left(e.Command.Category, 7) = "Design:" Then  '设计时生成的按钮
            ' The handler runs first and can cancel the design-time action before its condition is
            ' tested.
            If UnDoDefault(e.Command.Name) = True Then Exit Sub
            ' The tab-separated field at position 2 is a condition evaluated against the current
            ' grid row after system parameters are substituted. When it is false, the field at
            ' position 3, if present, is shown as a message and the command stops.
            Dim s As String = EasyFC.GetSubString(e.Command.Category, vbTab, 2)
            If s <> "" Then
                If Not Grid.GetExpressionValue(EasyWhere.SetSysPara(s), Grid.Row) Then
                    If EasyFC.GetSubString(e.Command.Category, vbTab, 3) <> "" Then
                        MsgBox(EasyFC.GetSubString(e.Command.Category, vbTab, 3), MsgBoxStyle.Information, "提示")
                    End If
                    Exit Sub
                End If
            End If
            ' Only the text before the first tab is passed to Val, which reads the number after
            ' "Design:", so "Design:12" plus a tab and more text gives 12.
            DoCommandClass(ReportID, Me, Grid, e.Command, e.Command.Name, Val(Mid(Split(e.Command.Category, vbTab)(0), 8)))
        End If
    End Sub
    ''' <summary>
    ''' Raises CommandClick with fresh arguments and returns the handler's UnDoDefault flag. Callers
    ''' treat True as a request to skip their own default action.
    ''' </summary>
    Private Function UnDoDefault(ByVal CommandName As String) As Boolean
        Dim Args As New EventHandler.CommandClickEventArgs
        Args._ReportID = ReportID
        Args._CommandName = CommandName
        IEventHandler._CommandClick(Me, Args)
        UnDoDefault = Args.UnDoDefault
        Args = Nothing
    End Function
    ''' <summary>
    ''' Copies this form's status texts into the shared panels, which may be Nothing, while the form
    ''' is active; Deactivate puts them back.
    ''' </summary>
    Private Sub ReportForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If StatusBarStatePanel IsNot Nothing Then
            StatusBarStatePanel.Text = stbState.Text
        End If
        If StatusBarHelpPanel IsNot Nothing Then
            StatusBarHelpPanel.Text = stbReportID.Text
        End If
    End Sub
    ''' <summary>
    ''' Resets the shared panels to the "ready" text and an empty help text, so an inactive report
    ''' leaves nothing of its own there.
    ''' </summary>
    Private Sub ReportForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If StatusBarStatePanel IsNot Nothing Then
            StatusBarStatePanel.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbState1", "就绪")
        End If
        If StatusBarHelpPanel IsNot Nothing Then
            StatusBarHelpPanel.Text = ""
        End If
    End Sub

    Private Sub cmdExportGrid_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExportGrid.Click
        ' The permission check comes before the handler is offered the chance to cancel, so a user
        ' without rights never reaches the event.
        If CheckPrintEnabled() = False Then Exit Sub  '检查用户打印导出权限
        If UnDoDefault("cmdExportGrid") = True Then Exit Sub
        EasyPrint.ExportData(lblReportTitle.Text, lblFilterDesc.Text, Grid, True, True, lblReportTitle.Text)
    End Sub

    Private Sub UserEvent_AfterLogin(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.AfterLogin
        stbLoginUser.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName(e.LoginUserID)
        stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        ' The new connections replace the old ones before the tree and data are reloaded, so both
        ' reloads query the newly logged-in account.
        CnnMain = e.ConnectionMain
        CnnAccount = e.ConnectionAccount
        Grid.Connection = e.ConnectionAccount
        If FilterBasicTableName <> "" Then
            ' The root's children are cleared and replaced by a single empty node, and Collapse
            ' followed by Expand makes the root run its expand handling again against the new
            ' connection.
            TreeView1.Nodes(0).Nodes.Clear()
            TreeView1.Nodes(0).Nodes.Add("")
            TreeView1.Nodes(0).Collapse()
            TreeView1.Nodes(0).Expand()
        End If
        ' Refreshes through the refresh button's handler, passing no event arguments.
        cmdRefresh_Click(cmdRefresh, Nothing)
    End Sub
    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        Me.BackColor = e.NewSkin.FormBackColor
        C1CommandDock1.BackColor = e.NewSkin.CommandBackColor
        C1MainMenu1.BackColor = e.NewSkin.CommandBackColor
        C1ToolBar1.BackColor = e.NewSkin.CommandBackColor
        C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel

        cmdFilterExpandMenu.BackColor = e.NewSkin.CommandBackColor
        cmdGridSetMenu.BackColor = e.NewSkin.CommandBackColor
        C1ContextMenu1.BackColor = e.NewSkin.CommandBackColor

        '窗体内控件颜色取值
        TreeView1.BackColor = e.NewSkin.ContainerBackColor
        StatusStrip1.BackColor = e.NewSkin.CommandBackColor

        TreeView1.BorderStyle = e.NewSkin.ControlBorderStyle
        Grid.BorderStyle = e.NewSkin.ControlBorderStyle  '表格控件
        ' The grid's own skin styling is applied last, after its border style has been set.
        e.NewSkin.GridStyle.SetSkin(Grid)
    End Sub
    Private Sub UserEvent_AfterRegisterClient(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserEvent.AfterRegisterClient
        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
    End Sub

    Private Sub cmdShowChart_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowChart.Click
        cmdShowChart.Pressed = Not cmdShowChart.Pressed
        ShowChart(cmdShowChart.Pressed, True)
    End Sub


    ''' <summary>
    ''' Attached only for bind types 3 and 4. It marks pie labels for repositioning, and the next
    ''' paint carries that out.
    ''' </summary>
    Private Sub c1Chart1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.ChartGroups(0).ChartType = Chart2DTypeEnum.Pie Then
            recalc = True
        End If
    End Sub

    ''' <summary>
    ''' For pie charts, the labels are positioned on the first paint while first is set, and again
    ''' after each resize flagged by recalc. Clearing each flag before calling PositionPieLabels
    ''' means a repaint caused by the move does not loop.
    ''' </summary>
    Private Sub c1Chart1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If sender.ChartGroups(0).ChartType = Chart2DTypeEnum.Pie Then
            If first Then
                first = False
                PositionPieLabels(sender)
            End If
            If recalc Then
                recalc = False
                PositionPieLabels(sender)
            End If
        End If
    End Sub

#Region "图表"
    ''' <summary>
    ''' The chart and splitter are created only on the first show. Later calls only toggle
    ''' visibility, so the type, 3D and bind settings are read from t_r_main just once per form.
    ''' </summary>
    Private Sub ShowChart(ByVal Visible As Boolean, Optional RefreshData As Boolean = True)
        If Visible Then
            If Chart Is Nothing Then
                Chart = New C1.Win.C1Chart.C1Chart()
                Chart.Dock = DockStyle.Top
                ChartSplit = New Splitter()
                ChartSplit.Dock = DockStyle.Top
                ChartSplit.Height = 4

                Dim Row As DataRow
                Row = CnnMain.GetSingleRow("Select FChartTypeDefault,FChartView3D,FChartDataBindType from t_r_main Where FReportID='" & Replace(ReportID, "'", "''") & "'")
                ' Assumes the report row exists; its default chart type and 3D flag shape the new
                ' chart.
                Chart.ChartGroups(0).ChartType = Row("FChartTypeDefault")
                If Row("FChartView3D") Then
                    Chart.ChartArea.PlotArea.View3D.Depth = 5
                    Chart.ChartArea.PlotArea.View3D.Elevation = 30
                End If
                Chart.Legend.Visible = True
                Chart.ChartLabels.DefaultLabelStyle.BackColor = System.Drawing.SystemColors.Info
                Chart.ChartLabels.DefaultLabelStyle.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Dash

                Dim fc As New System.Drawing.FontConverter
                Chart.Header.Style.Font = fc.ConvertFromString("宋体, 12pt, style=Bold")
                fc = Nothing

                If Row("FChartDataBindType") = 3 Or Row("FChartDataBindType") = 4 Then
                    AddHandler Chart.SizeChanged, AddressOf c1Chart1_SizeChanged
                    AddHandler Chart.Paint, AddressOf c1Chart1_Paint
                End If

                ' The splitter is added before the chart, so with both docked Top the chart is
                ' laid out first at the very top and the splitter sits just below it, above the
                ' grid.
                PanelData.Controls.Add(ChartSplit)
                PanelData.Controls.Add(Chart)
                ' The stored height is read under "EasyReport-<ReportID>-ChartHeight", and the
                ' current height is the default when none has been saved.
                Chart.Height = Val(EasyUser.ReadLocalValue("EasyReport-" & ReportID & "-ChartHeight", Chart.Height))
                ' Passing -1 means no particular footer was chosen, unlike the footer-click path,
                ' which passes the clicked footer.
                If RefreshData Then RefreshChartData(Me, ReportID, Chart, Grid, -1)
            End If
            Chart.Visible = True
            ChartSplit.Visible = True
        Else
            If Chart IsNot Nothing Then
                Chart.Visible = False
                ChartSplit.Visible = False
            End If
        End If
    End Sub

    Private Sub cmdChartSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdChartSet.Click
        ' The settings dialog needs a chart to edit, so one is built and hidden at once; layout is
        ' suspended around this so the panel does not redraw twice.
        If Chart Is Nothing Then
            PanelData.SuspendLayout()
            ShowChart(True, True)
            ShowChart(False, True)
            PanelData.ResumeLayout()
        End If

        With New frmChartSet
            .ReportForm = Me
            .ShowDialog()
            .Dispose()
        End With
    End Sub
#End Region

    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        EasyUser.SetCommandLanguage("Report.frmReport.Menu", C1CommandHolder1)
        EasyUser.SetToolBarLanguage("Report.frmReport.ToolBar", C1ToolBar1)

        stbLoginUser.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName()
        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
        If EasyUser.AccountAction Then
            stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        End If
        Dim MainRow As DataRow
        ' When the default language is in use, s is never assigned, and an unset string compares
        ' equal to "", so both title lines fall back to FReportName.
        MainRow = CnnMain.GetSingleRow("Select FReportName,FReportTitle from t_r_main Where FReportID='" & Replace(ReportID, "'", "''") & "'")
        Dim s As String
        If EasyUser.IsDefaultLanguage = True Then   'SQL默认语言
            Me.Text = "报表-" & MainRow("FReportName")
        Else
            s = CnnMain.GetSingleValue("Select FText from t_LanguageData Where FKey='t_r_main." & Replace(ReportID, "'", "''") & "' And FClass=1")
            Me.Text = EasyUser.GetLanguageText("Report.frmReport", "报表") & "-" & IIf(s = "", MainRow("FReportName"), s)
        End If

        ' A non-empty FReportTitle goes to the ReportTitle property; otherwise the label shows the
        ' translated or default report name.
        If EasyFC.IsNull(MainRow("FReportTitle"), "", "", False) <> "" Then
            ReportTitle = MainRow("FReportTitle")
        Else
            lblReportTitle.Text = IIf(s = "", MainRow("FReportName"), s)
        End If
        StatusBarHelpText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbReportID", "报表:") & ReportID
        ' The tree is refreshed only when the report has a basic filter table, just as on login.
        If FilterBasicTableName <> "" Then
            TreeView1.RefreshTree()
        End If

        '字段
        If AllowSetGrid Then
            ' Reloads column settings and their menu under the same key the GridSetting command
            ' uses, so that captions follow the new language.
            EasyUser.ReadGridSetting(Grid, "EasyReport-" & ReportID & IIf(AttachDynID <> "", "-", "") & AttachDynID, True, AllowSetGridColFooter, AllowSetGridColCaption, True, AllowSetGridColFormat)
            EasyUser.ReloadGridSettingMenu(Grid, "EasyReport-" & ReportID & IIf(AttachDynID <> "", "-", "") & AttachDynID)
        End If
    End Sub

    Private Sub Grid_FooterClick(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.FooterClickEventArgs) Handles Grid.FooterClick
        ' Clicking a footer redraws the chart from that footer only when the chart is shown and
        ' its bind type is 1; other bind types ignore footer clicks.
        If cmdShowChart.Visible AndAlso cmdShowChart.Pressed Then
            Select Case ChartDataBindType
                Case 1
                    RefreshChartData(Me, ReportID, Chart, Grid, e.Footer)
            End Select
        End If
    End Sub

    Private Sub cmdLocate_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        With New Easy.Win.EasyBase.frmPointFind
            .Grid = Grid
            .Show(Me)
        End With
    End Sub

    Private Sub cmdFilterRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterRow.Click
        cmdFilterRow.Pressed = Not cmdFilterRow.Pressed
        ' The grid's filter row simply follows the toggled pressed state.
        Grid.ShowFilterRow = cmdFilterRow.Pressed
    End Sub

    Private Sub cmdSubtotalFieldSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSubtotalFieldSet.Click
        With New frmSubtotalFieldSet
            .ReportID = ReportID
            .ReportStyle = ReportStyle
            .Grid = Grid
            ' The dialog edits a copy of the current subtotal fields, which are written back and
            ' applied only when the user confirms with OK.
            .SubtotalFields_Cur = SubtotalFields
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                SubtotalFields = .SubtotalFields_Cur
                UpdateSubtotal(Me, Grid, SubtotalFields, SubtotalTexts)
            End If
            .Dispose()
        End With
    End Sub
    Private Sub FastFilter_FilterValueChangedForActiveRetrieve(ByVal sender As Object, ByVal e As System.EventArgs) Handles FastFilter1.FilterValueChangedForActiveRetrieve
        ' Active retrieve reloads the data on every fast-filter value change through the same
        ' refresh path as the button.
        cmdRefresh_Click(cmdRefresh, Nothing)
    End Sub

    Private Sub cmdSaveChart_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveChart.Click
        If Chart IsNot Nothing Then
            With New SaveFileDialog
                .FileName = lblReportTitle.Text
                .Filter = "Jpg文件(*.Jpg)|*.Jpg|位图文件(*.bmp)|*.bmp|所有文件(*.*)|*.*"
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Filter index 1 saves as JPEG; any other choice, including "all files", saves
                    ' as bitmap.
                    Chart.SaveImage(.FileName, IIf(.FilterIndex = 1, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Bmp))
                End If
                .Dispose()
            End With
        End If
    End Sub

    Private Sub cmdShowChart_PressedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShowChart.PressedChanged
        ' Keeps the save command visible only while the chart toggle is pressed.
        cmdSaveChart.Visible = cmdShowChart.Pressed
    End Sub

#Region "动态下拉刷新"
    Private Sub WhereEvent_FilterExpandSetChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyWhere.EventHandler.FilterExpandSetChangedEventArgs) Handles WhereEvent.FilterExpandSetChanged
        ' Only changes to this report's own expansions are handled; events for other queries are
        ' ignored.
        If e.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Report AndAlso e.QueryID = ReportID Then
            cmdFilterExpandMenu.CommandLinks.Clear()

            Dim i As Integer

            ' The loop bound is fixed when the loop starts, so the index guard stops reads past
            ' the end after removals. Stepping i back rechecks the slot an item just shifted into;
            ' for example, in [A, F1, F2, B], removing F1 at index 1 moves F2 into index 1, and it
            ' is checked next.
            For i = 0 To cmdViewMenu.CommandLinks.Count - 1
                If i < cmdViewMenu.CommandLinks.Count Then
                    If cmdViewMenu.CommandLinks(i).Command IsNot Nothing AndAlso Strings.Left(cmdViewMenu.CommandLinks(i).Command.Category, 13) = "FilterExpand:" Then
                        cmdViewMenu.CommandLinks.RemoveAt(i)
                        i = i - 1
                    End If
                End If
            Next
            For i = 0 To C1ToolBar1.CommandLinks.Count - 1
                If i < C1ToolBar1.CommandLinks.Count Then
                    If C1ToolBar1.CommandLinks(i).Command IsNot Nothing AndAlso Strings.Left(C1ToolBar1.CommandLinks(i).Command.Category, 13) = "FilterExpand:" Then
                        C1ToolBar1.CommandLinks.RemoveAt(i)
                        i = i - 1
                    End If
                End If
            Next
            ' Links in the menu and toolbar are removed before their commands, and
            ' CreateFilterExpandMenu then rebuilds all of them from the current settings.
            For i = 0 To C1CommandHolder1.Commands.Count - 1
                If i < C1CommandHolder1.Commands.Count Then
                    If Strings.Left(C1CommandHolder1.Commands(i).Category, 13) = "FilterExpand:" Then
                        C1CommandHolder1.Commands.RemoveAt(i)
                        i = i - 1
                    End If
                End If
            Next

            CreateFilterExpandMenu()
        End If
    End Sub

    Private Sub cmdFilterExpandMenu_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterExpandMenu.Click
        ' The link bounds are relative to the toolbar, so the toolbar's left edge and the dock's
        ' top are added, and the toolbar's height minus one puts the menu just under the button
        ' before it is converted to screen coordinates.
        cmdFilterExpandMenu.ShowContextMenu(Nothing, Me.PointToScreen(New Point(e.CallerLink.Bounds.Left + C1ToolBar1.Left, e.CallerLink.Bounds.Top + C1CommandDock1.Top + C1ToolBar1.Height - 1)))
    End Sub

#End Region

End Class
