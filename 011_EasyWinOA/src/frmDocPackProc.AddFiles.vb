' Adds picture and other files to a document pack, keeps the grid's row order and the folder
' tree's parent links in step with t_OA_Files, and opens the chosen file with the approval panel
' beside it. The add handlers insert a grid row and a table record inside one transaction on the
' shared Cnn, either keeping the bytes in the record or uploading them to the server store, and
' then call GridFiles_MouseDown to open the new file. Every statement gets its parameters through
' AddTextParameter, which fills Cnn.Command.Parameters, and each caller clears that collection
' after executing so the next statement starts empty. Each grid row's Tag holds the opened viewer,
' a Form or a Process, which GridFiles_MouseDown reuses or reopens and DocCheckPnl1_Active brings
' back. The tree drag handlers share LastDragToNode and treat the tree's SelectedNode as the
' dragged item.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports System.IO
Imports Easy.Win.DB
Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

#If False Then ' SetWindowPos is declared once, in frmDocPackProc.vb
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, _
ByVal hWndInsertAfter As Integer, _
ByVal x As Integer, ByVal y As Integer, ByVal cx _
As Integer, ByVal cy As _
Integer, ByVal wFlags As Integer) As Integer
#End If

    ''' <summary>
    ''' GridFiles.Tag stays "loading" from before the row is added until the Finally, whatever the
    ''' outcome. If the file read, the insert or the upload fails, the new row is deleted again, and
    ''' the file is opened only on success.
    ''' </summary>
    Private Sub cmdAddPicFile_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddPicFile.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "图片文件（*.bmp;*.jpg;*.gif;*.ico）|*.bmp;*.jpg;*.gif;*.ico|所有文件（*.*）|*.*"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            GridFiles.Tag = "loading"
            Dim gr As EasyGrid.RowCollection.Row = GridFiles.Rows.Add
            ' A new GUID names the record and, with server storage, the uploaded file: photo.jpg
            ' is stored at StorePath/<guid>.jpg.
            Dim fid As String = Guid.NewGuid.ToString()
            gr("FFileID") = fid
            gr("FStateDesc") = "可审批"
            Dim fn As String = IO.Path.GetFileName(dlg.FileName)
            Dim fe As String = IO.Path.GetExtension(dlg.FileName)
            gr("FFileDesc") = fn
            ' The column list is left open; each store branch closes it, adding FFileContent and
            ' FFileLength only when the bytes are kept in the record.
            Const InsertHeadSQL As String = "Insert Into t_OA_Files(FDocPackID,FFileID,FFileDesc,FFileName,FFileExtension,FFileType,FCheckState,FIntoFolder,FCreatorName,FCreatorID,FIndex,FViewableUsers,FEditableUsers,FDelableUsers"
            ' FIndex comes from the new grid row, and all three user-list columns get "Level:"
            ' followed by FreeFileShareLevel, so a level of 2 writes Level:2 in each.
            Dim sql$ = "Values(@DocPackID,'" & fid & "',@FileName,@FileName,@FileExtension,'image','',0,@CreatorName,@CreatorID," & gr("FIndex") & ",'Level:" & FreeFileShareLevel & "','Level:" & FreeFileShareLevel & "','Level:" & FreeFileShareLevel & "'"
            Cnn.BeginTrans()
            Try
                ' These parameters stay on the shared Cnn.Command until the Execute below reads
                ' them; both branches and the Catch clear them.
                AddTextParameter("@DocPackID", DocPackID)
                AddTextParameter("@FileName", fn)
                AddTextParameter("@FileExtension", fe)
                AddTextParameter("@CreatorName", EasyUser.GetLoginUserRealName())
                AddTextParameter("@CreatorID", "G" & GroupID & "U" & UserID)
                If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                    Dim p As Object = Cnn.NewParameter("@FileContent", SqlDbType.Image)
                    p.Value = IO.File.ReadAllBytes(dlg.FileName)
                    ' FFileLength is the length of the byte array just read, so a 2048-byte image
                    ' stores 2048.
                    sql = InsertHeadSQL & ",FFileContent,FFileLength)" & sql & ",@FileContent," & p.Value.Length & ")"
                    Cnn.Command.Parameters.Add(p)
                    Cnn.Execute(sql)
                    Cnn.Command.Parameters.Clear()
                Else
                    sql = InsertHeadSQL & ")" & sql & ")"
                    Cnn.Execute(sql)
                    Cnn.Command.Parameters.Clear()
                    ' The upload runs after the insert but before the commit, so a failed upload
                    ' reaches the Catch and the record is rolled back.
                    EasyFC.UploadServerFile(Cnn, dlg.FileName, OA_DocPack_File_StorePath & "/" & fid & fe)
                End If
                Cnn.CommitTrans()
            Catch ex As System.Exception
                Cnn.Command.Parameters.Clear()
                Cnn.RollbackTrans()
                GridFiles.Rows.Delete(gr.Index)
                MsgBox("添加文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            Finally
                GridFiles.Tag = ""
            End Try
            ' Reached only on success, because the Catch exits; opens the new row's file and sets
            ' up the approval panel.
            GridFiles_MouseDown(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as cmdAddPicFile_Click for any file type, with FFileType 'file'; here the grid Tag
    ''' is reset after the Try rather than in a Finally.
    ''' </summary>
    Private Sub cmdAddOLEFile_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddOLEFile.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "所有文件（*.*）|*.*"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            GridFiles.Tag = "loading"
            Dim gr As EasyGrid.RowCollection.Row = GridFiles.Rows.Add
            Dim fid As String = Guid.NewGuid.ToString()
            gr("FFileID") = fid
            gr("FStateDesc") = "可审批"
            Dim fn As String = IO.Path.GetFileName(dlg.FileName)
            Dim fe As String = IO.Path.GetExtension(dlg.FileName)
            gr("FFileDesc") = fn
            Const InsertHeadSQL As String = "Insert Into t_OA_Files(FDocPackID,FFileID,FFileDesc,FFileName,FFileExtension,FFileType,FCheckState,FIntoFolder,FCreatorName,FCreatorID,FIndex,FViewableUsers,FEditableUsers,FDelableUsers"
            Dim sql$ = "Values(@DocPackID,'" & fid & "',@FileName,@FileName,@FileExtension,'file','',0,@CreatorName,@CreatorID," & gr("FIndex") & ",'Level:" & FreeFileShareLevel & "','Level:" & FreeFileShareLevel & "','Level:" & FreeFileShareLevel & "'"
            Cnn.BeginTrans()
            Try
                AddTextParameter("@DocPackID", DocPackID)
                AddTextParameter("@FileName", fn)
                AddTextParameter("@FileExtension", fe)
                AddTextParameter("@CreatorName", EasyUser.GetLoginUserRealName())
                AddTextParameter("@CreatorID", "G" & GroupID & "U" & UserID)
                If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                    Dim p As Object = Cnn.NewParameter("@FileContent", SqlDbType.Image)
                    p.Value = IO.File.ReadAllBytes(dlg.FileName)
                    sql = InsertHeadSQL & ",FFileContent,FFileLength)" & sql & ",@FileContent," & p.Value.Length & ")"
                    Cnn.Command.Parameters.Add(p)
                    Cnn.Execute(sql)
                    Cnn.Command.Parameters.Clear()
                Else
                    sql = InsertHeadSQL & ")" & sql & ")"
                    Cnn.Execute(sql)
                    Cnn.Command.Parameters.Clear()
                    EasyFC.UploadServerFile(Cnn, dlg.FileName, OA_DocPack_File_StorePath & "/" & fid & fe)
                End If
                ' Here the open call sits inside the Try and the transaction, so a failure while
                ' opening also runs the Catch block and rolls back the new record.
                GridFiles_MouseDown(sender, Nothing)
                Cnn.CommitTrans()
            Catch ex As System.Exception
                Cnn.Command.Parameters.Clear()
                Cnn.RollbackTrans()
                GridFiles.Rows.Delete(gr.Index)
                MsgBox("添加文件错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            End Try
            GridFiles.Tag = ""
        End If
    End Sub

    Private Sub GridFiles_AfterDragRow(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles GridFiles.AfterDragRow
        Dim i As Integer
        For i = 0 To GridFiles.Rows.Count - 1
            AddTextParameter("@FileID", Convert.ToString(GridFiles.Item(i, "FFileID")))
            Try
                Cnn.Execute("update t_OA_Files set FIndex=" & GridFiles.Item(i, "FIndex") & " Where FFileID=@FileID")
            Finally
                Cnn.Command.Parameters.Clear()
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string so the parameter always carries a value. The parameter is
    ''' appended to Cnn.Command.Parameters, which the caller must clear after executing.
    ''' </summary>
    Private Sub AddTextParameter(ByVal name As String, ByVal value As String)
        Dim p As Object = Cnn.NewParameter(name, SqlDbType.NVarChar)
        p.Value = If(value, String.Empty)
        Cnn.Command.Parameters.Add(p)
    End Sub
    ''' <summary>
    ''' Also called directly with a Nothing argument. The row Tag caches what OpenFile returned:
    ''' Nothing means not yet opened, a visible Form is moved over PnlWorkArea and activated, a
    ''' hidden Form is reopened, and any other Tag is taken as a Process that is reopened if it has
    ''' exited or else has its main window moved over the work area.
    ''' </summary>
    Private Sub GridFiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridFiles.MouseDown
        GridFiles.Row = GridFiles.MouseRow
        ' When MouseRow is negative nothing below runs, so the approval panel keeps its previous
        ' state.
        If GridFiles.Row < 0 Then Exit Sub
        If GridFiles.Rows(GridFiles.Row).Tag Is Nothing Then
            GridFiles.Rows(GridFiles.Row).Tag = OpenFile(GridFiles.Item(GridFiles.Row, "FFileID"))
        ElseIf TypeOf (GridFiles.Rows(GridFiles.Row).Tag) Is System.Windows.Forms.Form Then
            If GridFiles.Rows(GridFiles.Row).Tag.Visible Then
                ' PnlWorkArea's bounds are relative to pnlRight, so they are converted to screen
                ' coordinates before the separate window is placed.
                Dim r As Rectangle = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                With GridFiles.Rows(GridFiles.Row).Tag
                    .Top = r.Top
                    .Left = r.Left
                    .Width = r.Width
                    .Height = r.Height
                    .Activate()
                End With
            Else
                GridFiles.Rows(GridFiles.Row).Tag = OpenFile(GridFiles.Item(GridFiles.Row, "FFileID"))
            End If
        Else
            If CType(GridFiles.Rows(GridFiles.Row).Tag, Process).HasExited Then
                GridFiles.Rows(GridFiles.Row).Tag = OpenFile(GridFiles.Item(GridFiles.Row, "FFileID"))
            Else
                Dim r As Rectangle = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                SetWindowPos(CType(GridFiles.Rows(GridFiles.Row).Tag, Process).MainWindowHandle, 0, r.X, r.Y, r.Width, r.Height, 64)
            End If
        End If
        ' The current user's code has the same form as FCreatorID, e.g. GroupID 3 and UserID 15
        ' give G3U15. The matching checker gets the panel with Init(False), an empty or NotExamine
        ' state hides it, and any other state shows it with Init(True), plus a notice while the
        ' state is Examing.
        If GridFiles.Item(Nothing, "FCheckerID") = "G" & GroupID & "U" & UserID Then
            DocCheckPnl1.Visible = True
            ' The panel keeps the row's viewer so DocCheckPnl1_Active can bring it back later.
            DocCheckPnl1.Tag = GridFiles.Rows(GridFiles.Row).Tag
            DocCheckPnl1.FileID = GridFiles.Item(GridFiles.Row, "FFileID")
            DocCheckPnl1.DocInfoID = GridFiles.Item(GridFiles.Row, "FDocInfoID")
            DocCheckPnl1.Init(False)
            Splitter2.Visible = True
        ElseIf GridFiles.Item(Nothing, "FCheckState") = "" Or GridFiles.Item(Nothing, "FCheckState") = "NotExamine" Then
            Splitter2.Visible = False
            DocCheckPnl1.Visible = False
        Else
            DocCheckPnl1.Visible = True
            DocCheckPnl1.Tag = GridFiles.Rows(GridFiles.Row).Tag
            DocCheckPnl1.FileID = GridFiles.Item(GridFiles.Row, "FFileID")
            DocCheckPnl1.DocInfoID = GridFiles.Item(GridFiles.Row, "FDocInfoID")
            DocCheckPnl1.Init(True)
            Splitter2.Visible = True
            If GridFiles.Item(Nothing, "FCheckState") = "Examing" Then
                MsgBox("当前文书正在被审批，您不能保存修改！", MsgBoxStyle.Information, "提示")
            End If
        End If
    End Sub

    Private Sub cmdAddFileMenu_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddFileMenu.Click
        ' Places the menu under the clicked toolbar link: at the link's left edge and its top plus
        ' the toolbar height, converted to screen coordinates.
        cmdAddFileMenu.ShowContextMenu(Nothing, C1ToolBar2.PointToScreen(New System.Drawing.Point(e.CallerLink.Bounds.Left, e.CallerLink.Bounds.Top + C1ToolBar2.Height)))
    End Sub

    ''' <summary>
    ''' With no selected node every node command is off; otherwise folder commands need a Folder
    ''' node, file commands need a File node, and all of them need the form not to be read-only.
    ''' Adding a root folder depends only on isReadOnly.
    ''' </summary>
    Private Sub C1ContextMenuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1ContextMenuFile.Popup
        If tvwFiles.SelectedNode Is Nothing Then
            cmdRename.Enabled = False
            cmdNewChildFolder.Enabled = False
            cmdDelEmptyFolder.Enabled = False
            cmdRemoveFile.Enabled = False
            cmdSaveAs.Enabled = False
            cmdPowerSet.Enabled = False
        Else
            cmdRename.Enabled = Not isReadOnly
            cmdNewChildFolder.Enabled = tvwFiles.SelectedNode.ImageKey = "Folder" AndAlso Not isReadOnly
            cmdDelEmptyFolder.Enabled = tvwFiles.SelectedNode.ImageKey = "Folder" AndAlso Not isReadOnly
            cmdRemoveFile.Enabled = tvwFiles.SelectedNode.ImageKey = "File" AndAlso Not isReadOnly
            cmdSaveAs.Enabled = tvwFiles.SelectedNode.ImageKey = "File" AndAlso Not isReadOnly
            cmdPowerSet.Enabled = tvwFiles.SelectedNode.ImageKey = "File" AndAlso Not isReadOnly
        End If
        cmdAddRootFolder.Enabled = Not isReadOnly
    End Sub

    ''' <summary>
    ''' Moves the dragged node by adding a clone, with its child nodes, at the drop target and then
    ''' removing the original. A drop on empty space makes it a root node with an empty FParentID;
    ''' otherwise FParentID becomes the target's Name. Only the moved node's record changes, since
    ''' its children still refer to its unchanged Name.
    ''' </summary>
    Private Sub tvwFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFiles.DragDrop
        If LastDragToNode IsNot Nothing Then
            ' Clears the highlight that DragOver put on the last target.
            LastDragToNode.BackColor = Color.White
            LastDragToNode.ForeColor = Color.Black
        End If
        If tvwFiles.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim fNode As TreeNode = tvwFiles.GetNodeAt(tvwFiles.PointToClient(New Point(e.X, e.Y)))
        Dim tNode As TreeNode = tvwFiles.SelectedNode.Clone
        If fNode Is Nothing Then
            tvwFiles.Nodes.Add(tNode)
            AddTextParameter("@FileID", tNode.Name)
            Try
                Cnn.Execute("Update t_OA_Files set FParentID='' Where FFileID=@FileID")
            Finally
                Cnn.Command.Parameters.Clear()
            End Try
        Else
            fNode.Expand()
            fNode.Nodes.Add(tNode)
            AddTextParameter("@ParentID", fNode.Name)
            AddTextParameter("@FileID", tNode.Name)
            Try
                Cnn.Execute("Update t_OA_Files set FParentID=@ParentID Where FFileID=@FileID")
            Finally
                Cnn.Command.Parameters.Clear()
            End Try
        End If
        tvwFiles.SelectedNode.Remove()
    End Sub

    ''' <summary>
    ''' A move is allowed onto empty space, or onto a node that is not the dragged node, not a File
    ''' and not below the dragged node; the ancestor walk keeps a folder from being dropped into its
    ''' own subtree. An allowed target is highlighted and kept in LastDragToNode so the next
    ''' DragOver or the drop can clear it.
    ''' </summary>
    Private Sub tvwFiles_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFiles.DragOver
        If LastDragToNode IsNot Nothing Then
            LastDragToNode.BackColor = Color.White
            LastDragToNode.ForeColor = Color.Black
        End If
        Dim FromNode As TreeNode = sender.GetNodeAt(sender.PointToClient(New Point(e.X, e.Y)))
        If FromNode Is Nothing Then
            e.Effect = DragDropEffects.Move
        ElseIf FromNode Is sender.SelectedNode OrElse FromNode.ImageKey = "File" Then
            e.Effect = DragDropEffects.None
        Else
            Dim aParent As TreeNode = FromNode.Parent
            While aParent IsNot Nothing
                If aParent Is tvwFiles.SelectedNode Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                aParent = aParent.Parent
            End While
            e.Effect = DragDropEffects.Move
            FromNode.BackColor = Color.Blue
            FromNode.ForeColor = Color.White
            LastDragToNode = FromNode
        End If
    End Sub

    Private Sub tvwFiles_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwFiles.ItemDrag
        ' The node under the pointer is selected first because DragOver and DragDrop take
        ' tvwFiles.SelectedNode as the dragged node.
        Dim tNode As TreeNode = sender.GetNodeAt(sender.PointToClient(Control.MousePosition))
        If tvwFiles.SelectedNode IsNot tNode Then
            tvwFiles.SelectedNode = tNode
        End If
        If tvwFiles.SelectedNode IsNot Nothing Then
            tvwFiles.DoDragDrop(tvwFiles.SelectedNode, DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' Runs only while the panel holds a viewer. Unless that viewer is a MiriBex.BillManagerForm,
    ''' GridFiles_MouseDown is run again to reposition or reopen the file, and this form is then
    ''' activated.
    ''' </summary>
    Private Sub DocCheckPnl1_Active(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocCheckPnl1.Active
        If Not DocCheckPnl1.Tag Is Nothing Then
            If TypeOf (DocCheckPnl1.Tag) Is MiriBex.BillManagerForm Then
            Else
                GridFiles_MouseDown(GridFiles, Nothing)
            End If
            Activate()
        End If
    End Sub
End Class
