' Reverses approval of basic-data items and adds, edits, disables or deletes assistant-data items,
' with batch wrappers that run a single-item operation over grid rows or DataTable rows and count
' how many succeed. Every entry point first refuses to change data when CnnAccount is not CnnMain,
' then asks EasyUser for permission for the class and operation. The reverse-approval and delete
' paths raise a cancellable before-event, change rows through CnnMain in a transaction, and raise
' a cancellable after-event that decides between commit and rollback; on success they write an
' operation log. Add and edit open FrmAssistantItemEdit and read the module value EditItemID after
' the dialog closes. The batch wrappers keep their state in the module fields BatchProcessing,
' BatchProcessFirst and CancelBatchProcess.
Imports System.Windows.Forms
Imports System.Drawing
Imports C1.Win.C1FlexGrid
Imports System.IO.Ports
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports C1.Win.C1Command
Imports System.Drawing.Imaging


Partial Module ModBase
    ''' <summary>
    ''' True only while a batch wrapper below is looping; each wrapper sets it before its loop and
    ''' clears it afterwards.
    ''' </summary>
    Public BatchProcessing As Boolean
    ''' <summary>
    ''' True only during the first item a batch wrapper processes, and False for every later item.
    ''' </summary>
    Public BatchProcessFirst As Boolean
    ''' <summary>
    ''' Read by every batch loop after an item fails; when True, the loop stops and returns the
    ''' count so far. Nothing in these methods assigns it.
    ''' </summary>
    Public CancelBatchProcess As Boolean

#Region "事件"

#Region "基础资料辅助资料自定义事件"

    ''' <summary>
    ''' Runs the per-item approval overload for each chosen grid row and returns how many rows
    ''' succeeded. An early exit returns 0, because the result defaults to 0.
    ''' </summary>
    Public Function BasicItemCheck(ByVal ItemClassID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        ' A history account is read-only, so nothing is processed when the open account connection
        ' is not the main one.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        ' Permission is checked once here for the whole batch, and the per-item call is then made
        ' with its flag set to False.
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Check, False, True, 0) Then
            Exit Function
        End If

        BatchProcessing = True

        Dim Result As Integer
        Dim First As Boolean
        ' With OnlySelectedRow False every row is taken; otherwise only selected rows are. For
        ' example, if only rows 2 and 4 are selected, row 2 runs with BatchProcessFirst True and
        ' row 4 with False.
        For J As Integer = 0 To Grid.Rows.Count - 1
            If Not OnlySelectedRow Or (OnlySelectedRow And Grid.Rows(J).Selected) Then
                ' First is tied to the first processed row, not to index 0, because unselected
                ' rows before it are skipped.
                If First Then
                    BatchProcessFirst = False
                Else
                    First = True
                    BatchProcessFirst = True
                End If

                ' A failed item stops the loop only when CancelBatchProcess is set; otherwise the
                ' loop moves on to the next row.
                If BasicItemCheck(ItemClassID, CInt(Grid.Item(J, "FID")), False) Then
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
    ''' Same as the grid overload but for every row of dt, reading each item id from the "FID"
    ''' column. An empty table returns 0.
    ''' </summary>
    Public Function BasicItemCheck(ByVal ItemClassID As String, ByVal dt As DataTable) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Check, False, True, 0) Then
            Exit Function
        End If

        BatchProcessing = True

        Dim Result As Integer
        For J As Integer = 0 To dt.Rows.Count - 1
            ' Every row is processed here, so the first item is simply index 0.
            If J = 0 Then
                BatchProcessFirst = True
            Else
                BatchProcessFirst = False
            End If

            If BasicItemCheck(ItemClassID, dt.Rows(J)("FID"), False) Then
                Result += 1
            ElseIf CancelBatchProcess Then
                Exit For
            End If
        Next

        BatchProcessing = False

        Return Result
    End Function

    ''' <summary>
    ''' 基础资料反审批
    ''' </summary>
    ''' <param name="ItemClassID"></param>
    ''' <returns></returns>
    Public Function BasicItemUnCheck(ByVal ItemClassID As String, ByVal ItemID As Integer) As Boolean
        ' An early Exit Function returns False.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        Dim TableName As String
        ' The class's own data table name comes from t_ItemClass; an empty name ends the method
        ' with False before anything is changed.
        TableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
        If TableName = "" Then Exit Function
        ' Reversing approval is allowed only for classes whose FCheckActive flag is set.
        Dim ExistActive As Boolean = CnnMain.GetSingleValue("Select FCheckActive from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
        If Not ExistActive Then
            MsgBox("指定基础资料没有启用审批功能，操作失败！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If


        ' Permission is checked after the class checks, so the permission prompt appears only for
        ' a valid class that uses approval.
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.UnCheck, False, True, 0) Then
            Exit Function
        End If

        '激发审批前事件
        Dim Args As New EventHandler.BasicCheckEventArgs
        Args._ItemClassID = ItemClassID
        Args._ItemID = ItemID
        ' A handler can veto the operation by setting Cancel; nothing has been written yet at that
        ' point.
        IEventHandler._BasicBeforeUnCheck(Args)
        If Args.Cancel Then
            Args = Nothing
            Exit Function
        End If

        ' A transaction is begun only if none is open. The commit or rollback below acts on
        ' whatever transaction is open on CnnMain, including one a caller began.
        If Not CnnMain.TransBegined Then
            CnnMain.BeginTrans()
        End If
        Try
            ' The shared item table and the class table are both cleared, so their FCheck values
            ' stay in step.
            CnnMain.Execute("Update t_Item set FCheck=0 Where FID=" & ItemID)
            ' FChecker and FCheckDate are cleared only if t_ItemPropDesc defines those columns for
            ' the class. For example, a class that defines only FChecker gives "Update T set
            ' FCheck=0,FChecker='' Where FID=5".
            CnnMain.Execute("Update " & TableName & " set FCheck=0" & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "' And FSQLColumnName='FChecker'") > 0, ",FChecker=''", "") & IIf(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "' And FSQLColumnName='FCheckDate'") > 0, ",FCheckDate=null", "") & " Where FID=" & ItemID)
            ' The after-event runs inside the open transaction, so a handler that sets Cancel
            ' rolls back both updates.
            IEventHandler._BasicAfterUnCheck(Args)
            If Args.Cancel Then
                If CnnMain.TransBegined Then
                    CnnMain.RollbackTrans()
                End If
                Args = Nothing
                Exit Function
            Else
                If CnnMain.TransBegined Then
                    CnnMain.CommitTrans()
                End If
                Args = Nothing
                ' The log entry is written after the commit and looks up the class name and item
                ' name again to describe the change.
                EasyUser.WriteOperateLog("反审批" & CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'") & "：" & CnnMain.GetSingleValue("Select FName from " & TableName & " Where FID=" & ItemID) & "，内码：" & ItemID, 0)
                Return True
            End If
        Catch ex As Exception
            If CnnMain.TransBegined Then
                CnnMain.RollbackTrans()
            End If
            Args = Nothing
            MsgBox("反审批失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Grid version of the batch reverse approval; row selection and the BatchProcessFirst rules
    ''' are the same as in the batch approval above.
    ''' </summary>
    Public Function BasicItemUnCheck(ByVal ItemClassID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.UnCheck, False, True, 0) Then
            Exit Function
        End If

        BatchProcessing = True

        Dim Result As Integer
        Dim First As Boolean
        For J As Integer = 0 To Grid.Rows.Count - 1
            If Not OnlySelectedRow Or (OnlySelectedRow And Grid.Rows(J).Selected) Then
                If First Then
                    BatchProcessFirst = False
                Else
                    First = True
                    BatchProcessFirst = True
                End If

                ' The single-item reverse approval repeats the history-account, class and
                ' permission checks for each row, so a refusal can prompt again for every item.
                If BasicItemUnCheck(ItemClassID, CInt(Grid.Item(J, "FID"))) Then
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
    ''' Reverses approval of every row in dt by its "FID" value and returns the success count; an
    ''' empty table returns 0.
    ''' </summary>
    Public Function BasicItemUnCheck(ByVal ItemClassID As String, ByVal dt As DataTable) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.UnCheck, False, True, 0) Then
            Exit Function
        End If

        BatchProcessing = True

        Dim Result As Integer
        For J As Integer = 0 To dt.Rows.Count - 1
            If J = 0 Then
                BatchProcessFirst = True
            Else
                BatchProcessFirst = False
            End If

            If BasicItemUnCheck(ItemClassID, dt.Rows(J)("FID")) Then
                Result += 1
            ElseIf CancelBatchProcess Then
                Exit For
            End If
        Next

        BatchProcessing = False

        Return Result
    End Function

    ''' <summary>
    ''' 新增辅助资料
    ''' </summary>
    ''' <param name="TypeID"></param>
    ''' <returns>返回新增的辅助资料ID,0表示新增失败</returns>
    ''' <remarks></remarks>
    Public Function AssistantItemAdd(ByVal TypeID As String) As Integer
        ' EditItemID is cleared first so the value read after the dialog closes cannot be left
        ' over from an earlier add or edit.
        EditItemID = 0
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' Early exits return 0, which callers take as "nothing added".
        If Not EasyUser.CheckEnabledAssistantClass(TypeID, Operate1Enum.Add, True, 0) Then Exit Function
        '激发基础资料新增前事件
        Dim Args As New EventHandler.AssistantBeforeAddEventArgs
        Args.TypeID = TypeID
        ' A handler can stop the add before the dialog opens by setting Cancel.
        IEventHandler._AssistantBeforeAdd(Args)
        If Args.Cancel Then
            Args = Nothing
            Exit Function
        End If
        Args = Nothing
        Dim Frm As New FrmAssistantItemEdit
        With Frm
            .FTypeID = TypeID
            .EditMode = DBKeyAddOrEdit.Add
            .ShowDialog()
        End With
        ' The new id is whatever the dialog left in EditItemID; 0 means nothing was saved.
        AssistantItemAdd = EditItemID
        Frm.Dispose()
        Frm = Nothing
    End Function

    ''' <summary>
    ''' 修改辅助资料
    ''' </summary>
    ''' <param name="ItemID">要修改的辅助资料内码</param>
    ''' <returns>返回修改成功或者失败，True/False</returns>
    ''' <remarks></remarks>
    Public Function AssistantItemEdit(ByVal ItemID As Integer) As Boolean
        EditItemID = 0
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' The assistant type is taken from the item's own row in t_submessage, so permission is
        ' checked against the item's real type.
        Dim TypeID As String = CnnMain.GetSingleValue("Select FTypeID from t_submessage Where FID=" & ItemID)
        If Not EasyUser.CheckEnabledAssistantClass(TypeID, Operate1Enum.Edit, True, 0) Then Exit Function
        '激发基础资料修改前事件
        Dim Args As New EventHandler.AssistantBeforeEditEventArgs
        Args.TypeID = TypeID
        Args.ItemID = ItemID
        IEventHandler._AssistantBeforeEdit(Args)
        If Args.Cancel Then
            Args = Nothing
            Exit Function
        End If
        Args = Nothing
        Dim Frm As New FrmAssistantItemEdit
        With Frm
            .FTypeID = TypeID
            .FItemID = ItemID
            .EditMode = DBKeyAddOrEdit.Edit
            .ShowDialog()
        End With
        Frm.Dispose()
        Frm = Nothing
        ' Success is judged only by EditItemID being positive after the dialog closes, which is
        ' why it is reset on entry.
        If EditItemID > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 删除或者禁用辅助资料
    ''' </summary>
    ''' <param name="ItemID">要删除或者禁用的辅助资料内码</param>
    ''' <param name="LogicDelete">True=禁用，False=删除</param>
    ''' <param name="Prompt">是否提示</param>
    ''' <returns>返回删除成功或者失败，True/False</returns>
    ''' <remarks></remarks>
    Public Function AssistantItemDelete(ByVal ItemID As Integer, Optional ByVal LogicDelete As Boolean = False, Optional ByVal Prompt As Boolean = True) As Boolean
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' Type and names are read before any change, so the log can still name the item after its
        ' row has been deleted.
        Dim TypeID As String = CnnMain.GetSingleValue("Select FTypeID from t_submessage Where FID=" & ItemID)
        Dim TypeName As String = CnnMain.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & Replace(TypeID, "'", "''") & "'")
        Dim ItemName As String = CnnMain.GetSingleValue("Select FName from t_submessage Where FID=" & ItemID)
        ' LogicDelete chooses which operation's permission is checked, so disable and delete can
        ' be granted separately.
        If Not EasyUser.CheckEnabledAssistantClass(TypeID, IIf(LogicDelete, Operate1Enum.LogicDelete, Operate1Enum.Delete), Prompt, 0) Then
            Exit Function
        End If
        Try
            If LogicDelete Then
                '逻辑删除
                '激发基础资料禁用前事件
                Dim Args As New EventHandler.AssistantDeleteEventArgs
                Args.TypeID = TypeID
                Args.ItemID = ItemID
                Args.LogicDelete = True
                IEventHandler._AssistantBeforeDelete(Args)
                ' A cancel at this point rolls back any transaction that is already open on
                ' CnnMain, even though this method has not begun one yet.
                If Args.Cancel Then
                    If CnnMain.TransBegined Then
                        CnnMain.RollbackTrans()
                    End If
                    Args = Nothing
                    Exit Function
                End If
                If Not CnnMain.TransBegined Then
                    CnnMain.BeginTrans()
                End If
                ' Disabling keeps the row and only sets FDisabled=1, so rows that refer to it
                ' remain valid.
                CnnMain.Execute("Update t_SubMessage Set FDisabled=1 Where FID=" & ItemID)
                Args.TypeID = TypeID
                Args.ItemID = ItemID
                Args.LogicDelete = True
                IEventHandler._AssistantAfterDelete(Args)
                ' Cancelling in the after-event rolls back the FDisabled update.
                If Args.Cancel Then
                    If CnnMain.TransBegined Then
                        CnnMain.RollbackTrans()
                    End If
                    Args = Nothing
                    Exit Function
                Else
                    If CnnMain.TransBegined Then
                        CnnMain.CommitTrans()
                    End If
                    Args = Nothing
                    EasyUser.WriteOperateLog("禁用辅助资料" & TypeName & "：" & ItemName & "，内码：" & ItemID, 0)
                    Return True
                End If
            Else
                '删除
                Dim Args As New EventHandler.AssistantDeleteEventArgs
                Args.TypeID = TypeID
                Args.ItemID = ItemID
                Args.LogicDelete = False
                IEventHandler._AssistantBeforeDelete(Args)
                If Args.Cancel Then
                    If CnnMain.TransBegined Then
                        CnnMain.RollbackTrans()
                    End If
                    Args = Nothing
                    Exit Function
                End If
                ' A physical delete goes ahead only if AllowDelete passes for t_SubMessage; when
                ' it does not, the method returns False and shows nothing itself beyond what
                ' AllowDelete does with Prompt.
                If AllowDelete("t_SubMessage", ItemID, Prompt) Then
                    If Not CnnMain.TransBegined Then
                        CnnMain.BeginTrans()
                    End If
                    CnnMain.Execute("Delete From t_SubMessage Where FID=" & ItemID)
                    Args.TypeID = TypeID
                    Args.ItemID = ItemID
                    Args.LogicDelete = False
                    ' The after-event runs with the delete still uncommitted, so Cancel restores
                    ' the row.
                    IEventHandler._AssistantAfterDelete(Args)
                    If Args.Cancel Then
                        If CnnMain.TransBegined Then
                            CnnMain.RollbackTrans()
                        End If
                        Args = Nothing
                        Exit Function
                    Else
                        If CnnMain.TransBegined Then
                            CnnMain.CommitTrans()
                        End If
                        Args = Nothing
                        EasyUser.WriteOperateLog("删除辅助资料" & TypeName & "：" & ItemName & "，内码：" & ItemID, 0)
                        Return True
                    End If
                Else
                    Args = Nothing
                End If
            End If
        Catch ex As Exception
            If CnnMain.TransBegined Then
                CnnMain.RollbackTrans()
            End If
            MsgBox("禁用或删除数据失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function

    ''' <summary>
    ''' TypeID is used only for the one upfront permission check. Each row's own type is looked up
    ''' again inside the single-item delete.
    ''' </summary>
    Public Function AssistantItemDelete(ByVal TypeID As String, ByVal LogicDelete As Boolean, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' Permission is checked once, with a prompt, for the whole batch.
        If Not EasyUser.CheckEnabledAssistantClass(TypeID, IIf(LogicDelete, Operate1Enum.LogicDelete, Operate1Enum.Delete), True, 0) Then
            Exit Function
        End If

        BatchProcessing = True

        Dim Result As Integer
        Dim First As Boolean
        For J As Integer = 0 To Grid.Rows.Count - 1
            If Not OnlySelectedRow Or (OnlySelectedRow And Grid.Rows(J).Selected) Then
                If First Then
                    BatchProcessFirst = False
                Else
                    First = True
                    BatchProcessFirst = True
                End If

                ' Prompt is passed as False, so a per-item permission refusal or AllowDelete
                ' refusal fails silently and the item is not counted.
                If AssistantItemDelete(Grid.Item(J, "FID"), LogicDelete, False) Then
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
    ''' Disables or deletes every row of dt by its "FID" value and returns the count that succeeded;
    ''' CancelBatchProcess can stop the loop after a failure.
    ''' </summary>
    Public Function AssistantItemDelete(ByVal TypeID As String, ByVal LogicDelete As Boolean, ByVal dt As DataTable) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If Not EasyUser.CheckEnabledAssistantClass(TypeID, IIf(LogicDelete, Operate1Enum.LogicDelete, Operate1Enum.Delete), True, 0) Then
            Exit Function
        End If

        BatchProcessing = True

        Dim Result As Integer
        For J As Integer = 0 To dt.Rows.Count - 1
            If J = 0 Then
                BatchProcessFirst = True
            Else
                BatchProcessFirst = False
            End If

            ' As in the grid version, each item runs without prompts and its own type is looked up
            ' again from t_submessage.
            If AssistantItemDelete(dt.Rows(J)("FID"), LogicDelete, False) Then
                Result += 1
            ElseIf CancelBatchProcess Then
                Exit For
            End If
        Next

        BatchProcessing = False

        Return Result
    End Function


#End Region

#End Region

End Module
