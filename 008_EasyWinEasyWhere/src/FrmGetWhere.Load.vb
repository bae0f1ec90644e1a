' Builds the filter dialog when it loads. Depending on QueryType, it reads field and parameter
' metadata from the main database, fills the field drop-down of the condition grid and the
' sort-field grid, and, when parameters exist, adds an upper parameter pane. That pane is either
' an EasyGrid filled by BuildParaGrid or a ParasFilter control. It sits with GridWhere in a
' horizontal SplitContainer that takes GridWhere's place on TabPageWhere, and the Tags of the tab
' and panels record which controls were used so later steps can find them. The form then applies
' the skin and saved splitter sizes, lists the private filter schemes stored in a local SQLite
' config store, pushes existing Parameters into the parameter pane, resets one-shot flags and may
' load a requested extended scheme.
Imports Easy.Win.EasyBase
Imports Easy.Win.FC
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyGrid

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load handler that assembles the whole dialog in a fixed order. The per-type Select Case must
    ''' run first, because the later steps read what it built: gridFields rows, the optional
    ''' SplitContainer in SplC and TabPageWhere.Tag. The key strFilterID is reused for saved
    ''' splitter sizes and for the local scheme table.
    ''' </summary>
    Private Sub frmGetWhere_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Captions and menu texts are replaced from language resources only for a non-default
        ' language; otherwise the designer texts stay. Node 0 of the tree holds the private
        ' schemes and node 1 the shared ones.
        If Not EasyUser.IsDefaultLanguage Then
            EasyUser.SetFormLanguage("Report.FilterDialog.CustomFilter", Me)
            TreeView1.Nodes(0).Text = EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PrivateProject", "私有方案")
            TreeView1.Nodes(1).Text = EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PublicProject", "共享方案")

            EasyUser.SetCommandLanguage("Report.FilterDialog.CustomFilter.Menu", C1CommandHolder1)
            EasyUser.SetObjectLanguage("Report.FilterDialog.CustomFilter.pnlEditbtn", pnlEditbtn)
        End If
        ' Default: the where tab points straight at GridWhere. Each branch that adds a parameter
        ' pane overwrites this with the SplitContainer, and the restore step near the end uses the
        ' Tag type to tell the two layouts apart.
        Me.TabPageWhere.Tag = GridWhere

        Dim strFilterCmbList As String
        Dim SplC As SplitContainer
        Dim Dr As DataRow
        Dim dtbFields As DataTable
        Dim nCnt As Integer
        Dim Node As TreeNode
        Dim strFilterID As String
        Dim nQueryType2 As Short
        Dim QueryType2 As ParameterTypeEnum
        Dim QueryID2 As String
        Dim obj, obj2 As Object
        Dim whereType As ParameterTypeEnum

        Dim dtbFilterGrid As DataTable, i As Integer, strGridCmbList As String, TabP As C1DockingTabPage, Grid1 As EasyGrid, strUpdateTableName As String
        Dim arrC() As String, strText As String, strTextAlis As String, strTableAlias As String
        Dim strFieldAlias As String

        Dim strSql As String, dtb As DataTable
        Dim nIndex As Integer
        Dim nStartIndex As Integer

        Dim Row As EasyGrid.RowCollection.Row
        Dim RowFilterField As EasyGrid.RowCollection.Row
        Dim startIndex1 As Integer, endIndex1 As Integer
        Dim startIndex2 As Integer, endIndex2 As Integer

        ' Each case decides where the parameter pane comes from and which fields go into the
        ' "Item" combo list of GridWhere and into gridFields. The cases do not share a code path,
        ' so a change to one layout must be repeated in the others.
        Select Case QueryType
            Case QueryTypeEnum.CustomQuery, QueryTypeEnum.CustomFilter
                ' With no attached query, parameters are looked up under the query type plus ten.
                ' If any exist, the query's own ID becomes AppendQueryID. When a query ID was
                ' supplied, parameter type 1 is used instead.
                If AppendQueryID = "" Then
                    nQueryType2 = CShort(QueryType + 10)
                    If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=" & (CType(nQueryType2, Integer)) & " And FQueryID='" & Replace(QueryID, "'", "''") & "'") > 0 Then
                        AppendQueryID = QueryID
                    End If
                Else
                    nQueryType2 = 1
                End If
                ' The pane is built only when AppendQueryID is set, either by the caller or by the
                ' check above.
                If AppendQueryID <> "" Then
                    SplC = New SplitContainer
                    SplC.Orientation = Orientation.Horizontal
                    SplC.Dock = DockStyle.Fill
                    AddHandler SplC.SplitterMoved, AddressOf Me.SplitContainer_SplitterMoved

                    ' If no parameter field has an FStyle starting with "Use:1", the parameters
                    ' are shown in a plain EasyGrid built by BuildParaGrid. Otherwise the
                    ' ParasFilter control is used. Because obj is declared As Object, the property
                    ' assignments in the Else branch are late-bound.
                    If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=" & (CType(nQueryType2, Integer)) & " And FQueryID='" & Replace(AppendQueryID, "'", "''") & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                        obj = New EasyGrid
                        Me.BuildParaGrid(AppendQueryID, CType(nQueryType2, QueryTypeEnum), "", QueryTypeEnum.Report, CType(obj, EasyGrid))
                    Else
                        obj = New Easy.Win.EasyWhere.ParasFilter
                        obj.QueryID = AppendQueryID
                        obj.QueryType = nQueryType2
                        obj.Parameters = Me.Parameters
                        obj.FilterParaDescFormat = Me.FilterParaDescFormat
                    End If
                    obj.Dock = DockStyle.Fill
                    ' Panel1 holds the parameter control and its Tag records it. GridWhere is
                    ' moved into Panel2. The restore block near the end depends on these Tags.
                    SplC.Panel1.Controls.Add(CType(obj, System.Windows.Forms.Control))
                    SplC.Panel1.Tag = obj

                    GridWhere.Parent = SplC.Panel2
                    SplC.Panel2.Tag = GridWhere
                    Me.TabPageWhere.Controls.Add(SplC)
                    Me.TabPageWhere.Tag = SplC
                End If

                ' Only fields flagged FFilter=1 can be chosen as conditions. The SQL CASE falls
                ' back to FFieldName when FFieldAlias is blank, so every entry has an alias.
                strSql = "Select FCaption,FTableAlias,FFieldAlias=case when isnull(FFieldAlias,'')='' then FFieldName else FFieldAlias end from t_r_sql_query_field Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & CType(QueryType, Integer) & " And FFilter=1 Order by FIndex"
                dtbFields = CnnMain.GetDataTable(strSql)
                ' Entry "000" means no field. Entries are joined by "|" in the form
                ' NNN-alias;caption, and a blank caption falls back to the alias.
                strFilterCmbList = "000-无;(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                For nCnt = 0 To dtbFields.Rows.Count - 1
                    ' Numbers are padded to three digits: for nCnt = 6, Str(7) gives " 7", Trim
                    ' gives "7", Left("000", 2) gives "00", so the result is "007". The padding
                    ' only works for up to 999 entries.
                    strFilterCmbList = strFilterCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nCnt + 1)))) & (nCnt + 1) & "-" & dtbFields.Rows(nCnt).Item("FFieldAlias") & ";" & IIf(dtbFields.Rows(nCnt).Item("FCaption") = "", dtbFields.Rows(nCnt).Item("FFieldAlias"), dtbFields.Rows(nCnt).Item("FCaption"))
                Next
                Me.GridWhere.Cols("Item").ComboList = strFilterCmbList
                dtbFields.Dispose()
                dtbFields = Nothing

                ' Sort candidates are fields with FSort greater than 0. Unlike the filter list,
                ' these use the raw FFieldName as the alias, together with the table alias, for
                ' the sort grid.
                strSql = "Select FCaption,FTableAlias,FFieldName as FFieldAlias from t_r_sql_query_field Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & CType(QueryType, Integer) & " And FSort>0 Order by FIndex"
                dtbFields = CnnMain.GetDataTable(strSql)
                For nCnt = 0 To dtbFields.Rows.Count - 1
                    Row = Me.gridFields.Rows.Add
                    Row.Item("FCaption", True) = IIf(dtbFields.Rows(nCnt).Item("FCaption") = "", dtbFields.Rows(nCnt).Item("FFieldAlias"), dtbFields.Rows(nCnt).Item("FCaption"))
                    Row.Item("FTableAlias", True) = dtbFields.Rows(nCnt).Item("FTableAlias")
                    Row.Item("FFieldAlias", True) = dtbFields.Rows(nCnt).Item("FFieldAlias")
                    Row = Nothing
                Next nCnt

            Case QueryTypeEnum.Report
                ' For a report, the attached filter query comes from t_r_main (an empty string
                ' when none). FReportStyle selects one of the branches below; any style other than
                ' 0, 1 or 2 falls through with no fields loaded.
                AppendQueryID = CType(CnnMain.GetSingleValue("Select isnull(FFilterQueryID,'') from t_r_main Where FReportID='" & Replace(QueryID, "'", "''") & "'"), String)
                obj2 = CnnMain.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & Replace(QueryID, "'", "''") & "'")
                If obj2 = 0 Then
                    ' Style 0: a parameter pane is added if the report has its own type-0
                    ' parameters or has an attached filter query.
                    Dim blHasParas As Boolean
                    If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=0 And FQueryID='" & Replace(QueryID, "'", "''") & "'") > 0 Then
                        blHasParas = True
                    End If
                    If blHasParas OrElse AppendQueryID <> "" Then
                        SplC = New SplitContainer
                        SplC.Orientation = Orientation.Horizontal
                        SplC.Dock = DockStyle.Fill
                        AddHandler SplC.SplitterMoved, AddressOf Me.SplitContainer_SplitterMoved
                        ' With an attached query, its Custom parameters are primary and the
                        ' report's own Report parameters are added through QueryID2/QueryType2.
                        ' Without one, QueryID2 stays unset, so the IIf below adds no second
                        ' condition, and the report's own parameters are used.
                        If AppendQueryID <> "" Then
                            strFilterID = AppendQueryID
                            whereType = ParameterTypeEnum.Custom
                            QueryID2 = QueryID
                            QueryType2 = ParameterTypeEnum.Report
                        Else
                            strFilterID = QueryID
                            whereType = ParameterTypeEnum.Report
                        End If
                        ' The "Use:1" style check covers both parameter sets together. A single
                        ' matching field in either set switches the pane to ParasFilter.
                        If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where (FQueryType=" & CType(whereType, Integer) & " And FQueryID='" & Replace(strFilterID, "'", "''") & "'" & IIf(QueryID2 <> "", " Or FQueryType=" & CType(QueryType2, Integer) & " And FQueryID='" & Replace(QueryID2, "'", "''") & "'", "") & ") And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                            obj = New EasyGrid
                            Me.BuildParaGrid(strFilterID, CType(whereType, QueryTypeEnum), QueryID2, CType(QueryType2, QueryTypeEnum), CType(obj, EasyGrid))
                        Else
                            obj = New Easy.Win.EasyWhere.ParasFilter
                            obj.QueryID = strFilterID
                            obj.QueryType = whereType
                            obj.QueryID2 = QueryID2
                            obj.QueryType2 = QueryType2
                            obj.Parameters = Me.Parameters
                            obj.FilterParaDescFormat = Me.FilterParaDescFormat
                        End If
                        obj.Dock = DockStyle.Fill
                        SplC.Panel1.Controls.Add(CType(obj, System.Windows.Forms.Control))
                        SplC.Panel1.Tag = obj

                        GridWhere.Parent = SplC.Panel2
                        SplC.Panel2.Tag = GridWhere
                        Me.TabPageWhere.Controls.Add(SplC)
                        Me.TabPageWhere.Tag = SplC
                    End If
                    ' The filter and sort fields come from the report itself (type 0), not from
                    ' the attached query. The same filter/sort rules apply as in the custom query
                    ' case.
                    strSql = "Select FCaption,FTableAlias,FFieldAlias=case when isnull(FFieldAlias,'')='' then FFieldName else FFieldAlias end from t_r_sql_query_field Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=0 And FFilter=1 Order by FIndex"
                    dtb = CnnMain.GetDataTable(strSql)
                    strFilterCmbList = "000-无;(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                    For nIndex = 0 To dtb.Rows.Count - 1
                        strFilterCmbList = strFilterCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nIndex + 1)))) & (nIndex + 1) & "-" & dtb.Rows(nIndex).Item("FFieldAlias") & ";" & IIf(dtb.Rows(nIndex).Item("FCaption") = "", dtb.Rows(nIndex).Item("FFieldAlias"), dtb.Rows(nIndex).Item("FCaption"))
                    Next
                    Me.GridWhere.Cols("Item").ComboList = strFilterCmbList
                    dtb.Dispose()
                    dtb = Nothing

                    strSql = "Select FCaption,FTableAlias,FFieldName as FFieldAlias from t_r_sql_query_field Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=0 And FSort>0 Order by FIndex"
                    dtb = CnnMain.GetDataTable(strSql)
                    For nIndex = 0 To dtb.Rows.Count - 1
                        RowFilterField = Me.gridFields.Rows.Add
                        RowFilterField.Item("FCaption", True) = IIf(dtb.Rows(nIndex).Item("FCaption") = "", dtb.Rows(nIndex).Item("FFieldAlias"), dtb.Rows(nIndex).Item("FCaption"))
                        RowFilterField.Item("FTableAlias", True) = dtb.Rows(nIndex).Item("FTableAlias")
                        RowFilterField.Item("FFieldAlias", True) = dtb.Rows(nIndex).Item("FFieldAlias")
                        RowFilterField = Nothing
                    Next nIndex
                ElseIf obj2 = 1 OrElse obj2 = 2 Then
                    ' Styles 1 and 2: the pane shows the report's own parameters, but only when a
                    ' filter query is attached.
                    If AppendQueryID <> "" Then
                        SplC = New SplitContainer
                        SplC.Orientation = Orientation.Horizontal
                        SplC.Dock = DockStyle.Fill
                        AddHandler SplC.SplitterMoved, AddressOf Me.SplitContainer_SplitterMoved

                        If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=0 And FQueryID='" & Replace(QueryID, "'", "''") & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                            obj = New EasyGrid
                            Me.BuildParaGrid(QueryID, QueryTypeEnum.Report, "", QueryTypeEnum.Report, CType(obj, EasyGrid))
                        Else
                            obj = New Easy.Win.EasyWhere.ParasFilter
                            obj.QueryID = QueryID
                            obj.QueryType = ParameterTypeEnum.Report
                            obj.Parameters = Me.Parameters
                            obj.FilterParaDescFormat = Me.FilterParaDescFormat
                        End If
                        obj.Dock = DockStyle.Fill
                        SplC.Panel1.Controls.Add(CType(obj, System.Windows.Forms.Control))
                        SplC.Panel1.Tag = obj

                        GridWhere.Parent = SplC.Panel2
                        SplC.Panel2.Tag = GridWhere
                        Me.TabPageWhere.Controls.Add(SplC)
                        Me.TabPageWhere.Tag = SplC
                    End If
                    ' Here the condition fields come from the attached query under type 2, with no
                    ' FFilter restriction. This branch adds no rows to gridFields, so the sort tab
                    ' is removed below unless rows were already there.
                    strSql = "Select FCaption,FTableAlias,FFieldAlias=case when isnull(FFieldAlias,'')='' then FFieldName else FFieldAlias end from t_r_sql_query_field Where FQueryID='" & Replace(AppendQueryID, "'", "''") & "' And FQueryType=2 Order by FIndex"
                    dtbFields = CnnMain.GetDataTable(strSql)
                    strFilterCmbList = "000-无;(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                    For nCnt = 0 To dtbFields.Rows.Count - 1
                        strFilterCmbList = strFilterCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nCnt + 1)))) & (nCnt + 1) & "-" & dtbFields.Rows(nCnt).Item("FFieldAlias") & ";" & IIf(dtbFields.Rows(nCnt).Item("FCaption") = "", dtbFields.Rows(nCnt).Item("FFieldAlias"), dtbFields.Rows(nCnt).Item("FCaption"))
                    Next
                    Me.GridWhere.Cols("Item").ComboList = strFilterCmbList
                    dtbFields.Dispose()
                    dtbFields = Nothing
                End If

            Case QueryTypeEnum.BillBase
                ' For a bill header the first tab holds main-table conditions. Each detail grid of
                ' the template that is flagged for filtering gets its own extra tab further down.
                Me.TabControlWhere.TabPages(0).Text = EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String4", "主表条件")
                ' The parameter pane here depends on t_r_sql_para entries of type 4, while the
                ' pane style is still taken from t_r_sql_para_field.
                If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para Where FQueryType=" & 4 & " And FQueryID='" & Replace(QueryID, "'", "''") & "'") > 0 Then
                    SplC = New SplitContainer
                    SplC.Orientation = Orientation.Horizontal
                    SplC.Dock = DockStyle.Fill
                    AddHandler SplC.SplitterMoved, AddressOf Me.SplitContainer_SplitterMoved

                    If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=4 And FQueryID='" & Replace(QueryID, "'", "''") & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                        obj = New EasyGrid
                        Me.BuildParaGrid(QueryID, QueryTypeEnum.BillBase, "", QueryTypeEnum.Report, CType(obj, EasyGrid))
                    Else
                        obj = New Easy.Win.EasyWhere.ParasFilter
                        obj.QueryID = QueryID
                        obj.QueryType = QueryTypeEnum.BillBase
                        obj.Parameters = Me.Parameters
                        obj.FilterParaDescFormat = Me.FilterParaDescFormat
                    End If
                    obj.Dock = DockStyle.Fill
                    SplC.Panel1.Controls.Add(CType(obj, System.Windows.Forms.Control))
                    SplC.Panel1.Tag = obj

                    GridWhere.Parent = SplC.Panel2
                    SplC.Panel2.Tag = GridWhere
                    Me.TabPageWhere.Controls.Add(SplC)
                    Me.TabPageWhere.Tag = SplC
                End If
                dtbFilterGrid = CnnMain.GetDataTable("Select FGridID,FDescript from t_m_ctl_grid Where FTemplateID='" & Replace(QueryID, "'", "''") & "' And FFilter=1 Order by FFilterIndex,FTop,FLeft")
                ' nIndex starts at 1 once and is not reset per grid, so codes are unique across
                ' all detail tabs. If the first grid has three fields (001–003), the second starts
                ' at 004.
                nIndex = 1
                For i = 0 To dtbFilterGrid.Rows.Count - 1
                    TabP = New C1DockingTabPage
                    TabP.Text = IIf(dtbFilterGrid.Rows(i).Item("FDescript") = "", EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String5", "子表") & (i + 1), dtbFilterGrid.Rows(i).Item("FDescript")) & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String6", "条件")
                    Grid1 = New EasyGrid
                    Grid1.AllowDragging = AllowDraggingEnum.None
                    Grid1.AllowEditing = True
                    Grid1.SelectionMode = SelectionModeEnum.Default
                    Grid1.AllowSorting = AllowSortingEnum.None
                    Grid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
                    ' Copying GridWhere's column layout as a string and wiring the same handlers
                    ' makes each detail grid edit and behave like the main condition grid.
                    Grid1.Cols.FromString(Me.GridWhere.Cols.ToString)
                    Grid1.Dock = DockStyle.Fill
                    AddHandler Grid1.BeforeEdit, AddressOf Me.GridWhere_BeforeEdit
                    AddHandler Grid1.EnterCell, AddressOf Me.GridWhere_EnterCell
                    AddHandler Grid1.Click, AddressOf Me.GridWhere_Click
                    AddHandler Grid1.ItemChanged, AddressOf Me.GridWhere_ItemChanged
                    TabP.Controls.Add(Grid1)
                    TabP.Tag = Grid1
                    ' The Tag stores FGridID plus one. This tells the grid apart from the main
                    ' grid and records which template grid it filters.
                    Grid1.Tag = dtbFilterGrid.Rows(i).Item("FGridID") + 1
                    strSql = "Select FCaption=case when FDescript<>'' then FDescript else case when FCaption<>'' then FCaption else FFieldName end end,FFieldName as FFieldAlias,FExpression from t_m_ctl_gridcol where FTemplateID='" & Replace(QueryID, "'", "''") & "' And " & "FGridID=" & dtbFilterGrid.Rows(i).Item("FGridID") & " and FFilter=1 Order by FFilterIndex,FIndex"
                    dtb = CnnMain.GetDataTable(strSql)
                    strGridCmbList = "000-无;(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                    For Each Dr In dtb.Rows
                        ' The caption is cut to one "|"-separated piece with EasyFC's substring
                        ' helpers before it is added to the combo entry.
                        strGridCmbList = strGridCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nIndex)))) & nIndex & "-" & Dr.Item("FFieldAlias") & ";" & EasyFC.GetSubString(CStr(Dr.Item("FCaption")), "|", EasyFC.GetSubStringN(CStr(Dr.Item("FCaption")), "|"))
                        nIndex = nIndex + 1
                    Next
                    dtb.Dispose()
                    dtb = Nothing
                    Grid1.Cols("Item").ComboList = strGridCmbList

                    Me.TabControlWhere.TabPages.Add(TabP)
                Next

                ' Main-table filter fields come from the form controls. The caption falls back
                ' from FDescript to FLabelText without a trailing full-width or ASCII colon, then
                ' to FFieldName. Rows without a field name are excluded.
                strSql = "Select FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end,FFieldName as FFieldAlias,FDataType,FCtlClass,FColumnInfo,FSrcTable,FSrcField," & _
                    "isnull(FTextField,'') as FTextField,FUpdate,FExpression from t_m_ctl_base where FTemplateID='" & Replace(QueryID, "'", "''") & _
                    "' And FFilter=1 And FFieldName<>'' Order by FFilterIndex,FTop,FLeft,FVisible desc"
                dtb = CnnMain.GetDataTable(strSql)
                strGridCmbList = "000-无;(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                ' Numbering restarts at 1 because this list belongs to GridWhere, not to the
                ' detail tabs.
                nIndex = 1
                strUpdateTableName = CType(CnnMain.GetSingleValue("Select IsNull(FUpdateTableName,'') from t_m_form Where FTemplateID='" & Replace(QueryID, "'", "''") & "'"), String)
                For nCnt = 0 To dtb.Rows.Count - 1
                    strGridCmbList = strGridCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nIndex)))) & nIndex & "-" & dtb.Rows(nCnt).Item("FFieldAlias")
                    nIndex = nIndex + 1
                    ' A ComboBox field adds extra entries: each tab-separated segment of
                    ' FColumnInfo is split on ";" into key/value pairs, and those with Filter=True
                    ' become NNN-field.alias entries that use up further numbers. Example:
                    ' Customer as 001 with two filterable columns yields 002 and 003, and the next
                    ' field gets 004.
                    If dtb.Rows(nCnt).Item("FCtlClass") = "ComboBox" Then
                        strGridCmbList = strGridCmbList & ";" & dtb.Rows(nCnt).Item("FCaption")
                        For nStartIndex = 1 To EasyFC.GetSubStringN(CStr(dtb.Rows(nCnt).Item("FColumnInfo")), vbTab)
                            arrC = Split(EasyFC.GetSubString(CStr(dtb.Rows(nCnt).Item("FColumnInfo")), vbTab, CType(nStartIndex, Short)), ";")
                            If GetKeyValue(arrC, "Filter") = "True" Then
                                ' Query=True forces the column Name. Otherwise Alias is used, or
                                ' Name when Alias is blank.
                                strTextAlis = IIf(GetKeyValue(arrC, "Query") = "True", GetKeyValue(arrC, "Name"), IIf(GetKeyValue(arrC, "Alias") = "", GetKeyValue(arrC, "Name"), GetKeyValue(arrC, "Alias")))
                                strText = GetKeyValue(arrC, "Caption")
                                strGridCmbList = strGridCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nIndex)))) & nIndex & "-" & dtb.Rows(nCnt).Item("FFieldAlias") & "." & strTextAlis & ";" & IIf(strText = "", strTextAlis, strText)
                                nIndex = nIndex + 1
                            End If
                        Next nStartIndex
                    ElseIf dtb.Rows(nCnt).Item("FCtlClass") = "CheckBox" Then
                        ' A CheckBox whose caption is just its field name shows FColumnInfo as its
                        ' caption instead.
                        strGridCmbList = strGridCmbList & ";" & IIf(dtb.Rows(nCnt).Item("FCaption") = dtb.Rows(nCnt).Item("FFieldAlias"), dtb.Rows(nCnt).Item("FColumnInfo"), dtb.Rows(nCnt).Item("FCaption"))
                    Else
                        strGridCmbList = strGridCmbList & ";" & dtb.Rows(nCnt).Item("FCaption")
                    End If
                    ' Only fields flagged FUpdate become sort candidates.
                    If dtb.Rows(nCnt).Item("FUpdate") Then
                        RowFilterField = Me.gridFields.Rows.Add
                        If dtb.Rows(nCnt).Item("FCtlClass") = "CheckBox" Then
                            RowFilterField.Item("FCaption", True) = IIf(dtb.Rows(nCnt).Item("FCaption") = dtb.Rows(nCnt).Item("FFieldAlias"), dtb.Rows(nCnt).Item("FColumnInfo"), dtb.Rows(nCnt).Item("FCaption"))
                        Else
                            RowFilterField.Item("FCaption", True) = dtb.Rows(nCnt).Item("FCaption")
                        End If
                        ' A ComboBox that is backed by a source table is sorted by its text field.
                        ' The table alias is built as updateTable_srcTable_field_srcField.
                        If dtb.Rows(nCnt).Item("FCtlClass") = "ComboBox" AndAlso dtb.Rows(nCnt).Item("FSrcTable") <> "" Then
                            RowFilterField.Item("FTableAlias", True) = strUpdateTableName & "_" & dtb.Rows(nCnt).Item("FSrcTable") & "_" & dtb.Rows(nCnt).Item("FFieldAlias") & "_" & dtb.Rows(nCnt).Item("FSrcField")
                            RowFilterField.Item("FFieldAlias", True) = dtb.Rows(nCnt).Item("FTextField")
                        Else
                            ' If the expression holds "sql:", the field alias is the text after
                            ' it, up to "local:" when "local:" comes later. Example: "SQL:t.Qty
                            ' local:q" gives start 1 and end 11, and Mid(5, 6) returns "t.Qty "
                            ' with its trailing space. In this case the table alias cell is not
                            ' set. Searching the lower-cased copy keeps the positions valid for
                            ' the original text.
                            startIndex1 = InStr(LCase(dtb.Rows(nCnt).Item("FExpression")), "sql:")
                            If startIndex1 = 0 Then
                                RowFilterField.Item("FTableAlias", True) = strUpdateTableName
                                strFieldAlias = dtb.Rows(nCnt).Item("FFieldAlias")
                            Else
                                endIndex1 = InStr(LCase(dtb.Rows(nCnt).Item("FExpression")), "local:")
                                If startIndex1 > endIndex1 Or endIndex1 = 0 Then
                                    strFieldAlias = Mid(dtb.Rows(nCnt).Item("FExpression"), startIndex1 + 4)
                                Else
                                    strFieldAlias = Mid(dtb.Rows(nCnt).Item("FExpression"), startIndex1 + 4, endIndex1 - startIndex1 - 4)
                                End If
                            End If
                            RowFilterField.Item("FFieldAlias", True) = strFieldAlias
                        End If
                        RowFilterField = Nothing
                    End If
                Next
                Me.GridWhere.Cols("Item").ComboList = strGridCmbList

            Case QueryTypeEnum.BillDetail
                ' For a bill detail grid, only the grid identified by GridID is read. Captions
                ' fall back from FDescript to FCaption to FFieldName.
                strSql = "Select FCaption=case when FDescript<>'' then FDescript else case when FCaption<>'' then FCaption else FFieldName end end,FFieldName as FFieldAlias,FExpression from t_m_ctl_gridcol where FTemplateID='" & Replace(QueryID, "'", "''") & "' And " & "FGridID=" & GridID & " and FFilter=1 Order by FFilterIndex,FIndex"
                dtb = CnnMain.GetDataTable(strSql)
                strGridCmbList = "000-无;(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                For nCnt = 0 To dtb.Rows.Count - 1
                    strGridCmbList = strGridCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nCnt + 1)))) & (nCnt + 1) & "-" & dtb.Rows(nCnt).Item("FFieldAlias") & ";" & dtb.Rows(nCnt).Item("FCaption")
                    ' This value depends only on QueryID and GridID, so every row gets the same
                    ' table alias even though it is queried once per row.
                    strTableAlias = CType(CnnMain.GetSingleValue("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & Replace(QueryID, "'", "''") & "' And FGridID=" & GridID), String)
                    Row = Me.gridFields.Rows.Add
                    Row.Item("FCaption", True) = dtb.Rows(nCnt).Item("FCaption")
                    ' The "sql:"/"local:" parsing works the same way as for bill header fields.
                    startIndex1 = InStr(LCase(dtb.Rows(nCnt).Item("FExpression")), "sql:")
                    If startIndex1 = 0 Then
                        Row.Item("FTableAlias", True) = strTableAlias
                        strFieldAlias = dtb.Rows(nCnt).Item("FFieldAlias")
                    Else
                        endIndex1 = InStr(LCase(dtb.Rows(nCnt).Item("FExpression")), "local:")
                        If startIndex1 > endIndex1 Or endIndex1 = 0 Then
                            strFieldAlias = Mid(dtb.Rows(nCnt).Item("FExpression"), startIndex1 + 4)
                        Else
                            strFieldAlias = Mid(dtb.Rows(nCnt).Item("FExpression"), startIndex1 + 4, endIndex1 - startIndex1 - 4)
                        End If
                    End If
                    Row.Item("FFieldAlias", True) = strFieldAlias
                    Row = Nothing
                Next
                Me.GridWhere.Cols("Item").ComboList = strGridCmbList

            Case QueryTypeEnum.Basic
                ' Base data uses parameter type 3 to decide whether a parameter pane exists.
                If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para Where FQueryType=" & 3 & " And FQueryID='" & Replace(QueryID, "'", "''") & "'") > 0 Then
                    SplC = New SplitContainer
                    SplC.Orientation = Orientation.Horizontal
                    SplC.Dock = DockStyle.Fill
                    AddHandler SplC.SplitterMoved, AddressOf Me.SplitContainer_SplitterMoved
                    If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=3 And FQueryID='" & Replace(QueryID, "'", "''") & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                        obj = New EasyGrid
                        Me.BuildParaGrid(QueryID, QueryTypeEnum.Basic, "", QueryTypeEnum.Report, CType(obj, EasyGrid))
                    Else
                        obj = New Easy.Win.EasyWhere.ParasFilter
                        obj.QueryID = QueryID
                        obj.QueryType = QueryTypeEnum.Basic
                        obj.Parameters = Me.Parameters
                        obj.FilterParaDescFormat = Me.FilterParaDescFormat
                    End If
                    obj.Dock = DockStyle.Fill
                    SplC.Panel1.Controls.Add(CType(obj, System.Windows.Forms.Control))
                    SplC.Panel1.Tag = obj
                    GridWhere.Parent = SplC.Panel2
                    SplC.Panel2.Tag = GridWhere
                    Me.TabPageWhere.Controls.Add(SplC)
                    Me.TabPageWhere.Tag = SplC
                End If
                ' The item class's SQL table name serves as the default table alias and, for other
                ' languages, as the prefix of the t_LanguageData key.
                strUpdateTableName = CType(CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(QueryID, "'", "''") & "'"), String)
                If EasyUser.IsDefaultLanguage Then
                    strSql = "Select FName As FCaption,FSQLColumnName As FFieldAlias,FSrcTable,FSrcField,FFilterField,FExpress From t_ItemPropDesc Where FItemClassID='" & Replace(QueryID, "'", "''") & "' And FFilter=1 Order by FIndex"
                Else
                    ' Translated captions are joined by the key "table.column" for the current
                    ' language and class 1. IsNull falls back to FName when no translation exists.
                    strSql = "Select IsNull(l.FText,a.FName) as FCaption,a.FSQLColumnName As FFieldAlias,a.FSrcTable,a.FSrcField,a.FFilterField,a.FExpress from t_ItemPropDesc a left " & "outer join t_LanguageData l on " & "l.FKey='" & Replace(strUpdateTableName, "'", "''") & ".'+" & "a.FSQLColumnName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(QueryID, "'", "''") & "' and a.FFilter=1 Order by a.FIndex"
                End If
                dtb = CnnMain.GetDataTable(strSql)
                strFilterCmbList = "000-无;(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                For nIndex = 0 To dtb.Rows.Count - 1
                    strFilterCmbList = strFilterCmbList & "|" & Strings.Left("000", 3 - Len(Trim(Str(nIndex + 1)))) & (nIndex + 1) & "-" & dtb.Rows(nIndex).Item("FFieldAlias") & ";" & dtb.Rows(nIndex).Item("FCaption")
                    RowFilterField = Me.gridFields.Rows.Add
                    RowFilterField.Item("FCaption", True) = dtb.Rows(nIndex).Item("FCaption")
                    ' A property that references another table through its FID is sorted by its
                    ' filter field, under the table alias "alias_FID".
                    If dtb.Rows(nIndex).Item("FSrcTable") <> "" AndAlso UCase(dtb.Rows(nIndex).Item("FSrcField")) = "FID" Then
                        RowFilterField.Item("FTableAlias", True) = dtb.Rows(nIndex).Item("FFieldAlias") & "_" & dtb.Rows(nIndex).Item("FSrcField")
                        RowFilterField.Item("FFieldAlias", True) = dtb.Rows(nIndex).Item("FFilterField")
                    Else
                        ' Otherwise the "sql:"/"local:" rules apply to FExpress.
                        startIndex2 = InStr(LCase(dtb.Rows(nIndex).Item("FExpress")), "sql:")
                        If startIndex2 = 0 Then
                            RowFilterField.Item("FTableAlias", True) = strUpdateTableName
                            strFieldAlias = dtb.Rows(nIndex).Item("FFieldAlias")
                        Else
                            endIndex2 = InStr(LCase(dtb.Rows(nIndex).Item("FExpress")), "local:")
                            If startIndex2 > endIndex2 Or endIndex2 = 0 Then
                                strFieldAlias = Mid(dtb.Rows(nIndex).Item("FExpress"), startIndex2 + 4)
                            Else
                                strFieldAlias = Mid(dtb.Rows(nIndex).Item("FExpress"), startIndex2 + 4, endIndex2 - startIndex2 - 4)
                            End If
                        End If
                        RowFilterField.Item("FFieldAlias", True) = strFieldAlias
                    End If
                    RowFilterField = Nothing
                Next
                Me.GridWhere.Cols("Item").ComboList = strFilterCmbList
        End Select

        ' The sort tab is dropped when the caller hides it or no sort field was found. Otherwise
        ' the grid is scrolled to its first row.
        If Me.HideSortList Or Me.gridFields.Rows.Count = 0 Then
            Me.TabControl1.TabPages.Remove(Me.tbpOrderBy)
        Else
            Me.gridFields.ScrollToRow(0)
        End If

        If Not EasyUser.Skin Is Nothing Then
            EasyUser.SetSkin(Me)
            Me.C1ContextMenu1.BackColor = EasyUser.Skin.CommandBackColor
            ' SplC is Nothing when no parameter pane was created, so only an existing splitter
            ' gets the form colour.
            If Not SplC Is Nothing Then
                SplC.BackColor = EasyUser.Skin.FormBackColor
            End If
        End If

        ' The scheme key has the form "w-" plus type, query ID and optional attached filter ID.
        ' For example, type 3, query "Cust" and no attached ID give "w-3-Cust".
        strFilterID = "w-" & CType(QueryType, Integer) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
        If Not SplC Is Nothing Then
            ' The stored distance, or the current one, is applied here. The "-SplD" read further
            ' down uses this value as its default and overrides it.
            SplC.SplitterDistance = EasyUser.ReadLocalValue(strFilterID, SplC.SplitterDistance)
        End If

        ' The default scheme is always the first private node. Image index 5 is used for every
        ' scheme node.
        Node = Me.TreeView1.Nodes(0).Nodes.Add("默认方案", EasyUser.GetLanguageText("Report.CustomFilter.DefaultProj", "默认方案"))
        Node.ImageIndex = 5
        Node.SelectedImageIndex = 5
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then
            Try
                ' If reading t_filterproj fails for any reason, the three scheme tables are
                ' created and the read is retried. A failure during creation is not caught.
                dtbFields = CnnLocal.GetDataTable("Select * from t_filterproj Where FFilterID='" & Replace(strFilterID, "'", "''") & "' And FProjName<>'默认方案'")
            Catch ex As Exception
                strSql = "CREATE TABLE `t_filterproj` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FIndex` Long NULL)"
                CnnLocal.Execute(strSql)
                strSql = "CREATE TABLE `t_filterprojDetail` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FGridID` Long NOT NULL, `FIndex` Long NOT NULL, `FJoin` VarChar (50) NULL, `FFieldAlias` LongText NULL, `FOperater` VarChar (50) NULL, `FInputValue` LongText NULL, `FReturnValue` LongText NULL, `FDescriptValue` LongText NULL)"
                CnnLocal.Execute(strSql)
                strSql = "CREATE TABLE `t_filterprojSortFields` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FIndex` Long NOT NULL, `FTableAlias` LongText NOT NULL, `FFieldAlias` LongText NOT NULL, `FSortType` VarChar (4) NULL)"
                CnnLocal.Execute(strSql)
                dtbFields = CnnLocal.GetDataTable("Select * from t_filterproj Where FFilterID='" & Replace(strFilterID, "'", "''") & "' And FProjName<>'默认方案'")
            End Try
            ' Each saved scheme except the default becomes a private node, with the scheme name as
            ' both key and text.
            For Each Dr In dtbFields.Rows
                Node = Me.TreeView1.Nodes(0).Nodes.Add(Dr!FProjName, Dr!FProjName)
                Node.ImageIndex = 5
                Node.SelectedImageIndex = 5
            Next
        End If
        ' The local connection is released whether or not a config connection was found.
        CnnLocal.Dispose()
        CnnLocal = Nothing

        Me.TreeView1.Nodes(0).Expand()
        Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0).Nodes(0)
        ' A blank child makes the shared-schemes node show as expandable, although nothing is
        ' loaded for it in this handler.
        Me.TreeView1.Nodes(1).Nodes.Add("")

        ' Restoring values only applies when a parameter pane was built. With Option Strict off,
        ' the With blocks use late binding on the Tag objects.
        If TypeOf Me.TabPageWhere.Tag Is SplitContainer Then
            With Me.TabPageWhere.Tag
                .SplitterDistance = EasyUser.ReadLocalValue(strFilterID & "-SplD", .SplitterDistance)
                If TypeOf .Panel1.Tag Is EasyGrid Then
                    ' Parameters are matched to grid rows by position, so the collection must hold
                    ' at least as many entries as the grid has rows, in the same order.
                    If Not Parameters Is Nothing Then
                        With .Panel1.Tag
                            For nCnt = 0 To .Rows.Count - 1
                                .Item(nCnt, "Operater") = Parameters(nCnt).Operator
                                .Item(nCnt, "InputValue") = Parameters(nCnt).InputValue
                                .Item(nCnt, "ReturnValue") = Parameters(nCnt).Value
                                .Item(nCnt, "DescriptValue") = Parameters(nCnt).Descript
                            Next
                        End With
                    End If
                Else
                    With CType(.Panel1.Tag, ParasFilter)
                        ' If the caller gave no Parameters, the form adopts the control's own
                        ' collection before SetValues fills the control.
                        If Parameters Is Nothing Then
                            Parameters = .Parameters
                        End If
                        .SetValues()
                    End With
                End If
            End With
        End If

        ' The extend-filter commands follow the caller's flags, and then the flags are reset to
        ' False. A later load shows them only if the flags are set again.
        Me.cmdFilterExpandMgr.Visible = FilterExpandSupport
        Me.cmdSaveAsFilterExpand.Visible = FilterExpandSupport
        FilterExpandSupport = False
        Me.cmdFilterExpandMgr.UserData = FilterExpandToMyReportsAllow
        FilterExpandToMyReportsAllow = False

        ' A requested non-default scheme is loaded from the main database's t_filterexpand under
        ' the "e-" key, built like the "w-" key. FilterProjName is cleared afterwards so the
        ' request applies only once.
        If FilterProjName <> "" AndAlso FilterProjName <> "默认方案" Then
            If CnnMain.GetSingleValue("Select count(*) from t_filterexpand Where FFilterID='" & Replace("e-" & CType(QueryType, Integer) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, ""), "'", "''") & "' And FprojID='" & Replace(FilterProjName, "'", "''") & "'") > 0 Then
                Me.ReadFilterProj(CnnMain, FilterProjName, "e-" & CType(QueryType, Integer) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, ""), Me.InitSetParaGrid)
            End If
            FilterProjName = ""
        End If
    End Sub

End Class
