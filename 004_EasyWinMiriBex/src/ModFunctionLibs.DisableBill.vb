' Disables a bill shown on a bill form and checks whether a bill is referenced by bills of other
' templates. HaveReleationBill reads form and grid field metadata through CnnMain to find fields
' in other templates sourced from a table's FBillID, then counts matching rows through CnnAccount.
' DisableBill runs its checks in a fixed order: account, already disabled or checked state (or a
' custom expression), data lock, synchronisation rules and the BeforeDisable event. Only then,
' inside a CnnAccount transaction, it sets FDisabled, raises AfterDisable, cascades to bills
' generated by t_bill_relsyn rules, logs the result and optionally commits.
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.Input
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.FC
Imports Easy.Win.EasyWhere
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1BarCode

Partial Module ModFunctionLibs

#Region "是否由其他单据关联生成,返回TemplateID以及DataName"
    ''' <summary>
    ''' Reports whether a bill is referenced by another template's records, filling
    ''' RelationTemplateID and RelationDataName with the first referencing template found. Header
    ''' fields are searched before grid columns.
    ''' </summary>
    Private Function HaveReleationBill(ByVal TemplateID As String, ByVal TableName As String, ByVal BillID As Integer, Optional ByRef RelationTemplateID As String = "", Optional ByRef RelationDataName As String = "", Optional ByVal IncludeDisabled As Boolean = True, Optional ByVal ExcludeBillType As String = "") As Boolean
        Dim tDataTab As DataTable
        Dim tRow As DataRow
        Dim tSQL As String
        Dim tTemplateID As String
        Dim tDataRow As DataRow
        Dim tTableName As String
        Dim tMultiData As Boolean

        Try
            ' The result starts as True, so every early Exit Function on a hit returns True. An
            ' exception also leaves it True, so an error is reported as related.
            HaveReleationBill = True

            '当前单据的列中是否有对此表的关系列, 有的话优先处理同表关系
            tSQL = "Select FTemplateID,FFieldName from t_m_ctl_base where FSrcTable='" & TableName _
                    & "' And FSrcField='FBillID' And FUpdate=1 And FFieldName<>'' And FTemplateID<>'" & TemplateID & "'" _
                    & IIf(ExcludeBillType <> "", " And FTemplateID Not In (" & ExcludeBillType & ")", "")
            ' Only updatable, named fields of other templates whose source is TableName.FBillID
            ' qualify. ExcludeBillType is placed inside the IN list as given, so it must already
            ' be a quoted, comma-separated list such as 'A','B'.
            tDataTab = CnnMain.GetDataTable(tSQL)
            For Each tRow In tDataTab.Rows
                ' Only templates with a class 0 or 1 form row are examined; a template without one
                ' is skipped.
                tDataRow = CnnMain.GetSingleRow("Select FTemplateName,FUpdateTableName,FMultiData from t_m_form where FTemplateID='" & tRow.Item("FTemplateID") & "' And (FClass=0 Or FClass=1)")
                If Not tDataRow Is Nothing Then
                    ' Also skips the caller's own template when its ID differs only by case or
                    ' surrounding spaces.
                    If LCase(Trim(tRow.Item("FTemplateID"))) <> LCase(TemplateID) Then
                        ' tTemplateID, in the form template.table.field, is used only in the error
                        ' message.
                        tTemplateID = tRow.Item("FTemplateID") & "." & tDataRow.Item("FUpdateTableName") & "." & tRow.Item("FFieldName")
                        ' The field is compared to BillID as a quoted string. With IncludeDisabled
                        ' False, disabled rows are ignored. When FMultiData is set, the table
                        ' holds several bill types, so the count is restricted to this template's
                        ' FBillType.
                        tSQL = "Select Count(*)  from " & tDataRow.Item("FUpdateTableName") & " Where " & tRow.Item("FFieldName") & "='" & BillID & "'" _
                                                    & IIf(IncludeDisabled, "", " And FDisabled=0") & IIf(CBool(tDataRow.Item("FMultiData")), " And FBillType='" & tRow.Item("FTemplateID") & "'", "")
                        If CnnAccount.GetSingleValue(tSQL) > 0 Then
                            RelationTemplateID = tRow.Item("FTemplateID")
                            RelationDataName = tDataRow.Item("FTemplateName")
                            Exit Function
                        End If
                    End If
                End If
            Next

            '查找列表的隐含列
            tDataTab = CnnMain.GetDataTable("Select FTemplateID,FFieldName,FGridID from t_m_ctl_gridcol where FSrcTable='" & TableName _
                            & "' And FSrcField='FBillID' And FFieldName<>'' And FUpdate=1 And FTemplateID<>'" & TemplateID & "'" _
                            & IIf(ExcludeBillType <> "", " And FTemplateID Not In (" & ExcludeBillType & ")", ""))
            For Each tRow In tDataTab.Rows
                tTemplateID = tRow.Item("FTemplateID")
                tTableName = ""
                ' The header table comes from the template's form row and is needed for the join
                ' below.
                tDataRow = CnnMain.GetSingleRow("Select FUpdateTableName,FMultiData from t_m_form where FTemplateID='" & tRow.Item("FTemplateID") & "' And (FClass=0 Or FClass=1)")
                If Not tDataRow Is Nothing Then
                    tTableName = Trim(tDataRow.Item("FUpdateTableName"))
                    tMultiData = CBool(tDataRow.Item("FMultiData"))
                End If

                ' Grid columns of templates with no class 0 or 1 form or an empty header table are
                ' skipped.
                If tTableName = "" Then GoTo NextRow

                If LCase(Trim(tRow.Item("FTemplateID"))) <> LCase(TemplateID) Then
                    ' The grid must have its own update table and allow updates; otherwise the
                    ' column is not checked.
                    tSQL = "Select FUpdateTableName from t_m_ctl_grid where FTemplateID='" & tRow.Item("FTemplateID") & "' And FGridID=" & tRow.Item("FGridID") & " And FUpdateTableName<>'' And FAllowUpdate>=1"
                    Dim tVprUpdateTableName As String = CnnMain.GetSingleValue(tSQL)
                    If tVprUpdateTableName <> "" Then
                        tTemplateID = tRow.Item("FTemplateID") & "." & tVprUpdateTableName & "." & tRow.Item("FFieldName")
                        ' Class 0 forms join header and grid by FBillID, compare the field as a
                        ' string and filter FBillType for multi-data tables. Other classes join by
                        ' FID, compare the field unquoted and apply no FBillType filter.
                        If CnnMain.GetSingleValue("Select FClass from t_m_form Where FTemplateID='" & tRow.Item("FTemplateID") & "'") = 0 Then
                            tSQL = "Select Count(A.FBillID) from " & tTableName & " A," & tVprUpdateTableName & _
                                    " B Where A.FBillID=B.FBillID And B." & tRow.Item("FFieldName") & "='" & BillID & "'" _
                                            & IIf(IncludeDisabled, "", " And A.FDisabled=0") & IIf(tMultiData, " And A.FBillType='" & tRow.Item("FTemplateID") & "'", "")
                        Else
                            tSQL = "Select Count(A.FID) from " & tTableName & " A," & tVprUpdateTableName & _
                                    " B Where A.FID=B.FID And B." & tRow.Item("FFieldName") & "=" & BillID _
                                            & IIf(IncludeDisabled, "", " And A.FDisabled=0")
                        End If

                        ' The template name is looked up only on a hit, and the search stops at
                        ' the first one.
                        If CnnAccount.GetSingleValue(tSQL) > 0 Then
                            tSQL = "Select FTemplateName from t_m_form where FTemplateID='" & tRow.Item("FTemplateID") & "'"
                            RelationTemplateID = tRow.Item("FTemplateID")
                            RelationDataName = CnnMain.GetSingleValue(tSQL)
                            Exit Function
                        End If
                    End If
                End If

NextRow:
            Next

            tDataTab.Dispose()
            tDataTab = Nothing

            ' Reached only when neither search found a referencing row.
            HaveReleationBill = False
        Catch tErr As Exception
            MsgBox("检查关联单据[" & tTemplateID & "]时出错，错误信息：" & tErr.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function
#End Region

#Region "单据禁用"
    ''' <summary>
    ''' Disables the bill currently shown in Form and returns True only when the update was kept.
    ''' PromptMsg receives the reason for any refusal or failure, and Prompt decides whether it is
    ''' also shown.
    ''' </summary>
    Public Function DisableBill(ByVal Form As BillManagerForm, Optional ByVal Prompt As Boolean = True, _
            Optional ByVal AutoCommitTrans As Boolean = True, Optional ByVal chkSyn As Boolean = True, Optional ByRef PromptMsg As String = Nothing) As Boolean
        Dim tDataTab As DataTable
        Dim tDataRow As DataRow
        Dim tCancel As EventHandler.CancelEventArgs
        Dim tDisabled As Object
        Dim tCheck As Object

        ' Changes are refused when the account connection is not the main one; the result stays
        ' False.
        If Not CnnAccount Is CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        ' cmdDisable.Category is tab-separated. An empty third field selects the default checks;
        ' otherwise that field is an expression that must be true, and the fourth field holds its
        ' message.
        If EasyFC.GetSubString(Form.cmdDisable.Category, vbTab, 3) = "" Then
            tDisabled = Form.DataWindow1.Item("FDisabled")
            If Not tDisabled Is Nothing Then
                If tDisabled.Value = 1 Then
                    PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") _
                                & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt2", "已经") _
                                & Form.cmdDisable.Text & "！"
                    If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Function
                End If
            End If

            tCheck = Form.DataWindow1.Item("FCheck1")
            ' A checked bill blocks disabling only when cmdCheck1.UserData is true and FCheck1 is
            ' above zero; otherwise control goes on to hh.
            If Not (CBool(Form.cmdCheck1.UserData) AndAlso Not tCheck Is Nothing AndAlso tCheck.Value > 0) Then
                GoTo hh
            End If

            PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") _
                        & Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt2", "已经") _
                        & Form.cmdCheck1.Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt3", "不能") _
                        & Form.cmdDisable.Text & "！"
            If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        Else
            If Not GetBaseItemExpressionValue(Form.DataWindow1, EasyFC.GetSubString(Form.cmdDisable.Category, vbTab, 3)) Then
                PromptMsg = EasyFC.GetSubString(Form.cmdDisable.Category, vbTab, 4)
                If Prompt Then
                    ' An empty configured message makes the refusal silent even when Prompt is
                    ' True.
                    If PromptMsg <> "" Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
                Exit Function
            End If
        End If
