' Edits the parameter list of one report query, keyed by QueryID and QueryType and stored in
' t_r_sql_para. Load reads the query name and description format, fills GridField with the
' parameter rows, and takes a data lock unless DataLocked is set; Closed releases that lock.
' Parameters are added as blank rows for custom queries, or picked from a field list built from
' base-data or bill templates. Grid events decide which cells may be edited and fill the lookup
' settings from FSrcTable. Every change goes through Edited, which drives the save commands and
' the caption, and SavePara runs inside a transaction from the save command or when closing with
' changes.
#Region "命名空间定义"
Imports Easy
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
#End Region

Public Class frmReportParameter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller sets QueryID and QueryType before the form loads. Load uses both to read the
    ''' t_r_sql_para row and to build the lock key.
    ''' </summary>
    Public QueryID As String
    ''' <summary>
    ''' Overwritten in Load with the FQueryName stored for this query, so a value set by the caller
    ''' is not kept.
    ''' </summary>
    Public QueryName As String
    Public QueryType As Win.EasyWhere.QueryTypeEnum
    ''' <summary>
    ''' When True, Load takes no lock, Closed releases none, Edited can never become True, and the
    ''' caption gets a read-only suffix.
    ''' </summary>
    Public DataLocked As Boolean

    Private m_Edited As Boolean

    ''' <summary>
    ''' Every setter call also refreshes the save commands and rebuilds the caption, so the
    ''' caption's "*" marker always matches the flag.
    ''' </summary>
    Public Property Edited() As Boolean
        Get
            Edited = m_Edited
        End Get
        Set(ByVal Value As Boolean)
            ' The notice appears on any assignment while the data is locked, including an
            ' assignment of False.
            If DataLocked Then
                MsgBox("当前数据被其它用户锁定，此时所做的修改无法保存，请关闭后重试！", vbInformation, "提示")
            End If
            ' For example, Value True with DataLocked True stores False, so the save buttons stay
            ' disabled.
            m_Edited = Value And Not DataLocked

            ' The main window's save command only mirrors this form when the form is an MDI child.
            ' A standalone form relies on its own cmdSave.
            If Not Me.MdiParent Is Nothing Then
                ModMain.MainWin.cmdSave.Enabled = m_Edited
            End If
            Me.cmdSave.Enabled = m_Edited
            ' The caption is rebuilt from scratch on each set. The Basic and BillBase cases look
            ' up the class or template name in the database every time. For any other QueryType
            ' the caption is not reset here.
            Select Case QueryType
                Case Win.EasyWhere.QueryTypeEnum.CustomQuery
                    Me.Text = "查询参数表-" & QueryID & "-" & QueryName & "(自定义)"
                Case Win.EasyWhere.QueryTypeEnum.Basic
                    Me.Text = "查询参数表-" & QueryID & "-" & QueryName & "(基础资料-" & ModMain.Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & VB.Replace(QueryID, "'", "''") & "'") & ")"
                Case Win.EasyWhere.QueryTypeEnum.BillBase
                    Me.Text = "查询参数表-" & QueryID & "-" & QueryName & "(单据主表-" & ModMain.Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & VB.Replace(QueryID, "'", "''") & "'") & ")"
            End Select

            ' A trailing "*" marks unsaved changes. Without changes, the read-only suffix is added
            ' only when the data is locked.
            If m_Edited Then
                Me.Text = Me.Text & "*"
            Else
                Me.Text = Me.Text & IIf(DataLocked, "(只读)", "")
            End If
        End Set
    End Property
    Private Sub frmReportParameter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A standalone form has no main-window toolbar, so it shows its own save/close command
        ' bar.
        If Me.MdiParent Is Nothing Then
            Me.cmdSave.Visible = True
            Me.cmdClose.Visible = True
            Me.C1CommandDock1.Visible = True
        End If
        ' QueryName must be read before the caption below is built, because the caption includes
        ' it.
        QueryName = ModMain.Cnn.GetSingleValue("Select FQueryName from t_r_sql_para Where FQueryID='" & VB.Replace(QueryID, "'", "''") & "' And FQueryType=" & QueryType)
        ' Called here with True. Disposed calls it again with whether any non-root MDI child
        ' remains.
        SetMenu(True)
        Me.GridField.Connection = ModMain.Cnn

        Dim oRow As DataRow
        With ModMain.Cnn
            ' This row supplies the stored description format shown in txtParaDescFormat.
            oRow = .GetSingleRow("Select * from t_r_sql_para Where FQueryType=" & QueryType & " And FQueryID='" & VB.Replace(QueryID, "'", "''") & "'")
        End With

        Select Case QueryType
            Case Win.EasyWhere.QueryTypeEnum.CustomQuery
                Me.Text = "查询参数表-" & QueryID & "-" & QueryName & "(自定义)"
            Case Win.EasyWhere.QueryTypeEnum.Basic
                Me.Text = "查询参数表-" & QueryID & "-" & QueryName & "(基础资料-" & ModMain.Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & VB.Replace(QueryID, "'", "''") & "'") & ")"
            Case Win.EasyWhere.QueryTypeEnum.BillBase
                Me.Text = "查询参数表-" & QueryID & "-" & QueryName & "(单据主表-" & ModMain.Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & VB.Replace(QueryID, "'", "''") & "'") & ")"
        End Select

        ' The lock key is the numeric query type, a dash and the ID. For example, type value 1 and
        ' ID "Q01" give "1-Q01". Closed unlocks the same key.
        If DataLocked Then
            Text = Text & "(只读)"
        Else
            ModMain.EasyUser.LockData("t_r_sql_para", CStr(CInt(QueryType)) & "-" & QueryID, Nothing)
        End If

        ' Tag "SW" makes txtParaDescFormat_TextChanged ignore this programmatic fill. Clearing the
        ' tag afterwards lets the user's own typing mark the form as edited.
        txtParaDescFormat.Tag = "SW"
        txtParaDescFormat.Text = Win.EasyFC.IsNull(oRow("FParaDescFormat"), "", "", False)
        txtParaDescFormat.Tag = ""

        ' The rows are loaded first. The defaults then make new rows carry this query's type and
        ' ID, so SavePara can link them to the query.
        Me.GridField.Retrieve(QueryType, QueryID)
        Me.GridField.Cols("FQueryType").DefaultValue = CStr(CInt(QueryType))
        Me.GridField.Cols("FQueryID").DefaultValue = QueryID

        Me.CmbSrcTable.Connection = ModMain.Cnn

        ' FSrcTable is edited through CmbSrcTable. Its KeyUp handler and its Field values are used
        ' again by CmbSrcTable_KeyUp and GridField_ItemChanged.
        With Me.GridField.Cols("FSrcTable")
            .Editor = CmbSrcTable
        End With

        Me.GridField.RowNumberCaption = "序号|序号"
    End Sub
    ''' <summary>
    ''' Type "Append" adds rows at the end, and any other value inserts at the current grid row.
    ''' Custom queries get one empty row. Other query types let the user pick fields from a list.
    ''' </summary>
    Private Sub AddPara(ByVal Type As String)
        Dim iRow As Win.EasyGrid.RowCollection.Row
        If Me.QueryType = Win.EasyWhere.QueryTypeEnum.CustomQuery Then
            If Type = "Append" Then
                iRow = Me.GridField.Rows.Add
            Else
                iRow = Me.GridField.Rows.Add(GridField.Row)
            End If
        Else

            ' The picker's query returns FParaName as "table.field", FCaption and a data-type
            ' label. The table name comes from t_ItemClass.FSQLTableName for Basic, or from
            ' t_m_form.FUpdateTableName for BillBase, joined with the filterable grid columns of
            ' the matching template. Numeric field types 1 to 5 are turned into the same labels
            ' that are mapped back below.
            Dim frmNameSel As New frmReportParameterNameSel

            frmNameSel.EasyGrid1.Connection = ModMain.Cnn
            Select Case QueryType
                Case Win.EasyWhere.QueryTypeEnum.Basic
                    frmNameSel.EasyGrid1.SourceString = "Select '" & ModMain.Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & VB.Replace(QueryID, "'", "''") & "'") & ".'+FSQLColumnName as FParaName,FName as FCaption,FDataType from t_ItemPropDesc Where FItemClassID='" & VB.Replace(QueryID, "'", "''") & "' And FFilter=1 And FDataType<>'图像' And FDataType<>'文档'" _
                        & " Union All " _
                        & "Select a.FUpdateTableName+'.'+b.FFieldName as FParaName,case when b.FDescript='' then b.FCaption else b.FDescript end as FCaption,case b.FFieldType when 1 then '字符' when 2 then '数值' when 3 then '日期' when 4 then '逻辑' when 5 then '备注' end as FDataType" _
                        & " from t_m_form m Inner Join t_m_ctl_grid a On m.FTemplateID=a.FTemplateID Inner Join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID and a.FGridID=b.FGridID where a.FTemplateID='" & VB.Replace(QueryID, "'", "''") & "' and a.FFilter=1 and b.FFilter=1 and m.FClass=1"
                Case Win.EasyWhere.QueryTypeEnum.BillBase
                    frmNameSel.EasyGrid1.SourceString = "Select '" & ModMain.Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & VB.Replace(QueryID, "'", "''") & "'") & ".'+FFieldName as FParaName,case when FDescript='' then case when FCtlClass='CheckBox' then FColumnInfo else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end as FCaption," _
                        & "case FDataType when 1 then '字符' when 2 then '数值' when 3 then '日期' when 4 then '逻辑' when 5 then '备注' end as FDataType from t_m_ctl_base Where FTemplateID='" & VB.Replace(QueryID, "'", "''") & "' And FFilter=1" _
                        & " Union All " _
                        & "Select a.FUpdateTableName+'.'+b.FFieldName as FParaName,case when b.FDescript='' then b.FCaption else b.FDescript end as FCaption,case b.FFieldType when 1 then '字符' when 2 then '数值' when 3 then '日期' when 4 then '逻辑' when 5 then '备注' end as FDataType" _
                        & " from t_m_ctl_grid a Inner Join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID and a.FGridID=b.FGridID where a.FTemplateID='" & VB.Replace(QueryID, "'", "''") & "' and a.FFilter=1 and b.FFilter=1"
                Case Win.EasyWhere.QueryTypeEnum.BillDetail

            End Select
            frmNameSel.EasyGrid1.Retrieve()

            ' One parameter row is added for each row selected in the picker. A cancelled dialog
            ' adds nothing.
            If frmNameSel.ShowDialog() = DialogResult.OK Then
                Dim i As Integer
                For i = 0 To frmNameSel.EasyGrid1.Rows.Count - 1
                    If frmNameSel.EasyGrid1.Rows(i).Selected Then
                        If Type = "Append" Then
                            iRow = Me.GridField.Rows.Add
                        Else
                            iRow = Me.GridField.Rows.Add(Me.GridField.Row)
                        End If
                        With iRow
                            Me.GridField.AllowEditing = False
                            .Item("FParaName", True) = frmNameSel.EasyGrid1.Item(i, "FParaName")
                            .Item("FCaption", True) = frmNameSel.EasyGrid1.Item(i, "FCaption")
                            ' The label is mapped back to a type code. Text or character gives 1;
                            ' integer, real or numeric give 2; date 3; logical 4; memo 5. For
                            ' example, "数值" stores 2, and an unmatched label leaves FDataType
                            ' unset.
                            Dim FDataType As Object = frmNameSel.EasyGrid1.Item(i, "FDataType")
                            If FDataType = "文本" OrElse FDataType = "字符" Then
                                .Item("FDataType", True) = 1
                            ElseIf FDataType = "整数" OrElse FDataType = "实数" OrElse FDataType = "数值" Then
                                .Item("FDataType", True) = 2
                            ElseIf FDataType = "日期" Then
                                .Item("FDataType", True) = 3
                            ElseIf FDataType = "逻辑" Then
                                .Item("FDataType", True) = 4
                            ElseIf FDataType = "备注" Then
                                .Item("FDataType", True) = 5
                            End If
                            Me.GridField.AllowEditing = True
                        End With
                    End If
                Next
            End If
            ' The dialog is disposed only after its grid has been read.
            frmNameSel.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Edited is set even when the picker was cancelled and no row was added.
    ''' </summary>
    Private Sub btnFieldAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldAdd.Click
        AddPara("Append")
        Me.Edited = True
    End Sub

    Private Sub btnFieldInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldInsert.Click
        AddPara("Insert")
        Me.Edited = True
    End Sub

    ''' <summary>
    ''' The count check keeps Delete from running on an empty grid.
    ''' </summary>
    Private Sub btnFieldDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldDel.Click
        If Me.GridField.Rows.Count > 0 Then
            Me.GridField.Rows.Delete()
            Me.Edited = True
        End If
    End Sub

    ''' <summary>
    ''' F2 opens the multi-field source editor. FinishEditing first commits the cell being typed, so
    ''' the editor sees the current value. Afterwards editing resumes on the same cell.
    ''' </summary>
    Private Sub CmbSrcTable_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CmbSrcTable.KeyUp
        If e.KeyCode = Keys.F2 Then
            GridField.FinishEditing()
            '选择多字段进行编辑
            Dim QryDescEditor As New frmReportQueryFieldSrcEdit
            QryDescEditor.pGrid = Me.GridField
            QryDescEditor.ShowDialog()
            QryDescEditor.Dispose()
            QryDescEditor = Nothing
            GridField.StartEditing(GridField.Row, GridField.Col)
        End If
    End Sub

    ''' <summary>
    ''' ComboList belongs to the whole column, so it is rebuilt from the row's other values each
    ''' time a cell is entered. Cells that depend on a flag are refused by setting e.Cancel.
    ''' </summary>
    Private Sub GridField_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs) Handles GridField.BeforeEdit
        With Me.GridField
            Select Case e.Col
                Case .Cols.IndexOf("FDefaultValue", True)
                    ' The default-value list always starts with an empty entry and the placeholder
                    ' macros. Without a source table, only these are offered.
                    Dim SrcTable As String = VB.Trim(.Item(e.Row, "FSrcTable"))
                    If SrcTable = "" Then
                        '普通值
                        .Cols(e.Col).ComboList = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                    Else
                        ' For a "LIST:" source, the first ";" part of each "|" item is added. For
                        ' example, "LIST:1;Yes|0;No" adds "1" and "0".
                        If VB.UCase(VB.Left(SrcTable, 5)) = "LIST:" Then
                            Dim List As String = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                            SrcTable = Mid(SrcTable, 6)
                            Dim i As Integer
                            For i = 1 To Win.EasyFC.GetSubStringN(SrcTable, "|")
                                List = List & "|" & Win.EasyFC.GetSubString(Win.EasyFC.GetSubString(SrcTable, "|", i), ";", 1)
                            Next
                            .Cols(e.Col).ComboList = List
                            List = Nothing
                        Else
                            ' For a table source, the row's FSourceString is run each time the
                            ' cell is entered. The value in the column named by FFilterField is
                            ' added for every returned row.
                            Dim List As String = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                            Dim SrcTable2 As DataTable = ModMain.Cnn.GetDataTable(.Item(e.Row, "FSourceString"))
                            Dim i As Integer
                            For i = 0 To SrcTable2.Rows.Count - 1
                                List = List & "|" & SrcTable2.Rows(i).Item(.Item(e.Row, "FFilterField"))
                            Next
                            .Cols(e.Col).ComboList = List
                            List = Nothing
                            SrcTable2.Dispose()
                            SrcTable2 = Nothing
                        End If
                    End If
                ' Number patterns are offered for types 1 and 2 and date formats for type 3. Any
                ' other type gets an empty list.
                Case .Cols.IndexOf("FEditMask", True)
                    Dim FDataType As Object = .Item(e.Row, "FDataType")
                    If FDataType = 1 Or FDataType = 2 Then
                        .Cols(e.Col).ComboList = "|#.##|###"
                    ElseIf FDataType = 3 Then
                        .Cols(e.Col).ComboList = "|ShortDate|LongDate|ShortDateShortTime|ShortDateLongTime|LongDateShortTime|LongDateLongTime|MediumDate|ShortTime|MediumTime|LongTime|DateAndTimeGMT|LongDateTimeGMT|DateTimeSortable|GMTSortable|YearAndMonth|MonthAndDay"
                    Else
                        .Cols(e.Col).ComboList = ""
                    End If
                ' Must-input and fast-filter only apply to visible parameters.
                ' GridField_ItemChanged also clears them when FVisible is set to 0.
                Case .Cols.IndexOf("FMustInput", True), .Cols.IndexOf("FFastFilter", True)
                    If .Item(e.Row, "FVisible") = 0 Then
                        e.Cancel = True
                    End If
                ' The operators depend on the data type. For a type other than 1 to 4, the column
                ' keeps whatever list was set last.
                Case .Cols.IndexOf("FOperator", True)
                    Dim FDataType As Object = .Item(e.Row, "FDataType")
                    If FDataType = 1 Then
                        .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于|相似|不相似"
                    ElseIf FDataType = 2 Then
                        .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于|包括|不包括"
                    ElseIf FDataType = 3 Then
                        .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于"
                    ElseIf FDataType = 4 Then
                        .Cols(e.Col).ComboList = "等于"
                    End If
                Case .Cols.IndexOf("FStyle", True)
                    If .Item(e.Row, "FVisible") = 0 Then
                        e.Cancel = True
                    End If
                ' The fast-filter style can only be edited on rows whose FFastFilter flag is set.
                Case .Cols.IndexOf("FFastStyle", True)
                    If .Item(e.Row, "FFastFilter") = 0 Then
                        e.Cancel = True
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Releases the lock taken in Load, using the same key. A locked form took no lock, so it
    ''' releases none.
    ''' </summary>
    Private Sub frmReportParameter_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Not DataLocked Then
            ModMain.EasyUser.UnLockData("t_r_sql_para", CStr(CInt(QueryType)) & "-" & QueryID)
        End If
    End Sub

    ''' <summary>
    ''' FinishEditing commits a pending cell edit before Edited is checked. Without it, a last
    ''' change could close the form unsaved.
    ''' </summary>
    Private Sub frmReportParameter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        GridField.FinishEditing()
        Dim iFlag As Integer
        e.Cancel = False
        If Me.Edited Then
            iFlag = MsgBox("是否保存当前查询参数表？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "提示")
            Select Case iFlag
                ' The save runs in one transaction. On failure it rolls back, reports the error
                ' and cancels the close, so the form stays open with its changes.
                Case MsgBoxResult.Yes
                    ModMain.MainWin.stbState.Text = "正在保存查询参数表..."
                    ModMain.Cnn.BeginTrans()
                    Try
                        SavePara(Me, ModMain.Cnn)
                        ModMain.Cnn.CommitTrans()
                    Catch ex As Exception
                        ModMain.Cnn.RollbackTrans()
                        MsgBox("保存查询参数表出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        e.Cancel = True
                    End Try
                    ' When the root tree's selected node has a tag starting with "P", this query's
                    ' row in the root grid is re-read to show the saved values.
                    If VB.Left(ModMain.MainWin.frmRoot.TreeView1.SelectedNode.Tag, 1) = "P" Then
                        Dim iRow As Integer
                        iRow = ModMain.MainWin.frmRoot.Grid.FindRow(QueryID, 0, "FQueryID", False, True, True)
                        If iRow >= 0 Then
                            ModMain.MainWin.frmRoot.Grid.RetrieveRow(iRow, "FQueryID")
                        End If
                    End If
                    ModMain.MainWin.stbState.Text = "就绪"
                Case MsgBoxResult.No

                ' Cancel keeps the form open. No discards the changes and lets the form close.
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Renaming is refused while locked. The editor receives this form as frmDesigner along with
    ''' the ID and the numeric type.
    ''' </summary>
    Private Sub cmdEditName_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditName.Click
        If DataLocked Then
            MsgBox("当前数据被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If

        Dim FrmCaptionEditor As New frmReportParameterEdit
        FrmCaptionEditor.QueryID = Me.QueryID
        FrmCaptionEditor.QueryType = CInt(Me.QueryType)
        FrmCaptionEditor.frmDesigner = Me
        FrmCaptionEditor.ShowDialog()
        FrmCaptionEditor.Dispose()
        FrmCaptionEditor = Nothing
    End Sub

    ''' <summary>
    ''' Runs after a cell value changes. It keeps dependent columns consistent and marks the form
    ''' edited for every change.
    ''' </summary>
    Private Sub GridField_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles GridField.ItemChanged
        With Me.GridField
            Select Case e.Col
                ' Hiding a parameter clears its must-input and fast-filter flags, matching the
                ' BeforeEdit rule.
                Case .Cols.IndexOf("FVisible", True)
                    If e.NewValue = 0 Then
                        .Item(e.Row, "FMustInput") = 0
                        .Item(e.Row, "FFastFilter") = 0
                    End If
                Case .Cols.IndexOf("FSrcTable", True)
                    With Me.GridField
                        ' An empty source clears all five lookup settings.
                        If Win.EasyFC.IsNull(e.NewValue, "", "", False) = "" Then
                            .Item(Nothing, "FFilterField") = ""
                            .Item(Nothing, "FSrcField") = ""
                            .Item(Nothing, "FDisplayField") = ""
                            .Item(Nothing, "FColumnInfo") = ""
                            .Item(Nothing, "FSourceString") = ""
                        ElseIf VB.UCase(VB.Left(Trim(e.NewValue), 5)) = "LIST:" Then
                            Dim SourceStr As String = Mid(Trim(e.NewValue), 6)
                            Select Case Win.EasyFC.GetSubStringN(Win.EasyFC.GetSubString(SourceStr, "|", 1), ";")
                                Case 1
                                    .Item(Nothing, "FFilterField") = "FName"
                                    .Item(Nothing, "FSrcField") = "FName"
                                    .Item(Nothing, "FDisplayField") = "FName"
                                    .Item(Nothing, "FColumnInfo") = "Name:FName;Visible:True"
                                Case 2
                                    .Item(Nothing, "FFilterField") = "FName"
                                    .Item(Nothing, "FSrcField") = "FID"
                                    .Item(Nothing, "FDisplayField") = "FName"
                                    .Item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FName;Visible:True"
                                Case Else
                                    MsgBox("过多或过少的列，请按F2进行详细设置！", MsgBoxStyle.Information, "提示")
                            End Select
                            .Item(Nothing, "FSourceString") = e.NewValue
                        Else
                            ' The combo's FType selects the lookup layout. Types 1 and 4 read ID,
                            ' code and name from the chosen table. Type 1.5 lists detail items
                            ' across all item classes. Type 2 filters by FTypeID from FSrcFilter.
                            ' Type 3 lists bill numbers, filtered by FBillType only when
                            ' FSrcFilter is not empty.
                            Select Case CmbSrcTable.Field("FType")
                                Case 1, 4  '1:基础资料,4:常用基础资料
                                    .Item(Nothing, "FFilterField") = "FCode"
                                    .Item(Nothing, "FSrcField") = "FID"
                                    .Item(Nothing, "FDisplayField") = "FName"
                                    .Item(Nothing, "FSourceString") = "Select FID,FCode,FName" & " From " & e.NewValue & " Order by FCode"
                                    .Item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                                Case 1.5
                                    .Item(Nothing, "FFilterField") = "FCode"
                                    .Item(Nothing, "FSrcField") = "FID"
                                    .Item(Nothing, "FDisplayField") = "FName"
                                    .Item(Nothing, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                    .Item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"

                                Case 2
                                    .Item(Nothing, "FFilterField") = "FCode"
                                    .Item(Nothing, "FSrcField") = "FID"
                                    .Item(Nothing, "FDisplayField") = "FName"
                                    .Item(Nothing, "FSourceString") = "Select FID,FCode,FName" & " From " & e.NewValue & " Where FTypeID='" & CmbSrcTable.Field("FSrcFilter") & "'" _
                                     & " Order by FCode"
                                    .Item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                                Case 3
                                    .Item(Nothing, "FFilterField") = "FBillNo"
                                    .Item(Nothing, "FSrcField") = "FBillID"
                                    .Item(Nothing, "FDisplayField") = "FBillNo"
                                    If CmbSrcTable.Field("FSrcFilter") <> "" Then
                                        .Item(Nothing, "FSourceString") = "Select FBillID,FBillNo" & " From " & e.NewValue & " Where FBillType='" & CmbSrcTable.Field("FSrcFilter") & "'" _
                                         & " Order by FBillNo"
                                    Else
                                        .Item(Nothing, "FSourceString") = "Select FBillID,FBillNo" & " From " & e.NewValue _
                                         & " Order by FBillNo"
                                    End If
                                    .Item(Nothing, "FColumnInfo") = "Name:FBillID;Visible:False" & vbTab & "Name:FBillNo;Visible:True"
                            End Select
                        End If
                    End With
            End Select
        End With
        Me.Edited = True
    End Sub

    ''' <summary>
    ''' When this child becomes active, the main window's save command shows this form's Edited
    ''' state, and the close, save-as and export commands are enabled.
    ''' </summary>
    Private Sub frmReportParameter_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not Me.MdiParent Is Nothing Then
            With ModMain.MainWin
                .cmdSave.Enabled = Me.Edited
                .cmdClose.Enabled = True
                .cmdSaveAs.Enabled = True
                .cmdExport.Enabled = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' After disposal, the menus stay enabled only if some MDI child other than frmRoot is still
    ''' open.
    ''' </summary>
    Private Sub frmReportParameter_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Dim FoundChild As Boolean
        Dim frm As Object
        For Each frm In ModMain.MainWin.MdiChildren
            If Not TypeOf (frm) Is frmRoot Then
                FoundChild = True
                Exit For
            End If
        Next
        SetMenu(FoundChild)
    End Sub

    ''' <summary>
    ''' Copies the query ID to the clipboard as plain text.
    ''' </summary>
    Private Sub cmdCopyID_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopyID.Click
        System.Windows.Forms.Clipboard.SetDataObject(Me.QueryID)
        MsgBox("已将查询参数表代码复制到系统剪贴板！", vbInformation, "提示")
    End Sub

    ''' <summary>
    ''' Fires while a cell is being typed in, so the form is marked edited before the change is
    ''' committed.
    ''' </summary>
    Private Sub GridField_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridField.ChangeEdit
        Me.Edited = True
    End Sub

    ''' <summary>
    ''' One style editor serves both style columns. Type is set to 1 only for FStyle and otherwise
    ''' left at the editor's own value.
    ''' </summary>
    Private Sub GridField_CellButtonClick(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs) Handles GridField.CellButtonClick
        With Me.GridField
            If e.Col = .Cols.IndexOf("FStyle", True) OrElse e.Col = .Cols.IndexOf("FFastStyle", True) Then
                Dim frmStyleEditor As New frmFastStyleEditor
                If .Cols.IndexOf("FStyle", True) = e.Col Then
                    frmStyleEditor.Type = 1
                End If
                frmStyleEditor.Grid = Me.GridField
                frmStyleEditor.ShowDialog()
                frmStyleEditor.Dispose()
                frmStyleEditor = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' An empty Tag means the change came from the user and not from Load's fill.
    ''' </summary>
    Private Sub txtParaDescFormat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtParaDescFormat.TextChanged
        If Me.txtParaDescFormat.Tag = "" Then
            Me.Edited = True
        End If
    End Sub

    ''' <summary>
    ''' Edited is cleared only after the commit. A failed save rolls back and leaves Edited True, so
    ''' closing still asks to save.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        ModMain.MainWin.stbState.Text = "正在保存查询参数..."
        ModMain.Cnn.BeginTrans()
        Try
            ModReportData.SavePara(Me, ModMain.Cnn)
            ModMain.Cnn.CommitTrans()
            Me.Edited = False
        Catch ex As Exception
            ModMain.Cnn.RollbackTrans()
            MsgBox("保存查询参数出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        ModMain.MainWin.stbState.Text = "就绪"
    End Sub

    ''' <summary>
    ''' Closing runs the save prompt in frmReportParameter_Closing, and Closed then releases the
    ''' lock.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
