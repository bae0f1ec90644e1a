' Lets the user manage groups in a tree whose nodes carry string tags. The first character of each
' tag, or the two characters "M3", picks a group class, and the text after that prefix is read as
' a numeric id. Right-clicking a non-root node with a known prefix selects it and opens a context
' menu. The add and edit commands open frmGroupEdit with that class and id. When the dialog
' returns OK, the tree is rebuilt through btnRefresh_Click, so a new or changed group shows up at
' once.
Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents cmdEditGroup As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDeleteGroup As C1.Win.C1Command.C1Command

#End Region

    Private Sub TreeView1_MouseUp( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs _
       ) Handles TreeView1.MouseUp
        ' Only the right button is handled here; left clicks keep the TreeView's own selection
        ' behaviour.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim ClickNode As TreeNode
            ClickNode = TreeView1.GetNodeAt(e.X, e.Y)
            ' Clicking empty space returns Nothing, so the earlier selection stays and the menu
            ' below may still open for that node.
            If ClickNode IsNot Nothing Then
                TreeView1.SelectedNode = ClickNode
            End If
            ' Root nodes, which have no Parent, never get the menu.
            If TreeView1.SelectedNode IsNot Nothing AndAlso TreeView1.SelectedNode.Parent IsNot Nothing Then
                ' Only these tag prefixes open the menu; a node with any other tag shows nothing
                ' on right-click.
                If Strings.Left(TreeView1.SelectedNode.Tag, 1) = "B" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 1) = "A" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 1) = "T" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 1) = "R" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 1) = "Q" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 1) = "W" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 1) = "P" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 2) = "M3" _
                    OrElse Strings.Left(TreeView1.SelectedNode.Tag, 1) = "N" _
                Then
                    ' A node directly under a root, or one tagged exactly "M3", still gets the
                    ' menu, but with edit and delete hidden.
                    If TreeView1.SelectedNode.Parent.Parent Is Nothing _
                            OrElse TreeView1.SelectedNode.Tag = "M3" Then
                        cmdEditGroup.Visible = False
                        cmdDeleteGroup.Visible = False
                    Else
                        cmdEditGroup.Visible = True
                        cmdDeleteGroup.Visible = True
                    End If
                    ' The point is in the coordinates of sender, the TreeView that raised the
                    ' MouseUp event.
                    Me.C1ContextMenu1.ShowContextMenu(CType(sender, Control), New Point(e.X, e.Y))
                End If
            End If
        End If
    End Sub

    Private Sub cmdAddGroup_Click(sender As Object, e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddGroup.Click
        ' Both the add and edit commands read the selected node, so with no selection they do
        ' nothing.
        If Me.TreeView1.SelectedNode Is Nothing Then Exit Sub

        Dim f As frmGroupEdit = New frmGroupEdit
        ' Select Case True runs the first branch whose test is true; each prefix maps to a class
        ' name passed to frmGroupEdit.
        Select Case True
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "B"
                f.FClass = "Basic"
                ' Val reads the leading digits after the first character: a tag "B12" gives parent
                ' id 12, and a bare "B" gives 0.
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "A"
                f.FClass = "Ass"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "T"
                f.FClass = "Bill"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "R"
                f.FClass = "Report"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "Q"
                f.FClass = "Query"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "W"
                f.FClass = "Where"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "P"
                f.FClass = "Para"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "N"
                f.FClass = "Nvg"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            ' Any tag not matched above is treated as a print-template group, including "M3" tags,
            ' and its id is read from the fourth character onward.
            Case Else
                f.FClass = "UDFPrintTemplate"
                f.FParentID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 4))
        End Select
        f.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add
        ' Only an OK result rebuilds the tree; a cancelled dialog leaves the tree as it is.
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            btnRefresh_Click(Me.btnRefresh, e)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub cmdEditGroup_Click(sender As Object, e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditGroup.Click
        If Me.TreeView1.SelectedNode Is Nothing Then Exit Sub

        Dim f As frmGroupEdit = New frmGroupEdit
        ' The tag parsing matches cmdAddGroup_Click; only the id property and EditMode differ.
        Select Case True
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "B"
                f.FClass = "Basic"
                ' The parsed id goes to FItemID here, instead of FParentID as when adding.
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "A"
                f.FClass = "Ass"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "T"
                f.FClass = "Bill"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "R"
                f.FClass = "Report"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "Q"
                f.FClass = "Query"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "W"
                f.FClass = "Where"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "P"
                f.FClass = "Para"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Strings.Left(Me.TreeView1.SelectedNode.Tag, 1) = "N"
                f.FClass = "Nvg"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 2))
            Case Else
                f.FClass = "UDFPrintTemplate"
                f.FItemID = Val(Mid(Me.TreeView1.SelectedNode.Tag, 4))
        End Select
        f.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Edit
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            btnRefresh_Click(Me.btnRefresh, e)
        End If
        f.Dispose()
        f = Nothing
    End Sub

End Class
