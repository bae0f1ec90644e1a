' Exports the attachments and images of the grid's selected records into a folder the user picks,
' writing one file for each non-empty file field. The fields come from configuration tables keyed
' by the item class. Free-edit-form classes read header fields from t_m_ctl_base and
' t_m_ctl_image, plus detail-grid columns from t_m_ctl_grid and t_m_ctl_gridcol; other classes
' read t_ItemPropDesc. Each value is either the bytes in the column or a file name fetched with
' GetServerFileBytes, and document fields may be decrypted and decompressed. Every target name is
' prefixed with the record's FCode and checked by GetDownloadTargetPath. Failures are counted
' without stopping the loop, and a final message reports the totals.
Imports System.Data.SqlClient

Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input
Imports Easy.Win.FC
Imports Easy.Win.MiriBex
Partial Module ModBase
    Public Sub DownloadAllDoc(ByVal ItemClassID As String, ByVal Grid As Easy.Win.EasyGrid)
        Dim i, iSel, iErr As Integer
        Dim CodeStr As String
        Dim DrText As DataRow
        Dim dtText As DataTable
        Dim FN As String
        Dim bytes As Byte()
        Dim TableName As String
        Dim SQL As String
        Dim dtTemp As DataTable
        Dim DrTemp As DataRow
        Dim DrCol As DataRow
        Dim Value As Object
        Dim KeyField As String
        Dim FileName As String
        ' Single quotes are doubled so the class ID can sit inside the quoted SQL literals below,
        ' e.g. ab'c becomes ab''c.
        ItemClassID = Replace(ItemClassID, "'", "''")
        ' Counting selected rows first lets the method warn and stop before the folder dialog
        ' opens when nothing is selected.
        For i = 0 To Grid.Rows.Count - 1
            If Grid.Rows(i).Selected Then
                iSel += 1
            End If
        Next
        If iSel = 0 Then
            MsgBox("请选择要下载附件的记录行！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        ' From here iSel counts files actually written, so it restarts at zero.
        iSel = 0
        Dim fb As New System.Windows.Forms.FolderBrowserDialog()
        ' Cancelling the dialog skips all queries and the summary message; only the dialog is
        ' disposed.
        If fb.ShowDialog = DialogResult.OK Then
            Dim strPath As String = fb.SelectedPath
            ' TableName is the class's header table, and every per-record lookup below reads it by
            ' FID.
            TableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & ItemClassID & "'")
            ' The free-edit-form flag decides which configuration tables describe the file fields.
            If CBool(CnnMain.GetSingleValue("Select FUseFreeEditForm from t_ItemClass Where FItemClassID='" & ItemClassID & "'")) Then
                ' Both halves are aliased to one column shape. Image rows get FDataType 6 and zero
                ' FMultiLine and FComboStyle, so only document rows (type 7) can trigger
                ' decryption or decompression later. Document rows get an empty
                ' FFileNameStoreType.
                SQL = "Select FFieldName,FDataType,FEditorType as FStoreType,FTempAttachFilter as FServerStorePath,FEditMask as FFileNameStoreField,FFileNameStoreType='',FMultiLine,FComboStyle from t_m_ctl_base Where FTemplateID='" & ItemClassID & _
                    "' And FCtlClass='Document' And FVisible>0 And FUpdate=1 Union All Select FFieldName,FDataType=6,FStoreType,FServerStorePath,FFileNameStoreField,FFileNameStoreType,FMultiLine=0,FComboStyle=0 from t_m_ctl_image Where FTemplateID='" & ItemClassID & "' And FFieldName<>'' And FVisible>0 And FUpdate=1"
                dtText = CnnMain.GetDataTable(SQL)
                ' The For bound is evaluated once, so after removals i can pass the shrunken row
                ' count; the explicit exit handles that, and stepping i back revisits the row that
                ' slid into the removed slot.
                For i = 0 To dtText.Rows.Count - 1
                    If i >= dtText.Rows.Count Then Exit For
                    DrText = dtText.Rows(i)
                    ' A protected field is dropped when the current user is not among its viewers.
                    ' A field with no t_ItemPropDesc row is kept.
                    Dim DrField As DataRow = CnnMain.GetSingleRow("Select FProtect,FViewableUsers from t_ItemPropDesc Where FItemClassID='" & ItemClassID & "' And FSQLColumnName='" & DrText("FFieldName") & "'")
                    If DrField IsNot Nothing AndAlso CBool(DrField("FProtect")) AndAlso Not EasyUser.CheckEnabled(DrField("FViewableUsers"), 0) Then
                        dtText.Rows.Remove(DrText)
                        i -= 1
                    End If
                Next
                ' Lists each visible, updatable detail grid the user may view that has at least
                ' one visible, updatable image (6) or document (7) column; distinct collapses the
                ' join to one row per grid.
                SQL = "Select distinct a.FUpdateTableName,a.FGridID from t_m_ctl_grid a inner join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID And a.FGridID=b.FGridID Where a.FTemplateID='" & ItemClassID & "' And a.FVisible>0 And a.FAllowUpdate>0 And (a.FProtect=0 Or a.FProtect=1 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1) And (b.FFieldType=6 Or b.FFieldType=7) And b.FVisible>0 And b.FUpdate=1 And (b.FProtect=0 Or b.FProtect=1 And dbo.OperateAllow(b.FViewableUsers," & UserID & ")=1)"
                dtTemp = CnnMain.GetDataTable(SQL)
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        ' CodeStr prefixes every file name of this record, so files from different
                        ' records can be told apart.
                        CodeStr = CnnMain.GetSingleValue("Select FCode from " & TableName & " Where FID=" & Grid.Item(i, "FID", ))
                        For Each DrText In dtText.Rows
                            Try
                                FN = ""
                                Value = CnnMain.GetSingleValue("Select " & DrText("FFieldName") & " from " & TableName & " Where FID=" & Grid.Item(i, "FID"))
                                ' Store type 0 means the column holds the file bytes; any other
                                ' value means it holds a file name under FServerStorePath on the
                                ' server.
                                If DrText("FStoreType") = 0 Then
                                    ' Empty values are skipped and counted neither as written nor
                                    ' as failed.
                                    If IsDBNull(Value) OrElse Value Is Nothing Then Continue For
                                    bytes = Value
                                    ' The name comes from a companion column when one is
                                    ' configured; otherwise FN stays empty and the naming rules
                                    ' below fall back to the field name.
                                    If DrText("FFileNameStoreField") <> "" Then
                                        FN = CnnMain.GetSingleValue("Select " & DrText("FFileNameStoreField") & " from " & TableName & " Where FID=" & Grid.Item(i, "FID"))
                                    End If
                                Else
                                    If IsNull(Value, "", "", False) = "" Then Continue For
                                    bytes = GetServerFileBytes(CnnMain, DrText("FServerStorePath") & "/" & Value)
                                    ' A Nothing result skips the field without counting a failure.
                                    If bytes Is Nothing Then Continue For
                                    If DrText("FFileNameStoreField") <> "" Then
                                        FN = CnnMain.GetSingleValue("Select " & DrText("FFileNameStoreField") & " from " & TableName & " Where FID=" & Grid.Item(i, "FID"))
                                    Else
                                        FN = Value
                                    End If
                                End If
                                ' Decryption runs before decompression. Example: CodeStr A01 and
                                ' stored name C:\docs\spec.pdf give A01-spec.pdf. With no name the
                                ' file is A01 plus the field name, with no extension.
                                If DrText("FDataType") = 7 Then
                                    If DrText("FMultiLine") Then bytes = DecryptFile(bytes)
                                    If DrText("FComboStyle") = 1 Then bytes = EasyDocument.DecompressFileBytes(bytes)
                                    If FN <> "" Then
                                        FN = CodeStr & "-" & IO.Path.GetFileNameWithoutExtension(FN) & IO.Path.GetExtension(FN)
                                    Else
                                        FN = CodeStr & "-" & DrText("FFieldName")
                                    End If
                                Else
                                    ' FFileNameStoreType says what the name column holds: a full
                                    ' path is cut to its file name, a plain file name is kept, and
                                    ' a bare extension is appended to the field name. For example,
                                    ' FPhoto with .png gives FPhoto.png. A name still lacking an
                                    ' extension gets .jpg.
                                    If DrText("FFileNameStoreField") <> "" Then
                                        FN = CnnMain.GetSingleValue("Select " & DrText("FFileNameStoreField") & " from " & TableName & " Where FID=" & Grid.Item(i, "FID"))
                                        Select Case DrText("FFileNameStoreType")
                                            Case "全路径名称"
                                                FN = IO.Path.GetFileName(FN)
                                            Case "文件名", ""
                                            Case "扩展名"
                                                FN = DrText("FFieldName") & FN
                                        End Select
                                        If IO.Path.GetExtension(FN) = "" Then FN &= ".jpg"
                                    Else
                                        ' Without a name column, blob images become the field name
                                        ' plus .jpg, while server files keep the stored file's
                                        ' extension.
                                        If DrText("FStoreType") = 0 Then
                                            FN = DrText("FFieldName") & ".jpg"
                                        Else
                                            FN = DrText("FFieldName") & IO.Path.GetExtension(CStr(Value))
                                        End If
                                    End If
                                    ' The record code goes in front of the image name, e.g.
                                    ' A01-FPhoto.png.
                                    FN = CodeStr & "-" & FN
                                End If
                                ' WriteAllBytes overwrites a file of the same name. Records that
                                ' share a code and field therefore replace each other's files.
                                IO.File.WriteAllBytes(GetDownloadTargetPath(strPath, FN), bytes)
                                iSel += 1
                            Catch ex As Exception
                                iErr += 1
                            End Try
                        Next
                        ' Each detail grid is searched for the column that links its rows to the
                        ' header record's FID.
                        For Each DrTemp In dtTemp.Rows
                            ' If FID itself is a DB key of the grid, detail rows are matched on
                            ' FID; otherwise they are matched on the key column whose expression
                            ' is [FID].
                            If CnnMain.GetSingleValue("Select count(*) from t_m_ctl_gridcol Where FTemplateID='" & ItemClassID & "' And FGridID=" & DrTemp("FGridID") & " And FFieldName='FID' And FDBKey=1") > 0 Then
                                KeyField = "FID"
                            Else
                                KeyField = CnnMain.GetSingleValue("Select FFieldName from t_m_ctl_gridcol Where FTemplateID='" & ItemClassID & "' And FGridID=" & DrTemp("FGridID") & " And FDBKey=1 And FUpdate=1 And FExpression='[FID]'")
                            End If
                            ' Here FEditorType is the store type and FTempAttachFilter the server
                            ' folder. FDynFixedAttachFilter is an optional name column and
                            ' FDynTempAttachFilter its name type. FAutoReloadData flags decryption
                            ' and FComboStyle "1" flags compression.
                            Dim dt As DataTable = CnnMain.GetDataTable("Select FFieldName,FFieldType,FEditorType,FTempAttachFilter,FDynFixedAttachFilter,FDynTempAttachFilter,FAutoReloadData,FComboStyle from t_m_ctl_gridcol Where FTemplateID='" & ItemClassID & "' And FGridID=" & DrTemp("FGridID") & " And (FFieldType=6 Or FFieldType=7) And FVisible>0 And FUpdate=1 And (FProtect=0 Or FProtect=1 And dbo.OperateAllow(FViewableUsers," & UserID & ")=1)")
                            For Each DrCol In dt.Rows
                                Try
                                    ' Column 0 is the file field, and column 1 is the name column
                                    ' only when one is configured. FOrder is fetched to keep names
                                    ' of detail rows apart.
                                    Dim dtData As DataTable = CnnMain.GetDataTable("Select " & DrCol("FFieldName") & IIf(DrCol("FDynFixedAttachFilter") <> "", ",IsNull(" & DrCol("FDynFixedAttachFilter") & ",0)", "") & ",FOrder from " & DrTemp("FUpdateTableName") & " Where " & KeyField & "=" & Grid.Item(i, "FID"))
                                    For Each DrText In dtData.Rows
                                        Try
                                            FN = ""
                                            If DrCol("FEditorType") = 0 Then
                                                If IsDBNull(DrText(0)) Then Continue For
                                                bytes = DrText(0)
                                                If DrCol("FDynFixedAttachFilter") <> "" Then
                                                    FN = DrText(1)
                                                End If
                                            Else
                                                FileName = IsNull(DrText(0), "", "", False)
                                                If FileName = "" Then Continue For
                                                bytes = GetServerFileBytes(CnnMain, DrCol("FTempAttachFilter") & "/" & FileName)
                                                If bytes Is Nothing Then Continue For
                                                If DrCol("FDynFixedAttachFilter") <> "" Then
                                                    FN = DrText(1)
                                                Else
                                                    FN = FileName
                                                End If
                                            End If
                                            ' FOrder is put before the extension, e.g. spec.pdf on
                                            ' the row with FOrder 3 gives A01-spec-3.pdf. The
                                            ' fallback name is A01, the field name and 3.
                                            If DrCol("FFieldType") = 7 Then
                                                If DrCol("FAutoReloadData") Then
                                                    bytes = DecryptFile(bytes)
                                                End If
                                                If DrCol("FComboStyle") = "1" Then bytes = EasyDocument.DecompressFileBytes(bytes)
                                                If FN <> "" Then
                                                    FN = CodeStr & "-" & IO.Path.GetFileNameWithoutExtension(FN) & "-" & DrText("FOrder") & IO.Path.GetExtension(FN)
                                                Else
                                                    FN = CodeStr & "-" & DrCol("FFieldName") & "-" & DrText("FOrder")
                                                End If
                                            Else
                                                ' Names follow the same rules as header images, with
                                                ' FN already read from column 1.
                                                If DrCol("FDynFixedAttachFilter") <> "" Then
                                                    Select Case DrCol("FDynTempAttachFilter")
                                                        Case "全路径名称"
                                                            FN = IO.Path.GetFileName(FN)
                                                        Case "文件名", ""
                                                        Case "扩展名"
                                                            FN = DrCol("FFieldName") & FN
                                                    End Select
                                                    If IO.Path.GetExtension(FN) = "" Then FN &= ".jpg"
                                                Else
                                                    If DrCol("FEditorType") = 0 Then
                                                        FN = DrCol("FFieldName") & ".jpg"
                                                    Else
                                                        FN = DrCol("FFieldName") & IO.Path.GetExtension(CStr(DrText(0)))
                                                    End If
                                                End If
                                                ' In image names FOrder comes before the name, e.g.
                                                ' A01-3-FPhoto.jpg.
                                                FN = CodeStr & "-" & DrText("FOrder") & "-" & FN
                                            End If
                                            IO.File.WriteAllBytes(GetDownloadTargetPath(strPath, FN), bytes)
                                            iSel += 1
                                        Catch ex As Exception
                                            iErr += 1
                                        End Try
                                    Next
                                    dtData.Dispose()
                                    dtData = Nothing
                                Catch ex As Exception
                                    iErr += 1
                                End Try
                            Next
                        Next
                    End If
                Next
                dtText.Dispose()
                dtText = Nothing
                dtTemp.Dispose()
                dtTemp = Nothing
            Else
                ' Legacy classes keep file fields in t_ItemPropDesc with data types 图像 (image) and
                ' 文档 (document). FImageStoreType is the store type, FAutoPostBack flags
                ' decryption, and FDynFixedAttachFilter "1" flags compression.
                SQL = "Select FSQLColumnName,FDataType,FImageStoreType,FImageServerStorePath,FDynFixedAttachFilter,IsNull(FDynTempAttachFilter,'') as FFileNameStoreType,FAutoPostBack from t_ItemPropDesc Where FItemClassID='" & ItemClassID & "' And (FDataType='图像' Or FDataType='文档') And FVisible=1 And (FProtect=0 Or FProtect=1 And dbo.OperateAllow(FViewableUsers," & UserID & ")=1)"
                dtText = CnnMain.GetDataTable(SQL)
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Rows(i).Selected Then
                        CodeStr = CnnMain.GetSingleValue("Select FCode from " & TableName & " Where FID=" & Grid.Item(i, "FID", ))
                        For Each DrText In dtText.Rows
                            Try
                                FN = ""
                                Value = CnnMain.GetSingleValue("Select " & DrText("FSQLColumnName") & " from " & TableName & " Where FID=" & Grid.Item(i, "FID"))
                                If DrText("FImageStoreType") = 0 Then
                                    If IsDBNull(Value) OrElse Value Is Nothing Then Continue For
                                    bytes = Value
                                    ' For blob storage, FImageServerStorePath names the file-name
                                    ' column directly.
                                    If DrText("FImageServerStorePath") <> "" Then FN = CnnMain.GetSingleValue("Select " & DrText("FImageServerStorePath") & " from " & TableName & " Where FID=" & Grid.Item(i, "FID"))
                                Else
                                    If IsNull(Value, "", "", False) = "" Then Continue For
                                    ' For server storage, FImageServerStorePath is read as
                                    ' tab-separated parts: part 1 is the server folder and part 2
                                    ' is the optional column holding the file name.
                                    bytes = GetServerFileBytes(CnnMain, GetSubString(DrText("FImageServerStorePath"), vbTab, 1) & "/" & Value)
                                    If bytes Is Nothing Then Continue For
                                    If GetSubString(DrText("FImageServerStorePath"), vbTab, 2) <> "" Then
                                        FN = CnnMain.GetSingleValue("Select " & GetSubString(DrText("FImageServerStorePath"), vbTab, 2) & " from " & TableName & " Where FID=" & Grid.Item(i, "FID"))
                                    Else
                                        FN = Value
                                    End If
                                End If
                                ' Documents follow the header-document naming rule, e.g.
                                ' A01-spec.pdf, or A01 plus the column name when no name is found.
                                If DrText("FDataType") = "文档" Then
                                    If DrText("FAutoPostBack") Then bytes = DecryptFile(bytes)
                                    If DrText("FDynFixedAttachFilter") = "1" Then bytes = EasyDocument.DecompressFileBytes(bytes)
                                    If FN <> "" Then
                                        FN = CodeStr & "-" & IO.Path.GetFileNameWithoutExtension(FN) & IO.Path.GetExtension(FN)
                                    Else
                                        FN = CodeStr & "-" & DrText("FSQLColumnName")
                                    End If
                                Else
                                    ' Images in this mode always become the record code, the
                                    ' column name and .jpg, whatever name was found.
                                    FN = CodeStr & "-" & DrText("FSQLColumnName") & ".jpg"
                                End If
                                IO.File.WriteAllBytes(GetDownloadTargetPath(strPath, FN), bytes)
                                iSel += 1
                            Catch ex As Exception
                                iErr += 1
                            End Try
                        Next
                    End If
                Next
                dtText.Dispose()
                dtText = Nothing
            End If
            ' iSel counts written files and iErr counts failures at field or column level; the
            ' failure clause appears only when iErr is above zero.
            MsgBox("成功下载 " & iSel & " 个文件！" & IIf(iErr > 0, "其中失败 " & iErr & "！", ""), MsgBoxStyle.Information, "提示")
        End If
        ' The dialog is disposed whether or not a folder was chosen.
        fb.Dispose()
        fb = Nothing
    End Sub

    ''' <summary>
    ''' Resolves FileName inside BasePath and throws when the result lies outside it, and the caller
    ''' counts that as a failed file. Combine returns a rooted FileName unchanged, and GetFullPath
    ''' resolves .. segments. So with root C:\out\, the name ..\x.pdf becomes C:\x.pdf and is
    ''' rejected. The trailing separator stops C:\out from accepting C:\outside\x.pdf, and the
    ''' comparison ignores case.
    ''' </summary>
    Private Function GetDownloadTargetPath(ByVal BasePath As String, ByVal FileName As String) As String
        Dim Root As String = IO.Path.GetFullPath(BasePath)
        If Not Root.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then Root &= IO.Path.DirectorySeparatorChar
        Dim FullName As String = IO.Path.GetFullPath(IO.Path.Combine(Root, FileName))
        If Not FullName.StartsWith(Root, StringComparison.OrdinalIgnoreCase) Then
            Throw New IO.IOException("文件名无效：" & FileName)
        End If
        Return FullName
    End Function
End Module
