Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the document of a tvwFuncDoc node over the work area, or brings it back when it is
    ''' already open. A bill ("form") shows this pack's records, a basic-data class its items, a
    ''' report its data, and a Word document ("word") the list of its files (frmDocList), which with
    ''' InitOpen opens or creates the file at once. The opened window is kept in the node's Tag
    ''' (BillEvent_Load and ReportEvent_BeforeLoad set it while the window loads).
    ''' </summary>
    Private Sub ShowData(ByVal Node As TreeNode, ByVal InitOpen As Boolean)
        If Node Is Nothing Then Exit Sub
        If TypeOf Node.Tag Is Form Then
            If Not CType(Node.Tag, Form).IsDisposed AndAlso CType(Node.Tag, Form).Visible Then
                MoveForm()
                CType(Node.Tag, Form).Activate()
                Exit Sub
            End If
            Node.Tag = Nothing
        End If

        Dim Row As DataRow = Cnn.GetSingleRow("Select FNodeType,FSrcType,FSrcID,FFilterFieldName,FFilterFieldType,FAttachFilter from t_OA_DocInfo Where FDocInfoID='" & EasyFC.SQLEncode(Node.Name) & "'")
        If Row Is Nothing Then Exit Sub
        Dim Bounds As Rectangle = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
        Dim Owned As New List(Of Form)(OwnedForms)
        CurProcNode = Node
        tvwFuncDoc.Tag = Row("FSrcID")
        Select Case Row("FNodeType")
            Case "form"
                Dim frm As Form = MiriBex.ShowBill(Row("FSrcID"), True, Bounds, FormBorderStyle.FixedSingle, Me, Easy.Win.MiriBex.FormShowConstants.vbModeless, Easy.Win.MiriBex.OperateModeEnum.Brow, 0, Nothing, DocFilter(Row))
                If frm IsNot Nothing AndAlso Node.Tag Is Nothing Then Node.Tag = frm
            Case "basic"
                Dim TableName As String = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(Row("FSrcID")) & "'") & ""
                If TableName <> "" Then
                    EasyBase.BaseManager(Me, TableName, DocFilter(Row), , , Easy.Win.EasyBase.RetrieveAtOpenEnum.Retrieve)
                Else
                    ' A basic-data form (bill template) is shown like a bill.
                    Dim frm As Form = MiriBex.ShowBill(Row("FSrcID"), True, Bounds, FormBorderStyle.FixedSingle, Me, Easy.Win.MiriBex.FormShowConstants.vbModeless, Easy.Win.MiriBex.OperateModeEnum.Brow, 0, Nothing, DocFilter(Row))
                    If frm IsNot Nothing AndAlso Node.Tag Is Nothing Then Node.Tag = frm
                End If
            Case "word"
                Dim frm As New frmDocList
                frm.DocPackID = DocPackID
                frm.FuncID = FuncID
                frm.DocInfoID = Node.Name
                frm.InitOpen = InitOpen
                frm.lblDocInfoName.Text = Node.Text
                frm.StartPosition = FormStartPosition.Manual
                frm.Bounds = Bounds
                Node.Tag = frm
                frm.Show(Me)
            Case Else
                ' A report; "TaskFinishState" gets this pack in @TaskID (ReportEvent_BeforeLoad).
                ModMain.EasyReport.ShowReport(Row("FSrcID"), Easy.Win.EasyReport.FormShowConstants.vbModeless, Easy.Win.EasyReport.RetrieveAfterOpenEnum.NotShowFilterDialog)
        End Select
        ' A window opened without telling which it is (basic data, reports) is the new owned form.
        If Node.Tag Is Nothing Then
            For Each frm As Form In OwnedForms
                If Not Owned.Contains(frm) Then Node.Tag = frm : Exit For
            Next
        End If
        tvwFuncDoc.Tag = Nothing
        If TypeOf Node.Tag Is Form Then
            CType(Node.Tag, Form).Bounds = Bounds
            CType(Node.Tag, Form).Activate()
        End If
    End Sub

    ''' <summary>
    ''' The records of a bill or basic-data document that belong to this pack: its FFilterFieldName
    ''' equal to DocPackID (else FDocPackID), and the document's attached filter when the caller gave
    ''' parameters, as frmDocPackProc_Load counts them.
    ''' </summary>
    Private Function DocFilter(ByVal Row As DataRow) As String
        Dim sWhere As String
        If Row("FFilterFieldName") & "" = "" Then
            sWhere = "FDocPackID='" & EasyFC.SQLEncode(DocPackID) & "'"
        Else
            Dim sMark As String = EasyFC.GetMark(Row("FFilterFieldType"))
            sWhere = Row("FFilterFieldName") & "=" & sMark & EasyFC.SQLEncode(DocPackID) & sMark
        End If
        If AttachFilterParas IsNot Nothing AndAlso Row("FAttachFilter") & "" <> "" Then
            Dim sAttachWhere As String = EasyWhere.SetSysPara(EasyWhere.ExplainParameterInSQLString(Row("FAttachFilter"), AttachFilterParas))
            If sAttachWhere <> "" Then sWhere &= " And (" & sAttachWhere & ")"
        End If
        Return sWhere
    End Function

    Private Sub tvwFuncDoc_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFuncDoc.AfterSelect
        ' An open document comes to the front; one selected by code (the item awaiting the user's
        ' approval, see Load and DocCheckPnl1_Process) is opened. A click on a closed one waits for
        ' the double-click.
        If e.Node.Tag IsNot Nothing OrElse e.Action = TreeViewAction.Unknown Then ShowData(e.Node, False)
    End Sub

    ''' <summary>
    ''' Closes every window this pack opened (documents, files, external programs). A window that
    ''' stays open (its unsaved changes kept) cancels the closing.
    ''' </summary>
    Private Sub frmDocPackProc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DocPackClosing = True
        Dim Opened As New List(Of Object)
        CollectOpened(tvwFuncDoc.Nodes, Opened)
        CollectOpened(tvwFiles.Nodes, Opened)
        For i As Integer = 0 To GridFiles.Rows.Count - 1
            If GridFiles.Rows(i).Tag IsNot Nothing Then Opened.Add(GridFiles.Rows(i).Tag)
        Next
        For Each obj As Object In Opened
            If TypeOf obj Is Process Then
                If Not DirectCast(obj, Process).HasExited Then DirectCast(obj, Process).CloseMainWindow()
            ElseIf TypeOf obj Is Form AndAlso Not DirectCast(obj, Form).IsDisposed Then
                DirectCast(obj, Form).Close()
                If Not DirectCast(obj, Form).IsDisposed AndAlso DirectCast(obj, Form).Visible Then
                    e.Cancel = True
                    DocPackClosing = False
                    Exit Sub
                End If
            End If
        Next
    End Sub

    Private Sub CollectOpened(ByVal Nodes As TreeNodeCollection, ByVal Opened As List(Of Object))
        For Each Node As TreeNode In Nodes
            If Node.Tag IsNot Nothing AndAlso Not TypeOf Node.Tag Is String Then Opened.Add(Node.Tag)
            CollectOpened(Node.Nodes, Opened)
        Next
    End Sub

    ''' <summary>
    ''' Detaches the form from the shared bill and report event handlers, which would otherwise keep
    ''' raising its handlers after it is gone.
    ''' </summary>
    Private Sub frmDocPackProc_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        BillEvent = Nothing
        ReportEvent = Nothing
    End Sub
End Class
