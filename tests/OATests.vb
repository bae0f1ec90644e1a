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

    ' An Excel template of a basic-data class for the export of its items: cell B2 holds the given text.
    Private Sub InsertExcelTemplate(ByVal DocInfoID As String, ByVal ClassID As String, ByVal Text As String)
        Dim Book As New NPOI.HSSF.UserModel.HSSFWorkbook
        Book.CreateSheet("Sheet1").CreateRow(1).CreateCell(1).SetCellValue(Text)
        Dim Template As New MemoryStream
        Book.Write(Template)
        m_Cnn.Execute("Insert into t_OA_DocInfo(FDocInfoID,FDocInfoName,FSrcType,FSrcID,FNodeType) Values('" & DocInfoID & "',N'物料卡',3,'" & ClassID & "','excelexport')")
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@C", Template.ToArray(), SqlDbType.Image)
        m_Cnn.Execute("Insert into t_OA_Files(FFileID,FDocInfoID,FFileExtension,FFileContent) Values('T" & DocInfoID & "','" & DocInfoID & "','.xls',@C)", p)
        m_Cnn.Execute("Insert into t_OA_Files_Fields(FFileID,FFieldName,FSrcField,FFillExpress,FMultiLine,FDataType) Values('T" & DocInfoID & "','B2','FName','',0,1)")
    End Sub

    ' In the window of a document pack a root folder is made, and a child folder under it.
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

    ' A picture added to a document pack in its window is submitted (提交审批, enabled once the grid holds the
    ' file) to the approver the administrator chooses, the leader of his group (his own leader column is the shipped
    ' default); the approver, logged in, opens the pack, where the file awaiting him opens with the approval panel,
    ' and passes it.
    <Fact>
    Public Sub ADocPackFileIsSubmittedToTheChosenApproverWhoPassesIt()
        m_Cnn.Execute("Insert into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorID,FCreatorName,FCurOwnerID,FCurOwnerName) Values('P27',N'发文','G2U2','admin','G2U2','admin')")
        m_Cnn.Execute("Insert into t_OA_Func(FFuncID,FFuncName,FParentID,FNodeType,FIndex) Values('F27',N'发文','','func',2)")
        Dim Pic = Path.Combine(m_Db.AppDir, "签名.bmp")
        Using b As New Drawing.Bitmap(8, 8)
            b.Save(Pic, Drawing.Imaging.ImageFormat.Bmp)
        End Using
        m_Cnn.Execute("Update t_UserGroup set FLeaderID='U3' Where FID=2")
        Try
            Using d As New FormDriver
                d.On("DialogForm", Sub(f, n) Ui.AnswerFileDialog(f, Pic))
                d.On("frmSelExamineLeader", Sub(f, n)
                                                Dim t = Ui.Find(Of TreeView)(f, "tvwOperator")
                                                t.SelectedNode = t.Nodes.Find("G3U3", True)(0)
                                                FormDriver.Click(f, "btnOK")
                                            End Sub)
                d.On("frmDocPackProc", Sub(f, n) If n = 0 Then Command(f, "cmdAddPicFile"))
                ' the added picture shows in its viewer over the pack's window, which the next commands are given to
                d.On("frmPicShow", Sub(f, n)
                                       If n = 1 Then Command(f.Owner, "cmdRefer")
                                       If n = 2 Then Command(f.Owner, "cmdClose")
                                   End Sub)
                m_OA.OpenDocPack("P27", "F27")
                Assert.Empty(d.Messages)
            End Using
        Finally
            m_Cnn.Execute("Update t_UserGroup set FLeaderID='' Where FID=2")
        End Try
        Assert.Equal("签名.bmp|Examing|G3U3", Value("Select FFileDesc+'|'+FCheckState+'|'+FCheckerID from t_OA_Files Where FDocPackID='P27'"))
        Assert.Equal("NotArrive|Examing", Value("Select FMsgState+'|'+FMsgType from t_OA_TaskMsg Where FDocPackID='P27' And FReceiverID='G3U3'"))

        Assert.True(New Easy.Win.EasyUser.EasyUser().Login(3, "127.0.0.1," & m_Db.Port, "sa", "sa", Easy.Win.EasyUser.SQLConnectType.SQLServer身份, "EasyStockMgr", False))
        Using d As New FormDriver
            d.Answer = Function(t) If(t = "确定审批通过并返回？", DialogResult.Yes, DialogResult.None)
            ' the picture awaiting him shows in its viewer over the pack's window, with the approval panel; once passed,
            ' the window closes by itself
            Dim StillOpen As Boolean
            d.On("frmPicShow", Sub(f, n)
                                   If n = 0 Then
                                       FormDriver.SetText(f.Owner, "txtComment", "同意")
                                       FormDriver.Click(f.Owner, "btnOKAndFinish")
                                   ElseIf n = 5 Then
                                       StillOpen = True
                                       f.Owner.Close()
                                   End If
                               End Sub)
            m_OA.OpenDocPack("P27", "F27")
            Assert.Equal({"确定审批通过并返回？"}, d.Messages.ToArray())
            Assert.False(StillOpen)
        End Using
        Assert.Equal("Passing|", Value("Select FCheckState+'|'+FCheckerID from t_OA_Files Where FDocPackID='P27'"))
        Assert.Equal("G3U3|同意", Value("Select e.FCheckerID+'|'+e.FCheckComment from t_OA_FileExamines e inner join t_OA_Files f on e.FFileID=f.FFileID Where f.FDocPackID='P27' And e.FCheckResult=1"))
    End Sub

    ' With the files kept on an FTP server that cannot be reached, a file added to a document pack is refused
    ' with the connection message and the add error, and its row is rolled back.
    <Fact>
    Public Sub WithoutAReachableFileServerAnAddedFileIsRefusedAndRolledBack()
        m_Cnn.Execute("Insert into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorID,FCreatorName,FCurOwnerID,FCurOwnerName) Values('P28',N'收文','G2U2','admin','G2U2','admin')")
        m_Cnn.Execute("Insert into t_OA_Func(FFuncID,FFuncName,FParentID,FNodeType,FIndex) Values('F28',N'收文','','func',3)")
        m_Cnn.Execute("Insert into t_r_syspara(FKey,FName,FValue,FVisible) Values('@@FileStoreServer',N'文件服务器','127.0.0.1',1)")
        Dim Txt = Path.Combine(m_Db.AppDir, "收文.txt")
        IO.File.WriteAllText(Txt, "收文")
        m_OA.OA_DocPack_File_StoreType = FileStoreTypeEnum.File
        m_OA.OA_DocPack_File_StorePath = "oa"
        Try
            Using d As New FormDriver
                d.On("DialogForm", Sub(f, n) Ui.AnswerFileDialog(f, Txt))
                d.On("frmDocPackProc", Sub(f, n)
                                           If n = 0 Then Command(f, "cmdAddOLEFile")
                                           If n = 1 Then Command(f, "cmdClose")
                                       End Sub)
                m_OA.OpenDocPack("P28", "F28")
                Assert.Equal(2, d.Messages.Count)
                Assert.Equal("文件服务器连接失败，请检查文件服务器及文件服务器配置！", d.Messages(0))
                Assert.StartsWith("添加文件错误，信息：", d.Messages(1))
                Assert.DoesNotContain("Object reference", d.Messages(1))
            End Using
        Finally
            m_OA.OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary
            m_OA.OA_DocPack_File_StorePath = Nothing
            m_Cnn.Execute("Delete from t_r_syspara Where FKey='@@FileStoreServer'")
        End Try
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FDocPackID='P28'")))
    End Sub

    ' A bill is submitted to the approver of its one step, who passes it: the file is passed, the approval is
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

    ' An urge written and sent goes to its receiver's task list as an "Urge" message.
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

    ' A login puts the user on the online list of this machine, once however often the user logs in.
    <Fact>
    Public Sub ALoginKeepsOneOnlineRowForTheUserOnThisMachine()
        m_Db.LoginAsAdmin()
        m_Db.LoginAsAdmin()
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_OA_OnlineUser Where FUserID=2 And FLoginMachine='" & Environment.MachineName.Replace("'", "''") & "'")))
    End Sub

    ' A released notice written for the office's user becomes a "Notify" message to that user, and reads back.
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

    ' In the notices' list a published notice shows as published, its edit form shows 发布 ticked, and after an
    ' edit it stays published.
    <Fact>
    Public Sub APublishedNoticeStaysPublishedAfterAnEdit()
        Dim States As New List(Of String)
        Dim Ticked As Boolean
        Using d As New FormDriver
            d.On("frmNotifyEdit", Sub(f, n)
                                      If n > 0 Then Return
                                      If f.Controls.Find("txtTitle", True)(0).Text = "" Then
                                          FormDriver.SetText(f, "txtTitle", "放假通知")
                                          Ui.Find(Of CheckBox)(f, "chkPromulgate").Checked = True
                                      Else
                                          Ticked = Ui.Find(Of CheckBox)(f, "chkPromulgate").Checked
                                          FormDriver.SetText(f, "txtTitle", "放假通知（改）")
                                      End If
                                      FormDriver.Click(f, "btnOK")
                                  End Sub)
            Dim ID = m_OA.NotifyAdd()
            d.On("frmNotifyMgr", Sub(f, n)
                                     Dim l = Ui.Find(Of ListView)(f, "lvwNotify")
                                     Dim Item = l.Items.Cast(Of ListViewItem)().First(Function(i) CStr(i.Tag) = ID)
                                     States.Add(Item.Text & "|" & Item.SubItems(4).Text)
                                     If n = 0 Then
                                         Item.Selected = True
                                         FormDriver.Click(f, "btnEdit")
                                     Else
                                         FormDriver.Click(f, "btnClose")
                                     End If
                                 End Sub)
            m_OA.NotifyMgr()
            Assert.Empty(d.Messages)
            Assert.Equal("1", Value("Select cast(FPromulgate as varchar(1)) from t_OA_Notify Where FNotifyID='" & ID & "'"))
        End Using
        Assert.True(Ticked)
        Assert.Equal({"放假通知|已发布", "放假通知（改）|已发布"}, States.ToArray())
    End Sub

    ' The task grid a navigation layer holds (refreshing every second as designed) shows the logged-in user's
    ' received messages, newest first, and a message that comes later without a click; placed as the layer designer
    ' places it, the grid refreshes every 60 seconds.
    <Fact>
    Public Sub TheNavigationPagesTaskGridShowsTheUsersMessagesAndRefreshesByItself()
        Dim Menu As New Easy.Win.MainMenu.EasyMenu
        Menu.UserID = 2
        Menu.Connection = m_Cnn
        m_Cnn.Execute("Insert into t_menu_nvg_layer(FLayerID,FLayerName,FIndex,FActiveNodeID,FShowCorrelative) Values('oa',N'办公',9,'',0)")
        InsertDesignRow("t_menu_nvg_layer_ctl", "FLayerID", "oa", "FCtlClass", "TaskMsgGrid", "FName", "TaskGrid1", "FTop", 10, "FLeft", 10, "FWidth", 400, "FHeight", 160,
                        "FFont", "宋体, 9pt", "FAnchor", 5, "FForeColor", 1)
        Dim Msg = Sub(ID As String, Receiver As String, State As String, Sent As String)
                      m_Cnn.Execute("Insert into t_OA_TaskMsg(FTaskMsgID,FMsgType,FMsgState,FDocPackID,FBusinessName,FContent,FSenderID,FSenderName,FSendTime,FReceiverID) Values('" & ID & "','Urge','" & State & "','',N'事项" & ID & "',N'内容','G3U3','lisi','" & Sent & "','" & Receiver & "')")
                  End Sub
        Msg("T1", "G2U2", "NotArrive", "2024-01-01 08:00:00")
        Msg("T2", "G2U2", "Finish", "2024-01-02 08:00:00")
        Msg("T3", "G3U3", "NotArrive", "2024-01-03 08:00:00")
        Using d As New FormDriver, f As New Form, Nvg As New Easy.Win.MainMenu.NavigationPanel
            f.Size = New Drawing.Size(800, 600)
            Nvg.Dock = DockStyle.Fill
            f.Controls.Add(Nvg)
            f.Show()
            Dim Placed As New TaskMsgGrid
            f.Controls.Add(Placed)
            EasyWinTests.Pump()
            Assert.Equal(60, Placed.RefreshInterval)
            Nvg.ShowLayer("oa")
            Dim Grid = Nvg.Controls.Find("Page", True)(0).Controls.OfType(Of TaskMsgGrid)().Single().Grid
            Dim Shown = Function() String.Join(",", Enumerable.Range(0, Grid.Rows.Count).Select(Function(i) CStr(Grid.Item(i, "FBusinessName"))))
            Assert.Equal("事项T1", Shown())
            Msg("T4", "G2U2", "NotArrive", "2024-01-04 08:00:00")
            For i As Integer = 1 To 30
                EasyWinTests.Pump()
            Next
            Assert.Equal("事项T4,事项T1", Shown())
            Assert.Empty(d.Messages)
        End Using
    End Sub

    ' The user's own mail account set from the e-mail form is kept (the password not as typed) and used to send.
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

    ' A basic-data item's editor is exported to the Excel template of its class, saved under the given name: the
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

    ' A bill of two approval steps is submitted to the approver of the first, who refers it on to the next
    ' approver: the referral succeeds, the file goes to the next approver at the next step and he gets the message.
    <Fact>
    Public Sub ABillReferredToTheNextStepGoesToTheNextApprover()
        m_Cnn.Execute("create table Bill_Trip (FBillID int not null primary key, FDays int)")
        m_Cnn.Execute("Insert into Bill_Trip(FBillID,FDays) Values(1,2)")
        InsertDesignRow("t_m_form", "FTemplateID", "Trip", "FTemplateName", "出差单", "FUpdateTableName", "Bill_Trip", "FSourceString", "Select Bill_Trip.* From Bill_Trip",
                        "FWidth", 400, "FHeight", 300, "FPageWidth", 380, "FPageHeight", 280, "FVisible", 1, "FIndex", 10)
        m_Cnn.Execute("Insert into t_OA_DocInfo(FDocInfoID,FDocInfoName,FSrcType,FSrcID,FNodeType) Values('D07',N'出差单'," & CInt(QueryTypeEnum.BillBase) & ",'Trip','form')")
        For s As Integer = 0 To 1
            m_Cnn.Execute("Insert into t_OA_DocChkStep(FDocInfoID,FStep,FStepName,FMustProc,FOptional,FIntoDoc,FDirectlyLeader) Values('D07'," & s & ",N'审批" & s & "',1,0,0,0)")
        Next
        m_Cnn.Execute("Insert into t_OA_DocChkStepOrg(FDocInfoID,FStep,FOrgnizeID,FOrgnizeType,FIndex) Values('D07',0,'3','G',1)")
        Using d As New FormDriver
            d.On("frmSelExamineLeader", Sub(f, n)
                                            Dim t = Ui.Find(Of TreeView)(f, "tvwOperator")
                                            t.SelectedNode = t.Nodes.Find("G3U3", True)(0)
                                            FormDriver.Click(f, "btnOK")
                                        End Sub)
            Assert.True(EasyOA.OASubmit("Trip", "1"), String.Join("|", d.Messages))
        End Using

        Dim Msg As String = ""
        Try
            Assert.True(m_OA.ExamineReferToNextStep(QueryTypeEnum.BillBase, "Trip", 1, "请审批", "G3U3", "G2U2", Msg), Msg)
            Assert.Equal("G2U2|1", Value("Select FCheckerID+'|'+cast(FCheckStep as varchar(10)) from t_OA_Files Where FFileID='Trip-1'"))
            Assert.Equal("Finish", Value("Select FMsgState from t_OA_TaskMsg Where FMsgType='BillExaming' And FDocPackID='Trip' And FReceiverID='G3U3'"))
            Assert.Equal("NotArrive", Value("Select FMsgState from t_OA_TaskMsg Where FMsgType='BillExaming' And FDocPackID='Trip' And FReceiverID='G2U2'"))
            Assert.Equal("请审批", Value("Select FCheckComment from t_OA_FileExamines Where FFileID='Trip-1' And FCheckResult=1"))
        Finally
            ' the administrator's task list is left as the other tests expect it
            m_Cnn.Execute("Delete from t_OA_TaskMsg Where FDocPackID='Trip'")
        End Try
    End Sub

    ' A file of a document pack whose delete list names only its creator, without a sharing level (as the share
    ' form stores it with 删除 unticked), is refused to another user, and stays in the pack.
    <Fact>
    Public Sub AFileWhoseDeleteListNamesOnlyItsCreatorIsNotRemovedByAnother()
        m_Cnn.Execute("Insert into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorID,FCreatorName,FCurOwnerID,FCurOwnerName) Values('PF1',N'收文','G2U2','admin','G2U2','admin')")
        m_Cnn.Execute("Insert into t_OA_Func(FFuncID,FFuncName,FParentID,FNodeType,FIndex) Values('FF1',N'收文','','func',4)")
        m_Cnn.Execute("Insert into t_OA_Files(FDocPackID,FFileID,FParentID,FFileDesc,FFileExtension,FFileType,FNodeType,FIntoFolder,FIndex,FCreatorID,FCreatorName,FViewableUsers,FEditableUsers,FDelableUsers) Values('PF1','PF1-1','',N'通知','.txt','file',0,1,1,'G2U2','admin','Level:4;;','2;','2;')")
        Assert.True(New Easy.Win.EasyUser.EasyUser().Login(3, "127.0.0.1," & m_Db.Port, "sa", "sa", Easy.Win.EasyUser.SQLConnectType.SQLServer身份, "EasyStockMgr", False))
        Using d As New FormDriver
            d.On("frmDocPackProc", Sub(f, n)
                                       If n = 0 Then
                                           Dim t = Ui.Find(Of TreeView)(f, "tvwFiles")
                                           t.SelectedNode = t.Nodes.Find("PF1-1", True)(0)
                                           Command(f, "cmdRemoveFile")
                                       Else
                                           Command(f, "cmdClose")
                                       End If
                                   End Sub)
            m_OA.OpenDocPack("PF1", "FF1")
            Assert.Equal({"对不起，您无权删除该文书文件！"}, d.Messages.ToArray())
        End Using
        Assert.Equal("1", Value("Select cast(FIntoFolder as varchar(1)) from t_OA_Files Where FFileID='PF1-1'"))
    End Sub

    ' The receivers' tree of the notice form shows each top group once, and given a top group filter only that
    ' group.
    <Fact>
    Public Sub TheOrganisationTreeShowsOnlyTheTopGroupItsFilterNames()
        m_Cnn.Execute("Insert into t_UserGroup(FID,FGroupName,FFullName,FParentID,FIndex,FLeaderID) Values(26,N'财务部',N'财务部',0,26,'')")
        Dim Opened As String = "", Filtered As String = ""
        Try
            Using d As New FormDriver
                d.On("frmNotifyEdit", Sub(f, n)
                                          Dim t = Ui.Find(Of TreeView)(f, "tvwReceivers")
                                          Dim Roots = Function() String.Join(",", t.Nodes.Cast(Of TreeNode)().Select(Function(x) x.Name))
                                          Opened = Roots()
                                          t.GetType().GetProperty("TopGroupIDFilter").SetValue(t, "26")
                                          Filtered = Roots()
                                          FormDriver.Click(f, "btnCancel")
                                      End Sub)
                m_OA.NotifyAdd()
                Assert.Empty(d.Messages)
            End Using
        Finally
            m_Cnn.Execute("Delete from t_UserGroup Where FID=26")
        End Try
        Assert.Equal("G3,G26", Opened)
        Assert.Equal("G26", Filtered)
    End Sub

    ' In a cell of the Excel template a placeholder right after one whose value is empty is filled as well.
    <Fact>
    Public Sub APlaceholderRightAfterAnEmptyOneIsFilledInTheExcelTemplate()
        InsertExcelTemplate("D49", "49", "制表：[@NoSuchVariable][@LoginUserID]")
        Dim Target = Path.Combine(m_Db.AppDir, "物料卡49.xls")
        Using Editor As New Form, d As New FormDriver
            m_OA.ExportToExcelForBasicEditor("49", New Easy.Win.EasyBase.BasicDataEditor(Editor), "", False, Target, False)
            Assert.Empty(d.Messages)
        End Using
        Using s = IO.File.OpenRead(Target)
            Assert.Equal("制表：2", New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0).GetRow(1).GetCell(1).StringCellValue)
        End Using
    End Sub

    ' An export to the Excel template given a file name but asked to show the save dialog stops quietly when the
    ' dialog is cancelled, and writes no file.
    <Fact>
    Public Sub AnExportWhoseSaveDialogIsCancelledStopsAndWritesNothing()
        InsertExcelTemplate("D41", "41", "制表：[@LoginUserID]")
        Dim Target = Path.Combine(m_Db.AppDir, "物料卡41.xls")
        Using Editor As New Form, d As New FormDriver
            d.On("DialogForm", Sub(f, n)
                                   Dim Cancel = f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel")
                                   f.BeginInvoke(New MethodInvoker(Sub() Cancel.PerformClick()))
                               End Sub)
            m_OA.ExportToExcelForBasicEditor("41", New Easy.Win.EasyBase.BasicDataEditor(Editor), "", True, Target, False)
            Assert.Empty(d.Messages)
        End Using
        Assert.False(IO.File.Exists(Target))
    End Sub

    ' A document pack file of a two-step document whose last step alone takes the direct leader is submitted to
    ' the approver its first step lists.
    <Fact>
    Public Sub ADocPackFileIsSubmittedToTheApproverOfTheStepItGoesTo()
        m_Cnn.Execute("Insert into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorID,FCreatorName,FCurOwnerID,FCurOwnerName) Values('P42',N'发文','G2U2','admin','G2U2','admin')")
        m_Cnn.Execute("Insert into t_OA_Func(FFuncID,FFuncName,FParentID,FNodeType,FIndex) Values('F42',N'发文','','func',5)")
        m_Cnn.Execute("Insert into t_OA_DocInfo(FDocInfoID,FDocInfoName,FSrcType,FSrcID,FNodeType) Values('D42',N'发文稿',0,'','word')")
        For s As Integer = 0 To 1
            m_Cnn.Execute("Insert into t_OA_DocChkStep(FDocInfoID,FStep,FStepName,FMustProc,FOptional,FIntoDoc,FDirectlyLeader) Values('D42'," & s & ",N'审批" & s & "',1,0,0," & s & ")")
        Next
        m_Cnn.Execute("Insert into t_OA_DocChkStepOrg(FDocInfoID,FStep,FOrgnizeID,FOrgnizeType,FIndex) Values('D42',0,'3','G',1)")
        m_Cnn.Execute("Insert into t_OA_Files(FDocPackID,FFileID,FParentID,FDocInfoID,FFileDesc,FFileExtension,FFileType,FNodeType,FIntoFolder,FIndex,FCreatorID,FCreatorName) Values('P42','P42-1','','D42',N'发文稿','.doc','file',0,0,1,'G2U2','admin')")
        Using d As New FormDriver
            d.On("frmSelExamineLeader", Sub(f, n)
                                            Dim t = Ui.Find(Of TreeView)(f, "tvwOperator")
                                            t.SelectedNode = t.Nodes.Find("G3U3", True)(0)
                                            FormDriver.Click(f, "btnOK")
                                        End Sub)
            ' 提交审批 is enabled once the window has asked its commands' state, after it shows
            d.On("frmDocPackProc", Sub(f, n) If n > 0 Then Command(f, If(n = 1, "cmdRefer", "cmdClose")))
            m_OA.OpenDocPack("P42", "F42")
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Examing|G3U3|0", Value("Select FCheckState+'|'+FCheckerID+'|'+cast(FCheckStep as varchar(10)) from t_OA_Files Where FFileID='P42-1'"))
    End Sub

    ' Of two Excel templates of a basic-data class the selection dialog lists both, and the one picked is exported.
    <Fact>
    Public Sub OfTwoExcelTemplatesOfAClassThePickedOneIsExported()
        InsertExcelTemplate("D57", "57", "制表：[@LoginUserID]")
        InsertExcelTemplate("D58", "57", "制表：[@LoginUserID]")
        Dim Target = Path.Combine(m_Db.AppDir, "物料卡57.xls")
        Dim Listed As Integer = -1
        Using Editor As New Form, d As New FormDriver
            d.On("frmModelSel", Sub(f, n)
                                    Listed = Ui.Find(Of ListView)(f, "ListView1").Items.Count
                                    FormDriver.Click(f, If(Listed > 0, "btnOk", "btnCancel"))
                                End Sub)
            m_OA.ExportToExcelForBasicEditor("57", New Easy.Win.EasyBase.BasicDataEditor(Editor), "", False, Target, False)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(2, Listed)
        Using s = IO.File.OpenRead(Target)
            Assert.Equal("制表：2", New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0).GetRow(1).GetCell(1).StringCellValue)
        End Using
    End Sub

    ' A field of the Excel template placed on an area of cells is filled from the text of the area's first cell.
    <Fact>
    Public Sub AFieldOnAnAreaOfCellsIsFilledInTheExcelTemplate()
        InsertExcelTemplate("D67", "67", "制表：[@LoginUserID]")
        m_Cnn.Execute("Update t_OA_Files_Fields set FFieldName='B2:C2' Where FFileID='TD67'")
        Dim Target = Path.Combine(m_Db.AppDir, "物料卡67.xls")
        Using Editor As New Form, d As New FormDriver
            m_OA.ExportToExcelForBasicEditor("67", New Easy.Win.EasyBase.BasicDataEditor(Editor), "", False, Target, False)
            Assert.Empty(d.Messages)
        End Using
        Using s = IO.File.OpenRead(Target)
            Assert.Equal("制表：2", New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0).GetRow(1).GetCell(1).StringCellValue)
        End Using
    End Sub

    ' A basic item passed by its approver: the pass handler is told it is a basic item and gets the item in the
    ' basic-data window of its class.
    <Fact>
    Public Sub ABasicItemPassedReachesThePassHandlerAsABasicItem()
        m_Cnn.Execute("create table Base_Car (FID int not null primary key, FName nvarchar(50))")
        m_Cnn.Execute("Insert into Base_Car(FID,FName) Values(1,N'货车')")
        InsertDesignRow("t_ItemClass", "FItemClassID", "62", "FName", "车辆", "FSQLTableName", "Base_Car", "FUseFreeEditForm", 1)
        InsertDesignRow("t_m_form", "FTemplateID", "62", "FTemplateName", "车辆", "FClass", 1, "FUpdateTableName", "Base_Car", "FSourceString", "Select Base_Car.* From Base_Car",
                        "FWidth", 400, "FHeight", 300, "FPageWidth", 380, "FPageHeight", 280)
        Dim Seen As String = ""
        Dim Pass As Easy.Win.OA.EventHandler.AfterExaminePassEventHandler =
            Sub(s, e) Seen = e.QueryType.ToString() & "|" & e.DataForm.GetType().Name & "|" & CStr(CType(e.DataForm, Easy.Win.MiriBex.DataWindow).CurDataID)
        AddHandler m_OA.EventHandler.AfterExaminePass, Pass
        Dim Msg As String = ""
        Try
            Using d As New FormDriver
                Assert.True(m_OA.ExamineOKAndFinish(QueryTypeEnum.Basic, "62", 1, "G3U3", "同意", Msg), Msg)
                Assert.Empty(d.Messages)
            End Using
        Finally
            RemoveHandler m_OA.EventHandler.AfterExaminePass, Pass
        End Try
        Assert.Equal("Basic|BasicDataWindow|1", Seen)
    End Sub

End Class
