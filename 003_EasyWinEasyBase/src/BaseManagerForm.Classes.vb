Imports Easy.Win.EasyUser

Partial Public Class BaseManagerForm
    Inherits Form

    ''' <summary>
    ''' Lists the basic data classes of a menu group (all classes for the root, NodeKey ""), as
    ''' FillGridAss lists the auxiliary types.
    ''' </summary>
    Private Sub FillGridBasic(ByVal NodeKey As String)
        Me.lblLeft.Text = EasyUser.GetLanguageText("Basic.Basic", "基础资料")
        With Me.Grid
            .Redraw = False
            ' Columns and query are built only when the grid last showed another table.
            If Me.CurGridID <> "EasyBase-t_ItemClass" Then
                Me.RemoveUDFCommand()
                .Cols.Clear()
                .ShowFooter = False
                Dim col As EasyGrid.Column
                col = .Cols.Add
                col.FieldName = "FItemClassID"
                col.Visible = False
                col.Visible2 = False
                col = .Cols.Add
                col.Caption = EasyUser.GetLanguageText("Basic.frmBase.Grid.FName", "名称")
                col.FieldName = "FName"
                col = .Cols.Add
                col.Caption = EasyUser.GetLanguageText("Basic.frmBase.Grid.FComment", "备注")
                col.FieldName = "FComment"
                col = Nothing

                .UpdateTableName = "t_ItemClass"
                ' The '@' is the node key given to Retrieve; classes outside any group have the key
                ' '' and so appear only under the root.
                If EasyUser.IsDefaultLanguage Then
                    .SourceString = "SELECT a.FItemClassID,a.FName,a.FComment FROM t_ItemClass a left outer join t_menu_tvw_group t on a.FParentID=t.FID And t.FClass='Basic' Where isnull(t.FNodeKey,'') like '@%' And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") & " ORDER BY t.FCode,a.FIndex"
                Else
                    .SourceString = "SELECT a.FItemClassID,IsNull(l.FText,a.FName) as FName,a.FComment" _
                        & " FROM t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" + Replace(EasyUser.Language, "'", "''") _
                        & "' And l.FClass=1 left outer join t_menu_tvw_group t on a.FParentID=t.FID And t.FClass='Basic' where isnull(t.FNodeKey,'') like '@%'" _
                        & " And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") _
                        & " ORDER BY t.FCode,a.FIndex"
                End If
                .Connection = ModMain.CnnMain
            End If
            Me.lblRight.Tag = "[" & Me.lblLeft.Text & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ")
            .Retrieve(NodeKey)
        End With
        If Me.CurGridID <> "EasyBase-t_ItemClass" Then
            Me.CurGridID = "EasyBase-t_ItemClass"
            Me.Grid.AutoSizeCols(False)
            EasyUser.ReadGridSetting(Me.Grid, Me.CurGridID)
            Me.Grid.SetFilterRow()
        End If
        Me.Grid.Redraw = True
    End Sub

    ''' <summary>
    ''' Takes away the commands a class put on the toolbar and the context menu (designed ones,
    ''' whose Category starts with "Design:", and those plug-ins added with "User:"), and the
    ''' conditions a class set on the built-in commands, before another class's commands are loaded.
    ''' </summary>
    Private Sub RemoveUDFCommand()
        Dim i As Integer
        For i = C1ToolBar1.CommandLinks.Count - 1 To 0 Step -1
            If IsUDFCommand(C1ToolBar1.CommandLinks.Item(i).Command) Then C1ToolBar1.CommandLinks.RemoveAt(i)
        Next
        For i = C1ContextMenu1.CommandLinks.Count - 1 To 0 Step -1
            If IsUDFCommand(C1ContextMenu1.CommandLinks.Item(i).Command) Then C1ContextMenu1.CommandLinks.RemoveAt(i)
        Next
        For i = C1CommandHolder1.Commands.Count - 1 To 0 Step -1
            Dim cmd As C1.Win.C1Command.C1Command = C1CommandHolder1.Commands.Item(i)
            If IsUDFCommand(cmd) Then
                C1CommandHolder1.Commands.Remove(cmd)
            ElseIf cmd.Category <> "" Then
                cmd.Category = ""
            End If
        Next
    End Sub

    Private Function IsUDFCommand(ByVal cmd As C1.Win.C1Command.C1Command) As Boolean
        If cmd Is Nothing Then Return False
        Return Strings.Left(cmd.Category & "", 7) = "Design:" OrElse Strings.Left(cmd.Category & "", 5) = "User:"
    End Function

    ''' <summary>
    ''' A node is filled with its children the first time it is opened: each node is created with
    ''' one empty child so that it shows the expand sign. Menu groups get their sub-groups and
    ''' classes (LoadBasic, LoadAss); a class node, and a group node under it, get the groups of the
    ''' class, with the style digit and the "|ID|NodeKey" fields that AfterSelect filters by.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Dim node As TreeNode = e.Node
        If node.Nodes.Count <> 1 OrElse CStr(node.FirstNode.Tag & "") <> "" Then Exit Sub
        Dim Tag As String = CStr(node.Tag & "")
        TreeView1.BeginUpdate()
        node.Nodes.Clear()
        If Tag = "B" OrElse Strings.Left(Tag, 2) = "GB" Then
            LoadBasic(node)
        ElseIf Tag = "A" OrElse Strings.Left(Tag, 2) = "GA" Then
            LoadAss(node)
        ElseIf Strings.Left(Tag, 1) = "B" Then
            LoadClassNodes(node)
        End If
        TreeView1.EndUpdate()
    End Sub

    Private Sub LoadClassNodes(ByVal node As TreeNode)
        Dim Style As String = Mid(CStr(node.Tag), 2, 1)
        Dim EID As String = Mid(EasyFC.GetSubString(CStr(node.Tag), "|", 1), 3)
        Dim ParentID As Integer = CInt(Val(EasyFC.GetSubString(CStr(node.Tag), "|", 2)))
        Dim dr As DataRow = CnnMain.GetSingleRow("Select FSQLTableName,FDataStyle,FGroupTableName,FAllowGroup from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(EID) & "'")
        If dr Is Nothing Then Exit Sub
        Dim GroupTable As String = Trim(dr("FGroupTableName") & "")
        Select Case Style
            Case "1"
                AddClassNodes(node, "B1" & EID, ClassNodeSQL(Trim(dr("FSQLTableName") & ""), "", ParentID))
            Case "0"
                If Not IsDBNull(dr("FAllowGroup")) AndAlso Not CBool(dr("FAllowGroup")) Then Exit Sub
                If GroupTable = "" OrElse LCase(GroupTable) = "t_itemgroup" Then
                    AddClassNodes(node, "B0" & EID, ClassNodeSQL("t_ItemGroup", EID, ParentID))
                Else
                    AddClassNodes(node, "B0" & EID, ClassNodeSQL(GroupTable, "", ParentID))
                End If
            Case "2"
                ' The groups of the flat class whose table groups this class, and that table's
                ' records in each group.
                Dim GroupClass As String = CStr(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & EasyFC.SQLEncode(GroupTable) & "'") & "")
                AddClassNodes(node, "B2" & EID, ClassNodeSQL("t_ItemGroup", GroupClass, ParentID))
                AddClassNodes(node, "B3" & EID, "Select FID,FName,'' as FNodeKey,0 as FChildCount from " & GroupTable & " Where FParentID=" & ParentID & " Order by FCode")
        End Select
    End Sub

    Private Function ClassNodeSQL(ByVal Table As String, ByVal ItemClassID As String, ByVal ParentID As Integer) As String
        Dim ClassFilter As String = ""
        If ItemClassID <> "" Then ClassFilter = " And {0}.FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'"
        Return "Select t.FID,t.FName,t.FNodeKey,(Select count(*) from " & Table & " c Where c.FParentID=t.FID" & String.Format(ClassFilter, "c") & ") as FChildCount from " & Table & " t Where t.FParentID=" & ParentID & String.Format(ClassFilter, "t") & " Order by t.FCode"
    End Function

    Private Sub AddClassNodes(ByVal node As TreeNode, ByVal TagHead As String, ByVal SQL As String)
        Dim dt As DataTable = CnnAccount.GetDataTable(SQL)
        If dt Is Nothing Then Exit Sub
        For Each row As DataRow In dt.Rows
            Dim n As TreeNode = node.Nodes.Add(CStr(row("FName") & ""))
            n.ImageIndex = 0
            n.SelectedImageIndex = 1
            n.Tag = TagHead & "|" & row("FID") & "|" & Trim(row("FNodeKey") & "")
            If Val(row("FChildCount") & "") > 0 OrElse Strings.Left(TagHead, 2) = "B2" Then n.Nodes.Add("")
        Next
        dt.Dispose()
    End Sub
End Class
