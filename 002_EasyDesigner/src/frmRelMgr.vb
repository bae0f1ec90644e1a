''' <summary>
''' Maintains the bill-relation settings stored in table t_bill_relsyn through one grid that the
''' tree selection reconfigures for two kinds of rows. Rows with a non-empty FSrcRelField are
''' relation-sync links between a source and a target bill. Rows with an empty FSrcRelField are
''' exclusion settings grouped by bill and check level. The Add, Edit and Delete buttons branch on
''' the same node names as the grid setup, so the grid always holds the rows of the selected node.
''' Export copies the whole table into a new Jet file, and Import hands a chosen file to
''' ImportRelSynSet.
''' </summary>
Public Class frmRelMgr
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid needs its connection before any tree selection, because the AfterSelect handler
        ' calls Retrieve straight away.
        EasyGrid1.Connection = Cnn
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Reset and Cols.Clear run first so the columns, table and query of the other node do not
        ' carry over into this layout.
        EasyGrid1.Reset()
        EasyGrid1.Cols.Clear()

        ' The node names here must match those used by the button handlers, which choose their
        ' dialogs with the same Select Case.
        Select Case e.Node.Name
            Case "RelSyn"
                ' FIndex is hidden but kept updatable because it is the DataOrderColumn, so
                ' dragging rows changes the stored order.
                With EasyGrid1.Cols.Add()
                    .FieldName = "FIndex"
                    .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                    .Update = True
                    .Visible = False
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FSrcBillType"
                    .Update = True
                    ' FSrcBillType, FSrcRelField, FTagBillType and FTagRelField are the DBKey
                    ' columns, so together these four values identify a relation row, and Edit
                    ' passes the same four to its dialog.
                    .DBKey = True
                    .Caption = "源单据|代码"
                End With

                With EasyGrid1.Cols.Add()
                    ' FSrcBillName has no Update flag, because it comes from the join with
                    ' t_m_form and is not a column of t_bill_relsyn.
                    .FieldName = "FSrcBillName"
                    .Caption = "源单据|名称"
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FSrcRelField"
                    .Update = True
                    .DBKey = True
                    .Caption = "源单据|关联字段"
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FTagBillType"
                    .Update = True
                    .DBKey = True
                    .Caption = "控制单据|代码"
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FTagBillName"
                    .Caption = "控制单据|名称"
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FTagRelField"
                    .Update = True
                    .DBKey = True
                    .Caption = "控制单据|关联字段"
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FActive"
                    .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean
                    .Update = True
                    .Caption = "激活|激活"
                    .Width = 32
                    .TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.Center
                End With

                ' All writes from this layout go to t_bill_relsyn, even though the query also
                ' reads template names from t_m_form.
                EasyGrid1.UpdateTableName = "t_bill_relsyn"
                EasyGrid1.DataOrderColumn = "FIndex"

                ' The filter FSrcRelField<>'' keeps only relation-sync rows, and the two left
                ' joins keep a row even when a bill type has no matching template, leaving its
                ' name empty.
                EasyGrid1.SourceString = "Select a.*,t1.FTemplateName as FSrcBillName,t2.FTemplateName as FTagBillName" & _
                                         " from t_bill_relsyn a" & _
                                         " left outer join t_m_form t1 on a.FSrcBillType=t1.FTemplateID" & _
                                         " left outer join t_m_form t2 on a.FTagBillType=t2.FTemplateID" & _
                                         " Where a.FSrcRelField<>''" & _
                                         " Order By a.FIndex"

                EasyGrid1.Retrieve()

                EasyGrid1.AutoSizeCols(False)

            Case "UnCheckRelExclude"
                With EasyGrid1.Cols.Add()
                    .FieldName = "FIndex"
                    .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                    .Update = True
                    .Visible = False
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FSrcBillType"
                    .Update = True
                    .DBKey = True
                    .Caption = "单据|代码"
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FSrcBillName"
                    .Caption = "单据|名称"
                End With

                With EasyGrid1.Cols.Add()
                    ' The raw check level is a hidden key column, and FSrcCheckLevelDesc holds the
                    ' text that is shown in its place.
                    .FieldName = "FSrcCheckLevel"
                    .Caption = "时机|时机"
                    .Update = True
                    .DBKey = True
                    .Visible = False
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FSrcCheckLevelDesc"
                    .Caption = "时机|时机"
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FExclude"
                    .Caption = "排除|排除"
                    .Width = 32
                    .TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.Center
                End With

                With EasyGrid1.Cols.Add()
                    .FieldName = "FActive"
                    .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean
                    .Update = True
                    .Caption = "激活|激活"
                    .Width = 32
                    .TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.Center
                End With

                EasyGrid1.UpdateTableName = "t_bill_relsyn"
                EasyGrid1.DataOrderColumn = "FIndex"

                ' Rows with an empty FSrcRelField are grouped so that one grid line stands for one
                ' FIndex, bill and check level. Level 0 becomes a fixed label, and any other level
                ' is cast to text with a suffix appended, so 2 shows as "2" followed by that
                ' suffix. FExclude shows a fixed label when no row in the group has a target bill
                ' type. Otherwise it shows count(*) for the group, so a group of 3 rows with 2
                ' targets shows "3".
                EasyGrid1.SourceString = "Select a.FIndex,a.FSrcBillType,t1.FTemplateName as FSrcBillName" & _
                                         ",a.FSrcCheckLevel" & _
                                         ",FSrcCheckLevelDesc=case FSrcCheckLevel when 0 then '删除' else cast(FSrcCheckLevel as varchar(4))+'审弃审' end" & _
                                         ",FExclude=case when sum(case when a.FTagBillType<>'' then 1 else 0 end)=0 then '全部' else cast(count(*) as varchar(10)) end" & _
                                         ",a.FActive" & _
                                         " from t_bill_relsyn a" & _
                                         " left outer join t_m_form t1 on a.FSrcBillType=t1.FTemplateID" & _
                                         " Where a.FSrcRelField=''" & _
                                         " Group By a.FIndex,a.FSrcBillType,t1.FTemplateName,a.FSrcCheckLevel,a.FActive" & _
                                         " Order By a.FIndex"

                EasyGrid1.Retrieve()

                EasyGrid1.AutoSizeCols(False)
        End Select
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' These handlers read TreeView1.SelectedNode, so a node has to be selected before they
        ' run.
        Select Case TreeView1.SelectedNode.Name
            Case "RelSyn"
                ' A new dialog is made for each click and disposed afterwards. The grid is
                ' reloaded only when the dialog returns OK.
                Dim frm As New frmRelSynBillSet
                frm.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Add
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    EasyGrid1.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            Case "UnCheckRelExclude"
                Dim frm As New frmRelExcludeSet
                frm.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Add
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    EasyGrid1.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
        End Select
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Select Case TreeView1.SelectedNode.Name
            Case "RelSyn"
                If EasyGrid1.Rows.Count > 0 Then
                    Dim frm As New frmRelSynBillSet
                    frm.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Edit
                    ' Item(Nothing, ...) reads the current grid row, and the four key values let
                    ' the dialog find the row it edits.
                    frm.SrcBillType = EasyGrid1.Item(Nothing, "FSrcBillType")
                    frm.SrcRelField = EasyGrid1.Item(Nothing, "FSrcRelField")
                    frm.TagBillType = EasyGrid1.Item(Nothing, "FTagBillType")
                    frm.TagRelField = EasyGrid1.Item(Nothing, "FTagRelField")
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        EasyGrid1.RefreshData()
                    End If
                    frm.Dispose()
                    frm = Nothing
                End If
            Case "UnCheckRelExclude"
                Dim frm As New frmRelExcludeSet
                frm.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Edit
                ' For exclusions, the bill type and the raw check level are the values handed to
                ' the dialog, not the displayed description.
                frm.SrcBillType = EasyGrid1.Item(Nothing, "FSrcBillType")
                frm.SrcCheckLevel = EasyGrid1.Item(Nothing, "FSrcCheckLevel")
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    EasyGrid1.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
        End Select
    End Sub

    Private Sub btnDele_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDele.Click
        Select Case TreeView1.SelectedNode.Name
            Case "RelSyn"
                ' Row is below zero when no row is current, and in that case nothing is deleted
                ' and no prompt is shown.
                If EasyGrid1.Row >= 0 Then
                    If MsgBox("确定删除选中的单据关联同步设置？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
                        EasyGrid1.Rows.Delete()
                        ' Update follows Delete so that the removal is sent to t_bill_relsyn, the
                        ' UpdateTableName set when the node was selected.
                        EasyGrid1.Update()
                    End If
                End If
            Case "UnCheckRelExclude"
                If EasyGrid1.Row >= 0 Then
                    If MsgBox("确定删除选中的排除关联检测设置？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
                        EasyGrid1.Rows.Delete()
                        EasyGrid1.Update()
                    End If
                End If
        End Select
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "关联同步排除设置（*.RelSyn）|*.RelSyn|所有文件（*.*）|*.*"
        dlg.FileName = "关联同步排除设置"
        Dim s As String = ""
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            s = dlg.FileName
        End If
        dlg.Dispose()
        dlg = Nothing

        ' An empty path means the save dialog was cancelled, and then nothing is written.
        If s = "" Then
            Exit Sub
        End If

        Try
            ' Any existing file is deleted first because ADOX Create makes a new database file. If
            ' the delete fails, the export stops.
            If IO.File.Exists(s) Then
                IO.File.Delete(s)
            End If
        Catch ex As Exception
            MsgBox("删除文件：" & s & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End Try

        Try
            Dim cat As New ADOX.CatalogClass
            ' Creating the Jet 4.0 database through ADOX gives an empty .mdb-format file at the
            ' chosen path.
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & s & ";")
            ' The catalog's connection is closed so that the file can be opened again through
            ' fileCnn below.
            cat.ActiveConnection.Close()
            cat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & s & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End Try

        Dim fileCnn As New Easy.Win.EasyDBConnection(Easy.Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            fileCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & s
            fileCnn.Open()

            Dim sql As String
            ' The export table mirrors the settings columns of t_bill_relsyn using Jet types: Long
            ' for levels and FIndex, Bit for flags, and LongText for FComment. It holds both kinds
            ' of rows, because no filter on FSrcRelField is applied.
            sql = "CREATE TABLE `t_bill_relsyn` (`FSrcBillType` VarChar (50) " & _
                    ", `FSrcRelField` VarChar (50) " & _
                    ", `FTagBillType` VarChar (50) " & _
                    ", `FTagRelField` VarChar (50) " & _
                    ", `FSrcCheckLevel` Long " & _
                    ", `FTagAutoCheck` Bit " & _
                    ", `FTagCheckLevel` Long " & _
                    ", `FTagAutoDisable` Bit " & _
                    ", `FTagAutoDele` Bit" & _
                    ",`FTagNoFreeEdit` Bit" & _
                    ",`FTagNoFreeCheck` Bit" & _
                    ",`FTagNoFreeDisable` Bit" & _
                    ",`FTagNoFreeDele` Bit" & _
                    ",`FComment` LongText" & _
                    ",`FIndex` Long , `FActive` Bit )"
            fileCnn.Execute(sql)

            ' CopyData reads t_bill_relsyn from the main connection and writes its rows into the
            ' table just created in the file.
            Cnn.CopyData("t_bill_relsyn", fileCnn, "")

            fileCnn.Dispose()
            fileCnn = Nothing
        Catch ex As Exception
            ' The file connection is disposed on both paths. On failure, the file may already
            ' exist with the table but not all of the data.
            fileCnn.Dispose()
            fileCnn = Nothing
            MsgBox("导出关联同步设置出错，信息：" & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "关联同步排除设置(*.relsyn)|*.relsyn|所有文件(*.*)|*.*"
        Dim s As String = ""
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            s = dlg.FileName
        End If
        dlg.Dispose()
        dlg = Nothing

        If s = "" Then
            Exit Sub
        End If

        ' The whole import is left to ImportRelSynSet, and the grid is refreshed only when it
        ' reports success.
        If ImportRelSynSet(s) Then
            EasyGrid1.RefreshData()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub EasyGrid1_AfterDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles EasyGrid1.AfterDragRow
        ' After a row is dragged, the grid is saved at once so that the new order, kept in FIndex,
        ' reaches the database.
        EasyGrid1.Update()
    End Sub

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        ' A double-click reuses the Edit button logic for the current row and the selected node.
        btnEdit_Click(btnEdit, Nothing)
    End Sub
End Class
