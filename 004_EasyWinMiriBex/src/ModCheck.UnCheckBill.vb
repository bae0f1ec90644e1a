Partial Friend Module ModCheck

#Region " UnCheckBill "

    Public Function UnCheckBill(ByVal Form As BillManagerForm, ByVal Level As Integer, Optional ByVal Prompt As Boolean = True, Optional ByVal CheckEnabled As Boolean = True, Optional ByVal AutoCommitTrans As Boolean = True, Optional ByVal chkSyn As Boolean = True, Optional ByRef PromptMsg As String = Nothing) As Boolean
        ' Compares connection references: when the open account connection is not the main one,
        ' the data is historical and read-only. Leaving without assigning a result returns False.
        If CnnAccount IsNot CnnMain Then
            If Prompt Then
                MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
            Exit Function
        End If
        If CheckEnabled Then
            ' The command key carries the level number, so Level 2 checks permission for
            ' "cmdUnCheck2".
            If EasyUser.CheckEnabledBillCommand(Form.DataWindow1.TemplateID, "cmdUnCheck" & Level, Prompt, PromptMsg, 0) = False Then
                Exit Function
            End If
        End If
        Dim cmd As C1.Win.C1Command.C1Command = C1Command(Form, "cmdUnCheck" & Level)
        Dim FAutoCheckNext As Boolean, FAutoFinalCheck As Boolean, FAutoCheckNextCondition As String, ssql As String, FCheckCommentSupport As Boolean
        ' Loads this template's settings for this level. If no row exists, every flag stays False
        ' and the auto-cascade branches below are skipped.
        Dim RowCheck As DataRow = CnnMain.GetSingleRow("Select * from t_m_chkexpand Where FTemplateID='" & Form.TemplateID & "' And FLevel=" & Level)
        If RowCheck IsNot Nothing Then
            FAutoCheckNext = RowCheck("FAutoCheckNext")
            FAutoFinalCheck = RowCheck("FAutoFinalCheck")
            FAutoCheckNextCondition = RowCheck("FAutoCheckNextCondition")
            Dim FReturnSupport As Boolean = RowCheck("FReturnSupport")
            FCheckCommentSupport = RowCheck("FCheckCommentSupport")
            ' The values have been copied into locals, so the one-row table behind RowCheck can be
            ' released.
            RowCheck.Table.Dispose()
            RowCheck = Nothing
        End If
        Dim FBackCheck As Boolean
        ' FBackCheck ends up True only when cascading is enabled and this bill, seen through the
        ' form's source query plus any extra condition, has the next level already checked. For
        ' example, Level 1 tests FCheck2=1, and then level 2 is unchecked first at the recursive
        ' call below.
        If FAutoCheckNext = True Then
            ssql = "Select count(*) from (" & Form.DataWindow1.SourceString & " Where " & Form.DataWindow1.UpdateTableName & ".FBillID=" & Form.DataWindow1.CurDataID & " And " & Form.DataWindow1.UpdateTableName & ".FCheck" & Level + 1 & "=1" & IIf(FAutoCheckNextCondition <> "", " And " & EasyWhere.SetSysPara(FAutoCheckNextCondition), "") & ") a"
            If CnnMain.GetSingleValue(ssql) > 0 Then
                FBackCheck = FAutoCheckNext
            Else
                FBackCheck = False
            End If
        Else
            FBackCheck = False
        End If
        Dim FAutoFinalCheckKey As Boolean
        ' FAutoFinalCheckKey asks for the overall FCheck flag to be cleared too. It is not needed
        ' when this level is itself the final-check level, because the update already clears
        ' FCheck in that case.
        If FAutoFinalCheck Then
            ssql = "Select count(*) from (" & Form.DataWindow1.SourceString & " Where " & Form.DataWindow1.UpdateTableName & ".FBillID=" & Form.DataWindow1.CurDataID & IIf(FAutoCheckNextCondition <> "", " And " & EasyWhere.SetSysPara(FAutoCheckNextCondition), "") & ") a"
            If CnnMain.GetSingleValue(ssql) > 0 Then
                If FAutoFinalCheck AndAlso Form.DataWindow1.FinalCheckLevel <> Level Then
                    FAutoFinalCheckKey = True
                Else
                    FAutoFinalCheckKey = False
                End If
            Else
                FAutoFinalCheckKey = False
            End If
        Else
            FAutoFinalCheckKey = False
        End If
        ' The third tab-separated field of the command's Category may hold a custom permission
        ' expression. When it is empty, the default state checks apply instead.
        If EasyFC.GetSubString(cmd.Category, vbTab, 3) = "" Then
            Dim FCheck As Object = Form.DataWindow1.Item("FCheck" & Level)
            ' A stored value of 0 means this level was never checked, so there is nothing to
            ' reverse.
            If FCheck IsNot Nothing AndAlso FCheck.Value = 0 Then
                PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt2", "已经") & cmd.Text & "！"
                If Prompt Then
                    MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
                Exit Function
            End If
            ' Without a cascade, a later level that is active (UserData True) and already checked
            ' blocks unchecking this one. This keeps levels from being cleared out of order.
            If Not FBackCheck Then
                Dim cmd1 As C1.Win.C1Command.C1Command = C1Command(Form, "cmdCheck" & (Level + 1))
                If Not cmd1 Is Nothing Then
                    If cmd1.UserData = True Then
                        FCheck = Form.DataWindow1.Item("FCheck" & Level + 1)
                        If FCheck IsNot Nothing AndAlso FCheck.Value = 1 Then
                            PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt2", "已经") & cmd1.Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt3", "不能") & cmd.Text & "！"
                            If Prompt Then
                                MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            End If
                            Exit Function
                        End If
                    End If
                End If
            End If
        Else
            ' The custom expression must evaluate True. On refusal, the fourth Category field is
            ' used as the message, and an empty one fails silently.
            If Not GetBaseItemExpressionValue(Form.DataWindow1, EasyFC.GetSubString(cmd.Category, vbTab, 3)) Then
                PromptMsg = EasyFC.GetSubString(cmd.Category, vbTab, 4)
                If Prompt Then
                    If PromptMsg <> "" Then
                        MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                End If
                Exit Function
            End If
        End If
        If EasyUser.IsDataLocked(Form.DataWindow1.UpdateTableName, Form.DataWindow1.CurDataID, Prompt, , , PromptMsg) Then Exit Function
        Dim dt As DataTable
        ' This only applies when this template is the target of a sync rule for this level marked
        ' no-free-check. If the bill's relation value (above 0) matches a source bill of the
        ' rule's type, the bill was created automatically and may only be unchecked from its
        ' source.
        If chkSyn Then
            If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FTagBillType='" & Form.DataWindow1.TemplateID & "' And FTagRelField<>'' And FTagCheckLevel=" & Level & " And FTagNoFreeCheck=1 And FActive=1") > 0 Then
                dt = CnnMain.GetDataTable("Select a.FTagRelField,a.FSrcBillType,a.FSrcRelField,b.FUpdateTableName,b.FTemplateName from t_bill_relsyn a inner join t_m_form b on a.FSrcBillType=b.FTemplateID and b.FClass=0 where a.FTagBillType='" & Form.DataWindow1.TemplateID & "' And a.FTagRelField<>'' And a.FTagCheckLevel=" & Level & " And a.FTagNoFreeCheck=1 And a.FActive=1 Order By a.FIndex")
                For Each rw As DataRow In dt.Rows
                    Dim FTagRelValue As Integer = Form.DataWindow1.BaseItemValue(rw("FTagRelField"))
                    If FTagRelValue > 0 Then
                        If CnnMain.GetSingleValue("Select count(*) from " & rw("FUpdateTableName") & " Where " & rw("FSrcRelField") & "=" & FTagRelValue & " And FBillType='" & rw("FSrcBillType") & "'") > 0 Then
                            PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt6", "本操作是由") & "[" & rw("FTemplateName") & "]" & EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt7", "自动关联的，不能处理！")
                            If Prompt Then
                                MsgBox(PromptMsg, MsgBoxStyle.Exclamation, "提示")
                            End If
                            ' The table is disposed on both the early exit and the normal path.
                            dt.Dispose()
                            dt = Nothing
                            Exit Function
                        End If
                    End If
                Next
                dt.Dispose()
                dt = Nothing
            End If
        End If
        Dim BeforeUnCheck As New EventHandler.BeforeUnCheckEventArgs
        BeforeUnCheck._DataWindow = Form.DataWindow1
        BeforeUnCheck._TemplateID = Form.DataWindow1.TemplateID
        BeforeUnCheck._BillID = Form.DataWindow1.CurDataID
        ' The handler can veto through Cancel. Any transaction a caller has already opened is
        ' rolled back, and the function returns False.
        IEventHandler._BeforeUnCheck(Form, Level, BeforeUnCheck)
        If BeforeUnCheck.Cancel Then
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            BeforeUnCheck = Nothing
            Exit Function
        End If
        ' Collects bill types that should not count as blocking references: targets this template
        ' syncs at this level, plus, when chkSyn is False, the sources that sync into this
        ' template at this level or below. The Union keeps the first column name, FTagBillType.
        ssql = "Select FTagBillType from t_bill_relsyn where FSrcBillType='" & Form.DataWindow1.TemplateID & "' And FSrcCheckLevel=" & Level & " And FActive=1"
        If Not chkSyn Then ssql &= " Union All Select FSrcBillType from t_bill_relsyn where FTagBillType='" & Form.DataWindow1.TemplateID & "' And FTagCheckLevel<=" & Level & " And FActive=1"
        dt = CnnMain.GetDataTable(ssql)
        If dt.Rows.Count > 0 Then
            ' An empty bill type in the first row turns off the automatic reference check entirely
            ' instead of building an exclusion list.
            If dt.Rows(0)("FTagBillType") = "" Then
                BeforeUnCheck.ManualCheckRelationData = True
            Else
                Dim lst(dt.Rows.Count - 1) As String
                For i As Integer = 0 To dt.Rows.Count - 1
                    lst(i) = dt.Rows(i)("FTagBillType")
                Next
                BeforeUnCheck.ExcludeBillType = lst
            End If
        End If
        dt.Dispose()
        dt = Nothing
        If BeforeUnCheck.ManualCheckRelationData = False Then
            Dim TemplateName As String
            ' Refuses when another bill, outside the excluded types, still references this one.
            ' TemplateName receives the referencing template for the message.
            If IsHaveRelationBill(Form.DataWindow1.TemplateID, Form.DataWindow1.CurDataID, , TemplateName, , BeforeUnCheck.ExcludeBillType) Then
                BeforeUnCheck = Nothing
                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                PromptMsg = EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt5", "本单据被") & "[" & TemplateName & "]" & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt6", "关联，不能进行") & cmd.Text & "！"
                If Prompt Then
                    MsgBox(PromptMsg, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
                Exit Function
            End If
        End If
        BeforeUnCheck = Nothing
        ' A transaction is started only if none is open, so recursive and linked calls run inside
        ' the caller's transaction.
        If CnnMain.TransBegined = False Then
            CnnMain.BeginTrans()
        End If
        Try
            ' For Level 2 this builds "Update <table> Set
            ' FCheck2=0,FChecker2='',FCheckDate2=null". Further assignments are appended before
            ' the Where clause is added at execution.
            ssql = "Update " & Form.DataWindow1.UpdateTableName & " Set FCheck" & Level & "=0,FChecker" & Level & "='',FCheckDate" & Level & "=null"
            If Form.DataWindow1.FinalCheckLevel = Level Then
                ssql &= ",FCheck=0"
            End If
            If Form.DataWindow1.ClosedChkLevel = Level Then
                ssql &= ",FClosed=0"
            End If
            If FCheckCommentSupport Then
                ssql &= ",FCheckComment" & Level & "=''"
            End If
            If FBackCheck Then
                ' The next level is unchecked first, with permission checks and commit turned off,
                ' so it stays inside this transaction. It may cascade further by its own settings.
                ' A failure there aborts this level too.
                If Not UnCheckBill(Form, Level + 1, Prompt, False, False, chkSyn) Then
                    If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                    Exit Function
                End If
                ' The next level's comment column is cleared in this same statement only when that
                ' level supports comments.
                If CnnMain.GetSingleValue("Select FCheckCommentSupport from t_m_chkexpand Where FTemplateID='" & Form.TemplateID & "' And FLevel=" & Level + 1) Then
                    ssql &= ",FCheckComment" & Level + 1 & "=''"
                End If
            End If
            If FAutoFinalCheckKey Then
                ssql &= ",FCheck=0"
            End If
            ' The accumulated assignments are applied to the current bill only.
            CnnMain.Execute(ssql & " Where FBillID=" & Form.DataWindow1.CurDataID)
            ' Handles rules where this template, at this level, auto-checked target bills. Those
            ' targets must now be unchecked as well.
            If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FSrcBillType='" & Form.DataWindow1.TemplateID & "' And FSrcRelField<>'' And FSrcCheckLevel=" & Level & " And FTagAutoCheck=1 And FActive=1") > 0 Then
                dt = CnnMain.GetDataTable("Select a.FSrcRelField,a.FTagBillType,FTagKeyField=case when a.FSrcRelField='FBillID' then a.FTagRelField else 'FBillID' end,b.FUpdateTableName,a.FTagCheckLevel,a.FTagNoFreeCheck from t_bill_relsyn a Inner Join t_m_form b on a.FTagBillType=b.FTemplateID where a.FSrcBillType='" & Form.DataWindow1.TemplateID & "' And FSrcRelField<>'' And a.FSrcCheckLevel=" & Level & " And a.FTagAutoCheck=1 And a.FActive=1 Order By a.FIndex")
                Dim IsOk As Boolean = True
                For Each row As DataRow In dt.Rows
                    ' The target key depends on the rule. If the source field is FBillID, targets
                    ' are matched on their FTagRelField; otherwise the target's FBillID must equal
                    ' the source field's value. For example, FSrcRelField='FBillID' with
                    ' FTagRelField='FSrcID' selects the target rows whose FSrcID equals this
                    ' bill's ID.
                    Dim dt2 As DataTable = CnnMain.GetDataTable("Select FBillID from " & row("FUpdateTableName") & " Where " & row("FTagKeyField") & "=" & Form.DataWindow1.BaseItemValue(row("FSrcRelField")))
                    For Each row2 As DataRow In dt2.Rows
                        If Not UnCheckBill(row("FTagBillType"), row("FTagCheckLevel"), row2("FBillID"), False, False, False, PromptMsg) Then
                            ' A failed target matters only when its rule is no-free-check. Other
                            ' failures are ignored, and the loop continues.
                            If row("FTagNoFreeCheck") Then
                                IsOk = False
                                Exit For
                            End If
                        End If
                    Next
                    dt2.Dispose()
                    dt2 = Nothing
                    ' Exit For leaves only the inner loop, so the outer loop needs its own exit
                    ' once a blocking failure is seen.
                    If Not IsOk Then
                        Exit For
                    End If
                Next
                dt.Dispose()
                dt = Nothing
                If Not IsOk Then
                    ' Everything done so far, including cascaded levels and other targets, is
                    ' rolled back. The message comes from the failing nested call.
                    If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                    If PromptMsg <> "" Then
                        If Prompt Then
                            MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End If
                    End If
                    UnCheckBill = False
                    Exit Function
                End If
            End If
            Dim AfterUnCheck As New EventHandler.CancelEventArgs
            AfterUnCheck._DataWindow = Form.DataWindow1
            AfterUnCheck._TemplateID = Form.DataWindow1.TemplateID
            AfterUnCheck._BillID = Form.DataWindow1.CurDataID
            ' A cancel from the after-uncheck handler rolls back the update that has already
            ' executed. The function then returns False without a message.
            IEventHandler._AfterUnCheck(Form, Level, AfterUnCheck)
            If AfterUnCheck.Cancel = False Then
                EasyUser.WriteOperateLog(cmd.Text & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "成功", 0)
                ' Only the call that owns the transaction commits. Nested calls pass False here
                ' and leave the commit to their caller.
                If AutoCommitTrans Then
                    If CnnMain.TransBegined Then
                        CnnMain.CommitTrans()
                    End If
                End If
                AfterUnCheck = Nothing
                ' The success box appears only for an interactive top-level call. It shows when
                ' FCommandPrompt is missing (Nothing) or true for this level.
                If Prompt Then
                    If CheckEnabled Then
                        If AutoCommitTrans Then
                            Dim FCommandPrompt As Object = CnnMain.GetSingleValue("Select FCommandPrompt from t_m_chkexpand Where FTemplateID='" & Form.DataWindow1.TemplateID & "' And FLevel=" & Level)
                            If FCommandPrompt Is Nothing OrElse CBool(FCommandPrompt) = True Then
                                MsgBox(Form.DataWindow1.TemplateName & cmd.Text & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt4", "成功") & "！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            End If
                        End If
                    End If
                End If
                UnCheckBill = True
            Else
                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                AfterUnCheck = Nothing
            End If
        Catch ex As Exception
            ' Any exception rolls back the whole transaction and is logged as a failed operation.
            ' Its text is returned through PromptMsg, and the result stays False.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            EasyUser.WriteOperateLog(cmd.Text & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "失败", 0)
            PromptMsg = cmd.Text & "失败，错误信息：" & ex.Message
            If Prompt Then
                MsgBox(PromptMsg, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End Try
    End Function

#End Region

End Module
