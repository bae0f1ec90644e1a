Imports Easy.Win.EasyUser

Partial Module ModBase

#Region "恢复（启用）禁用的基础资料"
    ''' <summary>
    ''' 恢复一个禁用（逻辑删除）的基础资料项: the reverse of BasicItemDelete with LogicDelete, with the
    ''' same checks, transaction and before/after events (BasicBeforeUnDelete, BasicAfterUnDelete).
    ''' </summary>
    Public Function BasicItemUnDelete(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        ' A historical account is read-only.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            ' Exit Function leaves the Boolean result at its default False, so a batch caller
            ' counts this item as not restored.
            Exit Function
        End If
        ' Restoring needs the LogicDelete right, the same right that disabling needs. A refusal
        ' returns False before anything is read or changed.
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.LogicDelete, False, True, 0) Then Return False

        ' One row supplies two things: the class's display name, which is used only in the log,
        ' and FSQLTableName, the class's own table that is updated alongside t_Item. SQLEncode is
        ' applied because the ID sits inside a quoted literal.
        Dim ItemClassData As DataRow = CnnMain.GetSingleRow("Select FName,FSQLTableName From t_itemclass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
        ' An unknown class ID yields no row, so nothing is changed and False is returned without a
        ' message.
        If ItemClassData Is Nothing Then Return False
        ' Trim strips any surrounding spaces, because the table name is concatenated straight into
        ' the statements below.
        Dim TableName As String = Trim(ItemClassData("FSQLTableName"))
        ' The item name is read before any change so the log line can show it. Appending an empty
        ' string turns a missing result into an empty name rather than Nothing.
        Dim ItemName As String = CnnMain.GetSingleValue("Select FName from " & TableName & " Where FID=" & ItemID) & ""

        ' The same Args instance is handed to the before event and then the after event, so both
        ' handlers work on one Cancel flag.
        Dim Args As New EventHandler.BasicUnDeleteEventArgs
        Args.ItemClassID = ItemClassID : Args.ItemID = ItemID
        ' The before event fires before this method begins any transaction of its own; a handler
        ' vetoes by setting Args.Cancel.
        IEventHandler._BasicBeforeUnDelete(Args)
        If Args.Cancel Then
            ' If a transaction is already open on CnnMain, a veto rolls it back as well, so work
            ' done in it before this call is undone too.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            Return False
        End If
        ' A transaction is begun only when none is open, so the updates join any transaction
        ' already running on CnnMain. The commit and rollbacks below act on that same transaction.
        If Not CnnMain.TransBegined Then CnnMain.BeginTrans()
        Try
            ' The flag is cleared in t_Item first and then in the class table. Both updates share
            ' the transaction, so either both stay or both are rolled back.
            CnnMain.Execute("Update t_Item Set FDisabled=0 Where FID=" & ItemID)
            ' The disabling user and date are cleared only where the class keeps them.
            CnnMain.Execute("Update " & TableName & " set FDisabled=0" _
                & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & SQLEncode(ItemClassID) & "' And FSQLColumnName='FDisabledBy'") > 0, ",FDisabledBy=''", "") _
                & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & SQLEncode(ItemClassID) & "' And FSQLColumnName='FDisabledDate'") > 0, ",FDisabledDate=null", "") _
                & " Where FID=" & ItemID)
        Catch ex As Exception
            ' A failure in either update rolls back everything in the open transaction and then
            ' shows the error text; the after event does not fire.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            MsgBox("启用数据失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End Try
        ' Runs inside the transaction, so a cancel undoes the update.
        IEventHandler._BasicAfterUnDelete(Args)
        ' A cancel from the after event rolls back both FDisabled updates and returns False, and
        ' no log line is written.
        If Args.Cancel Then
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            Return False
        End If
        ' The commit is the only point where the restore becomes permanent, and it also commits
        ' anything else done inside the same transaction.
        If CnnMain.TransBegined Then CnnMain.CommitTrans()
        ' The log is written after the commit, so a cancelled or failed restore leaves no entry.
        ' For class Customer, item ABC and ID 42 the text reads 启用Customer：ABC，内码：42.
        EasyUser.WriteOperateLog("启用" & ItemClassData("FName") & "：" & ItemName & "，内码：" & ItemID, 0)
        Return True
    End Function

    ''' <summary>
    ''' 恢复表格中（选中的）禁用的基础资料项; returns how many were restored.
    ''' </summary>
    Public Function BasicItemUnDelete(ByVal ItemClassID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            ' Exit Function returns 0, the Integer default, so the caller sees nothing restored.
            Exit Function
        End If
        ' BatchProcessing stays True for the whole loop and is set back to False only after the
        ' loop ends, so every single-item call below runs while it is True.
        BatchProcessing = True
        ' Result starts at 0 and First at False. First records whether a row has already been
        ' taken, so that BatchProcessFirst is True only for the first row processed.
        Dim Result As Integer, First As Boolean
        For J As Integer = 0 To Grid.Rows.Count - 1
            ' With OnlySelectedRow False every row qualifies; with True only selected rows do. For
            ' rows 0 to 4 with rows 1 and 3 selected, row 1 runs with BatchProcessFirst True and
            ' row 3 with False.
            If Not OnlySelectedRow Or (OnlySelectedRow And Grid.Rows(J).Selected) Then
                If First Then
                    BatchProcessFirst = False
                Else
                    First = True
                    BatchProcessFirst = True
                End If
                ' Each row's FID goes through the single-item overload, so every row gets its own
                ' history check, permission check, events and transaction. A row that fails is
                ' skipped, unless CancelBatchProcess is set, which stops the loop.
                If BasicItemUnDelete(ItemClassID, CInt(Grid.Item(J, "FID"))) Then
                    Result += 1
                ElseIf CancelBatchProcess Then
                    Exit For
                End If
            End If
        Next
        BatchProcessing = False
        ' Result counts only the rows whose restore returned True.
        Return Result
    End Function

    ''' <summary>
    ''' 恢复数据表（需有FID列）中的禁用的基础资料项; returns how many were restored.
    ''' </summary>
    Public Function BasicItemUnDelete(ByVal ItemClassID As String, ByVal dt As DataTable) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        BatchProcessing = True
        Dim Result As Integer
        For J As Integer = 0 To dt.Rows.Count - 1
            ' Every row is processed here, so the first row is simply row 0.
            BatchProcessFirst = (J = 0)
            ' The table must contain an FID column whose value converts to Integer; a failure ends
            ' the loop only when CancelBatchProcess is set, as in the grid overload.
            If BasicItemUnDelete(ItemClassID, CInt(dt.Rows(J)("FID"))) Then
                Result += 1
            ElseIf CancelBatchProcess Then
                Exit For
            End If
        Next
        BatchProcessing = False
        Return Result
    End Function
