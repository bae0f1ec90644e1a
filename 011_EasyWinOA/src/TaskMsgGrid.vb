' A user control that shows the logged-in user's task messages in a grid and keeps the task table
' in step with notices and alarm definitions. RefreshData first updates notice-linked messages,
' then AlarmGenerateTask turns alarm definitions into ERPAlarm or BillCheck messages, then marks
' NotArrive messages as received, and finally reloads the grid. A timer drives RefreshData every
' RefreshInterval seconds, doing a full Retrieve only on its first tick. Processing a row, by
' double-click or context menu, dispatches on FMsgType to a form or a ModMain call, hands unknown
' types to the host through OnProcessTaskMsg, and then raises AfterProcessTaskMsg. Every receiver
' ID is built as "G" & GroupID & "U" & UserID.
Imports System.ComponentModel
Public Class TaskMsgGrid
    ''' <summary>
    ''' Bound to the shared user event source so that the SkinChanged handler at the bottom of the
    ''' class can restyle this control.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = ModMain.EasyUser.EventHandler
    Public Event AfterProcessTaskMsg(ByVal sender As Object, ByVal e As AfterProcessTaskMsgEventArgs)
    Public Event OnProcessTaskMsg(ByVal sender As Object, ByVal e As OnProcessTaskMsgEventArgs)
    ''' <summary>
    ''' Backing field for RefreshInterval, in seconds; the initial 60 does not start the timer by
    ''' itself, because only the property setter touches Timer1.
    ''' </summary>
    Private DataRefreshTimeInteval As Integer = 60
    ''' <summary>
    ''' Stays False until the first timer tick, so that tick calls RefreshData with Retrieve=True,
    ''' and every later tick only refreshes the grid.
    ''' </summary>
    Private Retrieved As Boolean


    ''' <summary>
    ''' Counts the rows currently loaded in the grid, so the value reflects the last retrieve or
    ''' refresh rather than the database.
    ''' </summary>
    Public ReadOnly Property TaskCount() As Integer
        Get
            Return Me.GridTaskMsg.Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Skin settings are applied only when a skin exists; grid construction and the refresh
    ''' interval are set up only when ModMain.Cnn exists, so without a connection the
    ''' RefreshInterval setter is not run from here.
    ''' </summary>
    Private Sub TaskMsgGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If ModMain.EasyUser.Skin IsNot Nothing Then
            ModMain.EasyUser.SetSkin(Me)
            Me.C1ContextMenuTaskMsg.BackColor = ModMain.EasyUser.Skin.CommandBackColor
            Me.C1CommandHolder1.LookAndFeel = ModMain.EasyUser.Skin.CommandLookAndFeel
        End If
        If ModMain.Cnn IsNot Nothing Then
            ' Builds the grid from the "OA_TaskMsg" definition before ReadGridSetting applies the
            ' saved layout, stored under the same key that cmdTaskGridSet_Click writes.
            ModMain.MiriBex.ContructGrid("OA_TaskMsg", Me.GridTaskMsg, Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery)
            ModMain.EasyUser.ReadGridSetting(Me.GridTaskMsg, "EasyOA.GridTaskMsg")
            ' Val turns a non-numeric stored value into 0, which the setter treats as "no
            ' automatic refresh"; a missing value falls back to 60 seconds.
            Me.RefreshInterval = Val(ModMain.EasyUser.ReadLocalValue("TaskRefreshInterval", 60))
        End If


    End Sub
    ''' <summary>
    ''' The setter always stores the value, but only a positive value arms the timer, converting
    ''' seconds to milliseconds (60 becomes 60000); 0 or a negative value stops it. Values above
    ''' about 2.1 million seconds overflow the Integer multiplication and throw.
    ''' </summary>
    <Description("刷新数据间隔秒数，0表示不自动刷新。"), DefaultValueAttribute(60)> _
    Public Property RefreshInterval() As Integer
        Get
            Return Me.DataRefreshTimeInteval
        End Get
        Set(ByVal value As Integer)
            Me.DataRefreshTimeInteval = value
            If value > 0 Then
                Me.Timer1.Interval = value * 1000
                Me.Timer1.Enabled = True
            Else
                Me.Timer1.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' The control is disabled while the refresh runs, so the user cannot process a row mid-reload;
    ''' the first tick passes Retrieve=True because Retrieved is still False.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Enabled = False
        RefreshData(ModMain.Cnn, Not Retrieved)
        Retrieved = True
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Every read here passes Nothing as the row, the same form used after the right-click handler
    ''' sets GridTaskMsg.Row, so the command acts on the grid's current row. The branches compare
    ''' the Object MsgType with strings through late binding.
    ''' </summary>
    Private Sub cmdTaskProcess_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTaskProcess.Click
        Dim MsgType As Object = Me.GridTaskMsg.Item(Nothing, "FMsgType")
        If MsgType = "Normal" OrElse MsgType = "Examing" Then
            Dim Proc As New frmDocPackProc
            Proc.TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
            Proc.DocPackID = Me.GridTaskMsg.Item(Nothing, "FDocPackID")
            Proc.FuncID = Me.GridTaskMsg.Item(Nothing, "FFuncID")
            Proc.ShowDialog()
            Proc.Dispose()
            Proc = Nothing

        ElseIf MsgType = "Task" OrElse MsgType = "WorkPack" Then
            ' Same as the Normal/Examing branch, except that FreeFileShareLevel is set to 10
            ' before the dialog opens.
            Dim Proc As New frmDocPackProc
            Proc.TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
            Proc.DocPackID = Me.GridTaskMsg.Item(Nothing, "FDocPackID")
            Proc.FuncID = Me.GridTaskMsg.Item(Nothing, "FFuncID")
            Proc.FreeFileShareLevel = 10
            Proc.ShowDialog()
            Proc.Dispose()
            Proc = Nothing

        ElseIf MsgType = "TaskAlert" Then
            ' For TaskAlert rows, FDocPackID holds the numeric FID of an alert definition.
            ' FProcessType 1 opens the doc-pack form after making sure a t_OA_DocPacks row exists,
            ' 2 opens the FFuncID bill in Add mode, and any other value does nothing.
            Dim ProcessType As Object = ModMain.Cnn.GetSingleValue("Select FProcessType from t_AlertDefinition Where FID=" & Val(Me.GridTaskMsg.Item(Nothing, "FDocPackID")))
            If ProcessType = 1 Then
                ' The insert runs only when the count is 0, so processing the same alert twice
                ' does not create a duplicate doc pack; the logged-in user becomes both creator
                ' and current owner.
                Dim intCount As Object = ModMain.Cnn.GetSingleValue("Select count(*) from t_OA_DocPacks Where FDocPackID='" & EasyFC.SQLEncode(Me.GridTaskMsg.Item(Nothing, "FDocPackID")) & "'")
                If intCount = 0 Then
                    Dim strSQl As String
                    strSQl = "Insert Into t_OA_DocPacks(FDocPackID,FDocPackName,FCreatorName,FCreatorID,FCreateTime,FCurOwnerName,FCurOwnerID)" & _
                                        "Values('" & EasyFC.SQLEncode(Me.GridTaskMsg.Item(Nothing, "FDocPackID")) & "','" & EasyFC.SQLEncode(Me.GridTaskMsg.Item(Nothing, "FBusinessName")) & "','" & _
                                        EasyFC.SQLEncode(ModMain.EasyUser.GetLoginUserRealName) & "','G" & ModMain.GroupID & "U" & ModMain.UserID & "',getdate(),'" & _
                                        EasyFC.SQLEncode(ModMain.EasyUser.GetLoginUserRealName) & "','G" & ModMain.GroupID & "U" & ModMain.UserID & "')"
                    ModMain.Cnn.Execute(strSQl)
                End If

                Dim Proc As New frmDocPackProc
                Proc.TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
                Proc.DocPackID = Me.GridTaskMsg.Item(Nothing, "FDocPackID")
                Proc.FuncID = Me.GridTaskMsg.Item(Nothing, "FFuncID")
                Proc.ShowDialog()
                Proc.Dispose()
                Proc = Nothing
            ElseIf ProcessType = 2 Then
                ModMain.MiriBex.ShowBill(Me.GridTaskMsg.Item(Nothing, "FFuncID"), Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Add)
            End If


        ElseIf MsgType = "UrgeTemp" Then
            ' UrgeTemp passes only the task message ID, whereas cmdUrgeTask_Click passes a
            ' composed text and the sender ID.
            ModMain.UrgeSend(Me.GridTaskMsg.Item(Nothing, "FTaskMsgID"))

        ElseIf MsgType = "Urge" Then
            ' Urge and Reply rows both open frmUrgeReply; the grid reloads only when the dialog
            ' returns OK.
            Dim Proc As New frmUrgeReply
            Proc.TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
            If Proc.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.GridTaskMsg.RefreshData()
            End If
            Proc.Dispose()
            Proc = Nothing

        ElseIf MsgType = "Reply" OrElse MsgType = "ReplyTemp" Then
            Dim Proc As New frmUrgeReply
            Proc.TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
            If Proc.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.GridTaskMsg.RefreshData()
            End If
            Proc.Dispose()
            Proc = Nothing

        ElseIf MsgType = "BillExaming" Then
            ' Here FDocPackID holds the bill to show and FFlowID is converted with Val, so a
            ' non-numeric flow ID becomes 0. After the modal bill closes, a full retrieve picks up
            ' any state change.
            If Me.GridTaskMsg.Item(Nothing, "FDocPackID") <> "" Then
                ' IsBillExaming is True only for the duration of the modal ShowBill call and is
                ' reset as soon as it returns.
                ModMain.IsBillExaming = True
                ModMain.MiriBex.ShowBill(Me.GridTaskMsg.Item(Nothing, "FDocPackID"), False, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Brow, CInt(Val(Me.GridTaskMsg.Item(Nothing, "FFlowID"))))
                ModMain.IsBillExaming = False
                cmdTaskRefresh_Click(Nothing, Nothing)
            End If


        ElseIf MsgType = "BillReturn" Then
            If Me.GridTaskMsg.Item(Nothing, "FDocPackID") <> "" Then
                ModMain.MiriBex.ShowBill(Me.GridTaskMsg.Item(Nothing, "FDocPackID"), False, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Brow, CInt(Val(Me.GridTaskMsg.Item(Nothing, "FFlowID"))))
                cmdTaskRefresh_Click(Nothing, Nothing)
            End If
        ElseIf MsgType = "BillCheck" Then
            ' BillCheck rows come from AlarmGenerateTask, where FFuncID is the bill template and
            ' FFlowID is the bill ID. During the modal call the task ID and this grid are exposed
            ' through ModMain; afterwards only TaskMsgID is cleared.
            If Me.GridTaskMsg.Item(Nothing, "FFuncID") <> "" Then
                'bill check process
                ModMain.TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
                ModMain.TaskMsgGrid = Me
                ModMain.MiriBex.ShowBill(Me.GridTaskMsg.Item(Nothing, "FFuncID"), False, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Brow, CInt(Val(Me.GridTaskMsg.Item(Nothing, "FFlowID"))))
                ModMain.TaskMsgID = ""
                cmdTaskRefresh_Click(Nothing, Nothing)
            End If

        ElseIf MsgType = "ERPAlarm" Then
            ' ERPAlarm rows store the alarm's FQueryType in FDocPackID, its FQueryID in FFuncID
            ' and its name in FBusinessName, so this branch reloads the alarm by name and rebuilds
            ' its filter.
            If Me.GridTaskMsg.Item(Nothing, "FFuncID") <> "" Then
                Dim ConRow As DataRow
                ConRow = ModMain.Cnn.GetSingleRow("Select FAttachFilter,FInVariable,FInVariableDefault from t_r_alarm Where FName='" & EasyFC.SQLEncode(Me.GridTaskMsg.Item(Nothing, "FBusinessName")) & "'")
                ' When the alarm definition is gone, the whole handler exits here, so
                ' AfterProcessTaskMsg is not raised for that row.
                If ConRow Is Nothing Then Exit Sub
                Dim Filter As String = ModMain.EasyWhere.SetSysPara(ConRow("FAttachFilter"))
                Dim InVarValue As Double
                If Filter <> "" AndAlso ConRow("FInVariable") <> "" Then
                    ' Only the first "@" is replaced, with the numeric local value; for example,
                    ' filter "FQty<@" with a stored value of 5 becomes "FQty<5". When FInVariable
                    ' is empty, the filter is used as SetSysPara returned it.
                    Dim Pi As Integer = InStr(Filter, "@")
                    If Pi > 0 Then
                        Dim Str1 As String = Strings.Left(Filter, Pi - 1)
                        InVarValue = Val(ModMain.EasyUser.ReadLocalValue(ConRow("FInVariable"), ConRow("FInVariableDefault")))
                        Filter = Str1 & InVarValue & Mid(Filter, Pi + 1)
                    End If
                End If

                ' The query type comes back as a number parsed from FDocPackID; a BillDetail type,
                ' or a value matching no listed type, opens nothing.
                Dim QueryType As Double = Val(Me.GridTaskMsg.Item(Nothing, "FDocPackID"))
                If QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Report Then
                    ModMain.EasyReport.ShowReport(Me.GridTaskMsg.Item(Nothing, "FFuncID"), Easy.Win.EasyReport.FormShowConstants.vbModal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.RetrieveWithFilter, , , Filter)
                ElseIf QueryType = Easy.Win.EasyWhere.QueryTypeEnum.BillBase Then
                    ModMain.MiriBex.BillList(Easy.Win.MiriBex.FormShowConstants.vbModeless, Me.GridTaskMsg.Item(Nothing, "FFuncID"), Filter, Me.GridTaskMsg.Item(Nothing, "FBusinessName"), Easy.Win.MiriBex.RetrieveAfterOpenEnum.NotShowFilterDialog)
                ElseIf QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Basic Then
                    ' For Basic queries, FFuncID is an item class ID, and the table passed to
                    ' BaseManager is looked up from t_ItemClass.
                    ModMain.EasyBase.BaseManager(ModMain.Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(Me.GridTaskMsg.Item(Nothing, "FFuncID")) & "'"), Filter, , , Easy.Win.EasyBase.FormShowConstants.vbModal, Easy.Win.EasyBase.RetrieveAtOpenEnum.Retrieve)
                ElseIf QueryType = Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery Then
                    ModMain.MiriBex.CustomDataList(Me.GridTaskMsg.Item(Nothing, "FFuncID"), Filter, , Me.GridTaskMsg.Item(Nothing, "FBusinessName"), Easy.Win.MiriBex.RetrieveAfterOpenEnum.NotShowFilterDialog)
                ElseIf QueryType = Easy.Win.EasyWhere.QueryTypeEnum.BillDetail Then
                    'navigator add new bill
                End If
            End If
        ElseIf MsgType = "Notify" Then
            ' For Notify rows, FDocPackID is the notice ID, the same key RefreshData matches
            ' against t_OA_Notify.FNotifyID.
            ModMain.NotifyRead(Me.GridTaskMsg.Item(Nothing, "FDocPackID"))
        Else
            'Support Usercontrol FormChanged to show task process form.
            Dim Ev As New OnProcessTaskMsgEventArgs
            ' Types not handled above go to the host through OnProcessTaskMsg; only the type and
            ' ID are passed, and nothing is read back from the event args.
            Ev.m_MsgType = Me.GridTaskMsg.Item(Nothing, "FMsgType")
            Ev.m_TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
            RaiseEvent OnProcessTaskMsg(Me, Ev)
            Ev = Nothing
        End If


        ' The type and ID are read again from the current row after the branch has run, so in
        ' branches that refresh the grid they come from whichever row is current after that
        ' refresh.
        Dim AfterEv As New AfterProcessTaskMsgEventArgs
        AfterEv.m_MsgType = Me.GridTaskMsg.Item(Nothing, "FMsgType")
        AfterEv.m_TaskMsgID = Me.GridTaskMsg.Item(Nothing, "FTaskMsgID")
        RaiseEvent AfterProcessTaskMsg(Me, AfterEv)
        AfterEv = Nothing
    End Sub
    Private Sub GridTaskMsg_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridTaskMsg.DoubleClick
        ' cmdTaskProcess_Click never reads its arguments, so passing Nothing is enough.
        Me.cmdTaskProcess_Click(Nothing, Nothing)
    End Sub
    Private Sub GridTaskMsg_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridTaskMsg.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Moving the current row to the row under the mouse comes first, because the enable
            ' and visibility checks and the menu commands all read the current row.
            Me.GridTaskMsg.Row = Me.GridTaskMsg.MouseRow
            Me.cmdTaskProcess.Enabled = Me.GridTaskMsg.Rows.Count > 0
            ' The urge command appears only for "Audit" rows; that type has no branch in
            ' cmdTaskProcess_Click, so processing such a row goes to OnProcessTaskMsg.
            Me.cmdUrgeTask.Visible = Me.GridTaskMsg.Item(Nothing, "FMsgType") = "Audit"
            Me.C1ContextMenuTaskMsg.ShowContextMenu(sender, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Sets an icon per row in the FTaskImage column; grid row i maps to FlexGrid row i plus the
    ''' fixed row count, so with one header row, data row 0 is drawn at FlexGrid row 1. BillExaming
    ''' and BillCheck share the "Examing" image, while other types use the ImageList key equal to
    ''' their type.
    ''' </summary>
    Private Sub GridTaskMsg_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridTaskMsg.RetrieveEnd
        Dim pi As Integer = Me.GridTaskMsg.FlexGrid.Cols.IndexOf("FTaskImage")
        Dim pj As Integer = Me.GridTaskMsg.FlexGrid.Rows.Fixed
        Dim i As Integer
        Dim MsgType As Object
        For i = 0 To Me.GridTaskMsg.Rows.Count - 1
            MsgType = Me.GridTaskMsg.Item(i, "FMsgType")
            If MsgType = "BillExaming" OrElse MsgType = "BillCheck" Then
                Me.GridTaskMsg.FlexGrid.SetCellImage(i + pj, pi, Me.ImageList.Images("Examing"))
            Else
                Me.GridTaskMsg.FlexGrid.SetCellImage(i + pj, pi, Me.ImageList.Images.Item(Me.GridTaskMsg.Item(i, "FMsgType")))
            End If

        Next
        ' Re-enables drawing that RetrieveStart switched off, so the icons appear in one repaint.
        sender.Redraw = True
    End Sub

    Private Sub GridTaskMsg_RetrieveStart(ByVal sender As Object, ByVal e As EasyGrid.RetrieveStartEventArgs) Handles GridTaskMsg.RetrieveStart
        ' Paired with RetrieveEnd, which turns Redraw back on after the icons are set.
        sender.Redraw = False
    End Sub
    Private Sub cmdUrgeTask_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUrgeTask.Click
        ' Sends the business name plus the alert definition name, found through t_AlertData where
        ' FID equals the row's FDocPackID, to the row's FSenderID.
        ModMain.UrgeSend(Me.GridTaskMsg.Item(Nothing, "FBusinessName") & " " & ModMain.Cnn.GetSingleValue("Select b.FName from t_AlertData a inner join t_AlertDefinition b on a.FDefinitionID=b.FID Where a.FID='" & EasyFC.SQLEncode(Me.GridTaskMsg.Item(Nothing, "FDocPackID")) & "'"), Me.GridTaskMsg.Item(Nothing, "FSenderID"))
    End Sub
    Private Sub cmdTaskRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTaskRefresh.Click
        ' Always does a full Retrieve, unlike the timer, which only does one on its first tick.
        RefreshData(ModMain.Cnn, True)
    End Sub
    Private Sub cmdTaskGridSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTaskGridSet.Click
        ' Saves the layout under the same key that TaskMsgGrid_Load reads back.
        ModMain.EasyUser.GridSet(Me.GridTaskMsg, "EasyOA.GridTaskMsg", True, True, True, True)
    End Sub

    Public ReadOnly Property Grid() As Easy.Win.EasyGrid
        Get
            Return GridTaskMsg
        End Get
    End Property
    Public Sub RefreshData(ByVal Cnn As EasyDBConnection)
        ' This overload only re-runs the grid's current query after the task table has been
        ' updated.
        RefreshData(Cnn, False)
    End Sub
    ''' <summary>
    ''' The order matters: notice-linked states first, then alarm messages, then NotArrive to
    ''' Receive, then the grid load. Messages that AlarmGenerateTask inserts or reopens as NotArrive
    ''' therefore show as Receive, with a receive time, in this same refresh.
    ''' </summary>
    Public Sub RefreshData(ByVal Cnn As EasyDBConnection, ByVal Retrieve As Boolean)

        Dim strSql As String
        ' A Disabled message becomes Receive once its notice is promulgated, has state 1 and has a
        ' start date on or before today. Today is compared as a convert style 102 text
        ' (yyyy.mm.dd).
        strSql = "Update a set a.FMsgState='Receive' from t_OA_TaskMsg a inner join t_OA_Notify b on a.FDocPackID=b.FNotifyID And a.FReceiverID='G" & ModMain.GroupID & _
                    "U" & ModMain.UserID & "' And a.FMsgState='Disable' And b.FPromulgate=1 And b.FState=1 And not b.FStartDate is null And b.FStartDate<=convert(varchar(10),getdate(),102)"
        Cnn.Execute(strSql)

        ' Any unfinished message becomes Finish once its notice's end date is before today, so on
        ' the end date itself it stays open.
        strSql = "Update a set a.FMsgState='Finish' from t_OA_TaskMsg a inner join t_OA_Notify b on a.FDocPackID=b.FNotifyID And a.FReceiverID='G" & ModMain.GroupID & _
                     "U" & ModMain.UserID & "' And a.FMsgState<>'Finish' And b.FPromulgate=1 And b.FState=1 And not b.FEndDate is null And b.FEndDate<convert(varchar(10),getdate(),102)"
        Cnn.Execute(strSql)
        ' An empty name processes every alarm with FSendToOATask>0 and FVisible=1, in FIndex
        ' order.
        AlarmGenerateTask(Cnn, "")
        Me.GridTaskMsg.Connection = Cnn
        Cnn.Execute("Update t_OA_TaskMsg set FReceiveTime=getdate(),FMsgState='Receive' Where FReceiverID='G" & ModMain.GroupID & "U" & ModMain.UserID & "' And FMsgState='NotArrive'")
        If Retrieve Then
            ' Retrieve takes the receiver ID as its argument; the else path re-runs the grid's
            ' existing query.
            Me.GridTaskMsg.Retrieve("G" & ModMain.GroupID & "U" & ModMain.UserID)
        Else
            Me.GridTaskMsg.RefreshData()
        End If
    End Sub
    ''' <summary>
    ''' For each selected alarm, this checks the user's rights, builds the alarm's SQL, injects the
    ''' attached filter and variable, then writes task messages. FSendToOATask 1 keeps one ERPAlarm
    ''' message carrying a row count; 2 keeps one BillCheck message per returned bill.
    ''' </summary>
    Friend Sub AlarmGenerateTask(ByVal Cnn As EasyDBConnection, ByVal AlarmName As String)
        Dim Tb As DataTable
        If AlarmName = "" Then
            Tb = Cnn.GetDataTable("Select * from t_r_alarm Where FSendToOATask>0 And FVisible=1 Order by FIndex")
        Else
            ' A named alarm is read without the FSendToOATask or FVisible conditions.
            Tb = Cnn.GetDataTable("Select * from t_r_alarm Where FName='" & EasyFC.SQLEncode(AlarmName) & "'")
        End If
        Dim TR As DataRow
        Dim strSql As String

        For Each TR In Tb.Rows
            ' From here on, AlarmName holds the SQL-encoded name, ready to be placed straight into
            ' the statements below.
            AlarmName = EasyFC.SQLEncode(TR("FName"))
            'clear taskmsg not process pass BillCheck because of match to 0 rows of select sql.
            If TR("FSendToOATask") = 2 AndAlso (TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.BillBase OrElse TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.Report OrElse TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery) Then
                ' This sweep runs before the permission checks, so every open BillCheck message of
                ' this alarm is closed first. Bills still returned by the query are set back to
                ' NotArrive further down, while the rest stay Finish.
                strSql = "Update t_OA_TaskMsg set FMsgState='Finish' Where FMsgType='BillCheck' And FDocPackID='" & AlarmName & "' And FReceiverID='G" & _
                                        ModMain.GroupID & "U" & ModMain.UserID & "' And FMsgState<>'Finish'"
                Cnn.Execute(strSql)
            End If
            ' A value of ";" means no user restriction; anything else must pass CheckEnabled, or
            ' the alarm is skipped.
            If TR("FVisibleUsers") <> ";" AndAlso Not ModMain.EasyUser.CheckEnabled(Cnn, TR("FVisibleUsers")) Then
                Continue For
            End If

            Dim Connected As Integer
            Dim Sql As String
            Dim Pi As Integer
            Connected = 0
            ' Connected stays 0 except for reports, where t_r_main.FSystemID names the source
            ' system, and a non-zero value makes the query run on a separate connection.
            If TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.Report Then
                '权限
                If Not ModMain.EasyUser.CheckEnabledReport(Cnn, TR("FQueryID")) Then Continue For
                If TR("FSourceString") = "" Then
                    Sql = Cnn.GetSingleValue("Select FSourceString from t_r_main Where FReportID='" & EasyFC.SQLEncode(TR("FQueryID")) & "'")
                Else
                    Sql = TR("FSourceString")
                End If
                ' A trailing ORDER BY is cut off so the SQL can be wrapped in a count subquery or
                ' extended with a WHERE condition.
                Pi = ModMain.EasyWhere.FindSQLWord(Sql, "order")
                If Pi > 0 Then
                    Sql = Strings.Left(Sql, Pi - 1)
                End If
                Sql = ModMain.EasyWhere.SetSysPara(Cnn, Sql)
                Connected = Cnn.GetSingleValue("Select FSystemID from t_r_main Where FReportID='" & EasyFC.SQLEncode(TR("FQueryID")) & "'")

            ElseIf TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.BillBase Then
                If TR("FCheckCommand") <> "" Then
                    If Not ModMain.EasyUser.CheckEnabledBillCommand(Cnn, TR("FQueryID"), TR("FCheckCommand"), False) Then Continue For
                Else
                    If Not ModMain.EasyUser.CheckEnabledBillView(Cnn, TR("FQueryID")) Then Continue For
                End If
                If TR("FSourceString") = "" Then
                    Sql = ModMain.MiriBex.GetBillBaseSQL(Cnn, TR("FQueryID"), False)
                Else
                    Sql = ModMain.EasyWhere.SetSysPara(Cnn, TR("FSourceString"))
                End If


            ElseIf TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.Basic Then
                If TR("FCheckCommand") <> "" Then
                    Dim intJud As Integer = -1
                    ' Maps the check command to an operation code; an unrecognised command leaves
                    ' -1, and no permission check is done at all.
                    Select Case TR("FCheckCommand")
                        Case "Check"
                            intJud = 5
                        Case "UnCheck"
                            intJud = 6
                        Case "LogicDelete"
                            intJud = 4
                        Case "Delete"
                            intJud = 3
                        Case "Edit"
                            intJud = 2
                    End Select
                    If intJud <> -1 AndAlso Not ModMain.EasyUser.CheckEnabledBasicClass(Cnn, TR("FQueryID"), intJud, False, False) Then Continue For
                Else
                    If Not ModMain.EasyUser.CheckEnabledBasicClass(Cnn, TR("FQueryID"), Easy.Win.EasyUser.Operate1Enum.View, False, False) Then Continue For
                End If
                If TR("FSourceString") = "" Then
                    Sql = ModMain.EasyBase.GetBasicSQL(Cnn, TR("FQueryID"))
                Else
                    Sql = ModMain.EasyWhere.SetSysPara(Cnn, TR("FSourceString"))
                End If


            ElseIf TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery Then
                If TR("FSourceString") = "" Then
                    Sql = ModMain.MiriBex.GetQuerySQL(Cnn, TR("FQueryID"))
                Else
                    Sql = ModMain.EasyWhere.SetSysPara(Cnn, TR("FSourceString"))
                End If

            Else
                Sql = ModMain.EasyWhere.SetSysPara(Cnn, TR("FSourceString"))

            End If
            ' An alarm whose SQL resolves to empty produces no messages and is not closed here.
            If Sql = "" Then Continue For

            Dim InVarValue As Double = 0
            ' "@@SET" counts as no stored value: InVarValue stays 0, and a "@" in the SQL is
            ' simply removed further down.
            If TR("FInVariable") <> "" AndAlso TR("FInVariable") <> "@@SET" Then
                InVarValue = Val(ModMain.EasyUser.ReadLocalValue(TR("FInVariable"), TR("FInVariableDefault")))
            End If
            Dim Filter As String
            If TR("FAttachFilter") <> "" Then
                Filter = ModMain.EasyWhere.SetSysPara(Cnn, TR("FAttachFilter"))

                ' A "@" in the filter requires a variable, otherwise the alarm is skipped. With
                ' one, the filter gets the value and the first "@" in the SQL is removed.
                Pi = InStr(Filter, "@")
                If Pi > 0 Then
                    If TR("FInVariable") = "" Then
                        Continue For
                    Else
                        Filter = Strings.Left(Filter, Pi - 1) & InVarValue & Mid(Filter, Pi + 1)
                        Pi = InStr(Sql, "@")
                        If Pi > 0 Then
                            Sql = Strings.Left(Sql, Pi - 1) & Mid(Sql, Pi + 1)
                        End If
                    End If
                End If
                ' Appends the filter with And or Where depending on whether the SQL already has a
                ' WHERE; for example, "select * from t" with filter "FQty<5" becomes "select *
                ' from t Where (FQty<5)".
                Pi = ModMain.EasyWhere.FindSQLWhere(Sql)
                Sql = Sql & IIf(Pi > 0, " And ", " Where ") & "(" & Filter & ")"

            End If
            ' Only the first remaining "@" in the SQL is handled: removed when there is no
            ' variable or it is "@@SET", otherwise replaced by the value.
            Pi = InStr(Sql, "@")
            If Pi > 0 Then
                If TR("FInVariable") = "" OrElse TR("FInVariable") = "@@SET" Then
                    Sql = Strings.Left(Sql, Pi - 1) & Mid(Sql, Pi + 1)
                Else
                    Sql = Strings.Left(Sql, Pi - 1) & InVarValue & Mid(Sql, Pi + 1)
                End If
            End If
            ' Any exception inside this block ends processing of the current alarm and moves on to
            ' the next one, with nothing reported.
            Try
                Dim Conn As EasyDBConnection
                If Connected = 0 Then
                    Conn = Cnn
                Else
                    Conn = ModMain.EasyUser.BuildSrcConnection(Cnn, Connected)
                End If
                ' The logged-in user's real name, stored as FReceiverName on every message written
                ' for this alarm.
                Dim AlarmMan As String = EasyFC.SQLEncode(ModMain.EasyUser.GetLoginUserRealName(Cnn))
                Dim SctMsg As String
                If TR("FSendToOATask") = 1 Then
' The label is also the target for report or custom-query results that lack the FBillType and
' FBillID columns, which sends those alarms through this count-based path instead.
SkipAlarmInit:
                    Dim AlarmCount As Integer
                    ' Non-negative query types are always wrapped in a count. A negative type
                    ' whose SQL already starts with "select count(*) from " (21 characters) runs
                    ' as is; any other negative type is wrapped as well.
                    If TR("FQueryType") >= 0 Then
                        AlarmCount = Conn.GetSingleValue("Select count(*) from (" & Sql & ") a")
                    ElseIf LCase(Strings.Left(Sql, 21)) = "select count(*) from " Then
                        AlarmCount = Conn.GetSingleValue(Sql)
                    Else
                        AlarmCount = Conn.GetSingleValue("Select count(*) from (" & Sql & ") a")
                    End If

                    If AlarmCount > 0 Then
                        If TR("FText") <> "" Then
                            ' "[]" in the text is replaced by the count, so "[] overdue orders"
                            ' with a count of 3 becomes "3 overdue orders". A "@" is then replaced
                            ' by the variable value whenever FInVariable is non-empty.
                            Pi = InStr(TR("FText"), "[]")
                            If Pi > 0 Then
                                SctMsg = Strings.Left(TR("FText"), Pi - 1) & AlarmCount & Mid(TR("FText"), Pi + 2)
                            Else
                                SctMsg = TR("FText")
                            End If
                            Pi = InStr(SctMsg, "@")
                            If Pi > 0 Then
                                If TR("FInVariable") <> "" Then
                                    SctMsg = Strings.Left(SctMsg, Pi - 1) & InVarValue & Mid(SctMsg, Pi + 1)
                                End If
                            End If
                        Else
                            SctMsg = TR("FName")
                        End If
                        ' SctMsg is encoded once here, because the statements below concatenate it
                        ' directly.
                        SctMsg = EasyFC.SQLEncode(SctMsg)
                    End If

                    ' One ERPAlarm message per alarm name and receiver is reused rather than
                    ' duplicated.
                    Sql = "Select FTaskMsgID from t_OA_TaskMsg Where FMsgType='ERPAlarm' And FBusinessName='" & AlarmName & "' And FReceiverID='G" & ModMain.GroupID & "U" & ModMain.UserID & "'"
                    Dim TaskMsgID As String
                    TaskMsgID = Cnn.GetSingleValue(Sql)
                    ' With no existing message, one is inserted only when the count is positive.
                    ' An existing message is reopened as NotArrive with fresh content and send
                    ' time when rows exist, and set to Finish when the count is 0.
                    If TaskMsgID = "" Then
                        If AlarmCount > 0 Then
                            Sql = "Insert Into t_OA_TaskMsg(FTaskMsgID,FMsgState,FMsgType,FDocPackID,FFuncID,FBusinessName,FContent,FSenderName,FSendTime,FReceiverID,FReceiverName)" & _
                                    "Values('{" & System.Guid.NewGuid.ToString.ToUpper & "}','NotArrive','ERPAlarm','" & EasyFC.SQLEncode(TR("FQueryType")) & "','" & EasyFC.SQLEncode(TR("FQueryID")) & "','" & AlarmName & "','" & _
                                        SctMsg & "','系统',getdate(),'G" & ModMain.GroupID & "U" & ModMain.UserID & "','" & AlarmMan & "')"
                            Cnn.Execute(Sql)
                        End If
                    Else
                        If AlarmCount > 0 Then
                            Sql = "Update t_OA_TaskMsg set FDocPackID='" & EasyFC.SQLEncode(TR("FQueryType")) & "',FFuncID='" & EasyFC.SQLEncode(TR("FQueryID")) & "',FContent='" & SctMsg & _
                                    "',FMsgState='NotArrive',FSendTime=getdate() Where FTaskMsgID='" & EasyFC.SQLEncode(TaskMsgID) & "'"
                        Else
                            Sql = "Update t_OA_TaskMsg set FMsgState='Finish' Where FTaskMsgID='" & EasyFC.SQLEncode(TaskMsgID) & "'"
                        End If
                        Cnn.Execute(Sql)
                    End If
                ElseIf TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.BillBase Then
                    ' The form's template name becomes FBusinessName, while FDocPackID holds the
                    ' alarm name and FFlowID the bill ID, matching what the BillCheck branch of
                    ' cmdTaskProcess_Click reads back.
                    Dim FormTitle As Object = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(TR("FQueryID")) & "'")
                    ' The result must contain FBillID; if it does not, the row access throws and
                    ' the Catch skips the rest of this alarm.
                    Dim Tb1 As DataTable = Conn.GetDataTable(Sql)
                    Dim TR1 As DataRow
                    For Each TR1 In Tb1.Rows
                        ' Messages are deduplicated per alarm, bill and receiver; an existing one
                        ' is reopened to NotArrive after the Finish sweep at the top of the loop
                        ' closed it.
                        Sql = "Select count(*) from t_OA_TaskMsg Where FMsgType='BillCheck' And FDocPackID='" & AlarmName & "' And FFlowID='" & EasyFC.SQLEncode(TR1("FBillID")) & "' And FReceiverID='G" & ModMain.GroupID & "U" & ModMain.UserID & "'"
                        If Cnn.GetSingleValue(Sql) = 0 Then
                            Sql = "Insert Into t_OA_TaskMsg(FTaskMsgID,FMsgState,FMsgType,FDocPackID,FFuncID,FFlowID,FBusinessName,FContent,FSenderName,FSendTime,FReceiverID,FReceiverName)" & _
                                    "Values('{" & System.Guid.NewGuid.ToString.ToUpper & "}','NotArrive','BillCheck','" & AlarmName & "','" & EasyFC.SQLEncode(TR("FQueryID")) & "','" & EasyFC.SQLEncode(TR1("FBillID")) & "','" & _
                                    EasyFC.SQLEncode(FormTitle) & "','" & AlarmName & "','系统',getdate(),'G" & ModMain.GroupID & "U" & ModMain.UserID & "','" & AlarmMan & "')"
                        Else
                            Sql = "Update t_OA_TaskMsg set FMsgState='NotArrive' Where FMsgType='BillCheck' And FDocPackID='" & AlarmName & "' And FFlowID='" & EasyFC.SQLEncode(TR1("FBillID")) & "' And FReceiverID='G" & ModMain.GroupID & "U" & ModMain.UserID & "'"
                        End If
                        Cnn.Execute(Sql)
                    Next
                    Tb1.Dispose()
                    Tb1 = Nothing
                ElseIf TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.Report OrElse TR("FQueryType") = Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery Then
                    ' In report and custom-query results, each row's FBillType becomes FFuncID, so
                    ' the bill opened when the message is processed comes from the data itself,
                    ' and the content is "处理".
                    Dim Tb1 As DataTable = Conn.GetDataTable(Sql)
                    If Not Tb1.Columns.IndexOf("FBillType") < 0 AndAlso Not Tb1.Columns.IndexOf("FBillID") < 0 Then
                        Dim TR1 As DataRow
                        For Each TR1 In Tb1.Rows
                            Sql = "Select count(*) from t_OA_TaskMsg Where FMsgType='BillCheck' And FDocPackID='" & AlarmName & "' And FFlowID='" & EasyFC.SQLEncode(TR1("FBillID")) & "' And FReceiverID='G" & ModMain.GroupID & "U" & ModMain.UserID & "'"
                            If Cnn.GetSingleValue(Sql) = 0 Then
                                Sql = "Insert Into t_OA_TaskMsg(FTaskMsgID,FMsgState,FMsgType,FDocPackID,FFuncID,FFlowID,FBusinessName,FContent,FSenderName,FSendTime,FReceiverID,FReceiverName)" & _
                                        "Values('{" & System.Guid.NewGuid.ToString.ToUpper & "}','NotArrive','BillCheck','" & AlarmName & "','" & EasyFC.SQLEncode(TR1("FBillType")) & "','" & EasyFC.SQLEncode(TR1("FBillID")) & "','" & _
                                        AlarmName & "','处理','系统',getdate(),'G" & ModMain.GroupID & "U" & ModMain.UserID & "','" & AlarmMan & "')"
                            Else
                                Sql = "Update t_OA_TaskMsg set FMsgState='NotArrive' Where FMsgType='BillCheck' And FDocPackID='" & AlarmName & "' And FFlowID='" & EasyFC.SQLEncode(TR1("FBillID")) & "' And FReceiverID='G" & ModMain.GroupID & "U" & ModMain.UserID & "'"
                            End If
                            Cnn.Execute(Sql)
                        Next
                        Tb1.Dispose()
                        Tb1 = Nothing
                    Else
                        'function search sql no special field is deal as valuearray alarm
                        Tb1.Dispose()
                        Tb1 = Nothing
                        ' The alarm SQL has not been reassigned on this path, so the count-based
                        ' section at SkipAlarmInit runs it again as a count.
                        GoTo SkipAlarmInit
                    End If
                End If
                ' Only a connection built by BuildSrcConnection is disposed; the shared Cnn passed
                ' in stays open.
                If Connected > 0 Then
                    Conn.Dispose()
                    Conn = Nothing
                End If
            Catch ex As Exception

            End Try
        Next
        Tb.Dispose()
        Tb = Nothing
    End Sub
    ''' <summary>
    ''' Carries the processed row's type and message ID to AfterProcessTaskMsg handlers; this
    ''' control fills the Friend fields directly.
    ''' </summary>
    Public Class AfterProcessTaskMsgEventArgs
        Public Property MsgType() As String
            Get
                Return m_MsgType
            End Get
            Set(ByVal Value As String)
                m_MsgType = Value
            End Set
        End Property
        Friend m_MsgType As String
        Public Property TaskMsgID() As String
            Get
                Return m_TaskMsgID
            End Get
            Set(ByVal Value As String)
                m_TaskMsgID = Value
            End Set
        End Property
        Friend m_TaskMsgID As String
    End Class

    ''' <summary>
    ''' Carries the type and message ID of a row the control does not handle itself to
    ''' OnProcessTaskMsg handlers.
    ''' </summary>
    Public Class OnProcessTaskMsgEventArgs
        Public Property MsgType() As String
            Get
                Return m_MsgType
            End Get
            Set(ByVal Value As String)
                m_MsgType = Value
            End Set
        End Property
        Friend m_MsgType As String
        Public Property TaskMsgID() As String
            Get
                Return m_TaskMsgID
            End Get
            Set(ByVal Value As String)
                m_TaskMsgID = Value
            End Set
        End Property
        Friend m_TaskMsgID As String
    End Class

    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged

    End Sub

    ''' <summary>
    ''' Uses the new skin from the event args for the command colours rather than reading
    ''' ModMain.EasyUser.Skin.
    ''' </summary>
    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        ModMain.EasyUser.SetSkin(Me)
        Me.C1ContextMenuTaskMsg.BackColor = e.NewSkin.CommandBackColor
        Me.C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel
    End Sub
End Class
