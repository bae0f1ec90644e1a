' Builds the custom-filter dialog when it loads. It localizes the form, then, depending on
' QueryType, reads field metadata through the main connection to fill the condition grid's Item
' drop-down and the sort-field grid. Where the query or report has parameters, it splits the
' condition tab into a parameter panel above the condition grid, and bill templates get one extra
' condition tab per filterable detail grid, cloned from GridWhere and wired to its handlers. It
' then restores splitter positions from values stored under a filter ID, lists saved private
' schemes from a local Access database (creating its tables when the first read fails), pushes
' preset Parameters into the parameter panel, and consumes one-shot ModMain flags for the
' filter-expansion commands and a preselected scheme. SqlLiteral quotes the string values spliced
' into the SQL texts.
Imports Easy.Win.EasyWhere.ModWhere
Imports Easy.Win.EasyGrid


Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the setup in one pass, and the order matters because later steps read what earlier ones
    ''' built. The splitter m, if any, must exist before skin colours and splitter distances are
    ''' applied. TabPageWhere.Tag must already point at either GridWhere or the splitter before
    ''' parameter values are pushed in near the end.
    ''' </summary>
    Private Sub frmGetWhere_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Translation is skipped for the default language, so the designer texts and the Chinese
        ' fallback strings given to GetLanguageText stay in place.
        If Not ModMain.EasyUser.IsDefaultLanguage Then
            ModMain.EasyUser.SetFormLanguage("Report.FilterDialog.CustomFilter", Me)
            TreeView1.Nodes.Item(0).Text = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PrivateProject", "私有方案")
            TreeView1.Nodes.Item(1).Text = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PublicProject", "共享方案")
            ModMain.EasyUser.SetCommandLanguage("Report.FilterDialog.CustomFilter.Menu", C1CommandHolder1)
            ModMain.EasyUser.SetObjectLanguage("Report.FilterDialog.CustomFilter.pnlEditbtn", Me.pnlEditbtn)
        End If

        ' Default tag: the condition tab hosts GridWhere directly. Each branch that adds a
        ' parameter panel replaces this with the SplitContainer, and the code after the Select
        ' tests the tag's type to decide whether parameters must be restored.
        TabPageWhere.Tag = GridWhere

        ' FGridParas is an Object because it holds either an EasyGrid or a ParasFilter. QueryID,
        ' Parameters, Dock and the other members are reached by late binding, so a renamed member
        ' on either class only fails at run time.
        Dim FQueryType As Int16, FParaSwitch As Boolean
        Dim FGridParas As Object
        Dim j As Integer, FWhere As DataTable
        Dim m As SplitContainer
        Dim i As Integer
        Dim sFQueryID As String
        Dim sSQL As String

        ' Each branch fills the Item drop-down of its condition grid and, where it applies, the
        ' sort-field list and a parameter panel.
        Select Case QueryType
            Case QueryTypeEnum.CustomQuery, QueryTypeEnum.CustomFilter
                'CustomQuery 和 CustomFilter 要判断外接的条件是1号还是11号
                If AppendQueryID = "" Then
                    ' The caller gave no appended query, so the query's own parameter fields are
                    ' looked up under its type offset by 10. If any exist, the query itself
                    ' becomes the appended query and the parameter panel below is built from them.
                    FQueryType = QueryType + 10
                    If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=" & FQueryType & " And FQueryID='" & SqlLiteral(QueryID) & "'") > 0 Then AppendQueryID = QueryID
                Else
                    ' Parameter fields of a caller-supplied appended query are always read under
                    ' type 1.
                    FQueryType = 1
                End If

                '5.5.0增加Query后的Where参数（如账面查询、汇总查询和动态查询）
                If AppendQueryID <> "" Then
                    ' The parameter panel goes in the top pane of a horizontal splitter and
                    ' GridWhere moves to the bottom pane. Each pane's Tag points at its control,
                    ' so later code can find them without knowing which kind of parameter control
                    ' was built.
                    m = New SplitContainer
                    m.Orientation = Orientation.Horizontal
                    m.Dock = DockStyle.Fill
                    AddHandler m.SplitterMoved, AddressOf SplitContainer_SplitterMoved

                    ' A plain EasyGrid filled by BuildParaGrid is used unless at least one
                    ' parameter field has an FStyle beginning with 'Use:1'. In that case a
                    ' ParasFilter is set up with the query, the type, the current Parameters and
                    ' the description format.
                    If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=" & FQueryType & " And FQueryID='" & SqlLiteral(AppendQueryID) & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                        FGridParas = New EasyGrid
                        BuildParaGrid(AppendQueryID, FQueryType, FGridParas)
                    Else
                        FGridParas = New ParasFilter()
                        FGridParas.QueryID = AppendQueryID
                        FGridParas.QueryType = FQueryType
                        FGridParas.Parameters = Parameters
                        FGridParas.FilterParaDescFormat = FilterParaDescFormat
                    End If
                    FGridParas.Dock = DockStyle.Fill
                    m.Panel1.Controls.Add(FGridParas)
                    m.Panel1.Tag = FGridParas

                    ' Reparenting GridWhere takes it out of TabPageWhere, so the tab ends up
                    ' holding only the splitter added next.
                    GridWhere.Parent = m.Panel2
                    m.Panel2.Tag = GridWhere
                    TabPageWhere.Controls.Add(m)
                    ' From here on the tab's Tag is the splitter, which makes the
                    ' parameter-restoring block near the end run.
                    TabPageWhere.Tag = m
                End If

                ' Only fields flagged FFilter=1 are offered as conditions. A blank FFieldAlias
                ' falls back to FFieldName inside the SQL, so the FFieldAlias column is always the
                ' one read for the keys.
                sSQL = "Select FCaption,FTableAlias,FFieldAlias=case when isnull(FFieldAlias,'')='' then FFieldName else FFieldAlias end from t_r_sql_query_field Where FQueryID='" & SqlLiteral(QueryID) & "' And FQueryType=" & QueryType & " And FFilter=1 Order by FIndex"

                FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                ' The drop-down always starts with a '000' entry meaning no field, so an empty
                ' field table still leaves one selectable item.
                sFQueryID = "000-无;(" & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                For i = 0 To FWhere.Rows.Count - 1
                    ' Each entry is 'NNN-alias;caption' with the position zero-padded to three
                    ' digits. For the 7th field, Str gives ' 7', Trim gives '7' and Left('000', 2)
                    ' gives '00'; with alias FQty and caption Qty the entry is '007-FQty;Qty'.
                    ' Entries are joined by '|', and a blank caption shows the alias.
                    sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(i + 1)))) & (i + 1) & "-" & FWhere.Rows(i)("FFieldAlias") & ";" & IIf(FWhere.Rows(i)("FCaption") = "", FWhere.Rows(i)("FFieldAlias"), FWhere.Rows(i)("FCaption"))
                Next i
                GridWhere.Cols("Item").ComboList = sFQueryID
                FWhere.Dispose()
                FWhere = Nothing
                ' Sort candidates are a separate set (FSort>0) and use the raw FFieldName, not the
                ' alias fallback applied to the filter list above.
                sSQL = "Select FCaption,FTableAlias,FFieldName as FFieldAlias from t_r_sql_query_field Where FQueryID='" & SqlLiteral(QueryID) & "' And FQueryType=" & QueryType & " And FSort>0 Order by FIndex"
                FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                For i = 0 To FWhere.Rows.Count - 1
                    With gridFields.Rows.Add
                        ' A blank caption falls back to the field name, so the sort row still
                        ' shows a label.
                        .Item("FCaption", True) = IIf(FWhere.Rows(i)("FCaption") = "", FWhere.Rows(i)("FFieldAlias"), FWhere.Rows(i)("FCaption"))
                        .Item("FTableAlias", True) = FWhere.Rows(i)("FTableAlias")
                        .Item("FFieldAlias", True) = FWhere.Rows(i)("FFieldAlias")
                    End With
                Next i
            Case QueryTypeEnum.Report
                '20120301将主表参数判断移入最外层,先确定主表部分，再确定append部分.
                AppendQueryID = ModMain.CnnMain.GetSingleValue("Select isnull(FFilterQueryID,'') from t_r_main Where FReportID='" & SqlLiteral(QueryID) & "'")
                ' FReportStyle picks the layout. Style 0 takes conditions from the report's own
                ' fields, and styles 1 and 2 take them from the appended query's fields. Any other
                ' value leaves the drop-down and the sort list untouched.
                Select Case ModMain.CnnMain.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & SqlLiteral(QueryID) & "'")
                    Case 0 '普通报表
                        ' FParaSwitch records whether the report has its own parameter fields
                        ' under type 0.
                        If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=0 And FQueryID='" & SqlLiteral(QueryID) & "'") > 0 Then
                            FParaSwitch = True
                        End If
                        If FParaSwitch OrElse AppendQueryID <> "" Then
                            Dim FParaQueryID As String, FParaType As ParameterTypeEnum
                            m = New SplitContainer
                            m.Orientation = Orientation.Horizontal
                            m.Dock = DockStyle.Fill
                            AddHandler m.SplitterMoved, AddressOf SplitContainer_SplitterMoved
                            ' When both exist, the report's own parameters win and the appended
                            ' query's parameters are not shown. The appended query feeds the panel
                            ' only when the report has none.
                            If FParaSwitch Then
                                FParaQueryID = QueryID
                                FParaType = ParameterTypeEnum.Report
                            Else
                                FParaQueryID = AppendQueryID
                                FParaType = ParameterTypeEnum.Custom
                            End If

                            If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=" & FParaType & " And FQueryID='" & SqlLiteral(FParaQueryID) & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                                FGridParas = New EasyGrid
                                BuildParaGrid(FParaQueryID, FParaType, FGridParas)
                            Else
                                FGridParas = New ParasFilter()
                                FGridParas.QueryID = FParaQueryID
                                FGridParas.QueryType = FParaType
                                FGridParas.Parameters = Parameters
                                FGridParas.FilterParaDescFormat = FilterParaDescFormat
                            End If
                            FGridParas.Dock = DockStyle.Fill
                            m.Panel1.Controls.Add(FGridParas)
                            m.Panel1.Tag = FGridParas

                            GridWhere.Parent = m.Panel2
                            m.Panel2.Tag = GridWhere
                            TabPageWhere.Controls.Add(m)
                            TabPageWhere.Tag = m
                        End If

                        ' Style 0 mirrors the custom-query branch but reads query type 0 for both
                        ' filter and sort fields.
                        sSQL = "Select FCaption,FTableAlias,FFieldAlias=case when isnull(FFieldAlias,'')='' then FFieldName else FFieldAlias end from t_r_sql_query_field Where FQueryID='" & SqlLiteral(QueryID) & "' And FQueryType=0 And FFilter=1 Order by FIndex"
                        FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                        sFQueryID = "000-无;(" & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                        For i = 0 To FWhere.Rows.Count - 1
                            sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(i + 1)))) & (i + 1) & "-" & FWhere.Rows(i)("FFieldAlias") & ";" & IIf(FWhere.Rows(i)("FCaption") = "", FWhere.Rows(i)("FFieldAlias"), FWhere.Rows(i)("FCaption"))
                        Next i
                        GridWhere.Cols("Item").ComboList = sFQueryID
                        FWhere.Dispose()
                        FWhere = Nothing

                        sSQL = "Select FCaption,FTableAlias,FFieldName as FFieldAlias from t_r_sql_query_field Where FQueryID='" & SqlLiteral(QueryID) & "' And FQueryType=0 And FSort>0 Order by FIndex"
                        FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                        For i = 0 To FWhere.Rows.Count - 1
                            With gridFields.Rows.Add
                                .Item("FCaption", True) = IIf(FWhere.Rows(i)("FCaption") = "", FWhere.Rows(i)("FFieldAlias"), FWhere.Rows(i)("FCaption"))
                                .Item("FTableAlias", True) = FWhere.Rows(i)("FTableAlias")
                                .Item("FFieldAlias", True) = FWhere.Rows(i)("FFieldAlias")
                            End With
                        Next i

                    Case 1, 2 '帐簿报表
                        ' Here the splitter depends on an appended query existing, yet the
                        ' parameter panel is built from the report's own QueryID under type 0.
                        If AppendQueryID <> "" Then
                            m = New SplitContainer
                            m.Orientation = Orientation.Horizontal
                            m.Dock = DockStyle.Fill
                            AddHandler m.SplitterMoved, AddressOf SplitContainer_SplitterMoved

                            If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=0 And FQueryID='" & SqlLiteral(QueryID) & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                                FGridParas = New EasyGrid
                                BuildParaGrid(QueryID, QueryTypeEnum.Report, FGridParas)
                            Else
                                FGridParas = New ParasFilter()
                                FGridParas.QueryID = QueryID
                                FGridParas.QueryType = ParameterTypeEnum.Report
                                FGridParas.Parameters = Parameters
                                FGridParas.FilterParaDescFormat = FilterParaDescFormat
                            End If
                            FGridParas.Dock = DockStyle.Fill
                            m.Panel1.Controls.Add(FGridParas)
                            m.Panel1.Tag = FGridParas

                            GridWhere.Parent = m.Panel2
                            m.Panel2.Tag = GridWhere
                            TabPageWhere.Controls.Add(m)
                            TabPageWhere.Tag = m
                        End If
                        ' The drop-down lists every type-2 field of the appended query, with no
                        ' FFilter restriction; with no appended query it holds only the '000'
                        ' entry. This branch adds no sort fields, so the sort tab is removed below
                        ' unless gridFields already has rows.
                        sSQL = "Select FCaption,FTableAlias,FFieldAlias=case when isnull(FFieldAlias,'')='' then FFieldName else FFieldAlias end from t_r_sql_query_field Where FQueryID='" & SqlLiteral(AppendQueryID) & "' And FQueryType=2 Order by FIndex"
                        FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                        sFQueryID = "000-无;(" & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                        For i = 0 To FWhere.Rows.Count - 1
                            sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(i + 1)))) & (i + 1) & "-" & FWhere.Rows(i)("FFieldAlias") & ";" & IIf(FWhere.Rows(i)("FCaption") = "", FWhere.Rows(i)("FFieldAlias"), FWhere.Rows(i)("FCaption"))
                        Next i
                        GridWhere.Cols("Item").ComboList = sFQueryID
                        FWhere.Dispose()
                        FWhere = Nothing
                End Select
            Case QueryTypeEnum.BillBase
                ' Bills split conditions over tabs. The first tab is relabelled as the main-table
                ' condition tab, and one tab per filterable detail grid is added after it.
                TabControlWhere.TabPages.Item(0).Text = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String4", "主表条件")

                ' The panel appears when t_r_sql_para has type-4 rows for this template. The
                ' 'Use:1' test on t_r_sql_para_field then picks the control as in the other
                ' branches.
                If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para Where FQueryType=" & 4 & " And FQueryID='" & SqlLiteral(QueryID) & "'") > 0 Then
                    m = New SplitContainer
                    m.Orientation = Orientation.Horizontal
                    m.Dock = DockStyle.Fill
                    AddHandler m.SplitterMoved, AddressOf SplitContainer_SplitterMoved

                    If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=4 And FQueryID='" & SqlLiteral(QueryID) & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                        FGridParas = New EasyGrid
                        BuildParaGrid(QueryID, QueryTypeEnum.BillBase, FGridParas)
                    Else
                        FGridParas = New ParasFilter()
                        FGridParas.QueryID = QueryID
                        FGridParas.QueryType = QueryTypeEnum.BillBase
                        FGridParas.Parameters = Parameters
                        FGridParas.FilterParaDescFormat = FilterParaDescFormat
                    End If
                    FGridParas.Dock = DockStyle.Fill
                    m.Panel1.Controls.Add(FGridParas)
                    m.Panel1.Tag = FGridParas

                    GridWhere.Parent = m.Panel2
                    m.Panel2.Tag = GridWhere
                    TabPageWhere.Controls.Add(m)
                    TabPageWhere.Tag = m
                End If

                Dim FGrid As DataTable
                Dim FGridID As Integer, tpage As C1.Win.C1Command.C1DockingTabPage, gridWhere2 As EasyGrid
                ' Grids with equal FFilterIndex are ordered by their top and then left position,
                ' keeping their on-screen order.
                FGrid = ModMain.CnnMain.GetDataTable("Select FGridID,FDescript from t_m_ctl_grid Where FTemplateID='" & SqlLiteral(QueryID) & "' And FFilter=1 Order by FFilterIndex,FTop,FLeft")
                '如果有两个表格,FFilterIndex都为1，那么FTop、FLeft都是一样的
                FGridID = 1
                ' FGridID here is the running entry number for the drop-downs. It is set to 1 once
                ' before this loop and not reset per grid, so if the first grid has 3 filter
                ' columns and the second has 2, they use 001–003 and 004–005.
                For j = 0 To FGrid.Rows.Count - 1
                    tpage = New C1.Win.C1Command.C1DockingTabPage()
                    ' The tab caption is the grid's FDescript, or, when that is blank, the 'detail
                    ' table' text plus a 1-based counter; the 'condition' text is appended either
                    ' way.
                    tpage.Text = IIf(FGrid.Rows(j)("FDescript") = "", ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String5", "子表") & (j + 1), FGrid.Rows(j)("FDescript")) & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String6", "条件")

                    gridWhere2 = New EasyGrid
                    gridWhere2.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
                    gridWhere2.AllowEditing = True '仅表体区开放
                    gridWhere2.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Default
                    gridWhere2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                    gridWhere2.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
                    ' Copying GridWhere's column layout through its string form makes the Item
                    ' column exist before its ComboList is set further down.
                    gridWhere2.Cols.FromString(GridWhere.Cols.ToString)
                    gridWhere2.Dock = DockStyle.Fill

                    ' The detail grids share GridWhere's handlers for editing, cell entry, clicks
                    ' and item changes, so a change to those handlers affects every condition tab.
                    AddHandler gridWhere2.BeforeEdit, New EasyGrid.BeforeEditEventHandler(AddressOf GridWhere_BeforeEdit)
                    AddHandler gridWhere2.EnterCell, New EasyGrid.EnterCellEventHandler(AddressOf GridWhere_EnterCell)
                    AddHandler gridWhere2.Click, New EasyGrid.ClickEventHandler(AddressOf GridWhere_Click)
                    AddHandler gridWhere2.ItemChanged, New EasyGrid.ItemChangedEventHandler(AddressOf GridWhere_ItemChanged)
                    tpage.Controls.Add(gridWhere2)
                    tpage.Tag = gridWhere2
                    ' The grid's Tag is the template's FGridID plus one, so FGridID 1 gives tag 2.
                    gridWhere2.Tag = FGrid.Rows(j)("FGridID") + 1
                    ' The caption falls back in SQL from FDescript to FCaption to FFieldName.
                    sSQL = "Select FCaption=case when FDescript<>'' then FDescript else case when FCaption<>'' then FCaption else FFieldName end end,FFieldName as FFieldAlias,FExpression from t_m_ctl_gridcol where FTemplateID='" & SqlLiteral(QueryID) & "' And " & "FGridID=" & FGrid.Rows(j)("FGridID") & " and FFilter=1 Order by FFilterIndex,FIndex"
                    FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                    sFQueryID = "000-无;(" & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                    For Each r As DataRow In FWhere.Rows
                        ' The shown caption is a '|'-delimited piece of FCaption picked with the
                        ' EasyFC helpers, while the key uses the plain field name.
                        sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(FGridID)))) & FGridID & "-" & r("FFieldAlias") & ";" & EasyFC.GetSubString(r("FCaption"), "|", EasyFC.GetSubStringN(r("FCaption"), "|"))
                        FGridID = FGridID + 1
                    Next
                    FWhere.Dispose()
                    FWhere = Nothing
                    gridWhere2.Cols("Item").ComboList = sFQueryID
                    TabControlWhere.TabPages.Add(tpage)
                Next

                ' Takes main-table controls that have a field name and FFilter=1. The caption is
                ' FDescript, else FLabelText with one trailing ASCII or full-width colon
                ' (ChrW(65306) is U+FF1A) removed, else FFieldName, so a label 'Amount：' shows as
                ' 'Amount'.
                sSQL = "Select FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='" & ChrW(65306) & "' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end,FFieldName as FFieldAlias,FDataType,FCtlClass,FColumnInfo,FSrcTable,FSrcField,isnull(FTextField,'') as FTextField,FUpdate,FExpression from t_m_ctl_base where FTemplateID='" & SqlLiteral(QueryID) & "' And FFilter=1 And FFieldName<>'' Order by FFilterIndex,FTop,FLeft,FVisible desc"

                FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                sFQueryID = "000-无;(" & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                ' Numbering restarts at 001 for the main-table drop-down, independent of the
                ' detail grids.
                FGridID = 1
                ' The form's update table becomes the table alias of plain main-table sort fields;
                ' it is empty when none is set.
                Dim FTableAlias As String = ModMain.CnnMain.GetSingleValue("Select IsNull(FUpdateTableName,'') from t_m_form Where FTemplateID='" & SqlLiteral(QueryID) & "'")
                For j = 0 To FWhere.Rows.Count - 1

                    sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(FGridID)))) & FGridID & "-" & FWhere.Rows(j)("FFieldAlias")
                    FGridID = FGridID + 1
                    ' A ComboBox control adds its own entry plus one sub-entry per filterable
                    ' column, and each sub-entry also takes the next number.
                    If FWhere.Rows(j)("FCtlClass") = "ComboBox" Then
                        sFQueryID = sFQueryID & ";" & FWhere.Rows(j)("FCaption")
                        Dim ColumnInfo() As String, l As Integer
                        Dim FFieldName As String, FFieldCaption As String
                        ' FColumnInfo holds tab-separated column descriptions, each a
                        ' ';'-separated list read through GetKeyValue. Only columns with
                        ' Filter=True become entries.
                        For l = 1 To EasyFC.GetSubStringN(FWhere.Rows(j)("FColumnInfo"), vbTab)
                            ColumnInfo = Split(EasyFC.GetSubString(FWhere.Rows(j)("FColumnInfo"), vbTab, l), ";")
                            If GetKeyValue(ColumnInfo, "Filter") = "True" Then
                                ' The sub-field is Name when Query=True; otherwise it is Alias,
                                ' falling back to Name when Alias is blank. Entry 5 for control
                                ' field FCustID and column FName gives '005-FCustID.FName;'
                                ' followed by the caption, or by the column name when the caption
                                ' is blank.
                                FFieldName = IIf(GetKeyValue(ColumnInfo, "Query") = "True", GetKeyValue(ColumnInfo, "Name"), IIf(GetKeyValue(ColumnInfo, "Alias") = "", GetKeyValue(ColumnInfo, "Name"), GetKeyValue(ColumnInfo, "Alias")))
                                FFieldCaption = GetKeyValue(ColumnInfo, "Caption")
                                sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(FGridID)))) & FGridID & "-" & FWhere.Rows(j)("FFieldAlias") & "." & FFieldName & ";" & IIf(FFieldCaption = "", FFieldName, FFieldCaption)
                                FGridID = FGridID + 1
                            End If
                        Next
                    ElseIf FWhere.Rows(j)("FCtlClass") = "CheckBox" Then
                        ' When a check box's caption collapsed to its field name (no description
                        ' or label), FColumnInfo is shown instead.
                        sFQueryID = sFQueryID & ";" & IIf(FWhere.Rows(j)("FCaption") = FWhere.Rows(j)("FFieldAlias"), FWhere.Rows(j)("FColumnInfo"), FWhere.Rows(j)("FCaption"))
                    Else
                        sFQueryID = sFQueryID & ";" & FWhere.Rows(j)("FCaption")
                    End If

                    ' Only controls with FUpdate set are offered as sort fields; the filter
                    ' entries above are added regardless.
                    If FWhere.Rows(j)("FUpdate") Then
                        With gridFields.Rows.Add
                            If FWhere.Rows(j)("FCtlClass") = "CheckBox" Then
                                .Item("FCaption", True) = IIf(FWhere.Rows(j)("FCaption") = FWhere.Rows(j)("FFieldAlias"), FWhere.Rows(j)("FColumnInfo"), FWhere.Rows(j)("FCaption"))
                            Else
                                .Item("FCaption", True) = FWhere.Rows(j)("FCaption")
                            End If
                            ' A ComboBox bound to a source table sorts on its display text. The
                            ' alias joins update table, source table, field and source field with
                            ' '_', for example 't_Bill_t_Cust_FCustID_FID', and the field is
                            ' FTextField.
                            If FWhere.Rows(j)("FCtlClass") = "ComboBox" AndAlso FWhere.Rows(j)("FSrcTable") <> "" Then
                                .Item("FTableAlias", True) = FTableAlias & "_" & FWhere.Rows(j)("FSrcTable") & "_" & FWhere.Rows(j)("FFieldAlias") & "_" & FWhere.Rows(j)("FSrcField")
                                .Item("FFieldAlias", True) = FWhere.Rows(j)("FTextField")
                            Else
                                Dim FFieldExpress = LCase(FWhere.Rows(j)("FExpression")), IndexStr As Integer,
                                    FFieldNameExpress As String,
                                   IndexLocal As Integer
                                ' The detail and basic branches parse expressions the same way.
                                ' Without 'sql:' (any case), the field sorts under the form's
                                ' table alias by its own name. With it, the text after 'sql:'
                                ' becomes the field expression and no table alias is set.
                                IndexStr = InStr(FFieldExpress, "sql:")
                                If IndexStr = 0 Then
                                    .Item("FTableAlias", True) = FTableAlias
                                    FFieldNameExpress = FWhere.Rows(j)("FFieldAlias")
                                Else
                                    IndexLocal = InStr(LCase(FWhere.Rows(j)("FExpression")), "local:")
                                    ' The expression runs to the end unless 'local:' comes after
                                    ' 'sql:'. For 'sql:a.FQty*2local:x', IndexStr is 1 and
                                    ' IndexLocal is 13, so Mid takes 13-1-4 = 8 characters from
                                    ' position 5 and gives 'a.FQty*2'. When 'local:' comes first,
                                    ' everything after 'sql:' is taken.
                                    If IndexStr > IndexLocal Or IndexLocal = 0 Then
                                        FFieldNameExpress = Mid(FWhere.Rows(j)("FExpression"), IndexStr + 4)
                                    Else
                                        FFieldNameExpress = Mid(FWhere.Rows(j)("FExpression"), IndexStr + 4, IndexLocal - IndexStr - 4)
                                    End If
                                End If
                                .Item("FFieldAlias", True) = FFieldNameExpress
                            End If
                        End With
                    End If
                Next j
                GridWhere.Cols("Item").ComboList = sFQueryID
            Case QueryTypeEnum.BillDetail
                ' Bill detail filters cover the single grid chosen by GridID. Each filterable
                ' column becomes both a condition entry and a sort field, with no FUpdate check.
                sSQL = "Select FCaption=case when FDescript<>'' then FDescript else case when FCaption<>'' then FCaption else FFieldName end end,FFieldName as FFieldAlias,FExpression from t_m_ctl_gridcol where FTemplateID='" & SqlLiteral(QueryID) & "' And FGridID=" & GridID & " and FFilter=1 Order by FFilterIndex,FIndex"

                FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                sFQueryID = "000-无;(" & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"
                For j = 0 To FWhere.Rows.Count - 1
                    sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(j + 1)))) & (j + 1) & "-" & FWhere.Rows(j)("FFieldAlias") & ";" & FWhere.Rows(j)("FCaption")
                    ' This grid's update table is the alias for sort fields that have no 'sql:'
                    ' expression; it is read once per column inside the loop.
                    Dim FTableAlias As String = ModMain.CnnMain.GetSingleValue("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & SqlLiteral(QueryID) & "' And FGridID=" & GridID)
                    With gridFields.Rows.Add
                        .Item("FCaption", True) = FWhere.Rows(j)("FCaption")

                        Dim FFieldExpress = LCase(FWhere.Rows(j)("FExpression")), IndexStr As Integer,
                            FFieldNameExpress As String,
                           IndexLocal As Integer
                        IndexStr = InStr(FFieldExpress, "sql:")
                        If IndexStr = 0 Then
                            .Item("FTableAlias", True) = FTableAlias
                            FFieldNameExpress = FWhere.Rows(j)("FFieldAlias")
                        Else
                            IndexLocal = InStr(LCase(FWhere.Rows(j)("FExpression")), "local:")
                            If IndexStr > IndexLocal Or IndexLocal = 0 Then
                                FFieldNameExpress = Mid(FWhere.Rows(j)("FExpression"), IndexStr + 4)
                            Else
                                FFieldNameExpress = Mid(FWhere.Rows(j)("FExpression"), IndexStr + 4, IndexLocal - IndexStr - 4)
                            End If
                        End If
                        .Item("FFieldAlias", True) = FFieldNameExpress
                    End With
                Next j
                GridWhere.Cols("Item").ComboList = sFQueryID
            Case QueryTypeEnum.Basic
                ' Basic item classes show a parameter panel only when t_r_sql_para has type-3 rows
                ' for this class.
                If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para Where FQueryType=" & 3 & " And FQueryID='" & SqlLiteral(QueryID) & "'") > 0 Then
                    m = New SplitContainer
                    m.Orientation = Orientation.Horizontal
                    m.Dock = DockStyle.Fill
                    AddHandler m.SplitterMoved, AddressOf SplitContainer_SplitterMoved

                    If ModMain.CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=3 And FQueryID='" & SqlLiteral(QueryID) & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
                        FGridParas = New EasyGrid
                        BuildParaGrid(QueryID, QueryTypeEnum.Basic, FGridParas)
                    Else
                        FGridParas = New ParasFilter()
                        FGridParas.QueryID = QueryID
                        FGridParas.QueryType = QueryTypeEnum.Basic
                        FGridParas.Parameters = Parameters
                        FGridParas.FilterParaDescFormat = FilterParaDescFormat
                    End If
                    FGridParas.Dock = DockStyle.Fill
                    m.Panel1.Controls.Add(FGridParas)
                    m.Panel1.Tag = FGridParas

                    GridWhere.Parent = m.Panel2
                    m.Panel2.Tag = GridWhere
                    TabPageWhere.Controls.Add(m)
                    TabPageWhere.Tag = m
                End If

                Dim BaseTable As String
                ' BaseTable is the item class's SQL table. It serves as the default table alias
                ' for sort fields and as the prefix of the translation key.
                BaseTable = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & SqlLiteral(QueryID) & "'")
                If EasyUser.IsDefaultLanguage Then
                    sSQL = "Select FName As FCaption,FSQLColumnName As FFieldAlias,FSrcTable,FSrcField,FFilterField,FExpress From t_ItemPropDesc Where FItemClassID='" & SqlLiteral(QueryID) & "' And FFilter=1 Order by FIndex"
                Else
                    ' For other languages the caption comes from t_LanguageData under the key
                    ' 'table.column' (such as 't_Item.FNumber'), class 1 and the user's language.
                    ' It falls back to FName when no translation row joins.
                    sSQL = "Select IsNull(l.FText,a.FName) as FCaption,a.FSQLColumnName As FFieldAlias,a.FSrcTable,a.FSrcField,a.FFilterField,a.FExpress from t_ItemPropDesc a left outer join t_LanguageData l on l.FKey='" & SqlLiteral(BaseTable) & ".'+a.FSQLColumnName" & " And l.FLanguageName='" & SqlLiteral(ModMain.EasyUser.Language) & "' And l.FClass=1 Where a.FItemClassID='" & SqlLiteral(QueryID) & "' and a.FFilter=1 Order by a.FIndex"
                End If

                FWhere = ModMain.CnnMain.GetDataTable(sSQL)
                sFQueryID = "000-无;(" & ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.String3", "无") & ")"

                For j = 0 To FWhere.Rows.Count - 1
                    sFQueryID = sFQueryID & "|" & Left("000", 3 - Len(Trim(Str(j + 1)))) & (j + 1) & "-" & FWhere.Rows(j)("FFieldAlias") & ";" & FWhere.Rows(j)("FCaption")
                    With gridFields.Rows.Add
                        .Item("FCaption", True) = FWhere.Rows(j)("FCaption")
                        If FWhere.Rows(j)("FSrcTable") <> "" Then
                            ' A property that points at another table through its FID column sorts
                            ' on that table's filter field. The alias is the field plus '_FID',
                            ' for example 'FUnitID_FID', and the field is FFilterField. Continue
                            ' For skips the expression parsing for this row.
                            If UCase(FWhere.Rows(j)("FSrcField")) = "FID" Then
                                .Item("FTableAlias", True) = FWhere.Rows(j)("FFieldAlias") & "_" & FWhere.Rows(j)("FSrcField")
                                .Item("FFieldAlias", True) = FWhere.Rows(j)("FFilterField")
                                Continue For
                            End If
                        End If

                        Dim FFieldExpress = LCase(FWhere.Rows(j)("FExpress")), IndexStr As Integer,
                        FFieldNameExpress As String,
                       IndexLocal As Integer
                        ' Other properties go through the same 'sql:'/'local:' parsing on
                        ' FExpress, with BaseTable as the default alias.
                        IndexStr = InStr(FFieldExpress, "sql:")
                        If IndexStr = 0 Then
                            .Item("FTableAlias", True) = BaseTable
                            FFieldNameExpress = FWhere.Rows(j)("FFieldAlias")
                        Else
                            IndexLocal = InStr(LCase(FWhere.Rows(j)("FExpress")), "local:")
                            If IndexStr > IndexLocal Or IndexLocal = 0 Then
                                FFieldNameExpress = Mid(FWhere.Rows(j)("FExpress"), IndexStr + 4)
                            Else
                                FFieldNameExpress = Mid(FWhere.Rows(j)("FExpress"), IndexStr + 4, IndexLocal - IndexStr - 4)
                            End If
                        End If
                        .Item("FFieldAlias", True) = FFieldNameExpress
                    End With
                Next j
                GridWhere.Cols("Item").ComboList = sFQueryID
        End Select

        ' The sort tab is dropped when the caller hides it or when no sort field was produced, as
        ' in report styles 1 and 2 when gridFields starts empty.
        If HideSortList Or gridFields.Rows.Count = 0 Then
            TabControl1.TabPages.Remove(tbpOrderBy)
        Else
            gridFields.ScrollToRow(0)
        End If


        ' Skin colours are applied after the splitter is built so it can get the form background.
        If ModMain.EasyUser.Skin Is Nothing = False Then
            ModMain.EasyUser.SetSkin(Me)

            C1ContextMenu1.BackColor = ModMain.EasyUser.Skin.CommandBackColor
            If m Is Nothing = False Then
                m.BackColor = ModMain.EasyUser.Skin.FormBackColor
            End If
        End If
        Dim FSplitDName As String
        ' The filter ID joins 'w-', the query type's number, the query ID and an optional attached
        ' filter ID with '-', for example 'w-3-1001' or 'w-3-1001-2'. Each query and attachment
        ' therefore keeps its own splitter layout and scheme list.
        FSplitDName = "w-" & QueryType & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
        If m Is Nothing = False Then
            ' The stored distance is read with the current distance as the fallback.
            m.SplitterDistance = ModMain.EasyUser.ReadLocalValue(FSplitDName, m.SplitterDistance)
        End If

        ' The default scheme is always the first child of the private folder, keyed by its fixed
        ' Chinese name. The scheme query below excludes that name, so it is not listed twice.
        Dim Node As TreeNode = TreeView1.Nodes.Item(0).Nodes.Add("默认方案", ModMain.EasyUser.GetLanguageText("Report.CustomFilter.DefaultProj", "默认方案"))
        Dim FCnn As EasyDBConnection
        Dim FProjs As DataTable, Row As DataRow

        Node.ImageIndex = 5
        Node.SelectedImageIndex = 5

        ' Saved private schemes live in a local Access database taken from the user settings. When
        ' GetLocalConfigConnection returns False, only the default scheme is listed. The Finally
        ' block disposes the connection on every path.
        FCnn = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.Access)
        Try
        If ModMain.EasyUser.GetLocalConfigConnection(FCnn) Then
            Try
                ' Any failure of this query is taken to mean the scheme tables do not exist yet.
                ' The three tables for scheme headers, condition rows and sort fields are then
                ' created and the query repeated. If the retry fails as well, the exception leaves
                ' Load after the connection is disposed.
                FProjs = FCnn.GetDataTable("Select * from t_filterproj Where FFilterID='" & SqlLiteral(FSplitDName) & "' And FProjName<>'默认方案'")
            Catch ex As Exception
                sSQL = "CREATE TABLE `t_filterproj` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FIndex` Long NULL)"
                FCnn.Execute(sSQL)
                sSQL = "CREATE TABLE `t_filterprojDetail` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FGridID` Long NOT NULL, `FIndex` Long NOT NULL, `FJoin` VarChar (50) NULL, `FFieldAlias` LongText NULL, `FOperater` VarChar (50) NULL, `FInputValue` LongText NULL, `FReturnValue` LongText NULL, `FDescriptValue` LongText NULL)"
                FCnn.Execute(sSQL)
                sSQL = "CREATE TABLE `t_filterprojSortFields` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FIndex` Long NOT NULL, `FTableAlias` LongText NOT NULL, `FFieldAlias` LongText NOT NULL, `FSortType` VarChar (4) NULL)"
                FCnn.Execute(sSQL)

                FProjs = FCnn.GetDataTable("Select * from t_filterproj Where FFilterID='" & SqlLiteral(FSplitDName) & "' And FProjName<>'默认方案'")
            End Try
            For Each Row In FProjs.Rows
                ' Each scheme name serves as both the node key and the node text.
                Node = TreeView1.Nodes.Item(0).Nodes.Add(Row("FProjName"), Row("FProjName"))
                Node.ImageIndex = 5
                Node.SelectedImageIndex = 5
            Next
        End If
        Finally
        FCnn.Dispose()
        FCnn = Nothing
        End Try

        TreeView1.Nodes.Item(0).Expand()
        ' The default scheme node is selected as the starting scheme.
        TreeView1.SelectedNode = TreeView1.Nodes.Item(0).Nodes.Item(0)
        ' The shared folder gets one blank child, so the TreeView shows an expand marker for it.
        TreeView1.Nodes.Item(1).Nodes.Add("")
        ' Parameter values are restored only when a parameter panel exists. The splitter distance
        ' is read again under the '-SplD' key, with the value just loaded as the fallback, so that
        ' key wins when it is stored.
        If TypeOf TabPageWhere.Tag Is SplitContainer Then
            With TabPageWhere.Tag
                .SplitterDistance = ModMain.EasyUser.ReadLocalValue(FSplitDName & "-SplD", .SplitterDistance)
                If TypeOf .Panel1.Tag Is EasyGrid Then
                    If Parameters Is Nothing = False Then
                        With .Panel1.Tag
                            ' Preset Parameters are copied by position: row i gets the operator,
                            ' input value, return value and description of Parameters(i). The
                            ' caller's list must follow the grid's row order and have at least as
                            ' many items as the grid has rows.
                            For i = 0 To .Rows.Count - 1
                                .Item(i, "Operater") = Parameters(i).Operator
                                .Item(i, "InputValue") = Parameters(i).InputValue
                                .Item(i, "ReturnValue") = Parameters(i).Value
                                .Item(i, "DescriptValue") = Parameters(i).Descript
                            Next
                        End With
                    End If
                Else
                    With CType(.Panel1.Tag, ParasFilter)
                        ' A ParasFilter supplies Parameters when the caller passed none, and
                        ' SetValues is then called on it.
                        If Parameters Is Nothing Then Parameters = .Parameters
                        .SetValues()
                    End With
                End If
            End With
        End If
        '设置高级功能，
        cmdFilterExpandMgr.Visible = ModMain.FilterExpandSupport
        ' The filter-expansion commands follow module-level flags that are reset right after being
        ' read, so each flag a caller sets applies to this one dialog. The my-reports permission
        ' is kept in the command's UserData.
        cmdSaveAsFilterExpand.Visible = ModMain.FilterExpandSupport
        ModMain.FilterExpandSupport = False
        cmdFilterExpandMgr.UserData = ModMain.FilterExpandToMyReportsAllow
        ModMain.FilterExpandToMyReportsAllow = False
        ' A preselected scheme other than the default is looked up in the main database's
        ' t_filterexpand, under an 'e-' key built like the 'w-' key above. If it is found,
        ' ReadFilterProj loads it with InitSetParaGrid. The name is cleared whether or not it was
        ' found.
        If ModMain.FilterProjName <> "" AndAlso ModMain.FilterProjName <> "默认方案" Then
            If ModMain.CnnMain.GetSingleValue("Select count(*) from t_filterexpand Where FFilterID='" & SqlLiteral("e-" & QueryType & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")) & "' And FprojID='" & SqlLiteral(ModMain.FilterProjName) & "'") > 0 Then
                ReadFilterProj(ModMain.CnnMain, ModMain.FilterProjName, "e-" & QueryType & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, ""), InitSetParaGrid)
            End If
            ModMain.FilterProjName = ""
        End If
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' SQL literal: it's becomes it''s.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function


End Class