#End Region

#Region "审批一行基础资料，删除多行基础资料"
    ''' <summary>
    ''' 基础资料审批: marks an item approved (FCheck, with the approver and date where the class
    ''' keeps them), inside a transaction with the BasicBeforeCheck and BasicAfterCheck events, as
    ''' BasicItemUnCheck does the reverse. CheckPower False skips the permission check that the
    ''' batch overloads have already made.
    ''' </summary>
    Public Function BasicItemCheck(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal CheckPower As Boolean = True) As Boolean
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            ' Exit Function leaves the result at its default False.
            Exit Function
        End If
        ' The table name is read first. An unknown class or a blank table name ends the method
        ' silently with False, before the approval and permission checks run.
        Dim TableName As String = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'") & ""
        If TableName = "" Then Exit Function
        ' Classes whose FCheckActive is off cannot be approved at all; the user is told and False
        ' is returned.
        If Not CBool(CnnMain.GetSingleValue("Select FCheckActive from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")) Then
            MsgBox("指定基础资料没有启用审批功能，操作失败！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' With CheckPower False, AndAlso skips the permission call entirely.
        If CheckPower AndAlso Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Check, False, True, 0) Then Exit Function

        Dim Args As New EventHandler.BasicCheckEventArgs
        Args._ItemClassID = ItemClassID
        Args._ItemID = ItemID
        IEventHandler._BasicBeforeCheck(Args)
        ' A veto from the before event returns False before this method begins a transaction.
        ' Unlike BasicItemUnDelete, it does not roll back a transaction that is already open.
        If Args.Cancel Then Exit Function
        ' The method joins an existing transaction on CnnMain when one is open, otherwise it
        ' begins one.
        If Not CnnMain.TransBegined Then CnnMain.BeginTrans()
        Try
            ' FCheck is set in t_Item and then in the class table. FChecker receives the login
            ' user's real name, and FCheckDate the database server's getdate(), but only when
            ' t_ItemPropDesc lists those columns for the class.
            CnnMain.Execute("Update t_Item set FCheck=1 Where FID=" & ItemID)
            CnnMain.Execute("Update " & TableName & " set FCheck=1" _
                & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "' And FSQLColumnName='FChecker'") > 0, ",FChecker='" & SQLEncode(EasyUser.GetLoginUserRealName) & "'", "") _
                & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "' And FSQLColumnName='FCheckDate'") > 0, ",FCheckDate=getdate()", "") _
                & " Where FID=" & ItemID)
            ' Runs inside the transaction, so a cancel undoes both updates.
            IEventHandler._BasicAfterCheck(Args)
            If Args.Cancel Then
                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                Exit Function
            End If
            ' The commit comes only after the after event has accepted the approval.
            If CnnMain.TransBegined Then CnnMain.CommitTrans()
            ' The log line reads the class and item names after the commit. It sits inside the
            ' Try, so an error here also lands in the Catch below.
            EasyUser.WriteOperateLog("审批" & CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'") & "：" & CnnMain.GetSingleValue("Select FName from " & TableName & " Where FID=" & ItemID) & "，内码：" & ItemID, 0)
            Return True
        Catch ex As Exception
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            ' After the message, control falls out of the Try and the function returns the default
            ' False.
            MsgBox("审批失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function

    ''' <summary>
    ''' 删除（或禁用）表格中（选中的）基础资料项; returns how many were done. The permission is checked
    ''' once, and each item goes through BasicItemDelete without its own prompt.
    ''' </summary>
    Public Function BasicItemDelete(ByVal ItemClassID As String, ByVal LogicDelete As Boolean, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' The right is checked once for the whole batch: LogicDelete for disabling and Delete for
        ' physical removal. Each row call below passes False, False as its last two arguments.
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, IIf(LogicDelete, Operate1Enum.LogicDelete, Operate1Enum.Delete), False, True, 0) Then Exit Function
        ' The batch bookkeeping matches the restore overloads: BatchProcessing is True during the
        ' loop, and BatchProcessFirst is True only for the first row taken.
        BatchProcessing = True
        Dim Result As Integer, First As Boolean
        For J As Integer = 0 To Grid.Rows.Count - 1
            If Not OnlySelectedRow Or (OnlySelectedRow And Grid.Rows(J).Selected) Then
                If First Then
                    BatchProcessFirst = False
                Else
                    First = True
                    BatchProcessFirst = True
                End If
                ' Result counts the rows whose delete returned True; a failure stops the loop only
                ' when CancelBatchProcess is set.
                If BasicItemDelete(ItemClassID, CInt(Grid.Item(J, "FID")), LogicDelete, False, False) Then
                    Result += 1
                ElseIf CancelBatchProcess Then
                    Exit For
                End If
            End If
        Next
        BatchProcessing = False
        Return Result
    End Function

    ''' <summary>
    ''' 删除（或禁用）数据表（需有FID列）中的基础资料项; returns how many were done.
    ''' </summary>
    Public Function BasicItemDelete(ByVal ItemClassID As String, ByVal LogicDelete As Boolean, ByVal dt As DataTable) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' One permission check covers every row of the table.
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, IIf(LogicDelete, Operate1Enum.LogicDelete, Operate1Enum.Delete), False, True, 0) Then Exit Function
        BatchProcessing = True
        Dim Result As Integer
        For J As Integer = 0 To dt.Rows.Count - 1
            ' All rows are processed, so row 0 is the first.
            BatchProcessFirst = (J = 0)
            If BasicItemDelete(ItemClassID, CInt(dt.Rows(J)("FID")), LogicDelete, False, False) Then
                Result += 1
            ElseIf CancelBatchProcess Then
                Exit For
            End If
        Next
        BatchProcessing = False
        Return Result
    End Function
#End Region

#Region "基础资料的节点（组）"
    ''' <summary>
    ''' Whether the nodes of a class are its own records (a tree-style class) rather than groups of
    ''' t_ItemGroup.
    ''' </summary>
    Private Function NodesAreItems(ByVal ItemClassID As String) As Boolean
        ' FDataStyle 1 marks a class whose nodes are its own records. Val of an empty string is 0,
        ' so a missing class or a missing value counts as group-based.
        Return Val(CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'") & "") = 1
    End Function

    ''' <summary>
    ''' 新增一个节点（组）; returns the new node's ID, or 0 when nothing was added.
    ''' </summary>
    Public Function BasicNodeAdd(ByVal ItemClassID As String, ByVal ParentID As Integer) As Integer
        ' For such classes a new node is an ordinary item add under ParentID. The history and
        ' permission checks below apply only to t_ItemGroup groups.
        If NodesAreItems(ItemClassID) Then Return BasicItemAdd(ItemClassID, ParentID, Nothing, True, Nothing)
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' A denied Add right returns 0 before the dialog opens.
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Add, False, True, 0) Then Return 0
        Dim frm As New FrmBasicClassNodeEdit
        frm.FClassID = ItemClassID
        frm.FParentID = ParentID
        frm.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add
        ' A group code starts with its parent's code when the class builds codes from the parent.
        frm.CodeWithParent = Val(CnnMain.GetSingleValue("Select FCodeType from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'") & "") <> 0
        ' The class's FRecordViewProtect value is passed to the dialog as a number; Val turns a
        ' missing value into 0.
        frm.RecordViewProtect = Val(CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'") & "")
        EditItemID = 0
        ' The new ID is read from the form only after OK; on Cancel the result stays 0. A form
        ' shown with ShowDialog is not disposed when it closes, hence the explicit Dispose.
        If frm.ShowDialog() = DialogResult.OK Then BasicNodeAdd = frm.FItemID
        frm.Dispose()
    End Function

    ''' <summary>
    ''' 修改一个节点（组）; returns whether it was saved.
    ''' </summary>
    Public Function BasicNodeEdit(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        ' Tree-style classes are edited as records; group classes use the node dialog below.
        If NodesAreItems(ItemClassID) Then Return BasicItemEdit(ItemClassID, ItemID, Nothing, True, True)
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Edit, False, True, 0) Then Return False
        Dim frm As New FrmBasicClassNodeEdit
        frm.FClassID = ItemClassID
        frm.FItemID = ItemID
        frm.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Edit
        frm.CodeWithParent = Val(CnnMain.GetSingleValue("Select FCodeType from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'") & "") <> 0
        frm.RecordViewProtect = Val(CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'") & "")
        ' The result is True only when the dialog closes with OK.
        BasicNodeEdit = (frm.ShowDialog() = DialogResult.OK)
        frm.Dispose()
    End Function

    ''' <summary>
    ''' 删除一个节点（组）; a group that still has sub-groups or items is not deleted.
    ''' </summary>
    Public Function BasicNodeDelete(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal Prompt As Boolean = True) As Boolean
        ' For tree-style classes the node is a record. It is deleted physically, with LogicDelete
        ' False, through BasicItemDelete, and the caller's Prompt is passed on.
        If NodesAreItems(ItemClassID) Then Return BasicItemDelete(ItemClassID, ItemID, False, Prompt, True)
        If CnnAccount IsNot CnnMain Then
            ' Here the history message depends on Prompt, so a silent caller gets only the False
            ' result.
            If Prompt Then MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Delete, False, True, 0) Then Return False
        Dim dr As DataRow = CnnMain.GetSingleRow("Select FName,FSQLTableName From t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
        ' An unknown class returns False without a message.
        If dr Is Nothing Then Return False
        Dim GroupName As String = CnnMain.GetSingleValue("Select FName from t_ItemGroup Where FID=" & ItemID) & ""
        ' A group with sub-groups is refused before its items are counted. A group with no
        ' sub-groups but with three records whose FParentID is its ID is refused by the next
        ' check.
        If CnnMain.GetSingleValue("Select count(*) from t_ItemGroup Where FParentID=" & ItemID) > 0 Then
            If Prompt Then MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt8", "此组已附有下级组，无法删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        If CnnMain.GetSingleValue("Select count(*) from " & Trim(dr("FSQLTableName")) & " Where FParentID=" & ItemID) > 0 Then
            If Prompt Then MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt19", "此组中已有数据，无法删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        If Prompt Then
            ' DefaultButton2 makes No the default button, so pressing Enter keeps the group.
            If MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "确定删除组") & """" & GroupName & """？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Return False
        End If
        If Not CnnMain.TransBegined Then CnnMain.BeginTrans()
        Try
            ' The group row and the t_Item row with the same FID are removed together in one
            ' transaction.
            CnnMain.Execute("Delete From t_ItemGroup Where FID=" & ItemID)
            CnnMain.Execute("Delete From t_Item Where FID=" & ItemID)
        Catch ex As Exception
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            ' This error message is shown even when Prompt is False.
            MsgBox("删除组别数据错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End Try
        If CnnMain.TransBegined Then CnnMain.CommitTrans()
        ' The entry is logged only after the commit.
        EasyUser.WriteOperateLog("删除" & dr("FName") & "组：" & GroupName & "，内码：" & ItemID, 0)
        Return True
    End Function
#End Region

End Module
