' Disables and re-enables ("un-disables") bills that are identified by a template ID and a bill
' ID, either one at a time or in batches from a grid or a DataTable. Each entry point first stops
' when CnnAccount is not CnnMain and checks that the command is enabled for the template. It then
' builds a hidden BillManagerForm, loads the template read-only with its commands, fires the Load
' handler and moves the data window to each bill before calling the form-based overload. The
' form-based UnDisableBill checks the bill's state, a configured condition and auto-link rules. It
' runs before/after handlers around setting FDisabled to 0 inside a CnnAccount transaction, and it
' cascades to linked bills from t_bill_relsyn by calling the ID-based overload recursively. Batch
' overloads set the shared BatchProcessing flag while they run and return how many bills
' succeeded.
Imports System.Windows.Forms
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyReport
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports Easy.Win
Imports C1.Win.C1BarCode

Partial Module ModFunctionLibs


    ''' <summary>
    ''' Wraps the form-based DisableBill for a single bill by preparing a throwaway form, so the
    ''' caller needs only the template and the bill ID. It returns False without doing anything when
    ''' the account is historical or the command is not enabled.
    ''' </summary>
    Public Function DisableBill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, Optional ByVal AutoCommitTrans As Boolean = True, Optional ByVal chkSyn As Boolean = True, Optional ByRef PromptMsg As String = Nothing) As Boolean
        ' Data changes are allowed only when the active account connection is the main one;
        ' otherwise the function ends with its default result, False.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' PromptMsg is passed ByRef, so a reason for refusal can reach the caller even when Prompt
        ' is False.
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdDisable", Prompt, PromptMsg, 0) = False Then Exit Function
        Dim frmSplash As New frmSplash
        frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash.Show()
        frmSplash.Refresh()
        ' The form is never shown. It only supplies the data window, the command captions and the
        ' event hooks that the form-based overload reads.
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim Para As New EventHandler.LoadEventArgs
        Para._DataWindow = BillForm.DataWindow1
        Para._TemplateID = TemplateID
        ' The Load handler runs before the record move, so template-specific setup is in place
        ' when the bill is loaded.
        IEventHandler._Load(BillForm, Para)
        Para = Nothing
        BillForm.DataWindow1.MoveToRecord(BillID)
        ' Storing the result in the function name lets the form and the splash be disposed before
        ' the function returns.
        DisableBill = DisableBill(BillForm, Prompt, AutoCommitTrans, chkSyn, PromptMsg)
        BillForm.Dispose()
        BillForm = Nothing
        frmSplash.Dispose()
        frmSplash = Nothing
    End Function

    ''' <summary>
    ''' Batch disable over grid rows, covering only the selected rows or all rows. Returns the
    ''' number of bills whose disable succeeded, or 0 when the account or command check fails.
    ''' </summary>
    Public Function DisableBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdDisable", True, Nothing, 0) = False Then Exit Function
        Dim frmSplash As New frmSplash
        frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash.Show()
        frmSplash.Refresh()
        ' BatchProcessing is a shared flag that is set for the whole batch and cleared at the end.
        BatchProcessing = True
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim Para As New EventHandler.LoadEventArgs
        Para._DataWindow = BillForm.DataWindow1
        Para._TemplateID = TemplateID
        IEventHandler._Load(BillForm, Para)
        Para = Nothing

        Dim i As Integer, Count As Integer, sum1 As Integer
        ' Count is only the progress denominator. For example, 10 rows with 3 selected gives 3, so
        ' the label runs from (1/3) to (3/3).
        If OnlySelectedRow Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then Count = Count + 1
            Next
        Else
            Count = Grid.Rows.Count
        End If
        For i = 0 To Grid.Rows.Count - 1
            If OnlySelectedRow = False Or (OnlySelectedRow = True And Grid.Rows(i).Selected = True) Then
                ' Each row's FBillID repositions the one shared form, so a single template load
                ' serves every bill.
                BillForm.DataWindow1.MoveToRecord(Grid.Item(i, "FBillID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                ' Each bill runs with prompts off and with AutoCommitTrans and chkSyn on. A False
                ' result is simply not counted, and the loop continues.
                If DisableBill(BillForm, False, True, True, Nothing) Then DisableBill += 1
                sum1 = sum1 + 1
                ' sum1 counts processed rows rather than successes, so the progress reaches Count
                ' even when some bills fail.
                frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & BillForm.cmdDisable.Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & sum1 & "/" & Count & ")..."
                frmSplash.Refresh()
            End If
        Next
        BillForm.Dispose()
        BillForm = Nothing
        frmSplash.Dispose()
        frmSplash = Nothing
        BatchProcessing = False
    End Function


    ''' <summary>
    ''' Same batch as the grid overload, but over every row of a DataTable that must have an FBillID
    ''' column. Progress uses the row index, so the third row shows (3/N).
    ''' </summary>
    Public Function DisableBill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdDisable", True, Nothing, 0) = False Then Exit Function
        Dim frmSplash As New frmSplash
        frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash.Show()
        frmSplash.Refresh()
        BatchProcessing = True
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim Para As New EventHandler.LoadEventArgs
        Para._DataWindow = BillForm.DataWindow1
        Para._TemplateID = TemplateID
        IEventHandler._Load(BillForm, Para)
        Para = Nothing

        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            BillForm.DataWindow1.MoveToRecord(dt.Rows(i).Item("FBillID"))
            ' Only True results increase the returned count; failed bills are passed over silently
            ' because prompts are off.
            If DisableBill(BillForm, False, True, True, Nothing) Then DisableBill += 1
            frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & BillForm.cmdDisable.Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & i + 1 & "/" & dt.Rows.Count & ")..."
            frmSplash.Refresh()
        Next
        BillForm.Dispose()
        BillForm = Nothing
        frmSplash.Dispose()
        frmSplash = Nothing
        BatchProcessing = False
    End Function

    ''' <summary>
    ''' Re-enables the bill currently loaded in Form by setting FDisabled to 0. It returns True only
    ''' after the update, the after-handler and any cascade succeed. Every early exit returns the
    ''' default False, with the reason in PromptMsg where one is set.
    ''' </summary>
    Public Function UnDisableBill(ByVal Form As BillManagerForm, Optional ByVal Prompt As Boolean = True, Optional ByVal AutoCommitTrans As Boolean = True, Optional ByVal chkSyn As Boolean = True, Optional ByRef PromptMsg As String = Nothing) As Boolean
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' Templates without an FDisabled item skip this state check. A value of 0 means the bill
        ' is already enabled, so nothing is done.
        Dim FDisabled As Object = Form.DataWindow1.Item("FDisabled")
        If FDisabled IsNot Nothing AndAlso FDisabled.Value = 0 Then
            PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Module.ModFunctionLibs.Prompt2", "已经被") & Form.cmdUnDisable.Text & "！"
            If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' The command's Category is tab-separated. The field at position 3 is an expression
        ' evaluated against the data window, and the field at position 4 is the message used when
        ' that expression is false. An empty expression means there is no condition.
        If EasyFC.GetSubString(Form.cmdUnDisable.Category, vbTab, 3) <> "" AndAlso Not GetBaseItemExpressionValue(Form.DataWindow1, EasyFC.GetSubString(Form.cmdUnDisable.Category, vbTab, 3)) Then
            PromptMsg = EasyFC.GetSubString(Form.cmdUnDisable.Category, vbTab, 4)
            If Prompt Then
                If PromptMsg <> "" Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
            Exit Function
        End If

        '如果是单据反关闭动作，则需要判断是否存在自动关联关系，自动关联由于效率关系，不允许操作
        If chkSyn AndAlso CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FTagBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And FTagRelField<>'' And FTagNoFreeDisable=1 And FActive=1") > 0 Then
            ' Each rule here names this template as the target and has FTagNoFreeDisable set. If
            ' this bill's FTagRelField value is positive and a row in the source template's table
            ' carries that value in FSrcRelField under the source bill type, the action is
            ' refused. For example, an FTagRelField of 57 and a source row with FSrcRelField = 57
            ' block it. Cascaded calls pass chkSyn False and skip this check.
            Dim dt As DataTable = CnnMain.GetDataTable("Select a.FTagRelField,a.FSrcBillType,a.FSrcRelField,b.FUpdateTableName,b.FTemplateName from t_bill_relsyn a inner join t_m_form b on a.FSrcBillType=b.FTemplateID and b.FClass=0 where a.FTagBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And a.FTagRelField<>'' And a.FTagNoFreeDisable=1 And a.FActive=1 Order By a.FIndex")
            Dim TempView As DataRow
            For Each TempView In dt.Rows
                If Form.DataWindow1.BaseItemValue(TempView.Item("FTagRelField")) > 0 Then
                    If CnnMain.GetSingleValue("Select count(*) from " & TempView.Item("FUpdateTableName") & " Where " & TempView.Item("FSrcRelField") & "=" & Form.DataWindow1.BaseItemValue(TempView.Item("FTagRelField")) & " And FBillType='" & Replace(TempView.Item("FSrcBillType").ToString(), "'", "''") & "'") > 0 Then
                        If Prompt Then MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt6", "本操作是由") & "[" & TempView.Item("FTemplateName") & "]" & EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt7", "自动关联的，不能处理！"), MsgBoxStyle.Exclamation, "提示")
                        dt.Dispose()
                        dt = Nothing
                        Exit Function
                    End If
                End If
            Next
            dt.Dispose()
            dt = Nothing
        End If

        Dim Para As New EventHandler.CancelEventArgs
        Para._DataWindow = Form.DataWindow1
        Para._TemplateID = Form.DataWindow1.TemplateID
        Para._BillID = Form.DataWindow1.CurDataID

        ' A handler can veto the action by setting Cancel. This call has not started a transaction
        ' yet, so the rollback only affects one already open on CnnMain (the same connection as
        ' CnnAccount here), such as one left by an enclosing cascade call.
        IEventHandler._BeforeUnDisable(Form, Para)
        If Para.Cancel Then
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            Para = Nothing
            Exit Function
        End If
        Para = Nothing

        ' A transaction is begun only when none is open, so recursive calls from the cascade join
        ' the outermost call's transaction.
        If Not CnnAccount.TransBegined Then CnnAccount.BeginTrans()
        Try
            ' The update runs before the after-handler and inside the transaction, so the handler
            ' can still undo it by cancelling.
            CnnAccount.Execute("Update " & Form.DataWindow1.UpdateTableName & " Set FDisabled=0 Where FBillID=" & Form.DataWindow1.CurDataID)

            Para = New EventHandler.CancelEventArgs
            Para._DataWindow = Form.DataWindow1
            Para._TemplateID = Form.DataWindow1.TemplateID
            Para._BillID = Form.DataWindow1.CurDataID

            IEventHandler._AfterUnDisable(Form, Para)
            ' Cancelling after the update rolls back the whole shared transaction, including this
            ' update and any work done by enclosing calls.
            If Para.Cancel Then
                If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                Para = Nothing
                Exit Function
            End If
            '如果存在自动反关闭关联则在本单据关闭的同时反关闭关联单据
            If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FSrcBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And FSrcRelField<>'' And FTagAutoDisable=1 And FActive=1") > 0 Then
                ' FTagKeyField picks the lookup column on the target table. When the source link
                ' field is FBillID, targets are matched on their FTagRelField; otherwise the
                ' source field holds the target's FBillID. Example: FBillID 120 with an
                ' FTagRelField of FSrcID finds targets Where FSrcID=120, while a source field
                ' holding 88 finds the target Where FBillID=88.
                Dim dt As DataTable = CnnMain.GetDataTable("Select a.FSrcRelField,a.FTagBillType,FTagKeyField=case when a.FSrcRelField='FBillID' then a.FTagRelField else 'FBillID' end,b.FUpdateTable" _
                & "Name,a.FTagNoFreeDisable from t_bill_relsyn a Inner Join t_m_form b on a.FTagBillType=b.FTemplateID where a.FSrcBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And a.FTagAutoDisable=1 And a.FActive=1 Order By a.FIndex")
                Dim FlagSuccess As Boolean = True
                Dim TempView As DataRow
                For Each TempView In dt.Rows
                    ' One rule can match several target bills, and each of them is re-enabled in
                    ' turn.
                    Dim Tempdt As DataTable = CnnMain.GetDataTable("Select FBillID from " & TempView.Item("FUpdateTableName") & " Where " & TempView.Item("FTagKeyField") & "=" & Form.DataWindow1.BaseItemValue(TempView.Item("FSrcRelField")))
                    Dim TempView2 As DataRow
                    For Each TempView2 In Tempdt.Rows
                        ' Linked bills are run without prompts, without committing and without
                        ' the auto-link guard, so they join this transaction. A failure only
                        ' aborts the cascade when the rule has FTagNoFreeDisable set or when the
                        ' shared transaction has been rolled back; other failures are passed over.
                        If UnDisableBill(TempView.Item("FTagBillType"), TempView2.Item("FBillID"), False, False, False, PromptMsg) = False AndAlso (TempView.Item("FTagNoFreeDisable") OrElse Not CnnAccount.TransBegined) Then
                            FlagSuccess = False
                            Exit For
                        End If
                    Next
                    Tempdt.Dispose()
                    Tempdt = Nothing
                    ' FlagSuccess ends the outer rule loop as soon as the inner loop has broken
                    ' off.
                    If FlagSuccess = False Then Exit For
                Next
                dt.Dispose()
                dt = Nothing
                ' On failure the shared transaction is rolled back, and PromptMsg carries whatever
                ' reason the failing nested call set.
                If FlagSuccess = False Then
                    If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                    If PromptMsg <> "" AndAlso Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Return False
                End If
            End If

            ' The log entry is written before the commit. Nested calls reach this point with
            ' AutoCommitTrans False, so they log but leave the commit to the outermost call.
            EasyUser.WriteOperateLog(Form.cmdUnDisable.Text & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "成功", 0)
            If AutoCommitTrans AndAlso CnnAccount.TransBegined Then CnnAccount.CommitTrans()
            Para = Nothing
            ' The success message appears only for a caller that both prompts and commits.
            If Prompt AndAlso AutoCommitTrans Then MsgBox(Form.DataWindow1.TemplateName & Form.cmdUnDisable.Text & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt4", "成功") & "！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return True
        Catch ex As Exception
            ' Any exception rolls back the whole transaction, writes a failure log entry and
            ' returns False with the error text in PromptMsg.
            If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
            EasyUser.WriteOperateLog(Form.cmdUnDisable.Text & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "失败", 0)
            PromptMsg = Form.cmdUnDisable.Text & "失败，错误信息：" & ex.Message
            If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function


    ''' <summary>
    ''' Single-bill entry point that the cascade also uses. It loads the target template into its
    ''' own hidden form, moves to BillID and delegates to the form-based overload, passing Prompt,
    ''' AutoCommitTrans, chkSyn and PromptMsg through.
    ''' </summary>
    Public Function UnDisableBill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, Optional ByVal AutoCommitTrans As Boolean = True, Optional ByVal chkSyn As Boolean = True, Optional ByRef PromptMsg As String = Nothing) As Boolean
        If CnnAccount IsNot CnnMain Then
            ' Unlike the other entry points, this one shows the historical-account message only
            ' when Prompt is set, so cascaded calls fail silently here.
            If Prompt Then MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        ' With Prompt False, a refusal is reported only through PromptMsg.
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdUnDisable", Prompt, PromptMsg, 0) = False Then Exit Function
        Dim frmSplash As New frmSplash
        frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash.Show()
        frmSplash.Refresh()
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim Para As New EventHandler.LoadEventArgs
        Para._DataWindow = BillForm.DataWindow1
        Para._TemplateID = TemplateID
        IEventHandler._Load(BillForm, Para)
        Para = Nothing
        BillForm.DataWindow1.MoveToRecord(BillID)
        ' The nested result becomes this function's result, so a cascade sees False for a denied
        ' command or a failed update alike.
        UnDisableBill = UnDisableBill(BillForm, Prompt, AutoCommitTrans, chkSyn, PromptMsg)
        BillForm.Dispose()
        BillForm = Nothing
        frmSplash.Dispose()
        frmSplash = Nothing
    End Function

    ''' <summary>
    ''' Batch re-enable over grid rows, mirroring the grid version of DisableBill. Returns the count
    ''' of successful bills, or 0 if the first checks fail.
    ''' </summary>
    Public Function UnDisableBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdUnDisable", True, Nothing, 0) = False Then Exit Function
        Dim frmSplash As New frmSplash
        frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash.Show()
        frmSplash.Refresh()
        BatchProcessing = True
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim Para As New EventHandler.LoadEventArgs
        Para._DataWindow = BillForm.DataWindow1
        Para._TemplateID = TemplateID
        IEventHandler._Load(BillForm, Para)
        Para = Nothing

        Dim i As Integer, Count As Integer, sum1 As Integer
        If OnlySelectedRow Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then Count = Count + 1
            Next
        Else
            Count = Grid.Rows.Count
        End If
        ' Rows are visited in grid order. When OnlySelectedRow is True, unselected rows are
        ' skipped but still advance i.
        For i = 0 To Grid.Rows.Count - 1
            If OnlySelectedRow = False Or (OnlySelectedRow = True And Grid.Rows(i).Selected = True) Then
                BillForm.DataWindow1.MoveToRecord(Grid.Item(i, "FBillID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                ' Each row runs with prompts off, commits its own transaction and keeps the
                ' auto-link check on. A False result leaves the count unchanged.
                If UnDisableBill(BillForm, False, True, True, Nothing) Then UnDisableBill += 1
                sum1 = sum1 + 1
                frmSplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & BillForm.cmdUnDisable.Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & sum1 & "/" & Count & ")..."
                frmSplash.Refresh()
            End If
        Next
        BillForm.Dispose()
        BillForm = Nothing
        frmSplash.Dispose()
        frmSplash = Nothing
        ' Clearing the shared flag ends batch mode for any other code that reads BatchProcessing.
        BatchProcessing = False
    End Function


End Module
