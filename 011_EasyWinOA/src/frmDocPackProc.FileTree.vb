Imports Easy.Win.EasyUser

Partial Friend Class frmDocPackProc
    Inherits System.Windows.Forms.Form

    Private Sub cmdSetIntoPack_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetIntoPack.Click
        Dim Node As TreeNode
        Dim Nodes As TreeNodeCollection
        Dim ParentNodeID As String

        If GridFiles.Rows.Count > 0 Then
            If GridFiles.Item(Nothing, "FCheckState") = "Examing" Then
                MsgBox("当前文书正在被审批，您不能操作！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            ' Selecting a file node, or nothing, places the new node at the tree root with an
            ' empty parent ID. This matches root folders, which cmdAddRootFolder stores with
            ' FParentID ''. Otherwise the selected folder becomes the parent.
            If tvwFiles.SelectedNode Is Nothing OrElse tvwFiles.SelectedNode.ImageKey = "File" Then
                Nodes = tvwFiles.Nodes
                ParentNodeID = ""
            Else
                ' A folder whose first child has an empty Name still holds the lazy-load
                ' placeholder. Expanding it first makes tvwFiles_AfterExpand load its children
                ' now. Otherwise, a later expand would reload from the database, which by then
                ' includes this file, and add it next to the node added here.
                If tvwFiles.SelectedNode.FirstNode IsNot Nothing AndAlso tvwFiles.SelectedNode.FirstNode.Name = "" Then tvwFiles.SelectedNode.Expand()
                Nodes = tvwFiles.SelectedNode.Nodes
                ParentNodeID = tvwFiles.SelectedNode.Name
            End If
            ' The node key is FFileID. The text is the description followed by the creator name in
            ' parentheses, so "Report" by creator "X" shows as "Report (X)". The "File" image key
            ' is what the other handlers test to tell files from folders.
            Node = Nodes.Add(GridFiles.Item(Nothing, "FFileID"), GridFiles.Item(Nothing, "FFileDesc") & " (" & Cnn.GetSingleValue("Select FCreatorName from t_OA_Files Where FFileID='" & GridFiles.Item(Nothing, "FFileID") & "'") & ")", "File", "File")
            ' The grid row's Tag may already hold an open viewer form or process. Moving it onto
            ' the node lets a double-click reuse that viewer instead of opening a new one.
            Node.Tag = GridFiles.Rows(GridFiles.Row).Tag
            ' FIntoFolder=1 with FNodeType=0 records the file as placed in the pack tree under
            ' ParentNodeID. cmdRemoveFile_Click sets FIntoFolder back to 0.
            Cnn.Execute("Update t_OA_Files set FIntoFolder=1,FNodeType=0,FParentID='" & ParentNodeID & "' Where FFileID='" & GridFiles.Item(Nothing, "FFileID") & "'")
            GridFiles.Rows.Delete()
        End If
    End Sub

    Private Sub tvwFiles_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFiles.AfterExpand
        ' Only a node whose first child has an empty Name, the unloaded placeholder, triggers
        ' loading. Nodes that are already loaded have named children and return here, so their
        ' children are never added twice.
        If e.Node.FirstNode.Name <> "" Then Exit Sub
        e.Node.FirstNode.Remove()
        LoadTvwFiles(e.Node.Nodes, e.Node.Name)
    End Sub

    Private Sub tvwFiles_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFiles.MouseUp
        Dim Node As TreeNode
        ' A right-click first selects the node under the cursor, because every context-menu
        ' command acts on tvwFiles.SelectedNode. A click on empty space keeps the previous
        ' selection.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Node = tvwFiles.GetNodeAt(e.X, e.Y)
            If Node IsNot Nothing Then
                tvwFiles.SelectedNode = Node
            End If
            C1ContextMenuFile.ShowContextMenu(sender, e.Location)
        End If
    End Sub

    Private Sub tvwFiles_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwFiles.NodeMouseDoubleClick
        Dim ScreenBound As Rectangle
        ' Tag holds whatever OpenFile last returned. For external programs it is a Process; for
        ' frmPicShow and frmOLEWord it is the form; before the first open it is Nothing. A live
        ' viewer is moved back over the work area and brought forward. An exited process or a form
        ' that is no longer visible is replaced by reopening the file.
        If e.Node.ImageKey = "File" Then
            If e.Node.Tag Is Nothing Then
                e.Node.Tag = OpenFile(e.Node.Name)
            Else
                If TypeOf e.Node.Tag Is Process Then
                    If DirectCast(e.Node.Tag, Process).HasExited Then
                        e.Node.Tag = OpenFile(e.Node.Name)
                    Else
                        ' PnlWorkArea.Bounds is relative to pnlRight. Converting it through
                        ' pnlRight gives screen coordinates, so the external window covers exactly
                        ' the work-area panel.
                        ScreenBound = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                        SetWindowPos(DirectCast(e.Node.Tag, Process).MainWindowHandle, 0, ScreenBound.X, ScreenBound.Y, ScreenBound.Width, ScreenBound.Height, &H40)
                        BringWindowToTop(DirectCast(e.Node.Tag, Process).MainWindowHandle)
                    End If
                Else
                    ' Tag is used late-bound here, so its Visible, Top, Left, Width, Height and
                    ' Activate resolve at run time on the viewer form. A form the user has closed
                    ' or hidden reports Visible False and is reopened.
                    If e.Node.Tag.Visible Then
                        ScreenBound = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                        e.Node.Tag.Top = ScreenBound.Top
                        e.Node.Tag.Left = ScreenBound.Left
                        e.Node.Tag.Width = ScreenBound.Width
                        e.Node.Tag.Height = ScreenBound.Height
                        e.Node.Tag.Activate()
                    Else
                        e.Node.Tag = OpenFile(e.Node.Name)
                    End If
                End If
            End If
            ' When approval records exist for the file, the check panel is shown. It is bound to
            ' the same viewer object and file ID, and DocInfoID is cleared before Init(True) runs.
            ' Otherwise the panel and its splitter are hidden, so a panel left from an earlier
            ' file does not remain.
            If Cnn.GetSingleValue("Select count(*) from t_OA_FileExamines Where FFileID='" & e.Node.Name & "'") > 0 Then
                DocCheckPnl1.Visible = True
                DocCheckPnl1.Tag = e.Node.Tag
                DocCheckPnl1.FileID = e.Node.Name
                DocCheckPnl1.DocInfoID = ""
                DocCheckPnl1.Init(True)
                Me.Splitter2.Visible = True
            Else
                Me.Splitter2.Visible = False
                DocCheckPnl1.Visible = False
            End If
        End If
    End Sub

    Friend Function OpenFile(ByVal FileID As String) As Object
        ' Reads the file's row and picks a viewer, first by FFileType and then by extension.
        ' Content comes from the FFileContent column when the store type is Binary. Otherwise it
        ' comes from the server path StorePath & "/" & FFileID & FFileExtension. The result is the
        ' viewer form or started Process, which the caller keeps in the node's Tag. It is Nothing
        ' when the type matches no case or no process is returned.
        Dim File As DataRow = Cnn.GetSingleRow("Select * from t_OA_Files Where FFileID='" & FileID & "'")
        Dim myBytes() As Byte
        Dim FilePath As String
        Dim ScreenBound As Rectangle
        Dim PicShow As frmPicShow
        Dim MemStream As IO.MemoryStream
        Dim OLEWord As frmOLEWord
        Dim Proc As Process
        ' "image" and "doc" open their viewers directly. "file" chooses by extension. Any other
        ' FFileType value falls through to the final Return Nothing.
        Select Case File("FFileType")
            Case "image"
                PicShow = New frmPicShow
                With PicShow
                    .Text = File("FFileDesc")
                    If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                        ' The picture is decoded from the stored bytes. Only the reference to the
                        ' MemoryStream is cleared; the stream is not closed, which
                        ' Image.FromStream needs for as long as the image is in use.
                        MemStream = New IO.MemoryStream(CType(File("FFileContent"), Byte()))
                        .PictureBox1.Image = System.Drawing.Image.FromStream(MemStream)
                        MemStream = Nothing
                    Else
                        ' In server storage the picture box loads from a location built from the
                        ' EasyFC.ImageLoadServer prefix, the store path and the file name. For ID
                        ' "{A}" and extension ".jpg" the location ends in "/{A}.jpg".
                        .PictureBox1.ImageLocation = EasyFC.ImageLoadServer(Cnn) & OA_DocPack_File_StorePath & "/" & File("FFileID") & File("FFileExtension")
                    End If
                    ' Every viewer is sized to the work-area rectangle in screen coordinates, so
                    ' it appears to sit inside this form. Show(Me) makes it an owned window that
                    ' stays above this form.
                    ScreenBound = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                    .Top = ScreenBound.Top
                    .Left = ScreenBound.Left
                    .Width = ScreenBound.Width
                    .Height = ScreenBound.Height
                    .Activate()
                    .Show(Me)
                    Return PicShow
                End With
            Case "doc"
                OLEWord = New frmOLEWord
                With OLEWord
                    .FileID = FileID
                    If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                        .FileContent = File("FFileContent")
                    Else
                        .FileContent = EasyFC.GetServerFileBytes(Cnn, OA_DocPack_File_StorePath & "/" & File("FFileID") & File("FFileExtension"))
                    End If
                    .FileDesc = File("FFileDesc")
                    .FileExtension = File("FFileExtension")
                    ScreenBound = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                    .Top = ScreenBound.Top
                    .Left = ScreenBound.Left
                    .Width = ScreenBound.Width
                    .Height = ScreenBound.Height
                    .Activate()
                    .Show(Me)
                    Return OLEWord
                End With
            Case "file"
                ' The extension is compared in lower case, so ".JPG" also opens in the picture
                ' viewer. Only .jpg and .bmp go there. The six Office extensions go to frmOLEWord,
                ' and anything else is handed to its associated program.
                Select Case LCase(File("FFileExtension"))
                    Case ".jpg", ".bmp"
                        PicShow = New frmPicShow
                        With PicShow
                            .Text = File("FFileDesc")
                            If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                                MemStream = New IO.MemoryStream(CType(File("FFileContent"), Byte()))
                                .PictureBox1.Image = System.Drawing.Image.FromStream(MemStream)
                                MemStream = Nothing
                            Else
                                .PictureBox1.ImageLocation = EasyFC.ImageLoadServer(Cnn) & OA_DocPack_File_StorePath & "/" & File("FFileID") & File("FFileExtension")
                            End If
                            ScreenBound = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                            .Top = ScreenBound.Top
                            .Left = ScreenBound.Left
                            .Width = ScreenBound.Width
                            .Height = ScreenBound.Height
                            .Activate()
                            .Show(Me)
                            Return PicShow
                        End With
                    Case ".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx"
                        OLEWord = New frmOLEWord
                        With OLEWord
                            .FileID = FileID
                            If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                                .FileContent = File("FFileContent")
                            Else
                                .FileContent = EasyFC.GetServerFileBytes(Cnn, OA_DocPack_File_StorePath & "/" & File("FFileID") & File("FFileExtension"))
                            End If
                            .FileDesc = File("FFileDesc")
                            .FileExtension = File("FFileExtension")
                            ScreenBound = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                            .Top = ScreenBound.Top
                            .Left = ScreenBound.Left
                            .Width = ScreenBound.Width
                            .Height = ScreenBound.Height
                            .Activate()
                            .Show(Me)
                            Return OLEWord
                        End With
                    Case Else
                        ' The temporary copy goes to the Internet cache folder under the file's
                        ' description plus extension. The name passes through GetFilePathInFolder,
                        ' which drops any directory part. WriteAllBytes replaces an existing file
                        ' with the same name.
                        FilePath = GetFilePathInFolder(Environment.GetFolderPath(Environment.SpecialFolder.InternetCache), File("FFileDesc") & File("FFileExtension"))
                        If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                            myBytes = File("FFileContent")
                        Else
                            myBytes = EasyFC.GetServerFileBytes(Cnn, OA_DocPack_File_StorePath & "/" & File("FFileID") & File("FFileExtension"))
                        End If
                        System.IO.File.WriteAllBytes(FilePath, myBytes)
                        ' Process.Start opens the file through its shell association. When no new
                        ' process is returned, Nothing goes back to the caller, so the next
                        ' double-click opens the file again rather than reusing a stale Tag.
                        Proc = Process.Start(FilePath)
                        If Proc Is Nothing Then Return Nothing
                        With Proc
                            ' WaitForInputIdle waits until the started program is ready for input.
                            ' Its main window handle can then be positioned over the work area.
                            .WaitForInputIdle()
                            ScreenBound = pnlRight.RectangleToScreen(PnlWorkArea.Bounds)
                            SetWindowPos(.MainWindowHandle, 0, ScreenBound.X, ScreenBound.Y, ScreenBound.Width, ScreenBound.Height, &H40)
                            BringWindowToTop(.MainWindowHandle.ToInt32)
                            Return Proc
                        End With
                End Select
        End Select
        Return Nothing
    End Function

    Private Function GetFilePathInFolder(ByVal BaseDir As String, ByVal FileName As String) As String
        ' The base directory is made absolute and ends with exactly one separator. Only the last
        ' name part of FileName is kept. The result must lie inside the base and be longer than
        ' it. With base "C:\Cache" and name "..\a.txt" the result is "C:\Cache\a.txt". An empty
        ' name resolves to the base itself, and ".." resolves outside it; both throw.
        Dim FullBase As String = IO.Path.GetFullPath(BaseDir).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim FullPath As String = IO.Path.GetFullPath(IO.Path.Combine(FullBase, IO.Path.GetFileName(FileName)))
        If Not FullPath.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase) OrElse FullPath.Length <= FullBase.Length Then
            Throw New UnauthorizedAccessException("Invalid file name: " & FileName)
        End If
        Return FullPath
    End Function

    Private Sub cmdRename_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRename.Click
        ' File nodes need edit rights, checked by CheckPower with the creator and FEditableUsers,
        ' where null becomes ''. Folder nodes skip the check. The input box opens just below the
        ' node, and an empty answer, which Cancel also returns, changes nothing.
        Dim FileInfo As DataRow = Cnn.GetSingleRow("Select FCreatorID,FCreatorName,FFileDesc,IsNull(FEditableUsers,'') as FEditableUsers from t_OA_Files Where FFileID='" & tvwFiles.SelectedNode.Name & "'")
        Dim NewName As String
        Dim ScreenBound As Rectangle
        If tvwFiles.SelectedNode.ImageKey = "File" AndAlso Not CheckPower(FileInfo("FCreatorID"), FileInfo("FEditableUsers")) Then
            MsgBox("对不起你没有此公文的修改权！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        NewName = FileInfo("FFileDesc")
        ScreenBound = tvwFiles.RectangleToScreen(tvwFiles.SelectedNode.Bounds)
        NewName = InputBox("名称：", "重命名", NewName, ScreenBound.Left, ScreenBound.Bottom)
        If NewName <> "" Then
            Cnn.Execute("Update t_OA_Files set FFileDesc='" & EasyFC.SQLEncode(NewName) & "' Where FFileID='" & tvwFiles.SelectedNode.Name & "'")
            If tvwFiles.SelectedNode.ImageKey = "File" Then
                ' File nodes keep the " (creator)" suffix that cmdSetIntoPack_Click gives them.
                ' Folder nodes show the bare name.
                tvwFiles.SelectedNode.Text = NewName & " (" & FileInfo("FCreatorName") & ")"
            Else
                tvwFiles.SelectedNode.Text = NewName
            End If
        End If
    End Sub

    Private Sub cmdAddRootFolder_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddRootFolder.Click
        ' New folder IDs are upper-case GUIDs in braces. The same ID is both the FFileID row key
        ' and the tree node key, so later commands find the row from SelectedNode.Name.
        Dim NewID As String = "{" & Guid.NewGuid.ToString.ToUpper & "}"
        ' FParentID '' makes the folder a root entry, and FNodeType 1 marks the row as a folder
        ' rather than a file.
        Cnn.Execute("Insert Into t_OA_Files(FDocPackID,FFileID,FParentID,FFileDesc,FNodeType)Values('" & DocPackID & "','" & NewID & "','','新根文件夹',1)")
        tvwFiles.Nodes.Add(NewID, "新根文件夹", "Folder", "Folder").BeginEdit()
    End Sub

    Private Sub cmdNewChildFolder_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNewChildFolder.Click
        Dim NewID As String = "{" & Guid.NewGuid.ToString.ToUpper & "}"
        ' The placeholder is expanded first for the same reason as in cmdSetIntoPack_Click. The
        ' inserted folder would otherwise appear twice once the children load.
        If tvwFiles.SelectedNode.FirstNode IsNot Nothing AndAlso tvwFiles.SelectedNode.FirstNode.Name = "" Then tvwFiles.SelectedNode.Expand()
        Cnn.Execute("Insert Into t_OA_Files(FDocPackID,FFileID,FParentID,FFileDesc,FNodeType)Values('" & DocPackID & "','" & NewID & "','" & tvwFiles.SelectedNode.Name & "','新子文件夹',1)")
        tvwFiles.SelectedNode.Nodes.Add(NewID, "新子文件夹", "Folder", "Folder").BeginEdit()
    End Sub

    Private Sub cmdDelEmptyFolder_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelEmptyFolder.Click
        If MsgBox("确定删除该空文件夹？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            ' Emptiness is counted in the database: rows of this pack whose FParentID is the
            ' folder's ID. Children that are not yet loaded into the tree still block deletion.
            If Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FDocPackID='" & DocPackID & "' And FParentID='" & tvwFiles.SelectedNode.Name & "'") = 0 Then
                Cnn.Execute("Delete from t_OA_Files Where FFileID='" & tvwFiles.SelectedNode.Name & "'")
                tvwFiles.SelectedNode.Remove()
            Else
                MsgBox("本文件夹不是空的！", MsgBoxStyle.Exclamation, "提示")
            End If
        End If
    End Sub

    Private Function CheckPower(ByVal CreatorID As String, ByVal AbleUsers As String) As Boolean
        ' The creator's user number is the text after the first "U" in CreatorID, so "G3U15" gives
        ' 15. With no "U", InStr returns 0 and the whole string is converted.
        Dim CreatorUserID As Integer = Mid(CreatorID, InStr(CreatorID, "U") + 1)
        Dim L As Integer
        Dim SpecPower As String
        Dim CreatorDeptID As Integer
        Dim CurDocDeptID As Integer
        Dim PackUserID As String
        If CreatorUserID = UserID Then Return True
        ' AbleUsers may start with a "Level:n" segment before the first ";". When it does, that
        ' segment becomes SpecPower and is removed from the list. For example, "Level:2;A;B"
        ' leaves "A;B" for EasyUser.CheckEnabled. A list without a Level prefix is checked whole.
        L = InStr(AbleUsers, ";")
        If L > 0 Then
            SpecPower = Strings.Left(AbleUsers, L - 1)
        Else
            SpecPower = AbleUsers
        End If
        If Strings.Left(SpecPower, 6) = "Level:" Then
            If L > 0 Then
                AbleUsers = Mid(AbleUsers, L + 1)
            Else
                AbleUsers = ""
            End If
        End If

        If EasyUser.CheckEnabled(AbleUsers, 0) Then Return True
        ' A listed user has already been accepted above. Without a Level rule nobody else is, so
        ' the level cases run only for "Level:" prefixes.
        If Strings.Left(SpecPower, 6) <> "Level:" Then Return False

        Select Case SpecPower
            Case "Level:0"
                Return False
            Case ""
            Case "Level:1"
                ' Val reads leading digits after the first character, so "G3U15" gives 3, which is
                ' compared with the current GroupID.
                If Val(Mid(CreatorID, 2)) = GroupID Then Return True
            Case "Level:2"
                ' Level 2 allows users in the creator's own department: the creator employee's
                ' FParentID must equal the current user's department.
                CreatorDeptID = Cnn.GetSingleValue("Select FParentID from t_Employee Where FID=" & EasyUser.GetLoginEmployeeID(CreatorUserID))
                If CreatorDeptID = Me.CurUser_DeptID Then Return True
            Case "Level:3"
                CreatorDeptID = Cnn.GetSingleValue("Select FParentID from t_Employee Where FID=" & EasyUser.GetLoginEmployeeID(CreatorUserID))
                ' Level 3 compares the creator's department with the parent of the current user's
                ' department in Base_Dept.
                CurDocDeptID = Cnn.GetSingleValue("Select FParentID from Base_Dept Where FID=" & Me.CurUser_DeptID)
                If CreatorDeptID = CurDocDeptID Then Return True
            Case "Level:10"
                ' Level 10 allows only the creator of the whole document pack, parsed after "U"
                ' like CreatorID.
                PackUserID = Cnn.GetSingleValue("Select FCreatorID from t_OA_DocPacks Where FDocPackID='" & Me.DocPackID & "'")
                If CDbl(Mid(PackUserID, InStr(PackUserID, "U") + 1)) = UserID Then Return True
            Case Else
                ' Any other "Level:" value that is not listed grants access.
                Return True
        End Select
        Return False
    End Function

    Private Sub cmdRemoveFile_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRemoveFile.Click
        Dim FileDesc As String
        ' FCheckStateDesc turns the stored approval state into display text. An empty or null
        ' state maps to the first entry. Deletion rights come from FDelableUsers, where null
        ' becomes ''.
        Dim FileInfo As DataRow = Cnn.GetSingleRow("select FDocInfoID,FFileDesc,FFileExtension,FCheckState,FCheckStateDesc=case IsNull(FCheckState,'') when '' then '可审批' when 'NotExamine' then '未经审批' when 'Examing' then '正在审批' when 'Passing' then '审批通过' when 'StepPassing' then '阶段审批通过' when 'Return' then '退回重审' when 'NoNeed' then '无需审批' end,FCreatorID,IsNull(FDelableUsers,'') as FDelableUsers from t_OA_Files Where FFileID='" & tvwFiles.SelectedNode.Name & "'")
        If Not CheckPower(FileInfo("FCreatorID"), FileInfo("FDelableUsers")) Then
            MsgBox("对不起，您无权删除该文书文件！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        GridFiles.Tag = "loading"
        ' The file goes back into GridFiles as a new row. The row carries the node's Tag, so an
        ' open viewer stays linked to the file.
        With GridFiles.Rows.Add
            .Item("FFileID") = tvwFiles.SelectedNode.Name
            .Item("FDocInfoID") = FileInfo("FDocInfoID")
            .Item("FCheckState") = FileInfo("FCheckState")
            .Item("FStateDesc") = FileInfo("FCheckStateDesc")
            .Item("FFileDesc") = FileInfo("FFileDesc")
            .Item("FFileExtension") = FileInfo("FFileExtension")
            .Tag = tvwFiles.SelectedNode.Tag
            ' FIndex is read from the new grid row, which this method does not fill, so the
            ' database gets whatever value the grid holds for that column after Rows.Add.
            Cnn.Execute("Update t_OA_Files set FIntoFolder=0,FIndex=" & .Item("FIndex") & " Where FFileID='" & tvwFiles.SelectedNode.Name & "'")
        End With
        GridFiles.Tag = ""
        ' The node text is captured before Remove so the message can still name the file.
        FileDesc = tvwFiles.SelectedNode.Text
        tvwFiles.SelectedNode.Remove()
        MsgBox("""" & FileDesc & """已经从卷宗中撤回！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAs.Click
        Dim SaveFileDlg As SaveFileDialog
        Dim MyFileInfo As DataRow = Cnn.GetSingleRow("Select FFileID,FFileDesc,FFileExtension,FFileContent from t_OA_Files Where FFileID='" & tvwFiles.SelectedNode.Name & "'")
        SaveFileDlg = New SaveFileDialog
        ' The filter offers the file's own extension first, then all files. An extension ".pdf"
        ' gives ".pdf|*.pdf" followed by the all-files entry. The suggested name is the stored
        ' description.
        SaveFileDlg.Filter = MyFileInfo("FFileExtension") & "|*" & MyFileInfo("FFileExtension") & "|所有文件（*.*）|*.*"
        SaveFileDlg.FileName = MyFileInfo("FFileDesc")
        If SaveFileDlg.ShowDialog = DialogResult.OK Then
            Dim myBytes() As Byte
            ' Content comes from the same source as in OpenFile: the FFileContent column in Binary
            ' storage, otherwise the server file named by ID and extension.
            If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                myBytes = MyFileInfo("FFileContent")
            Else
                myBytes = EasyFC.GetServerFileBytes(Cnn, OA_DocPack_File_StorePath & "/" & MyFileInfo("FFileID") & MyFileInfo("FFileExtension"))
            End If
            System.IO.File.WriteAllBytes(SaveFileDlg.FileName, myBytes)
        End If
        SaveFileDlg.Dispose()
        SaveFileDlg = Nothing
    End Sub
End Class
