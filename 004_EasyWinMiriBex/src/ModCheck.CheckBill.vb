' Approves (checks) a bill at a numbered level, or records a return at that level, by updating the
' flag columns of the bill's row inside a database transaction on CnnMain. Guards run first:
' read-only account, command permission, current flags or a custom expression, data lock, item
' checks and linked-bill rules. Then the before-check event runs, the per-level settings are read
' and the checker's comment is asked for. Inside the transaction the method can call itself for
' the next level, call UnCheckBill on earlier levels on a return, and check linked target bills
' through the other CheckBill overload. Nested calls pass AutoCommitTrans False so that only the
' outermost call commits, and any failure rolls back the shared transaction.
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.FC
Imports Easy.Win.EasyBase
Imports C1.Win.C1Command
Partial Friend Module ModCheck

#Region "Public Function CheckBill(Form, Level, CheckComment, [Prompt], [PromptMsg], Return, AutoCommitTrans, CheckEnabled, chkSyn) As Boolean - 审单"
    ''' <summary>
    ''' Returns True only after the update and every follow-on step succeeds. Prompt controls
    ''' message boxes and PromptMsg receives the text either way. DoReturn forces a return when the
    ''' level supports returns. CheckEnabled False skips the command permission check, and chkSyn
    ''' False skips the linked-bill guard and the comment dialog.
    ''' </summary>
    Public Function CheckBill(ByVal Form As BillManagerForm, ByVal Level As Integer, ByVal CheckComment As String, Optional ByVal Prompt As Boolean = True, Optional ByRef PromptMsg As String = Nothing, Optional ByVal DoReturn As Boolean = False, Optional ByVal AutoCommitTrans As Boolean = True, Optional ByVal CheckEnabled As Boolean = True, Optional ByVal chkSyn As Boolean = True) As Boolean
        Dim dataRow As DataRow = Nothing
        Dim autoCheckNext As Boolean
        Dim autoCheckNextCondition As String
        Dim autoCheckComment As String
        Dim autoFinalCheck As Boolean
        Dim returnSupport, checkCommentSupport, isTemplateIDCondition, isMSCheckCmt As Boolean
        Dim returnToLevel As Integer
        Dim subPromptMsg As String

        Dim dataRows As DataTable
        Dim row As DataRow
        ' This guard applies only when Prompt is True; a silent call goes on even when the account
        ' connection is not the main one.
        If CnnAccount IsNot CnnMain AndAlso Prompt Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If

        ' The command key is built from the level, so Level 2 asks about "cmdCheck2".
        If CheckEnabled AndAlso Not EasyUser.CheckEnabledBillCommand(Form.DataWindow1.TemplateID, "cmdCheck" & Level, Prompt, PromptMsg, 0) Then
            Return False
        End If

        Dim cmd As C1.Win.C1Command.C1Command = C1Command(Form, "cmdCheck" & Level)

        ' A flag value of 1 means this level is already checked. A missing column yields Nothing
        ' and passes.
        Dim value As Object = Form.DataWindow1("FCheck" & Level)
        If value IsNot Nothing AndAlso value.Value = 1 Then
            PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt2", "已经") & cmd.Text & "！"
            If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        ' The tab-separated Category of the command may carry a custom precondition at index 3,
        ' with its failure message at index 4. When there is none, level 1 requires the bill not
        ' to be disabled and higher levels require the level below to be checked.
        If EasyFC.GetSubString(cmd.Category, vbTab, 3) = "" Then
            Select Case Level
                Case 1
                    value = Form.DataWindow1("FDisabled")
                    If value IsNot Nothing AndAlso value.Value = 1 Then
                        PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt2", "已经") & Form.cmdDisable.Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt3", "不能") & cmd.Text & "！"
                        If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        Return False
                    End If
                Case Else
                    ' For example, Level 3 reads FCheck2, and a 0 there blocks the check.
                    value = Form.DataWindow1("FCheck" & (Level - 1))
                    If value IsNot Nothing AndAlso value.Value = 0 Then
                        PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt4", "还未") & C1Command(Form, "cmdCheck" & (Level - 1)).Text & "！"
                        If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        Return False
                    End If
            End Select
        ElseIf Not GetBaseItemExpressionValue(Form.DataWindow1, EasyFC.GetSubString(cmd.Category, vbTab, 3)) Then
            ' When the expression is false the configured message becomes PromptMsg, and an empty
            ' message makes the refusal silent.
            PromptMsg = EasyFC.GetSubString(cmd.Category, vbTab, 4)
            If Prompt AndAlso PromptMsg <> "" Then
                MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
            Return False
        End If

        ' Both calls fill PromptMsg on refusal, so silent callers still get the reason.
        If EasyUser.IsDataLocked(Form.DataWindow1.UpdateTableName, CStr(Form.DataWindow1.CurDataID), Prompt, Nothing, Nothing, PromptMsg) Then Return False
        If Not CheckItem(Form.DataWindow1, Level, Prompt, PromptMsg) Then Return False

        ' If this template is the target of an active sync rule at this level with
        ' FTagNoFreeCheck, the bill must not be checked on its own while a source bill of the
        ' configured type exists with the linked key. Auto-chained calls pass chkSyn False and
        ' skip this guard.
        If chkSyn Then
            If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FTagBillType='" & Form.DataWindow1.TemplateID & "' And FTagRelField<>'' And FTagCheckLevel=" & Level & " And FTagNoFreeCheck=1 And FActive=1") > 0 Then
                dataRows = CnnMain.GetDataTable("Select a.FSrcRelField,a.FTagRelField,a.FSrcBillType,b.FUpdateTableName,b.FTemplateName from t_bill_relsyn a inner join t_m_form b on a.FSrcBillType=b.FTemplateID and b.FClass=0 where a.FTagBillType='" & Form.DataWindow1.TemplateID & "' And a.FTagCheckLevel=" & Level & " And a.FTagNoFreeCheck=1 And a.FActive=1 Order By a.FIndex")
                For Each row In dataRows.Rows
                    ' A link value of 0 means the bill has no source, so the count query is not
                    ' run for that rule.
                    If Form.DataWindow1.BaseItemValue(row("FTagRelField")) > 0 AndAlso CnnMain.GetSingleValue("Select count(*) from " & row("FUpdateTableName") & " Where " & row("FSrcRelField") & "=" & Form.DataWindow1.BaseItemValue(row("FTagRelField")) & " And FBillType='" & row("FSrcBillType") & "'") > 0 Then
                        PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt6", "本操作是由") & "[" & row("FTemplateName") & "]" & EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt7", "自动关联的，不能处理！")
                        If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Exclamation, "提示")
                        dataRows.Dispose()
                        dataRows = Nothing
                        Return False
                    End If
                Next
                dataRows.Dispose()
                dataRows = Nothing
            End If
        End If

        Dim chkEventArgs As New EventHandler.CancelEventArgs
        chkEventArgs._DataWindow = Form.DataWindow1
        chkEventArgs._TemplateID = Form.DataWindow1.TemplateID
        chkEventArgs._BillID = Form.DataWindow1.CurDataID
        ' Handlers can cancel. The rollback here can undo work an outer caller already did in the
        ' shared transaction.
        IEventHandler._BeforeCheck(Form.DataWindow1.ParentForm, Level, chkEventArgs)
        If chkEventArgs.Cancel Then
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            chkEventArgs = Nothing
            Return False
        End If
        chkEventArgs = Nothing

        ' With no settings row, every flag stays False and returnToLevel stays 0, so the plain
        ' check path is taken.
        dataRow = CnnMain.GetSingleRow("Select * from t_m_chkexpand Where FTemplateID='" & Form.TemplateID & "' And FLevel=" & Level)
        If dataRow IsNot Nothing Then
            autoCheckNext = dataRow("FAutoCheckNext")
            autoFinalCheck = dataRow("FAutoFinalCheck")
            autoCheckNextCondition = dataRow("FAutoCheckNextCondition")
            autoCheckComment = dataRow("FAutoCheckComment")
            returnSupport = dataRow("FReturnSupport")
            returnToLevel = dataRow("FReturnToLevel")
            checkCommentSupport = dataRow("FCheckCommentSupport")
            ' When the comment table setting starts with "TemplateID:", the comment is not written
            ' into an FCheckComment column.
            isTemplateIDCondition = (Left(dataRow("FChkCmtBasicTable"), 11) = "TemplateID:")
            dataRow.Table.Dispose()
            dataRow = Nothing
        End If

        ' The comment dialog appears only for interactive, non-chained calls. A True isMSCheckCmt
        ' later turns the update into a return rather than an approval.
        If checkCommentSupport AndAlso chkSyn AndAlso Prompt Then
            If Not GetCheckComment(Form, Level, isMSCheckCmt, CheckComment) Then Return False
        End If

        ' A transaction opened by an outer call is joined rather than nested.
        If Not CnnMain.TransBegined Then CnnMain.BeginTrans()

        Try
            ' Example: Level 2 with returns supported, no return, and 2 as the final level gives
            ' "Update T Set FCheck2=1,FReturn2=0,FCheck=1".
            Dim sql As String = "Update " & Form.DataWindow1.UpdateTableName & " Set "
            If returnSupport Then
                If DoReturn Then isMSCheckCmt = DoReturn
                If isMSCheckCmt Then
                    ' A return clears this level's check and sets its return flag, and it never
                    ' sets FCheck or FClosed.
                    sql = sql & "FCheck" & Level & "=0,FReturn" & Level & "=1"
                Else
                    sql = sql & "FCheck" & Level & "=1,FReturn" & Level & "=0"
                    If Form.DataWindow1.FinalCheckLevel = Level Then sql = sql & ",FCheck=1"
                    If Form.DataWindow1.ClosedChkLevel = Level Then sql = sql & ",FClosed=1"
                End If
            Else
                sql = sql & "FCheck" & Level & "=1"
                If Form.DataWindow1.FinalCheckLevel = Level Then sql = sql & ",FCheck=1"
                If Form.DataWindow1.ClosedChkLevel = Level Then sql = sql & ",FClosed=1"
            End If
            If checkCommentSupport AndAlso Not isTemplateIDCondition Then sql = sql & ",FCheckComment" & Level & "='" & EasyFC.SQLEncode(CheckComment) & "'"

            ' Re-approving clears the return flags of all later levels that support returns. Level
            ' 1 with levels 2 and 3 configured adds ",FReturn2=0,FReturn3=0".
            dataRows = CnnMain.GetDataTable("Select FLevel from t_m_chkexpand Where FTemplateID='" & Form.TemplateID & "' And FLevel>" & Level & " And FReturnSupport=1")
            For Each row In dataRows.Rows
                sql = sql & ",FReturn" & row("FLevel") & "=0"
            Next
            dataRows.Dispose()
            dataRows = Nothing

            ' Auto final check marks the whole bill checked early. It applies always when no
            ' condition is set, or only when the bill matches the condition shared with auto-next.
            If autoFinalCheck AndAlso Not isMSCheckCmt AndAlso Form.DataWindow1.FinalCheckLevel <> Level Then
                If autoCheckNextCondition = "" Then
                    sql = sql & ",FCheck=1"
                Else
                    ' The condition is tested by wrapping the data window's source query
                    ' restricted to this bill. A count above 0 means the bill matches.
                    If CnnMain.GetSingleValue("Select count(*) from (" & Form.DataWindow1.SourceString & " Where " & Form.DataWindow1.UpdateTableName & ".FBillID=" & Form.DataWindow1.CurDataID & " And " & EasyWhere.SetSysPara(autoCheckNextCondition) & ") a") > 0 Then
                        sql = sql & ",FCheck=1"
                    End If
                End If
            End If

            ' Quotes in the user name are doubled, and the date comes from the server rather than
            ' the client.
            sql = sql & ",FChecker" & Level & "='" & Replace(EasyUser.GetLoginUserRealName(), "'", "''") & "',FCheckDate" & Level & "='" & Format(EasyUser.GetServerDate(), "yyyy-MM-dd HH:mm:ss") & "' Where FBillID=" & Form.DataWindow1.CurDataID
            CnnMain.Execute(sql)

            If autoCheckNext AndAlso Not isMSCheckCmt Then
                If autoCheckNextCondition = "" Then
                    ' The refresh must come first so that the recursive call sees FCheck of this
                    ' level as 1. Without it, the lower-level guard would refuse the next level.
                    Form.DataWindow1.RefreshData()

                    ' The chained call skips permission, sync and dialog checks and does not
                    ' commit. Its failure rolls back this level's update as well.
                    If Not CheckBill(Form, Level + 1, autoCheckComment, Prompt, PromptMsg, False, False, False, False) Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        If Prompt AndAlso PromptMsg <> "" Then
                            MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End If
                        Return False
                    End If
                Else
                    ' This is the same per-bill condition query as the auto-final test, built
                    ' again here to decide on chaining.
                    sql = "Select count(*) from (" & Form.DataWindow1.SourceString & " Where " & Form.DataWindow1.UpdateTableName & ".FBillID=" & Form.DataWindow1.CurDataID & " And " & EasyWhere.SetSysPara(autoCheckNextCondition) & ") a"
                    If CnnMain.GetSingleValue(sql) > 0 Then
                        Form.DataWindow1.RefreshData()

                        If Not CheckBill(Form, Level + 1, autoCheckComment, Prompt, PromptMsg, False, False, False, False) Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            If Prompt AndAlso PromptMsg <> "" Then
                                MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            End If
                            Return False
                        End If
                    End If
                End If
            End If

            If returnSupport Then
                If isMSCheckCmt Then
                    If returnToLevel > 0 AndAlso returnToLevel < Level Then
                        ' A return un-checks levels downward. Level 4 with returnToLevel 2 calls
                        ' UnCheckBill for 3 and then 2, all inside this transaction.
                        For i As Integer = Level - 1 To returnToLevel Step -1
                            Form.DataWindow1.RefreshData()
                            If Not UnCheckBill(Form, i, Prompt, False, False, False, Nothing) Then
                                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                                If Prompt AndAlso PromptMsg <> "" Then
                                    MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                End If
                                Return False
                            End If
                        Next
                    ElseIf returnToLevel = 0 Then
                        Form.DataWindow1.RefreshData()
                        If Not UnCheckBill(Form, Level - 1, Prompt, False, False, False, Nothing) Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            If Prompt AndAlso PromptMsg <> "" Then
                                MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            End If
                            Return False
                        End If
                    End If
                End If
            End If

            chkEventArgs = New EventHandler.CancelEventArgs
            chkEventArgs._DataWindow = Form.DataWindow1
            chkEventArgs._TemplateID = Form.DataWindow1.TemplateID
            chkEventArgs._BillID = Form.DataWindow1.CurDataID
            ' The after-check handler runs while the transaction is still open, so a cancel still
            ' undoes the update.
            IEventHandler._AfterCheck(Form.DataWindow1.ParentForm, Level, chkEventArgs)
            If chkEventArgs.Cancel Then
                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                chkEventArgs = Nothing
                Return False
            End If

            ' This propagates the check to target bills whose sync rules name this template and
            ' level as the source with FTagAutoCheck set.
            If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FSrcBillType='" & Form.DataWindow1.TemplateID & "' And FSrcRelField<>'' And FSrcCheckLevel=" & Level & " And FTagAutoCheck=1 And FActive=1") > 0 Then
                Dim bComment As String = EasyUser.GetLoginUserRealName()
                ' FTagKeyField chooses the target column to match: the target's link field when
                ' the source field is FBillID, otherwise the target's own FBillID.
                dataRows = CnnMain.GetDataTable("Select a.FSrcRelField,a.FTagBillType,b.FUpdateTableName,FTagKeyField=case when a.FSrcRelField='FBillID' then a.FTagRelField else 'FBillID' end,a.FTagCheckLevel,a.FTagNoFreeCheck from t_bill_relsyn a Inner Join t_m_form b on a.FTagBillType=b.FTemplateID where a.FSrcBillType='" & Form.DataWindow1.TemplateID & "' And a.FSrcCheckLevel=" & Level & " And a.FTagAutoCheck=1 And a.FActive=1 Order By a.FIndex")
                Dim chkSuccess As Boolean = True
                Dim chkRefresh As Boolean = False
                For Each row In dataRows.Rows
                    Dim srcBillID As Integer = Form.DataWindow1.BaseItemValue(row("FSrcRelField"))
                    ' A 0 key triggers one refresh and a re-read, because the value may have been
                    ' set by this check's own update or handlers. chkRefresh records that the
                    ' window reloaded.
                    If srcBillID = 0 Then
                        Form.DataWindow1.RefreshData()
                        srcBillID = Form.DataWindow1.BaseItemValue(row("FSrcRelField"))
                        chkRefresh = True
                    End If

                    Dim dt As DataTable = CnnMain.GetDataTable("Select FBillID from " & row("FUpdateTableName") & " Where " & row("FTagKeyField") & "=" & srcBillID)
                    For Each dr As DataRow In dt.Rows
                        ' Target bills are checked silently. A failure stops propagation only when
                        ' the rule has FTagNoFreeCheck; otherwise it is ignored.
                        If Not CheckBill(row("FTagBillType"), row("FTagCheckLevel"), dr("FBillID"), False, subPromptMsg, False, False) AndAlso row("FTagNoFreeCheck") Then
                            chkSuccess = False
                            Exit For
                        End If
                    Next
                    dt.Dispose()
                    dt = Nothing
                    If Not chkSuccess Then Exit For
                Next
                dataRows.Dispose()
                dataRows = Nothing

                If Not chkSuccess Then
                    If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                    If chkRefresh Then Form.DataWindow1.RefreshData()
                    ' The target's message is shown when interactive, or handed back through
                    ' PromptMsg otherwise.
                    If subPromptMsg <> "" Then
                        If Prompt Then
                            MsgBox(subPromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        Else
                            PromptMsg = subPromptMsg
                        End If
                    End If
                    chkEventArgs = Nothing
                    Return False
                End If
            End If

            ' The log entry gets a suffix when the call recorded a return rather than an approval.
            EasyUser.WriteOperateLog(cmd.Text & IIf(returnSupport AndAlso isMSCheckCmt, "未批准", "") & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "成功", 0)

            ' Chained and linked calls pass False here, so only the outermost call commits the
            ' shared transaction.
            If AutoCommitTrans Then
                If CnnMain.TransBegined Then CnnMain.CommitTrans()
            End If
            chkEventArgs = Nothing

            PromptMsg = Form.DataWindow1.TemplateName & cmd.Text & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt4", "成功") & "！"
            If Prompt AndAlso AutoCommitTrans Then
                ' A missing FCommandPrompt value counts as true and shows the success box. Only an
                ' explicit false suppresses it.
                Dim cmdPrompt As Object = CnnMain.GetSingleValue("Select FCommandPrompt from t_m_chkexpand Where FTemplateID='" & Form.DataWindow1.TemplateID & "' And FLevel=" & Level)
                If cmdPrompt Is Nothing OrElse cmdPrompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If

            Return True
        Catch ex As Exception
            ' Any exception rolls back the shared transaction, logs the failure, and leaves the
            ' error text in PromptMsg before falling through to return False.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            EasyUser.WriteOperateLog(cmd.Text & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "失败", 0)
            PromptMsg = cmd.Text & "失败，错误信息：" & ex.Message
            If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try

        Return False
    End Function
#End Region

End Module
