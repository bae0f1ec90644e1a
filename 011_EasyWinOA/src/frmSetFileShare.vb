''' <summary>
''' Lets a user edit who may view, edit and delete one record in t_OA_Files. Each of the three
''' permission columns holds a comma list of user IDs and a comma list of group IDs separated by
''' ";", optionally preceded by a "Level:n" segment. Load parses all three columns into one grid row
''' per user or group, with FViewable, FEditable and FDelable flags, and btnOK rebuilds the strings
''' from the grid and writes them back. Selecting a tree node shows that node's flags in three
''' checkboxes, and toggling a checkbox finds or creates the node's grid row through AddOrgnize.
''' FileID must be set before the form loads, and sysSet keeps the checkbox handlers inert while
''' Load fills the form.
''' </summary>
Friend Class frmSetFileShare
    ''' <summary>
    ''' Key of the t_OA_Files row that both Load and btnOK use; single quotes are doubled before it
    ''' goes into the SQL text.
    ''' </summary>
    Friend FileID As String
    ''' <summary>
    ''' True while Load fills the form, so the checkbox handlers return at once instead of adding or
    ''' deleting grid rows.
    ''' </summary>
    Private sysSet As Boolean


    Private Sub frmSetFileShare_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Raised first so that nothing Load sets can reach the checkbox handlers; it is cleared
        ' only at the end of Load.
        sysSet = True
        EasyUser.SetSkin(Me)
        ' The combo values are the exact "Level:n" prefixes that btnOK writes back, so they must
        ' match what Load parses.
        cmbShareLevel.AddItem("私人数据", "Level:0")
        cmbShareLevel.AddItem("岗位共享", "Level:1")
        cmbShareLevel.AddItem("本部门共享", "Level:2")
        cmbShareLevel.AddItem("上级部门共享", "Level:3")
        cmbShareLevel.AddItem("完全共享", "Level:4")
        Dim rsFile As DataRow
        Dim OrgStr As String
        Dim p As Integer, FFullName As String
        Dim i As Integer, c As Integer, FUserID As Integer, FGroupID As Integer
        Dim gr As EasyGrid.RowCollection.Row

        ' IsNull turns missing columns into empty strings, so the string functions below never see
        ' DBNull.
        rsFile = Cnn.GetSingleRow("Select IsNull(FViewableUsers,'') as FViewableUsers,IsNull(FEditableUsers,'') as FEditableUsers,IsNull(FDelableUsers,'') as FDelableUsers from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'")

        ' The first ";" separates a possible "Level:n" prefix from the rest; with no ";" the whole
        ' value is treated as that first segment.
        p = InStr(rsFile("FViewableUsers"), ";")
        If p > 0 Then
            FFullName = Microsoft.VisualBasic.Left(rsFile("FViewableUsers"), p - 1)
        Else
            FFullName = rsFile("FViewableUsers")
        End If
        ' With a prefix, the level picks the combo entry and the text after the first ";" is left
        ' as "users;groups". Without one, the whole value is "users;groups" and the combo falls
        ' back to the first entry.
        If Microsoft.VisualBasic.Left(FFullName, 6) = "Level:" Then
            ' Level 10 is not among the five fixed entries, so it is added here, and only for
            ' files that already carry it, before it is selected.
            If Val(Mid(FFullName, 7)) = 10 Then
                cmbShareLevel.AddItem("发布者共享", "Level:10")
            End If
            cmbShareLevel.SelectedValue = "Level:" & Val(Mid(FFullName, 7))
            If p > 0 Then
                FFullName = Mid(rsFile("FViewableUsers"), p + 1)
            Else
                FFullName = ""
            End If
        Else
            cmbShareLevel.SelectedIndex = 0
            FFullName = rsFile("FViewableUsers")
        End If
        ' The second ";" piece is the group list, matching the ShareLevel;users;groups layout that
        ' btnOK writes.
        OrgStr = EasyFC.GetSubString(FFullName, ";", 2)
        c = EasyFC.GetSubStringN(OrgStr, ",")
        ' The grid is still empty here, so every group gets a new row without a FindRow check.
        For i = 1 To c
            gr = EasyGrid1.Rows.Add
            FGroupID = EasyFC.GetSubString(OrgStr, ",", CShort(i))
            gr.Item("FGroupID", True) = FGroupID
            gr.Item("FOrgnizeName", True) = Cnn.GetSingleValue("Select FFullName from t_UserGroup Where FID=" & FGroupID)
            gr.Item("FViewable", False) = 1
        Next
        ' The first piece is the user list. A user already in the grid only has its flag set, so
        ' each user keeps one row.
        OrgStr = EasyFC.GetSubString(FFullName, ";", 1)
        c = EasyFC.GetSubStringN(OrgStr, ",")
        For i = 1 To c
            FUserID = EasyFC.GetSubString(OrgStr, ",", CShort(i))
            ' FindRow returns -1 when nothing matches; any other value is the row index that is
            ' reused.
            p = EasyGrid1.FindRow(FUserID, 0, "FUserID", False, True, True)
            If p >= 0 Then
                EasyGrid1.Item(p, "FViewable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1
            Else
                gr = EasyGrid1.Rows.Add
                gr.Item("FUserID", True) = FUserID
                gr.Item("FOrgnizeName", True) = EasyUser.GetLoginUserRealName(FUserID)
                gr.Item("FViewable", False) = 1
            End If
        Next

        p = InStr(rsFile("FEditableUsers"), ";")
        If p > 0 Then
            FFullName = Microsoft.VisualBasic.Left(rsFile("FEditableUsers"), p - 1)
        Else
            FFullName = rsFile("FEditableUsers")
        End If
        ' For the edit column, a level prefix only ticks chkEditable. The level number itself is
        ' ignored, because btnOK always writes the combo's level.
        If Microsoft.VisualBasic.Left(FFullName, 6) = "Level:" Then
            chkEditable.Checked = True
            If p > 0 Then
                FFullName = Mid(rsFile("FEditableUsers"), p + 1)
            Else
                FFullName = ""
            End If
        Else
            FFullName = rsFile("FEditableUsers")
        End If
        ' Unlike the view lists, group and user IDs here may already have rows, so each one is
        ' looked up before a row is added.
        OrgStr = EasyFC.GetSubString(FFullName, ";", 2)
        c = EasyFC.GetSubStringN(OrgStr, ",")
        For i = 1 To c
            FGroupID = EasyFC.GetSubString(OrgStr, ",", CShort(i))
            p = EasyGrid1.FindRow(FGroupID, 0, "FGroupID", False, True, True)
            If p >= 0 Then
                EasyGrid1.Item(p, "FEditable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1
            Else
                gr = EasyGrid1.Rows.Add
                gr.Item("FGroupID", True) = FGroupID
                gr.Item("FOrgnizeName", True) = Cnn.GetSingleValue("Select FFullName from t_UserGroup Where FID=" & FGroupID)
                gr.Item("FEditable", False) = 1
            End If
        Next
        OrgStr = EasyFC.GetSubString(FFullName, ";", 1)
        c = EasyFC.GetSubStringN(OrgStr, ",")
        For i = 1 To c
            FUserID = EasyFC.GetSubString(OrgStr, ",", CShort(i))
            p = EasyGrid1.FindRow(FUserID, 0, "FUserID", False, True, True)
            If p >= 0 Then
                EasyGrid1.Item(p, "FEditable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1
            Else
                gr = EasyGrid1.Rows.Add
                gr.Item("FUserID", True) = FUserID
                gr.Item("FOrgnizeName", True) = EasyUser.GetLoginUserRealName(FUserID)
                gr.Item("FEditable", False) = 1
            End If
        Next

        p = InStr(rsFile("FDelableUsers"), ";")
        If p > 0 Then
            FFullName = Microsoft.VisualBasic.Left(rsFile("FDelableUsers"), p - 1)
        Else
            FFullName = rsFile("FDelableUsers")
        End If
        ' Same parsing for the delete column; a prefix ticks chkDelable.
        If Microsoft.VisualBasic.Left(FFullName, 6) = "Level:" Then
            chkDelable.Checked = True
            If p > 0 Then
                FFullName = Mid(rsFile("FDelableUsers"), p + 1)
            Else
                FFullName = ""
            End If
        Else
            FFullName = rsFile("FDelableUsers")
        End If
        OrgStr = EasyFC.GetSubString(FFullName, ";", 2)
        c = EasyFC.GetSubStringN(OrgStr, ",")
        For i = 1 To c
            FGroupID = EasyFC.GetSubString(OrgStr, ",", CShort(i))
            p = EasyGrid1.FindRow(FGroupID, 0, "FGroupID", False, True, True)
            If p >= 0 Then
                EasyGrid1.Item(p, "FDelable", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = 1
            Else
                gr = EasyGrid1.Rows.Add
                gr.Item("FGroupID", True) = FGroupID
                gr.Item("FOrgnizeName", True) = Cnn.GetSingleValue("Select FFullName from t_UserGroup Where FID=" & FGroupID)
                gr.Item("FDelable", False) = 1
            End If
        Next
        OrgStr = EasyFC.GetSubString(FFullName, ";", 1)
        c = EasyFC.GetSubStringN(OrgStr, ",")
        For i = 1 To c
            FUserID = EasyFC.GetSubString(OrgStr, ",", CShort(i))
            p = EasyGrid1.FindRow(FUserID, 0, "FUserID", False, True, True)
            If p >= 0 Then
                EasyGrid1.Item(p, "FDelable", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = 1
            Else
                gr = EasyGrid1.Rows.Add
                gr.Item("FUserID", True) = FUserID
                gr.Item("FOrgnizeName", True) = EasyUser.GetLoginUserRealName(FUserID)
                gr.Item("FDelable", False) = 1
            End If
        Next

        ' From here on, checkbox changes made by the user or by TreeView1_AfterSelect reach their
        ' handlers.
        sysSet = False
    End Sub

    ''' <summary>
    ''' Returns the grid row index for the selected tree node, adding a row if there is none yet, or
    ''' -1 when no node is selected.
    ''' </summary>
    Private Function AddOrgnize() As Integer
        AddOrgnize = -1
        If TreeView1.SelectedNode IsNot Nothing Then
            Dim v As Integer, p As Integer
            ' Node names that contain "U" are users, and the ID follows the "U". Any other name is
            ' a group, and Val reads its ID from the second character, so "G12" gives 12.
            p = InStr(TreeView1.SelectedNode.Name, "U")
            If p > 0 Then
                v = Mid(TreeView1.SelectedNode.Name, p + 1)
                AddOrgnize = EasyGrid1.FindRow(v, 0, "FUserID", False, True, True)
                If AddOrgnize = -1 Then
                    With EasyGrid1.Rows.Add()
                        .Item("FUserID", True) = v
                        ' User rows take the node's text, while group rows take FullPath, so a
                        ' group shows with its parent path.
                        .Item("FOrgnizeName", True) = TreeView1.SelectedNode.Text
                        AddOrgnize = .Index
                    End With
                End If
            Else
                v = Val(Mid(TreeView1.SelectedNode.Name, 2))
                AddOrgnize = EasyGrid1.FindRow(v, 0, "FGroupID", False, True, True)
                If AddOrgnize = -1 Then
                    With EasyGrid1.Rows.Add()
                        .Item("FGroupID", True) = v
                        .Item("FOrgnizeName", True) = TreeView1.SelectedNode.FullPath
                        AddOrgnize = .Index
                    End With
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Deletes a grid row, but only when the grid has at least one.
    ''' </summary>
    Private Sub btnRemoveUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If EasyGrid1.Rows.Count > 0 Then
            EasyGrid1.Rows.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Unticking the boxes can fire their handlers against the selected node; the Reset that
    ''' follows empties the grid whatever those handlers did.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        chkSetViewable.Checked = False
        chkSetDelable.Checked = False
        chkSetEditable.Checked = False

        EasyGrid1.Reset()
    End Sub

    ''' <summary>
    ''' Rebuilds the three permission strings from the grid. For example, with "Level:2" selected,
    ''' users 5 and 7 and group 3 all viewable, FViewableUsers becomes "Level:2;5,7;3".
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim ViewUsers As String = ""
        Dim ViewGroups As String = ""
        Dim EditUsers As String = ""
        Dim EditGroups As String = ""
        Dim DelUsers As String = ""
        Dim DelGroups As String = ""
        Dim strSql As String, strViewableUsers As String = "", strEditableUsers As String = ""
        Dim strDelableUsers As String = ""
        Dim i As Integer, ShareLevel As String
        For i = 0 To EasyGrid1.Rows.Count - 1
            If EasyGrid1.Item(i, "FViewable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1 Then
                ' A row is either a user row or a group row, so only the ID above 0 is added to
                ' its list.
                If EasyGrid1.Item(i, "FUserID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) > 0 Then
                    ViewUsers = ViewUsers & IIf(ViewUsers <> "", ",", "") & EasyGrid1.Item(i, "FUserID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                End If
                If EasyGrid1.Item(i, "FGroupID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) > 0 Then
                    ViewGroups = ViewGroups & IIf(ViewGroups <> "", ",", "") & EasyGrid1.Item(i, "FGroupID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                End If
            End If
            If EasyGrid1.Item(i, "FEditable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1 Then
                If EasyGrid1.Item(i, "FUserID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) > 0 Then
                    EditUsers = EditUsers & IIf(EditUsers <> "", ",", "") & EasyGrid1.Item(i, "FUserID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                End If
                If EasyGrid1.Item(i, "FGroupID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) > 0 Then
                    EditGroups = EditGroups & IIf(EditGroups <> "", ",", "") & EasyGrid1.Item(i, "FGroupID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                End If
            End If
            If EasyGrid1.Item(i, "FDelable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1 Then
                If EasyGrid1.Item(i, "FUserID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) > 0 Then
                    DelUsers = DelUsers & IIf(DelUsers <> "", ",", "") & EasyGrid1.Item(i, "FUserID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                End If
                If EasyGrid1.Item(i, "FGroupID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) > 0 Then
                    DelGroups = DelGroups & IIf(DelGroups <> "", ",", "") & EasyGrid1.Item(i, "FGroupID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                End If
            End If
        Next
        ' The view string always carries the level, while the edit and delete strings carry it
        ' only when their checkbox is ticked. This mirrors how Load set those boxes.
        ShareLevel = cmbShareLevel.SelectedValue
        strViewableUsers = ShareLevel & ";" & ViewUsers & ";" & ViewGroups
        strEditableUsers = ""
        If chkEditable.Checked = True Then
            strEditableUsers = ShareLevel & ";" & EditUsers & ";" & EditGroups
        Else
            ' Without the prefix the value starts with the user list, which is the form Load reads
            ' when no "Level:" is found.
            strEditableUsers = EditUsers & ";" & EditGroups
        End If
        strDelableUsers = ""
        If chkDelable.Checked = True Then
            strDelableUsers = ShareLevel & ";" & DelUsers & ";" & DelGroups
        Else
            strDelableUsers = DelUsers & ";" & DelGroups
        End If
        ' All three columns are written in one UPDATE, and the form closes after Cnn.Execute
        ' returns.
        strSql = "Update t_OA_Files set FViewableUsers='" & strViewableUsers & "',FDelableUsers='" & strDelableUsers & "',FEditableUsers='" & strEditableUsers & "' Where FFileID='" & Replace(FileID, "'", "''") & "'"
        Cnn.Execute(strSql)
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ticking makes the selected node viewable and enables the other two boxes; unticking removes
    ''' the node's row entirely.
    ''' </summary>
    Private Sub chkSetViewable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSetViewable.CheckedChanged
        If sysSet = True Then Exit Sub
        Dim r As Integer
        r = AddOrgnize()
        If r >= 0 Then
            If chkSetViewable.Checked = True Then
                EasyGrid1.Item(r, "FViewable", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = 1
                chkSetDelable.Enabled = True
                chkSetEditable.Enabled = True
            Else
                ' These two are cleared before the row is deleted, because their handlers call
                ' AddOrgnize and must still find row r. Deleting first would make them add the row
                ' back.
                chkSetDelable.Checked = False
                chkSetDelable.Enabled = False
                chkSetEditable.Checked = False
                chkSetEditable.Enabled = False
                EasyGrid1.Rows.Delete(r)
            End If
        End If
    End Sub


    Private Sub chkSetDelable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSetDelable.CheckedChanged
        If sysSet = True Then Exit Sub
        Dim r As Integer
        r = AddOrgnize()
        If r >= 0 Then
            ' Stores the checkbox's Boolean state in the cell, so unticking clears only this flag
            ' and the row is kept.
            EasyGrid1.Item(r, "FDelable", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = chkSetDelable.Checked
        End If
    End Sub

    Private Sub chkSetEditable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSetEditable.CheckedChanged
        If sysSet = True Then Exit Sub
        Dim r As Integer
        r = AddOrgnize()
        If r >= 0 Then
            EasyGrid1.Item(r, "FEditable", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = chkSetEditable.Checked
        End If
    End Sub

    ''' <summary>
    ''' Edit and delete rights depend on view rights, so those cells cannot be edited while
    ''' FViewable is 0.
    ''' </summary>
    Private Sub EasyGrid1_BeforeEdit(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs) Handles EasyGrid1.BeforeEdit
        If e.Col = EasyGrid1.Cols.IndexOf("FDelable", True) OrElse e.Col = EasyGrid1.Cols.IndexOf("FEditable", True) Then
            If EasyGrid1.Item(e.Row, "FViewable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 0 Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A change to FViewable is copied to both other flags, so granting view grants all three
    ''' rights and removing it removes all three.
    ''' </summary>
    Private Sub EasyGrid1_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs) Handles EasyGrid1.ItemChanged
        If e.Col = EasyGrid1.Cols.IndexOf("FViewable", True) Then
            EasyGrid1.Item(e.Row, "FDelable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = e.NewValue
            EasyGrid1.Item(e.Row, "FEditable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = e.NewValue
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected node's flags in the checkboxes. These assignments fire the checkbox
    ''' handlers, which act on the same node through AddOrgnize.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim p As Integer
        p = InStr(e.Node.Name, "U")
        Dim r As Integer
        If p > 0 Then
            r = EasyGrid1.FindRow(Mid(e.Node.Name, p + 1), 0, "FUserID", False, True, True)
        Else
            r = EasyGrid1.FindRow(Val(Mid(e.Node.Name, 2)), 0, "FGroupID", False, True, True)
        End If
        If r >= 0 Then
            ' Viewable is set first, so that ticking it enables the other two boxes before their
            ' values are assigned.
            chkSetViewable.Checked = EasyGrid1.Item(r, "FViewable", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            chkSetDelable.Checked = EasyGrid1.Item(r, "FDelable", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            chkSetEditable.Checked = EasyGrid1.Item(r, "FEditable", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
        Else
            ' With no row for the node, only Viewable is unticked. If it had been ticked, its
            ' handler also clears and disables the other two boxes.
            chkSetViewable.Checked = False
        End If
    End Sub


End Class
