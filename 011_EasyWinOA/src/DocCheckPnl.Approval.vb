Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports Word = Microsoft.Office.Interop.Word
''' <summary>
''' One approver's panel for one file. Init reads the file's step and the step configuration to
''' decide which buttons show. Each action button writes its examine row, file state and document
''' write-back inside one transaction, then raises Process. Clicks on the panel and its parts raise
''' Active.
''' </summary>
Friend Class DocCheckPnl

    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Raised at the start of each action handler, before any confirmation, and by clicks on the
    ''' panel's child controls.
    ''' </summary>
    Public Event Active(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised only after CommitTrans succeeds. A declined confirmation, a cancelled picker or a
    ''' rollback raises nothing.
    ''' </summary>
    Public Event Process(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' When DocInfoID is empty, Init bases the referral button only on leader existence and the
    ''' handlers skip the write-back. DocPackID and FuncID are used only to find and create the
    ''' referral task message.
    ''' </summary>
    Public DocPackID, FuncID, DocInfoID As String
    ''' <summary>
    ''' CurStep is read in Init only when DocInfoID is set. NextStep is set there only when referral
    ''' is offered, and it is the step the file moves to when referred.
    ''' </summary>
    Dim CurStep, NextStep As Short

    Private m_FileID As String
    ''' <summary>
    ''' Holds the file Init last loaded, so a repeated Init for the same FileID changes nothing.
    ''' </summary>
    Private CurFileID As String

    Public Property FileID() As String
        Get
            FileID = m_FileID
        End Get
        Set(ByVal Value As String)
            m_FileID = Value
        End Set
    End Property


    ''' <summary>
    ''' Expects Cnn, FileID and DocInfoID to be set first. When referral is still possible after the
    ''' leader checks, Tag.Tag must be a BillDataWindow, because the step conditions are tested
    ''' against its table and current bill.
    ''' </summary>
    Public Sub Init(ByVal ShowExaminesOnly As Boolean)
        ' A repeated call for the same file keeps the current comment text and layout and ignores
        ' ShowExaminesOnly.
        If CurFileID = m_FileID Then Exit Sub

        CurFileID = m_FileID
        If DocInfoID = "" Then
            ' Without step configuration, referral is offered when the user's group or the user
            ' has a non-empty FLeaderID.
            btnReferToLeader.Visible = (Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & GroupID) <> "" OrElse Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & UserID) <> "")
        Else
            ' A missing file row or a null step counts as step 0.
            CurStep = Cnn.GetSingleValue("Select IsNull(FCheckStep,0) from t_OA_Files Where FFileID='" & FileID & "'")

            ' IsNull(max,-1) makes a document with no configured steps count as past its last
            ' step, so referral is hidden. For example, CurStep 0 is at least -1.
            If CurStep >= Cnn.GetSingleValue("Select IsNull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "'") Then
                btnReferToLeader.Visible = False
            ElseIf Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1) Then
                btnReferToLeader.Visible = (Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_UserGroup Where FID=" & GroupID) <> "" OrElse Cnn.GetSingleValue("Select IsNull(FLeaderID,'') from t_User Where FID=" & UserID) <> "")
            End If

            If btnReferToLeader.Visible Then
                ' The referral target starts one step ahead and may move further below.
                NextStep = CurStep + 1
                Dim Rw As DataRow = Cnn.GetSingleRow("Select FMustProc,FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep + 1)
                ' The button stays only when the next step row exists, is flagged FMustProc, and
                ' its condition holds for the current bill. A row with FMustProc 0 hides it.
                If Rw Is Nothing OrElse Not CBool(Rw("FMustProc")) OrElse CheckMustProcConditionSQL(CType(Tag.Tag, BillDataWindow).UpdateTableName, CType(Tag.Tag, BillDataWindow).CurBillID, Rw("FMustProcConditionSQL")) = False Then
                    btnReferToLeader.Visible = False
                End If

                Dim Dt As DataTable
                Dim Row As DataRow
                ' Later steps flagged both FMustProc and FOptional are tested in FStep order. Each
                ' one that holds shows the button again and moves NextStep up by one. The first
                ' one that fails ends the scan. NextStep counts rows and does not read FStep, so
                ' CurStep 2 with steps 4 and 5 holding gives NextStep 5.
                Dt = Cnn.GetDataTable("Select FMustProcConditionSQL from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FMustProc=1 And FOptional=1 And FStep>" & CurStep + 1 & " order by FStep")
                For Each Row In Dt.Rows
                    If CheckMustProcConditionSQL(CType(Tag.Tag, BillDataWindow).UpdateTableName, CType(Tag.Tag, BillDataWindow).CurBillID, Row("FMustProcConditionSQL")) = False Then
                        Exit For
                    End If
                    btnReferToLeader.Visible = True
                    NextStep += 1
                Next
                Dt.Dispose()
                Dt = Nothing

                ' When referral is offered, finishing is removed and the referral button takes the
                ' finish button's place.
                If btnReferToLeader.Visible Then
                    btnOKAndFinish.Visible = False
                    btnReferToLeader.Left = btnOKAndFinish.Left
                End If
            End If
        End If

        ' Reloads the saved draft comment, with null becoming "". Assigning Text raises
        ' TextChanged, which enables Save, so the next line disables it again.
        txtComment.Text = Cnn.GetSingleValue("Select IsNull(FTempChkCmt,'') from t_OA_Files Where FFileID='" & m_FileID & "'")
        btnSaveComment.Enabled = False
        ' Fills the grid with this file's examine history and sizes it to its content.
        GridExamines.Retrieve(m_FileID)
        GridExamines.AutoSizeCols(False)
        GridExamines.AutoSizeRows()
        SplitContainer1.Panel1Collapsed = ShowExaminesOnly
    End Sub

    ''' <summary>
    ''' cmbCommonChkCmt.TextChanged is among the handled events, so typing in the combo also raises
    ''' Active.
    ''' </summary>
    Private Sub DocCheckPnl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click, SplitContainer1.Click, cmbCommonChkCmt.TextChanged, Label1.Click, Label2.Click, Label3.Click, GridExamines.Click, txtComment.Click, deDate.Click, SplitContainer1.Click
        RaiseEvent Active(Me, e)
    End Sub

    Private Sub DocCheckPnl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs before Cnn is checked, as does the server date below.
        EasyUser.SetSkin(Me)

        ' This date is what the Word write-back formats as yyyy-MM-dd HH:mm:ss for the time field.
        deDate.Value = EasyUser.GetServerDate

        If Not Cnn Is Nothing Then
            Dim Dt As DataTable
            Dim Row As DataRow
            ' Loads only the current user's phrases with FClass 0. The add and remove handlers use
            ' the same filter.
            Dt = Cnn.GetDataTable("Select FContent from t_OA_CommonChkCmt Where FOwnerUserID=" & UserID & " And FClass=0")
            For Each Row In Dt.Rows
                cmbCommonChkCmt.Items.Add(Row("FContent"))
            Next
            Dt.Dispose()
            Dt = Nothing
        End If


        GridExamines.Connection = Cnn

    End Sub

    ''' <summary>
    ''' Adds a common phrase. Selected comment text is preferred; otherwise the user is prompted,
    ''' and an empty answer cancels. A phrase the user already has is neither inserted nor added to
    ''' the combo again.
    ''' </summary>
    Private Sub btnAddCommonChkCmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddCommonChkCmt.Click
        RaiseEvent Active(Me, e)

        Dim Newword As String
        If txtComment.SelectedText <> "" Then
            Newword = txtComment.SelectedText
        Else
            Newword = InputBox("批注常用词", "批注常用词")
            If Newword = "" Then
                Exit Sub
            End If
        End If

        If Cnn.GetSingleValue("Select count(*) from t_OA_CommonChkCmt Where FOwnerUserID=" & UserID & " And FContent='" & EasyFC.SQLEncode(Newword) & "' And FClass=0") = 0 Then
            Cnn.Execute("Insert Into t_OA_CommonChkCmt(FOwnerUserID,FContent,FClass)Values(" & UserID & ",'" & EasyFC.SQLEncode(Newword) & "',0)")
            cmbCommonChkCmt.Items.Add(Newword)
        End If
    End Sub

    ''' <summary>
    ''' Acts only when a phrase is selected and the user confirms. It deletes every row of this user
    ''' with the same text.
    ''' </summary>
    Private Sub btnRemoveCommonChkCmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveCommonChkCmt.Click
        RaiseEvent Active(Me, e)

        If cmbCommonChkCmt.SelectedIndex >= 0 AndAlso MsgBox("确定删除选定的常用词？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
            Cnn.Execute("Delete from t_OA_CommonChkCmt Where FOwnerUserID=" & UserID & " And FContent='" & EasyFC.SQLEncode(cmbCommonChkCmt.Text) & "' And FClass=0")
            cmbCommonChkCmt.Items.RemoveAt(cmbCommonChkCmt.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Puts the chosen phrase at the caret, replacing any selection. For example, "abcd" with the
    ''' caret at 2 and phrase "X" gives "ab" &amp; "X" &amp; "cd" = "abXcd".
    ''' </summary>
    Private Sub cmdCommonChkCmt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCommonChkCmt.SelectedIndexChanged
        RaiseEvent Active(Me, e)
        txtComment.SelectedText = ""
        txtComment.Text = Strings.Left(txtComment.Text, txtComment.SelectionStart) & cmbCommonChkCmt.Text & Mid(txtComment.Text, txtComment.SelectionStart + 1)
    End Sub

    ''' <summary>
    ''' Saves only the draft comment and records no approval. Save stays disabled until the next
    ''' edit.
    ''' </summary>
    Private Sub btnSaveComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveComment.Click
        RaiseEvent Active(Me, e)
        Cnn.Execute("Update t_OA_Files set FTempChkCmt='" & EasyFC.SQLEncode(txtComment.Text) & "' Where FFileID='" & m_FileID & "'")
        btnSaveComment.Enabled = False
    End Sub

    Private Sub txtComment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.TextChanged
        btnSaveComment.Enabled = True
    End Sub

    ''' <summary>
    ''' Final approval. It inserts result 1 with FFinal 1 at CurStep, clears the holder and keeps
    ''' FCheckStep at CurStep.
    ''' </summary>
    Private Sub btnOKAndFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOKAndFinish.Click
        RaiseEvent Active(Me, e)
        If MsgBox("确定审批通过并返回？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then Exit Sub

        ' The examine row, the state update and the write-back commit together. Any exception
        ' rolls them all back and shows the message.
        Cnn.BeginTrans()
        Try
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep,FFinal)Values('" & m_FileID & "','" & DocInfoID & "',1,'G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName & "") & "',getdate(),'" & EasyFC.SQLEncode(txtComment.Text) & "'," & CurStep & ",1)")
            If btnReferToLeader.Visible Then
                ' The state is 'StepPassing' only when DocInfoID is set and referral is visible.
                ' Otherwise it is 'Passing'.
                Cnn.Execute("Update t_OA_Files set FCheckState='" & IIf(DocInfoID <> "", "Step", "") & "Passing',FCheckerID='',FCheckStep=" & CurStep & " Where FFileID='" & m_FileID & "'")
            Else
                Cnn.Execute("Update t_OA_Files set FCheckState='Passing',FCheckerID='',FCheckStep=" & CurStep & " Where FFileID='" & m_FileID & "'")
            End If

            If DocInfoID <> "" Then
                ' Runs inside the transaction, so a write-back exception also undoes the examine
                ' row and state update above.
                FillDataToFile(True, True)
            End If
            Cnn.CommitTrans()
            RaiseEvent Process(Me, e)
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("审批出错，信息：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current step's result into the document held in Tag. A Word form gets its text
    ''' fields filled; a bill form gets an Update on its table. A missing step row, or any other Tag
    ''' type, writes nothing. Final is used only in the bill branch.
    ''' </summary>
    Private Sub FillDataToFile(ByVal Pass As Boolean, Optional ByVal Final As Boolean = False)
        Dim Rw As DataRow = Cnn.GetSingleRow("Select FIntoDoc,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & CurStep)
        If Rw Is Nothing Then Exit Sub

        Select Case True
            Case TypeOf Tag Is frmOLEWord
                If CBool(Rw("FIntoDoc")) Then
                    ' The mapping rows from form field name to source field name (FSrcField) are
                    ' looked up with DocInfoID as FFileID.
                    Dim Dt As DataTable = Cnn.GetDataTable("Select * from t_OA_Files_Fields Where FFileID='" & DocInfoID & "'")

                    With CType(Tag, frmOLEWord)
                        Dim i, cnt As Integer
                        Dim SubRows() As DataRow
                        Dim FF As Word.FormField
                        With .dso.ActiveDocument
                            cnt = .Fields.Count

                            ' Word fields are 1-based. Only text form inputs with a mapping row
                            ' are filled. FSrcField is matched case-insensitively against the
                            ' step's columns, and the first matching Case wins.
                            For i = 1 To cnt
                                If CInt(.Fields.Item(i).Type) = Word.WdFieldType.wdFieldFormTextInput Then
                                    FF = .Fields.Item(i).FormField
                                    SubRows = Dt.Select("FFieldName='" & FF.Name & "'")
                                    If SubRows.Length > 0 Then
                                        Select Case LCase(SubRows(0)("FSrcField"))
                                            Case LCase(Rw("FChkStateIntoField"))
                                                FF.Result = IIf(Pass, 1, 0)
                                            Case LCase(Rw("FChkNameIntoField"))
                                                FF.Result = EasyUser.GetLoginUserRealName
                                            Case LCase(Rw("FChkCmtIntoField"))
                                                FF.Result = txtComment.Text
                                            Case LCase(Rw("FChkTimeIntoField"))
                                                FF.Result = Format(deDate.Value, "yyyy-MM-dd HH:mm:ss")
                                            Case LCase(Rw("FChkIDIntoField"))
                                                FF.Result = UserID
                                        End Select
                                    End If
                                End If
                            Next i
                        End With
                        ' The document is saved once, after every field has been set.
                        .SaveFile(True)
                    End With
                End If

            ' Builds a comma-joined set list from the configured columns, skipping empty ones. For
            ' example, state ColA and time ColB give "ColA=1,ColB=getdate()" on a pass. Final adds
            ' the document's final-state column set to 1.
            Case TypeOf Tag Is BillManagerForm
                Dim SetStr, FinalField As String
                SetStr = ""
                If CBool(Rw("FIntoDoc")) Then
                    If Rw("FChkStateIntoField") <> "" Then
                        SetStr = Rw("FChkStateIntoField") & "=" & IIf(Pass, 1, 0)
                    End If
                    If Rw("FChkNameIntoField") <> "" Then
                        SetStr &= IIf(SetStr <> "", ",", "") & Rw("FChkNameIntoField") & "='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName & "") & "'"
                    End If
                    If Rw("FChkCmtIntoField") <> "" Then
                        SetStr &= IIf(SetStr <> "", ",", "") & Rw("FChkCmtIntoField") & "='" & EasyFC.SQLEncode(txtComment.Text) & "'"
                    End If
                    If Rw("FChkTimeIntoField") <> "" Then
                        SetStr &= IIf(SetStr <> "", ",", "") & Rw("FChkTimeIntoField") & "=getdate()"
                    End If
                    If Rw("FChkIDIntoField") <> "" Then
                        SetStr &= IIf(SetStr <> "", ",", "") & Rw("FChkIDIntoField") & "=" & UserID
                    End If
                End If
                If Final Then
                    FinalField = Cnn.GetSingleValue("Select FFinalStateIntoField from t_OA_DocInfo Where FDocInfoID='" & DocInfoID & "'")
                    If FinalField <> "" Then
                        SetStr &= IIf(SetStr <> "", ",", "") & FinalField & "=1"
                    End If
                End If
                If SetStr <> "" Then
                    ' The row is chosen by Tag.Tag's current bill. RefreshData reloads it so the
                    ' form shows the written values.
                    With CType(Tag.Tag, BillDataWindow)
                        SetStr = "Update " & .UpdateTableName & " set " & SetStr & " Where FBillID=" & .CurBillID
                        Cnn.Execute(SetStr)
                        .RefreshData()
                    End With
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sends the file back: result 0, state 'Return', step 0 and no holder. The write-back puts 0
    ''' in the state column. Unlike ExamineReturn in the module, it sends no task message and writes
    ''' only the current step's columns.
    ''' </summary>
    Private Sub btnReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        RaiseEvent Active(Me, e)
        If MsgBox("确定要求修改重审？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then Exit Sub

        Cnn.BeginTrans()
        Try
            Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)Values('" & m_FileID & "','" & DocInfoID & "',0,'G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName & "") & "',getdate(),'" & EasyFC.SQLEncode(txtComment.Text) & "'," & CurStep & ")")

            Cnn.Execute("Update t_OA_Files set FCheckState='Return',FCheckerID='',FCheckStep=0 Where FFileID='" & m_FileID & "'")

            If DocInfoID <> "" Then
                FillDataToFile(False, False)
            End If
            Cnn.CommitTrans()
            RaiseEvent Process(Me, e)
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("审批出错，信息：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Referral. The picker gets DocInfoID and NextStep only when the target step is not
    ''' FDirectlyLeader. Cancelling either picker leaves LeaderID empty and writes nothing.
    ''' </summary>
    Private Sub btnReferToLeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReferToLeader.Click
        RaiseEvent Active(Me, e)

        '请选择上级
        Dim LeaderID As String = ""
        If DocInfoID <> "" AndAlso Not CBool(Cnn.GetSingleValue("Select FDirectlyLeader from t_OA_DocChkStep Where FDocInfoID='" & DocInfoID & "' And FStep=" & NextStep)) Then
            With New frmSelExamineLeader
                .DocInfoID = DocInfoID
                .ChkStep = NextStep
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    LeaderID = .tvwOperator.SelectedNode.Name
                End If
                .Dispose()
            End With
        Else
            With New frmSelExamineLeader
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    LeaderID = .tvwOperator.SelectedNode.Name
                End If
                .Dispose()
            End With
        End If


        If LeaderID <> "" Then
            Cnn.BeginTrans()
            Try
                ' Records a pass without FFinal at CurStep. The file then moves to LeaderID at
                ' NextStep, which the next Init reads back as CurStep.
                Cnn.Execute("Insert Into t_OA_FileExamines(FFileID,FDocInfoID,FCheckResult,FCheckerID,FCheckerName,FCheckTime,FCheckComment,FCheckStep)Values('" & m_FileID & "','" & DocInfoID & "',1,'G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName & "") & "',getdate(),'" & EasyFC.SQLEncode(txtComment.Text) & "'," & CurStep & ")")
                Dim SQLStr As String
                SQLStr = "Update t_OA_Files set FCheckerID='" & LeaderID & "',FCheckStep=" & NextStep & " Where FFileID='" & m_FileID & "'"
                Cnn.Execute(SQLStr)

                ' A message is created only when the leader has no unfinished one for this pack
                ' and function. The pack and function names fill FBusinessName and FContent, and &
                ' "" turns null into "".
                If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" & DocPackID & "' And FFuncID='" & FuncID & "' And FReceiverID='" & LeaderID & "' And FMsgState<>'Finish'") = 0 Then
                    SQLStr = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFuncID,FBusinessName,FContent,FReceiverID,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)Values('{" & Guid.NewGuid.ToString.ToUpper & "}','" & DocPackID & "','" & FuncID & "','" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FDocPackName from t_OA_DocPacks Where FDocPackID='" & DocPackID & "'") & "") & "','" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FFuncName from t_OA_Func Where FFuncID='" & FuncID & "'") & "") & "','" & LeaderID & "','G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName & "") & "',getdate(),'NotArrive','Examing')"
                    Cnn.Execute(SQLStr)
                End If

                If DocInfoID <> "" Then
                    ' Writes the step just approved as passed but not final, so the final-state
                    ' column is left untouched.
                    FillDataToFile(True)
                End If

                Cnn.CommitTrans()
                RaiseEvent Process(Me, e)
            Catch ex As Exception
                Cnn.RollbackTrans()
                MsgBox("提交审批出错，信息：" & ex.Message)
            End Try
        End If
    End Sub
End Class
