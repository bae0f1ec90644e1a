Imports Easy.Win.EasyDB
Partial Module ModData
    '导出业务函数定义
    Public Function ExportOFC(ByVal FileName As String, ByVal FunctionName As String) As Boolean
        ' ExportOFC builds a new Jet file that holds one row of t_r_ud_fc. It creates the empty
        ' database, defines the table, reads the named function's row from ModMain.Cnn and writes
        ' it into the file with the function's SQL definition added as FFNScript. The result
        ' becomes True only after every step succeeds.
        Try
            Dim Catalog As New ADOX.CatalogClass
            ' Jet's Catalog.Create raises an error if the file already exists, and this method
            ' does not delete it first, so the caller must pass a path that is not yet in use. On
            ' that error the function returns False.
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FileName + ";")
            ' Closes the catalog's connection so the new file is free before Cnn opens it below.
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            ' Exit Function leaves ExportOFC unassigned, so the Boolean result keeps its default
            ' of False. That is how a creation failure reaches the caller.
            MsgBox("生成文件" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try

        ' Created outside the Try so the Catch below can dispose it.
        Dim Cnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            ' The file is opened as the Jet default Admin user with no password, which fits the
            ' unsecured database that Catalog.Create produced above.
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" + FileName
            Cnn.Open()
            '建立动态表格
            Dim Sql As String
            ' The file's table uses the same column names as the source row it receives, plus
            ' FFNScript for the joined definition text. The insert below fills each column from
            ' the source row by name.
            Sql = "CREATE TABLE `t_r_ud_fc` (`FFunctionName` VarChar (255) NOT NULL, `FParas` VarChar (255) NULL, `FSQLFNName` VarChar (255) NULL, `FDescript` LongText NULL,`FIndex` Long NULL, `FFNScript` LongText NULL)"
            Cnn.Execute(Sql)
            '插入数据
            Dim dtr As DataRow = ModMain.Cnn.GetSingleRow("Select * from t_r_ud_fc Where FFunctionName='" + Easy.Win.EasyFC.SQLEncode(FunctionName) + "'")
            Dim dr As DataRow
            ' sp_helptext returns the object's definition as several text rows. Joining them in
            ' order gives back the whole script, which is stored in FFNScript.
            Dim dt As DataTable = ModMain.Cnn.GetDataTable("sp_helptext  '" & dtr("FSQLFNName") & "'")
            Dim Script As String
            ' Script starts as Nothing, and & treats Nothing as an empty string, so the first
            ' row's text becomes the start of the script. No separator is added between rows, so
            ' any line breaks come only from the row text.
            For Each dr In dt.Rows
                Script = Script & dr.Item(0)
            Next
            ' Once the rows are joined into Script the definition table is no longer needed, so it
            ' is released before the insert.
            dt.Dispose()
            dt = Nothing
            ' FIndex goes in unquoted, as a number. The text columns are quoted and pass through
            ' SQLEncode, except FSQLFNName.
            Cnn.Execute("Insert Into t_r_ud_fc(FFunctionName,FParas,FSQLFNName,FDescript,FIndex,FFNScript)Values('" & Easy.Win.EasyFC.SQLEncode(FunctionName) & "','" + Easy.Win.EasyFC.SQLEncode(dtr("FParas")) + "','" & dtr("FSQLFNName") & "','" & ModMain.Cnn.SQLEncode(dtr("FDescript")) & "'," & dtr("FIndex") & ",'" & Easy.Win.EasyFC.SQLEncode(Script) & "')")
            ' On the success path the file connection is disposed before the result is set, so the
            ' file is already closed when the caller sees True.
            Cnn.Dispose()
            Cnn = Nothing
            ExportOFC = True
        Catch ex As Exception
            ' A file that was already created is left on disk after a failure here. Only the
            ' return value tells the caller the export did not finish.
            Cnn.Dispose()
            Cnn = Nothing
            MsgBox("导出业务函数定义出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function
    '导出视图映射定义
    Public Function ExportVMP(ByVal FileName As String, ByVal ViewName As String) As Boolean
        ' ExportVMP follows the same steps as ExportOFC (create, define, read, insert), but for
        ' one row of t_view_mapping. The view's definition text goes into FViewScript.
        Try
            Dim Catalog As New ADOX.CatalogClass
            ' No existing file is removed first. If the path is already in use, Create throws and
            ' the function returns False through Exit Function.
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FileName + ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try

        Dim Cnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" + FileName
            Cnn.Open()
            '建立动态表格
            Dim Sql As String
            ' The columns match the source row's FTableName, FFilter and FIndex, plus FViewScript
            ' for the text joined below.
            Sql = "CREATE TABLE `t_view_mapping` (`FViewName` VarChar (255) NOT NULL, `FTableName` VarChar (255) NULL, `FFilter` LongText NULL, `FIndex` Long NULL, `FViewScript` LongText NULL )"
            Cnn.Execute(Sql)
            '插入数据
            Dim dtr As DataRow = ModMain.Cnn.GetSingleRow("Select * from t_view_mapping Where FViewName='" + Easy.Win.EasyFC.SQLEncode(ViewName) + "'")
            Dim dr As DataRow
            ' For views, the view name itself is passed to sp_helptext, whereas functions use the
            ' stored FSQLFNName.
            Dim dt As DataTable = ModMain.Cnn.GetDataTable("sp_helptext  '" & Easy.Win.EasyFC.SQLEncode(ViewName) & "'")
            Dim Script As String
            For Each dr In dt.Rows
                Script = Script & dr.Item(0)
            Next
            dt.Dispose()
            dt = Nothing
            ' FIndex is written unquoted, and a DBNull value becomes the SQL keyword Null. For
            ' FIndex 3 the values end in ,3,'…'); for DBNull they end in ,Null,'…'). IIf evaluates
            ' both branches, and both branches only read the same column.
            Cnn.Execute("Insert Into t_view_mapping(FViewName,FTableName,FFilter,FIndex,FViewScript)Values('" & Easy.Win.EasyFC.SQLEncode(ViewName) & "','" & Easy.Win.EasyFC.SQLEncode(dtr("FTableName")) & "','" & Easy.Win.EasyFC.SQLEncode(dtr("FFilter")) & "'," & IIf(IsDBNull(dtr("FIndex")), "Null", dtr("FIndex")) & ",'" & Easy.Win.EasyFC.SQLEncode(Script) & "')")
            Cnn.Dispose()
            Cnn = Nothing
            ExportVMP = True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            MsgBox("导出视图映射定义出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function
    '导出帮助设置
    Public Function ExportHelp(ByVal FileName As String, ByVal HelpClass As String) As Boolean
        ' ExportHelp creates two empty help tables, fills them from one of two databases chosen by
        ' HelpClass, and then records HelpClass in t_ExportType. ImportHlp reads that value back
        ' to decide which database and which rows to replace.
        Try
            Dim Catalog As New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FileName + ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try

        Dim Cnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" + FileName
            Cnn.Open()
            Dim Sql As String
            '建立帮助表格
            Sql = "CREATE TABLE `t_help` (`FParentID` VarChar (50) NOT NULL, `FSystem` VarChar (50) NOT NULL, `FFormName` VarChar (50) NOT NULL, `FTopic` VarChar (50) NOT NULL, `FHelp` LongBinary NULL)"
            ' Both help tables must exist in the file before the CopyData calls below can fill
            ' them.
            Cnn.Execute(Sql)
            '建立帮助目录表格
            Sql = "CREATE TABLE `t_help_dir` (`FID` VarChar (50) NOT NULL, `FParentID` VarChar (50) NULL, `FName` VarChar (255) NULL, `FSystem` VarChar (50) NOT NULL, `FFormName` VarChar (50) NULL, `FTopic` VarChar (50) NULL, `FIndex` Long NULL)"
            Cnn.Execute(Sql)

            '插入数据
            Select Case HelpClass
                Case "Designer"
                    ' Each CopyData call is made on the source connection and is given the target
                    ' connection (the file's Cnn) and a Where filter that selects the rows.
                    CnnDBCenter.CopyData("t_help", Cnn, "FSystem='Designer'")
                    CnnDBCenter.CopyData("t_help_dir", Cnn, "FSystem='Designer'")
                Case "System"
                    ModMain.Cnn.CopyData("t_help", Cnn, "FSystem<>'Designer'")
                    ' For the "System" class only ModMain.Cnn is read, and CnnDBCenter is not
                    ' touched.
                    ModMain.Cnn.CopyData("t_help_dir", Cnn, "FSystem<>'Designer'")
            End Select


            ' Stores which help class the file holds, so the file records its own content type
            ' alongside the data.
            Sql = "CREATE TABLE `t_ExportType` (`HelpClass` VarChar(50) NULL )"
            Cnn.Execute(Sql)
            ' HelpClass goes through SQLEncode because it is quoted into the insert text.
            Cnn.Execute("Insert Into t_ExportType(HelpClass)Values('" & Easy.Win.EasyFC.SQLEncode(HelpClass) & "')")

            Cnn.Dispose()
            Cnn = Nothing

            ExportHelp = True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            MsgBox("导出帮助信息出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function

    '导出代码权限设置
    Public Function ExportCustomPower(ByVal FileName As String) As Boolean
        ' The file is deleted first because Catalog.Create cannot overwrite an existing file.
        Try
            Dim fi As New IO.FileInfo(FileName)
            If fi.Exists = True Then
                fi.Delete()
            End If
            fi = Nothing
        Catch ex As Exception
            ' If the delete throws, nothing is created and the result stays False.
            MsgBox("删除文件：" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
        Try
            ' This step runs only after the delete step has finished without error, so the path is
            ' already clear when Create runs.
            Dim Catalog As New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FileName + ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try

        Dim Cnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" + FileName
            Cnn.Open()
            Dim Sql As String
            Sql = "CREATE TABLE `t_CustomFunctions` (`FID` Long NOT NULL, `FParentID` Long NULL, `FCode` VarChar(50) NULL, `FName` VarChar(50) NULL, `FIsFunction` Bit NULL, `FIndex` Long NULL, `FAbleUsers` VarChar(255) NULL)"
            Cnn.Execute(Sql)
            ' An empty filter copies every row of t_CustomFunctions.
            ModMain.Cnn.CopyData("t_CustomFunctions", Cnn, "")
            Cnn.Dispose()
            Cnn = Nothing
            ' No filter was applied above, so True here means the whole custom function table was
            ' copied into the file.
            ExportCustomPower = True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            MsgBox("导出其它权限描述出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function


    '导出表描述
    Public Function ExportCustomTable(ByVal FileName As String, ByVal TableID As Integer) As Boolean
        ' ExportCustomTable deletes any existing file, creates a new one, and then copies one
        ' table description and its field rows. Both are selected by the same TableID.
        Try
            Dim fi As New IO.FileInfo(FileName)
            If fi.Exists = True Then
                fi.Delete()
            End If
            fi = Nothing
        Catch ex As Exception
            MsgBox("删除文件：" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
        Try
            Dim Catalog As New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FileName + ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try

        Dim Cnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" + FileName
            Cnn.Open()
            Dim Sql As String
            ' The table header row goes into t_CustomTable, and the field rows go into
            ' t_CustomTableField. Both tables carry FTableID, and the filters below match on it.
            Sql = "CREATE TABLE `t_CustomTable` (`FTableID` Long NOT NULL, `FSystemID` Long NULL,`FParentID` Long NULL, `FSQLTableName` VarChar(50) NULL, `FIndex` Long NULL, `FComment` VarChar(255) NULL, `FActCreate` Bit NULL,`FActCopyData` Bit NULL,`FActDeleteData` Bit NULL,`FActMoveDataFilter` VarChar(255) Null)"
            Cnn.Execute(Sql)
            Sql = "CREATE TABLE `t_CustomTableField` (`FTableID` Long NOT NULL, `FIndex` Long NULL, `FName` VarChar(50) NULL, `FSQLColumnName` VarChar(50) NULL, `FDataType` VarChar(50) NULL, `FSize` VarChar(50) NULL, `FSrcTable` VarChar(50) NULL, `FSrcField` VarChar(50) NULL, `FSrcFilter` VarChar(50) NULL, `FDBKey` Bit NULL, `FDefault` VarChar(255) NULL, `FAllowNull` Bit NULL, `FComment` VarChar(255) NULL )"
            Cnn.Execute(Sql)
            ' Only the chosen table and its fields are exported. TableID is numeric, so it is not
            ' quoted.
            ModMain.Cnn.CopyData("t_CustomTable", Cnn, "FTableID=" & TableID)
            ' This uses the same filter as the line above, so the exported field rows always
            ' belong to the one exported table row.
            ModMain.Cnn.CopyData("t_CustomTableField", Cnn, "FTableID=" & TableID)
            Cnn.Dispose()
            Cnn = Nothing
            ExportCustomTable = True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            MsgBox("导出表描述出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function


    '导出皮肤设置
    Public Function ExportSkin(ByVal FileName As String, ByVal ProjName As String) As Boolean
        ' ExportSkin creates the file without deleting an existing one first, then copies one skin
        ' project from ModMain.Cnn into two tables.
        Try
            Dim Catalog As New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FileName + ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try

        Dim Cnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" + FileName
            Cnn.Open()
            Dim Sql As String
            Sql = "CREATE TABLE `t_skinproj` (`FProjName` VarChar(50) NOT NULL, `FIsDefault` Bit NULL, `FVisible` Bit NULL, `FIndex` Long NULL )"
            Cnn.Execute(Sql)
            ' The detail rows are keyed by FProjName, FTopic and FKey, all declared NOT NULL. Each
            ' row has nine Long and nine LongBinary value columns.
            Sql = "CREATE TABLE `t_skindetail` (`FProjName` VarChar(50) NOT NULL, `FTopic` VarChar(50) NOT NULL, `FKey` VarChar(50) NOT NULL, `FIntValue1` Long NULL, `FIntValue2` Long NULL, `FIntValue3` Long NULL, `FIntValue4` Long NULL, `FIntValue5` Long NULL, `FIntValue6` Long NULL, `FIntValue7` Long NULL, `FIntValue8` Long NULL, `FIntValue9` Long NULL, `FImageValue1` LongBinary NULL, `FImageValue2` LongBinary NULL, `FImageValue3` LongBinary NULL, `FImageValue4` LongBinary NULL, `FImageValue5` LongBinary NULL, `FImageValue6` LongBinary NULL, `FImageValue7` LongBinary NULL, `FImageValue8` LongBinary NULL, `FImageValue9` LongBinary NULL )"
            Cnn.Execute(Sql)
            ' Only the named skin project and its detail rows are exported.
            ModMain.Cnn.CopyData("t_skinproj", Cnn, "FProjName='" & Easy.Win.EasyFC.SQLEncode(ProjName) & "'")
            ' This uses the same encoded ProjName filter as the project row, so the detail rows
            ' and the project row come from the same project.
            ModMain.Cnn.CopyData("t_skindetail", Cnn, "FProjName='" & Easy.Win.EasyFC.SQLEncode(ProjName) & "'")
            Cnn.Dispose()
            Cnn = Nothing
            ExportSkin = True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            MsgBox("导出皮肤设置出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function


    '导出报警提醒设置
    Public Function ExportAlarmSet(ByVal FileName As String, ByVal AlarmName As String, Optional ByVal CoverVisibleSet As Boolean = True) As Boolean
        ' ExportAlarmSet deletes any existing file and creates a new one. It then builds t_r_alarm
        ' and a one-row ExportAlarm table, and copies either one alarm or all alarms into
        ' t_r_alarm.
        Try
            Dim fi As New IO.FileInfo(FileName)
            If fi.Exists = True Then
                fi.Delete()
            End If
            fi = Nothing
        Catch ex As Exception
            MsgBox("删除文件：" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
        Try
            Dim Catalog As New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FileName + ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" + FileName + "出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try

        Dim Cnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            Cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" + FileName
            Cnn.Open()
            Dim Sql As String


            Sql = "CREATE TABLE `t_r_alarm` (`FIndex` Long NULL, `FGroup` VarChar (50) NULL, `FName` LongText NOT NULL, `FText` LongText NULL, `FVisible` Bit NULL, `FVisibleUsers` LongText NULL, `FQueryType` Short NULL, `FQueryID` VarChar (50) NULL, `FCheckCommand` VarChar (255) NULL, `FSourceString` LongText NULL, `FAttachFilter` LongText NULL, `FInVariable` VarChar (50) NULL, `FInVariableDescript` VarChar (255) NULL, `FInVariableDefault` Double NULL, `FNotifyPrompt` Bit NULL, `FSpeechPrompt` Bit NULL, `FSendToOATask` Short NULL, `FRowStyle` LongText NULL, `FComment` LongText NULL)"
            Cnn.Execute(Sql)

            ' ExportAlarm always holds exactly one row. It records whether one alarm or all were
            ' exported, and whether the visibility settings should be applied.
            Sql = "CREATE TABLE `ExportAlarm`(`FName` LongText NULL,`FCoverVisibleSet` bit NULL)"
            Cnn.Execute(Sql)
            ' The ExportAlarm row is written before any alarm data, with FName set to '' to mark
            ' "all alarms". The branch below overwrites FName when a single alarm is exported.
            Sql = "Insert Into ExportAlarm(FName,FCoverVisibleSet)Values('',"
            ' Jet takes the number for a Bit column, and any nonzero value is stored as True.
            Sql = Sql & IIf(CoverVisibleSet, 1, 0)
            Sql = Sql & ")"
            ' With CoverVisibleSet True the executed text is Insert Into
            ' ExportAlarm(FName,FCoverVisibleSet)Values('',1). With False it ends in ,0).
            Cnn.Execute(Sql)
            ' An empty AlarmName exports every alarm, and ExportAlarm.FName stays ''.
            If AlarmName = "" Then
                ModMain.Cnn.CopyData("t_r_alarm", Cnn, "")
            Else
                ' Only alarms whose FName equals AlarmName are copied. SQLEncode is applied
                ' because the name is quoted into the filter.
                ModMain.Cnn.CopyData("t_r_alarm", Cnn, "FName='" & Easy.Win.EasyFC.SQLEncode(AlarmName) & "'")
                ' No Where clause is needed because ExportAlarm holds only the single row inserted
                ' above.
                Cnn.Execute("Update ExportAlarm Set FName='" & Easy.Win.EasyFC.SQLEncode(AlarmName) & "'")
            End If

            Cnn.Dispose()
            Cnn = Nothing
            ' True is set only after the alarm rows and the ExportAlarm row are both in place.
            ExportAlarmSet = True
        Catch ex As Exception
            Cnn.Dispose()
            Cnn = Nothing
            MsgBox("导出报警提醒设置出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function


    '万能导出工具
    Public Sub ExportAll()
        ' ExportAll leaves the whole choice of what to export to frmExportAll and returns once the
        ' dialog closes. It has no result of its own.
        Dim frmExportAll As New frmExportAll
        ' The form is modal. ShowDialog does not dispose it on close, so it is disposed
        ' explicitly.
        frmExportAll.ShowDialog()
        frmExportAll.Dispose()
        frmExportAll = Nothing
    End Sub
End Module