' Both paths that pass their state checks meet here. Locked data ends the function with False
' before anything is written.
hh:

        '检查单据数据是否被锁定
        If EasyUser.IsDataLocked(Form.DataWindow1.UpdateTableName, Form.DataWindow1.CurDataID, True, , , PromptMsg) Then Exit Function

        ' With chkSyn False, the refusal for bills generated by synchronisation rules is skipped.
        If chkSyn Then
            '检查自动关联生成的单据
            If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FTagBillType='" & Form.DataWindow1.TemplateID & "' And FTagRelField<>'' And FTagNoFreeDisable=1 And FActive=1") > 0 Then
                ' Rules in which this template is the target and may not be disabled freely, with
                ' class 0 source forms, are checked in FIndex order.
                tDataTab = CnnMain.GetDataTable("Select a.FTagRelField,a.FSrcBillType,a.FSrcRelField,b.FUpdateTableName,b.FTemplateName from t_bill_relsyn a inner join t_m_form b on a.FSrcBillType=b.FTemplateID and b.FClass=0 where a.FTagBillType='" & Form.DataWindow1.TemplateID & "' And a.FTagRelField<>'' And a.FTagNoFreeDisable=1 And a.FActive=1 Order By a.FIndex")
                For Each tDataRow In tDataTab.Rows
                    ' Both conditions must hold: the relation field is set (above zero), and a
                    ' source row of that bill type holds that value in its relation field.
                    If Form.DataWindow1.BaseItemValue(tDataRow.Item("FTagRelField")) > 0 Then
                        ' Example: if FTagRelField holds 57 and a source row of FSrcBillType has
                        ' 57 in FSrcRelField, the bill was generated from that source and is
                        ' refused.
                        If CnnMain.GetSingleValue("Select count(*) from " & tDataRow.Item("FUpdateTableName") & " Where " & tDataRow.Item("FSrcRelField") & "=" & Form.DataWindow1.BaseItemValue(tDataRow.Item("FTagRelField")) & " And FBillType='" & tDataRow.Item("FSrcBillType") & "'") > 0 Then
                            If Prompt Then MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt6", "本操作是由") & "[" & tDataRow.Item("FTemplateName") & "]" & EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt7", "自动关联的，不能处理！"), MsgBoxStyle.Exclamation, "提示")
                            tDataTab.Dispose()
                            tDataTab = Nothing
                            Exit Function
                        End If
                    End If
                Next
                tDataTab.Dispose()
                tDataTab = Nothing
            End If
        End If

        tCancel = New EventHandler.CancelEventArgs
        tCancel._DataWindow = Form.DataWindow1
        tCancel._TemplateID = Form.DataWindow1.TemplateID
        tCancel._BillID = Form.DataWindow1.CurDataID
        ' A BeforeDisable handler can set Cancel. The function then rolls back any open main
        ' transaction and returns False without writing.
        ModMain.IEventHandler._BeforeDisable(Form, tCancel)
        If tCancel.Cancel Then
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            tCancel = Nothing
        Else
            tCancel = Nothing

            ' An already open transaction is joined rather than nested, so with AutoCommitTrans
            ' False the caller decides on commit.
            If Not CnnAccount.TransBegined Then CnnAccount.BeginTrans()
            Try
                CnnAccount.Execute("Update " & Form.DataWindow1.UpdateTableName & " Set FDisabled=1 Where FBillID=" & Form.DataWindow1.CurDataID)

                tCancel = New EventHandler.CancelEventArgs
                tCancel._DataWindow = Form.DataWindow1
                tCancel._TemplateID = Form.DataWindow1.TemplateID
                tCancel._BillID = Form.DataWindow1.CurDataID
                ' AfterDisable runs inside the transaction; setting Cancel there rolls back the
                ' FDisabled update.
                ModMain.IEventHandler._AfterDisable(Form, tCancel)
                If tCancel.Cancel Then
                    If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                    tCancel = Nothing
                Else
                    '处理自动关联生成的单据
                    If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FSrcBillType='" & Form.DataWindow1.TemplateID & "' And FSrcRelField<>'' And FTagAutoDisable=1 And FActive=1") > 0 Then
                        ' FTagKeyField picks how targets are found. If FSrcRelField is FBillID,
                        ' targets are matched on their FTagRelField, so source bill 120 finds
                        ' targets whose FSrcBillID is 120. Otherwise the source field's value is a
                        ' target FBillID, so 88 in FOrderID finds target bill 88.
                        tDataTab = CnnMain.GetDataTable("Select a.FSrcRelField,a.FTagBillType,FTagKeyField=case when a.FSrcRelField='FBillID' then a.FTagRelField else 'FBillID' end,b.FUpdateTableName,a.FTagNoFreeDisable from t_bill_relsyn a Inner Join t_m_form b on a.FTagBillType=b.FTemplateID where a.FSrcBillType='" & Form.DataWindow1.TemplateID & "' And a.FSrcRelField<>'' And a.FTagAutoDisable=1 And a.FActive=1 Order By a.FIndex")
                        Dim tTotal As Boolean = True
                        Dim tVprDT As DataTable
                        Dim tVprRow As DataRow
                        For Each tDataRow In tDataTab.Rows
                            tVprDT = CnnMain.GetDataTable("Select FBillID from " & tDataRow.Item("FUpdateTableName") & " Where " & tDataRow.Item("FTagKeyField") & "=" & Form.DataWindow1.BaseItemValue(tDataRow.Item("FSrcRelField")))
                            For Each tVprRow In tVprDT.Rows
                                ' Each target is disabled through the overload taking a bill type
                                ' and bill ID. A failed target aborts only when its rule has
                                ' FTagNoFreeDisable set; other failures are passed over.
                                If Not DisableBill(CStr(tDataRow.Item("FTagBillType")), CInt(tVprRow.Item("FBillID")), False, False, False, PromptMsg) AndAlso tDataRow.Item("FTagNoFreeDisable") Then
                                    tTotal = False
                                    Exit For
                                End If
                            Next
                            tVprDT.Dispose()
                            tVprDT = Nothing
                            ' Stops the outer rule loop as well once a required cascade fails.
                            If Not tTotal Then Exit For
                        Next
                        tDataTab.Dispose()
                        tDataTab = Nothing
                        If Not tTotal Then
                            ' The whole transaction is rolled back, including this bill's own
                            ' update, and the cascade's message is shown if any.
                            If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                            If PromptMsg <> "" Then
                                If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            End If
                            DisableBill = False
                            Exit Function
                        End If
                    End If

                    ' The success log entry is written before the commit.
                    EasyUser.WriteOperateLog(Form.cmdDisable.Text & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "成功", LogType.Normal)

                    If AutoCommitTrans Then
                        If CnnAccount.TransBegined Then CnnAccount.CommitTrans()
                    End If

                    tCancel = Nothing
                    If Prompt Then
                        ' The success message appears only when this call committed the
                        ' transaction itself.
                        If AutoCommitTrans Then MsgBox(Form.DataWindow1.TemplateName & Form.cmdDisable.Text & EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt4", "成功") & "！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                    DisableBill = True
                    Exit Function
                End If
            Catch tErr As Exception
                ' Any exception rolls back the transaction, logs a failure, sets PromptMsg and
                ' leaves the result False.
                If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                EasyUser.WriteOperateLog(Form.cmdDisable.Text & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "失败", LogType.Normal)
                PromptMsg = Form.cmdDisable.Text & "失败，错误信息：" & tErr.Message
                If Prompt Then MsgBox(PromptMsg, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End Try
        End If
    End Function
#End Region
End Module
