Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.OA
Imports Easy.Win.EasyWhere
Imports Xunit

' OA (part 011): a document pack worked on in its window, a bill submitted for approval and approved, urges and
' online users, notices, the e-mail account and the export of a basic-data item to an Excel template, each through
' the public front EasyOA as a host program calls it, on the warehouse database after the administrator's login.
' The administrator ("G2U2") acts in group 2; the office (group 3) holds user 3, the approver ("G3U3").
Public Class OATests
    Implements IClassFixture(Of StockDatabaseFixture)

    Private ReadOnly m_Db As StockDatabaseFixture
    Private ReadOnly m_Cnn As EasyDBConnection
    Private ReadOnly m_OA As New EasyOA

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        Dim eu = Db.LoginAsAdmin()
        ReportDefinitions.Wire(eu)
        m_Cnn = eu.Connection
        If CInt(m_Cnn.GetSingleValue("Select count(*) from t_UserGroup Where FID=3")) = 0 Then
            m_Cnn.Execute("Insert into t_UserGroup(FID,FGroupName,FFullName,FParentID,FIndex,FLeaderID) Values(3,N'办公室',N'办公室',0,3,'')")
            m_Cnn.Execute("Insert into t_Employee(FID,FParentID,FCode,FName,FDisabled) Values(3,0,'E03',N'李四',0)")
            m_Cnn.Execute("Insert into t_User(FID,FUserName,FPwd,FDisabled,FEmpID,FLeaderID) Values(3,N'lisi','',0,3,'')")
            m_Cnn.Execute("Insert into t_UserGroupRelation(FUserGroupID,FUserID,FIndex) Values(3,3,1)")
        End If
    End Sub

    ' Runs a command of a form as its menu item or button does, posted as a click comes in.
    Private Shared Sub Command(ByVal f As Control, ByVal Name As String)
        Dim c As Object = f.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(f)
        Dim m = c.GetType().GetMethod("Invoke", BindingFlags.Instance Or BindingFlags.NonPublic)
        f.BeginInvoke(New MethodInvoker(Sub() m.Invoke(c, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})))
    End Sub

    ' A design row as the designer saves it: every column empty (text "", numbers and flags 0), then the given values.
    Private Sub InsertDesignRow(ByVal Table As String, ByVal ParamArray Values() As Object)
        Dim p As New EasyDBConnection.ParameterCollection
        Dim Fields As New List(Of String)
        For Each c As DataColumn In m_Cnn.GetDataTable("Select * from " & Table & " Where 1=0").Columns
            Dim i = Array.IndexOf(Values, c.ColumnName)
            If i < 0 AndAlso (c.DataType Is GetType(Date) OrElse c.DataType Is GetType(Byte())) Then Continue For
            Dim v As Object = If(i >= 0, Values(i + 1), If(c.DataType Is GetType(String), "", CObj(0)))
            p.Add("@p" & Fields.Count, v, If(TypeOf v Is String, SqlDbType.NVarChar, SqlDbType.Int))
            Fields.Add(c.ColumnName)
        Next
        m_Cnn.Execute("Insert into " & Table & "(" & String.Join(",", Fields) & ") Values(" & String.Join(",", Fields.Select(Function(f, i) "@p" & i)) & ")", p)
    End Sub

    Private Function Value(ByVal Sql As String) As String
        Return CStr(m_Cnn.GetSingleValue(Sql))
    End Function

    ' O01: in the window of a document pack a root folder is made, and a child folder under it.
    <Fact>
    Public Sub ADocPackGetsARootFolderAndAChildFolderUnderIt()
        m_Cnn.Execute("Insert into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorID,FCreatorName,FCurOwnerID,FCurOwnerName) Values('P01',N'收文一','G2U2','admin','G2U2','admin')")
        m_Cnn.Execute("Insert into t_OA_Func(FFuncID,FFuncName,FParentID,FNodeType,FIndex) Values('F01',N'收文','','func',1)")
        Using d As New FormDriver
            d.On("frmDocPackProc", Sub(f, n)
                                       Dim t = Ui.Find(Of TreeView)(f, "tvwFiles")
                                       If n = 0 Then
                                           Command(f, "cmdAddRootFolder")
                                       ElseIf n = 1 Then
                                           t.SelectedNode = t.Nodes(0)
                                           Command(f, "cmdNewChildFolder")
                                       Else
                                           Command(f, "cmdClose")
                                       End If
                                   End Sub)
            m_OA.OpenDocPack("P01", "F01")
            Assert.Empty(d.Messages)
        End Using
        Dim Root = Value("Select FFileID from t_OA_Files Where FDocPackID='P01' And FParentID='' And FNodeType=1")
        Assert.Equal("新子文件夹", Value("Select FFileDesc from t_OA_Files Where FDocPackID='P01' And FParentID='" & Root & "' And FNodeType=1"))
    End Sub

    ' O02: a bill is submitted to the approver of its one step, who passes it: the file is passed, the approval is
    ' written into the bill and the approver's message is finished.
    <Fact>
    Public Sub ABillSubmittedForApprovalIsPassedAndTheApprovalIsWrittenIntoIt()
        m_Cnn.Execute("create table Bill_Leave (FBillID int not null primary key, FDays int, FChecker nvarchar(50), FOAState int default 0)")
        m_Cnn.Execute("Insert into Bill_Leave(FBillID,FDays) Values(1,3)")
        InsertDesignRow("t_m_form", "FTemplateID", "Leave", "FTemplateName", "请假单", "FUpdateTableName", "Bill_Leave", "FSourceString", "Select Bill_Leave.* From Bill_Leave",
                        "FWidth", 400, "FHeight", 300, "FPageWidth", 380, "FPageHeight", 280, "FVisible", 1, "FIndex", 9)
        m_Cnn.Execute("Insert into t_OA_DocInfo(FDocInfoID,FDocInfoName,FSrcType,FSrcID,FNodeType,FFinalStateIntoField) Values('D01',N'请假单'," & CInt(QueryTypeEnum.BillBase) & ",'Leave','form','FOAState')")
        m_Cnn.Execute("Insert into t_OA_DocChkStep(FDocInfoID,FStep,FStepName,FMustProc,FOptional,FIntoDoc,FDirectlyLeader,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField) Values('D01',0,N'主管审批',1,0,1,0,'','FChecker','','','')")
        m_Cnn.Execute("Insert into t_OA_DocChkStepOrg(FDocInfoID,FStep,FOrgnizeID,FOrgnizeType,FIndex) Values('D01',0,'3','G',1)")
        Using d As New FormDriver
            d.On("frmSelExamineLeader", Sub(f, n)
                                            Dim t = Ui.Find(Of TreeView)(f, "tvwOperator")
                                            t.SelectedNode = t.Nodes.Find("G3U3", True)(0)
                                            FormDriver.Click(f, "btnOK")
                                        End Sub)
            Assert.True(EasyOA.OASubmit("Leave", "1"), String.Join("|", d.Messages))
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Examing|G3U3", Value("Select FCheckState+'|'+FCheckerID from t_OA_Files Where FFileID='Leave-1'"))
        Assert.Equal("NotArrive", Value("Select FMsgState from t_OA_TaskMsg Where FMsgType='BillExaming' And FDocPackID='Leave' And FFlowID='1' And FReceiverID='G3U3'"))

        Dim Msg As String = ""
        Assert.True(m_OA.ExamineOKAndFinish(QueryTypeEnum.BillBase, "Leave", 1, "G3U3", "同意", Msg), Msg)
        Assert.Equal("Passing", Value("Select FCheckState from t_OA_Files Where FFileID='Leave-1'"))
        Assert.Equal("Finish", Value("Select FMsgState from t_OA_TaskMsg Where FMsgType='BillExaming' And FDocPackID='Leave' And FReceiverID='G3U3'"))
        Assert.Equal("同意", Value("Select FCheckComment from t_OA_FileExamines Where FFileID='Leave-1' And FCheckResult=1 And FFinal=1"))
        Assert.Equal("1|admin", Value("Select cast(FOAState as varchar(10))+'|'+FChecker from Bill_Leave Where FBillID=1"))
    End Sub

    ' O03: an urge written and sent goes to its receiver's task list as an "Urge" message.
    <Fact>
    Public Sub AnUrgeSentGoesToTheReceiversTaskList()
        Using d As New FormDriver
            d.Answer = Function(t) If(t = "确定发送吗？", DialogResult.Yes, DialogResult.None)
            d.On("frmUrgeSend", Sub(f, n)
                                    FormDriver.SetText(f, "txtMessage", "请今天处理")
                                    Command(f, "cmdSend")
                                End Sub)
            m_OA.UrgeSend("请假单审批", "G3U3")
            Assert.Equal(New String() {"确定发送吗？"}, d.Messages.ToArray())
        End Using
        Dim UrgeID = Value("Select FUrgeID from t_OA_Urge Where FUrgeTask=N'请假单审批' And FSenderID='G2U2' And FReplyUserID='G3U3'")
        Assert.Equal("请今天处理", Value("Select FUrgeOpi from t_OA_Urge Where FUrgeID='" & UrgeID & "'"))
        Assert.Equal("Urge|NotArrive|G3U3", Value("Select FMsgType+'|'+FMsgState+'|'+FReceiverID from t_OA_TaskMsg Where FTaskMsgID='" & UrgeID & "'"))
    End Sub

    ' O03: a login puts the user on the online list of this machine, once however often the user logs in.
    <Fact>
    Public Sub ALoginKeepsOneOnlineRowForTheUserOnThisMachine()
        m_Db.LoginAsAdmin()
        m_Db.LoginAsAdmin()
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_OA_OnlineUser Where FUserID=2 And FLoginMachine='" & Environment.MachineName.Replace("'", "''") & "'")))
    End Sub

    ' O04: a released notice written for the office's user becomes a "Notify" message to that user, and reads back.
    <Fact>
    Public Sub ANoticeIsWrittenForItsReceiversAndReadBack()
        Dim Title As String = ""
        Using d As New FormDriver
            d.On("frmNotifyEdit", Sub(f, n)
                                      FormDriver.SetText(f, "txtTitle", "盘点通知")
                                      Ui.Find(Of CheckBox)(f, "chkPromulgate").Checked = True
                                      Ui.Find(Of TreeView)(f, "tvwReceivers").Nodes.Find("G3U3", True)(0).Checked = True
                                      FormDriver.Click(f, "btnOK")
                                  End Sub)
            d.On("frmNotifyRead", Sub(f, n)
                                      Title = f.Controls.Find("lblTitle", True)(0).Text
                                      FormDriver.Click(f, "btnClose")
                                  End Sub)
            Dim ID = m_OA.NotifyAdd()
            Assert.NotEqual("", ID)
            Assert.Equal("盘点通知|1", Value("Select FTitle+'|'+cast(FPromulgate as varchar(1)) from t_OA_Notify Where FNotifyID='" & ID & "'"))
            Assert.Equal("NotArrive|G2U2", Value("Select FMsgState+'|'+FSenderID from t_OA_TaskMsg Where FMsgType='Notify' And FDocPackID='" & ID & "' And FReceiverID='G3U3'"))
            m_OA.NotifyRead(ID)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("盘点通知", Title)
    End Sub

    ' O05: the user's own mail account set from the e-mail form is kept (the password not as typed) and used to send.
    <Fact>
    Public Sub TheMailAccountSetFromTheMailFormIsKeptAndUsedToSend()
        Using d As New FormDriver
            d.On("frmEmailSet", Sub(f, n)
                                    FormDriver.SetText(f, "txtEMailAddress", "admin@example.com")
                                    FormDriver.SetText(f, "txtDisplayName", "管理员")
                                    FormDriver.SetText(f, "txtSMTPServer", "127.0.0.1:1")
                                    FormDriver.SetText(f, "txtUserName", "admin")
                                    FormDriver.SetText(f, "txtPsw", "secret")
                                    FormDriver.Click(f, "btnOK")
                                End Sub)
            d.On("frmEMailSend", Sub(f, n)
                                     If n = 0 Then FormDriver.Click(f, "btnSet")
                                     If n = 1 Then FormDriver.Click(f, "btnSend")
                                     If n = 2 Then FormDriver.Click(f, "btnCancel")
                                 End Sub)
            Assert.False(m_OA.SendEMail("lisi@example.com", "盘点", "明天盘点", True))
            Assert.Single(d.Messages)
            Assert.StartsWith("发送邮件错误", d.Messages(0))
            Assert.DoesNotContain("请先设置邮件账户", d.Messages(0))
        End Using
        Assert.Equal("127.0.0.1:1", Value("Select FValue from t_private_para Where FUserID=2 And FKey='@EMail-SMTP-Server'"))
        Dim Psw = Value("Select FValue from t_private_para Where FUserID=2 And FKey='@EMail-SMTP-PSW'")
        Assert.NotEqual("secret", Psw)
        Assert.Equal("secret", New Easy.Win.EasyUser.EasyUser().Cryptogram(Psw))
    End Sub

    ' O06: a basic-data item's editor is exported to the Excel template of its class, saved under the given name: the
    ' template's text stays and its marked cell is filled.
    <Fact>
    Public Sub ABasicItemIsExportedToItsClassesExcelTemplate()
        Dim Book As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim Sheet = Book.CreateSheet("Sheet1")
        Sheet.CreateRow(0).CreateCell(0).SetCellValue("物料卡")
        Sheet.CreateRow(1).CreateCell(1).SetCellValue("制表：[@LoginUserID]")
        Dim Template As New MemoryStream
        Book.Write(Template)
        m_Cnn.Execute("Insert into t_OA_DocInfo(FDocInfoID,FDocInfoName,FSrcType,FSrcID,FNodeType) Values('D06',N'物料卡',3,'04','excelexport')")
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@C", Template.ToArray(), SqlDbType.Image)
        m_Cnn.Execute("Insert into t_OA_Files(FFileID,FDocInfoID,FFileExtension,FFileContent) Values('T06','D06','.xls',@C)", p)
        m_Cnn.Execute("Insert into t_OA_Files_Fields(FFileID,FFieldName,FSrcField,FFillExpress,FMultiLine,FDataType) Values('T06','B2','FName','',0,1)")
        Dim Target = Path.Combine(m_Db.AppDir, "物料卡.xls")
        Using Editor As New Form, d As New FormDriver
            m_OA.ExportToExcelForBasicEditor("04", New Easy.Win.EasyBase.BasicDataEditor(Editor), "", False, Target, False)
            Assert.Empty(d.Messages)
        End Using
        Using s = IO.File.OpenRead(Target)
            Dim Exported = New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0)
            Assert.Equal("物料卡", Exported.GetRow(0).GetCell(0).StringCellValue)
            Assert.Equal("制表：2", Exported.GetRow(1).GetCell(1).StringCellValue)
        End Using
    End Sub

End Class
