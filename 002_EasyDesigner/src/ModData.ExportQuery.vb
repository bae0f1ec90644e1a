' Exports report query, query filter and parameter definitions into newly created Jet database
' files. Each export function first creates an empty file with ADOX and then opens a second OleDB
' connection on it. It creates the definition tables and fills them in one of two ways: by copying
' the rows that match the query ID from the main connection ModMain.Cnn, or, when a designer
' window is passed, by pointing that window's grids at the export file and writing all of their
' rows. Grid row states are kept in each row's Tag, forced to modified for the write, and put back
' afterwards together with the grid's connection, whether the export succeeds or fails in the
' Catch block. On failure each function shows a message box and returns False; it returns True
' only after the export connection is disposed.
Partial Module ModData
    ''' <summary>
    ''' Writes one query definition to FileName and returns True on success. With DesignerForm
    ''' Nothing, every table is filled by copying the rows for QueryID from the main database. With
    ''' a designer window, the base query row still comes from the database, and so do the command
    ''' rows when the command manager window is not open. The table, relation, field and parameter
    ''' rows come from the window's grids, so edits that have not been saved go into the file. The
    ''' QueryID argument is read only on the first path; the second reads .QueryID from the form.
    ''' Grid column layouts are added only when ExportGridColSetting is True.
    ''' </summary>
    Public Function ExportQuery(ByVal FileName As String, _
        Optional ByVal QueryID As String = Nothing, _
        Optional ByVal DesignerForm As frmReportQuery = Nothing, _
        Optional ByVal ExportGridColSetting As Boolean = False) As Boolean
        '----------------------------------------------------------------------
        '创建空查询定义文件
        '----------------------------------------------------------------------
        Dim Catalog As ADOX.CatalogClass
        ' Any exception while creating the file shows a message and leaves with the Boolean
        ' default False before the export connection is opened, so there is nothing to dispose or
        ' restore at this point.
        Try
            Catalog = New ADOX.CatalogClass
            ' Catalog.Create both makes the empty Jet database file named by FileName and opens an
            ' ADOX connection to it.
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            ' The ADOX connection is closed here, so the only open connection on the new file from
            ' here on is Cnn, opened below.
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
        '----------------------------------------------------------------------
        '将定义数据从数据库导出到文件
        '----------------------------------------------------------------------
        Dim Cnn As New Easy.Win.EasyDBConnection(Easy.Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        ' Cnn is the export file. ModMain.Cnn is the main database and is the source for every
        ' CopyData call below.
        ' How many of the window's grids, in the order they are written below, have their row
        ' states kept in Tag; the Catch restores only those.
        Dim StatesSaved As Integer
        ' One Catch covers everything from opening the file to the last copy. It disposes Cnn,
        ' puts back any grid states saved so far and reports the error.
        Try
            '-------------------------------------------------------------------
            '连接数据库
            '-------------------------------------------------------------------
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            ' Cnn must be open before the tables are created and before any CopyData or grid
            ' Update, since all of them write into the file through this connection.
            Cnn.Open()
            '-------------------------------------------------------------------
            '创建定义表
            '-------------------------------------------------------------------
            CreateQueryTable(Cnn, True)
            '-------------------------------------------------------------------
            '创建查询命令表
            '-------------------------------------------------------------------
            Dim SQL As String
            ' The command table is created by its own statement after the definition tables, so
            ' the command rows copied from the main database or written from the command manager
            ' grid have a table to go into. Column names are quoted with backticks as Jet SQL
            ' allows, and only FQueryID is declared NOT NULL.
            SQL = "CREATE TABLE `t_query_command` (" & _
                  "`FQueryID` VarChar (50) NOT NULL, " & _
                  "`FFormClass` Long NULL, " & _
                  "`FIndex` Long NULL, " & _
                                 "`FCommandName` VarChar (255) NULL, " & _
                  "`FCommandText` VarChar(255) NULL, " & _
                  "`FCommandClass` Long NULL," & _
                  "`FCommandDefined` LongText NULL," & _
                                 "`FShortCut` Long NULL," & _
                  "`FUsed` Bit NULL, " & _
                                 "`FIcon` LongBinary NULL, " & _
                                 "`FInMenuBar` Long NULL," & _
                                 "`FMenuText` VarChar (255) NULL," & _
                                 "`FMenuIndex` Long NULL," & _
                                 "`FMenuDelimiter` Bit NULL," & _
                                 "`FButtonText` VarChar (255) NULL," & _
                                 "`FButtonIndex` Long NULL," & _
                                 "`FButtonDelimiter` Bit NULL," & _
                                 "`FToolTipText` VarChar(255)," & _
                                 "`FContextMenuText` VarChar (255) NULL," & _
                                 "`FContextMenuIndex` Long NULL," & _
                                 "`FContextMenuDelimiter` Bit NULL," & _
                                 "`FEnabledExpress` varchar (255) NULL ," & _
                                 "`FDisabledPrompt` LongText NULL," & _
                                 "`FBatchProcessable` bit NULL ," & _
                                 "`FFunctionID` varchar (255) NULL" & _
                              ")"
            ' A failure here still has StatesSaved at 0, so the Catch disposes Cnn and reports the
            ' error without touching any grid.
            Cnn.Execute(SQL)
            '-------------------------------------------------------------------
            'I. 写入定义
            '-------------------------------------------------------------------
            If DesignerForm Is Nothing Then
                '---------------------------------------------------------------
                '1、从数据库中复制到定义表
                '---------------------------------------------------------------
                '-----------------------------------------------------------
                '1）查询基本信息表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_query", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1")
                '-----------------------------------------------------------
                '2）查询数据源表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_query_table", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1")
                '-----------------------------------------------------------
                '3）查询数据源关联关系表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_query_relation", _
                   Cnn, _
                   "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1")
                '-----------------------------------------------------------
                '4）查询字段表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_query_field", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1")
                '-----------------------------------------------------------
                '5）查询参数表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_para_field", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=11")
                '-----------------------------------------------------------
                '6）命令配置数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_query_command", _
                     Cnn, _
                     "FQueryID='" & Replace(QueryID, "'", "''") & "' And FFormClass=1")
                '-----------------------------------------------------------
                '7）导出查询的列定义
                '-----------------------------------------------------------
                If ExportGridColSetting Then
                    ' Grid layout IDs are built as "MiriBex-1-" & QueryID & "-CustomDataList".
                    ' For example, QueryID Q01 gives MiriBex-1-Q01-CustomDataList. Doubling
                    ' quotes keeps an ID such as A'B inside the literal as 'A''B'.
                    ModMain.Cnn.CopyData("t_gridstyleproj", _
                                Cnn, _
                                "FGridID='MiriBex-1-" & Replace(QueryID, "'", "''") & "-CustomDataList'")
                    ' The column table is filtered on the same FGridID as t_gridstyleproj just
                    ' above, so the export holds the rows of both tables for the CustomDataList
                    ' grid ID.
                    ModMain.Cnn.CopyData("t_gridstyleproj_col", _
                                Cnn, _
                                "FGridID='MiriBex-1-" & Replace(QueryID, "'", "''") & "-CustomDataList'")
                    ' A second grid ID built the same way, ending in -SelCustomDataList (for
                    ' example MiriBex-1-Q01-SelCustomDataList), is exported with the same pair of
                    ' tables.
                    ModMain.Cnn.CopyData("t_gridstyleproj", _
                               Cnn, _
                               "FGridID='MiriBex-1-" & Replace(QueryID, "'", "''") & "-SelCustomDataList'")
                    ModMain.Cnn.CopyData("t_gridstyleproj_col", _
                               Cnn, _
                               "FGridID='MiriBex-1-" & Replace(QueryID, "'", "''") & "-SelCustomDataList'")
                End If
            Else
                '---------------------------------------------------------------
                '2、获取设计窗体中的数据
                '---------------------------------------------------------------
                With DesignerForm
                    ' Index is shared by every loop in this branch. Each loop runs from 0 to
                    ' Rows.Count - 1, so a grid with no rows runs no iterations and writes no
                    ' Tags.
                    Dim Index As Integer '循环Index
                    '-----------------------------------------------------------
                    '1）查询基本信息表数据
                    '-----------------------------------------------------------
                    ModMain.Cnn.CopyData("t_r_sql_query", _
                        Cnn, _
                        "FQueryID='" & Replace(.QueryID, "'", "''") & "' And FQueryType=1")
                    '-----------------------------------------------------------
                    '2）查询数据源表数据
                    '-----------------------------------------------------------
                    With .GridTable
                        ' Points the grid at the export file, so the Update below writes into the
                        ' new file and not into the main database. The restore points it back.
                        .Connection = Cnn
                        ' Each row's current state is kept in its Tag before it is overwritten.
                        ' The row is then marked DataModified, so that Update writes it into the
                        ' export file even when the user never changed it. For example, a grid
                        ' with three rows gets Tags on rows 0, 1 and 2, and all three rows go to
                        ' the file.
                        For Index = 0 To .Rows.Count - 1
                            .Rows(Index).Tag = .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.DataModified
                        Next
                        ' Set after every Tag of this grid is written but before Update, so that a
                        ' failure inside Update still lets the Catch restore this grid from
                        ' complete Tags.
                        StatesSaved = 1
                        ' Every grid is written before any state is restored. A failure in a later
                        ' grid therefore reaches the Catch block, which restores the grids marked
                        ' so far.
                        .Update(False)
                    End With
                    '-----------------------------------------------------------
                    '3）查询数据源关联关系表数据
                    '-----------------------------------------------------------
                    With .GridRelation
                        ' GridRelation follows the same save, mark and update sequence as
                        ' GridTable, against the same export connection.
                        .Connection = Cnn
                        For Index = 0 To .Rows.Count - 1
                            .Rows(Index).Tag = .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.DataModified
                        Next
                        ' Raised only here, so an exception from GridTable.Update leaves
                        ' StatesSaved at 1. The Catch then never reads GridRelation's Tags, which
                        ' this run has not written yet.
                        StatesSaved = 2
                        .Update(False)
                    End With
                    '-----------------------------------------------------------
                    '4）查询字段表数据
                    '-----------------------------------------------------------
                    With .GridField
                        ' GridField is bound to the export file and marked in full, the same way
                        ' as the grids before it.
                        .Connection = Cnn
                        For Index = 0 To .Rows.Count - 1
                            .Rows(Index).Tag = .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.DataModified
                        Next
                        ' From here on, a failure restores GridTable, GridRelation and GridField,
                        ' and leaves GridParas as it was.
                        StatesSaved = 3
                        .Update(False)
                    End With
                    '-----------------------------------------------------------
                    '5）查询参数数据
                    '-----------------------------------------------------------
                    With .GridParas
                        ' The parameter grid is the fourth and last grid whose states are saved
                        ' before the shared restore below.
                        .Connection = Cnn
                        For Index = 0 To .Rows.Count - 1
                            .Rows(Index).Tag = .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.DataModified
                        Next
                        ' With 4 reached, an exception in GridParas.Update restores all four
                        ' designer grids.
                        StatesSaved = 4
                        .Update(False)
                    End With
                    '-----------------------------------------------------------
                    '还原定义窗体中的数据
                    '-----------------------------------------------------------
                    '还原查询数据源定义数据
                    '-----------------------------------------------------------
                    With .GridTable
                        ' Puts back the state saved in Tag. Without this, every row would stay
                        ' marked Updated, and the next save in the designer would treat the whole
                        ' grid as changed. CInt works because Tag holds the enum value taken from
                        ' ItemState. The grid is then pointed back at the main database, since the
                        ' export connection is disposed below.
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                    '-----------------------------------------------------------
                    '还原查询数据源关联关系定义数据
                    '-----------------------------------------------------------
                    With .GridRelation
                        ' Each grid reads back only its own Tags, so the order of these four
                        ' restore blocks does not change the result.
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                    '-----------------------------------------------------------
                    '还原查询字段定义数据
                    '-----------------------------------------------------------
                    With .GridField
                        ' GridField gets its saved states and the main connection back, just as
                        ' GridTable does.
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                    '-----------------------------------------------------------
                    '还原查询参数定义数据
                    '-----------------------------------------------------------
                    With .GridParas
                        ' After this block, all four designer grids are back on ModMain.Cnn with
                        ' their earlier row states.
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                    '-------------------------------------------------------------------
                    '6）命令配置数据
                    '-------------------------------------------------------------------
                    '1、将命令管理窗体中的命令数据保存到数据库（复制是从数据库中复制的）
                    '2、还原命令管理窗体中的数据
                    If .frmCommandMgr Is Nothing Then
                        '从数据库中复制
                        ModMain.Cnn.CopyData("t_query_command", _
                                     Cnn, _
                                     "FQueryID='" & Replace(.QueryID, "'", "''") & "' And FFormClass=1")
                    Else
                        ' When the command manager window is open, its grid is written instead of
                        ' copying the database rows, so commands that were edited but not saved
                        ' reach the file. This grid is saved, written and restored in one block
                        ' because no grid is written after it.
                        With DesignerForm.frmCommandMgr.Grid
                            .Connection = Cnn
                            For Index = 0 To .Rows.Count - 1
                                .Rows(Index).Tag = .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                                .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.DataModified
                            Next
                            ' The value 5 is reached only on this branch. With the window closed,
                            ' StatesSaved stays 4 and the Catch leaves the command grid alone.
                            StatesSaved = 5
                            .Update(False)
                            ' The restore follows the Update at once, putting every command row
                            ' back to the state kept in its Tag.
                            For Index = 0 To .Rows.Count - 1
                                .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                            Next
                            ' The command grid is pointed back at the main database before Cnn is
                            ' disposed below.
                            .Connection = ModMain.Cnn
                        End With
                    End If
                    '-----------------------------------------------------------
                    '7）导出查询的列定义
                    '-----------------------------------------------------------
                    '复制数据.t_gridStyleProj，t_gridStyleProj_Col
                    If ExportGridColSetting Then
                        ' This is the same layout copy as on the database path, but keyed on the
                        ' form's QueryID. An exception here, after every grid has been restored,
                        ' sends the Catch through the restore again with the same Tags, which sets
                        ' the same states and connections once more.
                        ModMain.Cnn.CopyData("t_gridstyleproj", _
                                    Cnn, _
                                    "FGridID='MiriBex-1-" & Replace(.QueryID, "'", "''") & "-CustomDataList'")
                        ModMain.Cnn.CopyData("t_gridstyleproj_col", _
                                    Cnn, _
                                    "FGridID='MiriBex-1-" & Replace(.QueryID, "'", "''") & "-CustomDataList'")
                        ModMain.Cnn.CopyData("t_gridstyleproj", _
                                   Cnn, _
                                   "FGridID='MiriBex-1-" & Replace(.QueryID, "'", "''") & "-SelCustomDataList'")
                        ModMain.Cnn.CopyData("t_gridstyleproj_col", _
                                   Cnn, _
                                   "FGridID='MiriBex-1-" & Replace(.QueryID, "'", "''") & "-SelCustomDataList'")
                    End If
                End With
            End If
            ' On success Cnn is disposed after every grid has already been pointed back at
            ' ModMain.Cnn, so no grid still refers to it.
            Cnn.Dispose()
            Cnn = Nothing
            Return True
        Catch ex As Exception
            ' Cnn is disposed first in the Catch as well. The restore below then points each grid
            ' back at ModMain.Cnn.
            Cnn.Dispose()
            Cnn = Nothing
            '-------------------------------------------------------------------
            '还原定义窗体中的数据
            '-------------------------------------------------------------------
            '还原查询数据源定义数据
            '-------------------------------------------------------------------
            ' Only the grids whose states this export kept in Tag are restored, none when it
            ' failed before the first one.
            If StatesSaved >= 1 Then
                ' StatesSaved is above 0 only on the designer path, so DesignerForm is not Nothing
                ' inside this block.
                With DesignerForm
                    Dim Index As Integer '循环Index
                    With .GridTable
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                    '-----------------------------------------------------------
                    '还原查询数据源关联关系定义数据
                    '-----------------------------------------------------------
                    If StatesSaved >= 2 Then
                        ' For example, an exception from GridField.Update leaves StatesSaved at 3.
                        ' GridTable, GridRelation and GridField get back their Tags and the main
                        ' connection, while GridParas, whose Tags this run never wrote, keeps its
                        ' state and connection.
                        With .GridRelation
                            For Index = 0 To .Rows.Count - 1
                                .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                            Next
                            .Connection = ModMain.Cnn
                        End With
                    End If
                    '-----------------------------------------------------------
                    '还原查询字段定义数据
                    '-----------------------------------------------------------
                    If StatesSaved >= 3 Then
                        With .GridField
                            For Index = 0 To .Rows.Count - 1
                                .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                            Next
                            .Connection = ModMain.Cnn
                        End With
                    End If
                    '-----------------------------------------------------------
                    '还原查询参数定义数据
                    '-----------------------------------------------------------
                    If StatesSaved >= 4 Then
                        ' GridParas is restored only when the failure came after its Tags were
                        ' written, that is from its own Update or later.
                        With .GridParas
                            For Index = 0 To .Rows.Count - 1
                                .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                            Next
                            .Connection = ModMain.Cnn
                        End With
                    End If
                    ' The command grid is touched only when the command manager window exists and
                    ' its states were kept in Tag, mirroring the branch that exported it.
                    If StatesSaved = 5 Then
                        '-------------------------------------------------------
                        '还原命令配置数据
                        '-------------------------------------------------------
                        With .frmCommandMgr.Grid
                            For Index = 0 To .Rows.Count - 1
                                .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                            Next
                            .Connection = ModMain.Cnn
                        End With
                    End If
                End With
            End If
            ' The message carries the exception text. Exit Function then returns the Boolean
            ' default False, which is how callers learn that the export failed.
            MsgBox("导出查询定义出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Exports a query filter definition: only the t_r_sql_query and t_r_sql_query_field rows with
    ''' FQueryType=2, into tables made by CreateQueryTable, with no command or grid layout tables.
    ''' With no form, both tables are copied from the main database for QueryID. With a form, only
    ''' the base row comes from the database and the field rows come from its GridField.
    ''' DesignerForm is typed Object, so its QueryID is read late bound before the form is cast.
    ''' </summary>
    Public Function ExportQueryFilter(ByVal FileName As String, _
        Optional ByVal QueryID As String = Nothing, _
        Optional ByVal DesignerForm As Object = Nothing) As Boolean
        '----------------------------------------------------------------------
        '创建查询条件定义文件
        '----------------------------------------------------------------------
        Dim Catalog As ADOX.CatalogClass
        ' The file is created as in ExportQuery; any failure here returns False before a
        ' connection exists.
        Try
            Catalog = New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
        '----------------------------------------------------------------------
        '将定义数据从数据库导出到文件
        '----------------------------------------------------------------------
        Dim Cnn As New Easy.Win.EasyDBConnection(Easy.Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        ' Set once the field grid's row states are kept in Tag, so the Catch restores only then.
        Dim StatesSaved As Boolean
        ' As in ExportQuery, one Catch covers opening the file, creating the tables and every
        ' write.
        Try
            '-------------------------------------------------------------------
            '连接数据库
            '-------------------------------------------------------------------
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            ' The export connection must be open before CreateQueryTable and the copies below use
            ' it.
            Cnn.Open()
            '-------------------------------------------------------------------
            '创建定义表
            '-------------------------------------------------------------------
            CreateQueryTable(Cnn, True)
            '-------------------------------------------------------------------
            'I. 写入定义
            '-------------------------------------------------------------------
            If DesignerForm Is Nothing Then
                '---------------------------------------------------------------
                '1、从数据库中复制到定义表
                '---------------------------------------------------------------
                '-----------------------------------------------------------
                '1）查询基本信息表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_query", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=2")
                '-----------------------------------------------------------
                '2）查询字段表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_query_field", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=2")
            Else
                '---------------------------------------------------------------
                '2、获取设计窗体中的数据
                '---------------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_query", _
                    Cnn, _
                    "FQueryID='" & Replace(CStr(DesignerForm.QueryID), "'", "''") & "' And FQueryType=2")
                ' A form of any other type makes DirectCast throw. The Catch then finds
                ' StatesSaved False and only reports the error, although the base query row has
                ' already been copied into the file.
                With DirectCast(DesignerForm, frmReportQueryFilter)
                    Dim Index As Integer '循环Index
                    '-----------------------------------------------------------
                    '2）查询字段表数据
                    '-----------------------------------------------------------
                    With .GridField
                        ' GridField is bound to the export file for the write, and the main
                        ' connection is set back after its states are restored below.
                        .Connection = Cnn
                        ' Each row's state goes into its Tag and the row is marked DataModified,
                        ' so every row, changed or not, is written to the file.
                        For Index = 0 To .Rows.Count - 1
                            .Rows(Index).Tag = .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.DataModified
                        Next
                        ' Set before Update, so an exception inside Update restores from the Tags
                        ' that were just written.
                        StatesSaved = True
                        .Update(False)
                    End With
                    '-----------------------------------------------------------
                    '还原查询字段定义数据
                    '-----------------------------------------------------------
                    With .GridField
                        ' This puts back the states saved above, so the designer's next save sees
                        ' only the rows the user actually changed.
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                End With
            End If
            ' Cnn is disposed only after GridField is back on ModMain.Cnn.
            Cnn.Dispose()
            Cnn = Nothing
            Return True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            ' On failure, the field grid states are restored using the same saved Tags, once they
            ' were saved.
            If StatesSaved Then
                ' This is reached only after the Tags were written on the designer path, so
                ' DesignerForm is known to be a frmReportQueryFilter and the cast succeeds.
                With DirectCast(DesignerForm, frmReportQueryFilter)
                    Dim Index As Integer '循环Index
                    '-----------------------------------------------------------
                    '还原查询字段定义数据
                    '-----------------------------------------------------------
                    With .GridField
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                End With
            End If
            ' Exit Function returns False after the message, and the file is left as far as the
            ' export got.
            MsgBox("导出查询条件定义出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Exports a parameter definition: the t_r_sql_para and t_r_sql_para_field rows, into tables
    ''' made by CreateParaTable. Unlike the two functions above, the type filter is an argument that
    ''' is appended as a number. For example, QueryType 3 with QueryID P1 gives FQueryID='P1' And
    ''' FQueryType=3. With a form, QueryID and QueryType are both read from it late bound, and the
    ''' QueryID and QueryType arguments are not used.
    ''' </summary>
    Public Function ExportPara(ByVal FileName As String, _
        Optional ByVal QueryType As Integer = 0, _
        Optional ByVal QueryID As String = Nothing, _
        Optional ByVal DesignerForm As Object = Nothing) As Boolean
        '----------------------------------------------------------------------
        '创建查询参数定义文件
        '----------------------------------------------------------------------
        Dim Catalog As ADOX.CatalogClass
        ' The file is created as in the other exports; a failure returns False before any
        ' connection is made.
        Try
            Catalog = New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
        '----------------------------------------------------------------------
        '将定义数据从数据库导出到文件
        '----------------------------------------------------------------------
        Dim Cnn As New Easy.Win.EasyDBConnection(Easy.Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        ' Set once the field grid's row states are kept in Tag, so the Catch restores only then.
        Dim StatesSaved As Boolean
        ' One Catch covers everything from opening the file to the grid write, and it restores
        ' GridField only when StatesSaved is True.
        Try
            '-------------------------------------------------------------------
            '连接数据库
            '-------------------------------------------------------------------
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            ' The two tables the copies and GridField.Update write into must exist in the file
            ' that CreateParaTable builds on this connection.
            Cnn.Open()
            '-------------------------------------------------------------------
            '创建定义表
            '-------------------------------------------------------------------
            CreateParaTable(Cnn)
            '-------------------------------------------------------------------
            'I. 写入定义
            '-------------------------------------------------------------------
            If DesignerForm Is Nothing Then
                '---------------------------------------------------------------
                '1、从数据库中复制到定义表
                '---------------------------------------------------------------
                '-----------------------------------------------------------
                '1）查询基本信息表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_para", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & QueryType)
                '-----------------------------------------------------------
                '2）查询字段表数据
                '-----------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_para_field", _
                    Cnn, _
                    "FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & QueryType)
            Else
                '---------------------------------------------------------------
                '2、获取设计窗体中的数据
                '---------------------------------------------------------------
                ModMain.Cnn.CopyData("t_r_sql_para", _
                    Cnn, _
                    "FQueryID='" & Replace(CStr(DesignerForm.QueryID), "'", "''") & "' And FQueryType=" & DesignerForm.QueryType)
                ' DesignerForm must be a frmReportParameter for GridField to be reached. Otherwise
                ' DirectCast throws after the t_r_sql_para row is already copied, and the Catch
                ' reports the error without restoring anything.
                With DirectCast(DesignerForm, frmReportParameter)
                    Dim Index As Integer '循环Index
                    '-----------------------------------------------------------
                    '2）查询字段表数据
                    '-----------------------------------------------------------
                    With .GridField
                        ' GridField is bound to the export file and every row is forced to
                        ' DataModified, following the same pattern as the other exports.
                        .Connection = Cnn
                        For Index = 0 To .Rows.Count - 1
                            .Rows(Index).Tag = .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.DataModified
                        Next
                        ' Set between saving the Tags and calling Update, so any exception from
                        ' Update restores GridField from those Tags.
                        StatesSaved = True
                        .Update(False)
                    End With
                    '-----------------------------------------------------------
                    '还原查询字段定义数据
                    '-----------------------------------------------------------
                    With .GridField
                        ' This restores the states kept in Tag, then points the grid back at the
                        ' main database before Cnn is disposed.
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                End With
            End If
            ' At this point GridField no longer refers to Cnn, so disposing it does not affect the
            ' designer.
            Cnn.Dispose()
            Cnn = Nothing
            Return True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            ' On failure, the field grid states are restored using the same saved Tags, once they
            ' were saved.
            If StatesSaved Then
                ' This is reached only after the Tags were written on the designer path, so the
                ' cast to frmReportParameter succeeds.
                With DirectCast(DesignerForm, frmReportParameter)
                    Dim Index As Integer '循环Index
                    '-----------------------------------------------------------
                    '还原查询字段定义数据
                    '-----------------------------------------------------------
                    With .GridField
                        For Index = 0 To .Rows.Count - 1
                            .ItemState(Index, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CInt(.Rows(Index).Tag)
                        Next
                        .Connection = ModMain.Cnn
                    End With
                End With
            End If
            ' The user sees the exception text, and the function returns the default False.
            MsgBox("导出查询参数定义出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
    End Function
End Module
