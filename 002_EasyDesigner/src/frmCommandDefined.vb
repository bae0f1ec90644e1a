' Builds the command-list window in code: an editable grid bound to one template's rows of
' t_m_Command, with add, delete, order and close buttons around it. The grid is connected and
' filled on the first Load only, so reopening the same form keeps the rows as edited. Grid changes
' and deletions mark the owning designer through pForm.Edited. The remaining handlers drive other
' setup controls: parameter grids, source-type options that unlock one picker at a time, a
' report-parameter loader reading t_r_sql_para_field, and two parallel sets of save-table pickers
' that find a matching bill or basic-data template and cache the table's column list.
Imports Easy.Win
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyWhere


''' <summary>
''' The commands of a bill template (t_m_Command): the buttons and menu items the bill window adds,
''' what each runs (FCommandClass, FCommandDefined: its parameters separated by tabs) and their
''' order (frmCommandSeqMgr). The bill designer keeps it as frmCmdMgr; the rows stay in Grid until
''' the designer saves the template (ModBillDesign.SaveTemplate).
''' </summary>
Partial Public Class frmCommandDefined
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created in the constructor; WithEvents lets the ItemChanged and CellButtonClick handlers
    ''' below receive the grid's events.
    ''' </summary>
    Public WithEvents Grid As Easy.Win.EasyGrid
    ''' <summary>The template whose commands are edited; save-as switches it.</summary>
    Public TemplateID As String
    ''' <summary>The bill designer, marked edited when a row changes.</summary>
    Public pForm As Object
    ''' <summary>
    ''' Set by Load after the first Retrieve and never cleared, so the database is read only once
    ''' per form instance.
    ''' </summary>
    Private Loaded As Boolean

    Public Sub New()
        Me.Grid = New Easy.Win.EasyGrid
        Me.Grid.Name = "Grid"
        ' The query selects one template's commands in FIndex order; Load passes TemplateID to
        ' Retrieve to choose the template.
        ModReportData.SetupGrid(Me.Grid, "t_m_Command", "Select * from t_m_Command Where FTemplateID='@' Order by FIndex")
        ' Column of the owning template; Load sets its default value so that inserted rows carry
        ' the current template ID.
        ModReportData.AddCol(Me.Grid, "FTemplateID", "模板代码", , 60, True, False)
        ModReportData.AddCommandCols(Me.Grid, False)
        ' A template's commands are keyed by name; the definition is edited in a text box behind the cell's button.
        Me.Grid.Cols("FCommandName").DBKey = True
        Me.Grid.Cols("FCommandDefined").Width = 140
        ' This list value gives the cell a button, which raises CellButtonClick and opens the text
        ' editor below.
        Me.Grid.Cols("FCommandDefined").ComboList = "|..."
        ' The grid and its four buttons are wrapped in one container and added as the form's first
        ' control, which the next line reaches as Controls(0).
        Me.Controls.Add(ModReportData.GridWithButtons(Me.Grid, _
            ModReportData.NewButton("btnAdd", "添加", AddressOf btnAdd_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnSeq", "顺序", AddressOf btnSeq_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click)))
        Me.Controls(0).Dock = System.Windows.Forms.DockStyle.Fill
        ' Sized and placed centred on the owner, kept off the taskbar, since it is shown from the
        ' bill designer.
        Me.ClientSize = New System.Drawing.Size(760, 360)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "单据命令"
    End Sub

    Private Sub frmCommandDefined_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the Loaded check, so after save-as switches TemplateID, new rows take the
        ' new ID even though the grid is not reread.
        Me.Grid.Cols("FTemplateID").DefaultValue = TemplateID
        If Loaded Then Exit Sub
        ' Read once; later openings show the rows as edited so far.
        Me.Grid.Connection = Cnn
        Me.Grid.Retrieve(TemplateID)
        Loaded = True
    End Sub

    Private Sub Grid_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles Grid.ItemChanged
        ' pForm is typed Object, so Edited is resolved late at run time; with no pForm the flag is
        ' simply skipped.
        If pForm IsNot Nothing Then pForm.Edited = True
    End Sub

    ''' <summary>The command's definition is a text of tab-separated parameters, edited in a text box.</summary>
    Private Sub Grid_CellButtonClick(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs) Handles Grid.CellButtonClick
        ' The editor starts from the cell's current definition; the cell is overwritten only on
        ' OK, so Cancel leaves it unchanged.
        Dim frm As New frmTextEditor(Me.Grid.Item(e.Row, "FCommandDefined"))
        If frm.ShowDialog(Me) = DialogResult.OK Then Me.Grid.Item(e.Row, "FCommandDefined") = frm.TextBox1.Text
        ' ShowDialog does not dispose the form when it closes, so it is disposed here.
        frm.Dispose()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Adds a blank row; its template column default was set in Load.
        Me.Grid.Rows.Insert()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The count check keeps Delete from running on an empty grid; after a deletion the
        ' designer is marked edited here directly.
        If Me.Grid.Rows.Count > 0 Then
            Me.Grid.Rows.Delete()
            If pForm IsNot Nothing Then pForm.Edited = True
        End If
    End Sub

    Private Sub btnSeq_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Commits any cell still in edit so the order dialog works on its committed value.
        Me.Grid.FinishEditing()
        Dim frm As New frmCommandSeqMgr
        ' The order dialog reaches this form, and so its Grid, through its pForm field.
        frm.pForm = Me
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Commits a pending cell edit so the last typed value stays in the rows kept for the
        ' template save.
        Me.Grid.FinishEditing()
        Me.Close()
    End Sub

    '增加单据参数及脚本定义
    Private Sub btnAddBillPara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Adds a blank bill parameter/script row.
        GridAddBillPara.Rows.Insert()
    End Sub

    '删除单据参数及脚本定义
    Private Sub btnDelBillPara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Deletes only when rows exist, so an empty grid is left alone.
        If GridAddBillPara.Rows.Count > 0 Then
            GridAddBillPara.Rows.Delete()
        End If
    End Sub

    Private Sub cmbBasicShowTemplateID_ValueChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        ' With no template chosen, read-only stays user-editable and show-detail is switched off
        ' and cleared; with a template, read-only ends up checked but still editable and
        ' show-detail is enabled and checked.
        If e.NewValue = "" Then
            chkBasicReadOnly.Enabled = True
            chkBasicShowDetail.Enabled = False
            chkBasicShowDetail.Checked = False
        Else
            chkBasicReadOnly.Enabled = False
            chkBasicReadOnly.Checked = True '直接打开时，按照基本资料格式录入设置打开
            chkBasicReadOnly.Enabled = True
            chkBasicShowDetail.Enabled = True
            chkBasicShowDetail.Checked = True
        End If
    End Sub

    Private Sub cmbSelBillDetail_ValueChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        ' The detail-grid list is emptied first, so a bill template without grids leaves it empty.
        cmbSelDetailID.Clear()
        Dim dt As DataTable
        ' Each grid is listed under its FName, or its update table name when FName is blank, as
        ' value; the caption falls back from FDescript to that same name. FTop then FLeft ordering
        ' lists grids top to bottom, then left to right.
        dt = Cnn.GetDataTable("Select FGridName=case when FName<>'' then FName else FUpdateTableName end,FDescript=case when FDescript<>'' then FDescript else case when FName<>'' then FName else FUpdateTableName end end" _
                              & " from t_m_ctl_grid where FTemplateID='" & EasyFC.SQLEncode(e.NewValue) & "' order by FTop,FLeft")
        Dim dr As DataRow

        For Each dr In dt.Rows
            cmbSelDetailID.AddItem(dr("FDescript"), dr("FGridName"))
        Next
        dt.Dispose()
        dt = Nothing
        ' The first grid is selected when any exist; with none the list stays unselected.
        If cmbSelDetailID.Items.Count > 0 Then
            cmbSelDetailID.SelectedIndex = 0
        End If
    End Sub

    Private Sub rdoSrcType_ValueChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        ' All five pickers are locked and the detail list disabled first; the Select then unlocks
        ' only the one matching the chosen type, and any other value leaves all locked.
        cmbSelReportID.ReadOnly = True
        cmbSelQueryID.ReadOnly = True
        cmbSelItemClassID.ReadOnly = True
        cmbSelBill.ReadOnly = True
        cmbSelBillDetail.ReadOnly = True
        cmbSelDetailID.Enabled = False
        Select Case e.NewValue
            Case QueryTypeEnum.Report
                cmbSelReportID.ReadOnly = False
            Case QueryTypeEnum.CustomQuery
                cmbSelQueryID.ReadOnly = False
            Case QueryTypeEnum.Basic
                cmbSelItemClassID.ReadOnly = False
            Case QueryTypeEnum.BillBase
                cmbSelBill.ReadOnly = False
            Case QueryTypeEnum.BillDetail
                cmbSelBillDetail.ReadOnly = False
                cmbSelDetailID.Enabled = True
        End Select
    End Sub

    Private Sub cmbReportID_BeforeValueChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.BeforeValueChangedEventArgs)
        '增加关联报表时，先初始化关联报表的参数表
        If cmbReportID.Tag = "" Then Exit Sub '加载数据时，不带出关联报表的参数
        ' Choosing the same report again changes nothing.
        If e.NewValue = cmbReportID.Value Then Exit Sub
        ' Asks only when parameter rows exist: No keeps the rows while the report still changes,
        ' Cancel rejects the new report, Yes falls through and rebuilds the rows.
        If GridReportPara.Rows.Count > 0 Then
            Select Case MsgBox("更改关联报表是否刷新参数表？", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "提示")
                Case MsgBoxResult.No
                    Exit Sub
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        ' Clearing the report leaves the parameter rows untouched.
        If e.NewValue <> "" Then
            Dim strQueryID As String, QueryType As Integer
            ' Redraw stays off while the grid is reset and refilled and is turned back on at the
            ' end.
            GridReportPara.Redraw = False
            GridReportPara.Reset()
            '如果采用报表链关联报表主体的报表
            If Cnn.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & EasyFC.SQLEncode(e.NewValue) & "'") = 0 AndAlso CInt(Cnn.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryID='" & EasyFC.SQLEncode(e.NewValue) & "' And FQueryType=0")) > 0 Then
                strQueryID = e.NewValue
                QueryType = 0
            Else
                strQueryID = Trim(Cnn.GetSingleValue("Select FFilterQueryID from t_r_main Where FReportID='" & EasyFC.SQLEncode(e.NewValue) & "'"))
                QueryType = 1
            End If
            ' With no filter query the grid stays empty, since it was already reset above.
            If strQueryID <> "" Then
                Dim dt As DataTable, dr As DataRow, r As EasyGrid.RowCollection.Row
                ' FDataType codes 1 to 4 become the text labels the grid shows; any other code
                ' yields NULL because the CASE has no ELSE.
                dt = Cnn.GetDataTable("Select FParaName,FDataType=case FDataType when 1 then '字符' when 2 then '数值' when 3 then '日期' when 4 then '逻辑' end,FMustInput from t_r_sql_para_field Where FQueryID='" & EasyFC.SQLEncode(strQueryID) & "' And FQueryType=" & QueryType & " Order by FIndex")
                For Each dr In dt.Rows
                    r = GridReportPara.Rows.Add()
                    r.Item("FParaName") = dr("FParaName")
                    r.Item("FDataType") = dr("FDataType")
                    r.Item("FMustInput") = dr("FMustInput")
                    r = Nothing
                Next
                dt.Dispose()
                dt = Nothing
            End If
            GridReportPara.Redraw = True
        End If
    End Sub

    Private Sub btnRemoveParaSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Deletes only when rows exist.
        If GridReportPara.Rows.Count > 0 Then
            GridReportPara.Rows.Delete()
        End If
    End Sub

    '加载参数表时，不能修改系统参数
    Private Sub GridReportPara_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs)
        Dim intCol As Integer
        intCol = e.Col
        ' Only the FParaName cell is guarded: a name starting with "@" cannot be edited, while
        ' other columns of that row stay editable.
        If intCol = GridReportPara.Cols.IndexOf("FParaName") Then
            If Strings.Left(GridReportPara.Item(e.Row, "FParaName"), 1) = "@" Then
                e.Cancel = True '系统参数不能修改
                Exit Sub
            End If
        End If
    End Sub

    Private Sub btnRefreshParameter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The dialog offers only Yes and No, so anything but No goes ahead.
        If MsgBox("确定重新读取报表参数表？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
        Dim strQueryID As String, QueryType As Integer, i As Integer
        GridReportPara.Redraw = False
        '如果采用报表链关联报表主体的报表
        If Cnn.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & EasyFC.SQLEncode(cmbReportID.Value) & "'") = 0 AndAlso CInt(Cnn.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryID='" & EasyFC.SQLEncode(cmbReportID.Value) & "' And FQueryType=0")) > 0 Then
            strQueryID = cmbReportID.Value
            QueryType = 0
        Else
            strQueryID = Trim(Cnn.GetSingleValue("Select FFilterQueryID from t_r_main Where FReportID='" & EasyFC.SQLEncode(cmbReportID.Value) & "'"))
            QueryType = 1
        End If
        ' When no query is found the grid is left as it is, unlike a report change, which resets
        ' it first.
        If strQueryID <> "" Then
            Dim dt As DataTable, dr As DataRow, r As EasyGrid.RowCollection.Row
            dt = Cnn.GetDataTable("Select FParaName,FDataType=case FDataType when 1 then '字符' when 2 then '数值' when 3 then '日期' when 4 then '逻辑' end,FMustInput from t_r_sql_para_field Where FQueryID='" & EasyFC.SQLEncode(strQueryID) & "' And FQueryType=" & QueryType & " Order by FIndex")
            ' Every row is unmarked first; the loop below marks rows still present in the source,
            ' so the rows left unmarked are the stale ones deleted afterwards.
            For i = 0 To GridReportPara.Rows.Count - 1
                GridReportPara.Rows(i).Tag = ""
            Next i
            For Each dr In dt.Rows
                ' A row already holding the name keeps its type, must-input flag and any user
                ' edits; only names not found are appended.
                i = GridReportPara.FindRow(dr("FParaName"), 0, "FParaName", False, True, True)
                If i = -1 Then
                    r = GridReportPara.Rows.Add()
                    r.Item("FParaName") = dr("FParaName")
                    r.Item("FDataType") = dr("FDataType")
                    r.Item("FMustInput") = dr("FMustInput")
                    r.Tag = "Exists"
                    r = Nothing
                Else
                    GridReportPara.Rows(i).Tag = "Exists"
                End If
            Next
            dt.Dispose()
            dt = Nothing

            '删除旧参数
            For i = 0 To GridReportPara.Rows.Count - 1
                If i < GridReportPara.Rows.Count Then
                    If GridReportPara.Rows(i).Tag = "" Then
                        GridReportPara.Rows.Delete(i)
                        i = i - 1
                    End If
                End If
            Next i
        End If
        GridReportPara.Redraw = True
    End Sub

    Private Sub rdoOpenBillType2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Choosing the field-driven option locks the fixed bill-type picker and enables the field
        ' text box; unchecking it does the reverse.
        cmbBillTypeOpen.ReadOnly = rdoOpenBillType2.Checked
        txtOpenBillType_Field.Enabled = rdoOpenBillType2.Checked
    End Sub

    Private Sub rdoOpenItemClassID2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cmbItemClassOpen.ReadOnly = rdoOpenItemClassID2.Checked
        txtOpenItemClassID_Field.Enabled = rdoOpenItemClassID2.Checked
        ' When the item class comes from a field, the show-template picker is disabled;
        ' show-detail is enabled only when that option is off and a template is chosen.
        cmbBasicShowTemplateID.Enabled = Not rdoOpenItemClassID2.Checked
        chkBasicShowDetail.Enabled = Not rdoOpenItemClassID2.Checked AndAlso cmbBasicShowTemplateID.Value <> ""
    End Sub

    Private Sub txtOpenBillID_Field_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        '仅当单据调用选择数据时，才能处理
        If chkGridDblClickActiveOpenBill.Tag = "Bill" Then
            chkGridDblClickActiveOpenBill.Visible = InStr(txtOpenBillID_Field.Text, ".") > 0
            If chkGridDblClickActiveOpenBill.Visible = False Then chkGridDblClickActiveOpenBill.Checked = False
            lblDblClickColsActiveOpenBill.Visible = chkGridDblClickActiveOpenBill.Visible
            txtDblClickColsActiveOpenBill.Visible = chkGridDblClickActiveOpenBill.Visible
        End If
    End Sub

    Private Sub txtOpenItemID_Field_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same rule as for the bill field, for the basic-data opening options.
        If chkGridDblClickActiveOpenBasic.Tag = "Bill" Then
            chkGridDblClickActiveOpenBasic.Visible = InStr(txtOpenItemID_Field.Text, ".") > 0
            If chkGridDblClickActiveOpenBasic.Visible = False Then chkGridDblClickActiveOpenBasic.Checked = False
            lblGridDblClickColsActiveOpenBasic.Visible = chkGridDblClickActiveOpenBasic.Visible
            txtGridDblClickColsActiveOpenBasic.Visible = chkGridDblClickActiveOpenBasic.Visible
        End If
    End Sub

    '增加基本资料参数及脚本定义
    Private Sub btnAddBasicPara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Adds a blank basic-data parameter/script row.
        GridAddBasicPara.Rows.Insert()
    End Sub

    '删除基本资料参数及脚本定义
    Private Sub btnDelBasicPara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Deletes only when rows exist.
        If GridAddBasicPara.Rows.Count > 0 Then
            GridAddBasicPara.Rows.Delete()
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Passes this form's name and the selected tab's caption, with a title built from the
        ' window text and the tab caption in brackets.
        EasyUser.Help(Me, "Designer", Me.Name, C1DockingTab1.SelectedTab.Text, Me.Text & "(" & C1DockingTab1.SelectedTab.Text & ")")
    End Sub

    Private Sub cmbRptFlagSaveTable1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strTemplateID As String
        ' Looks first for a visible bill template (FClass 0) whose main update table is the
        ' entered table, then for one with a grid saving to it.
        strTemplateID = Cnn.GetSingleValue("Select FTemplateID from t_m_form Where FUpdateTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And FClass=0 And FVisible=1")
        If strTemplateID = "" Then
            strTemplateID = Cnn.GetSingleValue("Select g.FTemplateID from t_m_ctl_grid g inner join t_m_form t on g.FTemplateID=t.FTemplateID Where g.FUpdateTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And t.FClass=0 And t.FVisible=1")
        End If
        ' The bill picker always receives the result, empty when nothing matched.
        cmbRptFlagFunctionBill1.SelectedValue = strTemplateID
        If strTemplateID <> "" Then
            ' A bill match selects the bill option; otherwise visible item classes by
            ' FSQLTableName are tried, then visible FClass 1 templates with a grid on the table,
            ' and with still no match the user-defined option is selected.
            rdoRptFlagFunctionBill1.Checked = True
        Else
            strTemplateID = Cnn.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And FVisible=1")
            If strTemplateID = "" Then
                strTemplateID = Cnn.GetSingleValue("Select g.FTemplateID from t_m_ctl_grid g inner join t_m_form t on g.FTemplateID=t.FTemplateID Where g.FUpdateTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And t.FClass=1 And t.FVisible=1")
            End If
            cmbRptFlagFunctionBasic1.SelectedValue = strTemplateID
            If strTemplateID <> "" Then
                rdoRptFlagFunctionBasic1.Checked = True
            Else
                rdoRptFlagFunctionUDF1.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmbRptFlagSaveTable1_TextChanged for the second set of controls.
    ''' </summary>
    Private Sub cmbRptFlagSaveTable2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRptFlagSaveTable2.TextChanged
        Dim strTemplateID As String
        strTemplateID = Cnn.GetSingleValue("Select FTemplateID from t_m_form Where FUpdateTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And FClass=0 And FVisible=1")
        If strTemplateID = "" Then
            strTemplateID = Cnn.GetSingleValue("Select g.FTemplateID from t_m_ctl_grid g inner join t_m_form t on g.FTemplateID=t.FTemplateID Where g.FUpdateTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And t.FClass=0 And t.FVisible=1")
        End If
        cmbRptFlagFunctionBill2.SelectedValue = strTemplateID
        If strTemplateID <> "" Then
            rdoRptFlagFunctionBill2.Checked = True
        Else
            strTemplateID = Cnn.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And FVisible=1")
            If strTemplateID = "" Then
                strTemplateID = Cnn.GetSingleValue("Select g.FTemplateID from t_m_ctl_grid g inner join t_m_form t on g.FTemplateID=t.FTemplateID Where g.FUpdateTableName='" & EasyFC.SQLEncode(sender.[Text]) & "' And t.FClass=1 And t.FVisible=1")
            End If
            cmbRptFlagFunctionBasic2.SelectedValue = strTemplateID
            If strTemplateID <> "" Then
                rdoRptFlagFunctionBasic2.Checked = True
            Else
                rdoRptFlagFunctionUDF2.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by all three options: each option's input is enabled only while its own button is
    ''' checked.
    ''' </summary>
    Private Sub rdoRptFlagFunctionBill1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoRptFlagFunctionUDF1.CheckedChanged, rdoRptFlagFunctionBasic1.CheckedChanged, rdoRptFlagFunctionBill1.CheckedChanged
        cmbRptFlagFunctionBill1.Enabled = rdoRptFlagFunctionBill1.Checked
        cmbRptFlagFunctionBasic1.Enabled = rdoRptFlagFunctionBasic1.Checked
        txtRptFlagFunctionUDF1.Enabled = rdoRptFlagFunctionUDF1.Checked
    End Sub

    ''' <summary>
    ''' Same rule for the second set of options.
    ''' </summary>
    Private Sub rdoRptFlagFunctionBill2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoRptFlagFunctionUDF2.CheckedChanged, rdoRptFlagFunctionBasic2.CheckedChanged, rdoRptFlagFunctionBill2.CheckedChanged
        cmbRptFlagFunctionBill2.Enabled = rdoRptFlagFunctionBill2.Checked
        cmbRptFlagFunctionBasic2.Enabled = rdoRptFlagFunctionBasic2.Checked
        txtRptFlagFunctionUDF2.Enabled = rdoRptFlagFunctionUDF2.Checked
    End Sub

    Private Sub cmbRptFlagDBKey1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRptFlagCommentSaveField1.Enter, cmbRptFlagDateSaveField1.Enter, _
        cmbRptFlagBySaveField1.Enter, cmbRptFlagDBKey1.Enter, cmbRptFlagSaveField1.Enter
        Dim strSql As String
        ' The column query for the current table doubles as a cache key kept in
        ' cmbRptFlagDBKey1.Tag, so the five lists are rebuilt only when the table text changed
        ' since the last load.
        strSql = "select name from syscolumns where id=object_id('" & EasyFC.SQLEncode(cmbRptFlagSaveTable1.Text) & "') order by colid"
        If cmbRptFlagDBKey1.Tag <> strSql Then
            cmbRptFlagDBKey1.Items.Clear()
            cmbRptFlagSaveField1.Items.Clear()
            cmbRptFlagBySaveField1.Items.Clear()
            cmbRptFlagDateSaveField1.Items.Clear()
            cmbRptFlagCommentSaveField1.Items.Clear()
            Dim dt As DataTable, dr As DataRow
            ' syscolumns rows for object_id of the table come in column-id order; an unknown table
            ' name gives no rows and leaves the lists empty.
            dt = Cnn.GetDataTable(strSql)
            For Each dr In dt.Rows
                cmbRptFlagDBKey1.Items.Add(dr("name"))
                cmbRptFlagSaveField1.Items.Add(dr("name"))
                cmbRptFlagBySaveField1.Items.Add(dr("name"))
                cmbRptFlagDateSaveField1.Items.Add(dr("name"))
                cmbRptFlagCommentSaveField1.Items.Add(dr("name"))
            Next
            dt.Dispose()
            dt = Nothing
            ' The key is stored only after the lists are filled, so if the query fails the lists
            ' are reloaded on the next entry.
            cmbRptFlagDBKey1.Tag = strSql
        End If
    End Sub

    Private Sub cmbRptFlagDBKey2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRptFlagCommentSaveField2.Enter, cmbRptFlagDateSaveField2.Enter, _
        cmbRptFlagBySaveField2.Enter, cmbRptFlagDBKey2.Enter, cmbRptFlagSaveField2.Enter
        Dim strSql As String
        ' Same caching as the first set. As there, entering any of the five column lists triggers
        ' the load.
        strSql = "select name from syscolumns where id=object_id('" & EasyFC.SQLEncode(cmbRptFlagSaveTable2.Text) & "') order by colid"
        If cmbRptFlagDBKey2.Tag <> strSql Then
            cmbRptFlagDBKey2.Items.Clear()
            cmbRptFlagSaveField2.Items.Clear()
            cmbRptFlagBySaveField2.Items.Clear()
            cmbRptFlagDateSaveField2.Items.Clear()
            cmbRptFlagCommentSaveField2.Items.Clear()
            Dim dt As DataTable, dr As DataRow
            dt = Cnn.GetDataTable(strSql)
            For Each dr In dt.Rows
                cmbRptFlagDBKey2.Items.Add(dr("name"))
                cmbRptFlagSaveField2.Items.Add(dr("name"))
                cmbRptFlagBySaveField2.Items.Add(dr("name"))
                cmbRptFlagDateSaveField2.Items.Add(dr("name"))
                cmbRptFlagCommentSaveField2.Items.Add(dr("name"))
            Next
            dt.Dispose()
            dt = Nothing
            ' The key for this set is kept in the Tag of the second key list.
            cmbRptFlagDBKey2.Tag = strSql
        End If
    End Sub
End Class
