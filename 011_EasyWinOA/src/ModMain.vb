Imports Easy.Win.EasyWhere

''' <summary>
''' State and services shared by the OA part: the connection, the user and the identity (group) the
''' user acts as, the other libraries' front objects, the document store settings, and the screens
''' EasyOA opens. No program hands its connection or user to OA: until a host sets them (through
''' EasyOA), Cnn and UserID are those of the login session kept by EasyUser, and GroupID is the
''' identity the user chose for this run (see GetLoginAs).
''' </summary>
Module ModMain

    '权限管理（登录会话由所有 EasyUser 实例共用）
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    '基础资料
    Public EasyBase As New Easy.Win.EasyBase.EasyBase
    '单据管理器
    Public MiriBex As New Easy.Win.MiriBex.MiriBex
    '查询方案管理
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    '报表
    Public EasyReport As New Easy.Win.EasyReport.EasyReport
    'OA 事件（审批提交、通过、退回）
    Public IEventHandler As New EventHandler

    '文档包文件的存储方式与服务器路径（EasyOA.Connection 从公共设置读入）
    Public OA_DocPack_File_StoreType As FileStoreTypeEnum
    Public OA_DocPack_File_StorePath As String

    '处理单据审核消息时的任务列表与消息ID
    Public TaskMsgGrid As TaskMsgGrid
    Public TaskMsgID As String
    '单据审批窗口打开期间为 True
    Public IsBillExaming As Boolean

    Private m_Cnn As EasyDBConnection
    Private m_UserID As Integer
    Private m_GroupID As Integer
    ''' <summary>The user whose identity GroupID holds; another login asks again.</summary>
    Private m_LoginAsUserID As Integer = -1

    Public Property Cnn() As EasyDBConnection
        Get
            If m_Cnn Is Nothing Then Return EasyUser.Connection
            Return m_Cnn
        End Get
        Set(ByVal Value As EasyDBConnection)
            m_Cnn = Value
        End Set
    End Property

    Public Property UserID() As Integer
        Get
            If m_UserID = 0 Then Return EasyUser.LoginUserID
            Return m_UserID
        End Get
        Set(ByVal Value As Integer)
            m_UserID = Value
        End Set
    End Property

    ''' <summary>
    ''' The group the user acts as ("G" &amp; GroupID &amp; "U" &amp; UserID keys messages and files). Unless a
    ''' host sets it, it is asked once per login through GetLoginAs.
    ''' </summary>
    Public Property GroupID() As Integer
        Get
            If m_LoginAsUserID <> UserID AndAlso UserID <> 0 AndAlso Cnn IsNot Nothing Then
                m_LoginAsUserID = UserID
                GetLoginAs(Cnn, UserID)
            End If
            Return m_GroupID
        End Get
        Set(ByVal Value As Integer)
            m_GroupID = Value
            m_LoginAsUserID = UserID
        End Set
    End Property

    ''' <summary>
    ''' Chooses the group UserID acts as: the only group it belongs to, or the one picked in
    ''' frmSelLoginAs when it has several (part-time or deputy posts). False when the choice is
    ''' cancelled; GroupID is then 0.
    ''' </summary>
    Public Function GetLoginAs(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As Boolean
        Dim dt As DataTable = GetTable(Cnn, "Select a.FUserGroupID,b.FGroupName from t_UserGroupRelation a inner join t_UserGroup b on a.FUserGroupID=b.FID Where a.FUserID=@p0 Order By b.FIndex,b.FID", UserID)
        m_LoginAsUserID = UserID
        m_GroupID = 0
        Try
            If dt.Rows.Count = 1 Then
                m_GroupID = dt.Rows(0)("FUserGroupID")
            ElseIf dt.Rows.Count > 1 Then
                Dim frm As New frmSelLoginAs
                For Each dr As DataRow In dt.Rows
                    frm.cmbUserGroup.AddItem(dr("FGroupName"), dr("FUserGroupID"))
                Next
                frm.cmbUserGroup.SelectedIndex = 0
                Dim OK As Boolean = frm.ShowDialog() = DialogResult.OK
                If OK Then m_GroupID = frm.cmbUserGroup.SelectedValue
                frm.Dispose()
                Return OK
            End If
            Return True
        Finally
            dt.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Whether the record FBillID=ID of UpdateTableName meets an approval step's condition. An empty
    ''' condition always holds.
    ''' </summary>
    Public Function CheckMustProcConditionSQL(ByVal UpdateTableName As String, ByVal ID As Object, ByVal ConditionSQL As Object) As Boolean
        Dim Condition As String = Trim(ConditionSQL & "")
        If Condition = "" Then Return True
        Condition = EasyWhere.SetSysPara(Cnn, Condition)
        Return Val(GetValue(Cnn, "Select count(*) from " & UpdateTableName & " Where FBillID=@p0 And (" & Condition & ")", CInt(Val(ID & ""))) & "") > 0
    End Function

    ''' <summary>
    ''' Readable name of an organisation key: "G3U12" gives the group's and the user's names, "G3" the
    ''' group's, "U12" the user's.
    ''' </summary>
    Public Function GetOrgDesc(ByVal OrgID As String) As String
        OrgID = OrgID & ""
        Dim p As Integer = InStr(OrgID, "U")
        Dim Desc As String = ""
        If Left(OrgID, 1) = "G" Then
            Desc = GetValue(Cnn, "Select FGroupName from t_UserGroup Where FID=@p0", CInt(Val(Mid(OrgID, 2)))) & ""
        End If
        If p > 0 Then
            Desc &= IIf(Desc <> "", " ", "") & EasyUser.GetLoginUserRealName(Cnn, CInt(Val(Mid(OrgID, p + 1))))
        End If
        Return Desc
    End Function

    ''' <summary>The real name of the user of an organisation key ("G3U12" gives user 12's name).</summary>
    Friend Function GetOrgUserName(ByVal OrgID As String) As String
        Return EasyUser.GetLoginUserRealName(Cnn, CInt(Val(Mid(OrgID & "", InStr(OrgID & "", "U") + 1))))
    End Function

    ''' <summary>Reloads the task list that is being worked on, if any.</summary>
    Public Sub RefreshTaskMsgGrid()
        If TaskMsgGrid IsNot Nothing AndAlso Not TaskMsgGrid.IsDisposed Then
            TaskMsgGrid.RefreshData(Cnn, True)
        End If
    End Sub

    ''' <summary>The approver chosen for step ExamineStep of DocInfoID ("G..U.." key), or "".</summary>
    Public Function SelExamineLeader(ByVal DocInfoID As String, ByVal ExamineStep As Short) As String
        Dim frm As New frmSelExamineLeader
        frm.DocInfoID = DocInfoID
        frm.ChkStep = ExamineStep
        SelExamineLeader = ""
        If frm.ShowDialog() = DialogResult.OK Then
            SelExamineLeader = frm.LeaderID
        End If
        frm.Dispose()
    End Function

    Public Sub NotifyRead(ByVal NotifyID As String)
        Dim frm As New frmNotifyRead
        frm.NotifyID = NotifyID
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Public Sub NotifyMgr()
        Dim frm As New frmNotifyMgr
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>Writes a new notice; returns its ID, or "" when cancelled.</summary>
    Public Function NotifyAdd() As String
        Dim frm As New frmNotifyEdit
        NotifyAdd = ""
        If frm.ShowDialog() = DialogResult.OK Then NotifyAdd = frm.NotifyID
        frm.Dispose()
    End Function

    Public Function NotifyEdit(ByVal NotifyID As String) As Boolean
        Dim frm As New frmNotifyEdit
        frm.NotifyID = NotifyID
        NotifyEdit = frm.ShowDialog() = DialogResult.OK
        frm.Dispose()
    End Function

    Public Sub UrgeSend(ByVal TaskName As String, ByVal ReceiverID As String)
        Dim frm As New frmUrgeSend
        frm.TaskName = TaskName
        frm.ReceiverID = ReceiverID
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>Opens a saved urge draft.</summary>
    Public Sub UrgeSend(ByVal UrgeID As String)
        Dim frm As New frmUrgeSend
        frm.UrgeID = UrgeID
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Public Sub OpenDocPack(ByVal DocPackID As String, ByVal FuncID As String, ByVal AttachFilterParas As ParameterCollection, ByVal ShowLegend As Boolean, ByVal ShowFilesCenter As Boolean, ByVal AttachTitle As String)
        Dim frm As New frmDocPackProc
        frm.DocPackID = DocPackID
        frm.FuncID = FuncID
        frm.AttachFilterParas = AttachFilterParas
        frm.ShowLegend = ShowLegend
        frm.ShowFilesCenter = ShowFilesCenter
        frm.AttachTitle = AttachTitle
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Creates a work pack owned by the current user and returns its ID ("" when no name is given).
    ''' </summary>
    Public Function WorkPackAdd() As String
        Dim Name As String = Trim(InputBox("工作包名称", "新建工作包"))
        If Name = "" Then Return ""
        Dim DocPackID As String = "{" & Guid.NewGuid.ToString.ToUpper & "}"
        Dim UserKey As String = "G" & GroupID & "U" & UserID
        Dim RealName As String = EasyUser.GetLoginUserRealName(Cnn, UserID)
        Execute(Cnn, "Insert Into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorName,FCreatorID,FCreateTime,FCurOwnerName,FCurOwnerID)Values(@p0,@p1,@p2,@p3,getdate(),@p2,@p3)", DocPackID, Name, RealName, UserKey)
        Return DocPackID
    End Function

    ''' <summary>
    ''' Releases a task: a new work pack sent as a "WorkPack" message to the people picked in
    ''' frmTaskRelease, who open it from their task list.
    ''' </summary>
    Public Sub TaskRelease()
        Dim frm As New frmTaskRelease
        If frm.ShowDialog() = DialogResult.OK Then RefreshTaskMsgGrid()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Sends an e-mail through the SMTP account set in frmEmailSet (the user's own, else the public
    ''' one). With ShowEMailForm the message is shown for editing first. True when it was sent.
    ''' </summary>
    Public Function SendEMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment() As File, ByVal ShowEMailForm As Boolean) As Boolean
        If ShowEMailForm Then
            Dim frm As New frmEMailSend
            frm.txtTo.Text = ToAddress & ""
            frm.txtSubject.Text = Subject & ""
            frm.txtBody.Text = Body & ""
            frm.Attachment = Attachment
            SendEMail = frm.ShowDialog() = DialogResult.OK
            frm.Dispose()
            Return SendEMail
        End If
        Try
            SendMail(ToAddress, Subject, Body, Attachment)
            Return True
        Catch ex As Exception
            MsgBox("发送邮件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        End Try
    End Function

    ''' <summary>Sends one message; errors are thrown to the caller.</summary>
    Friend Sub SendMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment() As File)
        Dim Address As String = EasyUser.ReadUserPrivateValue("@EMail-Address", "")
        Dim DisplayName As String, Server As String, User As String, Psw As String
        If Address <> "" Then
            DisplayName = EasyUser.ReadUserPrivateValue("@EMail-DisplayName", "")
            Server = EasyUser.ReadUserPrivateValue("@EMail-SMTP-Server", "")
            User = EasyUser.ReadUserPrivateValue("@EMail-SMTP-User", "")
            Psw = EasyUser.Cryptogram(EasyUser.ReadUserPrivateValue("@EMail-SMTP-PSW", ""))
        Else
            Address = EasyUser.ReadPublicValue("@EMail-Public-Address", "") & ""
            DisplayName = EasyUser.ReadPublicValue("@EMail-Public-DisplayName", "") & ""
            Server = EasyUser.ReadPublicValue("@EMail-Public-SMTP-Server", "") & ""
            User = EasyUser.ReadPublicValue("@EMail-Public-SMTP-User", "") & ""
            Psw = EasyUser.Cryptogram(EasyUser.ReadPublicValue("@EMail-Public-SMTP-PSW", "") & "")
        End If
        If Address = "" OrElse Server = "" Then Throw New Exception("请先设置邮件账户。")
        Using Msg As New System.Net.Mail.MailMessage()
            Msg.From = New System.Net.Mail.MailAddress(Address, DisplayName)
            For Each a As String In Split(Replace(ToAddress & "", ",", ";"), ";")
                If Trim(a) <> "" Then Msg.To.Add(Trim(a))
            Next
            Msg.Subject = Subject & ""
            Msg.Body = Body & ""
            If Attachment IsNot Nothing Then
                For Each f As File In Attachment
                    If f.FileByte IsNot Nothing Then Msg.Attachments.Add(New System.Net.Mail.Attachment(New IO.MemoryStream(f.FileByte), IO.Path.GetFileName(f.FileName)))
                Next
            End If
            Dim Port As Integer = 25
            Dim p As Integer = InStrRev(Server, ":")
            If p > 0 Then Port = Val(Mid(Server, p + 1)) : Server = Left(Server, p - 1)
            Dim Smtp As New System.Net.Mail.SmtpClient(Server, Port)
            If User <> "" Then Smtp.Credentials = New System.Net.NetworkCredential(User, Psw)
            Smtp.Send(Msg)
        End Using
    End Sub

    ''' <summary>
    ''' Submits record ID of bill template QueryID for approval: the file "QueryID-ID" goes to the
    ''' approver chosen for its next step, who gets a BillExaming message. True when submitted.
    ''' </summary>
    Public Function OASubmit(ByVal QueryID As String, ByVal ID As String) As Boolean
        Dim FileID As String = QueryID & "-" & ID
        Dim DocInfoID As String = GetValue(Cnn, "Select FDocInfoID from t_OA_DocInfo Where FSrcType=@p0 And FSrcID=@p1", CInt(QueryTypeEnum.BillBase), QueryID) & ""
        Dim State As Object = GetValue(Cnn, "Select IsNull(FCheckState,'') from t_OA_Files Where FFileID=@p0", FileID)
        If State Is Nothing OrElse IsDBNull(State) Then
            Execute(Cnn, "Insert Into t_OA_Files(FFileID,FDocInfoID,FFileType,FCreatorID,FCreatorName,FCreateTime)Values(@p0,@p1,'Bill',@p2,@p3,getdate())", FileID, DocInfoID, "G" & GroupID & "U" & UserID, EasyUser.GetLoginUserRealName(Cnn, UserID))
        ElseIf State = "Examing" Then
            MsgBox("当前数据正在由 " & GetOrgDesc(GetValue(Cnn, "Select FCheckerID from t_OA_Files Where FFileID=@p0", FileID) & "") & " 审批，您不能操作！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
            Return False
        End If
        Dim CheckStep As Short = Val(GetValue(Cnn, "Select isnull(FCheckStep,-1)+1 from t_OA_Files Where FFileID=@p0", FileID) & "")
        Dim MaxStep As Short = Val(GetValue(Cnn, "Select isnull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID=@p0", DocInfoID) & "")
        Dim CheckerID As String
        If DocInfoID <> "" AndAlso MaxStep = -1 Then
            MsgBox("当前数据无需审批！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
            Return False
        ElseIf DocInfoID <> "" AndAlso CheckStep > MaxStep Then
            MsgBox("当前文书已经审批完毕！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
            Return False
        End If
        If DocInfoID = "" Then CheckStep = 0
        CheckerID = SelExamineLeader(DocInfoID, CheckStep)
        If CheckerID = "" Then Return False
        Dim BusinessName As String = GetValue(Cnn, "Select FTemplateName from t_m_form Where FTemplateID=@p0", QueryID) & ""
        Cnn.BeginTrans()
        Try
            Execute(Cnn, "Update t_OA_Files set FCheckState='Examing',FCheckerID=@p0,FCheckStep=@p1 Where FFileID=@p2", CheckerID, CInt(CheckStep), FileID)
            If Val(GetValue(Cnn, "Select count(*) from t_OA_TaskMsg Where FDocPackID=@p0 And FFlowID=@p1 And FReceiverID=@p2 And FMsgType='BillExaming' And FMsgState<>'Finish'", QueryID, ID & "", CheckerID) & "") = 0 Then
                Execute(Cnn, "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFlowID,FBusinessName,FContent,FReceiverID,FReceiverName,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)Values(@p0,@p1,@p2,@p3,'审批',@p4,@p5,@p6,@p7,getdate(),'NotArrive','BillExaming')", _
                        "{" & Guid.NewGuid.ToString.ToUpper & "}", QueryID, ID & "", BusinessName, CheckerID, GetOrgUserName(CheckerID), "G" & GroupID & "U" & UserID, EasyUser.GetLoginUserRealName(Cnn, UserID))
            End If
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("提交审批出错，信息：" & ex.Message)
            Return False
        End Try
        RefreshTaskMsgGrid()
        Return True
    End Function

    ''' <summary>Opens the bill for the approver, as the task list does for a BillExaming message.</summary>
    Public Sub Examine(ByVal QueryID As String, ByVal ID As String)
        IsBillExaming = True
        Try
            MiriBex.ShowBill(QueryID, False, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Brow, CInt(Val(ID)))
        Finally
            IsBillExaming = False
        End Try
        RefreshTaskMsgGrid()
    End Sub

    ''' <summary>
    ''' Takes back the current user's last approval of record ID of QueryID, while nobody has acted on
    ''' the file since: the file returns to the user at that step and the message sent on is closed.
    ''' </summary>
    Public Sub UnExamine(ByVal QueryID As String, ByVal ID As String)
        Dim FileID As String = QueryID & "-" & ID
        Dim UserKey As String = "G" & GroupID & "U" & UserID
        Dim Last As DataRow = Nothing
        Dim dt As DataTable = GetTable(Cnn, "Select FCheckerID,FCheckResult,FCheckStep,FCheckTime from t_OA_FileExamines Where FFileID=@p0 Order By FCheckTime Desc", FileID)
        If dt.Rows.Count > 0 Then Last = dt.Rows(0)
        If Last Is Nothing OrElse Last("FCheckerID") & "" <> UserKey OrElse Val(Last("FCheckResult") & "") <> 1 Then
            MsgBox("没有可以撤销的审批！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Cnn.BeginTrans()
        Try
            Execute(Cnn, "Delete from t_OA_FileExamines Where FFileID=@p0 And FCheckerID=@p1 And FCheckTime=@p2", FileID, UserKey, Last("FCheckTime"))
            Execute(Cnn, "Update t_OA_Files set FCheckState='Examing',FCheckerID=@p0,FCheckStep=@p1 Where FFileID=@p2", UserKey, CInt(Val(Last("FCheckStep") & "")), FileID)
            Execute(Cnn, "Update t_OA_TaskMsg set FMsgState='Finish',FFinishTime=getdate() Where FDocPackID=@p0 And FFlowID=@p1 And FMsgType='BillExaming' And FSenderID=@p2 And FMsgState<>'Finish'", QueryID, ID & "", UserKey)
            Execute(Cnn, "Update t_OA_TaskMsg set FMsgState='NotArrive',FFinishTime=null Where FDocPackID=@p0 And FFlowID=@p1 And FMsgType='BillExaming' And FReceiverID=@p2", QueryID, ID & "", UserKey)
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("撤销审批出错，信息：" & ex.Message)
        End Try
        RefreshTaskMsgGrid()
    End Sub

    Public Sub ShowExamineDetail(ByVal FileID As String)
        Dim frm As New frmExamineDetail
        frm.FileID = FileID
        frm.ShowDialog()
        frm.Dispose()
    End Sub

#Region "带参数的SQL"
    ''' <summary>Puts Values on Cnn's command as @p0, @p1, … for the next statement.</summary>
    Private Sub AddParameters(ByVal Cnn As EasyDBConnection, ByVal Values() As Object)
        Cnn.Command.Parameters.Clear()
        For i As Integer = 0 To Values.Length - 1
            Dim v As Object = IIf(Values(i) Is Nothing, DBNull.Value, Values(i))
            Dim t As SqlDbType = SqlDbType.NVarChar
            If TypeOf v Is Integer OrElse TypeOf v Is Short Then
                t = SqlDbType.Int
            ElseIf TypeOf v Is Date Then
                t = SqlDbType.DateTime
            ElseIf TypeOf v Is Byte() Then
                t = SqlDbType.Image
            End If
            Cnn.Command.Parameters.Add(Cnn.NewParameter("@p" & i, v, t))
        Next
    End Sub

    Friend Function GetValue(ByVal Cnn As EasyDBConnection, ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        AddParameters(Cnn, Values)
        Try
            Return Cnn.GetSingleValue(Sql)
        Finally
            Cnn.Command.Parameters.Clear()
        End Try
    End Function

    Friend Function GetTable(ByVal Cnn As EasyDBConnection, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        AddParameters(Cnn, Values)
        Try
            Return Cnn.GetDataTable(Sql)
        Finally
            Cnn.Command.Parameters.Clear()
        End Try
    End Function

    Friend Function Execute(ByVal Cnn As EasyDBConnection, ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
        AddParameters(Cnn, Values)
        Try
            Return Cnn.Execute(Sql)
        Finally
            Cnn.Command.Parameters.Clear()
        End Try
    End Function
#End Region

End Module
