' Edits a tree of folders and document definitions, each document carrying an ordered list of
' approval steps with the organisations assigned to each step. A document's settings are loaded
' from t_OA_DocInfo, t_OA_DocChkStep and t_OA_DocChkStepOrg the first time its node is selected,
' then cached as a DocInfo in the node's Tag. Edits stay in memory until cmdSave_Click: it first
' purges the IDs queued in DeleteInfo by cmdDelete_Click, then SaveInfo writes the whole tree
' back. cmdSave.Enabled serves as the unsaved-changes flag. A node with ImageKey "folder" is a
' folder; any other ImageKey is a document type.
Imports Easy.Win.EasyFC

Partial Public Class frmDocInfo
    Inherits System.Windows.Forms.Form

    '已删除信息编码

    Private Sub tvwDocInfo_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwDocInfo.AfterLabelEdit
        ' Label is Nothing when the edit ends without a change, so nothing is checked then. Blank
        ' or whitespace-only names cancel the edit, which restores the old text.
        If Not IsNothing(e.Label) Then
            If Trim(e.Label) = "" Then
                MsgBox("名称不能空！", vbOKOnly + vbExclamation, "提示")
                e.CancelEdit = True
            Else
                '允许保存 
                cmdSave.Enabled = True
            End If
        End If
    End Sub

    Private Sub tvwDocInfo_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwDocInfo.AfterSelect
        ' Both groups are enabled up front and disabled again only in the folder branch.
        GroupBox1.Enabled = True
        grpExamineStep.Enabled = True
        ' IsLoading stays True while the controls are filled from the node and is reset at the end
        ' of this handler.
        IsLoading = True
        ' Folders have no settings, so the editors are cleared and disabled. Only a folder allows
        ' adding children and sorting them.
        If e.Node.ImageKey = "folder" Then
            cmbDocType.SelectedIndex = -1
            rdoSrcType.Value(True) = Easy.Win.EasyWhere.QueryTypeEnum.BillBase
            cmbBillTemplate.Value(True) = ""
            cmbBillTemplate.Visible = True
            cmbReport.Value(True) = ""
            cmbReport.Visible = False
            cmbQuery.Value(True) = ""
            cmbQuery.Visible = False
            tvwStep.Nodes.Clear()
            tvwOperator.Nodes.Clear()
            GroupBox1.Enabled = False
            grpExamineStep.Enabled = False
            cmdAddChildFolder.Enabled = True
            cmdAddDoc.Enabled = True
            cmdSortChild.Enabled = True
        Else
            GroupBox1.Enabled = True
            grpExamineStep.Enabled = True
            cmdAddChildFolder.Enabled = False
            cmdAddDoc.Enabled = False
            cmdSortChild.Enabled = False
            'Easy作业，转换为DocInfo对象
            Dim rdi As DocInfo
            rdi = e.Node.Tag
            If rdi Is Nothing Then
                rdi = New DocInfo()
                Dim row As DataRow
                ' The node's Name is its FDocInfoID. The database is read only while the Tag holds
                ' no DocInfo yet.
                row = Cnn.GetSingleRow("Select * from t_OA_DocInfo Where FDocInfoID='" & SQLEncode(e.Node.Name) & "'")
                ' If no row is stored, the default DocInfo is still cached in the Tag, so later
                ' selections do not query again.
                If Not row Is Nothing Then
                    rdi.SrcType = row("FSrcType")
                    rdi.SrcID = row("FSrcID")
                    rdi.FinalIntoDoc = row("FFinalIntoDoc")
                    rdi.FinalStateIntoField = row("FFinalStateIntoField")
                    rdi.FilterFieldName = row("FFilterFieldName")
                    rdi.FilterFieldType = row("FFilterFieldType")
                    rdi.AttachFilter = row("FAttachFilter")
                    Dim dtStep As DataTable
                    ' Steps are read in FStep order, so each list index matches the FStep that
                    ' SaveInfo writes back.
                    dtStep = Cnn.GetDataTable("Select * from t_OA_DocChkStep Where FDocInfoID='" & SQLEncode(e.Node.Name) & "' Order By FStep")
                    For Each stepRow As DataRow In dtStep.Rows
                        Dim rsi As StepInfo = New StepInfo()
                        rsi.Name = stepRow("FStepName")
                        rsi.MustProc = stepRow("FMustProc")
                        rsi.MustProcConditionSQL = stepRow("FMustProcConditionSQL")
                        rsi.MustProcConditionDesc = stepRow("FMustProcConditionDesc")
                        rsi.IntoDoc = stepRow("FIntoDoc")
                        rsi.DirectlyLeader = stepRow("FDirectlyLeader")
                        rsi.CheckStateInto = stepRow("FChkStateIntoField")
                        rsi.CheckerInto = stepRow("FChkNameIntoField")
                        rsi.CheckCommentInto = stepRow("FChkCmtIntoField")
                        rsi.CheckDateInto = stepRow("FChkTimeIntoField")
                        rsi.CheckerIDInto = stepRow("FChkIDIntoField")
                        rsi.OptionalStep = stepRow("FOptional")
                        Dim dtOrg As DataTable
                        ' Each organisation is held as its type followed by its ID, e.g. type "U"
                        ' and ID 12 give "U12". SaveInfo splits these strings apart again.
                        dtOrg = Cnn.GetDataTable("Select FOrgnizeID,FOrgnizeType from t_OA_DocChkStepOrg Where FDocInfoID='" & SQLEncode(e.Node.Name) & "' And FStep=" & stepRow("FStep"))
                        If dtOrg.Rows.Count > 0 Then
                            ' Orgnize is only resized when rows exist; otherwise it keeps whatever
                            ' StepInfo's constructor gave it.
                            ReDim rsi.Orgnize(dtOrg.Rows.Count - 1)
                            For i As Integer = 0 To dtOrg.Rows.Count - 1
                                rsi.Orgnize(i) = dtOrg.Rows(i)("FOrgnizeType") & dtOrg.Rows(i)("FOrgnizeID")
                            Next
                        End If
                        dtOrg.Dispose()
                        dtOrg = Nothing
                        rdi.StepInfos.Add(rsi)
                    Next
                    dtStep.Dispose()
                    dtStep = Nothing
                End If
                ' Caching the DocInfo here means later edits go to this object, and SaveInfo
                ' writes it out in full.
                e.Node.Tag = rdi
            End If

            ' A document node's ImageKey is its document type value.
            cmbDocType.SelectedValue = e.Node.ImageKey
            rdoSrcType.Value(True) = rdi.SrcType
            Select Case rdi.SrcType
                Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                    cmbBillTemplate.Value(True) = rdi.SrcID
                Case Easy.Win.EasyWhere.QueryTypeEnum.Report
                    cmbReport.Value(True) = rdi.SrcID
                Case Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                    cmbQuery.Value(True) = rdi.SrcID
                Case Easy.Win.EasyWhere.QueryTypeEnum.Basic, Easy.Win.EasyWhere.QueryTypeEnum.Basic
                    cmbBasic.Value(True) = rdi.SrcID
            End Select
            FillCheckIntoField(rdi.SrcType, rdi.SrcID)
            chkFinalIntoDoc.Checked = rdi.FinalIntoDoc
            cmbFinalStateInto.Value(True) = rdi.FinalStateIntoField

            cmbFilterFieldName.Text = rdi.FilterFieldName
            ' FFilterFieldType is 1-based and the combo index is 0-based, so type 1 selects index
            ' 0 and 0 gives -1, which clears the selection.
            cmbFilterFieldType.SelectedIndex = rdi.FilterFieldType - 1
            txtAttachFilter.Text = rdi.AttachFilter

            ' The steps list is rebuilt from the cached DocInfo, with each node keyed and labelled
            ' by its step name.
            tvwStep.Nodes.Clear()
            tvwOperator.Nodes.Clear()
            Dim Step_ As StepInfo
            For Each Step_ In rdi.StepInfos
                tvwStep.Nodes.Add(Step_.Name, Step_.Name)
            Next
            ' The first step is shown when any exist. Without steps, the controls that depend on a
            ' step are disabled.
            If tvwStep.Nodes.Count > 0 Then
                tvwStep.SelectedNode = tvwStep.Nodes(0)
                ShowStepInfo(rdi.StepInfos(0))
                btnRemoveStep.Enabled = True
                lblFinalStateInto.Enabled = True
                cmbFinalStateInto.Enabled = True
                SplitContainerStep.Panel2.Enabled = True
            Else
                btnRemoveStep.Enabled = False
                lblMustProcConditionDesc.Text = ""
                lblFinalStateInto.Enabled = False
                cmbFinalStateInto.Enabled = False
                SplitContainerStep.Panel2.Enabled = False
            End If
        End If
        IsLoading = False
        ' txtDocInfoID is set for folders and documents alike.
        txtDocInfoID.Text = e.Node.Name
    End Sub

    Private Sub tvwDocInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwDocInfo.MouseUp
        ' Right-click selects the node under the pointer before the menu opens, so menu commands
        ' act on it. A click on empty space keeps the previous selection.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim nd As TreeNode
            nd = tvwDocInfo.GetNodeAt(e.X, e.Y)
            If Not nd Is Nothing Then
                tvwDocInfo.SelectedNode = nd
            End If
            C1ContextMenu1.ShowContextMenu(sender, e.Location)
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        '删除已标记为移去的
        If Not DeleteInfo Is Nothing Then
            ' Queued deletions run before SaveInfo, so a deleted ID cannot be re-created by the
            ' save.
            For Each Guid As String In DeleteInfo
                DeleteData(Guid)
            Next
            DeleteInfo.Clear()
        End If
        ' Root nodes are saved with an empty parent ID.
        SaveInfo("", tvwDocInfo.Nodes)
        cmdSave.Enabled = False
    End Sub

    ''' <summary>
    ''' Deletes one entry and, through recursion on FParentID, every stored descendant. Children go
    ''' first, then this ID's row, steps and step organisations. For example, deleting a folder that
    ''' holds two documents removes those documents and their steps as well.
    ''' </summary>
    Private Sub DeleteData(ByVal ID As String)
        Dim dt As DataTable
        '删除子目录登记
        dt = Cnn.GetDataTable("Select FDocInfoID from t_OA_DocInfo Where FParentID='" & SQLEncode(ID) & "'")
        For Each row As DataRow In dt.Rows
            DeleteData(row("FDocInfoID"))
        Next
        dt.Dispose()
        dt = Nothing
        Cnn.Execute("Delete from t_OA_DocInfo Where FDocInfoID='" & SQLEncode(ID) & "'")
        Cnn.Execute("Delete from t_OA_DocChkStep Where FDocInfoID='" & SQLEncode(ID) & "'")
        Cnn.Execute("Delete from t_OA_DocChkStepOrg Where FDocInfoID='" & SQLEncode(ID) & "'")
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, passing each folder's Name down as the FParentID of its
    ''' children. FIndex is the node's position among its siblings, so orders changed by frmNodeSort
    ''' are stored here. Nodes with an empty Name are skipped together with their subtrees.
    ''' </summary>
    Private Sub SaveInfo(ByVal ParentID As String, ByVal Nodes As TreeNodeCollection)
        Dim rdi As DocInfo = Nothing
        Dim hsql As String
        For Each nd As TreeNode In Nodes
            If nd.Name <> "" Then
                If nd.ImageKey = "folder" Then
                    ' A folder Tag of "New" marks a folder not yet inserted; a Nothing Tag
                    ' compares as not equal.
                    If nd.Tag = "New" Then
                        hsql = "Insert Into t_OA_DocInfo(FParentID,FDocInfoID,FDocInfoName,FFullName,FNodeType,FIndex)" & _
                                "Values('" & SQLEncode(ParentID) & "','" & SQLEncode(nd.Name) & "','" & SQLEncode(nd.Text) & "','" & SQLEncode(nd.FullPath) & "','folder'," & nd.Index & ")"
                        Cnn.Execute(hsql)
                        ' Clearing the marker makes the next save update the row instead of
                        ' inserting it again.
                        nd.Tag = Nothing
                    Else
                        hsql = "Update t_OA_DocInfo set FParentID='" & SQLEncode(ParentID) & "',FDocInfoName='" & SQLEncode(nd.Text) & "',FFullName='" & SQLEncode(nd.FullPath) & "',FIndex=" & nd.Index & " Where FDocInfoID='" & SQLEncode(nd.Name) & "'"
                        Cnn.Execute(hsql)
                    End If
                    SaveInfo(nd.Name, nd.Nodes)
                Else
                    ' For a document node, the Tag holds the DocInfo that was cached on selection,
                    ' if any.
                    rdi = nd.Tag
                    ' A document node that was never selected has no DocInfo. Only its FIndex and
                    ' FFullName are written; its parent, name and settings stay as stored.
                    If rdi Is Nothing Then
                        hsql = "Update t_OA_DocInfo set FFullName='" & SQLEncode(nd.FullPath) & "',FIndex=" & nd.Index & " Where FDocInfoID='" & SQLEncode(nd.Name) & "'"
                        Cnn.Execute(hsql)
                    Else
                        If rdi.IsNew Then
                            hsql = "Insert Into t_OA_DocInfo(FParentID,FDocInfoID,FDocInfoName,FFullName,FNodeType,FSrcType,FSrcID,FFinalIntoDoc,FFinalStateIntoField,FFilterFieldName,FFilterFieldType,FAttachFilter,FIndex)" & _
                                 "Values('" & SQLEncode(ParentID) & "','" & SQLEncode(nd.Name) & "','" & SQLEncode(nd.Text) & "','" & SQLEncode(nd.FullPath) & "','" & SQLEncode(nd.ImageKey) & "'," & rdi.SrcType & ",'" & SQLEncode(rdi.SrcID) & "'," & IIf(rdi.FinalIntoDoc, 1, 0) & ",'" & SQLEncode(rdi.FinalStateIntoField) & "','" & SQLEncode(rdi.FilterFieldName) & "','" & rdi.FilterFieldType & "','" & SQLEncode(rdi.AttachFilter) & "'," & nd.Index & ")"
                            Cnn.Execute(hsql)
                            ' The DocInfo stays in the Tag, so later saves take the Update branch.
                            rdi.IsNew = False
                        Else
                            hsql = "Update t_OA_DocInfo set FParentID='" & SQLEncode(ParentID) & "',FDocInfoName='" & SQLEncode(nd.Text) & "',FFullName='" & SQLEncode(nd.FullPath) & "',FNodeType='" & SQLEncode(nd.ImageKey) & "',FSrcType=" & rdi.SrcType & ",FSrcID='" & SQLEncode(rdi.SrcID) & "',FFinalIntoDoc=" & IIf(rdi.FinalIntoDoc, 1, 0) & ",FFinalStateIntoField='" & SQLEncode(rdi.FinalStateIntoField) & "',FFilterFieldName='" & SQLEncode(rdi.FilterFieldName) & "',FFilterFieldType=" & rdi.FilterFieldType & ",FAttachFilter='" & SQLEncode(rdi.AttachFilter) & "',FIndex=" & nd.Index & " Where FDocInfoID='" & SQLEncode(nd.Name) & "'"
                            Cnn.Execute(hsql)
                        End If
                        ' Steps are replaced wholesale: old rows are deleted, then the list is
                        ' reinserted with FStep equal to the index, 0 to n-1. FProcPeoples is
                        ' always written as 0.
                        Cnn.Execute("Delete from t_OA_DocChkStep Where FDocInfoID='" & SQLEncode(nd.Name) & "'")
                        Cnn.Execute("Delete from t_OA_DocChkStepOrg Where FDocInfoID='" & SQLEncode(nd.Name) & "'")
                        Dim Proc As StepInfo
                        For i As Integer = 0 To rdi.StepInfos.Count - 1
                            Proc = rdi.StepInfos(i)
                            hsql = "Insert Into t_OA_DocChkStep(FDocInfoID,FStep,FStepName,FIntoDoc,FChkStateIntoField,FChkNameIntoField,FChkCmtIntoField,FChkTimeIntoField,FChkIDIntoField,FMustProc,FMustProcConditionSQL,FMustProcConditionDesc,FOptional,FMultiProc,FProcPeoples,FDirectlyLeader)" & _
                                    "Values('" & SQLEncode(nd.Name) & "'," & i & ",'" & SQLEncode(Proc.Name) & "'," & IIf(Proc.IntoDoc, 1, 0) & ",'" & SQLEncode(Proc.CheckStateInto) & "','" & SQLEncode(Proc.CheckerInto) & "','" & SQLEncode(Proc.CheckCommentInto) & "','" & SQLEncode(Proc.CheckDateInto) & "','" & SQLEncode(Proc.CheckerIDInto) & "'," & IIf(Proc.MustProc, 1, 0) & ",'" & SQLEncode(Proc.MustProcConditionSQL) & "','" & SQLEncode(Proc.MustProcConditionDesc) & "'," & IIf(Proc.OptionalStep, 1, 0) & "," & IIf(Proc.MultiProc, 1, 0) & ",0," & IIf(Proc.DirectlyLeader, 1, 0) & ")"
                            Cnn.Execute(hsql)
                            If Not Proc.Orgnize Is Nothing Then
                                Dim j As Integer
                                For o As Integer = 0 To Proc.Orgnize.Length - 1
                                    ' The string is split at its first "U". For "U12", the type is
                                    ' the text up to and including the "U" ("U") and the ID is
                                    ' "12". Without a "U", the type is "G" and the ID is
                                    ' everything after the first character ("G5" gives 5). The ID
                                    ' is written unquoted.
                                    j = InStr(Proc.Orgnize(o), "U")
                                    hsql = "Insert Into t_OA_DocChkStepOrg(FDocInfoID,FStep,FOrgnizeID,FOrgnizeType,FIndex)" & _
                                            "Values('" & SQLEncode(nd.Name) & "'," & i & "," & IIf(j > 0, Mid(Proc.Orgnize(o), InStr(Proc.Orgnize(o), "U") + 1), Mid(Proc.Orgnize(o), 2)) & ",'" & SQLEncode(IIf(j > 0, Microsoft.VisualBasic.Left(Proc.Orgnize(o), InStr(Proc.Orgnize(o), "U")), "G")) & "'," & o & ")"
                                    Cnn.Execute(hsql)
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The node is expanded so the reorder can be seen. frmNodeSort is given the live child
    ''' collection; OK only marks the tree unsaved, and the order is persisted through FIndex on
    ''' save.
    ''' </summary>
    Private Sub cmdSortChild_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSortChild.Click
        Dim frm As frmNodeSort
        If Not tvwDocInfo.SelectedNode Is Nothing Then
            If Not tvwDocInfo.SelectedNode.IsExpanded Then tvwDocInfo.SelectedNode.Expand()
            frm = New frmNodeSort()
            frm.Nodes = tvwDocInfo.SelectedNode.Nodes
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                cmdSave.Enabled = True
            End If
            frm.Dispose()
            frm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as cmdSortChild_Click, but applied to the root nodes.
    ''' </summary>
    Private Sub cmdSortRoot_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSortRoot.Click
        Dim frm As frmNodeSort
        frm = New frmNodeSort()
        frm.Nodes = tvwDocInfo.Nodes
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            cmdSave.Enabled = True
        End If
        frm.Dispose()
        frm = Nothing
    End Sub

    ''' <summary>
    ''' The node leaves the tree at once, but its database rows are removed only on save. There,
    ''' DeleteData also removes every stored descendant found by FParentID.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
        If Not tvwDocInfo.SelectedNode Is Nothing Then
            If MsgBox("确定删除选定节点及其下所有信息？", vbYesNo + vbQuestion + vbDefaultButton2, "提示") = vbYes Then
                If DeleteInfo Is Nothing Then DeleteInfo = New ArrayList
                DeleteInfo.Add(tvwDocInfo.SelectedNode.Name)
                tvwDocInfo.SelectedNode.Remove()
                cmdSave.Enabled = True
                ' After Remove the tree may select another node. If it selects none, the editors
                ' are disabled, since they would otherwise still show the removed node.
                If tvwDocInfo.SelectedNode Is Nothing Then
                    GroupBox1.Enabled = False
                    grpExamineStep.Enabled = False
                End If
            End If
        End If
    End Sub
End Class
