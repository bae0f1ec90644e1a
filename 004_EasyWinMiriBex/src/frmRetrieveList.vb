' Shows a search-result list for the bills of pForm's template and moves pForm's data window to
' whichever row the user selects. BuildGrid lays out the columns from the template's control
' metadata. Load restores the saved grid layout and window bounds, then builds the filter-plan
' menu from t_filterexpand. The search command or a filter-plan item sets Grid1.SourceString from
' pForm.DataWindow1 plus a where and order clause and retrieves, and refresh reruns that string.
' Closing only hides the form, so the instance, its grid contents and FilterProjID persist between
' showings, while pForm.cmdList tracks visibility.
Imports System.ComponentModel

Friend Class frmRetrieveList
    ''' <summary>
    ''' Must be assigned before the form loads, because Load, BuildGrid and nearly every handler
    ''' read its TemplateID, DataWindow1 or status bar.
    ''' </summary>
    Public pForm As BillManagerForm
    ''' <summary>
    ''' Declared WithEvents so the form hears login, language, skin and filter-plan changes;
    ''' Disposed sets both to Nothing to stop receiving them.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    Private WithEvents WhereEvent As Easy.Win.EasyWhere.EventHandler

    ''' <summary>
    ''' Project code of the filter plan last run from the menu; cmdSearch hands it to EasyWhere as
    ''' the preselected plan and clears it only after a successful query.
    ''' </summary>
    Private FilterProjID As String
#Region " Command Handlers "

    ''' <summary>
    ''' Cancelling and hiding keeps this instance for reuse; cmdClose also ends up here, so the form
    ''' is hidden, not destroyed, and focus returns to pForm.
    ''' </summary>
    Private Sub frmRetrieveList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Hide()
        pForm.Activate()
    End Sub
    '建立列表表格
    Friend Sub BuildGrid()
        Dim R As DataRow, CmdTxt As String
        Dim DB As DataTable
        '构造字段列表
        CmdTxt = "Select FCtlClass,FCaption=case FDescript when '' then case FLabelText when '' then FFieldName " _
            & "else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end," _
            & "FColumnInfo,FFieldName=case isnull(FDisplayField,'') when '' then FFieldName else FDisplayField end,FDataType,FVisible,FProtect,FViewableUsers from t_m_ctl_base " _
            & "where FTemplateID='" & Replace(pForm.TemplateID, "'", "''") & "' And FDataType<>6 And FFieldName<>'' Order by FTop,FLeft,FVisible desc"
        DB = CnnMain.GetDataTable(CmdTxt)

        For Each R In DB.Rows
            With Grid1.Cols.Add()
                .FieldName = R("FFieldName")
                ' Type 2 becomes a left-aligned string except for ComboBox controls, which keep
                ' the column defaults. Type 4 is a centred string and shows FColumnInfo when the
                ' caption fell back to the field name. Any other type number is passed straight to
                ' FieldType.
                Select Case R("FDataType")
                    Case 2
                        .Caption = R("FCaption")
                        If R("FCtlClass") <> "ComboBox" Then
                            .FieldType = EasyGrid.Column.FieldTypeEnum.String
                            .TextAlign = EasyGrid.Column.AlignEnum.Left
                        End If
                    Case 4
                        .Caption = IIf(R("FCaption") = R("FFieldName"), R("FColumnInfo"), R("FCaption"))
                        .FieldType = EasyGrid.Column.FieldTypeEnum.String
                        .TextAlign = EasyGrid.Column.AlignEnum.Center
                    Case Else
                        .Caption = R("FCaption")
                        .FieldType = R("FDataType")
                End Select
                ' For a protected field, Visible2 records whether the current user passes
                ' FViewableUsers, and the column shows only when FVisible is also set; unprotected
                ' fields follow FVisible alone.
                If R("FProtect") Then
                    .Visible2 = EasyUser.CheckEnabled(R("FViewableUsers"), 0)
                    .Visible = R("FVisible") And .Visible2
                Else
                    .Visible = R("FVisible")
                End If
            End With
        Next
        DB = Nothing
    End Sub

    Private Sub frmRetrieveList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Translated captions are loaded only for a non-default language; otherwise the existing
        ' Chinese texts stay.
        If Not EasyUser.IsDefaultLanguage Then
            Text = EasyUser.GetLanguageText("Bill.frmRetrieveList", "查询列表")
            EasyUser.SetToolBarLanguage("Bill.frmRetrieveList.ToolBar", C1ToolBar1)
            stbRow.Text = EasyUser.GetLanguageText("Bill.frmRetrieveList.StatusBar.stbRow", "记录:")
        End If
        ' Applies the same properties as UserEvent_SkinChanged; keep the two lists matching so a
        ' restyle reaches the same controls.
        If Not EasyUser.Skin Is Nothing Then
            Me.BackColor = EasyUser.Skin.FormBackColor
            C1CommandDock1.BackColor = EasyUser.Skin.CommandBackColor
            C1ToolBar1.BackColor = EasyUser.Skin.CommandBackColor
            cmdFilterExpandMenu.BackColor = EasyUser.Skin.CommandBackColor
            cmdGridSetMenu.BackColor = EasyUser.Skin.CommandBackColor
            C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
            StatusStrip1.BackColor = EasyUser.Skin.CommandBackColor
            EasyUser.Skin.GridStyle.SetSkin(Grid1)
        End If
        ' Assigning the WithEvents fields is what subscribes the handlers below.
        UserEvent = EasyUser.EventHandler
        WhereEvent = EasyWhere.EventHandler
        ' Default placement against pForm's right edge, level with its data window; saved bounds
        ' below override it.
        Top = pForm.DataWindow1.Top
        Left = pForm.Width - Width
        Grid1.AutoSizeCols(False)
        ' The same "MiriBex-<TemplateID>-SearchListGrid" key is used for reading, the settings
        ' menu, GridSet and language changes. Changing it in one place orphans saved layouts.
        EasyUser.ReadGridSetting(Grid1, "MiriBex-" & pForm.TemplateID & "-SearchListGrid")
        ' The saved value is "top,left,width,height". Clamping keeps 50 px of height and 20 px of
        ' width inside the primary working area; e.g. with a working bottom of 1040, a saved top
        ' of 1020 becomes 990.
        Dim f As String = EasyUser.ReadLocalValue("MiriBex-" & pForm.TemplateID & "-SearchListForm", "")
        If f <> "" Then
            Top = Val(EasyFC.GetSubString(f, ",", 1))
            Left = Val(EasyFC.GetSubString(f, ",", 2))
            Width = Val(EasyFC.GetSubString(f, ",", 3))
            Height = Val(EasyFC.GetSubString(f, ",", 4))
            If Top < 0 Then Top = 0
            If Top + 50 > Screen.PrimaryScreen.WorkingArea.Bottom Then
                Top = Screen.PrimaryScreen.WorkingArea.Bottom - 50
            End If
            If Left < 0 Then Left = 0
            If Left + 20 > Screen.PrimaryScreen.WorkingArea.Right Then
                ' Example: right edge 1920, width 600 and saved left 1910 give left 1720.
                Left = Screen.PrimaryScreen.WorkingArea.Right - Width / 3
            End If
        End If
        ' Runs after grid settings are read; the settings menu is then loaded under the same key
        ' as ReadGridSetting.
        CreateFilterExpandMenu()
        EasyUser.LoadGridSettingMenu(cmdGridSet, Grid1, "MiriBex-" & pForm.TemplateID & "-SearchListGrid")
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Close()
    End Sub
#End Region

#Region " Print "
    '打印预览列表
    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        ' Both preview and print require the template's cmdPrint permission; the layout key is per
        ' template and the current range text in stbFilterMsg goes to the report.
        If EasyUser.CheckEnabledBillCommand(pForm.DataWindow1.TemplateID, "cmdPrint", True, Nothing, 0) Then
            EasyPrint.Preview("MiriBex-SearchList-" & pForm.TemplateID, Grid1, pForm.DataWindow1.TemplateName & "列表", _
                              stbFilterMsg.Text, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
    End Sub

    '打印列表
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        If EasyUser.CheckEnabledBillCommand(pForm.DataWindow1.TemplateID, "cmdPrint", True, Nothing, 0) Then
            EasyPrint.Print("MiriBex-SearchList-" & pForm.TemplateID, Grid1, pForm.DataWindow1.TemplateName & "列表", _
                              stbFilterMsg.Text, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        End If
    End Sub
#End Region

#Region "f3"
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSearch.Click
        ' Enables filter plans in the where dialog and preselects the plan chosen from the menu;
        ' nothing changes unless GetWhere returns True.
        EasyWhere.FilterExpandSupport = True
        EasyWhere.FilterProjName = FilterProjID
        If EasyWhere.GetWhere(pForm.TemplateID, Easy.Win.EasyWhere.QueryTypeEnum.BillBase, pForm.FilterParameters, Nothing, False, Nothing) Then
            pForm.stbState.Text = EasyUser.GetLanguageText("Bill.frmRetrieveList.StatusBar.stbState", "正在提取数据...")
            pForm.StatusStrip1.Refresh()
            stbRow.Text = EasyUser.GetLanguageText("Bill.frmRetrieveList.StatusBar.stbState", "正在提取数据...")
            StatusStrip1.Refresh()
            ' Ordering precedence: the order chosen in EasyWhere, otherwise the data window's
            ' default list order, otherwise none.
            Grid1.SourceString = pForm.DataWindow1.BuildSourceString(EasyWhere.WhereString, True)
            If EasyWhere.OrderByString <> "" Then
                Grid1.SourceString = Grid1.SourceString & " Order By " & EasyWhere.OrderByString
            ElseIf pForm.DataWindow1.ListDefOrderBy <> "" Then
                Grid1.SourceString = Grid1.SourceString & " Order By " & pForm.DataWindow1.ListDefOrderBy
            End If
            ' Storing the parameters back on pForm lets the next search and plan query start from
            ' them.
            pForm.FilterParameters = EasyWhere.Parameters
            Grid1.Retrieve()
            ' Range text is "范围:" followed by the where description, or "全部" when the description
            ' is empty.
            stbFilterMsg.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围:") _
                                & IIf(EasyWhere.WhereDepiction = "", EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部"), EasyWhere.WhereDepiction)

            pForm.stbState.Text = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState1", "就绪")

            ' Cleared only on success, so a cancelled dialog keeps the plan preselected for the
            ' next try.
            FilterProjID = ""
        End If
    End Sub
#End Region

#Region "f5"
    '刷新列表
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        ' Refresh reruns the last query's source; before any query the string is empty and nothing
        ' happens.
        If Grid1.SourceString <> "" Then
            stbRow.Text = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState3", "正在刷新数据...")
            StatusStrip1.Refresh()
            Grid1.RefreshData()
        End If
    End Sub
#End Region

    Private Sub cmdGridSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        ' Uses the same key as Load, so changes made here are what ReadGridSetting restores.
        EasyUser.GridSet(Grid1, "MiriBex-" & pForm.TemplateID & "-SearchListGrid", True, True, True, True)
    End Sub

#Region " Events List "
    Private Sub Grid1_AfterRowColChange(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.AfterRowColChangeEventArgs) Handles Grid1.AfterRowColChange
        ' Only a change of row, not of column, moves pForm's record, looked up by the row's
        ' FBillID value, so every source string must return an FBillID column.
        If e.OldRow <> e.NewRow Then
            pForm.stbState.Text = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState4", "正在读取数据...")
            pForm.StatusStrip1.Refresh()
            pForm.DataWindow1.MoveToRecord(Grid1.Item(e.NewRow, "FBillID"))
            pForm.stbState.Text = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState1", "就绪")
        End If
    End Sub

    Private Sub Grid1_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.RetrieveEnd
        ' Sender is Grid1; the label becomes "记录:" plus the retrieved row count.
        stbRow.Text = EasyUser.GetLanguageText("Bill.frmRetrieveList.StatusBar.stbRow", "记录:") & sender.Rows.Count
    End Sub
    Private Sub frmRetrieveList_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Keeps pForm's list button pressed exactly while this form is visible, including after
        ' the hide in Closing.
        pForm.cmdList.Pressed = Visible
    End Sub

    Private Sub frmRetrieveList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        UserEvent = Nothing
        WhereEvent = Nothing
    End Sub
#End Region

#Region " User Events Listen "

    ''' <summary>
    ''' After a new login the grid switches to the new connection and reruns the last query; with no
    ''' query yet, the refresh does nothing.
    ''' </summary>
    Private Sub UserEvent_AfterLogin(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.AfterLogin
        Grid1.Connection = e.ConnectionAccount
        cmdRefresh_Click(cmdRefresh, Nothing)
    End Sub
    ''' <summary>
    ''' Besides the captions, the grid settings and settings menu are re-read under the same key and
    ''' the row count label is rebuilt in the new language.
    ''' </summary>
    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        Text = EasyUser.GetLanguageText("Bill.frmRetrieveList", "查询列表")
        EasyUser.SetToolBarLanguage("Bill.frmRetrieveList.ToolBar", C1ToolBar1)
        EasyUser.ReadGridSetting(Grid1, "MiriBex-" & pForm.TemplateID & "-SearchListGrid")
        EasyUser.ReloadGridSettingMenu(Grid1, "MiriBex-" & pForm.TemplateID & "-SearchListGrid")
        stbRow.Text = EasyUser.GetLanguageText("Bill.frmRetrieveList.StatusBar.stbRow", "记录:") & Grid1.Rows.Count
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        Me.BackColor = e.NewSkin.FormBackColor
        C1CommandDock1.BackColor = e.NewSkin.CommandBackColor
        C1ToolBar1.BackColor = e.NewSkin.CommandBackColor
        cmdFilterExpandMenu.BackColor = e.NewSkin.CommandBackColor
        cmdGridSetMenu.BackColor = e.NewSkin.CommandBackColor
        C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel
        StatusStrip1.BackColor = e.NewSkin.CommandBackColor
        e.NewSkin.GridStyle.SetSkin(Grid1)
    End Sub
#End Region

    '定位主表当前记录.
    Private Sub cmdLocate_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        ' The find dialog works directly on Grid1 and is shown modally, so it is disposed only
        ' after the user closes it.
        Dim f As New frmPointFind
        f.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.BillBase
        f.QueryID = pForm.TemplateID
        f.Grid = Grid1
        f.ShowDialog()
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub cmdFilterRow_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterRow.Click
        ' The button's pressed state is the single source for whether the grid's filter row shows.
        cmdFilterRow.Pressed = Not cmdFilterRow.Pressed
        Grid1.ShowFilterRow = cmdFilterRow.Pressed
    End Sub

    '过滤或者切换表格设置表格
    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        ' Categories carry a payload after a fixed prefix: "FilterExpand:" has 13 characters, so
        ' Mid from 14 yields the plan code, e.g. "FilterExpand:P01" gives "P01"; "GridSetting:"
        ' has 12.
        If Strings.Left(e.Command.Category, 13) = "FilterExpand:" Then
            ' Set before the lookup and not cleared here, so the next search dialog opens with
            ' this plan preselected.
            FilterProjID = Mid(e.Command.Category, 14)
            ' Plans are keyed by "e-4-" plus the template ID and the project code; quotes are
            ' doubled to keep each value inside its literal. If no row matches, the click does
            ' nothing.
            Dim R As DataRow = CnnMain.GetSingleRow("Select FFilterSQL,FFilterDesc,FOrderBySQL from t_filterexpand " _
                                                    & "Where FFilterID='e-4-" & Replace(pForm.TemplateID, "'", "''") & "' And FProjID='" & Replace(FilterProjID, "'", "''") & "'")
            If Not R Is Nothing Then
                pForm.stbState.Text = EasyUser.GetLanguageText("Bill.frmRetrieveList.StatusBar.stbState", "正在提取数据...")
                pForm.StatusStrip1.Refresh()
                stbRow.Text = EasyUser.GetLanguageText("Bill.frmRetrieveList.StatusBar.stbState", "正在提取数据...")
                StatusStrip1.Refresh()
                Dim Str1 As String, Str2 As String

                ' Returns the parameter description into Str1 and fills Str2 with the parameter
                ' where clause through its reference argument.
                Str1 = EasyWhere.SetParametersForProj(Easy.Win.EasyWhere.QueryTypeEnum.BillBase, pForm.TemplateID, "", _
                                                      FilterProjID, pForm.FilterParameters, "", Str2, "")
                ' Plan SQL and description are joined with " And " and " 并且 " only when both sides
                ' are non-empty; e.g. "A=1" plus "B=2" gives "A=1 And B=2", and an empty Str2
                ' gives just "B=2".
                If R("FFilterSQL") <> "" Then Str2 = Str2 & IIf(Str2 <> "", " And ", "") & R("FFilterSQL")
                If R("FFilterDesc") <> "" Then Str1 = Str1 & IIf(Str1 <> "", " 并且 ", "") & R("FFilterDesc")
                Grid1.SourceString = pForm.DataWindow1.BuildSourceString(Str2, True)
                ' Unlike cmdSearch, there is no fallback to the data window's default order here.
                If R("FOrderBySQL") <> "" Then Grid1.SourceString = Grid1.SourceString & " Order By " & R("FOrderBySQL")
                Grid1.Retrieve()
                stbFilterMsg.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围:") _
                                & IIf(Str1 = "", EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部"), Str1)
                pForm.stbState.Text = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState1", "就绪")
            End If

        ElseIf Strings.Left(e.Command.Category, 12) = "GridSetting:" Then
            ' A click on a grid setting item re-reads the saved layout for this list's key.
            EasyUser.ReadGridSetting(Grid1, "MiriBex-" & pForm.TemplateID & "-SearchListGrid")
        End If
    End Sub

    '建立列表下拉过滤方案菜单
    Private Sub CreateFilterExpandMenu()
        ' Lists plans flagged FExpandToForm=1 in descending FIndex. Each plain plan is inserted at
        ' the front, so the menu ends up ascending, e.g. indexes 3, 2, 1 read in that order show
        ' as 1, 2, 3.
        Dim DT As DataTable = CnnMain.GetDataTable("Select FProjID,FProjName,FFormButtonText from t_filterexpand Where FFilterID='e-4-" & Replace(pForm.TemplateID, "'", "''") & "' And FExpandToForm=1 Order by FIndex desc")
        Dim L As C1.Win.C1Command.C1CommandLink, Cmd As C1.Win.C1Command.C1Command, i As Integer
        For i = 0 To DT.Rows.Count - 1
            Cmd = New C1.Win.C1Command.C1Command()
            Cmd.Text = DT.Rows(i)("FProjName")
            '目录使用“FilterExpand:”加方案代码.
            Cmd.Category = "FilterExpand:" & DT.Rows(i)("FProjID")
            Cmd.ImageIndex = 8
            ' Registering the command with the holder routes its clicks to
            ' C1CommandHolder1_CommandClick, whether it appears in the menu or on the toolbar.
            C1CommandHolder1.Commands.Add(Cmd)
            L = New C1.Win.C1Command.C1CommandLink(Cmd)
            ' A plan with button text becomes a toolbar button at position 7 instead of a menu
            ' item; later rows are inserted before earlier ones there too.
            If DT.Rows(i)("FFormButtonText") = "" Then
                cmdFilterExpandMenu.CommandLinks.Insert(0, L)
            Else
                Dim L2 As New C1.Win.C1Command.C1CommandLink(Cmd)
                L2.Text = DT.Rows(i)("FFormButtonText")
                C1ToolBar1.CommandLinks.Insert(7, L2)
            End If
        Next
        DT.Dispose()
        DT = Nothing
        ' The drop-down is hidden when every plan became a toolbar button or no plan exists.
        cmdFilterExpandMenu.Visible = cmdFilterExpandMenu.CommandLinks.Count > 0
    End Sub

    Private Sub WhereEvent_FilterExpandSetChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyWhere.EventHandler.FilterExpandSetChangedEventArgs) Handles WhereEvent.FilterExpandSetChanged
        ' Reacts only to plan edits for this template's bill base; all plan links and commands are
        ' removed, then CreateFilterExpandMenu rebuilds them.
        If e.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.BillBase AndAlso e.QueryID = pForm.TemplateID Then
            '删除所有项目.
            '删除Command.Links
            cmdFilterExpandMenu.CommandLinks.Clear()
            Dim n As Integer
            ' A For limit is evaluated once, so the n < Count guard stops reads past the shrinking
            ' collection, and n -= 1 rechecks the item that moved into the removed slot.
            For n = 0 To C1ToolBar1.CommandLinks.Count - 1
                ' Links without a command are skipped before reading Category.
                If n < C1ToolBar1.CommandLinks.Count AndAlso Not C1ToolBar1.CommandLinks(n).Command Is Nothing AndAlso Strings.Left(C1ToolBar1.CommandLinks(n).Command.Category, 13) = "FilterExpand:" Then
                    C1ToolBar1.CommandLinks.RemoveAt(n)
                    n -= 1
                End If
            Next
            '删除Command.
            For n = 0 To C1CommandHolder1.Commands.Count - 1
                If n < C1CommandHolder1.Commands.Count AndAlso Strings.Left(C1CommandHolder1.Commands(n).Category, 13) = "FilterExpand:" Then
                    C1CommandHolder1.Commands.RemoveAt(n)
                    n -= 1
                End If
            Next
            CreateFilterExpandMenu()
        End If
    End Sub

    Private Sub cmdFilterExpandMenu_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterExpandMenu.Click
        ' Opens the plan menu under the clicked link: its bounds are offset by the toolbar and
        ' dock positions and placed one pixel above the toolbar's bottom, then converted to screen
        ' coordinates.
        cmdFilterExpandMenu.ShowContextMenu(Nothing, PointToScreen(New Point(e.CallerLink.Bounds.Left + C1ToolBar1.Left, e.CallerLink.Bounds.Top + C1CommandDock1.Top + C1ToolBar1.Height - 1)))
    End Sub


    Private Sub cmdGridSet_DropDownClicked(ByVal sender As Object, ByVal e As C1.Win.C1Command.DropDownEventArgs) Handles cmdGridSet.DropDownClicked
        'Show the grid setting menu below the drop-down arrow.
        cmdGridSetMenu.ShowContextMenu(Nothing, PointToScreen(New Point(e.CallerLink.Bounds.Left + C1ToolBar1.Left, e.CallerLink.Bounds.Top + C1CommandDock1.Top + C1ToolBar1.Height - 1)))
    End Sub
End Class
