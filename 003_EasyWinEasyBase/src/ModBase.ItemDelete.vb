' Deletes or disables one basic-data item stored in t_Item and in its class-specific table, and
' collects the server-stored attachment files that belong to it. BasicItemDelete checks the
' account connection, permission and approval state, then branches on FDataStyle and LogicDelete.
' A logical delete sets FDisabled; a physical delete removes the rows after AllowDelete passes.
' GetDeleteFiles must run before the row deletes because it reads file names from the rows about
' to be removed, and for free-edit forms it also deletes grid detail rows. All steps share the
' CnnMain transaction, which is begun here only when none is already open.
Imports Easy.Win.EasyUser

Partial Module ModBase

    ''' <summary>
    ''' Returns an array of "storepath/filename" strings, or Nothing when no file is found, never an
    ''' empty array, so callers must test IsNot Nothing. It reads from the item's row and detail
    ''' rows, so it has to be called before those rows are deleted.
    ''' </summary>
    Private Function GetDeleteFiles(ByVal ItemClassID As String, ByVal TableName As String, ByVal ItemID As Integer) As String()
        Dim CssList() As String
        Dim SQLText As String
        ' FUseFreeEditForm chooses the source of attachment definitions: form template controls,
        ' or t_ItemPropDesc in the Else branch. If no t_m_form row with FClass=1 exists, nothing
        ' is collected and no grid rows are deleted.
        If CnnMain.GetSingleValue("Select FUseFreeEditForm from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'") Then
            If CnnMain.GetSingleValue("Select count(FTemplateID) from t_m_form Where FTemplateID='" & SQLEncode(ItemClassID) & "' And FClass=1") > 0 Then
                ' Document controls and server-stored image controls are unioned, and both path
                ' columns are aliased to FImageServerStorePath so the loop below can read every
                ' row the same way.
                Dim CtlData As DataTable = CnnMain.GetDataTable("Select FFieldName,FTempAttachFilter as FImageServerStorePath from t_m_ctl_base Where FTemplateID='" & SQLEncode(ItemClassID) & "' And FCtlClass='Document' And FFieldName<>'' And FUpdate=1 And FEditorType=1 Union All Select FFieldName,FServerStorePath as FImageServerStorePath from t_m_ctl_image Where FTemplateID='" & SQLEncode(ItemClassID) & "' And FFieldName<>'' And FStoreType=1 And FUpdate=1")
                Dim SelectColumns As String = ""
                Dim Dr As DataRow
                For Each Dr In CtlData.Rows
                    ' Builds a comma-joined column list; for example, rows FPhoto and FDoc give
                    ' "FPhoto,FDoc".
                    SelectColumns &= IIf(SelectColumns <> "", ",", "") & Dr("FFieldName")
                Next
                If SelectColumns <> "" Then
                    ' Reads one row by FID; it is Nothing when the item row is absent, and then no
                    ' main-table file is listed.
                    Dim ImageFileList As DataRow = CnnMain.GetSingleRow("Select " & SelectColumns & " from " & TableName & " Where FID=" & ItemID)
                    If Not ImageFileList Is Nothing Then
                        Dim SingleImage As String
                        For Each Dr In CtlData.Rows
                            SingleImage = IsNull(ImageFileList(Dr("FFieldName")), "")
                            If SingleImage <> "" Then
                                ' The array grows by one slot per file. The first file gets
                                ' ReDim(0), giving length 1. After that, ReDim Preserve(Length)
                                ' adds one slot: length 2 becomes 3, and index 2, which is
                                ' Length-1, receives the new path.
                                If CssList Is Nothing Then
                                    ReDim CssList(0)
                                Else
                                    ReDim Preserve CssList(CssList.Length)
                                End If
                                CssList(CssList.Length - 1) = Dr("FImageServerStorePath") & "/" & SingleImage
                            End If
                        Next
                    End If
                End If
                ' The same SelectColumns variable is reset and reused for each grid below.
                CtlData.Dispose() : CtlData = Nothing
                ' Picks updatable grids whose FID column is an updatable DB key, meaning detail
                ' tables whose rows are tied to the item through FID.
                SQLText = "Select FGridID,FUpdateTableName from t_m_ctl_grid Where FTemplateID='" & SQLEncode(ItemClassID) & "' And FAllowUpdate>=1 And Exists (Select FFieldName from t_m_ctl_gridcol Where FTemplateID='" & SQLEncode(ItemClassID) & "' And FGridID=t_m_ctl_grid.FGridID And FFieldName='FID' And FDBKey=1 And FUpdate=1)"
                Dim GridData As DataTable = CnnMain.GetDataTable(SQLText)
                For Each GridDr As DataRow In GridData.Rows
                    ' For one grid, selects the updatable attachment columns, those with field
                    ' type 6 or 7 and editor type 1.
                    SQLText = "Select c.FFieldName,c.FTempAttachFilter as FImageServerStorePath from t_m_ctl_grid b Inner Join t_m_ctl_gridcol c on b.FTemplateID=c.FTemplateID And b.FGridID=c.FGridID Where b.FTemplateID='" & SQLEncode(ItemClassID) & "' And b.FGridID=" & GridDr("FGridID") & " And c.FFieldName<>'' And b.FAllowUpdate>=1 And c.FUpdate=1 And (c.FFieldType=6 or c.FFieldType=7) And c.FEditorType=1"
                    Dim LstAttachData As DataTable = CnnMain.GetDataTable(SQLText)
                    SelectColumns = ""
                    Dim LstDr As DataRow
                    For Each LstDr In LstAttachData.Rows
                        SelectColumns &= IIf(SelectColumns <> "", ",", "") & LstDr("FFieldName")
                    Next
                    If SelectColumns <> "" Then
                        ' A detail table can hold several rows per item, and each non-empty value
                        ' in each row adds one path.
                        Dim LstData As DataTable = CnnMain.GetDataTable("Select " & SelectColumns & " from " & GridDr("FUpdateTableName") & " Where FID=" & ItemID)
                        Dim SingleImage As String
                        For Each LstDr In LstAttachData.Rows
                            For Each DataRow As DataRow In LstData.Rows
                                SingleImage = IsNull(DataRow(LstDr("FFieldName")), "")
                                If SingleImage <> "" Then
                                    If CssList Is Nothing Then
                                        ReDim CssList(0)
                                    Else
                                        ReDim Preserve CssList(CssList.Length)
                                    End If
                                    CssList(CssList.Length - 1) = LstDr("FImageServerStorePath") & "/" & SingleImage
                                End If
                            Next
                        Next
                    End If
                    LstAttachData.Dispose() : LstAttachData = Nothing
                    ' Detail rows are deleted here even when the grid has no attachment columns.
                    ' This runs inside the transaction the caller opens before calling, so a later
                    ' rollback undoes it.
                    CnnMain.Execute("Delete from " & GridDr("FUpdateTableName") & " Where FID=" & ItemID)
                Next
                GridData.Dispose() : GridData = Nothing
            End If
        Else
            ' For property-defined classes, only image or document columns with FImageStoreType=1
            ' have a server file to remove.
            Dim ImageData As DataTable = CnnMain.GetDataTable("Select FSQLColumnName,FImageServerStorePath from t_ItemPropDesc Where FItemClassID='" & SQLEncode(ItemClassID) & "' And (FDataType='图像' or FDataType='文档') And FImageStoreType=1")
            Dim SelectColumns As String = ""
            Dim Dr As DataRow
            For Each Dr In ImageData.Rows
                SelectColumns &= IIf(SelectColumns <> "", ",", "") & Dr("FSQLColumnName")
            Next
            If SelectColumns <> "" Then
                Dim ImageFileList As DataRow = CnnMain.GetSingleRow("Select " & SelectColumns & " from " & TableName & " Where FID=" & ItemID)
                If Not ImageFileList Is Nothing Then
                    Dim SingleImage As String
                    For Each Dr In ImageData.Rows
                        SingleImage = IsNull(ImageFileList(Dr("FSQLColumnName")), "")
                        If SingleImage <> "" Then
                            If CssList Is Nothing Then
                                ReDim CssList(0)
                            Else
                                ReDim Preserve CssList(CssList.Length)
                            End If
                            ' The store path is split on tabs, and GetSubString with index 1
                            ' selects the part used as the folder.
                            CssList(CssList.Length - 1) = GetSubString(Dr("FImageServerStorePath"), vbTab, 1) & "/" & SingleImage
                        End If
                    Next
                End If
            End If
            ImageData.Dispose() : ImageData = Nothing
        End If
        Return CssList
    End Function

    '***************************************************************
    '* 名称：BasicItemDelete
    '* 功能：t_Item所引申的基础表删除动作
    '* 参数：参照源代码
    '***************************************************************
    Public Function BasicItemDelete(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal LogicDelete As Boolean = False, Optional ByVal Prompt As Boolean = True, Optional ByVal CheckPower As Boolean = True) As Boolean
        ' When the account connection is not the main connection, no change is allowed; Exit
        ' Function returns the default False.
        If CnnAccount IsNot CnnMain Then
            If Prompt Then MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If CheckPower Then
            ' The permission requested depends on the mode: LogicDelete for disabling, Delete for
            ' physical removal.
            If Not EasyUser.CheckEnabledBasicClass(ItemClassID, IIf(LogicDelete, Operate1Enum.LogicDelete, Operate1Enum.Delete), False, True, 0) Then Return False
        End If

        Try
            ' A missing class row makes the field access below throw, and the Catch block handles
            ' it.
            Dim ItemClassData As DataRow = CnnMain.GetSingleRow("Select FName,FSQLTableName,FDataStyle,FCheckActive,FDelableAfterCheck From t_itemclass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
            Dim TableName As String = Trim(ItemClassData("FSQLTableName"))
            ' The approval check applies only when the class uses approval and does not allow
            ' deletion after approval; a null FCheck counts as not approved.
            If ItemClassData("FCheckActive") And Not ItemClassData("FDelableAfterCheck") Then
                If CnnMain.GetSingleValue("Select isnull(FCheck,0) from " & TableName & " Where FID=" & ItemID) = True Then
                    If Prompt Then MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt15", "指定") & ItemClassData("FName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt16", "已经审批，不能删除或禁用！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Function
                End If
            End If
            ' The name is read before any delete so the operation log can still include it.
            Dim ItemName As String = CnnMain.GetSingleValue("Select FName from " & TableName & " Where FID=" & ItemID)
            ' FDataStyle 0 classes check employee-user binding before deleting. Other styles are
            ' hierarchical and refuse groups that still have children, found through FParentID.
            If ItemClassData("FDataStyle") = 0 Then
                If LogicDelete Then
                    Dim ArgD As New EventHandler.BasicDeleteEventArgs()
                    ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = True
                    ' A handler may set Cancel. The rollback targets a transaction opened by a
                    ' caller, since this function has not begun one yet.
                    IEventHandler._BasicBeforeDelete(ArgD)
                    If ArgD.Cancel = True Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        ArgD = Nothing : Exit Function
                    End If
                    ' A transaction is begun only when none is open; the commit below then ends
                    ' whichever transaction is open, including a caller's.
                    If Not CnnMain.TransBegined Then CnnMain.BeginTrans()
                    CnnMain.Execute("Update t_Item Set FDisabled=1 Where FID=" & ItemID)
                    ' FDisabledBy and FDisabledDate are set only when the class defines them. For
                    ' example, with only FDisabledDate defined the statement becomes "Update T set
                    ' FDisabled=1,FDisabledDate=getdate() Where FID=5".
                    CnnMain.Execute("Update " & TableName & " set FDisabled=1" & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & SQLEncode(ItemClassID) & "' And FSQLColumnName='FDisabledBy'") > 0, ",FDisabledBy='" & SQLEncode(EasyUser.GetLoginUserRealName) & "'", "") & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & SQLEncode(ItemClassID) & "' And FSQLColumnName='FDisabledDate'") > 0, ",FDisabledDate=getdate()", "") & " Where FID=" & ItemID)
                    ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = True
                    ' The after-delete handler runs inside the open transaction, so setting Cancel
                    ' there undoes the disable.
                    IEventHandler._BasicAfterDelete(ArgD)
                    If ArgD.Cancel = True Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        ArgD = Nothing : Exit Function
                    Else
                        If CnnMain.TransBegined Then CnnMain.CommitTrans()
                        ArgD = Nothing
                        ' The log is written only after a successful commit.
                        EasyUser.WriteOperateLog("禁用" & ItemClassData("FName") & "：" & ItemName & "，内码：" & ItemID, 0)
                        Return True
                    End If
                Else
                    Dim ArgD As New EventHandler.BasicDeleteEventArgs()
                    ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = False
                    IEventHandler._BasicBeforeDelete(ArgD)
                    If ArgD.Cancel = True Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        ArgD = Nothing : Exit Function
                    End If
                    ' An employee linked to a login user through t_user.FEmpID cannot be deleted
                    ' until the link is removed.
                    If LCase(TableName) = "t_employee" Then
                        If CnnMain.GetSingleValue("Select count(*) from t_user Where FEmpID=" & ItemID) > 0 Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            If Prompt Then MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt17", "当前") & ItemClassData("FName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt18", "已经绑定到某个操作用户名上了，请先到用户管理模块中去除绑定！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            ArgD = Nothing
                            Exit Function
                        End If
                    End If
                    ' When AllowDelete returns False, the function returns False without beginning
                    ' a transaction of its own.
                    If AllowDelete(TableName, ItemID, Prompt) Then
                        If Not CnnMain.TransBegined Then CnnMain.BeginTrans()
                        ' The transaction is opened first because GetDeleteFiles already deletes
                        ' grid detail rows.
                        Dim CssList() As String = GetDeleteFiles(ItemClassID, TableName, ItemID)

                        CnnMain.Execute("Delete From t_Item Where FID=" & ItemID)
                        CnnMain.Execute("Delete From " & TableName & " Where FID=" & ItemID)
                        ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = False
                        IEventHandler._BasicAfterDelete(ArgD)
                        If ArgD.Cancel = True Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            ArgD = Nothing : Exit Function
                        Else
                            ' Server files are removed only after the after-delete handler accepts
                            ' the deletion, and before the commit.
                            If CssList IsNot Nothing Then
                                For K As Integer = 0 To CssList.Length - 1
                                    DeleteServerFile(CnnMain, CssList(K))
                                Next
                                CssList = Nothing
                            End If
                            If CnnMain.TransBegined Then CnnMain.CommitTrans()
                            ArgD = Nothing
                            EasyUser.WriteOperateLog("删除" & ItemClassData("FName") & "：" & ItemName & "，内码：" & ItemID, 0)
                            Return True
                        End If
                    Else
                        ' ArgD is released and the function returns the default False.
                        ArgD = Nothing : Exit Function
                    End If
                End If
            Else
                If LogicDelete Then
                    Dim ArgD As New EventHandler.BasicDeleteEventArgs()
                    ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = True
                    IEventHandler._BasicBeforeDelete(ArgD)
                    If ArgD.Cancel = True Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        ArgD = Nothing : Exit Function
                    End If
                    If Not CnnMain.TransBegined Then CnnMain.BeginTrans()
                    CnnMain.Execute("Update t_Item Set FDisabled=1 Where FID=" & ItemID)
                    ' This is the same optional-column disable update as the FDataStyle 0 branch.
                    CnnMain.Execute("Update " & TableName & " set FDisabled=1" & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & SQLEncode(ItemClassID) & "' And FSQLColumnName='FDisabledBy'") > 0, ",FDisabledBy='" & SQLEncode(EasyUser.GetLoginUserRealName) & "'", "") & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & SQLEncode(ItemClassID) & "' And FSQLColumnName='FDisabledDate'") > 0, ",FDisabledDate=getdate()", "") & " Where FID=" & ItemID)
                    ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = True
                    IEventHandler._BasicAfterDelete(ArgD)
                    If ArgD.Cancel = True Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        ArgD = Nothing : Exit Function
                    Else
                        If CnnMain.TransBegined Then CnnMain.CommitTrans()
                        ArgD = Nothing
                        EasyUser.WriteOperateLog("禁用" & ItemClassData("FName") & "：" & ItemName & "，内码：" & ItemID, 0)
                        Return True
                    End If
                Else
                    Dim ArgD As New EventHandler.BasicDeleteEventArgs()
                    ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = False
                    IEventHandler._BasicBeforeDelete(ArgD)
                    If ArgD.Cancel = True Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        ArgD = Nothing : Exit Function
                    End If
                    ' A group that other rows name as their FParentID cannot be deleted, and the
                    ' function returns False.
                    If CnnMain.GetSingleValue("Select Count(*) as Exist from " & TableName & " Where FParentID=" & ItemID) > 0 Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        If Prompt Then MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt8", "此组已附有下级组，无法删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        ArgD = Nothing
                        Exit Function
                    End If
                    If AllowDelete(TableName, ItemID, Prompt) Then
                        If Not CnnMain.TransBegined Then CnnMain.BeginTrans()
                        ' The file list is collected inside the new transaction, before the item
                        ' rows are deleted.
                        Dim CssList() As String = GetDeleteFiles(ItemClassID, TableName, ItemID)
                        CnnMain.Execute("Delete From t_Item Where FID=" & ItemID)
                        CnnMain.Execute("Delete From " & TableName & " Where FID=" & ItemID)
                        ArgD.ItemClassID = ItemClassID : ArgD.ItemID = ItemID : ArgD.LogicDelete = False
                        IEventHandler._BasicAfterDelete(ArgD)
                        If ArgD.Cancel = True Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            ArgD = Nothing : Exit Function
                        Else
                            ' Each collected path is deleted from the server through CnnMain
                            ' before the transaction commits.
                            If CssList IsNot Nothing Then
                                For K As Integer = 0 To CssList.Length - 1
                                    DeleteServerFile(CnnMain, CssList(K))
                                Next
                                CssList = Nothing
                            End If
                            If CnnMain.TransBegined Then CnnMain.CommitTrans()
                            ArgD = Nothing
                            EasyUser.WriteOperateLog("删除" & ItemClassData("FName") & "：" & ItemName & "，内码：" & ItemID, 0)
                            Return True
                        End If
                    Else
                        ArgD = Nothing : Exit Function
                    End If
                End If
            End If
        Catch Ex As Exception
            ' Any exception rolls back an open transaction and shows a message whatever the Prompt
            ' value; the function then returns False.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            MsgBox("禁用或删除数据失败，信息：" & Ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function
End Module
