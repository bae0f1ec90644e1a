' Saves the current filter criteria as a named project and lists saved projects in a tree with two
' roots. The first root holds projects kept in a local SQLite configuration store, and the second
' holds projects kept in the main database. Saving builds a key from the query type, query id and
' optional attached filter id, checks the name under that key, and on overwrite clears the header,
' detail and sort-field rows before inserting a new header and calling SaveProject. The second
' root loads its children on first expand, and a child with empty text marks it as not yet loaded.
Imports System.Windows.Forms
Imports Easy.Win.EasyBase
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.MiriBex

Partial Friend Class FrmGetWhere
    Inherits Form

#Region "Functions"
    Private Sub cmdSaveAsProj_Click(sender As Object, e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAsProj.Click
        Dim ProjName As String
        Dim ProjType As Integer
        Dim oEdit As EasyGrid
        Dim TagID As String
        ' The selected tab's Tag is either the grid itself or a container whose Panel2.Tag holds
        ' the grid. FinishEditing commits the cell being edited before the criteria are saved.
        If TypeOf TabControlWhere.SelectedTab.Tag Is EasyGrid Then
            oEdit = CType(TabControlWhere.SelectedTab.Tag, EasyGrid)
        Else
            oEdit = CType(TabControlWhere.SelectedTab.Tag.Panel2.Tag, EasyGrid)
        End If
        oEdit.FinishEditing()

        Dim frmPro As New frmSaveAsProj
        ' The dialog defaults to local storage when the first root or one of its children is
        ' selected, and otherwise to the main database.
        If TreeView1.SelectedNode Is TreeView1.Nodes(0) OrElse _
            (TreeView1.SelectedNode IsNot Nothing AndAlso TreeView1.SelectedNode.Parent Is TreeView1.Nodes(0)) Then
            frmPro.RadioButton1.Checked = True
        Else
            frmPro.RadioButton2.Checked = True
        End If

        If frmPro.ShowDialog = Windows.Forms.DialogResult.OK Then
            ProjName = Trim(frmPro.txtProjName.Text)
            ' RadioButton2 gives type 1, the main database; otherwise the type is 0, local. On
            ' cancel ProjName stays Nothing, which VB treats as equal to "", so the next check
            ' exits.
            ProjType = CInt(IIf(frmPro.RadioButton2.Checked, 1, 0))
        End If
        frmPro.Dispose()
        frmPro = Nothing
        If ProjName = "" Then Exit Sub

        ' With QueryType 3, QueryID "17" and no attached filter, the key is "w-3-17"; with
        ' AttachFilterID "5" it is "w-3-17-5". The expand handler builds the same key, so the two
        ' must stay in step.
        TagID = "w-" & CInt(QueryType) & "-" & QueryID & IIf(AttachFilterID = "", "", "-" & AttachFilterID)

        If ProjType = 0 Then
            Dim oCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            ' If the local configuration connection cannot be opened, nothing is saved and no
            ' message is shown.
            If EasyUser.GetLocalConfigConnection(oCnn) Then
                ' A False result means the name already exists under this key. The user may
                ' cancel; otherwise rows in all three tables are deleted so SaveProject writes
                ' into empty tables, and no tree node is added because one already exists.
                If EasyUser.IsUnique(oCnn, "t_filterproj", "FProjName", ProjName, DBKeyAddOrEdit.Add, "", _
                    "FFilterID='" & TagID & "'", "", DBKeyDataType.String) = False Then
                    If MsgBox( _
                        EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt14", "该查询方案名称已存在，是否覆盖？"), _
                        MsgBoxStyle.Question + vbYesNo, _
                        EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then
                        Exit Sub
                    End If
                    oCnn.Execute("Delete from t_filterproj Where FFilterID='" & TagID & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
                    oCnn.Execute("Delete from t_filterprojDetail Where FFilterID='" & TagID & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
                    oCnn.Execute("Delete from t_filterprojSortFields Where FFilterID='" & TagID & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
                Else
                    Dim TmpNode As TreeNode
                    TmpNode = TreeView1.Nodes(0).Nodes.Add(ProjName, ProjName)
                    TmpNode.ImageIndex = 5
                    TmpNode.SelectedImageIndex = 5
                End If
                oCnn.Execute("Insert into t_filterproj(FFilterID,FProjName)" & _
                                   "values('" & TagID & "','" & EasyFC.SQLEncode(ProjName) & "')")
                SaveProject(oCnn, ProjName)
            End If
        Else
            If EasyUser.IsUnique(CnnMain, "t_filterproj", "FProjName", ProjName, DBKeyAddOrEdit.Add, "", _
                    "FFilterID='" & TagID & "'", "", DBKeyDataType.String) = False Then
                If MsgBox( _
                    EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt14", "该查询方案名称已存在，是否覆盖？"), _
                    MsgBoxStyle.Question + vbYesNo, _
                    EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
                CnnMain.Execute("Delete from t_filterproj Where FFilterID='" & TagID & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
                CnnMain.Execute("Delete from t_filterprojDetail Where FFilterID='" & TagID & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
                CnnMain.Execute("Delete from t_filterprojSortFields Where FFilterID='" & TagID & "' And FProjName='" & EasyFC.SQLEncode(ProjName) & "'")
            Else
                ' A node is added only when the branch is empty or already loaded. While the
                ' placeholder is still present, the first expand reloads every name from the
                ' database, so adding one here would show it twice.
                If TreeView1.Nodes(1).GetNodeCount(False) = 0 _
                    Or (TreeView1.Nodes(1).GetNodeCount(False) > 0 AndAlso TreeView1.Nodes(1).Nodes(0).Text <> "") Then
                    Dim TmpNode As TreeNode
                    TmpNode = TreeView1.Nodes(1).Nodes.Add(ProjName, ProjName)
                    TmpNode.ImageIndex = 5
                    TmpNode.SelectedImageIndex = 5
                End If
            End If

            CnnMain.Execute("Insert into t_filterproj(FFilterID,FProjName)" & _
                                   "values('" & TagID & "','" & EasyFC.SQLEncode(ProjName) & "')")
            SaveProject(CnnMain, ProjName)

        End If
    End Sub

    Private Sub TreeView1_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseDown
        If e.Button = MouseButtons.Right Then
            ' A right-click does not select a node by default, so the node is selected here to
            ' make the context menu act on it. Clicking empty space clears the selection.
            TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
        End If
    End Sub

    Private Sub TreeView1_MouseUp(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseUp
        If e.Button = MouseButtons.Right Then
            C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub TreeView1_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterExpand
        ' The placeholder is removed before querying, so the load runs once. Nodes(0) assumes the
        ' second root always has at least one child.
        If e.Node Is TreeView1.Nodes(1) AndAlso e.Node.Nodes(0).Text = "" Then
            Dim Rcd As DataRow
            Dim Tbl As DataTable
            Dim TmpNode As TreeNode
            e.Node.Nodes.Remove(e.Node.Nodes(0))
            Tbl = CnnMain.GetDataTable("Select FProjName from t_filterproj Where FFilterID='w-" & CInt(QueryType) & "-" & QueryID & IIf(AttachFilterID = "", "", "-" & AttachFilterID) & "'")
            For Each Rcd In Tbl.Rows
                TmpNode = e.Node.Nodes.Add(CStr(Rcd("FProjName")), CStr(Rcd("FProjName")))
                TmpNode.ImageIndex = 5
                TmpNode.SelectedImageIndex = 5
            Next
            Tbl = Nothing
        End If
    End Sub

#End Region

End Class
