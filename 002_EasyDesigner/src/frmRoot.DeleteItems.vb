' Deletes the grid rows selected for the designer category chosen in the tree, removing each
' object's definition rows from the metadata tables and, in some cases, database tables as well.
' The first character of the selected tree node's Tag picks the branch. Each branch asks once for
' confirmation, then walks every grid row and handles the selected ones one at a time. Most
' branches first refuse an object that is open in an MDI designer window, locked through
' EasyUser.IsDataLocked, or still referenced elsewhere, and such a refusal leaves the whole
' handler. Deletions run through the shared Cnn connection, usually in one transaction per row,
' and the grid is reloaded once a branch's loop finishes.
Imports Easy.Win.EasyBase
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid

Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The handler assumes TreeView1 has a selected node. A Tag whose first letter matches none of
    ''' the cases does nothing. The single counter i indexes grid rows in every branch.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim i As Integer
        ' Only the first character of the Tag is examined, so any Tag beginning with "T" routes to
        ' the template branch whatever follows it.
        Select Case Strings.Left(CStr(TreeView1.SelectedNode.Tag), 1)
            Case "B"

                '删除基础资料
                If MsgBox("确定删除选定的基础资料类别？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                ' Rows are visited by index from 0 to Count - 1, and only selected ones are
                ' handled. A failure inside the Try is reported and the loop moves on. Each check
                ' below that rejects a row uses Exit Sub, which stops the remaining rows and skips
                ' Grid.RefreshData.
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Try
                            ' The class ID is read from row i's FItemClassID column in the primary
                            ' buffer, the same way every branch reads its key columns.
                            Dim strItemClassID As String = CStr(Grid.Item(i, "FItemClassID", BufferNameEnum.PrimaryBuffer, True))
                            Dim rsTemp As DataTable
                            ' Single quotes in the ID are doubled so it can sit inside a SQL
                            ' string literal; the same Replace pattern wraps quoted values
                            ' throughout this handler.
                            rsTemp = Cnn.GetDataTable("Select FName,FType,FSQLTableName From t_itemclass Where FItemClassID='" & Replace(strItemClassID, "'", "''") & "'")
                            Dim strTableName As String
                            If rsTemp.Rows.Count > 0 Then
                                ' Only classes whose FType is 2 may be removed; any other value is
                                ' treated as a preset class and rejected before anything is
                                ' changed.
                                If rsTemp.Rows(0).Item("FType") <> 2 Then
                                    MsgBox("不能删除系统预设基础资料类别！", MsgBoxStyle.Exclamation, "提示")
                                    rsTemp.Dispose()
                                    Exit Sub
                                End If
                                ' FSQLTableName names the physical table behind the class, which
                                ' the checks and the Drop Table below work on.
                                strTableName = Trim(CStr(rsTemp.Rows(0).Item("FSQLTableName")))
                            End If
                            ' If the class row was not found, strTableName was never assigned and
                            ' is Nothing, which VB string comparison treats as equal to "", so the
                            ' handler leaves without deleting.
                            If strTableName = "" Then Exit Sub
                            '基础资料类别里面尚有记录不能删除
                            If Cnn.GetSingleValue("Select count(*) from " & strTableName) > 0 Then
                                MsgBox("此基础资料类别已存在数据，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If
                            '基础资料类别是否被其它基础资料类别的辅助项引用
                            Dim strRef As String
                            ' Looks for a property description of another class that takes this
                            ' table as its source; rows belonging to the class being deleted are
                            ' excluded by the FItemClassID filter.
                            strRef = Cnn.GetSingleValue("Select Top 1 FItemClassID From t_ItemPropDesc Where FSrcTable='" & Replace(strTableName, "'", "''") & "' And FItemClassID<>'" & Replace(strItemClassID, "'", "''") & "'")
                            If strRef <> "" Then
                                Dim strItemName As String
                                ' The referencing class's name is looked up only to show it in the
                                ' message.
                                strItemName = Cnn.GetSingleValue("Select FName From t_itemclass Where FItemClassID='" & Replace(strRef, "'", "''") & "'")
                                MsgBox("此基础资料类别已被" & strItemName & "引用，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If

                            'UI方案是否被引用
                            strRef = Cnn.GetSingleValue("Select Top 1 FTemplateID From t_m_ctl_base Where FSrcTable='" & Replace(strTableName, "'", "''") & "'")
                            If strRef <> "" Then
                                Dim strItemName As String
                                strItemName = Cnn.GetSingleValue("Select FTemplateName From t_m_form Where FTemplateID='" & Replace(strRef, "'", "''") & "'")
                                MsgBox("此基础资料类别已被" & strItemName & "引用，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If

                            'UI方案是否被引用
                            strRef = Cnn.GetSingleValue("Select Top 1 FTemplateID From t_m_ctl_gridcol Where FSrcTable='" & Replace(strTableName, "'", "''") & "'")
                            If strRef <> "" Then
                                Dim strItemName As String
                                strItemName = Cnn.GetSingleValue("Select FTemplateName From t_m_form Where FTemplateID='" & Replace(strRef, "'", "''") & "'")
                                MsgBox("此基础资料类别已被" & strItemName & "引用，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If

                            ' The table drop and all metadata deletes for the class share one
                            ' transaction, committed only after the last statement succeeds; an
                            ' exception in any of them goes to the Catch.
                            Cnn.BeginTrans()
                            Cnn.Execute("Drop Table " & strTableName)
                            ' Property descriptions, commands, the class row and its groups are
                            ' removed by class ID, while t_DBKey is matched by table name.
                            Cnn.Execute("Delete From t_ItemPropDesc Where FItemClassID='" & Replace(strItemClassID, "'", "''") & "'")
                            Cnn.Execute("Delete From t_ItemCommand Where FItemClassID='" & Replace(strItemClassID, "'", "''") & "'")
                            Cnn.Execute("Delete From t_ItemClass Where FItemClassID='" & Replace(strItemClassID, "'", "''") & "'")
                            Cnn.Execute("Delete From t_ItemGroup Where FItemClassID='" & Replace(strItemClassID, "'", "''") & "'")
                            Cnn.Execute("Delete From t_DBKey Where FTableName='" & Replace(strTableName, "'", "''") & "'")
                            ' Two kinds of language rows go: the class caption under
                            ' "t_ItemClass.<id>", and every key starting with the table name and a
                            ' dot, so for a table t_Cust a key such as "t_Cust.FName" matches the
                            ' LIKE pattern.
                            Cnn.Execute("Delete from t_LanguageData Where FKey='t_ItemClass." & Replace(strItemClassID, "'", "''") & "' And FClass=1")
                            Cnn.Execute("Delete from t_LanguageData Where FKey like '" & Replace(strTableName, "'", "''") & ".%' And FClass=1")
                            Cnn.CommitTrans()

                        Catch ex As Exception
                            ' Any failure in this row's work is rolled back and reported, and the
                            ' loop continues with the next selected row.
                            cnn.RollbackTrans()
                            MsgBox("删除基础资料类出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                ' Reloads the grid so removed classes disappear; this is reached only when the
                ' loop ran to the end.
                Grid.RefreshData()

            ' Auxiliary types are rows of t_SubMesType whose items live in t_SubMessage under
            ' FTypeID, and the checks below look for references to the type before it can go.
            Case "A" '删除辅助资料
                If MsgBox("确定删除选定的辅助资料类别？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Try
                            Dim strTypeID As String
                            strTypeID = CStr(Grid.Item(i, "FTypeID", BufferNameEnum.PrimaryBuffer, True))
                            Dim strTagetStr As String
                            '被其它基础类别内定引用
                            strTagetStr = Cnn.GetSingleValue("Select FItemClassID From t_ItemPropDesc Where FSrcTable='t_SubMessage' And FSrcFilter='" & Replace(strTypeID, "'", "''") & "'")
                            If strTagetStr <> "" Then
                                MsgBox("此辅助资料类别已被" & Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(strTagetStr, "'", "''") & "'") & "引用，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If

                            '被数据库文档引用
                            strTagetStr = Cnn.GetSingleValue("Select FTableID From t_m_DBField Where FSrcTable='t_SubMessage' And FSrcFilter='" & Replace(strTypeID, "'", "''") & "'")
                            If strTagetStr <> "" Then
                                ' FTableID is compared unquoted, so Val turns the returned string
                                ' into a number; Val of a non-numeric string gives 0.
                                MsgBox("此辅助资料类别已被" & Cnn.GetSingleValue("Select FName from t_m_DBTable Where FTableID=" & Val(strTagetStr)) & "数据库文档引用，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If

                            Dim rsTemp, rs2 As DataTable
                            Dim rsRef As DataRow
                            Dim sn As String

                            ' Template controls keep their filter inside FSourceString rather than
                            ' in its own column, so every base control sourced from t_SubMessage
                            ' is loaded and the FTypeID value that GetFilterValueFromSQLWhere
                            ' returns for its string is compared.
                            rsTemp = Cnn.GetDataTable("Select FTemplateID,FSourceString From t_m_ctl_base Where FSrcTable='t_SubMessage'")
                            For Each rsRef In rsTemp.Rows
                                ' Both sides are lowered, so a filter value "ab" matches type ID
                                ' "AB". The first matching control's template name is reported and
                                ' the handler stops.
                                If LCase(GetFilterValueFromSQLWhere(CStr(rsRef("FSourceString")), "FTypeID")) = LCase(strTypeID) Then
                                    sn = Cnn.GetSingleValue("Select FTemplateName From t_m_form Where FTemplateID='" & rsRef("FTemplateID") & "'")
                                    MsgBox("此辅助资料类别已被" & sn & "引用，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            Next

                            ' Grid columns are scanned the same way after base controls, so a
                            ' template referenced by both is reported from the base-control pass.
                            rs2 = Cnn.GetDataTable("Select FTemplateID,FSourceString From t_m_ctl_gridcol Where FSrcTable='t_SubMessage'")
                            For Each rsRef In rs2.Rows
                                If LCase(GetFilterValueFromSQLWhere(CStr(rsRef("FSourceString")), "FTypeID")) = LCase(strTypeID) Then
                                    sn = Cnn.GetSingleValue("Select FTemplateName From t_m_form Where FTemplateID='" & rsRef("FTemplateID") & "'")
                                    MsgBox("此辅助资料类别已被" & sn & "引用，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            Next

                            '类别里面尚有项不能删除
                            If Cnn.GetSingleValue("Select Count(FTypeID) As RecCount From t_SubMessage Where FTypeID='" & Replace(strTypeID, "'", "''") & "'") > 0 Then
                                MsgBox("存在数据项，不能删除！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            Else
                                Dim strTypeName As String
                                strTypeName = Cnn.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & Replace(strTypeID, "'", "''") & "'")
                                ' These two deletes are not wrapped in BeginTrans and CommitTrans,
                                ' so each Execute takes effect on its own.
                                Cnn.Execute("Delete From t_SubMesType Where FTypeID='" & Replace(strTypeID, "'", "''") & "'")
                                Cnn.Execute("Delete from t_LanguageData Where FKey='t_SubMesType." & Replace(strTypeID, "'", "''") & "' And FClass=1")
                            End If
                        Catch ex As Exception
                            ' A failure in any query or delete for this type is reported, and the
                            ' loop moves to the next selected row.
                            MsgBox("删除辅助资料项失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                Grid.RefreshData()

            ' Templates are rows of t_m_form. Deleting one removes its controls, commands, scripts
            ' and language entries, and for FClass 0 may also drop its storage tables.
            Case "T" '删除模板
                If MsgBox("确定删除选定模板？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Dim strTemplateID As String
                        strTemplateID = CStr(Grid.Item(i, "FTemplateID", BufferNameEnum.PrimaryBuffer, True))
                        Dim frmTemp As Object
                        ' A template open in a bill designer window cannot be deleted. TemplateID
                        ' is read late-bound through Object, so the comparison uses whatever that
                        ' property returns.
                        For Each frmTemp In MainWin.MdiChildren
                            If TypeOf frmTemp Is frmBillDesigner Then
                                If frmTemp.TemplateID = strTemplateID Then
                                    MsgBox("指定模板正在编辑，请先关闭！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' The lock is checked in t_m_form with the template ID as key, and a True
                        ' result stops the handler.
                        If EasyUser.IsDataLocked("t_m_form", strTemplateID, True, Nothing, Nothing, Nothing) Then Exit Sub

                        ' Print templates live in t_pnt_form with the parent's ID in FParentID.
                        ' FClass 0 is used for templates here and FClass 1 for reports in the
                        ' report branch, and those print templates must be removed first.
                        If Cnn.GetSingleValue("Select count(*) from t_pnt_form Where FClass=0 And FParentID='" & Replace(strTemplateID, "'", "''") & "'") > 0 Then
                            MsgBox("指定模板已存在打印模板数据，请先删除打印模板！", MsgBoxStyle.Exclamation, "提示")
                            Exit Sub
                        End If

                        ' BeginTrans is called before Try, so an exception it raises is not caught
                        ' here. The Catch below undoes everything from the deletes through the
                        ' optional table drops.
                        Cnn.BeginTrans()
                        Try
                            ' The storage table's name is read before the template's row is deleted.
                            Dim strTName As String = Cnn.GetSingleValue("Select isnull(FUpdateTableName,'') as FUpdateTableName from t_m_form Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            ' The form row goes first, followed by every control table keyed by
                            ' FTemplateID, all under the one transaction.
                            Cnn.Execute("Delete from t_m_form Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_base Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_label Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_grid Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_gridcol Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_image Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_button Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_line Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_ctl_tabControl Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_Command Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_m_chkexpand Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                            ' Script objects are removed under two classes derived from the row's
                            ' FClass. For example, FClass 0 clears script rows of FClass 1 and 11.
                            Cnn.Execute("Delete from t_script_obj Where (FClass=" & Grid.Item(i, "FClass", BufferNameEnum.PrimaryBuffer, True) + 1 & " Or FClass=" & Grid.Item(i, "FClass", BufferNameEnum.PrimaryBuffer, True) + 11 & ") And FParentID='" & Replace(strTemplateID, "'", "''") & "'")
                            ' Only FClass 0 templates go through the storage-table cleanup; for
                            ' other classes the storage tables are left alone.
                            If Grid.Item(i, "FClass", BufferNameEnum.PrimaryBuffer, True) = 0 Then
                                '关联处理:
                                If strTName <> "" Then
                                    ' This template's t_m_form row was already deleted inside the
                                    ' same transaction, so the count sees only other templates. If
                                    ' templates A and B both use t_Bill, deleting A gives 1 and
                                    ' nothing is dropped; deleting B afterwards gives 0 and offers
                                    ' the drop.
                                    If Cnn.GetSingleValue("Select count(FTemplateID) from t_m_form Where FUpdateTableName='" & Replace(strTName, "'", "''") & "'") = 0 Then
                                        ' The prompt appears while the transaction is still open.
                                        ' DefaultButton2 makes No the default, and No keeps the
                                        ' tables and deletes only the template.
                                        If MsgBox("存储表已经没有被其它单据模板引用，要删除存储表及数据结构文档吗？", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                                            Dim Rc As DataRow
                                            Dim rsTable As DataTable
                                            '删除数据表

                                            Dim intGroupID As Integer
                                            ' The storage table's documentation row gives its
                                            ' group, and every documented table in that group is
                                            ' dropped, not only the table named in
                                            ' FUpdateTableName.
                                            intGroupID = Cnn.GetSingleValue("Select FGroupID from t_m_DBTable Where FSQLTableName='" & Replace(strTName, "'", "''") & "'")
                                            rsTable = Cnn.GetDataTable("Select FTableID,FSQLTableName From t_m_DBTable Where FGroupID=" & intGroupID)

                                            ' For each table in the group, the physical table is
                                            ' dropped and its field documentation is deleted by
                                            ' table ID; the group's table rows go after the loop.
                                            For Each Rc In rsTable.Rows
                                                'drop表
                                                Cnn.Execute("Drop table " & Rc.Item("FSQLTableName"))
                                                '删除字段
                                                Cnn.Execute("Delete from t_m_DBField Where FTableID=" & Rc.Item("FTableID"))
                                            Next
                                            Cnn.Execute("Delete from t_m_DBTable Where FGroupID=" & intGroupID)
                                            ' t_DBKey is cleared only for the storage table's own
                                            ' name, not for the other tables of the group.
                                            Cnn.Execute("Delete from t_DBKey Where FTableName='" & Replace(strTName, "'", "''") & "'")
                                        End If
                                    End If
                                End If
                            End If

                            ' Language entries go last: the template caption under "t_m_form.<id>"
                            ' and every command entry under the prefix "t_m_Command.<id>.".
                            Cnn.Execute("Delete from t_LanguageData Where FKey='t_m_form." & Replace(strTemplateID, "'", "''") & "' And FClass=1")
                            Cnn.Execute("Delete from t_LanguageData Where FKey like 't_m_Command." & Replace(strTemplateID, "'", "''") & ".%' And FClass=1")
                            Cnn.CommitTrans()
                        Catch ex As Exception
                            ' Any failure undoes this template's deletes, including the optional
                            ' group cleanup, and the loop continues with the next row.
                            Cnn.RollbackTrans()
                            MsgBox("删除模板信息出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                Grid.RefreshData()

            ' Saved queries share the t_r_sql_query tables with query conditions and reports, told
            ' apart by FQueryType: this branch uses 1, the condition branch 2 and the report
            ' branch 0.
            Case "Q"
                If MsgBox("确定删除选定的查询？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Dim strQueryID As String
                        strQueryID = CStr(Grid.Item(i, "FQueryID", BufferNameEnum.PrimaryBuffer, True))
                        Dim frmTemp As Object
                        ' Query windows are matched by QueryID only, not by type, so an open
                        ' frmReportQuery with the same ID blocks deletion in this branch, the
                        ' condition branch and the parameter branch alike.
                        For Each frmTemp In MainWin.MdiChildren
                            If TypeOf frmTemp Is frmReportQuery Then
                                If frmTemp.QueryID = strQueryID Then
                                    MsgBox("指定的查询正在编辑，请先关闭！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' The lock key joins the query type and the ID, so query "Q7" is checked
                        ' as "1-Q7" in t_r_sql_query.
                        If EasyUser.IsDataLocked("t_r_sql_query", "1-" & strQueryID, True, Nothing, Nothing, Nothing) Then Exit Sub

                        Cnn.BeginTrans()
                        Try
                            ' Tables, relations and fields are removed before the query header,
                            ' all under one transaction.
                            Cnn.Execute("Delete from t_r_sql_query_table Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=1")
                            Cnn.Execute("Delete from t_r_sql_query_relation Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=1")
                            Cnn.Execute("Delete from t_r_sql_query_field Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=1")
                            Cnn.Execute("Delete from t_r_sql_query Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=1")
                            ' Parameter fields for the same ID are removed under FQueryType 11,
                            ' not 1.
                            Cnn.Execute("Delete from t_r_sql_para_field Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=11")
                            Cnn.CommitTrans()
                        Catch ex As Exception
                            Cnn.RollbackTrans()
                            MsgBox("删除查询失败。失败原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                Grid.RefreshData()

            Case "W"
                ' Query conditions are handled like queries, but with FQueryType 2 and lock key
                ' "2-<id>", and no parameter rows are removed for them.
                If MsgBox("确定删除选定的查询条件？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Dim strQueryID As String
                        strQueryID = CStr(Grid.Item(i, "FQueryID", BufferNameEnum.PrimaryBuffer, True))
                        Dim frmTemp As Object
                        For Each frmTemp In MainWin.MdiChildren
                            If TypeOf frmTemp Is frmReportQuery Then
                                If frmTemp.QueryID = strQueryID Then
                                    MsgBox("指定的查询条件正在编辑，请先关闭！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            End If
                        Next
                        If EasyUser.IsDataLocked("t_r_sql_query", "2-" & strQueryID, True, Nothing, Nothing, Nothing) Then Exit Sub

                        Cnn.BeginTrans()
                        Try
                            Cnn.Execute("Delete from t_r_sql_query_table Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=2")
                            Cnn.Execute("Delete from t_r_sql_query_relation Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=2")
                            Cnn.Execute("Delete from t_r_sql_query_field Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=2")
                            Cnn.Execute("Delete from t_r_sql_query Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=2")
                            Cnn.CommitTrans()
                        Catch ex As Exception
                            Cnn.RollbackTrans()
                            MsgBox("删除查询失败。失败原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                Grid.RefreshData()

            Case "P"
                If MsgBox("确定删除选定查询参数表？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Dim strQueryID As String
                        Dim lngQueryType As Integer
                        strQueryID = CStr(Grid.Item(i, "FQueryID", BufferNameEnum.PrimaryBuffer, True))
                        ' Parameter sets are keyed by both type and ID, so the type read from the
                        ' row enters the lock key and both deletes.
                        lngQueryType = CInt(Grid.Item(i, "FQueryType", BufferNameEnum.PrimaryBuffer, True))

                        Dim frmTemp As Object
                        For Each frmTemp In MainWin.MdiChildren
                            If TypeOf frmTemp Is frmReportQuery Then
                                If frmTemp.QueryID = strQueryID Then
                                    MsgBox("指定的查询参数正在编辑，请先关闭！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' For a row with FQueryType 0 and ID "R1", the key is "0-R1", checked
                        ' against t_r_sql_para.
                        If EasyUser.IsDataLocked("t_r_sql_para", lngQueryType & "-" & strQueryID, True, Nothing, Nothing, Nothing) Then Exit Sub
                        Cnn.BeginTrans()
                        Try
                            ' Parameter fields are deleted before their parameter header, and the
                            ' numeric type goes into the SQL unquoted.
                            Cnn.Execute("Delete from t_r_sql_para_field Where FQueryType=" & lngQueryType & " And FQueryID='" & Replace(strQueryID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_r_sql_para Where FQueryType=" & lngQueryType & " And FQueryID='" & Replace(strQueryID, "'", "''") & "'")
                            Cnn.CommitTrans()
                        Catch ex As Exception
                            Cnn.RollbackTrans()
                            MsgBox("删除参数失败。失败原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                Grid.RefreshData()

            ' Before deletion, reports are checked for open designer windows of three styles, for
            ' locks and for print templates.
            Case "R"
                If MsgBox("确定删除选中的报表？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Dim strReportID As String
                        strReportID = CStr(Grid.Item(i, "FReportID", BufferNameEnum.PrimaryBuffer, True))
                        Dim frmTemp As Object
                        For Each frmTemp In MainWin.MdiChildren
                            ' Or evaluates every TypeOf test, and any of the three report designer
                            ' forms with a matching ReportID blocks deletion.
                            If TypeOf frmTemp Is FrmReportStyle1 Or TypeOf frmTemp Is FrmReportStyle2 Or TypeOf frmTemp Is FrmReportStyle3 Then
                                If frmTemp.ReportID = strReportID Then
                                    MsgBox("指定的报表正在编辑，请先关闭！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            End If
                        Next
                        If EasyUser.IsDataLocked("t_r_main", strReportID, True, Nothing, Nothing, Nothing) Then Exit Sub
                        ' Print templates with FClass 1 and this report as parent block deletion.
                        If Cnn.GetSingleValue("Select count(*) from t_pnt_form Where FClass=1 And FParentID='" & Replace(strReportID, "'", "''") & "'") > 0 Then
                            MsgBox("指定报表已存在打印模板数据，请先删除打印模板！", MsgBoxStyle.Exclamation, "提示")
                            Exit Sub
                        End If

                        Cnn.BeginTrans()
                        Try
                            ' The report's query definition is stored under FQueryType 0 with the
                            ' report ID as FQueryID, so its query tables, parameters and fields go
                            ' with it.
                            Cnn.Execute("Delete t_r_sql_query Where FQueryID='" & Replace(strReportID, "'", "''") & "' And FQueryType=0")
                            Cnn.Execute("Delete t_r_sql_query_table Where FQueryID='" & Replace(strReportID, "'", "''") & "' And FQueryType=0")
                            Cnn.Execute("Delete t_r_sql_query_relation Where FQueryID='" & Replace(strReportID, "'", "''") & "' And FQueryType=0")
                            Cnn.Execute("Delete t_r_sql_query_field Where FQueryID='" & Replace(strReportID, "'", "''") & "' And FQueryType=0")
                            Cnn.Execute("Delete t_r_sql_para Where FQueryID='" & Replace(strReportID, "'", "''") & "' And FQueryType=0")
                            Cnn.Execute("Delete t_r_sql_para_field Where FQueryID='" & Replace(strReportID, "'", "''") & "' And FQueryType=0")
                            ' Layout rows, columns, cells and cell styles, linked reports, column
                            ' settings and commands are removed before the t_r_main row.
                            Cnn.Execute("Delete t_r_ud_grid_row Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete t_r_ud_grid_col Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete t_r_ud_grid_cell Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete t_r_ud_grid_cellstyle Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete t_r_relreports Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete t_r_sp_colset Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete t_r_command Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete t_r_main Where FReportID='" & Replace(strReportID, "'", "''") & "'")
                            ' Saved grid style schemes use the grid ID "EasyReport-" plus the
                            ' report ID, for example "EasyReport-R1".
                            Cnn.Execute("Delete from t_gridstyleproj Where FGridID='EasyReport-" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_gridstyleproj_col Where FGridID='EasyReport-" & Replace(strReportID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_LanguageData Where FKey='t_r_main." & Replace(strReportID, "'", "''") & "' And FClass=1")

                            Cnn.CommitTrans()
                            ' Locally stored values under the prefix "EasyReport-<id>-" are
                            ' cleared only after the commit succeeds, so a failed deletion keeps
                            ' them.
                            EasyUser.DeleteLocalValues("EasyReport-" & strReportID & "-")
                        Catch ex As Exception
                            Cnn.RollbackTrans()
                            MsgBox("删除报表失败。失败原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                Grid.RefreshData()

            ' Print templates are identified by class, parent ID and format ID, and their header
            ' and control rows live in the t_pnt_ tables.
            Case "M" '删除打印模板
                If MsgBox("确定删除选定打印模板？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Dim intFormatClass As Short
                        Dim strParentID As String
                        Dim strFormatID As String

                        intFormatClass = CShort(Grid.Item(i, "FClass", BufferNameEnum.PrimaryBuffer, True))
                        ' For class 3 the parent ID is not read from the grid, and strParentID
                        ' stays Nothing.
                        If intFormatClass <> 3 Then
                            strParentID = CStr(Grid.Item(i, "FParentID", BufferNameEnum.PrimaryBuffer, True))
                        End If
                        strFormatID = CStr(Grid.Item(i, "FFormatID", BufferNameEnum.PrimaryBuffer, True))
                        Dim frmTemp As Object
                        For Each frmTemp In MainWin.MdiChildren
                            ' Windows that are not print designers are skipped by jumping to the
                            ' label just before Next.
                            If Not TypeOf frmTemp Is frmPrintDesigner Then
                                GoTo NextForm
                            End If
                            ' All three parts must match for an open designer to block deletion,
                            ' and the values are compared late-bound.
                            If frmTemp.FormatClass = intFormatClass And _
                               frmTemp.ParentID = strParentID And _
                               frmTemp.FormatID = strFormatID Then
                                MsgBox("指定打印模板正在编辑，请先关闭！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If
NextForm:
                        Next
                        ' The lock key is the plain concatenation of class, parent and format, so
                        ' class 0, parent "T1" and format "F2" give "0T1F2".
                        If EasyUser.IsDataLocked("t_pnt_form", intFormatClass & strParentID & strFormatID, True, Nothing, Nothing, Nothing) Then Exit Sub
                        Cnn.BeginTrans()
                        Try
                            ' IIf drops the parent filter from the header delete when the class is
                            ' 3; the control deletes below always filter on FParentID.
                            Cnn.Execute("Delete from t_pnt_form Where FClass=" & CStr(intFormatClass) & IIf(intFormatClass <> 3, " And FParentID='" & Replace(strParentID, "'", "''") & "'", "") & " And FFormatID='" & Replace(strFormatID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_pnt_ctl_base Where FClass=" & CStr(intFormatClass) & " And FParentID='" & Replace(strParentID, "'", "''") & "' And FFormatID='" & Replace(strFormatID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_pnt_ctl_label Where FClass=" & CStr(intFormatClass) & " And FParentID='" & Replace(strParentID, "'", "''") & "' And FFormatID='" & Replace(strFormatID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_pnt_ctl_grid Where FClass=" & CStr(intFormatClass) & " And FParentID='" & Replace(strParentID, "'", "''") & "' And FFormatID='" & Replace(strFormatID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_pnt_ctl_gridcol Where FClass=" & CStr(intFormatClass) & " And FParentID='" & Replace(strParentID, "'", "''") & "' And FFormatID='" & Replace(strFormatID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_pnt_ctl_image Where FClass=" & CStr(intFormatClass) & " And FParentID='" & Replace(strParentID, "'", "''") & "' And FFormatID='" & Replace(strFormatID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_pnt_ctl_line Where FClass=" & CStr(intFormatClass) & " And FParentID='" & Replace(strParentID, "'", "''") & "' And FFormatID='" & Replace(strFormatID, "'", "''") & "'")
                            cnn.CommitTrans()
                        Catch ex As Exception
                            Cnn.RollbackTrans()
                            MsgBox("删除打印模板信息出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                Grid.RefreshData()
                ' After the grid reload, the refresh button's handler is also run, called directly
                ' with Nothing as its event arguments.
                btnRefresh_Click(btnRefresh, Nothing)

            ' Navigation layers are removed together with their control rows and correlative rows,
            ' all matched by FLayerID in one transaction.
            Case "N" '删除图形导航层
                If MsgBox("确定删除选定的图形导航层？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        Dim strLayerID As String
                        strLayerID = CStr(Grid.Item(i, "FLayerID", BufferNameEnum.PrimaryBuffer, True))
                        Dim frmTemp As Object
                        For Each frmTemp In MainWin.MdiChildren
                            ' Only frmNvgLayerDesigner windows showing the same LayerID block
                            ' deletion.
                            If TypeOf frmTemp Is frmNvgLayerDesigner Then
                                If frmTemp.LayerID = strLayerID Then
                                    MsgBox("指定的图形导航层正在编辑，请先关闭！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' The lock is checked in t_menu_nvg_layer with the layer ID as the plain
                        ' key.
                        If EasyUser.IsDataLocked("t_menu_nvg_layer", strLayerID, True, Nothing, Nothing, Nothing) Then Exit Sub
                        Cnn.BeginTrans()
                        Try
                            Cnn.Execute("Delete from t_menu_nvg_layer Where FLayerID='" & Replace(strLayerID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_menu_nvg_layer_ctl Where FLayerID='" & Replace(strLayerID, "'", "''") & "'")
                            Cnn.Execute("Delete from t_menu_nvg_layer_correlative Where FLayerID='" & Replace(strLayerID, "'", "''") & "'")
                            Cnn.CommitTrans()
                        Catch ex As Exception
                            Cnn.RollbackTrans()
                            MsgBox("删除导航层失败。失败原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Next
                ' The grid is reloaded once every selected layer has been handled.
                Grid.RefreshData()

        End Select
    End Sub

End Class
