' Handles the events of a query-designer form. The form edits the table, relation, field and
' parameter grids of a SQL query definition, tests and previews the SQL built from it, and offers
' to save when the form closes. Both the preview and the test write the three definition grids
' inside a transaction on Cnn, ask for the SQL built from that stored definition, then roll back;
' in this file only the close prompt commits. Edited and SQLDefineEdited are shared flags: grid
' edit handlers raise them, the close prompt reads Edited, and the tab change reads and resets
' SQLDefineEdited. Activated and Deactivate must run in pairs: one inserts this form's toolbar
' links into the main window toolbar at index 3, and the other removes that same number of links
' from there.
Imports System.ComponentModel

Imports Easy.Win.EasyReport
Imports Easy.Win.EasyBase
Imports Easy.Win.DB

Imports C1.Win.C1FlexGrid

Partial Public Class frmReportQuery
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Key of the query being designed. It is passed to SQL generation, the lock key, the command
    ''' manager and the root grid lookup, and it is copied to the clipboard.
    ''' </summary>
    Public QueryID As String
    '定义是否改变
    Private SQLDefineEdited As Boolean

    ''' <summary>
    ''' When True, the record is treated as locked by another user. Description editing is refused,
    ''' and the close handler leaves the lock alone.
    ''' </summary>
    Public DataLocked As Boolean

    ''' <summary>
    ''' Created on first use by cmdCommandMgr_Click and kept here, so later clicks reopen the same
    ''' dialog instance with its state.
    ''' </summary>
    Public frmCommandMgr As frmQueryCommandMgr

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GridField As Easy.Win.EasyGrid
    Friend WithEvents GridRelation As Easy.Win.EasyGrid
    Friend WithEvents GridTable As Easy.Win.EasyGrid
    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents GridParas As Easy.Win.EasyGrid
    Friend WithEvents cmbSrcTable_Para As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command


    ''' <summary>
    ''' F2 opens a detail editor for the current field row. Data types 6 and 7 get frmDocStoreSet,
    ''' and all other types get the source editor.
    ''' </summary>
    Private Sub CmbSrcTable_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F2 Then
            If GridField.item(GridField.Row, "FDataType") = 6 Or GridField.item(GridField.Row, "FDataType") = 7 Then
                Dim frm As New frmDocStoreSet
                frm.pGrid = GridField
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Else
                ' Commits the cell being typed so the dialog reads the current value through
                ' pGrid; StartEditing afterwards reopens the editor on the same cell.
                GridField.FinishEditing()
                Dim frm As New frmReportQueryFieldSrcEdit
                frm.pGrid = GridField
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                GridField.StartEditing(GridField.Row, GridField.Col)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only acts when the form is hosted as an MDI child, where its commands are merged into the
    ''' main window toolbar.
    ''' </summary>
    Private Sub frmReportQuery_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.MdiParent Is Nothing Then

            With MainWin
                .C1ToolBar1.CommandLinks.BeginUpdate()
                Dim i As Integer
                Dim oLink As C1.Win.C1Command.C1CommandLink
                ' Walks backwards and always inserts at index 3. For links A, B, C, C goes in
                ' first, then B before it, then A, so the main toolbar ends with A, B, C at
                ' positions 3 to 5 in the form's own order.
                For i = Me.C1ToolBar1.CommandLinks.Count - 1 To 0 Step -1
                    oLink = New C1.Win.C1Command.C1CommandLink(Me.C1ToolBar1.CommandLinks(i).Command)
                    oLink.Text = Me.C1ToolBar1.CommandLinks(i).Text
                    oLink.Delimiter = Me.C1ToolBar1.CommandLinks(i).Delimiter
                    oLink.ButtonLook = Me.C1ToolBar1.CommandLinks(i).ButtonLook
                    .C1ToolBar1.CommandLinks.Insert(3, oLink)
                Next
                .C1ToolBar1.CommandLinks.EndUpdate()
                ' Save is offered only while the definition has unsaved edits.
                .cmdSave.Enabled = Edited

                .cmdClose.Enabled = True
                .cmdSaveAs.Enabled = True

                .cmdExport.Enabled = True
            End With
        End If
    End Sub

    Private Sub frmReportQuery_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.MdiParent Is Nothing Then

            With MainWin.C1ToolBar1.CommandLinks
                .BeginUpdate()
                ' Removes exactly as many links from index 3 as Activated inserted, which assumes
                ' the form's toolbar link count hasn't changed in between.
                .RemoveRange(3, Me.C1ToolBar1.CommandLinks.Count)

                .EndUpdate()
            End With
        End If
    End Sub


    ''' <summary>
    ''' Switches to the first tab and hands the import dialog the three definition grids, so it
    ''' fills them directly instead of returning data.
    ''' </summary>
    Private Sub cmdImportSysQuery_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.TabControl1.SelectedIndex = 0
        Dim frmImport As New FrmReportStyle1_ImportSQLDefine
        With frmImport

            .GridTable = Me.GridTable
            .GridRelation = Me.GridRelation
            .GridField = Me.GridField

            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub cmdTestQuery_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        '校验查询定义
        '******************************************************


        Dim strSQL As String
        Dim strValue As Char
        Dim Position As Integer
        Dim PositionEnd As Integer
        '******************************************************
        '记录定义
        Cnn.BeginTrans()
        ' Pushes unsaved grid rows into the database inside the transaction, because GetQuerySQL
        ' reads the definition from the tables and not from the grids.
        Try

            Me.GridTable.Connection = Cnn
            Me.GridRelation.Connection = Cnn
            Me.GridField.Connection = Cnn

            Me.GridTable.Update(False)
            Me.GridRelation.Update(False)
            Me.GridField.Update(False)


        Catch ex As Exception
            Cnn.RollbackTrans()

            MsgBox("保存查询定义失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub

        End Try

        '生成查询语句
        Dim oQuery As New EasyReport()
        ' An empty result skips the check below entirely, and no message is shown.
        strSQL = oQuery.GetQuerySQL(Cnn, QueryID, Easy.Win.EasyReport.QueryTypeEnum.SQL)
        oQuery = Nothing

        ' The grid updates above only exist to let the SQL be generated from the saved definition.
        ' Rolling back here means testing never persists the definition; the grids keep their rows'
        ' states (Update(False)), so the next check and the save write them again.
        Cnn.RollbackTrans()

        If strSQL <> "" Then
            ' The loop below rewrites each @token in place, then searches again from just after
            ' the replacement point.
            Position = InStr(strSQL, "@")
            While Position > 0
                ' Scans up to the first quote, space, closing parenthesis, comma or carriage
                ' return. If none is found, the For leaves PositionEnd at Len + 1, so after the
                ' decrement the token runs to the end of the string.
                For PositionEnd = Position To Len(strSQL)
                    strValue = Mid(strSQL, PositionEnd, 1)
                    If strValue = "'" Or strValue = " " Or strValue = ")" Or strValue = "," Or strValue = vbCr Then Exit For
                Next
                PositionEnd -= 1
                ' A bare "@" that is not preceded by "=" becomes a space, so "in (@)" turns into
                ' "in ( )".
                If PositionEnd = Position AndAlso Mid(strSQL, Position - 1, 1) <> "=" Then
                    strSQL = Strings.Left(strSQL, Position - 1) & " " & Mid(strSQL, PositionEnd + 1)
                Else
                    ' Every other token becomes the literal 0, so "FID=@ID)" turns into "FID=0)",
                    ' a valid comparison whatever the parameter's type.
                    strSQL = Strings.Left(strSQL, Position - 1) & "0" & Mid(strSQL, PositionEnd + 1)
                End If
                Position = InStr(Position + 1, strSQL, "@")
            End While

            ' ValiditySQL returns False on failure, and the reason is then read from
            ' ErrDescription.
            If Cnn.ValiditySQL(strSQL) Then
                '提示用户
                MsgBox("查询定义正确！", MsgBoxStyle.Information, "提示")
            Else
                MsgBox("查询定义错误，生成的SQL语句错误，错误信息：" & Cnn.ErrDescription, MsgBoxStyle.Exclamation, "提示")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Regenerates the SQL text only when the second tab is entered and a relation has changed
    ''' since the last regeneration.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.TabControl1.SelectedIndex = 1 And SQLDefineEdited Then
            ' Cleared before the save attempt, so a failed save is not retried on the next tab
            ' switch until another relation edit sets the flag again.
            SQLDefineEdited = False
            '记录定义
            Cnn.BeginTrans()
            Try

                Me.GridTable.Connection = Cnn
                Me.GridRelation.Connection = Cnn
                Me.GridField.Connection = Cnn

                Me.GridTable.Update(False)
                Me.GridRelation.Update(False)
                Me.GridField.Update(False)

            Catch ex As Exception
                Cnn.RollbackTrans()

                MsgBox("保存查询定义失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub

            End Try
            Dim strSQLText As String
            ' The SQL is read while the grid rows are still inside the open transaction, and the
            ' rollback follows immediately after.
            strSQLText = MiriBex.GetQuerySQL(QueryID, Easy.Win.EasyReport.QueryTypeEnum.SQL, False)

            Cnn.RollbackTrans()
            Me.txtSQL.Text = strSQLText
        End If
    End Sub

    ''' <summary>
    ''' A relation change marks the form as edited and also invalidates the SQL text shown on the
    ''' second tab.
    ''' </summary>
    Private Sub GridRelation_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        Edited = True
        SQLDefineEdited = True
    End Sub

    Private Sub frmReportQuery_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.DataLocked Then
            ' Releases this form's lock on the query, keyed as "1-" plus QueryID in t_r_sql_query,
            ' unless the record was opened as locked.
            EasyUser.UnLockData("t_r_sql_query", "1-" & QueryID)
        End If

    End Sub

    Private Sub frmReportQuery_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Commits pending cell edits in all three grids first, so their change handlers can set
        ' Edited before it is checked.
        Me.GridTable.FinishEditing()

        Me.GridRelation.FinishEditing()

        Me.GridField.FinishEditing()

        ' Closing proceeds by default. Only a failed save or the Cancel answer keeps the form
        ' open.
        e.Cancel = False
        If Edited Then
            '保存
            Select Case MsgBox("是否保存当前查询？", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore, "提示")
                Case MsgBoxResult.Yes
                    MainWin.stbState.Text = "正在保存查询..."
                    ' Saving runs in one transaction. On failure it is rolled back, the error is
                    ' shown, and the close is cancelled.
                    Cnn.BeginTrans()
                    Try
                        SaveQuery(Me, Cnn)
                        Cnn.CommitTrans()
                    Catch ex As Exception
                        Cnn.RollbackTrans()

                        MsgBox("保存查询出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")

                        e.Cancel = True

                    End Try
                    ' When the root tree has a query node selected, the row for this QueryID in
                    ' the root grid is reloaded to show the saved state. This runs whether the
                    ' save succeeded or failed.
                    If Strings.Left(MainWin.frmRoot.TreeView1.SelectedNode.Tag, 1) = "Q" Then
                        Dim i As Integer
                        i = MainWin.frmRoot.Grid.FindRow(QueryID, 0, "FQueryID")
                        If i >= 0 Then MainWin.frmRoot.Grid.RetrieveRow(i, "FQueryID")
                    End If
                    MainWin.stbState.Text = "就绪"
                Case MsgBoxResult.No

                Case MsgBoxResult.Cancel
                    '取消
                    e.Cancel = True
                    Return
                Case Else
                    Return
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Opens the name and description editor in edit mode for this query, with a back reference to
    ''' this form.
    ''' </summary>
    Private Sub cmdEditName_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If Me.DataLocked Then
            MsgBox("当前数据被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
            Return
        End If
        Dim frm As New frmReportQueryEdit
        With frm
            .QueryID = QueryID
            .QueryType = Easy.Win.EasyReport.QueryTypeEnum.SQL
            .AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.Edit
            .frmDesigner = Me


            .ShowDialog()

            .Dispose()
        End With
    End Sub

    Private Sub frmReportQuery_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim hasChild As Boolean = False
        Dim CFm As Object
        ' Looks for any MDI child other than the root window. The first one found ends the search,
        ' and the result decides which menus SetMenu enables.
        For Each CFm In MainWin.MdiChildren
            If TypeOf CFm Is frmRoot Then
                '此 MDI 子窗体是资源根目录窗体
            Else
                '此 MDI 子窗体是资源子窗体
                hasChild = True
                Exit For
            End If
        Next

        Call SetMenu(hasChild)
    End Sub


    Private Sub cmdCopyID_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' Puts the query key on the system clipboard as plain text.
        Clipboard.SetDataObject(QueryID)
        MsgBox("已将查询代码复制到系统剪贴板！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub GridField_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Edited = True
    End Sub


    Private Sub cmdCommandMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)

        If Me.frmCommandMgr Is Nothing Then
            frmCommandMgr = New frmQueryCommandMgr
            frmCommandMgr.QueryID = QueryID
            frmCommandMgr.pForm = Me
        End If
        frmCommandMgr.ShowDialog()
    End Sub

    Private Sub btnAddPara_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        GridParas.Rows.Insert()
    End Sub

    Private Sub btnInsertPara_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        GridParas.Rows.Insert(GridParas.Row)
    End Sub

    Private Sub btnRemovePara_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Removing a row marks the form edited. Adding or inserting rows does not set Edited here.
        If GridParas.Rows.Count > 0 Then
            GridParas.Rows.Delete()
            Edited = True
        End If
    End Sub

    ''' <summary>
    ''' Before a parameter cell is edited, this fills that column's combo list from the row's other
    ''' values, or cancels the edit when the row's settings make the cell irrelevant.
    ''' </summary>
    Private Sub GridParas_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs)
        With GridParas
            Select Case e.Col
                Case .Cols.IndexOf("FDefaultValue")
                    ' With no source, the default value can only be typed or chosen from the
                    ' built-in @ macros. In C1FlexGrid, the leading "|" makes the list an editable
                    ' combo.
                    Dim strTable As String = Trim(.item(e.Row, "FSrcTable"))
                    If strTable = "" Then
                        '输入缺省值
                        .Cols(e.Col).ComboList = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                    ElseIf UCase(Strings.Left(strTable, 5)) = "LIST:" Then
                        ' For a "LIST:" source, each "|" item adds its first ";" part. For
                        ' example, "LIST:1;Yes|2;No" adds "|1|2" after the macros.
                        Dim strList As String = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                        Dim List As String
                        List = Mid(strTable, 6)
                        Dim i As Integer
                        For i = 1 To Easy.Win.EasyFC.GetSubStringN(List, "|")
                            strList &= "|" & Easy.Win.EasyFC.GetSubString(Easy.Win.EasyFC.GetSubString(List, "|", i), ";", 1)
                        Next
                        .Cols(e.Col).ComboList = strList
                    Else
                        '选择表
                        Dim strList As String = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                        ' For a table source, the stored FSourceString is executed, and the
                        ' FFilterField column of every returned row is appended as a choice.
                        Dim tbl As DataTable = Cnn.GetDataTable(.item(e.Row, "FSourceString"))
                        Dim i As Integer
                        For i = 0 To tbl.Rows.Count - 1
                            strList &= "|" & tbl.Rows(i).Item(.item(e.Row, "FFilterField"))
                        Next
                        .Cols(e.Col).ComboList = strList
                    End If
                ' Number types 1 and 2 get numeric masks, type 3 gets date format names, and every
                ' other type gets an empty list.
                Case .Cols.IndexOf("FEditMask")
                    Dim vData As Object = .item(e.Row, "FDataType")
                    If vData = 1 Or vData = 2 Then
                        '数字
                        .Cols(e.Col).ComboList = "|#.##|###"
                    ElseIf vData = 3 Then
                        '日期
                        .Cols(e.Col).ComboList = "|" & _
            "ShortDate|" & _
            "LongDate|" & _
            "ShortDateShortTime|" & _
            "ShortDateLongTime|" & _
            "LongDateShortTime|" & _
            "LongDateLongTime|" & _
            "MediumDate|" & _
            "ShortTime|" & _
            "MediumTime|" & _
            "LongTime|" & _
            "DateAndTimeGMT|" & _
            "LongDateTimeGMT|" & _
            "DateTimeSortable|" & _
            "GMTSortable|" & _
            "YearAndMonth|" & _
            "MonthAndDay"
                    Else
                        .Cols(e.Col).ComboList = ""
                    End If
                ' Must-input and fast-filter flags cannot be edited on a hidden parameter.
                ' ItemChanged also resets both flags when FVisible is cleared.
                Case .Cols.IndexOf("FMustInput"), .Cols.IndexOf("FFastFilter")
                    If .item(e.Row, "FVisible") = 0 Then
                        e.Cancel = True
                    End If
                ' The operator list narrows by data type. For types other than 1 to 4, the
                ' column's existing list is left unchanged.
                Case .Cols.IndexOf("FOperator")
                    Select Case .item(e.Row, "FDataType")
                        Case 1
                            .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于|相似|不相似|包括|不包括"
                        Case 2
                            .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于|包括|不包括"
                        Case 3
                            .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于"
                        Case 4
                            .Cols(e.Col).ComboList = "等于"
                    End Select
                Case .Cols.IndexOf("FStyle")
                    If .item(e.Row, "FVisible") = 0 Then
                        e.Cancel = True
                    End If
                ' The fast-filter style can only be edited on a row where fast filtering is
                ' enabled.
                Case .Cols.IndexOf("FFastStyle")
                    If .item(e.Row, "FFastFilter") = 0 Then
                        e.Cancel = True
                    End If

            End Select
        End With

    End Sub

    Private Sub GridParas_CellButtonClick(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs)
        Select Case e.Col
            Case GridParas.Cols.IndexOf("FStyle"), GridParas.Cols.IndexOf("FFastStyle")
                Dim frm As New frmFastStyleEditor
                ' The FStyle button opens the style editor as a List type. The FFastStyle button
                ' opens it with the editor's default type.
                If GridParas.Cols.IndexOf("FStyle") = e.Col Then
                    frm.Type = ComboTypeEnum.List
                End If
                frm.Grid = GridParas
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
        End Select
    End Sub

    Private Sub GridParas_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        Edited = True
    End Sub

    ''' <summary>
    ''' Keeps dependent parameter columns consistent after a change, and always marks the form
    ''' edited at the end.
    ''' </summary>
    Private Sub GridParas_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        With GridParas
            Select Case e.Col
                Case .Cols.IndexOf("FVisible")
                    ' Hiding a parameter clears both flags that BeforeEdit blocks while it is
                    ' hidden.
                    If e.NewValue = 0 Then
                        .item(e.Row, "FMustInput") = 0
                        .item(e.Row, "FFastFilter") = 0
                    End If
                Case .Cols.IndexOf("FSrcTable")
                    ' An empty source table clears all five derived lookup columns.
                    If Easy.Win.EasyFC.IsNull(e.NewValue, "", "") = "" Then
                        .item(Nothing, "FFilterField") = ""
                        .item(Nothing, "FSrcField") = ""
                        .item(Nothing, "FDisplayField") = ""
                        .item(Nothing, "FColumnInfo") = ""
                        .item(Nothing, "FSourceString") = ""
                    ElseIf UCase(Strings.Left(Trim(e.NewValue), 5)) = "LIST:" Then
                        Dim List As String
                        List = Mid(Trim(e.NewValue), 6)
                        ' Any count other than 1 or 2 only shows a message and leaves the field
                        ' columns as they were.
                        Select Case Easy.Win.EasyFC.GetSubStringN(Easy.Win.EasyFC.GetSubString(List, "|", 1), ";")
                            Case 1
                                .item(Nothing, "FFilterField") = "FName"
                                .item(Nothing, "FSrcField") = "FName"
                                .item(Nothing, "FDisplayField") = "FName"
                                .item(Nothing, "FColumnInfo") = "Name:FName;Visible:True"
                            Case 2
                                .item(Nothing, "FFilterField") = "FName"
                                .item(Nothing, "FSrcField") = "FID"
                                .item(Nothing, "FDisplayField") = "FName"
                                .item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FName;Visible:True"
                            Case Else
                                MsgBox("过多或过少的列，请按F2进行详细设置！", MsgBoxStyle.Information, "提示")
                        End Select
                        ' In every LIST case, the raw text itself is stored as the source string.
                        .item(Nothing, "FSourceString") = e.NewValue
                    Else
                        ' For a table source, the column settings and the SELECT come from the
                        ' FType of the record chosen in cmbSrcTable_Para. An FType not listed here
                        ' leaves all derived columns unchanged.
                        Select Case cmbSrcTable_Para.Field("FType")
                            Case 1, 4
                                .item(Nothing, "FFilterField") = "FCode"
                                .item(Nothing, "FSrcField") = "FID"
                                .item(Nothing, "FDisplayField") = "FName"
                                .item(Nothing, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Order by FCode"
                                .item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            ' An FType of 1.5 ignores the chosen table name and reads detail rows
                            ' of t_Item, ordered by item class index and then code.
                            Case 1.5
                                .item(Nothing, "FFilterField") = "FCode"
                                .item(Nothing, "FSrcField") = "FID"
                                .item(Nothing, "FDisplayField") = "FName"
                                .item(Nothing, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                .item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            Case 2
                                .item(Nothing, "FFilterField") = "FCode"
                                .item(Nothing, "FSrcField") = "FID"
                                .item(Nothing, "FDisplayField") = "FName"
                                .item(Nothing, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Where FTypeID='" & cmbSrcTable_Para.Field("FSrcFilter") & "' Order by FCode"
                                .item(Nothing, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            Case 3
                                .item(Nothing, "FFilterField") = "FBillNo"
                                .item(Nothing, "FSrcField") = "FBillID"
                                .item(Nothing, "FDisplayField") = "FBillNo"
                                ' Bills are filtered by FBillType only when the chosen source
                                ' record has a non-empty FSrcFilter.
                                If cmbSrcTable_Para.Field("FSrcFilter") <> "" Then
                                    .item(Nothing, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Where FBillType='" & cmbSrcTable_Para.Field("FSrcFilter") & "' Order by FBillNo"
                                Else
                                    .item(Nothing, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Order by FBillNo"
                                End If
                                .item(Nothing, "FColumnInfo") = "Name:FBillID;Visible:False" & vbTab & "Name:FBillNo;Visible:True"

                        End Select
                    End If
            End Select
        End With
        Edited = True
    End Sub


End Class
