' Manages the document tree of this form, whose records come from t_OA_DocInfo. On load it fills
' the document-type list, hands the shared connection to the lookup combos and loads the root
' level. Folder nodes are filled only when expanded: each gets an empty placeholder child that
' AfterExpand swaps for its stored children. The add commands create nodes keyed by a braced
' upper-case GUID and mark them as new. They also enable cmdSave, which FormClosing treats as the
' sign of unsaved changes.
Partial Public Class frmDocInfo
    Inherits System.Windows.Forms.Form

    Private Sub frmDocInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmbDocType.AddItem("单据类", "form")
        Me.cmbDocType.AddItem("基础资料类", "basic")
        Me.cmbDocType.AddItem("嵌入式文书", "word")
        Me.cmbDocType.AddItem("嵌入式表格", "excel")
        Me.cmbDocType.AddItem("统计报表", "report")
        Me.cmbDocType.AddItem("静态页面", "staticpage") '添加静态页面
        Me.cmbDocType.AddItem("Excel导出模板", "excelexport")
        Me.cmbDocType.AddItem("Word导出模板", "wordexport")

        Me.cmbBillTemplate.Connection = Cnn
        Me.cmbBasic.Connection = Cnn
        Me.cmbReport.Connection = Cnn
        Me.cmbQuery.Connection = Cnn
        Me.cmbCheckStateInto.Connection = Cnn
        Me.cmbCheckerInto.Connection = Cnn
        Me.cmbCheckCommentInto.Connection = Cnn
        Me.cmbCheckdateInto.Connection = Cnn
        Me.cmbCheckerIDInto.Connection = Cnn

        Me.cmbFinalStateInto.Connection = Cnn
        Me.cmbFinalCheckerInto.Connection = Cnn
        Me.cmbFinalCheckerIDInto.Connection = Cnn
        Me.cmbFinalCheckDateInto.Connection = Cnn

        Me.LoadChild(Me.tvwDocInfo.Nodes, "")
    End Sub

    Private Sub frmDocInfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.cmdSave.Enabled Then
            ' The button flags add up to 1 + 2 = 3, the Yes/No/Cancel set, so Yes saves the whole
            ' tree, Cancel keeps the form open and No closes without saving.
            Select Case MsgBox("是否保存所做的修改？", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore, "提示")
                Case MsgBoxResult.Yes
                    Me.SaveInfo("", Me.tvwDocInfo.Nodes)
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Root nodes are loaded with ParentID "". Quotes are doubled before the value goes into the
    ''' SQL text, and only FType=0 rows are read, in FIndex order.
    ''' </summary>
    Private Sub LoadChild(ByVal Nodes As TreeNodeCollection, ByVal ParentID As String)
        Dim dt As DataTable
        dt = Cnn.GetDataTable("Select FDocInfoID,FDocInfoName,FNodeType from t_OA_DocInfo Where FParentID='" & Replace(ParentID, "'", "''") & "' And FType=0 Order By FIndex")
        For Each dr As DataRow In dt.Rows
            ' The record ID becomes the node key, and the node type serves as both image keys.
            With Nodes.Add(dr("FDocInfoID"), dr("FDocInfoName"), dr("FNodeType"), dr("FNodeType"))
                If dr("FNodeType") = "folder" Then
                    ' This unnamed child only makes the expand glyph appear. AfterExpand
                    ' recognises it by its empty Name.
                    .Nodes.Add("")
                End If
            End With
        Next
        dt.Dispose()
        dt = Nothing
    End Sub

    Private Sub cmdAddFolder_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddFolder.Click
        Dim tn As TreeNode

        tn = Me.tvwDocInfo.Nodes.Add("{" & System.Guid.NewGuid.ToString.ToUpper & "}", "新卷宗", "folder", "folder")
        Me.tvwDocInfo.SelectedNode = tn
        ' Folders carry the string "New" as their Tag, whereas new documents carry a DocInfo
        ' object.
        tn.Tag = "New"
        tn.BeginEdit()

        cmdSave.Enabled = True
    End Sub

    Private Sub cmdAddChildFolder_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddChildFolder.Click
        If Me.tvwDocInfo.SelectedNode IsNot Nothing Then
            Dim tn As TreeNode
            ' Expanding first replaces the placeholder with the stored children, so the new node
            ' sits among them and is visible for editing.
            Me.tvwDocInfo.SelectedNode.Expand()
            tn = Me.tvwDocInfo.SelectedNode.Nodes.Add("{" & System.Guid.NewGuid.ToString.ToUpper & "}", "新子卷宗", "folder", "folder")
            Me.tvwDocInfo.SelectedNode = tn
            tn.Tag = "New"
            tn.BeginEdit()

            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub cmdAddDoc_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddDoc.Click
        Dim di As DocInfo, tn As TreeNode, Nodes As TreeNodeCollection = Nothing
        If Me.tvwDocInfo.SelectedNode IsNot Nothing Then
            Me.tvwDocInfo.SelectedNode.Expand()
            Nodes = Me.tvwDocInfo.SelectedNode.Nodes
        Else
            Nodes = Me.tvwDocInfo.Nodes
        End If
        tn = Nodes.Add("{" & System.Guid.NewGuid.ToString.ToUpper & "}", "新公文", "form", "form")
        di = New DocInfo
        di.IsNew = True
        tn.Tag = di
        Me.tvwDocInfo.SelectedNode = tn
        tn.BeginEdit()

        cmdSave.Enabled = True
    End Sub

    Private Sub tvwDocInfo_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwDocInfo.AfterExpand
        ' Only a placeholder has an empty Name, so a folder that has already been loaded keeps its
        ' nodes.
        If e.Node.FirstNode.Name <> "" Then Exit Sub

        e.Node.FirstNode.Remove()
        Me.LoadChild(e.Node.Nodes, e.Node.Name)
    End Sub

End Class
