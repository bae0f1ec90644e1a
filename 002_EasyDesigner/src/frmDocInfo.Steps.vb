' Handles the document-type and review-step part of the document editor. Each handler writes a
' control's value into the DocInfo in the Tag of the node selected in tvwDocInfo, or into the
' StepInfo at the index of the node selected in tvwStep, and then enables cmdSave. The IsLoading
' flag keeps handlers from writing back while controls are being filled from the model. tvwStep
' node positions must match StepInfos list indexes, which the add and remove handlers keep
' aligned. Choosing a source runs FillCheckIntoField, AddOperatorToTvw rebuilds the operator tree
' from stored IDs, and the drag handlers move document nodes into folders.
Imports Easy.Win.EasyWhere

Partial Public Class frmDocInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows or hides the source, model, filter and review-step areas for the chosen type, then
    ''' resets the source type. Setting rdoSrcType.Value raises rdoSrcType_ValueChanged, which
    ''' stores it. For example, "bill" gives BillBase, "basic" gives Basic, and any other type falls
    ''' back to BillBase.
    ''' </summary>
    Private Sub cmbDocType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDocType.SelectedIndexChanged
        Me.rdoSrcType.Visible = (Me.cmbDocType.SelectedValue = "word" OrElse Me.cmbDocType.SelectedValue = "excel" OrElse
            Me.cmbDocType.SelectedValue = "excelexport" OrElse Me.cmbDocType.SelectedValue = "wordexport" OrElse Me.cmbDocType.SelectedValue = "report")

        btnSetDocModel.Visible = (Me.cmbDocType.SelectedValue = "word" OrElse Me.cmbDocType.SelectedValue = "excel" OrElse
            Me.cmbDocType.SelectedValue = "excelexport" OrElse Me.cmbDocType.SelectedValue = "wordexport")
        pnlDocFilter.Visible = (Me.cmbDocType.SelectedValue = "form" OrElse Me.cmbDocType.SelectedValue = "basic" OrElse Me.cmbDocType.SelectedValue = "report")
        grpExamineStep.Visible = (Me.cmbDocType.SelectedValue = "form" OrElse Me.cmbDocType.SelectedValue = "basic" OrElse Me.cmbDocType.SelectedValue = "word" OrElse Me.cmbDocType.SelectedValue = "excel")
        ' While loading, the node icon and save state are left alone. The icon key is the type
        ' value itself, so the tree's image list needs one key per document type.
        If Me.IsLoading = False Then
            tvwDocInfo.SelectedNode.ImageKey = Me.cmbDocType.SelectedValue
            tvwDocInfo.SelectedNode.SelectedImageKey = Me.cmbDocType.SelectedValue
            cmdSave.Enabled = True
        End If
        Select Case Me.cmbDocType.SelectedValue
            Case "bill"
                Me.rdoSrcType.Value = QueryTypeEnum.BillBase
            Case "basic"
                Me.rdoSrcType.Value = QueryTypeEnum.Basic
            Case Else
                Me.rdoSrcType.Value = QueryTypeEnum.BillBase
        End Select
    End Sub

    ''' <summary>
    ''' Only the source combo matching the chosen source type stays visible. Nothing here reloads
    ''' the combos' items.
    ''' </summary>
    Private Sub rdoSrcType_ValueChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles rdoSrcType.ValueChanged
        Me.cmbBillTemplate.Visible = (Me.rdoSrcType.Value = QueryTypeEnum.BillBase)
        Me.cmbBasic.Visible = (Me.rdoSrcType.Value = QueryTypeEnum.Basic OrElse Me.rdoSrcType.Value = QueryTypeEnum.Basic)
        Me.cmbReport.Visible = (Me.rdoSrcType.Value = QueryTypeEnum.Report)
        Me.cmbQuery.Visible = (Me.rdoSrcType.Value = QueryTypeEnum.CustomQuery)
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).SrcType = Me.rdoSrcType.Value
            cmdSave.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds one query that returns FCaption and FFieldName rows for the given source. It then
    ''' gives that query to all nine check-into combos, so each step and final-state value can be
    ''' mapped to a field of the source. A type with no case leaves strSQL empty, and the combos
    ''' keep their previous source.
    ''' </summary>
    Private Sub FillCheckIntoField(ByVal SrcType As QueryTypeEnum, ByVal SrcID As String)
        Dim strSQL As String = ""
        ' Single quotes are doubled so the ID can sit inside the quoted literals below.
        Dim SafeSrcID As String = Replace(SrcID, "'", "''")
        Select Case SrcType
            Case QueryTypeEnum.BillBase
                ' The caption is FDescript if it is set. Otherwise it is FLabelText with one
                ' trailing half- or full-width colon removed, so "Amount:" becomes "Amount". If
                ' both are empty it is FFieldName, or FColumnInfo for a non-empty checkbox. Only
                ' rows with FUpdate=1 are used.
                strSQL = "Select FCaption=case FDescript when '' then case FLabelText when '' then case when FCtlClass='CheckBox' then case when FColumnInfo like '' then FFieldName else FColumnInfo end else FFieldName end else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end,FFieldName from t_m_ctl_base Where FTemplateID='" & SafeSrcID & "' And FUpdate=1"
            Case QueryTypeEnum.Basic
                strSQL = "Select FCaption=FName,FFieldName=FSQLColumnName from t_ItemPropDesc Where FItemClassID='" & SafeSrcID & "'"
            Case QueryTypeEnum.Report
                ' Report and custom-query sources read the same table and differ only by
                ' FQueryType 0 or 1. Only output fields are returned, in FIndex order, and the
                ' alias is used when it is not empty.
                strSQL = "Select FCaption,FFieldName=case FFieldAlias when '' then FFieldName else FFieldAlias end from t_r_sql_query_field where FQueryID='" & SafeSrcID & "' And FQueryType=0 And FOutPut=1 Order by FIndex"
            Case QueryTypeEnum.CustomQuery
                strSQL = "Select FCaption,FFieldName=case FFieldAlias when '' then FFieldName else FFieldAlias end from t_r_sql_query_field where FQueryID='" & SafeSrcID & "' And FQueryType=1 And FOutPut=1 Order by FIndex"
        End Select
        If strSQL <> "" Then
            Me.cmbCheckStateInto.SourceString = strSQL
            Me.cmbCheckerInto.SourceString = strSQL
            Me.cmbCheckCommentInto.SourceString = strSQL
            Me.cmbCheckdateInto.SourceString = strSQL
            Me.cmbCheckerIDInto.SourceString = strSQL

            Me.cmbFinalStateInto.SourceString = strSQL
            Me.cmbFinalCheckerInto.SourceString = strSQL
            Me.cmbFinalCheckerIDInto.SourceString = strSQL
            Me.cmbFinalCheckDateInto.SourceString = strSQL
        End If
    End Sub

    ''' <summary>
    ''' Stores the new template ID as the document's SrcID and refreshes the field lists. While
    ''' loading, both steps are skipped, so showing a document does not rewrite it.
    ''' </summary>
    Private Sub cmbBillTemplate_ValueChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbBillTemplate.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).SrcID = e.NewValue
            FillCheckIntoField(QueryTypeEnum.BillBase, e.NewValue)
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub cmbReport_ValueChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbReport.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).SrcID = e.NewValue
            FillCheckIntoField(QueryTypeEnum.Report, e.NewValue)
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub cmbQuery_ValueChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbQuery.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).SrcID = e.NewValue
            FillCheckIntoField(QueryTypeEnum.CustomQuery, e.NewValue)
            cmdSave.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Names the step with the first free number, judged by top-level node keys. With keys for 1
    ''' and 3 present, it picks 2. The step is appended both to StepInfos and to tvwStep, so the
    ''' node index matches the list index. Selecting the new node raises AfterSelect, which shows
    ''' the new step.
    ''' </summary>
    Private Sub btnAddStep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddStep.Click
        Dim DocInfo As DocInfo = tvwDocInfo.SelectedNode.Tag
        Dim i As Integer = 1
        While tvwStep.Nodes.ContainsKey("步骤" & i)
            i += 1
        End While

        Dim StepInfo As New StepInfo
        StepInfo.Name = "步骤" & i
        DocInfo.StepInfos.Add(StepInfo)
        btnRemoveStep.Enabled = True
        Me.lblFinalStateInto.Enabled = True
        Me.cmbFinalStateInto.Enabled = True
        SplitContainerStep.Panel2.Enabled = True
        ' The key and the text start out equal. Later renames change only the text, so name
        ' uniqueness above is checked on keys.
        tvwStep.SelectedNode = tvwStep.Nodes.Add("步骤" & i, "步骤" & i)
        DocInfo = Nothing
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' The list entry is removed first because its index is read from the selected node, which the
    ''' next line removes. Once no steps remain, the step detail panel and the final-state controls
    ''' are disabled.
    ''' </summary>
    Private Sub btnRemoveStep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveStep.Click
        If tvwStep.SelectedNode IsNot Nothing Then
            Dim DocInfo As DocInfo = tvwDocInfo.SelectedNode.Tag
            DocInfo.StepInfos.RemoveAt(tvwStep.SelectedNode.Index)
            tvwStep.SelectedNode.Remove()
            cmdSave.Enabled = True
            DocInfo = Nothing
        End If
        If tvwStep.Nodes.Count = 0 Then
            btnRemoveStep.Enabled = False
            Me.lblFinalStateInto.Enabled = False
            Me.cmbFinalStateInto.Enabled = False
            SplitContainerStep.Panel2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the tvwOperator node keyed by ID, creating it first if needed. A group ID is a
    ''' prefix letter plus a number. A user ID has the form prefix, parent group number, "U", user
    ''' number: "G5U12" gives parent 5 and user 12, because Val stops at the "U". A parent of 0
    ''' leaves Node as the tree itself, so the new node goes at the root.
    ''' </summary>
    Private Function AddOperatorToTvw(ByVal ID As String)
        Dim Node As Object = tvwOperator

        Dim Nodes() As TreeNode = tvwOperator.Nodes.Find(ID, True)
        If Nodes.Length = 0 Then
            Dim dr As DataRow
            If InStr(ID, "U") = 0 Then
                dr = Cnn.GetSingleRow("Select FType=0,FParentID,FGroupName As FName from t_UserGroup Where FID=" & Val(Mid(ID, 2)))
            Else
                dr = Cnn.GetSingleRow("Select FType=1,FParentID=" & Val(Mid(ID, 2, InStr(ID, "U") - 1)) & ",a.FUserName+case when not e.FName is null and a.FUserName<>e.FName then '['+e.FName+']' else '' end As FName from t_User a left outer join t_Employee e on a.FEmpID=e.FID Where a.FID=" & Val(Mid(ID, InStr(ID, "U") + 1)))
            End If
            If dr IsNot Nothing Then
                ' The lookup uses the bare parent number. When it finds nothing and the parent is
                ' not 0, the recursive call with a "G" prefix either returns the existing group
                ' node or creates it, together with its own ancestors.
                Dim ParentNodes() As TreeNode = tvwOperator.Nodes.Find(dr("FParentID"), True)
                If ParentNodes.Length = 0 Then
                    If dr("FParentID") <> 0 Then
                        Node = AddOperatorToTvw("G" & dr("FParentID"))
                    End If
                Else
                    Node = ParentNodes(0)
                End If
                ' FType is 0 for a group row and 1 for a user row, and it serves as both the image
                ' index and the selected image index.
                Node = Node.Nodes.Add(ID, dr("FName"), dr("FType"), dr("FType"))
            Else
                ' An ID with no matching row still gets a node, with a marker after the ID and
                ' image 1.
                Node = Node.Nodes.Add(ID, ID & " 不存在", 1, 1)
            End If
        Else
            Return Nodes(0)
        End If
        Return Node
    End Function

    ''' <summary>
    ''' Loads the step's stored IDs into the selection dialog. On OK, the IDs are replaced by the
    ''' dialog's list, or set to Nothing when the list is empty, and the tree is rebuilt. On Cancel,
    ''' nothing changes. A step must be selected, because its index is read directly from tvwStep.
    ''' </summary>
    Private Sub btnOperator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOperator.Click
        Dim StepInfo As StepInfo = CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index)

        Dim frm As New frmOrgnizeMultiSel
        If StepInfo.Orgnize IsNot Nothing Then
            For i As Integer = 0 To StepInfo.Orgnize.Length - 1
                frm.Orgnize.Add(StepInfo.Orgnize(i))
            Next
        End If

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            tvwOperator.Nodes.Clear()
            If frm.Orgnize.Count > 0 Then
                ReDim StepInfo.Orgnize(frm.Orgnize.Count - 1)
                For i As Integer = 0 To frm.Orgnize.Count - 1
                    StepInfo.Orgnize(i) = frm.Orgnize(i)
                    AddOperatorToTvw(frm.Orgnize(i))
                Next
                tvwOperator.ExpandAll()
            Else
                StepInfo.Orgnize = Nothing
            End If
            cmdSave.Enabled = True
        End If
        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub chkFinalIntoDoc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFinalIntoDoc.CheckedChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).FinalIntoDoc = chkFinalIntoDoc.Checked
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub chkCheckIntoDoc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheckIntoDoc.CheckedChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).IntoDoc = chkCheckIntoDoc.Checked
            cmdSave.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Although the handler is named for SelectedIndexChanged, it handles ValueChanged and stores
    ''' the combo's new value in the selected step. The four handlers below follow the same pattern.
    ''' </summary>
    Private Sub cmbCheckerIDInto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbCheckerIDInto.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).CheckerIDInto = e.NewValue
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub cmbCheckdateInto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbCheckdateInto.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).CheckDateInto = e.NewValue
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub cmbCheckCommentInto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbCheckCommentInto.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).CheckCommentInto = e.NewValue
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub cmbCheckerInto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbCheckerInto.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).CheckerInto = e.NewValue
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub cmbCheckStateInto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbCheckStateInto.ValueChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).CheckStateInto = e.NewValue
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub chkMustProc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMustProc.CheckedChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).MustProc = chkMustProc.Checked
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub chkOptional_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOptional.CheckedChanged
        If IsLoading = False Then
            CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).OptionalStep = chkOptional.Checked
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub chkMultiIntoSameField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMultiIntoSameField.CheckedChanged

    End Sub

    ''' <summary>
    ''' Copies every stored step field into its control. The caller sets IsLoading so that the
    ''' change handlers do not write the values straight back. A step with no operators ends with an
    ''' empty operator tree.
    ''' </summary>
    Private Sub ShowStepInfo(ByVal StepInfo As StepInfo)
        Me.chkDirectlyLeader.Checked = StepInfo.DirectlyLeader
        Me.chkCheckIntoDoc.Checked = StepInfo.IntoDoc
        Me.chkMustProc.Checked = StepInfo.MustProc
        Me.cmbCheckStateInto.Value = StepInfo.CheckStateInto
        Me.cmbCheckerInto.Value = StepInfo.CheckerInto
        Me.cmbCheckerIDInto.Value = StepInfo.CheckerIDInto
        Me.cmbCheckdateInto.Value = StepInfo.CheckDateInto
        Me.cmbCheckCommentInto.Value = StepInfo.CheckCommentInto
        tvwOperator.Nodes.Clear()
        If StepInfo.Orgnize IsNot Nothing Then
            For i As Integer = 0 To StepInfo.Orgnize.Length - 1
                AddOperatorToTvw(StepInfo.Orgnize(i))
            Next
            tvwOperator.ExpandAll()
        End If
        Me.lblMustProcConditionDesc.Text = StepInfo.MustProcConditionDesc
        Me.chkOptional.Checked = StepInfo.OptionalStep
    End Sub

    ''' <summary>
    ''' A Nothing label means the edit ended with no change. A blank label is rejected with a
    ''' message and the old text is kept. Otherwise the new name goes to the step at the selected
    ''' index, while the node key stays the same.
    ''' </summary>
    Private Sub tvwStep_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwStep.AfterLabelEdit
        If Not IsNothing(e.Label) Then
            If Trim(e.Label) = "" Then
                MsgBox("名称不能空！", MsgBoxStyle.Exclamation, "提示")
                e.CancelEdit = True
            Else
                CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(tvwStep.SelectedNode.Index).Name = e.Label
                cmdSave.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' IsLoading is set for the whole of ShowStepInfo so the control change handlers leave the
    ''' model untouched. If the flag is already set, the selection is not shown at all.
    ''' </summary>
    Private Sub tvwStep_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwStep.AfterSelect
        If IsLoading = False Then
            IsLoading = True
            ShowStepInfo(CType(tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos.Item(e.Node.Index))
            IsLoading = False
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves the dragged node by adding a clone and then removing the original. The clone carries
    ''' the children and the Tag. A drop on empty space puts the node at the root. Invalid targets
    ''' are refused earlier by DragOver through the drag effect.
    ''' </summary>
    Private Sub tvwDocInfo_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwDocInfo.DragDrop
        If LastDragToNode IsNot Nothing Then
            LastDragToNode.BackColor = Color.White
            LastDragToNode.ForeColor = Color.Black
        End If
        If tvwDocInfo.SelectedNode Is Nothing Then Exit Sub
        Dim p As Point = tvwDocInfo.PointToClient(New Point(e.X, e.Y))
        Dim DropTarget As TreeNode = tvwDocInfo.GetNodeAt(p.X, p.Y)
        Dim NewNode As TreeNode = CType(tvwDocInfo.SelectedNode.Clone, TreeNode)
        If DropTarget Is Nothing Then
            tvwDocInfo.Nodes.Add(NewNode)
        Else
            DropTarget.Expand()
            DropTarget.Nodes.Add(NewNode)
        End If
        tvwDocInfo.SelectedNode.Remove()
        cmdSave.Enabled = True
    End Sub


    ''' <summary>
    ''' Allows a move onto empty space, or onto a "folder" node that is neither the dragged node nor
    ''' one of its descendants. The parent chain is walked upward to check this: dragging folder A
    ''' onto its child B reaches A and is refused.
    ''' </summary>
    Private Sub tvwDocInfo_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwDocInfo.DragOver
        ' Only the last highlighted target is tracked, so its colours are reset before the new
        ' target is judged.
        If LastDragToNode IsNot Nothing Then
            LastDragToNode.BackColor = Color.White
            LastDragToNode.ForeColor = Color.Black
        End If
        Dim p As Point = sender.PointToClient(New Point(e.X, e.Y))
        Dim DropTarget As TreeNode = sender.GetNodeAt(p.X, p.Y)
        If DropTarget Is Nothing Then
            e.Effect = DragDropEffects.Move
        ElseIf DropTarget Is sender.SelectedNode OrElse DropTarget.ImageKey <> "folder" Then
            e.Effect = DragDropEffects.None
        Else
            Dim Parent As TreeNode = DropTarget.Parent
            While Parent IsNot Nothing
                If Parent Is tvwDocInfo.SelectedNode Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                Parent = Parent.Parent
            End While

            e.Effect = DragDropEffects.Move
            DropTarget.BackColor = Color.Blue
            DropTarget.ForeColor = Color.White
            LastDragToNode = DropTarget
        End If
    End Sub
End Class
