Imports Easy.Win.MiriBex

Friend Class DocCheckPnl
    Inherits System.Windows.Forms.UserControl
    Public Event Active(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Process(ByVal sender As Object, ByVal e As System.EventArgs)

    Public DocPackID As String
    Public FuncID As String
    Public DocInfoID As String

    Private CurStep As Int16
    Private NextStep As Int16

    Private m_FileID As String
    Public Property FileID() As String
        Get
            Return m_FileID
        End Get
        Set(ByVal Value As String)
            m_FileID = Value
        End Set
    End Property

    Private CurFileID As String
    Public Sub Init(ByVal ShowExaminesOnly As Boolean)
        ' Init runs only when FileID has changed since the last call, so calling it again for the
        ' same file keeps the current button layout and ignores a different ShowExaminesOnly.
        If CurFileID = m_FileID Then Exit Sub
        CurFileID = m_FileID

        ' With no DocInfoID there is no step configuration, so referring to a leader is offered
        ' whenever the current group or the current user has a non-empty FLeaderID.
        If DocInfoID = "" Then
            btnReferToLeader.Visible = (Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & GroupID) <> "") OrElse (Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & UserID) <> "")
        Else
            ' CurStep is the file's stored FCheckStep, or 0 when unset, and is written back into
            ' every examination record this panel creates.
            CurStep = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" & FileID & "'")
            ' When the file is already at or past the highest configured step (-1 when no steps
            ' exist), there is nowhere further to refer, so the button is hidden. Otherwise it is
            ' shown only if the next step wants the direct leader and a leader exists; in any
            ' other case the button keeps its current visibility.
            If CurStep >= Cnn.GetSingleValue("Select IsNull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "'") Then
                btnReferToLeader.Visible = False
            ElseIf Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1) Then
                btnReferToLeader.Visible = (Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & GroupID) <> "") OrElse (Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & UserID) <> "")
            End If

            If btnReferToLeader.Visible Then
                ' NextStep starts at the step after the current one and may be pushed further by
                ' the loop below.
                NextStep = CurStep + 1
                Dim r As DataRow, dt As DataTable, r1 As DataRow
                r = Cnn.GetSingleRow("Select FMustProc,FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1)
                ' The next step keeps the button visible only if its row exists, is marked
                ' FMustProc, and its condition SQL holds for the bill behind Me.Tag.Tag; a missing
                ' row hides the button.
                If Not r Is Nothing AndAlso CBool(r("FMustProc")) AndAlso CheckMustProcConditionSQL(CType(Me.Tag.Tag, BillDataWindow).UpdateTableName, CType(Me.Tag.Tag, BillDataWindow).CurBillID, r("FMustProcConditionSQL")) Then
                Else
                    btnReferToLeader.Visible = False
                End If
                ' Later steps flagged both FMustProc and FOptional are read in step order. Each
                ' one whose condition holds re-shows the button and moves NextStep on by one, and
                ' the first that fails ends the run. For example, with CurStep 2, NextStep starts
                ' at 3; if the rows for steps 4 and 5 have true and then false conditions,
                ' NextStep ends at 4. This can re-show the button even after step 3 hid it.
                dt = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CurStep + 1 & " order by FStep")
                For Each r1 In dt.Rows
                    If Not CheckMustProcConditionSQL(CType(Me.Tag.Tag, BillDataWindow).UpdateTableName, CType(Me.Tag.Tag, BillDataWindow).CurBillID, r1("FMustProcConditionSQL")) Then Exit For
                    btnReferToLeader.Visible = True
                    NextStep = NextStep + 1
                Next
                dt.Dispose()
                dt = Nothing

                ' When referral is possible, the finish button is hidden and the referral button
                ' moves into its place.
                If btnReferToLeader.Visible Then
                    btnOKAndFinish.Visible = False
                    btnReferToLeader.Left = btnOKAndFinish.Left
                End If
            End If
        End If

        ' Loads the saved draft comment. Setting Text fires TextChanged, which enables Save, so
        ' Save is disabled again right after.
        txtComment.Text = Cnn.GetSingleValue("Select IsNull(FTempChkCmt,'') from t_OA_Files Where FFileID='" & m_FileID & "'")
        btnSaveComment.Enabled = False

        ' Fills the grid with the existing examination records for this file. The grid's
        ' connection is set in Load.
        GridExamines.Retrieve(m_FileID)
        GridExamines.AutoSizeCols(False)
        GridExamines.AutoSizeRows()

        ' Collapsing Panel1 leaves only the second split panel visible.
        SplitContainer1.Panel1Collapsed = ShowExaminesOnly
    End Sub

    ''' <summary>
    ''' Clicks on the panel and its child controls, and text changes in the common-comment box, all
    ''' raise Active, so the host can tell which panel the user is working in.
    ''' </summary>
    Private Sub DocCheckPnl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click, Label1.Click, deDate.Click, Label2.Click, Label3.Click, cmbCommonChkCmt.TextChanged, txtComment.Click, GridExamines.Click, SplitContainer1.Click, SplitContainer1.Click
        RaiseEvent Active(Me, e)
    End Sub

    Private Sub DocCheckPnl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' The approval date shown comes from the server, not from the local clock. FillDataToFile
        ' writes this value into Word documents.
        deDate.Value = EasyUser.GetServerDate

        If Not Cnn Is Nothing Then
            Dim dt As DataTable, r As DataRow
            ' Lists only the current user's own common comments of class 0. The same filter is
            ' used when adding and deleting them.
            dt = Cnn.GetDataTable("Select FContent from t_OA_CommonChkCmt Where FOwnerUserID=" & UserID & " And FClass=0")
            For Each r In dt.Rows
                cmbCommonChkCmt.Items.Add(r("FContent"))
            Next
            dt.Dispose()
            dt = Nothing
        End If

        ' The grid shares the panel's connection. It must be set before Init calls Retrieve.
        GridExamines.Connection = Cnn
    End Sub

    Private Sub btnAddCommonChkCmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddCommonChkCmt.Click
        RaiseEvent Active(Me, e)

        Dim s As String
        ' The selected part of the comment is saved as a common phrase. With no selection the user
        ' is prompted, and an empty answer cancels.
        If txtComment.SelectedText <> "" Then
            s = txtComment.SelectedText
        Else
            s = InputBox("批注常用词", "批注常用词")
            If s = "" Then Exit Sub
        End If

        ' A phrase the user already owns is not inserted again, so neither the table nor the combo
        ' gets a duplicate.
        If Cnn.GetSingleValue("Select count(*) from t_OA_CommonChkCmt Where FOwnerUserID=" & UserID & " And FContent='" & EasyFC.SQLEncode(s) & "' And FClass=0") = 0 Then
            Cnn.Execute("Insert Into t_OA_CommonChkCmt(FOwnerUserID,FContent,FClass)Values(" & UserID & ",'" & EasyFC.SQLEncode(s) & "',0)")
            cmbCommonChkCmt.Items.Add(s)
        End If
    End Sub

    Private Sub btnRemoveCommonChkCmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveCommonChkCmt.Click
        RaiseEvent Active(Me, e)

        If cmbCommonChkCmt.SelectedIndex >= 0 AndAlso MsgBox("确定删除选定的常用词？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
            ' The row is deleted by matching the combo's current text, and the combo item is
            ' removed by its selected index.
            Cnn.Execute("Delete from t_OA_CommonChkCmt Where FOwnerUserID=" & UserID & " And FContent='" & EasyFC.SQLEncode(cmbCommonChkCmt.Text) & "' And FClass=0")
            cmbCommonChkCmt.Items.RemoveAt(cmbCommonChkCmt.SelectedIndex)
        End If
    End Sub

    Private Sub cmbCommonChkCmt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCommonChkCmt.SelectedIndexChanged
        RaiseEvent Active(Me, e)

        ' Clearing SelectedText first removes any selection. The phrase is then inserted at the
        ' caret. For example, with "abcd" and "bc" selected, the text becomes "ad", the caret is
        ' at 1, and the result is "a" + phrase + "d".
        txtComment.SelectedText = ""
        txtComment.Text = Microsoft.VisualBasic.Left(txtComment.Text, txtComment.SelectionStart) & cmbCommonChkCmt.Text & Mid(txtComment.Text, txtComment.SelectionStart + 1)
    End Sub

    Private Sub btnSaveComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveComment.Click
        RaiseEvent Active(Me, e)

        ' Saves the comment as a draft on the file only. No examination record is written.
        Cnn.Execute("Update t_OA_Files set FTempChkCmt='" & EasyFC.SQLEncode(txtComment.Text) & "' Where FFileID='" & m_FileID & "'")
        btnSaveComment.Enabled = False
    End Sub

    Private Sub txtComment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.TextChanged
        btnSaveComment.Enabled = True
    End Sub

    Private Sub btnOKAndFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOKAndFinish.Click
        RaiseEvent Active(Me, e)

        If MsgBox("确定审批通过并返回？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then Exit Sub

        Cnn.BeginTrans()
        Try
            ' Approval is recorded as result 1 with FFinal 1. The checker ID joins the group and
            ' user IDs in the form G{group}U{user}, the same form used by the other two actions.
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep,FFinal)Values('" & m_FileID & "','" & DocInfoID & "',1,'G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'" & EasyFC.SQLEncode(txtComment.Text) & "'," & CurStep & ",1)")
            ' The state becomes "StepPassing" only when a document configuration exists and
            ' referral is still available. Otherwise it becomes "Passing". In both cases the
            ' assigned checker is cleared.
            If btnReferToLeader.Visible Then
                Cnn.Execute("Update t_OA_Files set FCheckState='" & IIf(DocInfoID <> "", "Step", "") & "Passing',FCheckerID='',FCheckStep=" & CurStep & " Where FFileID='" & m_FileID & "'")
            Else
                Cnn.Execute("Update t_OA_Files set FCheckState='Passing',FCheckerID='',FCheckStep=" & CurStep & " Where FFileID='" & m_FileID & "'")
            End If

            ' All writes, including the mapped values pushed into the document or bill, share one
            ' transaction. Any exception rolls them back, and Process is raised only after a
            ' successful commit.
            If DocInfoID <> "" Then FillDataToFile(True, True)

            Cnn.CommitTrans()
            RaiseEvent Process(Me, e)
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("审批出错，信息：" & ex.Message)
        End Try
    End Sub

    Private Sub FillDataToFile(ByVal Pass As Boolean, Optional ByVal Final As Boolean = False)
        ' The field mapping comes from the configuration of the current step, not the next one.
        ' When that step has no row, nothing is written.
        Dim r As DataRow = Cnn.GetSingleRow("Select FIntoDoc,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep)
        If r Is Nothing Then Exit Sub

        ' What gets written depends on the host. A Word host gets its form fields filled in; a
        ' bill manager host gets an UPDATE on the bill's table.
        If TypeOf Me.Tag Is frmOLEWord Then
            If CBool(r("FIntoDoc")) Then
                Dim dt As DataTable, n As Integer, i As Integer, fields As DataRow(), ff As Microsoft.Office.Interop.Word.FormField
                ' The field definitions are looked up with FFileID equal to DocInfoID, not to the
                ' current file's ID.
                dt = Cnn.GetDataTable("Select * from t_OA_Files_Fields Where FFileID='" & DocInfoID & "'")

                Dim wd As frmOLEWord
                wd = CType(Me.Tag, frmOLEWord)

                With wd.dso.ActiveDocument
                    n = .Fields.Count
                    For i = 1 To n
                        ' Only fields whose Type is 70 are treated as form fields. Word's Fields
                        ' collection is 1-based, hence the loop from 1 to Count.
                        If .Fields.Item(i).Type = 70 Then
                            ff = .Fields.Item(i).FormField
                            fields = dt.Select("FFieldName='" & ff.Name & "'")
                            If fields.Length > 0 Then
                                ' The field's FSrcField is compared case-insensitively against
                                ' each configured target. If several targets have the same name,
                                ' only the first matching Case is applied.
                                Select Case LCase(fields(0)("FSrcField"))
                                    Case LCase(r("FChkStateIntoField"))
                                        ff.Result = IIf(Pass, 1, 0)
                                    Case LCase(r("FChkNameIntoField"))
                                        ff.Result = EasyUser.GetLoginUserRealName
                                    Case LCase(r("FChkCmtIntoField"))
                                        ff.Result = txtComment.Text
                                    Case LCase(r("FChkTimeIntoField"))
                                        ff.Result = Format(deDate.Value, "yyyy-MM-dd HH:mm:ss")
                                    Case LCase(r("FChkIDIntoField"))
                                        ff.Result = UserID
                                End Select
                            End If
                        End If
                    Next
                End With

                ' The document is saved only when something could have been written, that is, when
                ' FIntoDoc is set. The Final flag has no effect in this branch.
                wd.SaveFile(True)
                wd = Nothing
            End If
        ElseIf TypeOf Me.Tag Is BillManagerForm Then
            ' s1 collects a comma-separated SET list from the configured target columns that are
            ' not empty. For example, a state field and a time field with Pass true give
            ' "State=1,Time=getdate()".
            Dim s1 As String = ""
            If CBool(r("FIntoDoc")) Then
                If r("FChkStateIntoField") <> "" Then
                    s1 = r("FChkStateIntoField") & "=" & IIf(Pass, 1, 0)
                End If
                If r("FChkNameIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkNameIntoField") & "='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "'"
                End If
                If r("FChkCmtIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkCmtIntoField") & "='" & EasyFC.SQLEncode(txtComment.Text) & "'"
                End If
                If r("FChkTimeIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkTimeIntoField") & "=getdate()"
                End If
                If r("FChkIDIntoField") <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & r("FChkIDIntoField") & "=" & UserID
                End If
            End If
            ' The final-state column is appended whenever Final is set, even when FIntoDoc is off.
            If Final Then
                Dim f As String = Cnn.GetSingleValue("Select FFinalStateIntoField from t_OA_DocInfo Where FDocInfoID='" & DocInfoID & "'")
                If f <> "" Then
                    s1 = s1 & IIf(s1 <> "", ",", "") & f & "=1"
                End If
            End If
            If s1 <> "" Then
                With CType(Me.Tag.Tag, BillDataWindow)
                    ' Updates the bill's own table row, then refreshes the bill window so the new
                    ' values are shown.
                    s1 = "Update " & .UpdateTableName & " set " & s1 & " Where FBillID=" & .CurBillID
                    Cnn.Execute(s1)
                    .RefreshData()
                End With
            End If
        End If
    End Sub

    Private Sub btnReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        RaiseEvent Active(Me, e)

        If MsgBox("确定要求修改重审？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then Exit Sub

        Cnn.BeginTrans()
        Try
            ' Returning records result 0 without the FFinal column. It then resets the file to
            ' step 0 in the "Return" state, so checking starts again from the beginning.
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)Values('" & m_FileID & "','" & DocInfoID & "',0,'G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'" & EasyFC.SQLEncode(txtComment.Text) & "'," & CurStep & ")")
            Cnn.Execute("Update t_OA_Files set FCheckState='Return',FCheckerID='',FCheckStep=0 Where FFileID='" & m_FileID & "'")

            If DocInfoID <> "" Then FillDataToFile(False, False)

            Cnn.CommitTrans()
            RaiseEvent Process(Me, e)
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("审批出错，信息：" & ex.Message)
        End Try
    End Sub

    Private Sub btnReferToLeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReferToLeader.Click
        RaiseEvent Active(Me, e)
        Dim LeadID As String = ""
        ' When the next configured step does not use the direct leader, the selection dialog is
        ' given the configuration and step so it can offer that step's leaders. Otherwise the
        ' dialog opens without them.
        If DocInfoID <> "" AndAlso Not CBool(Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & NextStep)) Then
            Dim frm As New frmSelExamineLeader
            frm.DocInfoID = DocInfoID
            frm.ChkStep = NextStep
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                LeadID = frm.LeaderID
            End If
            frm.Dispose()
            frm = Nothing
        Else
            Dim frm As New frmSelExamineLeader
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                LeadID = frm.LeaderID
            End If
            frm.Dispose()
            frm = Nothing
        End If

        ' Cancelling the dialog, or choosing no leader, leaves the database untouched.
        If LeadID = "" Then Exit Sub

        Cnn.BeginTrans()
        Try
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)Values('" & m_FileID & "','" & DocInfoID & "',1,'G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'" & EasyFC.SQLEncode(txtComment.Text) & "'," & CurStep & ")")
            ' The file is assigned to the chosen leader and jumps to NextStep, which may skip
            ' several optional steps chosen in Init.
            Dim s As String = "Update t_OA_Files set FCheckerID='" & LeadID & "',FCheckStep=" & NextStep & " Where FFileID='" & m_FileID & "'"
            Cnn.Execute(s)

            ' A task message is created only if the leader has no unfinished one for the same pack
            ' and function, so referring repeatedly does not pile up messages. Its ID is a new
            ' upper-case GUID in braces, and it starts in the "NotArrive" state.
            If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" & DocPackID & "' And FFuncID='" & FuncID & "' And FReceiverID='" & LeadID & "' And FMsgState<>'Finish'") = 0 Then
                s = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFuncID,FBusinessName,FContent,FReceiverID,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)Values('{" & Guid.NewGuid.ToString.ToUpper & "}','" & DocPackID & "','" & FuncID & "','" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FDocPackName from t_OA_DocPacks Where FDocPackID='" & DocPackID & "'")) & "','" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FFuncName from t_OA_Func Where FFuncID='" & FuncID & "'")) & "','" & LeadID & "','G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'NotArrive','Examing')"
                Cnn.Execute(s)
            End If

            ' The current step's mapping is written as a pass that is not final, inside the same
            ' transaction as the referral.
            If DocInfoID <> "" Then FillDataToFile(True, False)

            Cnn.CommitTrans()
            RaiseEvent Process(Me, e)
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("提交审批出错，信息：" & ex.Message)
        End Try
    End Sub
End Class
