' Sets up a document-pack processing form and reacts to events from the bill windows opened inside
' it. On load it fills a file tree from t_OA_Files one level at a time and retrieves the file
' grid. It then adds one node per function document, giving the node an image key with a "2"
' suffix when the current user already has data for that document, and opens the documents flagged
' to open at start. The bill event handlers act only when the data window's Tag is a tree node
' whose own Tag is the sender. They switch that node's icon after a save or delete. On submit they
' register the bill as a pack file and send it to the next approver inside one transaction.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.MiriBex
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports Microsoft.Office.Interop

Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

    Private Sub frmDocPackProc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        cmdShowLegend.Visible = ShowLegend : pnlLegend.Visible = ShowLegend
        C1DockingTabPage2.TabVisible = ShowFilesCenter
        ' The department is the employee's FParentID, looked up by the logged-in employee ID.
        CurUser_DeptID = Cnn.GetSingleValue("Select FParentID from t_Employee Where FID=" & EasyUser.GetLoginEmployeeID)

        PnlWorkArea.BackColor = Color.Gray

        Text = Cnn.GetSingleValue("Select FFuncName from t_OA_Func Where FFuncID='" & EasyFC.SQLEncode(FuncID) & "'") & AttachTitle

        ' An empty ParentID loads only the root level of the pack's files.
        LoadTvwFiles(tvwFiles.Nodes, "") '加载文件树控件
        ' The grid Tag stays "loading" until the end of Load, and is cleared only when no bill
        ' awaits this user's approval.
        GridFiles.Connection = Cnn : GridFiles.Tag = "loading"
        ' The user code is "G" & GroupID & "U" & UserID, so group 3 and user 15 give "G3U15". This
        ' same code is matched against FCreatorID and FCheckerID throughout.
        GridFiles.Retrieve(DocPackID, "G" & GroupID & "U" & UserID, "G" & GroupID & "U" & UserID)
        Dim CurLognName As String = EasyUser.GetLoginUserRealName '审批人跟制单人不允许相同，因此审批的时候过滤掉当前登录人所在的名字的分支
        '以下宣染TAB页中的数据
        Dim tbFuncDocs As DataTable = Cnn.GetDataTable("Select a.FDocInfoID,b.FDocInfoName,b.FNodeType,b.FSrcType,b.FSrcID,IsNull(a.FInitOpen,0) as FInitOpen,b.FFilterFieldName,b.FFilterFieldType,b.FAttachFilter from t_OA_FuncDocs a inner join t_OA_DocInfo b on a.FDocInfoID=b.FDocInfoID Where a.FFuncID='" & EasyFC.SQLEncode(FuncID) & "' Order By a.FIndex")
        ' TabImgIndex starts as the node type, such as "form", and becomes "form2" when data
        ' exists. StateImageKey keeps the plain type so the event handlers can rebuild either key.
        Dim tnFuncDocs As TreeNode, SRow As DataRow, TabImgIndex As String
        For Each SRow In tbFuncDocs.Rows
            TabImgIndex = SRow("FNodeType")
            Select Case SRow("FNodeType")
                Case "form"
                    Select Case SRow("FSrcType") '窗体的来源类型
                        Case 4
                            ' Only form source type 4 is checked. A form the user may not view
                            ' gets no node at all, while other source types are added without the
                            ' data check.
                            If EasyUser.CheckEnabledBillView(SRow("FSrcID"), False, 0) = False Then Continue For
                            Dim sSQL As String = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(SRow("FSrcID")) & "'")
                            If sSQL <> "" Then '如果没有找到单头表，则表示查询表单，查询表单不用考虑是否已打卷宗ID的问题。
                                Dim sWhere As String = "1=1"
                                ' When FMultiData is true, several bill types share the table, so
                                ' rows are also limited to this bill type.
                                If Cnn.GetSingleValue("Select FMultiData from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(SRow("FSrcID")) & "'") Then
                                    sWhere &= " And FBillType='" & EasyFC.SQLEncode(SRow("FSrcID")) & "'"
                                End If
                                '用FilterFieldName来过滤，如果FilterFieldName为空，仍旧沿用原来的方法
                                If SRow("FFilterFieldName") = "" Then
                                    sWhere &= " And FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "' And FMaker='" & EasyFC.SQLEncode(CurLognName) & "'"
                                Else
                                    ' The mark from the field type wraps the pack ID on both
                                    ' sides, so the value fits that column's type.
                                    Dim sMark As String = EasyFC.GetMark(SRow("FFilterFieldType"))
                                    sWhere &= " And " & SRow("FFilterFieldName") & "=" & sMark & EasyFC.SQLEncode(DocPackID) & sMark
                                End If
                                ' The extra filter is added only when parameters were supplied and
                                ' the row has a filter text that expands to something non-empty.
                                ' It is ANDed in parentheses.
                                If AttachFilterParas IsNot Nothing Then
                                    If SRow("FAttachFilter") <> "" Then
                                        Dim sAttachWhere As String = EasyWhere.SetSysPara(EasyWhere.ExplainParameterInSQLString(SRow("FAttachFilter"), AttachFilterParas))
                                        If sAttachWhere <> "" Then sWhere &= " And (" & sAttachWhere & ")"
                                    End If
                                End If
                                ' Any matching row marks the node as having data.
                                If Cnn.GetSingleValue("Select count(*) from " & sSQL & " Where " & sWhere) > 0 Then TabImgIndex &= "2"
                            End If
                    End Select
                Case "basic"
                    Dim tmpClassID As String
                    ' FSrcID is used directly when it is an item class. Otherwise the form's
                    ' update table is mapped back to its item class, and a form without an update
                    ' table is skipped. Basic nodes never get the "2" suffix.
                    If Cnn.GetSingleValue("Select count(*) from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(SRow("FSrcID")) & "'") > 0 Then '基础资料档案
                        tmpClassID = SRow("FSrcID")
                    Else '基础资料表单
                        Dim sSQL As String = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(SRow("FSrcID")) & "'")
                        If sSQL = "" Then Continue For
                        tmpClassID = Cnn.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & EasyFC.SQLEncode(sSQL) & "'")
                    End If

                    If EasyUser.CheckEnabledBasicClass(tmpClassID, 0, False, False, 0) = False Then Continue For
                Case "word"
                    ' A word node is marked when the current user created a file for this document
                    ' in this pack.
                    If Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "' And FDocInfoID='" & EasyFC.SQLEncode(SRow("FDocInfoID")) & "' And FCreatorID='G" & GroupID & "U" & UserID & "'") > 0 Then TabImgIndex &= "2"
            End Select
            ' The node key is FDocInfoID, which is what Nodes.Find searches for below.
            tnFuncDocs = tvwFuncDoc.Nodes.Add(SRow("FDocInfoID"), SRow("FDocInfoName"), TabImgIndex, TabImgIndex)
            tnFuncDocs.StateImageKey = SRow("FNodeType")
            ' When several rows are flagged to open at start, DefActiveForm ends with the Tag of
            ' the last one.
            If SRow("FInitOpen") Then ShowData(tnFuncDocs, True) : DefActiveForm = tnFuncDocs.Tag
        Next
        tbFuncDocs.Dispose() : tbFuncDocs = Nothing
        DocCheckPnl1.DocPackID = DocPackID : DocCheckPnl1.FuncID = FuncID
        ' This looks for a bill or report in this pack that is waiting for the current user's
        ' approval. If one is found, its document node is selected; otherwise the grid is searched
        ' for the user as checker and the files tab is shown.
        Dim FileID As String = Cnn.GetSingleValue("Select FDocInfoID from t_OA_Files Where FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "' And (FFileType='Bill' Or FFileType='Report') And FCheckState='Examing' And FCheckerID='G" & GroupID & "U" & UserID & "'")
        If FileID <> "" Then
            Dim fdmCol() As TreeNode = tvwFuncDoc.Nodes.Find(FileID, True)
            If fdmCol.Length > 0 Then tvwFuncDoc.SelectedNode = fdmCol(0)
        Else
            Dim tmpRow As Integer = GridFiles.FindRow("G" & GroupID & "U" & UserID, 0, "FCheckerID", False, True, True)
            If tmpRow >= 0 Then C1DockingTab1.SelectedIndex = 1 : GridFiles.ScrollToRow(tmpRow) : GridFiles_MouseDown(GridFiles, Nothing)
            GridFiles.Tag = ""
        End If
        cmdAddFileMenu.Enabled = Not isReadOnly
        ' With no function documents to show, the files tab is selected instead.
        If tvwFuncDoc.Nodes.Count = 0 Then C1DockingTab1.SelectedIndex = 1
    End Sub
    ''' <summary>
    ''' Loads one level of the file tree. Folders always appear and get an empty placeholder child
    ''' so they show an expand mark. Files appear only when CheckPower allows them for their creator
    ''' and viewer list. A null FIntoFolder counts as 1, so such rows are included.
    ''' </summary>
    Private Sub LoadTvwFiles(ByVal Nodes As TreeNodeCollection, ByVal ParentID As String)
        Dim tmpTable As DataTable = Cnn.GetDataTable("Select FFileID,FFileDesc,FNodeType,FCreatorID,FCreatorName,IsNull(FViewableUsers,'') as FViewableUsers from t_OA_Files Where FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "' And FParentID='" & EasyFC.SQLEncode(ParentID) & "' And IsNull(FIntoFolder,1)=1 Order By FIndex")
        Dim SRow As DataRow
        For Each SRow In tmpTable.Rows
            If SRow("FNodeType") = 0 Then
                ' File nodes show the description followed by the creator name in brackets.
                If CheckPower(SRow("FCreatorID"), SRow("FViewableUsers")) Then Nodes.Add(SRow("FFileID"), SRow("FFileDesc") & " (" & SRow("FCreatorName") & ")", "File", "File")
            Else
                Nodes.Add(SRow("FFileID"), SRow("FFileDesc"), "Folder", "Folder").Nodes.Add("")
            End If
        Next
        tmpTable.Dispose() : tmpTable = Nothing
    End Sub
    Private Sub BillEvent_AfterSave(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.AfterSaveEventArgs) Handles BillEvent.AfterSave
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            ' After a save the node shows its "with data" image, built from the plain type plus
            ' "2".
            With CType(e.DataWindow.Tag, TreeNode) : .ImageKey = .StateImageKey & "2" : .SelectedImageKey = .ImageKey : End With
        End If
    End Sub
    Private Sub BillEvent_AfterDelete(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.AfterDelete
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            '判断数据是否已全部删除
            If Cnn.FieldExists(e.DataWindow.UpdateTableName, "FDocPackID") Then
                If Cnn.GetSingleValue("Select count(*) from " & e.DataWindow.UpdateTableName & " Where FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "'") = 0 Then
                    With CType(e.DataWindow.Tag, TreeNode) : .ImageKey = .StateImageKey : .SelectedImageKey = .ImageKey : End With
                End If
            End If
        End If
    End Sub
    Private Sub BillEvent_CommandClick(ByVal sender As Object, ByVal e As MiriBex.EventHandler.CommandClickEventArgs) Handles BillEvent.CommandClick
        If TypeOf e.DataWindow.Tag Is TreeNode AndAlso e.DataWindow.Tag.Tag Is sender Then
            Select Case e.CommandName
                Case "cmdOAPackSubmit"
                    ' For a read-only pack, setting UnDoDefault cancels the command's default
                    ' action before the warning is shown.
                    If isReadOnly Then e.UnDoDefault = True : MsgBox("卷宗只读！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示") : Exit Sub
                    Dim sDocInfoID As String = e.DataWindow.Tag.Name
                    ' The file ID joins bill type and bill ID, so type X with bill 7 gives "X-7".
                    Dim sFileID As String = e.DataWindow.BaseItemValue("FBillType") & "-" & e.BillID
                    ' On the first submit, the bill is inserted as a pack file of type 'Bill'. A
                    ' file already under examination cannot be resubmitted.
                    If Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(sFileID) & "'") = 0 Then
                        Cnn.Execute("Insert Into t_OA_Files(FFileID,FDocPackID,FDocInfoID,FFileType)Values('" & EasyFC.SQLEncode(sFileID) & "','" & EasyFC.SQLEncode(DocPackID) & "','" & EasyFC.SQLEncode(sDocInfoID) & "','Bill')")
                    ElseIf Cnn.GetSingleValue("Select IsNull(FCheckState,'') from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(sFileID) & "'") = "Examing" Then
                        MsgBox("当前数据正在由 " & GetOrgDesc(Cnn.GetSingleValue("Select FCheckerID from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(sFileID) & "'")) & " 审批，您不能操作！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
                        Exit Sub
                    End If
                    Dim CheckerID As String = ""
                    Dim CheckStep As Short = -1
                    '1、获取下一个审批步骤
                    CheckStep = Cnn.GetSingleValue("Select isnull(FCheckStep,-1)+1 from t_OA_Files Where FFileID='" & EasyFC.SQLEncode(sFileID) & "'")
                    '2、获取最大支步骤
                    Dim MaxStep As Short = Cnn.GetSingleValue("Select isnull(max(FStep),-1) from t_OA_DocChkStep Where FDocInfoID='" & EasyFC.SQLEncode(sDocInfoID) & "'")
                    ' A maximum of -1 means no approval steps are set up for this document.
                    If MaxStep = -1 Then
                        MsgBox("当前数据无需审批！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
                    ElseIf CheckStep <= MaxStep Then
                        Dim fsel As frmSelExamineLeader = New frmSelExamineLeader
                        fsel.DocInfoID = sDocInfoID : fsel.ChkStep = CheckStep
                        ' Cancelling the dialog leaves CheckerID empty, so nothing below is
                        ' written.
                        If fsel.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            CheckerID = fsel.LeaderID
                        End If
                        fsel.Dispose() : fsel = Nothing
                    Else
                        MsgBox("当前文书已经审批完毕！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
                    End If
                    If CheckerID <> "" Then
                        ' The state update and the task message are committed together, or rolled
                        ' back together on any error.
                        Cnn.BeginTrans()
                        Dim sSQL As String
                        Try
                            sSQL = "Update t_OA_Files set FCheckState='Examing',FCheckerID='" & EasyFC.SQLEncode(CheckerID) & "',FCheckStep=" & CheckStep & " Where FFileID='" & EasyFC.SQLEncode(sFileID) & "'"
                            Cnn.Execute(sSQL)

                            ' A message is inserted only when the checker has no unfinished
                            ' message for this pack and function, which avoids duplicate tasks.
                            If Cnn.GetSingleValue("Select count(*) from t_OA_TaskMsg Where FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "' And FFuncID='" & EasyFC.SQLEncode(FuncID) & "' And FReceiverID='" & EasyFC.SQLEncode(CheckerID) & "' And FMsgState<>'Finish'") = 0 Then
                                ' Each message gets a new uppercase GUID in braces, the pack name
                                ' as business name and the function name as content. It starts in
                                ' state NotArrive with type Examing.
                                sSQL = "Insert Into t_OA_TaskMsg(FTaskMsgID,FDocPackID,FFuncID,FBusinessName,FContent,FReceiverID,FSenderID,FSenderName,FSendTime,FMsgState,FMsgType)" _
                                        & "Values('{" & Guid.NewGuid.ToString.ToUpper & "}','" & EasyFC.SQLEncode(DocPackID) & "','" & EasyFC.SQLEncode(FuncID) & "','" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FDocPackName from t_OA_DocPacks Where FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "'")) & "','" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FFuncName from t_OA_Func Where FFuncID='" & EasyFC.SQLEncode(FuncID) & "'")) & "','" & EasyFC.SQLEncode(CheckerID) & "','G" & GroupID & "U" & UserID & "','" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "',getdate(),'NotArrive','Examing')"
                                Cnn.Execute(sSQL)
                            End If
                            Cnn.CommitTrans()
                        Catch ex As Exception
                            Cnn.RollbackTrans() : MsgBox("提交审批出错，信息：" & ex.Message)
                        End Try
                    End If
            End Select
        End If
    End Sub
End Class
