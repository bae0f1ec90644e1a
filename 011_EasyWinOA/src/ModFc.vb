Imports Easy.Win.MiriBex
Imports Easy.Win.EasyWhere

Module ModFc
    Public Function ExamineOKAndFinish(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer, _
                    ByVal OrgID As String, ByVal CheckComment As String, ByRef ReturnMsg As String) As Boolean
        ' OrgID has the form G<group>U<user>, the same form rebuilt below as the receiver ID. Val
        ' reads the digits after the first character and stops at "U", so "G12U34" gives group 12.
        ' The next line takes everything after the "U", which gives user 34. When there is no "U",
        ' InStr returns 0, and the whole string is converted.
        Dim OrgGroupID As Integer = Val(Mid(OrgID, 2))
        Dim OrgEID As Integer = Mid(OrgID, InStr(OrgID, "U") + 1)
        ' Finds the approval-flow definition for this bill template or item class. Every step
        ' query below is filtered by this ID.
        Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & CInt(QueryType) & " And FSrcID='" + SQLEncode(QueryID) + "'")
        ' The OA file key joins the template or class ID and the record ID; "X" and 5 give "X-5".
        Dim FileID As String = QueryID & "-" & ID
        ' This is the step the file is currently at; a null step counts as 0.
        Dim CheckStep As Int16 = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" + SQLEncode(FileID) + "'")

        ' This table holds the business record. Condition checks and the checker-field writes in
        ' FillDataToFile run against it, keyed by FBillID.
        Dim UpdateTableName As String
        If QueryType = QueryTypeEnum.BillBase Then
            UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" + SQLEncode(QueryID) + "'")
        Else
            UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" + SQLEncode(QueryID) + "'")
        End If

        ' Decides whether approval must continue past the current step. True is the start value,
        ' and the checks below can only clear it.
        Dim NextStepHaveLeader As Boolean = True
        ' If no steps exist, max gives -1, so any step of 0 or more ends the flow. With steps
        ' 0..3, CheckStep 3 ends the flow, while CheckStep 1 goes on to examine step 2.
        If CheckStep >= Cnn.GetSingleValue("Select IsNull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "'") Then
            NextStepHaveLeader = False
        Else
            ' A next step of the "direct leader" kind only counts if the approver's group or user
            ' has a leader set; the group is tested first.
            If Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CheckStep + 1) Then
                NextStepHaveLeader = Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & OrgGroupID) <> "" OrElse Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & OrgEID) <> ""
            End If
        End If
        If NextStepHaveLeader Then
            ' The next step still counts only if it is marked must-process and its condition SQL
            ' holds for this record. The empty Then-branch leaves the flag as it is.
            Dim StepRow As DataRow = Cnn.GetSingleRow("Select FMustProc,FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CheckStep + 1)
            If StepRow IsNot Nothing AndAlso StepRow("FMustProc") AndAlso _
                    CheckMustProcConditionSQL(UpdateTableName, ID, StepRow("FMustProcConditionSQL")) Then
            Else
                NextStepHaveLeader = False
            End If
            ' Later steps that are both must-process and optional are scanned in step order. Each
            ' one whose condition holds forces a further step. The scan stops at the first one
            ' that fails, so a later passing step after a failing one is never reached.
            Dim tb As DataTable = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CheckStep + 1 & " order by FStep")
            For Each dr As DataRow In tb.Rows
                If Not CheckMustProcConditionSQL(UpdateTableName, ID, dr("FMustProcConditionSQL")) Then
                    Exit For
                Else
                    NextStepHaveLeader = True
                End If
            Next
            tb.Dispose() : tb = Nothing

            ' If a further step is required, the approval cannot be final. The function returns
            ' its default False with a message telling the user to submit to a superior instead.
            If NextStepHaveLeader Then
                ReturnMsg = "对不起，此次业务必须提交上级进行审批！"
                Exit Function
            End If
        End If

        ' A transaction already open on Cnn is reused rather than a new one begun. The commit or
        ' rollback below ends it either way.
        If Not Cnn.TransBegined Then Cnn.BeginTrans()
        Try
            ' Closes this approver's pending examining message for the record, so it leaves their
            ' task list.
            Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FMsgType='BillExaming' And FReceiverID='G" & OrgGroupID & "U" & OrgEID & "'")
            ' Records a passing result (1) for the current step, flagged final (1). The checker
            ' name is the logged-in user's real name.
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep,FFinal)" & _
                "Values('" & SQLEncode(FileID) & "','" & DocInfoID & "',1,'G" & OrgGroupID & "U" & OrgEID & "','" & SQLEncode(EasyUser.GetLoginUserRealName) & _
                "',getdate(),'" & SQLEncode(CheckComment) & "'," & CInt(CheckStep) & ",1)")
            If NextStepHaveLeader Then
                Cnn.Execute("Update t_OA_Files set FCheckState='" & IIf(DocInfoID <> "", "Step", "") & "Passing',FCheckerID='',FCheckStep=" & CheckStep & " Where FFileID='" & SQLEncode(FileID) & "'")
            Else
                ' Marks the file as passing, clears the current checker and keeps the step number
                ' where approval ended.
                Cnn.Execute("Update t_OA_Files set FCheckState='Passing',FCheckerID='',FCheckStep=" & CInt(CheckStep) & " Where FFileID='" & SQLEncode(FileID) & "'")
            End If

            ' Writes this step's checker fields into the business record. Because Final is True,
            ' it also sets the flow's final-state field to 1.
            FillDataToFile(DocInfoID, ID, UpdateTableName, CheckStep, CheckComment, True, True)

            Dim EventArgs As New EventHandler.ExaminePassEventArgs
            EventArgs.m_QueryType = QueryType
            EventArgs.m_QueryID = QueryID
            ' Bill templates load into a BillDataWindow and item classes into a BasicDataWindow.
            ' Either way the window is read-only and positioned on the record, so handlers can
            ' read its data.
            Dim bf As DataWindow = If(QueryType = QueryTypeEnum.BillBase, New BillDataWindow, CType(New Easy.Win.EasyBase.BasicDataWindow, DataWindow))
            Try
                bf.LoadTemplate(QueryID)
                bf.SetReadOnly(True)
                bf.MoveToRecord(ID)
                EventArgs.m_DataForm = bf
                ' The sender lookups ignore message state, so the message closed above is still
                ' found.
                EventArgs.m_FromID = Cnn.GetSingleValue("Select FSenderID from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FReceiverID='G" & OrgGroupID & "U" & OrgEID & "'")
                EventArgs.m_FromName = Cnn.GetSingleValue("Select FSenderName from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FReceiverID='G" & OrgGroupID & "U" & OrgEID & "'")
                ' A handler exception skips the commit. The Finally still disposes the window, and
                ' the outer Catch then rolls back.
                IEventHandler._AfterExaminePass(EventArgs)
                EventArgs = Nothing
            Finally
                bf.Dispose() : bf = Nothing
            End Try

            Cnn.CommitTrans()
            ' True is returned only after a successful commit.
            ExamineOKAndFinish = True
        Catch exp As Exception
            ' Any failure in the writes or the handler undoes them all. The exception text goes
            ' back to the caller through ReturnMsg.
            Cnn.RollbackTrans()
            ReturnMsg = "审批错误，信息：" & exp.Message
        End Try
    End Function

    ''' <summary>
    ''' Lists the candidate approvers for the file's next step, as tab-separated IDs, a double tab,
    ''' then tab-separated names. It returns "" when no further step is needed, and Nothing when the
    ''' flow is missing or no name was found.
    ''' </summary>
    Public Function GetExamineReferToOrg(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer) As String
        Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & CInt(QueryType) & " And FSrcID='" + SQLEncode(QueryID) + "'")
        If DocInfoID <> "" Then
            Dim FileID As String = QueryID & "-" & ID
            ' The approver is taken from the file's current checker, not from a caller argument.
            ' It is parsed the same way as OrgID in ExamineOKAndFinish.
            Dim CurChecker As String = Cnn.GetSingleValue("Select FCheckerID from t_OA_Files Where FFileID='" & SQLEncode(FileID) & "'")
            Dim CurReferOrigGroupID As Integer = Val(Mid(CurChecker, 2))
            Dim CurReferOrigEID As Integer = Mid(CurChecker, InStr(CurChecker, "U") + 1)
            Dim CurCheckStep As Int16 = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" & SQLEncode(FileID) & "'")
            ' FlowStep starts at the next step and moves forward once for each consecutive
            ' optional must-process step whose condition holds. From step 1, with steps 3 and 4
            ' both holding, it goes 2, 3, 4.
            Dim FlowStep As Int16 = CurCheckStep + 1
            Dim UpdateTableName As String
            If QueryType = QueryTypeEnum.BillBase Then
                UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" + SQLEncode(QueryID) + "'")
            Else
                UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" + SQLEncode(QueryID) + "'")
            End If

            Dim NextStepHaveLeader As Boolean = True
            ' These are the same end-of-flow, leader and must-process tests as in
            ' ExamineOKAndFinish. Here they also advance FlowStep to the step whose approvers are
            ' listed.
            If CurCheckStep >= Cnn.GetSingleValue("Select IsNull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "'") Then
                NextStepHaveLeader = False
            Else
                If Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurCheckStep + 1) Then
                    NextStepHaveLeader = Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & CurReferOrigGroupID) <> "" OrElse Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & CurReferOrigEID) <> ""
                End If
            End If
            If NextStepHaveLeader Then
                Dim StepRow As DataRow = Cnn.GetSingleRow("Select FMustProc,FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurCheckStep + 1)
                If StepRow IsNot Nothing AndAlso StepRow("FMustProc") AndAlso _
                        CheckMustProcConditionSQL(UpdateTableName, ID, StepRow("FMustProcConditionSQL")) Then
                Else
                    NextStepHaveLeader = False
                End If
                Dim tb As DataTable = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CurCheckStep + 1 & " order by FStep")
                For Each dr As DataRow In tb.Rows
                    If Not CheckMustProcConditionSQL(UpdateTableName, ID, dr("FMustProcConditionSQL")) Then
                        Exit For
                    Else
                        FlowStep = FlowStep + 1
                        NextStepHaveLeader = True
                    End If
                Next
                tb.Dispose() : tb = Nothing
            End If
            If Not NextStepHaveLeader Then Return ""

            Dim ReturnLeaderID, ReturnLeaderName As String
            ' A direct-leader step offers the leaders of the current checker's user.
            If Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & FlowStep) Then
                AddLeader("U" & CurReferOrigEID, ReturnLeaderID, ReturnLeaderName)
            Else
                ' The organisations configured for the step come back as type letter plus number,
                ' such as "U7" or "G3".
                Dim tb As DataTable = Cnn.GetDataTable("Select FOrgnizeID=FOrgnizeType+cast(FOrgnizeID as varchar(10)) from t_OA_DocChkStepOrg Where FDocInfoID='" & DocInfoID & "' And FStep=" & FlowStep)
                If tb.Rows.Count > 0 Then
                    For Each dr As DataRow In tb.Rows
                        ' A user entry is added as its own ID, such as "U7", with the employee
                        ' name. Anything else is treated as a group and expanded into the members
                        ' of that group and its subgroups.
                        If InStr(dr("FOrgnizeID"), "U") > 0 Then
                            ReturnLeaderID = ReturnLeaderID & IIf(ReturnLeaderID <> "", vbTab, "") & dr("FOrgnizeID")
                            ReturnLeaderName = ReturnLeaderName & IIf(ReturnLeaderName <> "", vbTab, "") & Cnn.GetSingleValue("Select e.FName from t_User a Inner Join t_Employee e on a.FEmpID=e.FID Where a.FID=" & Mid(dr("FOrgnizeID"), InStr(dr("FOrgnizeID"), "U") + 1))
                        Else
                            AddChild(Mid(dr("FOrgnizeID"), 2), ReturnLeaderID, ReturnLeaderName)
                        End If
                    Next
                Else
                    ' When the step names no organisations, it falls back to the current checker's
                    ' leaders.
                    AddLeader("U" & CurReferOrigEID, ReturnLeaderID, ReturnLeaderName)
                End If
            End If

            If ReturnLeaderName <> "" Then
                ' With two candidates the result looks like "G3U7\tG3U8\t\tN1\tN2". A caller can
                ' split on the double tab to separate IDs from names.
                Return ReturnLeaderID & vbTab & vbTab & ReturnLeaderName
            End If
        End If
    End Function

    ''' <summary>
    ''' Appends every member of a group tree to the two tab-separated lists. Subgroups, taken in
    ''' FIndex order, are expanded depth-first before the group's own members. For group 3 with
    ''' child group 5, the members of 5 therefore come first.
    ''' </summary>
    Private Sub AddChild(ByVal GroupID As Integer, ByRef LeaderID As String, ByRef LeaderName As String)
        Dim tb As DataTable = Cnn.GetDataTable("Select FID,FGroupName from t_UserGroup Where FParentID=" & GroupID & " Order By FIndex")
        For Each dr1 As DataRow In tb.Rows
            AddChild(dr1("FID"), LeaderID, LeaderName)
        Next
        tb.Dispose()

        tb = Cnn.GetDataTable("Select a.FUserID,e.FName from t_UserGroupRelation a Inner Join t_User u on a.FUserID=u.FID Inner Join t_Employee e on u.FEmpID=e.FID Where a.FUserGroupID=" & GroupID & " Order By a.FIndex")
        For Each dr2 As DataRow In tb.Rows
            ' Each member is entered as G<group>U<user> using the group being expanded, so one
            ' user can appear several times under different groups.
            LeaderID = LeaderID & IIf(LeaderID <> "", vbTab, "") & "G" & GroupID & "U" & dr2("FUserID")
            LeaderName = LeaderName & IIf(LeaderName <> "", vbTab, "") & dr2("FName")
        Next
        tb.Dispose() : tb = Nothing
    End Sub

    ''' <summary>
    ''' Appends the leader of a user ("U..") or a group (any other prefix) to the two lists. ID must
    ''' carry that one-letter prefix, because the number is read from the second character.
    ''' </summary>
    Private Sub AddLeader(ByVal ID As String, ByRef retLeaderID As String, ByRef retLeaderName As String)
        Dim LeaderID As String
        If Left(ID, 1) = "U" Then
            LeaderID = Cnn.GetSingleValue("Select FLeaderID from t_User Where FID=" & Val(Mid(ID, 2)))
            ' A user without a personal leader falls back to the leader of any group they belong
            ' to that has one set.
            If LeaderID = "" Then
                LeaderID = Cnn.GetSingleValue("Select FLeaderID from t_UserGroupRelation a left outer join t_UserGroup b on a.FUserGroupID=b.FID Where a.FUserID=" & Val(Mid(ID, 2)) & " And IsNull(b.FLeaderID,'')<>''")
            End If
        Else
            LeaderID = Cnn.GetSingleValue("Select FLeaderID from t_UserGroup Where FID=" & Val(Mid(ID, 2)))
        End If
        If LeaderID <> "" Then
            ' A user or group that is its own leader adds nothing.
            If LeaderID = ID Then Exit Sub
            If Left(LeaderID, 1) = "U" Then
                ' A user leader is listed once per group membership, as G<group>U<user>. Only
                ' memberships in groups numbered above 2 are included.
                Dim tb As DataTable = Cnn.GetDataTable("Select a.FUserGroupID,b.FGroupName,e.FName from t_UserGroupRelation a inner join t_UserGroup b on a.FUserGroupID=b.FID Inner Join t_User u on a.FUserID=u.FID Inner Join t_Employee e on u.FEmpID=e.FID Where a.FUserID=" & Val(Mid(LeaderID, 2)) & " And a.FUserGroupID>2")
                For Each dr As DataRow In tb.Rows
                    retLeaderID = retLeaderID & IIf(retLeaderID <> "", vbTab, "") & "G" & dr("FUserGroupID") & LeaderID
                    retLeaderName = retLeaderName & IIf(retLeaderName <> "", vbTab, "") & dr("FName")
                Next
                tb.Dispose() : tb = Nothing
            Else
                Dim tb As DataTable = Cnn.GetDataTable("Select a.FUserID,e.FName from t_UserGroupRelation a Inner Join t_User u on a.FUserID=u.FID Inner Join t_Employee e on u.FEmpID=e.FID Where a.FUserGroupID=" & Val(Mid(LeaderID, 2)))
                For Each dr As DataRow In tb.Rows
                    ' A group leader expands to every member of that group; for example "G4" with
                    ' user 9 gives "G4U9".
                    retLeaderID = retLeaderID & IIf(retLeaderID <> "", vbTab, "") & LeaderID & "U" & dr("FUserID")
                    retLeaderName = retLeaderName & IIf(retLeaderName <> "", vbTab, "") & dr("FName")
                Next
                tb.Dispose() : tb = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the current step and hands the file to ToOrgID for the next one. It records the
    ''' approval, moves the file's checker and step, queues a task message for the new approver and
    ''' raises the submit event.
    ''' </summary>
    Public Function ExamineReferToNextStep(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer, _
            ByVal CheckComment As String, _
            ByVal OrgID As String, ByVal ToOrgID As String, ByRef ReturnMsg As String) As Boolean
        Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & CInt(QueryType) & " And FSrcID='" + SQLEncode(QueryID) + "'")
        Dim FileID As String = QueryID & "-" & ID
        Dim CheckStep As Int16 = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" + SQLEncode(FileID) + "'")
        Dim UpdateTableName As String
        If QueryType = QueryTypeEnum.BillBase Then
            UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" + SQLEncode(QueryID) + "'")
        Else
            UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" + SQLEncode(QueryID) + "'")
        End If
        ' NextStep is computed the same way as FlowStep in GetExamineReferToOrg: one past the
        ' current step, plus one for each consecutive optional must-process step whose condition
        ' holds. These lookups run before the transaction and outside the Try.
        Dim NextStep As Int16 = CheckStep + 1
        Dim tb As DataTable = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CheckStep + 1 & " order by FStep")
        For Each dr As DataRow In tb.Rows
            If Not CheckMustProcConditionSQL(UpdateTableName, ID, dr("FMustProcConditionSQL")) Then
                Exit For
            Else
                NextStep = NextStep + 1
            End If
        Next
        tb.Dispose() : tb = Nothing

        If Not Cnn.TransBegined Then Cnn.BeginTrans()
        Try
        ' Here OrgID is used whole as the receiver ID, not split into group and user.
        Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FMsgType='BillExaming' And FReceiverID='" & SQLEncode(OrgID) & "'")
        ' Records a passing result at the current step. The step is not flagged final, so FFinal
        ' is left to its default.
        Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)" & _
            "Values('" & SQLEncode(FileID) & "','" & DocInfoID & "',1,'" & SQLEncode(OrgID) & "','" & SQLEncode(EasyUser.GetLoginUserRealName) & _
            "',getdate(),'" & SQLEncode(CheckComment) & "'," & CheckStep & ")")
        '由于审批可以途径其它部门，所以需修改当前文档的审核人，同时修改FCheckStep
        Dim s As String = "Update t_OA_Files set FCheckerID='" & SQLEncode(ToOrgID) & _
            "',FCheckStep=" & NextStep & " Where FFileID='" & SQLEncode(FileID) & "'"
        ' The new step number is written here. The next call on this file reads it as its
        ' CheckStep.
        Cnn.Execute(s)
        ' The recipient's real name is looked up from the user number after "U" in ToOrgID.
        Dim ReturnLeader As String = EasyUser.GetLoginUserRealName(Mid(ToOrgID, InStr(ToOrgID, "U") + 1))
        ' A new examining message is queued only when the recipient has no unfinished one for this
        ' record, which keeps repeated referrals from piling up duplicates.
        If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FReceiverID='" & SQLEncode(ToOrgID) & "' And FMsgState<>'Finish'") = 0 Then
            Dim BusinessName As String
            If QueryType = QueryTypeEnum.BillBase Then
                BusinessName = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" + SQLEncode(QueryID) + "'")
            Else
                BusinessName = Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" + SQLEncode(QueryID) + "'")
            End If
            s = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFlowID,FBusinessName,FContent,FReceiverID,FReceiverName,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)" & _
                "Values('{" & System.Guid.NewGuid.ToString.ToUpper & "}','" + SQLEncode(QueryID) + "','" & ID & "','" & SQLEncode(BusinessName) & "','审批','" & SQLEncode(ToOrgID) & "','" & SQLEncode(ReturnLeader) & "','" & SQLEncode(OrgID) & "','" & SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'NotArrive','BillExaming')"
            Cnn.Execute(s)
        End If

        ' Checker fields are written for the step just passed, not for NextStep. The record is not
        ' marked final.
        FillDataToFile(DocInfoID, ID, UpdateTableName, CheckStep, CheckComment, True)
        ' Clears the file's temporary check comment now that the comment has been recorded.
        Cnn.Execute("Update t_OA_Files set FTempChkCmt=null Where FFileID='" + SQLEncode(FileID) + "'")

        Dim EventArgs As New EventHandler.ExamineSubmitEventArgs
        EventArgs.m_QueryType = QueryType
        EventArgs.m_QueryID = QueryID
        Dim bf As DataWindow = If(QueryType = QueryTypeEnum.BillBase, New BillDataWindow, CType(New Easy.Win.EasyBase.BasicDataWindow, DataWindow))
        bf.LoadTemplate(QueryID)
        bf.SetReadOnly(True)
        bf.MoveToRecord(ID)
        EventArgs.m_DataForm = bf
        EventArgs.m_FromID = Cnn.GetSingleValue("Select FSenderID from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FReceiverID='" & SQLEncode(OrgID) & "'")
        EventArgs.m_FromName = CStr(Cnn.GetSingleValue("Select FSenderName from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FReceiverID='" & SQLEncode(OrgID) & "'"))
        ' Handlers receive both the step left and the step entered, along with the sender of the
        ' message being closed.
        EventArgs.m_FromExamineStep = CheckStep
        EventArgs.m_ToID = ToOrgID
        EventArgs.m_ToName = ReturnLeader
        EventArgs.m_ToExamineStep = NextStep
        IEventHandler._AfterExamineSubmit(EventArgs)
        EventArgs = Nothing
        bf.Dispose() : bf = Nothing
        Cnn.CommitTrans()
        ExamineReferToNextStep = True
        Catch exp As Exception
            Cnn.RollbackTrans()
            ReturnMsg = "审批错误，信息：" & exp.Message
        End Try
    End Function

    ''' <summary>
    ''' Rejects the record. It logs a failing result, sends the file back to step 0 with state
    ''' Return, notifies the creator and clears every checker and final-state field the flow writes
    ''' into the record.
    ''' </summary>
    Public Function ExamineReturn(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer, _
            ByVal OrgID As String, ByVal CheckComment As String, ByRef ReturnMsg As String) As Boolean
        ' No transaction is begun here, so the commit and rollback at the end act on whatever
        ' transaction Cnn already has open.
        Try
            Dim DocInfoID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FSrcType=" & CInt(QueryType) & " And FSrcID='" + SQLEncode(QueryID) + "'")
            Dim FileID As String = QueryID & "-" & ID
            Dim CheckStep As Int16 = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" + SQLEncode(FileID) + "'")
            Dim UpdateTableName As String
            If QueryType = QueryTypeEnum.BillBase Then
                UpdateTableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" + SQLEncode(QueryID) + "'")
            Else
                UpdateTableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" + SQLEncode(QueryID) + "'")
            End If

            Cnn.Execute("Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FMsgType='BillExaming' And FReceiverID='" & SQLEncode(OrgID) & "'")
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)" & _
                "Values('" & SQLEncode(FileID) & "','" & DocInfoID & "',0,'" & SQLEncode(OrgID) & "','" & SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'" & SQLEncode(CheckComment) & "'," & CheckStep & ")")
            ' Resetting the step to 0 means the next submission starts the flow from the
            ' beginning.
            Cnn.Execute("Update t_OA_Files set FCheckState='Return',FCheckerID='',FCheckStep=0 Where FFileID='" + SQLEncode(FileID) + "'")
            ' Checker fields are written only when a flow exists. The reset loop below later
            ' clears these same columns for every step that writes into the record.
            If DocInfoID <> "" Then FillDataToFile(DocInfoID, ID, UpdateTableName, CheckStep, CheckComment, False)
            Cnn.Execute("Update t_OA_Files set FTempChkCmt=null Where FFileID='" + SQLEncode(FileID) + "'")

            Dim Creator As String = Cnn.GetSingleValue("Select FCreatorID from t_OA_Files Where FFileID='" + SQLEncode(FileID) + "'")
            Dim CreatorName As String = Cnn.GetSingleValue("Select FCreatorName from t_OA_Files Where FFileID='" + SQLEncode(FileID) + "'")
            Dim BusinessName As String
            If QueryType = QueryTypeEnum.BillBase Then
                BusinessName = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" + SQLEncode(QueryID) + "'")
            Else
                BusinessName = Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" + SQLEncode(QueryID) + "'")
            End If
            ' The creator gets one pending "modify and re-examine" message; it is not added while
            ' an unfinished one exists.
            If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FMsgType='BillReturn' And FMsgState<>'Finish'") = 0 Then
                Dim s As String = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFlowID,FBusinessName,FContent,FReceiverID,FReceiverName,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)" & _
                    "Values('{" & System.Guid.NewGuid.ToString.ToUpper & "}','" + SQLEncode(QueryID) + "','" & ID & "','" & SQLEncode(BusinessName) & "','修改重审','" & SQLEncode(Creator) & "','" & SQLEncode(CreatorName) & "','" & SQLEncode(OrgID) & "','" & SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'NotArrive','BillReturn')"
                Cnn.Execute(s)
            End If

            ' Collects the assignments that wipe every into-document step: state and ID become 0,
            ' name and comment become '', and time becomes null. Two fields give "FA=0,FB=''",
            ' which becomes "Update T set FA=0,FB='' Where FBillID=5".
            Dim rows As DataTable = Cnn.GetDataTable("Select FStep,FIntoDoc,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FIntoDoc=1")
            Dim s1 As String = ""
            For Each dr As DataRow In rows.Rows
                If dr("FChkStateIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & dr("FChkStateIntoField") & "=0"
                End If
                If dr("FChkNameIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & dr("FChkNameIntoField") & "=''"
                End If
                If dr("FChkCmtIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & dr("FChkCmtIntoField") & "=''"
                End If
                If dr("FChkTimeIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & dr("FChkTimeIntoField") & "=null"
                End If
                If dr("FChkIDIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & dr("FChkIDIntoField") & "=0"
                End If
            Next
            Dim FinalIntoField As String = Cnn.GetSingleValue("Select FFinalStateIntoField from t_OA_DocInfo Where FDocInfoID='" & DocInfoID & "'")
            ' The flow's final-state field is set back to 0 along with the step fields.
            If FinalIntoField <> "" Then s1 = s1 & IIf(s1 <> "", ",", "") & FinalIntoField & "=0"
            ' The update runs only when at least one field is configured.
            If s1 <> "" Then
                s1 = "Update " & UpdateTableName & " set " & s1 & " Where FBillID=" & ID
                Cnn.Execute(s1)
            End If

            Dim EventArgs As New EventHandler.ExamineReturnEventArgs
            EventArgs.m_QueryType = QueryType
            EventArgs.m_QueryID = QueryID
            Dim bf As DataWindow = If(QueryType = QueryTypeEnum.BillBase, New BillDataWindow, CType(New Easy.Win.EasyBase.BasicDataWindow, DataWindow))
            bf.LoadTemplate(QueryID)
            bf.SetReadOnly(True)
            bf.MoveToRecord(ID)
            EventArgs.m_DataForm = bf
            EventArgs.m_FromID = Cnn.GetSingleValue("Select FSenderID from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FReceiverID='" & SQLEncode(OrgID) & "'")
            EventArgs.m_FromName = CStr(Cnn.GetSingleValue("Select FSenderName from t_OA_TaskMsg Where FDocPackID='" + SQLEncode(QueryID) + "' And FFlowID='" & ID & "' And FReceiverID='" & SQLEncode(OrgID) & "'"))
            ' Handlers receive the step at which the record was rejected, read before the reset to
            ' 0.
            EventArgs.m_ExamineStep = CheckStep
            IEventHandler._AfterExamineReturn(EventArgs)
            EventArgs = Nothing
            bf.Dispose() : bf = Nothing

            Cnn.CommitTrans()
            ExamineReturn = True
        Catch exp As Exception
            Cnn.RollbackTrans()
            ReturnMsg = "退回处理错误，信息：" & exp.Message
        End Try
    End Function

    ''' <summary>
    ''' Writes the approver's state, name, comment, time and user ID into the columns configured for
    ''' step CurStep. With Final, it also sets the flow's final-state column to 1, in one update on
    ''' the record whose FBillID equals ID.
    ''' </summary>
    Public Sub FillDataToFile(ByVal DocInfoID As String, ByVal ID As String, _
            ByVal UpdateTableName As String, ByVal CurStep As Int16, _
            ByVal CheckComment As String, ByVal Pass As Boolean, Optional ByVal Final As Boolean = False)
        Dim r As DataRow = Cnn.GetSingleRow("Select FIntoDoc,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CInt(CurStep))
        Dim s1 As String = ""
        ' A missing step row or an FIntoDoc of false skips the step fields, but the final-state
        ' field below is still written.
        If r Is Nothing OrElse Not r("FIntoDoc") Then
        Else
            ' A pass writes 1 and a rejection writes 0.
            If r("FChkStateIntoField") <> "" Then s1 = r("FChkStateIntoField") & "=" & IIf(Pass, 1, 0)
            If r("FChkNameIntoField") <> "" Then s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkNameIntoField") & "='" & SQLEncode(EasyUser.GetLoginUserRealName) & "'"
            If r("FChkCmtIntoField") <> "" Then s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkCmtIntoField") & "='" & SQLEncode(CheckComment) & "'"
            If r("FChkTimeIntoField") <> "" Then s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkTimeIntoField") & "=getdate()"
            If r("FChkIDIntoField") <> "" Then s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkIDIntoField") & "=" & UserID
        End If
        If Final Then
            Dim FinalIntoField As String = Cnn.GetSingleValue("Select FFinalStateIntoField from t_OA_DocInfo Where FDocInfoID='" & DocInfoID & "'")
            If FinalIntoField <> "" Then s1 = s1 & IIf(s1 <> "", ",", "") & FinalIntoField & "=1"
        End If
        ' No update is issued when neither the step nor the final flag produced a column.
        If s1 <> "" Then
            s1 = "Update " & UpdateTableName & " set " & s1 & " Where FBillID=" & ID
            Cnn.Execute(s1)
        End If
    End Sub
End Module
