''' <summary>
''' Drives the approval workflow of a bill or basic-data record: approving it at the last step,
''' handing it on to a later step, sending it back to its creator, and working out who the next
''' approvers are. A record's workflow configuration is found through the t_OA_DocInfo row matching
''' QueryType and QueryID. Its progress is kept in the t_OA_Files row keyed "QueryID-ID", whose
''' FCheckStep holds the current step. Each action closes the actor's t_OA_TaskMsg entry, logs a
''' t_OA_FileExamines row and updates t_OA_Files. It then writes step results into the record's own
''' table through FillDataToFile and raises an after-event on IEventHandler with a read-only data
''' window on the record before committing. Approver lists are tab-separated
''' "G&lt;group&gt;U&lt;user&gt;" strings built by AddLeader and AddChild.
''' </summary>
Module ModFc
    ''' <summary>
    ''' Approves the record as its last approver, or refuses with a message while the workflow still
    ''' needs another step; returns True only after the whole update commits.
    ''' </summary>
    Public Function ExamineOKAndFinish(ByVal QueryType As Easy.Win.EasyWhere.QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer, ByVal OrgID As String, ByVal CheckComment As String, ByRef ReturnMsg As String) As Boolean
        '环节全部完成
        Dim DeptID As Integer = Val(Mid(OrgID, 2))
        ' OrgID is read as "G<dept>U<emp>": for "G12U34", Val(Mid(OrgID, 2)) stops at the U and
        ' gives DeptID 12, and the text after the first U gives EmpID 34.
        Dim EmpID As Integer = Mid(OrgID, InStr(OrgID, "U") + 1)

        Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & QueryType & " And FSrcID='" & EasyFC.SQLEncode(QueryID) & "'")
        ' The progress row of a record is keyed by the template or item-class ID and the record ID
        ' joined with a hyphen, e.g. "B01-42".
        Dim FileID As String = QueryID & "-" & ID
        ' A missing or null step counts as step 0.
        Dim CurStep As Short = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")

        Dim UpdateTableName As String
        ' Bills keep their data in the form's update table, other item classes in their SQL table;
        ' the condition checks and FillDataToFile work on this table.
        If QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill Then
            UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(QueryID) & "'")
        Else
            UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(QueryID) & "'")
        End If

        Dim NeedNextChk As Boolean = True
        ' There is no further step when the current step is the last configured one; with no steps
        ' at all the max falls back to -1, so any CurStep of 0 or more ends the flow here.
        If CurStep >= Cnn.GetSingleValue("Select IsNull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "'") Then
            NeedNextChk = False
        ElseIf Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1) Then
            NeedNextChk = Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & DeptID) <> "" OrElse Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & EmpID) <> ""
        End If

        If NeedNextChk Then
            Dim drNextStepInfo As DataRow = Cnn.GetSingleRow("Select FMustProc,FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1)
            ' If the next step is flagged FMustProc and CheckMustProcConditionSQL returns True for
            ' this record, no further step is needed.
            If (Not drNextStepInfo Is Nothing AndAlso CBool(drNextStepInfo("FMustProc")) AndAlso CheckMustProcConditionSQL(UpdateTableName, ID, drNextStepInfo("FMustProcConditionSQL"))) Then
                NeedNextChk = False
            End If
            ' Later steps flagged both FMustProc and FOptional are tested in step order; each one
            ' whose condition holds turns the need back on, and the first that fails ends the
            ' scan, so only an unbroken run of passing steps counts.
            Dim dtOptionChk As DataTable = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CurStep + 1 & " order by FStep")
            For Each drNextStepInfo In dtOptionChk.Rows
                If Not CheckMustProcConditionSQL(UpdateTableName, ID, drNextStepInfo("FMustProcConditionSQL")) Then
                    Exit For
                End If
                NeedNextChk = True
            Next
            dtOptionChk.Dispose()
            dtOptionChk = Nothing
            ' Still needing a step means this approver may not finish: the function returns False
            ' with the message before any data is changed or a transaction is opened.
            If NeedNextChk Then
                ReturnMsg = "对不起，此次业务必须提交上级进行审批！"
                Exit Function
            End If
        End If

        ' Joins a transaction the caller already began instead of starting another.
        If Not Cnn.TransBegined Then
            Cnn.BeginTrans()
        End If
        Try
            Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FMsgType='BillExaming' And FReceiverID='G" & DeptID & "U" & EmpID & "'")
            ' Logs the approval with result 1 and FFinal=1 at the current step, under the
            ' logged-in user's real name.
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep,FFinal)Values('" & EasyFC.SQLEncode(FileID) & "','" & DocInfoID & "',1,'G" & DeptID & "U" & EmpID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "',getdate(),'" & EasyFC.SQLEncode(CheckComment) & "'," & CurStep & ",1)")
            If NeedNextChk Then
                Cnn.Execute("Update t_OA_Files set FCheckState='" & IIf(DocInfoID <> "", "Step", "") & "Passing',FCheckerID='',FCheckStep=" & CurStep & " Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
            Else
                ' Marks the file as passing and clears its checker, leaving the step number
                ' unchanged.
                Cnn.Execute("Update t_OA_Files set FCheckState='Passing',FCheckerID='',FCheckStep=" & CurStep & " Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
            End If
            ' Writes the current step's result columns and, because Final is True, also sets the
            ' record's final-state column.
            FillDataToFile(DocInfoID, ID, UpdateTableName, CurStep, CheckComment, True, True)

            Dim EventArgs As New EventHandler.ExaminePassEventArgs()
            EventArgs.m_QueryType = QueryType
            EventArgs.m_QueryID = QueryID
            ' Bills open in a bill data window, other item classes in a basic data window, both
            ' handled through the shared DataWindow type.
            Dim BillForm As Easy.Win.MiriBex.DataWindow = If(QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill, New Easy.Win.MiriBex.BillDataWindow(), CType(New Easy.Win.EasyBase.BasicDataWindow(), Easy.Win.MiriBex.DataWindow))
            Try
                BillForm.LoadTemplate(QueryID)
                BillForm.SetReadOnly(True)
                BillForm.MoveToRecord(ID)
                EventArgs.m_DataForm = BillForm
                ' The sender of the message addressed to this approver is reported to handlers as
                ' the party the record came from.
                EventArgs.m_FromID = Cnn.GetSingleValue("Select FSenderID from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FReceiverID='G" & DeptID & "U" & EmpID & "'")
                EventArgs.m_FromName = Cnn.GetSingleValue("Select FSenderName from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FReceiverID='G" & DeptID & "U" & EmpID & "'")
                IEventHandler._AfterExaminePass(EventArgs)
                EventArgs = Nothing
            Finally
                ' The window is disposed even when loading it or a handler throws; the exception
                ' then reaches the outer Catch, which rolls back.
                BillForm.Dispose()
                BillForm = Nothing
            End Try
            Cnn.CommitTrans()
            Return True
        Catch e As Exception
            ' Any failure undoes every update above and returns False with the error text in
            ' ReturnMsg.
            Cnn.RollbackTrans()
            ReturnMsg = "审批错误，信息：" & e.Message
        End Try
    End Function

    ''' <summary>
    ''' Works out who should receive the next approval step and returns the tab-separated IDs, two
    ''' tabs, then the tab-separated names, e.g.
    ''' "G3U5&lt;tab&gt;G3U7&lt;tab&gt;&lt;tab&gt;NameA&lt;tab&gt;NameB". It returns "" when no
    ''' further step is needed, and Nothing when there is no workflow or no recipient name.
    ''' </summary>
    Public Function GetExamineReferToOrg(ByVal QueryType As Easy.Win.EasyWhere.QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer) As String
        Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & QueryType & " And FSrcID='" & EasyFC.SQLEncode(QueryID) & "'")
        If DocInfoID = "" Then
            Exit Function
        End If

        Dim FileID As String = QueryID & "-" & ID
        ' The organisation is taken from the file's current checker rather than passed in, and
        ' both IDs are split from it as in ExamineOKAndFinish.
        Dim CheckerID As String = Cnn.GetSingleValue("Select FCheckerID from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
        Dim cdeptid As Integer = Val(Mid(CheckerID, 2))
        Dim cempid As Integer = Mid(CheckerID, InStr(CheckerID, "U") + 1)
        Dim CurStep As Short = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
        ' NextStep starts at the step after the current one and moves past passing optional
        ' mandatory steps below.
        Dim NextStep As Short = CurStep + 1

        Dim UpdateTableName As String
        If QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill Then
            UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(QueryID) & "'")
        Else
            UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(QueryID) & "'")
        End If

        Dim NeedNextChk As Boolean = True
        ' These are the same end-of-flow and direct-leader tests as in ExamineOKAndFinish, applied
        ' to the current checker.
        If CurStep >= Cnn.GetSingleValue("Select IsNull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "'") Then
            NeedNextChk = False
        ElseIf Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1) Then
            NeedNextChk = Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & cdeptid) <> "" OrElse Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & cempid) <> ""
        End If

        If NeedNextChk Then
            Dim drNextStep As DataRow = Cnn.GetSingleRow("Select FMustProc,FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1)
            If (Not drNextStep Is Nothing AndAlso CBool(drNextStep("FMustProc")) AndAlso CheckMustProcConditionSQL(UpdateTableName, ID, drNextStep("FMustProcConditionSQL"))) Then
                NeedNextChk = False
            End If
            Dim dtOptionChk As DataTable = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CurStep + 1 & " order by FStep")
            ' Each consecutive optional mandatory step whose condition holds moves NextStep on by
            ' one: with CurStep 2 and steps 4 and 5 both passing, NextStep ends at 5; if step 4
            ' fails, it stays at 3.
            For Each drNextStep In dtOptionChk.Rows
                If Not CheckMustProcConditionSQL(UpdateTableName, ID, drNextStep("FMustProcConditionSQL")) Then
                    Exit For
                End If
                NextStep += 1
                NeedNextChk = True
            Next
            dtOptionChk.Dispose()
            dtOptionChk = Nothing
        End If
        If Not NeedNextChk Then
            Return ""
        End If

        Dim ToID As String, ToName As String
        ' A direct-leader step goes to the leader of the current checker's user; otherwise the
        ' step's configured organisations are used.
        If Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & NextStep) Then
            AddLeader("U" & cempid, ToID, ToName)
        Else
            ' Each configured entry is its type letter followed by its ID, so a user comes back
            ' like "U5" and a group like "G3".
            Dim dtNextStepOrg As DataTable = Cnn.GetDataTable("Select FOrgnizeID=FOrgnizeType+cast(FOrgnizeID as varchar(10)) from t_OA_DocChkStepOrg Where FDocInfoID='" & DocInfoID & "' And FStep=" & NextStep)
            If dtNextStepOrg.Rows.Count > 0 Then
                Dim drToOrg As DataRow
                For Each drToOrg In dtNextStepOrg.Rows
                    ' A user entry is added as it stands, with its employee name looked up from
                    ' the digits after the U; any other entry is expanded into every user of that
                    ' group and its subgroups.
                    If InStr(drToOrg("FOrgnizeID"), "U") > 0 Then
                        ToID &= IIf(ToID <> "", vbTab, "") & drToOrg("FOrgnizeID")
                        ToName &= IIf(ToName <> "", vbTab, "") & Cnn.GetSingleValue("Select e.FName from t_User a Inner Join t_Employee e on a.FEmpID=e.FID Where a.FID=" & Mid(drToOrg("FOrgnizeID"), InStr(drToOrg("FOrgnizeID"), "U") + 1))
                    Else
                        AddChild(Mid(drToOrg("FOrgnizeID"), 2), ToID, ToName)
                    End If
                Next
            Else
                ' When no organisations are configured for the step, the leader is used as a
                ' fallback.
                AddLeader("U" & cempid, ToID, ToName)
            End If
        End If
        ' When no recipient was found, the function falls through and returns Nothing.
        If ToName <> "" Then
            Return ToID & vbTab & vbTab & ToName
        End If
    End Function

    ''' <summary>
    ''' Appends each user of GroupID and of every group below it to the tab-separated ID and name
    ''' lists, depth first. Child groups are visited in FIndex order before the group's own members
    ''' are added, so members of subgroups come first.
    ''' </summary>
    Private Sub AddChild(ByVal GroupID As Integer, ByRef LeaderID As String, ByRef LeaderName As String)
        Dim dtChildGroup As DataTable = Cnn.GetDataTable("Select FID,FGroupName from t_UserGroup Where FParentID=" & GroupID & " Order By FIndex")
        Dim drGroup As DataRow
        For Each drGroup In dtChildGroup.Rows
            ' Recursion stops at groups with no children.
            AddChild(drGroup("FID"), LeaderID, LeaderName)
        Next
        dtChildGroup.Dispose()
        dtChildGroup = Cnn.GetDataTable("Select a.FUserID,e.FName from t_UserGroupRelation a Inner Join t_User u on a.FUserID=u.FID Inner Join t_Employee e on u.FEmpID=e.FID Where a.FUserGroupID=" & GroupID & " Order By a.FIndex")
        Dim drUser As DataRow
        For Each drUser In dtChildGroup.Rows
            ' Each user is listed under the group it was found in, e.g. "G3U7".
            LeaderID &= IIf(LeaderID <> "", vbTab, "") & "G" & GroupID & "U" & drUser("FUserID")
            LeaderName &= IIf(LeaderName <> "", vbTab, "") & drUser("FName")
        Next
        dtChildGroup.Dispose()
        dtChildGroup = Nothing
    End Sub

    ''' <summary>
    ''' Appends the leader of a user ("U&lt;n&gt;") or a group ("G&lt;n&gt;") to the tab-separated
    ''' ID and name lists; the leader is itself stored as a user or group ID string.
    ''' </summary>
    Private Sub AddLeader(ByVal ID As String, ByRef retLeaderID As String, ByRef retLeaderName As String)
        Dim LeaderID As String
        If Left(ID, 1) = "U" Then
            LeaderID = Cnn.GetSingleValue("Select FLeaderID from t_User Where FID=" & Val(Mid(ID, 2)))
            ' A user with no personal leader takes the leader of a group they belong to that has
            ' one.
            If LeaderID = "" Then
                LeaderID = Cnn.GetSingleValue("Select FLeaderID from t_UserGroupRelation a left outer join t_UserGroup b on a.FUserGroupID=b.FID Where a.FUserID=" & Val(Mid(ID, 2)) & " And IsNull(b.FLeaderID,'')<>''")
            End If
        Else
            LeaderID = Cnn.GetSingleValue("Select FLeaderID from t_UserGroup Where FID=" & Val(Mid(ID, 2)))
        End If
        Dim LeaderName As String
        ' Only a user leader gets a name here; for a group leader the names come from its members
        ' below.
        If InStr(LeaderID, "U") > 0 Then
            LeaderName = Cnn.GetSingleValue("Select e.FName from t_User a Inner Join t_Employee e on a.FEmpID=e.FID Where a.FID=" & Mid(LeaderID, InStr(LeaderID, "U") + 1))
        End If
        If LeaderID <> "" Then
            ' An ID that is its own leader adds nothing.
            If LeaderID = ID Then
                Exit Sub
            End If
            If Left(LeaderID, 1) = "U" Then
                ' A user leader is listed once for each group with an ID above 2 that they belong
                ' to, repeating the same name: leader "U9" in groups 3 and 5 adds "G3U9<tab>G5U9"
                ' and the name twice.
                Dim dtGroupByUser As DataTable = cnn.GetDataTable("Select a.FUserGroupID,b.FGroupName,e.FName from t_UserGroupRelation a inner join t_UserGroup b on a.FUserGroupID=b.FID Inner Join t_User u on a.FUserID=u.FID Inner Join t_Employee e on u.FEmpID=e.FID Where a.FUserID=" & Val(Mid(LeaderID, 2)) & " And a.FUserGroupID>2")
                For Each drUserGroup As DataRow In dtGroupByUser.Rows
                    retLeaderID &= IIf(retLeaderID <> "", vbTab, "") & "G" & drUserGroup("FUserGroupID") & LeaderID
                    retLeaderName &= IIf(retLeaderName <> "", vbTab, "") & LeaderName
                Next
                dtGroupByUser.Dispose()
                dtGroupByUser = Nothing
            Else
                ' A group leader stands for every member of that group, each added as the group
                ' ID, "U" and the user ID, e.g. "G4U12".
                Dim dtUser As DataTable = cnn.GetDataTable("Select a.FUserID,e.FName from t_UserGroupRelation a Inner Join t_User u on a.FUserID=u.FID Inner Join t_Employee e on u.FEmpID=e.FID Where a.FUserGroupID=" & Val(Mid(LeaderID, 2)))
                For Each drUser As DataRow In dtUser.Rows
                    retLeaderID &= IIf(retLeaderID <> "", vbTab, "") & LeaderID & "U" & drUser("FUserID")
                    retLeaderName &= IIf(retLeaderName <> "", vbTab, "") & drUser("FName")
                Next
                dtUser.Dispose()
                dtUser = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Approves the current step and hands the record to ToOrgID at the next step; returns True
    ''' once the whole update commits.
    ''' </summary>
    Public Function ExamineReferToNextStep(ByVal QueryType As Easy.Win.EasyWhere.QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer, ByVal CheckComment As String, ByVal OrgID As String, ByVal ToOrgID As String, ByRef ReturnMsg As String) As Boolean
        Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & QueryType & " And FSrcID='" & EasyFC.SQLEncode(QueryID) & "'")
        Dim FileID As String = QueryID & "-" & ID
        Dim CurStep As Short = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
        Dim UpdateTableName As String
        If QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill Then
            UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(QueryID) & "'")
        Else
            UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(QueryID) & "'")
        End If
        ' Starts at the step after the current one and, as in GetExamineReferToOrg, moves ahead
        ' one for each consecutive optional mandatory step whose condition holds; the last-step
        ' and direct-leader tests are not repeated here.
        Dim ToStep As Short = CurStep + 1
        Dim dtMustProcOption As DataTable = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CurStep + 1 & " order by FStep")
        For Each drNextStep As DataRow In dtMustProcOption.Rows
            If Not CheckMustProcConditionSQL(UpdateTableName, ID, drNextStep("FMustProcConditionSQL")) Then
                Exit For
            End If
            ToStep += 1
        Next
        dtMustProcOption.Dispose()
        dtMustProcOption = Nothing
        ' Failures in the lookups above happen before the Try, so they reach the caller as
        ' exceptions instead of being reported through ReturnMsg.
        If Not Cnn.TransBegined Then
            Cnn.BeginTrans()
        End If
        Try
        Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FMsgType='BillExaming' And FReceiverID='" & EasyFC.SQLEncode(OrgID) & "'")
        ' Logged as approved (result 1) at the step being left, without the final flag.
        Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)Values('" & EasyFC.SQLEncode(FileID) & "','" & DocInfoID & "',1,'" & EasyFC.SQLEncode(OrgID) & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "',getdate(),'" & EasyFC.SQLEncode(CheckComment) & "'," & CurStep & ")")
        ' The new checker and target step stored here are what GetExamineReferToOrg reads on the
        ' next referral.
        Dim sUpdateChecker As String = "Update t_OA_Files set FCheckerID='" & EasyFC.SQLEncode(ToOrgID) & "',FCheckStep=" & ToStep & " Where FFileID='" & EasyFC.SQLEncode(FileID) & "'"
        Cnn.Execute(sUpdateChecker)
        ' The recipient's display name is looked up from the digits after the first U of ToOrgID.
        Dim ToOrgName As String = EasyUser.GetLoginUserRealName(Mid(ToOrgID, InStr(ToOrgID, "U") + 1))
        ' A new approval message is created only when the recipient has no unfinished one for this
        ' record, so repeated referrals do not stack messages.
        If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FReceiverID='" & EasyFC.SQLEncode(ToOrgID) & "' And FMsgState<>'Finish'") = 0 Then
            Dim tBusinessName As String
            If QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill Then
                tBusinessName = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(QueryID) & "'")
            Else
                tBusinessName = Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(QueryID) & "'")
            End If
            ' Each message gets a new braced upper-case GUID as its ID and starts in state
            ' NotArrive.
            sUpdateChecker = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFlowID,FBusinessName,FContent,FReceiverID,FReceiverName,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)Values('{" & System.Guid.NewGuid().ToString().ToUpper() & "}','" & EasyFC.SQLEncode(QueryID) & "','" & ID & "','" & EasyFC.SQLEncode(tBusinessName) & "','审批','" & EasyFC.SQLEncode(ToOrgID) & "','" & EasyFC.SQLEncode(ToOrgName) & "','" & EasyFC.SQLEncode(OrgID) & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "',getdate(),'NotArrive','BillExaming')"
            Cnn.Execute(sUpdateChecker)
        End If
        ' Writes this step's result columns as a pass; the final-state column is left alone.
        FillDataToFile(DocInfoID, ID, UpdateTableName, CurStep, CheckComment, True)
        ' Clears the temporary comment held on the file.
        Cnn.Execute("Update t_OA_Files set FTempChkCmt=null Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")

        '审批通过
        Dim EventArgs As New EventHandler.ExamineSubmitEventArgs()
        EventArgs.m_QueryType = QueryType
        EventArgs.m_QueryID = QueryID
        Dim BillForm As Easy.Win.MiriBex.DataWindow = If(QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill, New Easy.Win.MiriBex.BillDataWindow(), CType(New Easy.Win.EasyBase.BasicDataWindow(), Easy.Win.MiriBex.DataWindow))
        BillForm.LoadTemplate(QueryID)
        BillForm.SetReadOnly(True)
        BillForm.MoveToRecord(ID)
        EventArgs.m_DataForm = BillForm
        EventArgs.m_FromID = Cnn.GetSingleValue("Select FSenderID from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FReceiverID='" & EasyFC.SQLEncode(OrgID) & "'")
        EventArgs.m_FromName = Cnn.GetSingleValue("Select FSenderName from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FReceiverID='" & EasyFC.SQLEncode(OrgID) & "'")
        ' Handlers receive both the step left and the step entered, which can differ by more than
        ' one.
        EventArgs.m_FromExamineStep = CurStep
        EventArgs.m_ToID = ToOrgID
        EventArgs.m_ToName = ToOrgName
        EventArgs.m_ToExamineStep = ToStep
        IEventHandler._AfterExamineSubmit(EventArgs)
        EventArgs = Nothing
        BillForm.Dispose()
        BillForm = Nothing
        Cnn.CommitTrans()
        Return True
        Catch e As Exception
            Cnn.RollbackTrans()
            ReturnMsg = "审批错误，信息：" & e.Message
        End Try
    End Function

    ''' <summary>
    ''' Rejects the record at the current step and sends it back to its creator for revision;
    ''' returns True once the whole update commits.
    ''' </summary>
    Public Function ExamineReturn(ByVal QueryType As Easy.Win.EasyWhere.QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer, ByVal OrgID As String, ByVal CheckComment As String, ByRef ReturnMsg As String) As Boolean
        Try
            Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & QueryType & " And FSrcID='" & EasyFC.SQLEncode(QueryID) & "'")
            Dim FileID As String = QueryID & "-" & ID
            Dim CurStep As Short = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
            Dim UpdateTableName As String
            If QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill Then
                UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(QueryID) & "'")
            Else
                UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(QueryID) & "'")
            End If
            Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FMsgType='BillExaming' And FReceiverID='" & EasyFC.SQLEncode(OrgID) & "'")
            ' Logged with result 0 at the step being rejected.
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)Values('" & EasyFC.SQLEncode(FileID) & "','" & DocInfoID & "',0,'" & EasyFC.SQLEncode(OrgID) & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "',getdate(),'" & EasyFC.SQLEncode(CheckComment) & "'," & CurStep & ")")
            ' The file goes back to step 0 with no checker and state Return, so the next
            ' submission starts the flow from the beginning.
            Cnn.Execute("Update t_OA_Files set FCheckState='Return',FCheckerID='',FCheckStep=0 Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
            ' Step result columns are only written when a workflow exists for this source.
            If DocInfoID <> "" Then
                FillDataToFile(DocInfoID, ID, UpdateTableName, CurStep, CheckComment, False)
            End If
            Cnn.Execute("Update t_OA_Files set FTempChkCmt=null Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
            Dim CreatorID As String = Cnn.GetSingleValue("Select FCreatorID from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
            Dim CreatorName As String = Cnn.GetSingleValue("Select FCreatorName from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(FileID) & "'")
            Dim tBusinessName As String
            If QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill Then
                tBusinessName = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(QueryID) & "'")
            Else
                tBusinessName = Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(QueryID) & "'")
            End If
            ' At most one unfinished return message per record is kept for the creator.
            If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FMsgType='BillReturn' And FMsgState<>'Finish'") = 0 Then
                Dim sUpdateSql As String = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFlowID,FBusinessName,FContent,FReceiverID,FReceiverName,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)Values('{" & System.Guid.NewGuid().ToString().ToUpper() & "}','" & EasyFC.SQLEncode(QueryID) & "','" & ID & "','" & EasyFC.SQLEncode(tBusinessName) & "','修改重审','" & EasyFC.SQLEncode(CreatorID) & "','" & EasyFC.SQLEncode(CreatorName) & "','" & EasyFC.SQLEncode(OrgID) & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "',getdate(),'NotArrive','BillReturn')"
                Cnn.Execute(sUpdateSql)
            End If
            ' Every step that writes into the record has its columns reset: state and ID to 0,
            ' name and comment to empty, time to null. The final-state column is also set to 0,
            ' e.g. "Update T set S1=0,N1='',S2=0,F=0 Where FBillID=42".
            Dim dtIntoDoc As DataTable = Cnn.GetDataTable("Select FStep,FIntoDoc,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FIntoDoc=1")
            Dim UpdateTable As String = ""
            Dim drStep As DataRow
            For Each drStep In dtIntoDoc.Rows
                If drStep("FChkStateIntoField") <> "" Then
                    UpdateTable &= IIf(UpdateTable <> "", ",", "") & drStep("FChkStateIntoField") & "=0"
                End If
                If drStep("FChkNameIntoField") <> "" Then
                    UpdateTable &= IIf(UpdateTable <> "", ",", "") & drStep("FChkNameIntoField") & "=''"
                End If
                If drStep("FChkCmtIntoField") <> "" Then
                    UpdateTable &= IIf(UpdateTable <> "", ",", "") & drStep("FChkCmtIntoField") & "=''"
                End If
                If drStep("FChkTimeIntoField") <> "" Then
                    UpdateTable &= IIf(UpdateTable <> "", ",", "") & drStep("FChkTimeIntoField") & "=null"
                End If
                If drStep("FChkIDIntoField") <> "" Then
                    UpdateTable &= IIf(UpdateTable <> "", ",", "") & drStep("FChkIDIntoField") & "=0"
                End If
            Next
            Dim FinalStateField As String = Cnn.GetSingleValue("Select FFinalStateIntoField from t_OA_DocInfo Where FDocInfoID='" & DocInfoID & "'")
            If FinalStateField <> "" Then
                UpdateTable &= IIf(UpdateTable <> "", ",", "") & FinalStateField & "=0"
            End If
            If UpdateTable <> "" Then
                UpdateTable = "Update " & UpdateTableName & " set " & UpdateTable & " Where FBillID=" & ID
                Cnn.Execute(UpdateTable)
            End If

            '单据退回
            Dim EventArgs As New EventHandler.ExamineReturnEventArgs()
            EventArgs.m_QueryType = QueryType
            EventArgs.m_QueryID = QueryID
            Dim BillForm As Easy.Win.MiriBex.DataWindow = If(QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Bill, New Easy.Win.MiriBex.BillDataWindow(), CType(New Easy.Win.EasyBase.BasicDataWindow(), Easy.Win.MiriBex.DataWindow))
            BillForm.LoadTemplate(QueryID)
            BillForm.SetReadOnly(True)
            BillForm.MoveToRecord(ID)
            EventArgs.m_DataForm = BillForm
            EventArgs.m_FromID = Cnn.GetSingleValue("Select FSenderID from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FReceiverID='" & EasyFC.SQLEncode(OrgID) & "'")
            EventArgs.m_FromName = Cnn.GetSingleValue("Select FSenderName from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(QueryID) & "' And FFlowID='" & ID & "' And FReceiverID='" & EasyFC.SQLEncode(OrgID) & "'")
            ' Handlers learn which step the record was rejected at.
            EventArgs.m_ExamineStep = CurStep
            IEventHandler._AfterExamineReturn(EventArgs)
            EventArgs = Nothing
            BillForm.Dispose()
            BillForm = Nothing
            Cnn.CommitTrans()
            Return True
        Catch e As Exception
            Cnn.RollbackTrans()
            ReturnMsg = "退回处理错误，信息：" & e.Message
        End Try
    End Function

    ''' <summary>
    ''' Copies one step's result into the record's own table. For the CurStep row with FIntoDoc set,
    ''' each configured column receives the pass flag, the logged-in user's name, the comment, the
    ''' current time or UserID. With Final, the document's final-state column is set to 1.
    ''' </summary>
    Public Sub FillDataToFile(ByVal DocInfoID As String, _
        ByVal ID As String, _
        ByVal UpdateTableName As String, _
        ByVal CurStep As Short, _
        ByVal CheckComment As String, _
        ByVal Pass As Boolean, _
        Optional ByVal Final As Boolean = False)
        Dim drChkstep As DataRow = Cnn.GetSingleRow("Select FIntoDoc,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep)
        Dim UpdateTable As String = ""
        ' A missing step row, or FIntoDoc turned off, leaves only the final-state column to write.
        If Not drChkstep Is Nothing AndAlso CBool(drChkstep("FIntoDoc")) Then
            If drChkstep("FChkStateIntoField") <> "" Then
                ' Columns are joined into one SET list: with state column S and time column T
                ' configured and Pass True, the statement becomes "Update <table> set
                ' S=1,T=getdate() Where FBillID=42".
                UpdateTable = drChkstep("FChkStateIntoField") & "=" & IIf(Pass, 1, 0)
            End If
            If drChkstep("FChkNameIntoField") <> "" Then
                UpdateTable &= IIf(UpdateTable <> "", ",", "") & drChkstep("FChkNameIntoField") & "='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "'"
            End If
            If drChkstep("FChkCmtIntoField") <> "" Then
                UpdateTable &= IIf(UpdateTable <> "", ",", "") & drChkstep("FChkCmtIntoField") & "='" & EasyFC.SQLEncode(CheckComment) & "'"
            End If
            If drChkstep("FChkTimeIntoField") <> "" Then
                UpdateTable &= IIf(UpdateTable <> "", ",", "") & drChkstep("FChkTimeIntoField") & "=getdate()"
            End If
            If drChkstep("FChkIDIntoField") <> "" Then
                UpdateTable &= IIf(UpdateTable <> "", ",", "") & drChkstep("FChkIDIntoField") & "=" & UserID
            End If
        End If
        If Final Then
            Dim FinalStateField As String = Cnn.GetSingleValue("Select FFinalStateIntoField from t_OA_DocInfo Where FDocInfoID='" & DocInfoID & "'")
            If FinalStateField <> "" Then
                UpdateTable &= IIf(UpdateTable <> "", ",", "") & FinalStateField & "=1"
            End If
        End If
        ' Nothing is executed when no column applies.
        If UpdateTable <> "" Then
            UpdateTable = "Update " & UpdateTableName & " set " & UpdateTable & " Where FBillID=" & ID
            Cnn.Execute(UpdateTable)
        End If
    End Sub

End Module
