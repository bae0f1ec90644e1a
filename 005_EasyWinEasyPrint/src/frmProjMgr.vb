' Manages named print schemes for the current ModPrint.PrintID and lets the caller pick one. A
' tree holds two root folders: Nodes(0) lists private schemes kept in a local SQLite config
' database, opened fresh for each action, and Nodes(1) lists shared schemes kept through
' ModMain.CnnMain. Load fills the private folder at once. The shared folder gets a blank
' placeholder child and is filled on its first expand. Every command branches on the selected
' node's Parent to pick the store, and OK or double-click returns DialogResult.OK only when a
' scheme node is selected, leaving the caller to read TreeView1.SelectedNode.
Imports System.Windows.Forms
Friend Class frmProjMgr
    ''' <summary>
    ''' Handed to ModPrint.SaveProj by every save path and never assigned in this form, so the
    ''' caller must set it before any save command is used.
    ''' </summary>
    Public C1Prev As C1.Win.C1PrintPreview.C1PrintPreview

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example a'b
    ''' becomes a''b. Every name and print ID spliced into a query here goes through it.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    Private Sub frmProjMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ModMain.EasyUser.SetSkin(Me)
        ' Translated captions are applied only for a non-default language; otherwise the designer
        ' texts stay.
        If ModMain.EasyUser.IsDefaultLanguage = False Then
            ModMain.EasyUser.SetFormLanguage("Print.frmProjMgr", Me)
            ModMain.EasyUser.SetCommandLanguage("Report.FilterDialog.CustomFilter.Menu", Me.C1CommandHolder1)
            Me.TreeView1.Nodes(0).Text = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PrivateProject", "私有方案")
            Me.TreeView1.Nodes(1).Text = ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PublicProject", "共享方案")
        End If

        Dim CNNLocal As EasyDBConnection
        Dim TvNode As TreeNode
        ' The default scheme node is added first, before any database read, so Nodes(0).Nodes(0)
        ' always exists for the selection below even when the local connection fails. The query
        ' excludes that name so it is not listed twice.
        TvNode = Me.TreeView1.Nodes(0).Nodes.Add("默认方案")
        TvNode.ImageIndex = 5
        TvNode.SelectedImageIndex = 5
        CNNLocal = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)

        ' When the local connection cannot be obtained, the private folder shows only the default
        ' scheme.
        If ModMain.EasyUser.GetLocalConfigConnection(CNNLocal) Then
            Dim dt As DataTable
            Dim dr As DataRow
            dt = CNNLocal.GetDataTable("Select * from t_print_proj Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName<>'默认方案'")
            For Each dr In dt.Rows
                TvNode = Me.TreeView1.Nodes(0).Nodes.Add(dr("FProjName"))
                TvNode.ImageIndex = 5
                TvNode.SelectedImageIndex = 5
            Next
        End If
        ' Disposed whether or not the connection was obtained.
        CNNLocal.Dispose()
        CNNLocal = Nothing

        Me.TreeView1.Nodes(0).Expand()
        Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0).Nodes(0)
        ' The blank child gives the shared folder an expand marker without reading the main
        ' database yet. TreeView1_AfterExpand recognises it by its empty text.
        Me.TreeView1.Nodes(1).Nodes.Add("")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' A root folder has no Parent, so selecting one closes without OK and the caller treats it
        ' as a cancel.
        If Me.TreeView1.SelectedNode.Parent IsNot Nothing Then Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSaveAsProj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAsProj.Click
        Dim ProjName As String
        Dim ProjType As Integer '0私有方案,1公有方案
        Dim frmNewProjName As frmSaveAsProj
        frmNewProjName = New frmSaveAsProj
        ' The radio button is preset from the folder of the current selection: a private folder or
        ' private scheme preselects private, and anything else preselects shared.
        If Me.TreeView1.SelectedNode Is Me.TreeView1.Nodes(0) Or Me.TreeView1.SelectedNode.Parent Is Me.TreeView1.Nodes(0) Then
            frmNewProjName.RadioButton1.Checked = True
        Else
            frmNewProjName.RadioButton2.Checked = True
        End If
        If frmNewProjName.ShowDialog = Windows.Forms.DialogResult.OK Then
            ProjName = Trim(frmNewProjName.txtProjName.Text)
            ' RadioButton2 means shared (1); any other state gives private (0).
            ProjType = IIf(frmNewProjName.RadioButton2.Checked = True, 1, 0)
        End If
        frmNewProjName.Dispose()
        frmNewProjName = Nothing

        ' ProjName stays Nothing when the dialog is cancelled, and VB compares Nothing equal to
        ' "", so a cancel and a blank name both leave here.
        If ProjName = "" Then Exit Sub

        If ProjType = 0 Then '私有方案
            Dim CNNLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            If ModMain.EasyUser.GetLocalConfigConnection(CNNLocal) Then

                ' IsUnique is keyed on FPrintID with an extra filter on the name, so False means
                ' this print ID already has a scheme of that name. On overwrite the old rows are
                ' deleted and no node is added, because one is already listed.
                If ModMain.EasyUser.IsUnique(CNNLocal, "t_print_proj", "FPrintID", ModPrint.PrintID, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FProjName='" & SqlText(ProjName) & "'", "", Easy.Win.EasyUser.DBKeyDataType.String) = False Then
                    If MsgBox(ModMain.EasyUser.GetLanguageText("Print.frmProjMgr.Prompt1", "该打印方案名称已存在，是否覆盖？"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
                    ModPrint.DeleteProj(CNNLocal, ProjName)
                Else
                    Dim TvNode As TreeNode
                    TvNode = Me.TreeView1.Nodes(0).Nodes.Add(ProjName)
                    TvNode.ImageIndex = 5
                    TvNode.SelectedImageIndex = 5
                End If

                ' Runs for both a new scheme and an overwrite, after any delete.
                ModPrint.SaveProj(Me.C1Prev, CNNLocal, ProjName)
            End If
        Else  'ProjType=1 '共享方案
            ' Same flow as the private branch, but against the main connection.
            If ModMain.EasyUser.IsUnique(ModMain.CnnMain, "t_print_proj", "FPrintID", ModPrint.PrintID, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FProjName='" & SqlText(ProjName) & "'", "", Easy.Win.EasyUser.DBKeyDataType.String) = False Then
                If MsgBox(ModMain.EasyUser.GetLanguageText("Print.frmProjMgr.Prompt1", "该打印方案名称已存在，是否覆盖？"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
                ModPrint.DeleteProj(ModMain.CnnMain, ProjName)
            Else
                ' A node is added only when the shared folder has no children or is already
                ' loaded. While the placeholder is still first, the folder has not been expanded,
                ' and its later expand reads every row, including this new one. Adding a node now
                ' would then list the scheme twice.
                If Me.TreeView1.Nodes(1).GetNodeCount(False) = 0 Or (Me.TreeView1.Nodes(1).GetNodeCount(False) > 0 AndAlso Me.TreeView1.Nodes(1).Nodes.Item(0).Text <> "") Then '第一次建立，没有展开时，增加第一个有点麻烦，直接加节点不行，需要判断增加在""节点下面还是上面
                    Dim TvNode As TreeNode
                    TvNode = Me.TreeView1.Nodes(1).Nodes.Add(ProjName)
                    TvNode.ImageIndex = 5
                    TvNode.SelectedImageIndex = 5
                End If
            End If
            ModPrint.SaveProj(Me.C1Prev, ModMain.CnnMain, ProjName)
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        ' Overwrites the selected scheme with the current C1Prev settings. The default scheme in
        ' the private folder is skipped without a prompt, and root folders reach Exit Sub.
        If Me.TreeView1.SelectedNode.Parent Is Me.TreeView1.Nodes(0) Then
            If Me.TreeView1.SelectedNode.Text = "默认方案" Then Exit Sub
            If MsgBox(ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt17", "确定保存当前方案内容？"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
            Dim CNNLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            If ModMain.EasyUser.GetLocalConfigConnection(CNNLocal) Then
                ModPrint.SaveProj(Me.C1Prev, CNNLocal, Me.TreeView1.SelectedNode.Text)
            End If
            CNNLocal.Dispose()
            CNNLocal = Nothing

        ElseIf Me.TreeView1.SelectedNode.Parent Is Me.TreeView1.Nodes(1) Then
            If MsgBox(ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt17", "确定保存当前方案内容？"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
            ModPrint.SaveProj(Me.C1Prev, ModMain.CnnMain, Me.TreeView1.SelectedNode.Text)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdDeleteProj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteProj.Click
        ' Root folders cannot be deleted.
        If IsNothing(Me.TreeView1.SelectedNode.Parent) Then Exit Sub
        ' Confirmation comes before the default-name check, so deleting the default scheme first
        ' asks and then shows the warning.
        If MsgBox(ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt15", "确定删除选定方案：") & Me.TreeView1.SelectedNode.Text, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        ' This check is by text, so it stops deletion of a scheme with that name in either folder.
        If Me.TreeView1.SelectedNode.Text = "默认方案" Then
            MsgBox(ModMain.EasyUser.GetLanguageText("Print.frmProjMgr.Prompt2", "不能删除默认方案！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        ElseIf Me.TreeView1.SelectedNode.Parent Is Me.TreeView1.Nodes(0) Then
            Dim CNNLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            If ModMain.EasyUser.GetLocalConfigConnection(CNNLocal) Then
                ModPrint.DeleteProj(CNNLocal, Me.TreeView1.SelectedNode.Text)
                ' The node is removed only when the local connection was obtained and DeleteProj
                ' ran, so the tree matches the database.
                Me.TreeView1.SelectedNode.Remove()
            End If
            CNNLocal.Dispose()
            CNNLocal = Nothing

        ElseIf Me.TreeView1.SelectedNode.Parent Is Me.TreeView1.Nodes(1) Then
            ModPrint.DeleteProj(ModMain.CnnMain, Me.TreeView1.SelectedNode.Text)
            Me.TreeView1.SelectedNode.Remove()
            ' Mono selects no node when the removed scheme was the last one of the tree; the shared folder takes the selection then.
            If Me.TreeView1.SelectedNode Is Nothing Then Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(1)
        End If

    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        ' Double-clicking a root folder only toggles it. On a scheme node it acts like OK.
        If Me.TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub TreeView1_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        ' Only the shared folder is loaded lazily. The placeholder test makes the load happen
        ' once, because later expands find a real scheme as the first child.
        If e.Node Is Me.TreeView1.Nodes(1) Then
            If e.Node.Nodes(0).Text = "" Then
                ' The placeholder is removed before the query, so a failed load is not retried on
                ' a later expand.
                e.Node.Nodes.Remove(e.Node.Nodes(0))
                Dim dt As DataTable
                Dim dr As DataRow
                Dim TvNode As TreeNode
                ' Errors from here on are skipped, so a failing query or row leaves the shared
                ' folder holding only the nodes added so far.
                On Error Resume Next
                ' Unlike the private load, nothing is excluded here, so a shared scheme named like
                ' the default one is listed.
                dt = ModMain.CnnMain.GetDataTable("Select * from t_print_proj Where FPrintID='" & SqlText(ModPrint.PrintID) & "'")
                For Each dr In dt.Rows
                    TvNode = e.Node.Nodes.Add(dr("FProjName"))
                    TvNode.ImageIndex = 5
                    TvNode.SelectedImageIndex = 5
                Next
                dt = Nothing
            End If
        End If
    End Sub

    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' Right-click selects the node under the pointer so the context menu commands act on
            ' it; a blank area keeps the current selection.
            If Me.TreeView1.GetNodeAt(e.X, e.Y) IsNot Nothing Then Me.TreeView1.SelectedNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
        End If
    End Sub

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' MouseDown has already moved the selection, so the menu commands act on the node
            ' under the pointer.
            Me.C1ContextMenu1.ShowContextMenu(sender, New System.Drawing.Point(e.X, e.Y))
        End If
    End Sub

    Private Sub cmdEditProjName_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditProjName.Click
        Dim strNewProjName As String
        ' The current name is offered as the default answer. Trim, together with InputBox
        ' returning "" on cancel, makes a cancel or a blank entry exit below.
        strNewProjName = Trim(InputBox(ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxPrompt", "新方案名称："), ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.InputBoxTitle", "方案名称"), Me.TreeView1.SelectedNode.Text))
        If strNewProjName = "" Then Exit Sub
        ' A root folder matches neither branch, so renaming it does nothing.
        If Me.TreeView1.SelectedNode.Parent Is Me.TreeView1.Nodes(0) Then
            Dim CNNLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)

            If ModMain.EasyUser.GetLocalConfigConnection(CNNLocal) Then
                ' IsUnique gets Edit mode, the current node text, the print ID filter and the
                ' message text for a clash. The rename runs only when it returns True.
                If ModMain.EasyUser.IsUnique(CNNLocal, "t_print_proj", "FProjName", strNewProjName, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, Me.TreeView1.SelectedNode.Text, "FPrintID='" & SqlText(ModPrint.PrintID) & "'", ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt16", "该方案名称已存在！"), Easy.Win.EasyUser.DBKeyDataType.String) Then
                    ' All six tables are updated with the same print ID and old-name filter, so
                    ' every row belonging to the scheme carries the new name. For example,
                    ' renaming A to B in the private folder changes FProjName from A to B in
                    ' t_print_proj, t_print_option, t_print_item, t_print_grid,
                    ' t_print_gridcolInfo and t_print_printerlist for this print ID.
                    CNNLocal.Execute("Update t_print_proj set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                    CNNLocal.Execute("Update t_print_option set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                    CNNLocal.Execute("Update t_print_item set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                    CNNLocal.Execute("Update t_print_grid set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                    CNNLocal.Execute("Update t_print_gridcolInfo set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                    CNNLocal.Execute("Update t_print_printerlist set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                    ' Renamed only once the rows are, and after the updates, which use the node text as the old name.
                    Me.TreeView1.SelectedNode.Text = strNewProjName

                End If
            End If
        ElseIf Me.TreeView1.SelectedNode.Parent Is Me.TreeView1.Nodes(1) Then
            If ModMain.EasyUser.IsUnique(ModMain.CnnMain, "t_print_proj", "FProjName", strNewProjName, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, Me.TreeView1.SelectedNode.Text, "FPrintID='" & SqlText(ModPrint.PrintID) & "'", ModMain.EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt16", "该方案名称已存在！"), Easy.Win.EasyUser.DBKeyDataType.String) Then
                ' Same six updates as the private branch, run on the main connection.
                ModMain.CnnMain.Execute("Update t_print_proj set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                ModMain.CnnMain.Execute("Update t_print_option set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                ModMain.CnnMain.Execute("Update t_print_item set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                ModMain.CnnMain.Execute("Update t_print_grid set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                ModMain.CnnMain.Execute("Update t_print_gridcolInfo set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                ModMain.CnnMain.Execute("Update t_print_printerlist set FProjName='" & SqlText(strNewProjName) & "' Where FPrintID='" & SqlText(ModPrint.PrintID) & "' And FProjName='" & SqlText(Me.TreeView1.SelectedNode.Text) & "'")
                ' Renamed only once the rows are, and after the updates, which use the node text as the old name.
                Me.TreeView1.SelectedNode.Text = strNewProjName

            End If
        End If
    End Sub

End Class
