' Deletes template-based bills under a series of guards and cascades each delete to dependent
' bills recorded in t_bill_relsyn. The overload taking a BillManagerForm does all the work. It
' checks the disabled, check and custom-expression gates and the synchronisation links, then
' raises BeforeDelete and checks relations. It then deletes the rows inside a CnnAccount
' transaction, raises AfterDelete, recursively deletes auto-delete dependents and commits. The
' overload taking a template ID and bill ID builds a hidden read-only form for that bill and
' delegates to it; the grid and DataTable overloads reuse one such form for many bills and return
' how many were deleted.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Easy.Win.EasyBase
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Printing
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid

Partial Module ModFunctionLibs

#Region "单据操作函数"

    ''' <summary>
    ''' Returns True only when the current bill of Form's DataWindow1 was deleted. Every refusal
    ''' ends through Exit Function or Return False, so the caller gets False and, where set, the
    ''' reason in PromptMsg. Prompt controls message boxes, AutoCommitTrans controls whether the
    ''' transaction is committed here, and chkSyn controls the check for bills created through
    ''' synchronisation links. Form must already hold the template, its commands and the record to
    ''' delete, as the ID overload prepares them.
    ''' </summary>
    Function DeleteBill(ByVal Form As BillManagerForm, Optional ByVal Prompt As Boolean = True, _
            Optional ByVal AutoCommitTrans As Boolean = True, _
            Optional ByVal chkSyn As Boolean = True, _
            Optional ByRef PromptMsg As String = Nothing _
            ) As Boolean
        ' Is and = share a precedence level and evaluate left to right, so this reads as
        ' (CnnAccount Is CnnMain) = False, and any account connection other than the main one is
        ' refused. Past this guard both names refer to the same connection, so later steps that
        ' mix CnnMain and CnnAccount act on one transaction. This message appears even when Prompt
        ' is False.
        If CnnAccount Is CnnMain = False Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                    EasyUser.GetLanguageText("MsgBoxTitle", "提示"))

            Exit Function
        End If

        Dim MyErrInfo As EventHandler.BeforeDeleteEventArgs
        Dim MyErrInfo2 As EventHandler.CancelEventArgs
        Dim FullTemplateName As String

        ' When the template has an FDisabled item, a value of 0 blocks deletion, so such a bill
        ' must first go through the command shown as cmdDisable; the message quotes that command's
        ' caption.
        Dim _FDisabled As Object = Form.DataWindow1.Item("FDisabled")
        If _FDisabled IsNot Nothing Then
            If _FDisabled.Value = 0 Then
                PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & _
                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt4", "还未") & Form.cmdDisable.Text & _
                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt5", "，不能删除！")
                If Prompt = True Then
                    MsgBox(PromptMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If

                Exit Function
            End If
        End If

        '//获取删除命令的扩展参数
        If GetSubString(Form.cmdDelete.Category, vbTab, 3) <> "" Then
            If Not GetBaseItemExpressionValue(Form.DataWindow1, GetSubString(Form.cmdDelete.Category, vbTab, 3)) Then
                PromptMsg = GetSubString(Form.cmdDelete.Category, vbTab, 4)
                If Prompt = True Then
                    If PromptMsg <> "" Then
                        MsgBox(PromptMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                End If
                Exit Function
            End If
        Else
            ' Reached only when there is no custom expression. The FCheck1 check runs only when
            ' the template has no FDisabled item and cmdCheck1.UserData is true. A positive
            ' FCheck1 then means the bill has passed that check command and cannot be deleted.
            If _FDisabled Is Nothing Then
                _FDisabled = Form.DataWindow1.Item("FCheck1")
                If Form.cmdCheck1.UserData AndAlso _FDisabled IsNot Nothing AndAlso _FDisabled.Value > 0 Then
                    PromptMsg = EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & Form.DataWindow1.TemplateName & _
                                    EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt2", "已经") & Form.cmdCheck1.Text & _
                                    EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt5", "，不能删除！")
                    If Prompt = True Then
                        MsgBox(PromptMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                    Exit Function
                End If
            End If
        End If

        ' Refuses a document that another document created through an active FTagNoFreeDele
        ' link. That happens when its FTagRelField is above 0 and a row of the source type
        ' holds that value in FSrcRelField. Cascaded deletes pass chkSyn False so that dependents
        ' created this way can still be removed.
        If chkSyn AndAlso CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FTagBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And FTagRelField<>'' And FTagNoFreeDele=1 And FActive=1") > 0 Then
            Dim dt As DataTable = CnnMain.GetDataTable("Select a.FTagRelField,a.FSrcBillType,a.FSrcRelField,b.FUpdateTableName,b.FTemplateName from t_bill_relsyn a inner join t_m_form b on a.FSrcBillType=b.FTemplateID and b.FClass=0 where a.FTagBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And a.FTagRelField<>'' And a.FTagNoFreeDele=1 And a.FActive=1 Order By a.FIndex")
            For Each dr As DataRow In dt.Rows
                ' Example: if FTagRelField is FSrcID and this bill's FSrcID is 57, the query
                ' counts rows in the source type's update table whose FSrcRelField column equals
                ' 57 and whose FBillType is the source type, and one such row refuses the delete.
                ' The value is joined unquoted, as a number. A relation value of zero or less
                ' skips the query.
                If Form.DataWindow1.BaseItemValue(dr("FTagRelField")) > 0 AndAlso CnnMain.GetSingleValue("Select count(*) from " & dr("FUpdateTableName") & " Where " & dr("FSrcRelField") & "=" & Form.DataWindow1.BaseItemValue(dr("FTagRelField")) & " And FBillType='" & Replace(CStr(dr("FSrcBillType")), "'", "''") & "'") > 0 Then
                    If Prompt Then
                        MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt6", "本操作是由") & "[" & dr("FTemplateName") & "]" & EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt7", "自动关联的，不能处理！"), MsgBoxStyle.Exclamation, "提示")
                    End If
                    ' The table is disposed on both the refusing path and the normal path.
                    dt.Dispose()
                    dt = Nothing
                    Exit Function
                End If
            Next
            dt.Dispose()
            dt = Nothing
        End If

        ' BeforeDelete handlers receive the window, template and bill ID and can veto by setting
        ' Cancel. A veto also rolls back any transaction already open on the connection, such as
        ' one begun by a cascading parent.
        MyErrInfo = New EventHandler.BeforeDeleteEventArgs
        MyErrInfo._DataWindow = Form.DataWindow1
        MyErrInfo._TemplateID = Form.DataWindow1.TemplateID
        MyErrInfo._BillID = CInt(Form.DataWindow1.CurDataID)

        IEventHandler._BeforeDelete(Form, MyErrInfo)


        If MyErrInfo.Cancel Then
            If CnnMain.TransBegined Then
                CnnMain.RollbackTrans()
            End If
            MyErrInfo = Nothing
            Exit Function
        Else
            ' Auto-delete targets are the bill types removed with this bill later in this method.
            ' If the first row's FTagBillType is empty, the relation check is skipped; otherwise
            ' every target type goes into ExcludeBillType so that references from those dependents
            ' do not block the delete. Example: targets B and C give ExcludeBillType {"B", "C"}.
            ' With no rows, both properties stay as the BeforeDelete handlers left them.
            Dim dtTable As DataTable = CnnMain.GetDataTable("Select FTagBillType from t_bill_relsyn where FSrcBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And FTagAutoDele=1 And FActive=1")
            If dtTable.Rows.Count > 0 Then
                If dtTable.Rows(0)("FTagBillType") = "" Then
                    MyErrInfo.ManualCheckRelationData = True
                Else
                    Dim arr(dtTable.Rows.Count - 1) As String
                    Dim i As Integer
                    For i = 0 To dtTable.Rows.Count - 1
                        arr(i) = dtTable.Rows(i)("FTagBillType")
                    Next
                    MyErrInfo.ExcludeBillType = arr
                End If
            End If
            dtTable.Dispose()
            dtTable = Nothing

            If Not MyErrInfo.ManualCheckRelationData Then
                ' Any other bill still referring to this one, excluded types apart, refuses the
                ' delete. The message uses FullTemplateName as it stands after the check, and an
                ' open transaction is rolled back.
                If IsHaveRelationBill(Form.DataWindow1.TemplateID, CInt(Form.DataWindow1.CurDataID), "", FullTemplateName, True, MyErrInfo.ExcludeBillType) Then
                    MyErrInfo = Nothing
                    If CnnAccount.TransBegined Then
                        CnnAccount.RollbackTrans()
                    End If

                    PromptMsg = EasyUser.GetLanguageText("Bill.Module.ModCheck.Prompt5", "本单据被") & "[" & FullTemplateName & "]" & EasyUser.GetLanguageText("Bill.Module.ModFunctionLibs.Prompt1", "关联，不能删除！")
                    If Prompt = True Then
                        MsgBox(PromptMsg, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                    Exit Function
                End If
            End If
            MyErrInfo = Nothing

            ' An existing transaction, such as the parent's in a cascaded delete, is joined and no
            ' new one is begun. It is committed below only when AutoCommitTrans is True, so the
            ' call that began the cascade commits or rolls back all of it.
            If Not CnnAccount.TransBegined Then
                CnnAccount.BeginTrans()
            End If
            Try
                ' Deletes the FBillID rows from every table in the same FGroupID as
                ' UpdateTableName, in FIndex order; when the tables are not registered, from the
                ' tables the bill saves to (its updating grids' and its own).
                Dim GroupID As Object = CnnMain.GetSingleValue("Select FGroupID from t_m_DBTable Where FSQLTableName='" & Replace(Form.DataWindow1.UpdateTableName, "'", "''") & "'")
                Dim dt2 As DataTable
                ' Grid tables are emptied before the header table named by UpdateTableName, and
                ' each delete matches FBillID against the current bill ID.
                If GroupID Is Nothing Then
                    For Each G As EasyGrid In Form.DataWindow1.Grids
                        If G.AllowUpdate AndAlso G.UpdateTableName <> "" Then CnnAccount.Execute("Delete from " & G.UpdateTableName & " Where FBillID=" & Form.DataWindow1.CurDataID)
                    Next
                    CnnAccount.Execute("Delete from " & Form.DataWindow1.UpdateTableName & " Where FBillID=" & Form.DataWindow1.CurDataID)
                Else
                    ' GroupID is joined unquoted into the query, as a number.
                    dt2 = CnnMain.GetDataTable("Select FSQLTableName from t_m_DBTable Where FGroupID=" & GroupID & " Order By FIndex")
                    For Each dr As DataRow In dt2.Rows
                        CnnAccount.Execute("Delete from " & dr("FSQLTableName") & " Where FBillID=" & Form.DataWindow1.CurDataID)
                    Next
                    dt2.Dispose()
                    dt2 = Nothing
                End If

                ' AfterDelete runs after the rows are gone but before the commit. A handler that
                ' sets Cancel rolls the whole delete back through the ElseIf below, and the
                ' function returns False.
                MyErrInfo2 = New EventHandler.CancelEventArgs
                MyErrInfo2._DataWindow = Form.DataWindow1
                MyErrInfo2._TemplateID = Form.DataWindow1.TemplateID
                MyErrInfo2._BillID = CInt(Form.DataWindow1.CurDataID)

                IEventHandler._AfterDelete(Form, MyErrInfo2)

                If Not MyErrInfo2.Cancel Then
                    If CnnMain.GetSingleValue("Select count(*) from t_bill_relsyn where FSrcBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And FSrcRelField<>'' And FTagAutoDele=1 And FActive=1") > 0 Then
                        ' FTagKeyField picks the column that links a dependent to this bill.
                        ' Example: FSrcRelField FBillID with FTagRelField FSrcID selects
                        ' dependents whose FSrcID equals this bill's FBillID, while FSrcRelField
                        ' FRefNo selects the dependent whose FBillID equals this bill's FRefNo
                        ' value. The value is compared as quoted text.
                        dt2 = CnnMain.GetDataTable("Select a.FSrcRelField,a.FTagBillType,FTagKeyField=case when a.FSrcRelField='FBillID' then a.FTagRelField else 'FBillID' end,b.FUpdateTableName,a.FTagNoFreeDele from t_bill_relsyn a Inner Join t_m_form b on a.FTagBillType=b.FTemplateID where a.FSrcBillType='" & Replace(Form.DataWindow1.TemplateID, "'", "''") & "' And a.FSrcRelField<>'' And a.FTagAutoDele=1 And a.FActive=1 Order By a.FIndex")

                        Dim TagDelete As Boolean = True
                        For Each dr As DataRow In dt2.Rows
                            Dim dt3 As DataTable = CnnMain.GetDataTable("Select FBillID from " & dr("FUpdateTableName") & " Where " & dr("FTagKeyField") & "='" & Replace(CStr(Form.DataWindow1.BaseItemValue(dr("FSrcRelField"))), "'", "''") & "'")
                            For Each dr3 As DataRow In dt3.Rows
                                ' Dependents are deleted silently, without committing, and
                                ' with chkSyn False. A failed dependent aborts the whole
                                ' delete when its link has FTagNoFreeDele set or when it
                                ' rolled back the shared transaction. Other failures are
                                ' ignored.
                                If Not DeleteBill(dr("FTagBillType"), dr3("FBillID"), False, False, False, PromptMsg) AndAlso (dr("FTagNoFreeDele") OrElse Not CnnAccount.TransBegined) Then
                                    TagDelete = False
                                    Exit For
                                End If
                            Next
                            dt3.Dispose()
                            dt3 = Nothing
                            If TagDelete = False Then Exit For
                        Next
                        dt2.Dispose()
                        dt2 = Nothing

                        ' A blocking failure of a dependent also undoes this bill's deletion, and
                        ' the dependent's PromptMsg, if any, is shown only when Prompt is True.
                        If TagDelete = False Then
                            If CnnAccount.TransBegined Then
                                CnnAccount.RollbackTrans()
                            End If
                            If PromptMsg <> "" Then
                                If Prompt Then
                                    MsgBox(PromptMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                End If
                            End If
                            Return False
                        End If

                    End If

                    ' DelFile is called with the window while the transaction is still open, after
                    ' all row deletes and cascades have succeeded.
                    DelFile(Form.DataWindow1)

                    ' The success entry is written before the commit, using the template name,
                    ' FBillNo and internal ID.
                    EasyUser.WriteOperateLog("删除" & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "成功", 0)

                    If AutoCommitTrans AndAlso CnnAccount.TransBegined Then
                        CnnAccount.CommitTrans()
                    End If
                    MyErrInfo2 = Nothing

                    ' The success box needs both Prompt and AutoCommitTrans, so a call that leaves
                    ' the commit to its caller reports nothing.
                    If Prompt Then
                        If AutoCommitTrans Then
                            MsgBox(Form.DataWindow1.TemplateName & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt9", "删除成功！"), MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End If
                    End If
                    Return True
                ElseIf CnnAccount.TransBegined Then
                    CnnAccount.RollbackTrans()
                End If
                MyErrInfo2 = Nothing
            Catch ex As Exception
                If CnnAccount.TransBegined Then
                    CnnAccount.RollbackTrans()
                End If

                EasyUser.WriteOperateLog("删除" & Form.DataWindow1.TemplateName & "：" & Form.DataWindow1.BaseItemValue("FBillNo") & "，内码：" & Form.DataWindow1.CurDataID & "失败", 0)

                PromptMsg = "单据删除失败，错误信息：" & ex.Message
                If Prompt Then
                    MsgBox(PromptMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' Deletes one bill by template and ID for callers with no open form. After the history-account
    ''' check and the permission check for cmdDelete, it builds a hidden BillManagerForm and loads
    ''' the template read-only with its commands. It then raises the Load event as a visible form
    ''' would, moves to BillID and delegates to the form overload with the same arguments. Cascaded
    ''' deletes come through here.
    ''' </summary>
    Function DeleteBill(ByVal TemplateID As String, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, _
            Optional ByVal AutoCommitTrans As Boolean = True, _
            Optional ByVal chkSyn As Boolean = True, _
            Optional ByRef PromptMsg As String = Nothing _
            ) As Boolean
        If CnnAccount Is CnnMain = False Then
            If Prompt Then
                MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                        EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdDelete", Prompt, PromptMsg, 0) Then
            Exit Function
        End If

        Dim frmSplash1 As New frmSplash
        frmSplash1.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash1.Show()
        frmSplash1.Refresh()

        Dim BillMng As New BillManagerForm
        BillMng.TemplateID = TemplateID
        BillMng.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillMng.DataWindow1, True)

        ' Commands are loaded before the delete because the form overload reads the Category, Text
        ' and UserData of cmdDelete, cmdDisable and cmdCheck1.
        LoadCommand(BillMng, TemplateID)

        Dim DwLoadEvent As New EventHandler.LoadEventArgs
        DwLoadEvent._DataWindow = BillMng.DataWindow1
        DwLoadEvent._TemplateID = TemplateID
        IEventHandler._Load(BillMng, DwLoadEvent)
        DwLoadEvent = Nothing

        BillMng.DataWindow1.MoveToRecord(BillID)

        ' The result and PromptMsg come straight from the form overload, and the form and splash
        ' are disposed afterwards whatever it returned.
        DeleteBill = DeleteBill(BillMng, Prompt, AutoCommitTrans, chkSyn, PromptMsg)

        BillMng.Dispose()
        BillMng = Nothing
        frmSplash1.Dispose()
        frmSplash1 = Nothing

    End Function

    ''' <summary>
    ''' Deletes the bills listed in Grid, only the selected rows unless OnlySelectedRow is False,
    ''' and returns how many were deleted. One hidden form is prepared once and moved to each bill
    ''' in turn. Each bill is deleted without prompts and commits on its own, so a failure leaves
    ''' earlier deletes in place and is simply not counted. BatchProcessing stays True for the whole
    ''' loop.
    ''' </summary>
    Function DeleteBill(ByVal TemplateID As String, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        Dim PromptMsg As String
        Dim i As Integer
        Dim Count As Integer
        Dim CountTo As Integer

        If CnnAccount Is CnnMain = False Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                    EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdDelete", True, PromptMsg, 0) Then
            Exit Function
        End If

        Dim frmSplash1 As New frmSplash
        frmSplash1.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash1.Show()
        frmSplash1.Refresh()

        BatchProcessing = True

        Dim BillMng As New BillManagerForm
        BillMng.TemplateID = TemplateID
        BillMng.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillMng.DataWindow1, True)

        LoadCommand(BillMng, TemplateID)

        Dim DwLoadEvent As New EventHandler.LoadEventArgs
        DwLoadEvent._DataWindow = BillMng.DataWindow1
        DwLoadEvent._TemplateID = TemplateID
        IEventHandler._Load(BillMng, DwLoadEvent)
        DwLoadEvent = Nothing

        ' CountTo is only the progress total. Example: five selected rows of which three delete
        ' give a final label of (5/5) and a return of 3.
        If OnlySelectedRow Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected = True Then
                    CountTo = CountTo + 1
                End If
            Next
        Else
            CountTo = Grid.Rows.Count
        End If

        ' Rows are visited from last to first. AndAlso binds tighter than Or, so the test reads
        ' Not OnlySelectedRow Or (i within row count AndAlso OnlySelectedRow AndAlso selected).
        ' That takes every row when OnlySelectedRow is False, otherwise the selected rows whose
        ' index is still within the grid.
        For i = Grid.Rows.Count - 1 To 0 Step -1
            If Not OnlySelectedRow Or i < Grid.Rows.Count AndAlso OnlySelectedRow AndAlso Grid.Rows(i).Selected Then
                ' The bill ID is read from the row's FBillID column in the primary buffer.
                BillMng.DataWindow1.MoveToRecord(Grid.Item(i, "FBillID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                If DeleteBill(BillMng, False, True, True, PromptMsg) Then
                    DeleteBill = DeleteBill + 1
                End If
                Count = Count + 1
                frmSplash1.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModFunctionLibs.String1", "正在删除单据，已完成") & "(" & Count & "/" & CountTo & ")..."
                frmSplash1.Refresh()
            End If
        Next

        BillMng.Dispose()
        BillMng = Nothing

        frmSplash1.Dispose()
        frmSplash1 = Nothing

        BatchProcessing = False
    End Function

    ''' <summary>
    ''' Deletes the bills whose IDs are in dt's FBillID column, in row order. It uses the same
    ''' shared hidden form, silent per-bill commits and success count as the grid overload. An empty
    ''' table deletes nothing and returns 0.
    ''' </summary>
    Function DeleteBill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        Dim PromptMsg As String
        Dim i As Integer

        If CnnAccount Is CnnMain = False Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                    EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdDelete", True, PromptMsg, 0) Then
            Exit Function
        End If

        Dim frmSplash1 As New frmSplash
        frmSplash1.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        frmSplash1.Show()
        frmSplash1.Refresh()

        BatchProcessing = True

        Dim BillMng As New BillManagerForm
        BillMng.TemplateID = TemplateID
        BillMng.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillMng.DataWindow1, True)

        LoadCommand(BillMng, TemplateID)

        Dim DwLoadEvent As New EventHandler.LoadEventArgs
        DwLoadEvent._DataWindow = BillMng.DataWindow1
        DwLoadEvent._TemplateID = TemplateID
        IEventHandler._Load(BillMng, DwLoadEvent)
        DwLoadEvent = Nothing

        For i = 0 To dt.Rows.Count - 1
            BillMng.DataWindow1.MoveToRecord(dt.Rows(i)("FBillID"))
            If DeleteBill(BillMng, False, True, True, PromptMsg) Then
                DeleteBill = DeleteBill + 1
            End If
            ' The progress label shows the row position i + 1 out of the table's row count,
            ' counting failed bills too.
            frmSplash1.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModFunctionLibs.String1", "正在删除单据，已完成") & "(" & i + 1 & "/" & dt.Rows.Count & ")..."
            frmSplash1.Refresh()
        Next

        BillMng.Dispose()
        BillMng = Nothing

        frmSplash1.Dispose()
        frmSplash1 = Nothing

        BatchProcessing = False
    End Function

#End Region

    ''' <summary>
    ''' Resolves a grid of TemplateID to its FGridID by matching GridName first against FName and
    ''' then against FUpdateTableName; -1 means neither matched. Example: a grid passed by its
    ''' update table name alone is found by the second query.
    ''' </summary>
    Function GetGridID(ByVal TemplateID As String, ByVal GridName As String) As Integer
        Dim dr As DataRow = CnnMain.GetSingleRow("Select FGridID from t_m_ctl_grid Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FName='" & Replace(GridName, "'", "''") & "'")
        If dr IsNot Nothing Then
            Return dr("FGridID")
        End If

        dr = CnnMain.GetSingleRow("Select FGridID from t_m_ctl_grid Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FUpdateTableName='" & Replace(GridName, "'", "''") & "'")
        If dr IsNot Nothing Then
            Return dr("FGridID")
        End If

        Return -1
    End Function

End Module
