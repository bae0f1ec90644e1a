' Builds a standalone Jet database file holding one report's definition: it creates the empty file
' with ADOX, adds the report tables, then fills them from the main connection Cnn. The rows come
' either straight from Cnn by report ID or, when a designer form is passed, partly from that
' form's grids through SaveReport. Before SaveReport runs, every row of those grids is forced to
' the NewModified state and its previous state is parked in the row's Tag. Afterwards, or in the
' Catch, the old states are put back so the designer's own edit tracking is unchanged. Option
' Strict Off matters here, because DesignerForm is used late-bound.
Option Strict Off
Option Explicit On

Imports ADOX
Imports Easy.Win

Partial Module ModData

    ''' <summary>
    ''' Returns True once the file is fully written; every failure path shows a message and leaves
    ''' through Exit Function, so the Boolean result is False. ReportID is read only when
    ''' DesignerForm is Nothing, and ExportGridColSetting only decides whether the grid style rows
    ''' are copied.
    ''' </summary>
    Public Function ExportReport(ByVal FileName As String, Optional ByVal ReportID As String = Nothing, Optional ByVal DesignerForm As Object = Nothing, Optional ByVal ExportGridColSetting As Boolean = True) As Boolean
        Dim cat As CatalogClass
        Try
            ' Catalog.Create makes the new database file from the connection string. Any error
            ' here, such as an unusable path, ends the export before a connection is opened.
            cat = New CatalogClass
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            ' The catalog's own connection is closed and released so the file is not held open
            ' when cnn1 opens it below.
            cat.ActiveConnection.Close()
            cat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            ' Exit Function leaves the default False as the result.
            Exit Function
        End Try
        ' cnn1 is the target file, while the module-level Cnn stays the source for every copy and
        ' lookup.
        Dim cnn1 As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        ' Each is set once that group of designer grids has its row states kept in Tag, so the Catch
        ' restores only those.
        Dim GridsSaved, ColSetSaved, RelSaved, CmdSaved As Boolean
        Try
            ' Admin is the default Jet user, which a newly created file accepts without a
            ' password.
            cnn1.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            cnn1.Open()
            '首先创建表
            CreateReportTable(cnn1)
            '复制
            If DesignerForm Is Nothing Then
                ' Single quotes are doubled so the ID fits inside the SQL literals below; for
                ' example A'B becomes A''B. The escaped value is reused for every filter in this
                ' branch.
                ReportID = Replace(ReportID, "'", "''")
                ' Each CopyData call names a table, the target connection and a Where filter, so
                ' only this report's rows go into the file.
                Cnn.CopyData("t_r_main", cnn1, "FReportID='" & ReportID & "'")
                If ExportGridColSetting Then
                    ' Grid style rows are keyed by the prefix EasyReport- plus the report ID
                    ' rather than by FReportID.
                    Cnn.CopyData("t_gridstyleproj", cnn1, "FGridID='EasyReport-" & ReportID & "'")
                    Cnn.CopyData("t_gridstyleproj_col", cnn1, "FGridID='EasyReport-" & ReportID & "'")
                End If
                ' The six query tables are filtered on FQueryType=0 as well as the ID, so rows
                ' with the same ID but another query type are left out.
                Cnn.CopyData("t_r_sql_query", cnn1, "FQueryType=0 And FQueryID='" & ReportID & "'")
                Cnn.CopyData("t_r_sql_query_table", cnn1, "FQueryType=0 And FQueryID='" & ReportID & "'")
                Cnn.CopyData("t_r_sql_query_relation", cnn1, "FQueryType=0 And FQueryID='" & ReportID & "'")
                Cnn.CopyData("t_r_sql_query_field", cnn1, "FQueryType=0 And FQueryID='" & ReportID & "'")
                Cnn.CopyData("t_r_sql_para", cnn1, "FQueryType=0 And FQueryID='" & ReportID & "'")
                Cnn.CopyData("t_r_sql_para_field", cnn1, "FQueryType=0 And FQueryID='" & ReportID & "'")
                Cnn.CopyData("t_r_relreports", cnn1, "FReportID='" & ReportID & "'")
                Cnn.CopyData("t_r_command", cnn1, "FReportID='" & ReportID & "'")
                Cnn.CopyData("t_r_sp_colset", cnn1, "FReportID='" & ReportID & "'")

                ' The four user-defined grid tables are copied only in this branch. The designer
                ' branch below never copies them from Cnn.
                Cnn.CopyData("t_r_ud_grid_row", cnn1, "FReportID='" & ReportID & "'")
                Cnn.CopyData("t_r_ud_grid_col", cnn1, "FReportID='" & ReportID & "'")
                Cnn.CopyData("t_r_ud_grid_cell", cnn1, "FReportID='" & ReportID & "'")
                Cnn.CopyData("t_r_ud_grid_cellstyle", cnn1, "FReportID='" & ReportID & "'")

                ' For FReportStyle 1, FSourceString is passed to sp_helptext as a procedure name,
                ' and the procedure's text is stored in the file as well.
                If Cnn.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & ReportID & "'") = 1 Then
                    Dim sql As String
                    ' FSPScript is added here rather than by CreateReportTable, so only files that
                    ' carry a procedure script have the column. The backticks and LongText are Jet
                    ' syntax.
                    sql = "Alter Table t_r_main Add Column `FSPScript` LongText Null"
                    cnn1.Execute(sql)
                    sql = ""
                    ' sp_helptext returns the procedure text as one row per line. Appending an
                    ' empty string turns a Null FSourceString into an empty name before its quotes
                    ' are doubled.
                    Dim d As DataTable = Cnn.GetDataTable("sp_helptext  '" & Replace(Cnn.GetSingleValue("Select FSourceString from t_r_main Where FReportID='" & ReportID & "'") & "", "'", "''") & "'")
                    ' The rows are joined in order with nothing added between them, so the script
                    ' is rebuilt exactly as the server returns it.
                    For Each dr As DataRow In d.Rows
                        sql &= dr(0)
                    Next
                    ' The Update has no Where because the file's t_r_main holds only the row
                    ' copied above. The script is passed through EasyFC.SQLEncode before it is
                    ' embedded in the literal.
                    cnn1.Execute("Update t_r_main set FSPScript='" & EasyFC.SQLEncode(sql) & "'")
                End If
            Else
                ' DesignerForm is late-bound, so ReportID, cmbSpList, DataColumnSet and the
                ' manager forms must exist on whatever form is passed, or the call fails at run
                ' time and lands in the Catch.
                Dim sReportID As String = Replace(DesignerForm.ReportID, "'", "''")
                Cnn.CopyData("t_r_main", cnn1, "FReportID='" & sReportID & "'")
                If ExportGridColSetting Then
                    Cnn.CopyData("t_gridstyleproj", cnn1, "FGridID='EasyReport-" & sReportID & "'")
                    Cnn.CopyData("t_gridstyleproj_col", cnn1, "FGridID='EasyReport-" & sReportID & "'")
                End If

                ' Select Case True runs the first Case whose type test holds. A form of none of
                ' the three types changes no grid, and GridsSaved stays False.
                Select Case True
                    Case TypeOf DesignerForm Is FrmReportStyle1
                        With CType(DesignerForm, FrmReportStyle1).GridTable
                            For i As Integer = 0 To .Rows.Count - 1
                                ' The row's current state is kept in Tag and then replaced by
                                ' NewModified, so every row, edited or not, reaches SaveReport in
                                ' that state. The restore loops below read Tag back by the same
                                ' index.
                                .Rows(i).Tag = .ItemState(i)
                                .ItemState(i) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridRelation
                            For i As Integer = 0 To .Rows.Count - 1
                                .Rows(i).Tag = .ItemState(i)
                                .ItemState(i) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridField
                            For i As Integer = 0 To .Rows.Count - 1
                                .Rows(i).Tag = .ItemState(i)
                                .ItemState(i) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridParas
                            For i As Integer = 0 To .Rows.Count - 1
                                .Rows(i).Tag = .ItemState(i)
                                .ItemState(i) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                            Next
                        End With
                        ' The flag is set only after all four grids are switched, and it tells the
                        ' Catch to restore all four.
                        GridsSaved = True
                    Case TypeOf DesignerForm Is FrmReportStyle2
                        With CType(DesignerForm, FrmReportStyle2).GridField
                            For nCurRow_EasyFC As Integer = 0 To .Rows.Count - 1
                                .Rows(nCurRow_EasyFC).Tag = .ItemState(nCurRow_EasyFC)
                                .ItemState(nCurRow_EasyFC) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                            Next
                        End With
                        GridsSaved = True
                        ' Style 2 gets FSPScript only when a procedure is chosen in cmbSpList, and
                        ' the script is read from that name rather than from t_r_main.
                        If DesignerForm.cmbSpList.Text <> "" Then
                            Dim sql As String
                            sql = "Alter Table t_r_main Add Column `FSPScript` LongText Null"
                            cnn1.Execute(sql)
                            sql = ""
                            Dim d As DataTable = Cnn.GetDataTable("sp_helptext  '" & Replace(CType(DesignerForm, FrmReportStyle2).cmbSpList.Text, "'", "''") & "'")
                            For Each dr As DataRow In d.Rows
                                sql &= dr(0)
                            Next
                            cnn1.Execute("Update t_r_main set FSPScript='" & EasyFC.SQLEncode(sql) & "'")
                        End If
                        ' An open column-set window supplies its rows through SaveReport; without
                        ' it, the stored t_r_sp_colset rows are copied from Cnn instead. The
                        ' relation and command blocks below follow the same pattern.
                        If DesignerForm.DataColumnSet IsNot Nothing Then
                            With CType(DesignerForm, FrmReportStyle2).DataColumnSet.EasyGrid1
                                For nCurRow_EasyFC As Integer = 0 To .Rows.Count - 1
                                    .Rows(nCurRow_EasyFC).Tag = .ItemState(nCurRow_EasyFC)
                                    .ItemState(nCurRow_EasyFC) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                                Next
                            End With
                            ' The flag records that the column-set grid's states sit in Tag, which
                            ' lets the Catch skip that grid when DataColumnSet is Nothing.
                            ColSetSaved = True
                        Else
                            Cnn.CopyData("t_r_sp_colset", cnn1, "FReportID='" & sReportID & "'")
                        End If
                    Case TypeOf DesignerForm Is FrmReportStyle3
                        With CType(DesignerForm, FrmReportStyle3).GridField
                            For nCurRow_EasyFC As Integer = 0 To .Rows.Count - 1
                                .Rows(nCurRow_EasyFC).Tag = .ItemState(nCurRow_EasyFC)
                                .ItemState(nCurRow_EasyFC) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                            Next
                        End With
                        GridsSaved = True
                End Select

                ' frmRelReportsMgr is cast to frmRelationReportsMgr, so any other type there
                ' raises an error and goes to the Catch.
                If DesignerForm.frmRelReportsMgr IsNot Nothing Then
                    With CType(DesignerForm.frmRelReportsMgr, Easy.Designer.frmRelationReportsMgr).EasyGrid1
                        For nCurRow_EasyFC As Integer = 0 To .Rows.Count - 1
                            .Rows(nCurRow_EasyFC).Tag = .ItemState(nCurRow_EasyFC)
                            .ItemState(nCurRow_EasyFC) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                        Next
                    End With
                    RelSaved = True
                Else
                    ' With no open relation manager, the related-report rows saved earlier in Cnn
                    ' are exported as they are.
                    Cnn.CopyData("t_r_relreports", cnn1, "FReportID='" & sReportID & "'")
                End If

                ' The command manager grid is handled like the relation grid, with CmdSaved
                ' marking it for restore.
                If DesignerForm.frmCommandMgr IsNot Nothing Then
                    With CType(DesignerForm.frmCommandMgr, frmReportCommandMgr).Grid
                        For nCurRow_EasyFC As Integer = 0 To .Rows.Count - 1
                            .Rows(nCurRow_EasyFC).Tag = .ItemState(nCurRow_EasyFC)
                            .ItemState(nCurRow_EasyFC) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                        Next
                    End With
                    CmdSaved = True
                Else
                    Cnn.CopyData("t_r_command", cnn1, "FReportID='" & sReportID & "'")
                End If

                '保存
                SaveReport(DesignerForm, cnn1)

                ' This success-path restore mirrors the switch above grid by grid, so the designer
                ' keeps its real unsaved state after the export.
                Select Case True
                    Case TypeOf DesignerForm Is FrmReportStyle1
                        With CType(DesignerForm, FrmReportStyle1).GridTable
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridRelation
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridField
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridParas
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                    Case TypeOf DesignerForm Is FrmReportStyle2
                        With CType(DesignerForm, FrmReportStyle2).GridField
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        ' The same null check as before the save decides whether the column-set
                        ' grid has Tags to read back.
                        If DesignerForm.DataColumnSet IsNot Nothing Then
                            With CType(DesignerForm, FrmReportStyle2).DataColumnSet.EasyGrid1
                                For i As Integer = 0 To .Rows.Count - 1
                                    .ItemState(i) = .Rows(i).Tag
                                Next
                            End With
                        End If
                    Case TypeOf DesignerForm Is FrmReportStyle3
                        With CType(DesignerForm, FrmReportStyle3).GridField
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                End Select
                If DesignerForm.frmRelReportsMgr IsNot Nothing Then
                    With CType(DesignerForm.frmRelReportsMgr, Easy.Designer.frmRelationReportsMgr).EasyGrid1
                        For i As Integer = 0 To .Rows.Count - 1
                            .ItemState(i) = .Rows(i).Tag
                        Next
                    End With
                End If
                If DesignerForm.frmCommandMgr IsNot Nothing Then
                    With CType(DesignerForm.frmCommandMgr, frmReportCommandMgr).Grid
                        For i As Integer = 0 To .Rows.Count - 1
                            .ItemState(i) = .Rows(i).Tag
                        Next
                    End With
                End If
            End If
            ' The target connection is closed and disposed before the True result.
            cnn1.Close()
            cnn1.Dispose()
            cnn1 = Nothing
            ' A full garbage collection is forced after the connection is released and before
            ' returning.
            GC.Collect()
            Return True
        Catch ex As Exception
            '关闭
            cnn1.Close()
            cnn1.Dispose()
            cnn1 = Nothing
            ' States are restored only for the grids whose states were kept in Tag above, so never in
            ' ReportID mode, which changes no grid.
            If GridsSaved Then
                Select Case True
                    Case TypeOf DesignerForm Is FrmReportStyle1
                        With CType(DesignerForm, FrmReportStyle1).GridTable
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridRelation
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridField
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        With CType(DesignerForm, FrmReportStyle1).GridParas
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                    Case TypeOf DesignerForm Is FrmReportStyle2
                        With CType(DesignerForm, FrmReportStyle2).GridField
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                        ' ColSetSaved, not a fresh null check, decides this restore, so only a
                        ' grid whose states were actually parked is touched.
                        If ColSetSaved Then
                            With CType(DesignerForm, FrmReportStyle2).DataColumnSet.EasyGrid1
                                For i As Integer = 0 To .Rows.Count - 1
                                    .ItemState(i) = .Rows(i).Tag
                                Next
                            End With
                        End If
                    Case TypeOf DesignerForm Is FrmReportStyle3
                        With CType(DesignerForm, FrmReportStyle3).GridField
                            For i As Integer = 0 To .Rows.Count - 1
                                .ItemState(i) = .Rows(i).Tag
                            Next
                        End With
                End Select
                ' RelSaved and CmdSaved are tested inside the GridsSaved block, so they are
                ' reached only when a style grid was switched first.
                If RelSaved Then
                    With CType(DesignerForm.frmRelReportsMgr, Easy.Designer.frmRelationReportsMgr).EasyGrid1
                        For i As Integer = 0 To .Rows.Count - 1
                            .ItemState(i) = .Rows(i).Tag
                        Next
                    End With
                End If
                If CmdSaved Then
                    With CType(DesignerForm.frmCommandMgr, frmReportCommandMgr).Grid
                        For i As Integer = 0 To .Rows.Count - 1
                            .ItemState(i) = .Rows(i).Tag
                        Next
                    End With
                End If
            End If

            ' The error text is shown and Exit Function returns False. A partly written file stays
            ' at FileName.
            MsgBox("导出报表定义出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
    End Function

End Module
