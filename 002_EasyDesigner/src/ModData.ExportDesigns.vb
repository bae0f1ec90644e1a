' Exports one kind of designer setting at a time into a newly created Jet database file. Every
' export function follows the same sequence. ADOX builds the empty file and its catalog connection
' is closed. An OleDB EasyDBConnection then opens the file, Jet DDL creates the target tables, and
' Cnn.CopyData is called with a table name, the new connection and a filter string. Two exports
' can instead take a live designer object and hand the open connection to ModPrintDesign or
' ModNvgLayerDesign. Each function returns True on success, or shows a message box and returns
' False on any failure.
Partial Module ModData

    ''' <summary>
    ''' Exports one print format. When DesignerForm is Nothing, the format is picked by FormatClass,
    ''' ParentID and FormatID, and the form row plus six control tables go through CopyData.
    ''' Otherwise only the form row goes through CopyData and SaveTemplate is given the designer
    ''' object. DesignerForm is late-bound, so it must expose FormatClass, ParentID and FormatID at
    ''' run time.
    ''' </summary>
    Public Function ExportPrintFormat(ByVal FileName As String, Optional ByVal FormatClass As Integer = 0, Optional ByVal ParentID As String = Nothing _
    , Optional ByVal FormatID As String = Nothing, Optional ByVal DesignerForm As Object = Nothing) As Boolean
        Dim objCat As ADOX.Catalog
        Try
            objCat = New ADOX.Catalog()
            ' ADOX Catalog.Create builds a new empty database file at FileName. If it throws, the
            ' message box is shown and Exit Function returns False before any connection is
            ' opened.
            objCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            ' Closing the catalog's connection releases the new file before the OleDB connection
            ' below opens it.
            objCat.ActiveConnection.Close()
            objCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Exit Function
        End Try
        ' Created before the Try so that the Catch can still dispose it when setting
        ' ConnectionString or calling Open fails.
        Dim DB As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            ' User ID=Admin is the default Jet account for a file without user-level security.
            DB.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            DB.Open()


            ' Called on the new file before any of the CopyData calls below.
            CreatePrintFormatTable(DB)
            If DesignerForm Is Nothing Then
                ' Filter example: FormatClass 1, ParentID A'B and FormatID F1 give FClass=1 And
                ' FParentID='A''B' And FFormatID='F1'. Single quotes are doubled so each value
                ' stays inside its literal. For class 3 the form-row filter drops FParentID and
                ' becomes FClass=3 And FFormatID='F1', while the control-table filters below keep
                ' it.
                Cnn.CopyData("t_pnt_form", DB, "FClass=" & FormatClass _
                & IIf(FormatClass <> 3, " And FParentID='" & Replace(ParentID, "'", "''") & "'", "") & " And FFormatID='" & Replace(FormatID, "'", "''") & "'")
                ' The six control tables share one filter shape, and each includes the FParentID
                ' condition whatever the class.
                Cnn.CopyData("t_pnt_ctl_label", DB, "FClass=" & FormatClass _
                & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'")
                Cnn.CopyData("t_pnt_ctl_base", DB, "FClass=" & FormatClass _
                & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'")
                Cnn.CopyData("t_pnt_ctl_grid", DB, "FClass=" & FormatClass _
                & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'")
                Cnn.CopyData("t_pnt_ctl_gridcol", DB, "FClass=" & FormatClass _
                & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'")
                Cnn.CopyData("t_pnt_ctl_image", DB, "FClass=" & FormatClass _
                & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'")
                Cnn.CopyData("t_pnt_ctl_line", DB, "FClass=" & FormatClass _
                & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'")
            Else
                ' Same filter rules as the branch above, but the three key values are read
                ' late-bound from DesignerForm.
                Cnn.CopyData("t_pnt_form", DB, "FClass=" & DesignerForm.FormatClass _
                & IIf(DesignerForm.FormatClass <> 3, " And FParentID='" & Replace(DesignerForm.ParentID, "'", "''") & "'", "") _
                & " And FFormatID='" & Replace(DesignerForm.FormatID, "'", "''") & "'")
                ' The control data is whatever SaveTemplate writes from the designer object
                ' through the export connection, not rows read from Cnn.
                ModPrintDesign.SaveTemplate(DesignerForm, DB)
            End If

            ' The connection is disposed on the success path here and again in the Catch on
            ' failure.
            DB.Dispose()
            DB = Nothing

            Return True
        Catch ex As Exception
            DB.Dispose()
            DB = Nothing
            ' Execution falls through to End Function after the message, so the function returns
            ' False.
            MsgBox("导出打印模板出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
        End Try
    End Function

    ''' <summary>
    ''' Exports the tree-group rows of one class, plus a one-row t_menu_tvw_group_class table that
    ''' records the class name.
    ''' </summary>
    Public Function ExportGroup(ByVal FileName As String, ByVal fclass As String) As Boolean
        Dim objCat As ADOX.Catalog
        Try
            objCat = New ADOX.Catalog()
            objCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            objCat.ActiveConnection.Close()
            objCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Exit Function
        End Try

        Dim DB As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            DB.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            DB.Open()

            ' Jet DDL: backticks quote names, Long is a 32-bit integer and VarChar(n) caps the
            ' text length.
            Dim sql As String = "CREATE TABLE `t_menu_tvw_group` (`FClass` VarChar(50) NOT NULL, `FID` Long NOT NULL, " & _
                                "`FCode` VarChar (50) NULL, `FName` VarChar (255) NULL, `FParentID` Long NULL," & _
                                " `FNodeKey` VarChar (255) NULL )"
            DB.Execute(sql)
            ' fclass is text, so it is quoted and its quotes are doubled. For example, O'K becomes
            ' FClass='O''K'.
            Cnn.CopyData("t_menu_tvw_group", DB, "FClass='" & Replace(fclass, "'", "''") & "'")

            sql = "CREATE TABLE `t_menu_tvw_group_class`(`FClass` VarChar(50) Not Null)"
            DB.Execute(sql)
            ' The class name is inserted directly, so the file records it even when no group rows
            ' matched the filter.
            sql = "Insert into t_menu_tvw_group_class(FClass)values('" & Replace(fclass, "'", "''") & "')"
            DB.Execute(sql)

            DB.Dispose()
            DB = Nothing

            Return True
        Catch ex As Exception
            DB.Dispose()
            DB = Nothing
            MsgBox("导出" & fclass & "组设置出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
        End Try
    End Function

    ''' <summary>
    ''' Exports the settings of one item class: its class row, property descriptions and commands.
    ''' It also adds the code format looked up for the class's data table.
    ''' </summary>
    Public Function ExportBasic(ByVal FileName As String, ByVal ItemClassID As String) As Boolean
        Dim objCat As ADOX.Catalog
        Try
            objCat = New ADOX.Catalog()
            objCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            objCat.ActiveConnection.Close()
            objCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Exit Function
        End Try
        Dim DB As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            DB.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            DB.Open()

            Dim sql As String
            ' In Jet DDL, Bit is a Yes/No column, LongText a Memo column and LongBinary an OLE
            ' Object column.
            sql = "CREATE TABLE `t_ItemClass` (`FParentID` Long NULL,`FItemClassID` VarChar(50) NOT NULL, `FIndex` Long NULL, `FName` VarChar (80) NULL, " & _
                   "`FComment` VarChar (250) NULL, `FModifier` VarChar(50) NULL,`FModiDate` Datetime NULL,`FSQLTableName` VarChar (50) NULL, " & _
                   "`FVisible` Bit NULL, `FProtect` Bit NULL, `FType` Long NULL, `FUpdateType` Long NULL, `FCodeType` Long NULL, " & _
                   "`FDataStyle` Long NULL, `FUseFreeEditForm` Bit NULL, `FRetrieveAtOpen` Bit NULL,`FAllowGroup` Bit NULL, " & _
                   "`FGroupTableName` VarChar (50) NULL, `FDataMustAtLeaf` Bit NULL, `FRecordViewProtect` Long NULL, `FFixedAttachFilter` LongText NULL, " & _
                   "`FNodeKeyLength` Long NULL, `FGroupLevels` Long NULL, `FGroupCodeRule` VarChar (255) NULL, `FGroupNodeFormat` VarChar(255) NULL," & _
                   "`FGroupAloneProtect` Bit NULL, `FGroupAddableUsers` VarChar (255) NULL, `FGroupEditableUsers` VarChar (255) NULL, " & _
                   "`FGroupDelableUsers` VarChar (255) NULL, `FViewableUsers` VarChar (255) NULL, `FAddableUsers` VarChar (255) NULL, " & _
                   "`FEditableUsers` VarChar (255) NULL, `FLogicDelableUsers` VarChar (255) NULL, `FDelableUsers` VarChar (255) NULL, " & _
                   "`FCheckActive` Bit NULL, `FCheckableUsers` VarChar (255) NULL, `FUnCheckableUsers` VarChar (255) NULL, " & _
                   "`FEditableAfterCheck` Bit NULL, `FDelableAfterCheck` Bit NULL)"
            DB.Execute(sql)

            sql = "CREATE TABLE `t_ItemPropDesc` (`FItemClassID` VarChar(50) NOT NULL, `FIndex` Long NOT NULL, `FName` VarChar (255) NULL, " & _
                "`FComment` VarChar (255) NULL, `FSQLColumnName` VarChar (50) NOT NULL, `FDataType` VarChar (50) NULL, `FSize` VarChar (50) NULL, " & _
                "`FDefault` VarChar (255) NULL, `FDefaultValue` VarChar (255) NULL, `FEditMask` VarChar (50) NULL, `FFormat` VarChar (255) NULL, " & _
                "`FSrcTable` VarChar (255) NULL, `FSrcField` VarChar (255) NULL, `FSrcFilter` VarChar (50) NULL, `FDisplayField` VarChar (255) NULL, " & _
                "`FFilterField` VarChar (50) NULL, `FPageName` VarChar (50) NULL, `FPropType` Long NULL, `FFilter` Bit NULL, `FVisible` Bit NULL, " & _
                "`FVisibleExpress` LongText NULL, `FEditable` Bit NULL, `FEditableExpress` LongText NULL, `FAllowBatchModi` Bit NULL, `FIsCopy` Bit NULL, " & _
                "`FUnique` Bit NULL, `FAllowNull` Bit NULL, `FMustInput` Bit NULL, `FExpress` VarChar (255) NULL, " & _
                "`FValidExpress` VarChar (255) NULL, `FValidMessage` VarChar (255) NULL, `FDynFixedAttachFilter` VarChar (255) NULL, " & _
                "`FDynTempAttachFilter` VarChar (255) NULL, `FProtect` Bit NULL, `FRelDataProtectMap` Bit NULL, " & _
                "`FEditorType` Long NULL, `FAutoPostBack` Bit NULL, `FImageStoreType` Long NULL," & _
                "`FImageServerStorePath` VarChar (255) NULL,`FColumnInfo` LongText NULL, " & _
                "`FViewableUsers` VarChar (255) NULL, `FEditableUsers` VarChar (255) NULL)"
            DB.Execute(sql)

            ' FIcon is LongBinary so that icon bytes can be stored.
            sql = "CREATE TABLE `t_itemcommand` (`FItemClassID` VarChar (50) NOT NULL, `FForm` Long NULL, `FIndex` Long NULL, " & _
            "`FCommandName` LongText NULL, `FCommandText` VarChar(255) NULL, `FCommandClass` Long NULL," & _
            "`FCommandDefined` LongText NULL,`FShortCut` Long NULL,`FUsed` Bit NULL, " & _
            "`FIcon` LongBinary NULL, `FInMenuBar` Long NULL," & _
            "`FMenuText` VarChar (255) NULL,`FMenuIndex` Long NULL,`FMenuDelimiter` Bit NULL," & _
            "`FButtonText` VarChar (255) NULL,`FButtonIndex` Long NULL,`FButtonIndexName` VarChar (255) NULL," & _
            "`FButtonDelimiter` Bit NULL,`FToolTipText` VarChar(255),`FContextMenuText` VarChar (255) NULL," & _
            "`FContextMenuIndex` Long NULL,`FContextMenuIndexName` VarChar (255) NULL,`FContextMenuDelimiter` Bit NULL," & _
            "`FEnabledExpress` varchar (255) NULL ,`FDisabledPrompt` LongText NULL,`FVisibleExpress` varchar (255) NULL," & _
            "`FBatchProcessable` bit NULL ,`FProtect` bit NULL ,`FDoableUsers` varchar (255) NULL,`FFunctionID` varchar (255) NULL)"
            DB.Execute(sql)

            ' The three tables share one filter on FItemClassID, with quotes doubled.
            Cnn.CopyData("t_ItemClass", DB, "FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
            Cnn.CopyData("t_ItemPropDesc", DB, "FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
            Cnn.CopyData("t_ItemCommand", DB, "FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")

            ' FCodeFormat is added only after the copies, so CopyData runs against t_ItemClass
            ' without that column. The column exists only in the export file.
            DB.Execute("Alter Table t_ItemClass Add FCodeFormat VarChar(255) NULL")

            ' Two nested lookups run on Cnn. The inner one reads this class's FSQLTableName; the
            ' outer one reads FFormat from t_DBKey for that table's FCode field, with isnull
            ' turning a null FFormat into ''. Each result is joined with "" to make text and has
            ' its quotes doubled. Example: table t_x whose FCode format is 0000 gives Update
            ' t_ItemClass set FCodeFormat='0000'. The Update has no Where clause, so it sets every
            ' row of the file's t_ItemClass.
            DB.Execute("Update t_ItemClass set FCodeFormat='" & Replace(Cnn.GetSingleValue("Select isnull(FFormat,'') from t_DBKey Where FTableName='" & Replace(Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'") & "", "'", "''") & "' And FFieldName='FCode'") & "", "'", "''") & "'")

            DB.Dispose()
            DB = Nothing

            Return True
        Catch ex As Exception
            DB.Dispose()
            DB = Nothing
            MsgBox("导出基础资料类别设置出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
        End Try
    End Function

    ''' <summary>
    ''' Exports one assistant-data type: only t_SubMesType is created, and it is filled by FTypeID.
    ''' </summary>
    Public Function ExportAssistant(ByVal FileName As String, ByVal TypeID As String) As Boolean
        Dim objCat As ADOX.Catalog
        Try
            objCat = New ADOX.Catalog()
            objCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            objCat.ActiveConnection.Close()
            objCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Exit Function
        End Try
        Dim DB As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)

        Try
            DB.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            DB.Open()

            Dim sql As String
            ' FName, FNumFormat and FInput are NOT NULL in this table, so Jet rejects rows with
            ' nulls in those columns.
            sql = "CREATE TABLE `t_SubMesType` (`FParentID` Long NULL,`FTypeID` VarChar(50) NOT NULL, `FIndex` Long NULL, `FName` VarChar (30) NOT NULL, " & _
                    "`FNumFormat` VarChar (50) NOT NULL, `FVisible` Bit NULL, `FProtect` Bit NULL, `FInput` Long NOT NULL, " & _
                    "`FComment` VarChar (255) NULL, `FModifier` VarChar(50) NULL,`FModiDate` Datetime NULL,`FViewableUsers` VarChar (255) NULL, " & _
                    "`FAddableUsers` VarChar (255) NULL, `FEditableUsers` VarChar (255) NULL, `FLogicDelableUsers` VarChar (255) NULL, " & _
                    "`FDelableUsers` VarChar (255) NULL)"
            DB.Execute(sql)
            Cnn.CopyData("t_SubMesType", DB, "FTypeID='" & Replace(TypeID, "'", "''") & "'")

            DB.Dispose()
            DB = Nothing

            Return True
        Catch ex As Exception
            DB.Dispose()
            DB = Nothing
            MsgBox("导出辅助资料类别设置出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
        End Try
    End Function

    ''' <summary>
    ''' Exports one navigation layer: its layer row, controls and correlative command list. When
    ''' DesignerForm is given, LayerID is not used; the layer id is read late-bound from
    ''' DesignerForm.LayerID and SaveLayer receives the designer object.
    ''' </summary>
    Public Function ExportNvgLayer(ByVal FileName As String, Optional ByVal LayerID As String = Nothing _
                                   , Optional ByVal DesignerForm As Object = Nothing) As Boolean
        Dim objCat As ADOX.Catalog
        Try
            objCat = New ADOX.Catalog()
            objCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            objCat.ActiveConnection.Close()
            objCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Exit Function
        End Try
        Dim DB As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            DB.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            DB.Open()
            Dim sql As String
            sql = "CREATE TABLE `t_menu_nvg_layer` " & _
                "(`FParentID` Long NULL, `FLayerID` VarChar (50) NOT NULL, `FLayerName` VarChar (255) NULL, `FIndex` Long NULL," & _
                " `FActiveNodeID` VarChar (255) NULL, `FShowCorrelative` Bit NULL, `FComment` LongText NULL," & _
                " `FModifier` VarChar(50) NULL,`FModiDate` Datetime NULL)"
            DB.Execute(sql)
            ' FImage and FActiveImage are LongBinary so they can hold image bytes. Positions,
            ' sizes and colors are Long.
            sql = "CREATE TABLE `t_menu_nvg_layer_ctl` " & _
                "(`FLayerID` VarChar (50) NOT NULL, `FCtlClass` VarChar (50) NOT NULL, `FTop` Long NULL, `FLeft` Long NULL, `FWidth` Long NULL, `FHeight` Long NULL, " & _
                "`FText` LongText NULL, `FImage` LongBinary NULL, `FActiveImage` LongBinary NULL, `FImageUrl` VarChar (255) NULL," & _
                "`FNavigateUrl` VarChar (255) NULL,`FActiveCommandID` Varchar(255) NULL, `FFont` Varchar(255) NULL, `FForeColor` Long NULL, " & _
                "`FBackColor` Long NULL, `FTextAlign` Long NULL, `FBorderStyle` Long NULL, `FSizeMode` Long NULL, `FLineStyle` Long NULL, " & _
                "`FDashStyle` Long NULL, `FBorderColor` Long NULL, `FBorderWidth` Long NULL, `FName` VarChar(50) NULL, `FAnchor` Long NULL, " & _
                "`FTag` LongText NULL, `FParent` VarChar(255) NULL )"

            DB.Execute(sql)
            ' FActiveCommandID is NOT NULL, so every correlative row must name a command.
            sql = "CREATE TABLE `t_menu_nvg_layer_correlative` " & _
                  "(`FLayerID` VarChar (50) NOT NULL, `FIndex` Long NULL, `FActiveCommandID` VarChar (255) NOT NULL )"
            DB.Execute(sql)

            If DesignerForm Is Nothing Then
                ' All three tables carry FLayerID, so the same escaped filter serves each of them.
                Cnn.CopyData("t_menu_nvg_layer", DB, "FLayerID='" & Replace(LayerID, "'", "''") & "'")
                Cnn.CopyData("t_menu_nvg_layer_ctl", DB, "FLayerID='" & Replace(LayerID, "'", "''") & "'")
                Cnn.CopyData("t_menu_nvg_layer_correlative", DB, "FLayerID='" & Replace(LayerID, "'", "''") & "'")
            Else
                Cnn.CopyData("t_menu_nvg_layer", DB, "FLayerID='" & Replace(DesignerForm.LayerID, "'", "''") & "'")
                ' Only the layer row comes from Cnn here. SaveLayer receives the open export
                ' connection, in which the control and correlative tables have already been
                ' created.
                ModNvgLayerDesign.SaveLayer(DesignerForm, DB)
            End If

            DB.Dispose()
            DB = Nothing

            Return True
        Catch ex As Exception
            DB.Dispose()
            DB = Nothing
            MsgBox("导出图形导航层出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
        End Try

    End Function

    ''' <summary>
    ''' Exports all user-defined menu commands together with the tree groups of class UDFCmd.
    ''' </summary>
    Public Function ExportUDFCmd(ByVal FileName As String) As Boolean
        Dim objCat As ADOX.Catalog
        Try
            objCat = New ADOX.Catalog()
            objCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            objCat.ActiveConnection.Close()
            objCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Exit Function
        End Try

        Dim DB As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            DB.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            DB.Open()

            Dim sql As String = "CREATE TABLE `t_menu_tvw_udf_command` (`FCommandName` VarChar (50) NOT NULL, `FCommandText` VarChar (255) NULL, " & _
                                "`FNavigateUrl` LongText NULL, `FParentID` Long NULL, `FIndex` Long NULL, `FUsed` Bit NULL, `FIcon` LongBinary NULL )"
            DB.Execute(sql)
            sql = "CREATE TABLE `t_menu_tvw_group` (`FClass` VarChar(50) NOT NULL, `FID` Long NOT NULL, " & _
                                "`FCode` VarChar (50) NULL, `FName` VarChar (255) NULL, `FParentID` Long NULL," & _
                                " `FNodeKey` VarChar (255) NULL )"
            DB.Execute(sql)

            ' An empty filter string is passed here, while every other CopyData call in this
            ' module passes a condition.
            Cnn.CopyData("t_menu_tvw_udf_command", DB, "")
            ' Groups are limited to the fixed class UDFCmd. ExportGroup creates the same group
            ' table for any class but also adds t_menu_tvw_group_class, which this export does
            ' not.
            Cnn.CopyData("t_menu_tvw_group", DB, "FClass='UDFCmd'")

            DB.Dispose()
            DB = Nothing

            Return True
        Catch ex As Exception
            DB.Dispose()
            DB = Nothing
            MsgBox("导出自定义菜单命令出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
        End Try
    End Function

    ''' <summary>
    ''' Exports the event scripts of one numeric script class into a single t_script table.
    ''' </summary>
    Public Function ExportEventScripts(ByVal FileName As String, ByVal ScriptClass As Integer) As Boolean
        Dim objCat As ADOX.Catalog
        Try
            objCat = New ADOX.Catalog()
            objCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            objCat.ActiveConnection.Close()
            objCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Exit Function
        End Try

        Dim DB As New Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            DB.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            DB.Open()

            ' Every column is nullable, so no field is required for a row to be inserted.
            Dim sql As String = "CREATE TABLE `t_script` (`FClass` Long NULL, `FEventName` VarChar (255) NULL, `FIndex` Long NULL, `FScript` LongText NULL )"

            DB.Execute(sql)

            ' ScriptClass is an Integer, so it is appended unquoted and needs no escaping. For
            ' example, 2 gives FClass=2.
            Cnn.CopyData("t_script", DB, "FClass=" & ScriptClass)

            DB.Dispose()
            DB = Nothing

            Return True
        Catch ex As Exception
            DB.Dispose()
            DB = Nothing
            MsgBox("导出事件定义及脚本出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
        End Try
    End Function


End Module
