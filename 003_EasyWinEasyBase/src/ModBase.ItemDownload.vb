' Exports the stored files of one record into a folder the user picks, naming each file with the
' record's FCode as a prefix. Which fields hold files depends on t_ItemClass.FUseFreeEditForm.
' With it set, three passes read document controls, image controls and grid detail rows described
' by the t_m_ctl_* template tables. Without it, one pass reads the image and document columns
' listed in t_ItemPropDesc. A field's bytes come either straight from a binary column or from a
' server file named by the column; they may be decrypted and then decompressed, and are written
' through GetDownloadFilePath, which keeps the target inside the chosen folder.
Imports Easy.Win.Input
Imports System.IO
Imports System.Windows.Forms
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Partial Module ModBase

    ''' <summary>
    ''' 下载某项目所有文档
    ''' </summary>
    Public Sub DownloadAllDoc(ByVal ItemClassID As String, ByVal ItemID As Integer)
        Dim dlgFolder As New FolderBrowserDialog, DirSel As String
        If dlgFolder.ShowDialog = DialogResult.OK Then
            DirSel = dlgFolder.SelectedPath
            ' Single quotes are doubled because ItemClassID is spliced into quoted SQL literals in
            ' the queries below; doing it once here covers all of them.
            ItemClassID = Replace(ItemClassID, "'", "''")
            ' j counts files written and i counts caught exceptions; both start at zero and are
            ' shared by every pass, so the closing message totals them.
            Dim i, j As Integer, sql, TableName, OldFileName, ItemInfo, ItemColName As String, ItemRow As DataRow, ItemTable As DataTable, Bytes() As Byte
            Dim dataty, dynDataFilter As String, ItemValue, protectRow, dyncode, ColumnValue, ColumnValue1 As Object, NewfileName As String
            Dim FID, FileName As String
            TableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & ItemClassID & "'")
            ' The record's FCode, not its FID, becomes the prefix of each file name, e.g. FCode
            ' A001 gives names starting with "A001-".
            FID = CnnMain.GetSingleValue("Select FCode from " & TableName & " Where FID=" & ItemID)
            Dim FolderPath As String

            ' The returned flag chooses between the template-driven passes (document, image and
            ' grid controls) and the single pass over t_ItemPropDesc in the Else branch.
            If CnnMain.GetSingleValue("Select FUseFreeEditForm from t_ItemClass Where FItemClassID='" + ItemClassID + "'") Then
                ' For document controls, FEditorType 0 means the column holds the file bytes;
                ' otherwise it holds a file name under the server folder in FTempAttachFilter.
                ' FEditMask names a column holding the display file name, and FMultiLine and
                ' FComboStyle serve as the decrypt and decompress flags.
                sql = "Select FFieldName,FEditorType,FTempAttachFilter,FEditMask,FMultiLine,FComboStyle from t_m_ctl_base Where FTemplateID='" + ItemClassID + "' And FCtlClass='Document' And FVisible>0 And FUpdate=1"
                ItemTable = CnnMain.GetDataTable(sql)
                For Each ItemRow In ItemTable.Rows
                    ' The query returns only rows with FProtect=1, so an unprotected field yields
                    ' Nothing and is downloaded; a protected one is skipped when
                    ' EasyUser.CheckEnabled rejects its viewer list.
                    protectRow = CnnMain.GetSingleRow("Select FProtect,FViewableUsers from t_ItemPropDesc Where FItemClassID='" + ItemClassID + "' And FSQLColumnName='" & ItemRow("FFieldName") & "' And FProtect=1")
                    If Not protectRow Is Nothing Then
                        If EasyUser.CheckEnabled(protectRow("FViewableUsers"), 0) = False Then
                            Continue For
                        End If
                    End If
                    ' Any exception in this Try, from a failed cast to a path rejected by
                    ' GetDownloadFilePath, adds one to i and moves on to the next field.
                    Try
                        ItemValue = CnnMain.GetSingleValue("Select " & ItemRow("FFieldName") & " from " & TableName & " Where FID=" & ItemID)
                        If ItemRow("FEditorType") = 0 Then
                            If IsDBNull(ItemValue) OrElse ItemValue Is Nothing Then
                                Continue For
                            End If
                            ' The cast expects a binary column; any other value type throws and is
                            ' counted as a failure.
                            Bytes = CType(ItemValue, Byte())
                            If ItemRow("FEditMask") <> "" Then
                                ItemInfo = CnnMain.GetSingleValue("Select " & ItemRow("FEditMask") & " from " & TableName & " Where FID=" & ItemID)
                            Else
                                ItemInfo = ""
                            End If
                        Else
                            ' For server-stored files, a null or empty stored name means there is
                            ' no attachment.
                            If EasyFC.IsNull(ItemValue, "", "", False) = "" Then
                                Continue For
                            End If
                            Bytes = EasyFC.GetServerFileBytes(CnnMain, ItemRow("FTempAttachFilter") & "/" & ItemValue)
                            If Bytes Is Nothing Then
                                Continue For
                            End If
                            If ItemRow("FEditMask") <> "" Then
                                ItemInfo = CnnMain.GetSingleValue("Select " & ItemRow("FEditMask") & " from " & TableName & " Where FID=" & ItemID)
                            Else
                                ' Without a name column, the stored server file name itself is
                                ' used, e.g. "plan.docx".
                                ItemInfo = ItemValue
                            End If
                        End If
                        ' Decryption comes before decompression here, and the same order is used
                        ' in all three document paths.
                        If ItemRow("FMultiLine") Then
                            Bytes = EasyFC.DecryptFile(Bytes)
                        End If
                        If ItemRow("FComboStyle") = 1 Then
                            Bytes = EasyDocument.DecompressFileBytes(Bytes)
                        End If
                        If ItemInfo <> "" Then
                            ' Rebuilding the name from its base and extension also drops any
                            ' directory part: FID A001 and "D:\docs\plan.docx" give
                            ' "A001-plan.docx".
                            ItemInfo = FID + "-" + Path.GetFileNameWithoutExtension(ItemInfo) + Path.GetExtension(ItemInfo)
                        Else
                            ' With no name available, the field name is used without an extension,
                            ' e.g. "A001-FDoc1".
                            ItemInfo = FID + "-" & ItemRow("FFieldName")
                        End If
                        ' WriteAllBytes overwrites an existing file. Two fields that yield the
                        ' same name leave only the last one, yet both count as successes.
                        File.WriteAllBytes(GetDownloadFilePath(DirSel, ItemInfo), Bytes)
                        j += 1
                    Catch ex As Exception
                        i += 1
                    End Try
                Next
                ItemTable.Dispose()
                ItemTable = Nothing
                ' For image controls, FStoreType 0 means a binary column; otherwise the column
                ' holds a file name under FServerStorePath. FFileNameStoreField and
                ' FFileNameStoreType give where the original name is kept and in what form.
                sql = "Select FFieldName,FStoreType,FServerStorePath,FFileNameStoreField,FFileNameStoreType from t_m_ctl_image Where FTemplateID='" + ItemClassID + "' And FFieldName<>'' And FVisible>0 And FUpdate=1"
                ItemTable = CnnMain.GetDataTable(sql)
                For Each ItemRow In ItemTable.Rows
                    protectRow = CnnMain.GetSingleRow("Select FProtect,FViewableUsers from t_ItemPropDesc Where FItemClassID='" + ItemClassID + "' And FSQLColumnName='" & ItemRow("FFieldName") & "' And FProtect=1")
                    If Not protectRow Is Nothing Then
                        If EasyUser.CheckEnabled(protectRow("FViewableUsers"), 0) = False Then
                            Continue For
                        End If
                    End If
                    Try
                        ItemValue = CnnMain.GetSingleValue("Select " & ItemRow("FFieldName") & " from " & TableName & " Where FID=" & ItemID)
                        If ItemRow("FStoreType") = 0 Then
                            If IsDBNull(ItemValue) OrElse ItemValue Is Nothing Then
                                Continue For
                            End If
                            Bytes = CType(ItemValue, Byte())
                        Else
                            If EasyFC.IsNull(ItemValue, "", "", False) = "" Then
                                Continue For
                            End If
                            Bytes = EasyFC.GetServerFileBytes(CnnMain, ItemRow("FServerStorePath") & "/" & ItemValue)
                            If Bytes Is Nothing Then
                                Continue For
                            End If
                        End If
                        If ItemRow("FFileNameStoreField") <> "" Then
                            ItemInfo = CnnMain.GetSingleValue("Select " & ItemRow("FFileNameStoreField") & " from " & TableName & " Where FID=" & ItemID)
                            ' The stored name is either a full path, reduced to its file name; a
                            ' plain file name, kept as is; or only an extension, appended to the
                            ' field name, so FPhoto and ".png" give "FPhoto.png".
                            Select Case ItemRow("FFileNameStoreType")
                                Case "全路径名称"
                                    ItemInfo = Path.GetFileName(ItemInfo)
                                Case "文件名", ""
                                Case "扩展名"
                                    ItemInfo = ItemRow("FFieldName") & ItemInfo
                            End Select
                            ' Any name still lacking an extension gets ".jpg".
                            If Path.GetExtension(ItemInfo) = "" Then ItemInfo = ItemInfo & ".jpg"
                        Else
                            If ItemRow("FStoreType") = 0 Then
                                ItemInfo = ItemRow("FFieldName") & ".jpg"
                            Else
                                ' A server file keeps its own extension under the field's name,
                                ' e.g. FPhoto and "x1.png" give "FPhoto.png".
                                ItemInfo = ItemRow("FFieldName") & Path.GetExtension(ItemValue)
                            End If
                        End If

                        ItemInfo = FID + "-" + ItemInfo
                        File.WriteAllBytes(GetDownloadFilePath(DirSel, ItemInfo), Bytes)
                        j += 1
                    Catch ex As Exception
                        i += 1
                    End Try
                Next
                ItemTable.Dispose()
                ItemTable = Nothing

                Dim Datatable2 As DataTable, datarow2 As DataRow, dataColumnName As String, ColTable As DataTable, ColRow As DataRow, datatable As DataTable
                ' A grid is taken only when it is visible, updatable and viewable by UserID
                ' through dbo.OperateAllow, and has at least one visible, updatable, viewable
                ' column of field type 6 or 7. DISTINCT keeps one row per grid despite the join.
                sql = "Select distinct a.FUpdateTableName,a.FGridID from t_m_ctl_grid a inner join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID And a.FGridID=b.FGridID " & _
                              "Where a.FTemplateID='" & ItemClassID & "' And a.FVisible>0 And a.FAllowUpdate>0 And (a.FProtect=0 Or a.FProtect=1 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1) And (b.FFieldType=6 Or b.FFieldType=7) " & _
                              "And b.FVisible>0 And b.FUpdate=1 And (b.FProtect=0 Or b.FProtect=1 And dbo.OperateAllow(b.FViewableUsers," & UserID & ")=1)"
                Datatable2 = CnnMain.GetDataTable(sql)

                For Each datarow2 In Datatable2.Rows
                    ' The detail table links to the record through its FID key column when the
                    ' grid has one. Otherwise it uses the key column whose expression is [FID],
                    ' and that column is compared with ItemID.
                    If CnnMain.GetSingleValue("Select count(*) from t_m_ctl_gridcol Where FTemplateID='" + ItemClassID + "' And FGridID=" & datarow2("FGridID") & " And FFieldName='FID' And FDBKey=1") > 0 Then
                        dataColumnName = "FID"
                    Else
                        dataColumnName = CnnMain.GetSingleValue("Select FFieldName from t_m_ctl_gridcol Where FTemplateID='" + ItemClassID + "' And FGridID=" & datarow2("FGridID") & " And FDBKey=1 And FUpdate=1 And FExpression='[FID]'")
                    End If
                    ColTable = CnnMain.GetDataTable("Select FFieldName,FFieldType,FEditorType,FTempAttachFilter,FDynFixedAttachFilter,FDynTempAttachFilter,FAutoReloadData,FComboStyle from t_m_ctl_gridcol Where FTemplateID='" + ItemClassID + "' And FGridID=" & datarow2("FGridID") & _
                       " And (FFieldType=6 Or FFieldType=7) And FVisible>0 And FUpdate=1 And (FProtect=0 Or FProtect=1 And dbo.OperateAllow(FViewableUsers," & UserID & ")=1)")
                    For Each ColRow In ColTable.Rows
                        Try
                            ' Column 0 is the content. Column 1 is the name column when
                            ' FDynFixedAttachFilter is set, and IsNull keeps it from coming back
                            ' as DBNull. FOrder tells apart several rows of the same column. If
                            ' this query fails, the whole column counts as one failure.
                            datatable = CnnMain.GetDataTable("Select " & ColRow("FFieldName") & IIf(ColRow("FDynFixedAttachFilter") <> "", ",IsNull(" & ColRow("FDynFixedAttachFilter") & ",0)", "") & ",FOrder from " & datarow2("FUpdateTableName") & " Where " & dataColumnName & "=" & ItemID)
                            For Each ItemRow In datatable.Rows
                                ' Because each row has its own Try, one bad row adds one to i
                                ' without abandoning the rest of the column.
                                Try
                                    If ColRow("FEditorType") = 0 Then
                                        If IsDBNull(ItemRow(0)) Then Continue For
                                        Bytes = CType(ItemRow(0), Byte())
                                        If ColRow("FDynFixedAttachFilter") <> "" Then
                                            ItemInfo = ItemRow(1)
                                        Else
                                            ItemInfo = ""
                                        End If
                                    Else
                                        FileName = EasyFC.IsNull(ItemRow(0), "", "", False)
                                        If FileName = "" Then Continue For
                                        Bytes = EasyFC.GetServerFileBytes(CnnMain, ColRow("FTempAttachFilter") & "/" & FileName)
                                        If Bytes Is Nothing Then Continue For
                                        If ColRow("FDynFixedAttachFilter") <> "" Then
                                            ItemInfo = ItemRow(1)
                                        Else
                                            ItemInfo = FileName
                                        End If
                                    End If
                                    ' Type 7 rows get the document treatment: FAutoReloadData and
                                    ' FComboStyle "1" serve as the decrypt and decompress flags,
                                    ' and FOrder is placed before the extension.
                                    If ColRow("FFieldType") = 7 Then
                                        If ColRow("FAutoReloadData") Then Bytes = EasyFC.DecryptFile(Bytes)
                                        If ColRow("FComboStyle") = "1" Then Bytes = EasyDocument.DecompressFileBytes(Bytes)
                                        If ItemInfo <> "" Then
                                            ' FID A001, name "plan.docx" and FOrder 3 give
                                            ' "A001-plan-3.docx"; without a name the result is
                                            ' "A001-3-FDoc".
                                            ItemInfo = FID + "-" + Path.GetFileNameWithoutExtension(ItemInfo) + "-" & ItemRow("FOrder") & Path.GetExtension(ItemInfo)
                                        Else
                                            ItemInfo = FID + "-" & ItemRow("FOrder") & "-" & ColRow("FFieldName")
                                        End If
                                    Else
                                        ' Other rows follow the image naming rules, with
                                        ' FDynTempAttachFilter as the name form, and then get FID
                                        ' and FOrder in front, e.g. "A001-3-FPhoto.jpg".
                                        If ColRow("FDynFixedAttachFilter") <> "" Then
                                            Select Case ColRow("FDynTempAttachFilter")
                                                Case "全路径名称"
                                                    ItemInfo = Path.GetFileName(ItemInfo)
                                                Case "文件名", ""
                                                Case "扩展名"
                                                    ItemInfo = ColRow("FFieldName") & ItemInfo
                                            End Select
                                            If Path.GetExtension(ItemInfo) = "" Then ItemInfo = ItemInfo & ".jpg"
                                        Else
                                            If ColRow("FEditorType") = 0 Then
                                                ItemInfo = ColRow("FFieldName") & ".jpg"
                                            Else
                                                ItemInfo = ColRow("FFieldName") & Path.GetExtension(ItemRow(0))
                                            End If
                                        End If
                                        ItemInfo = FID + "-" & ItemRow("FOrder") & "-" & ItemInfo
                                    End If

                                    File.WriteAllBytes(GetDownloadFilePath(DirSel, ItemInfo), Bytes)
                                    j += 1
                                Catch ex As Exception
                                    i += 1
                                End Try
                            Next
                            datatable.Dispose()
                            datatable = Nothing
                        Catch ex As Exception
                            i += 1
                        End Try
                    Next
                Next

                Datatable2.Dispose()
                Datatable2 = Nothing
            Else
                ' Without the free edit form, files come from t_ItemPropDesc columns whose data
                ' type is image or document, that are visible and that UserID may view.
                sql = "Select FSQLColumnName,FDataType,FImageStoreType,FImageServerStorePath,FDynFixedAttachFilter,FAutoPostBack from t_ItemPropDesc Where FItemClassID='" & ItemClassID & "' And (FDataType='图像' Or FDataType='文档') And FVisible=1 And (FProtect=0 Or FProtect=1 And dbo.OperateAllow(FViewableUsers," & UserID & ")=1)"
                ItemTable = CnnMain.GetDataTable(sql)
                For Each ItemRow In ItemTable.Rows
                    Try
                        ColumnValue = CnnMain.GetSingleValue("Select " & ItemRow("FSQLColumnName") & " from " & TableName & " Where FID=" & ItemID)
                        ' FImageStoreType 0 means a binary column, whose name column, if any, is
                        ' FImageServerStorePath itself. Otherwise FImageServerStorePath holds
                        ' tab-separated pieces: piece 1 is the server folder and piece 2 the name
                        ' column.
                        If ItemRow("FImageStoreType") = 0 Then
                            If IsDBNull(ColumnValue) OrElse ColumnValue Is Nothing Then
                                Continue For
                            End If
                            Bytes = CType(ColumnValue, Byte())
                            If ItemRow("FImageServerStorePath") <> "" Then
                                ItemInfo = CnnMain.GetSingleValue("Select " & ItemRow("FImageServerStorePath") & " from " & TableName & " Where FID=" & ItemID)
                            Else
                                ItemInfo = ""
                            End If
                        Else
                            If EasyFC.IsNull(ColumnValue, "", "", False) = "" Then
                                Continue For
                            End If
                            Bytes = EasyFC.GetServerFileBytes(CnnMain, EasyFC.GetSubString(ItemRow("FImageServerStorePath"), vbTab, 1) & "/" & ColumnValue)
                            If Bytes Is Nothing Then
                                Continue For
                            End If
                            If EasyFC.GetSubString(ItemRow("FImageServerStorePath"), vbTab, 2) <> "" Then
                                ItemInfo = CnnMain.GetSingleValue("Select " & EasyFC.GetSubString(ItemRow("FImageServerStorePath"), vbTab, 2) & " from " & TableName & " Where FID=" & ItemID)
                            Else
                                ItemInfo = ColumnValue
                            End If
                        End If
                        ' Documents use FAutoPostBack and FDynFixedAttachFilter "1" as the decrypt
                        ' and decompress flags and keep their stored name. Images always become
                        ' FID-column.jpg, ignoring any stored name.
                        If ItemRow("FDataType") = "文档" Then
                            If ItemRow("FAutoPostBack") Then Bytes = EasyFC.DecryptFile(Bytes)
                            If ItemRow("FDynFixedAttachFilter") = "1" Then Bytes = EasyDocument.DecompressFileBytes(Bytes)
                            If ItemInfo <> "" Then
                                ItemInfo = FID + "-" + Path.GetFileNameWithoutExtension(ItemInfo) + Path.GetExtension(ItemInfo)
                            Else
                                ItemInfo = FID + "-" & ItemRow("FSQLColumnName")
                            End If
                        Else
                            ItemInfo = FID + "-" & ItemRow("FSQLColumnName") & ".jpg"
                        End If
                        File.WriteAllBytes(GetDownloadFilePath(DirSel, ItemInfo), Bytes)
                        j += 1
                    Catch ex As Exception
                        i += 1
                    End Try
                Next
                ItemTable.Dispose()
                ItemTable = Nothing
            End If
            ' Reports j, and reports i only when at least one field failed.
            MsgBox("成功下载 " & j & " 个文件！" & IIf(i > 0, "其中失败 " & i & "！", ""), MsgBoxStyle.Information, "提示")
        End If
        ' The dialog is disposed whether or not a folder was chosen.
        dlgFolder.Dispose()
        dlgFolder = Nothing
    End Sub

    ''' <summary>
    ''' Resolves FileName inside DirSel and throws IOException for any result outside it, e.g. a
    ''' name whose ".." segments climb above the folder. The caller's Catch counts that as a
    ''' failure.
    ''' </summary>
    Private Function GetDownloadFilePath(ByVal DirSel As String, ByVal FileName As String) As String
        ' The trailing separator is trimmed and then added back exactly once, so "C:\" stays "C:\"
        ' and "C:\Out" becomes "C:\Out\". Without it, "C:\Outside\a" would pass the prefix test
        ' for "C:\Out".
        Dim BaseDir As String = Path.GetFullPath(DirSel).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' GetFullPath also collapses the doubled separator when DirSel already ends with one, so
        ' "C:\" + "\" + "A001-x" becomes "C:\A001-x".
        Dim FullName As String = Path.GetFullPath(DirSel + "\" + FileName)
        ' The comparison ignores case, matching how Windows compares paths.
        If Not FullName.StartsWith(BaseDir, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("文件名无效：" & FileName)
        End If
        Return FullName
    End Function

End Module
