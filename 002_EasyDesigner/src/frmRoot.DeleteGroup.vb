' Deletes an empty category group from the designer's tree view, then rebuilds the tree while
' keeping the user's expanded nodes and selection. The delete handler reads the selected node's
' Tag. Its first letter picks the group class and the data table to check, and the rest gives the
' group ID. A group row is removed from t_menu_tvw_group only when it has no subgroups and no
' items, and only after the user confirms. btnRefresh_Click then records expanded tags with
' GetExpandedNodes, reloads through LoadRoot, and re-expands and reselects nodes by tag using
' GetNode.
Option Explicit On 

Imports System.Runtime.InteropServices

Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every branch follows the same order: refuse and exit if subgroups exist, then refuse if
    ''' items exist, then ask for confirmation, delete, and refresh. Declining the confirmation
    ''' leaves the database and the tree untouched.
    ''' </summary>
    Private Sub cmdDeleteGroup_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteGroup.Click
        If TreeView1.SelectedNode Is Nothing Then Return
        Dim sSql As String, iMainID As Integer, iQueryMainID As Integer, iWhereMainID As Integer
        Dim iParaMainID As Integer, iNvgMainID As Integer, iFormMainID As Integer
        Dim iReportMainID As Integer, iReportImportMainID As Integer
        Dim iTemplatesMainID As Integer

        Try
            ' Select Case True runs the first Case whose expression is True. The letter tests
            ' exclude one another, so their order only matters in that any tag not starting with
            ' B, A, T, R, Q, W, P or N falls through to Case Else.
            Select Case True
                Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "B"
                    ' Mid from position 2 drops the one-letter prefix, so tag "B12" gives ID 12.
                    ' Val reads leading digits and yields 0 when there are none.
                    iMainID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                    ' The subgroup check runs first. It counts groups of the same FClass whose
                    ' FParentID is this ID, so a group with children is never deleted.
                    If Cnn.GetSingleValue("Select Count(*) as Exist from t_menu_tvw_group Where FClass='Basic' And FParentID=" & iMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    ' Items of a Basic group live in t_ItemClass and point at the group through
                    ' FParentID.
                    sSql = "Select Count(*) as Exist from t_ItemClass Where FParentID=" & iMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='Basic' And FID=" & iMainID)
                            ' Removes the group's text row, keyed by table, class and ID, e.g.
                            ' 't_menu_tvw_group.Basic.12' for group 12.
                            Cnn.Execute("Delete from t_LanguageData Where FKey='t_menu_tvw_group.Basic." & iMainID & "' And FClass=1")
                            ' Refresh is called directly to rebuild the tree so the deleted node
                            ' disappears. The ClickEventArgs is passed where EventArgs is
                            ' expected.
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

                Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "A"
                    ' Prefix A maps to FClass 'Ass', and its items are counted in t_SubMesType.
                    iReportImportMainID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                    If Cnn.GetSingleValue("Select Count(*) as Exist from t_menu_tvw_group Where FClass='Ass' And FParentID=" & iReportImportMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    sSql = "Select Count(*) as Exist from t_SubMesType Where FParentID=" & iReportImportMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='Ass' And FID=" & iReportImportMainID)
                            Cnn.Execute("Delete from t_LanguageData Where FKey='t_menu_tvw_group.Ass." & iReportImportMainID & "' And FClass=1")
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

                Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "T"
                    ' Prefix T maps to FClass 'Bill', and its items are the forms in t_m_form.
                    iFormMainID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                    If Cnn.GetSingleValue("Select Count(*) as Exist from t_menu_tvw_group Where FClass='Bill' And FParentID=" & iFormMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    sSql = "Select Count(*) from t_m_form Where FParentID=" & iFormMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='Bill' And FID=" & iFormMainID)
                            Cnn.Execute("Delete from t_LanguageData Where FKey='t_menu_tvw_group.Bill." & iFormMainID & "' And FClass=1")
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

                Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "R"    'Report
                    ' Prefix R maps to FClass 'Report', and its items are reports in t_r_main.
                    iReportMainID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                    If Cnn.GetSingleValue("Select Count(*) as Exist from t_menu_tvw_group Where FClass='Report' And FParentID=" & iReportMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    sSql = "Select Count(*) from t_r_main Where FParentID=" & iReportMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='Report' And FID=" & iReportMainID)
                            Cnn.Execute("Delete from t_LanguageData Where FKey='t_menu_tvw_group.Report." & iReportMainID & "' And FClass=1")
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

                ' Q and W share one branch because both kinds of group hold rows of t_r_sql_query.
                ' The letter only changes the FClass text and the FQueryType filter.
                Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "Q", Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "W"
                    Dim sClass As String, iTypeID As Short
                    If Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "Q" Then
                        sClass = "Query"
                        iTypeID = 1
                    ElseIf Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "W" Then
                        sClass = "Where"
                        iTypeID = 2
                    End If

                    ' Tag "W5" gives sClass "Where", iTypeID 2 and ID 5.
                    iQueryMainID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                    If Cnn.GetSingleValue("Select Count(*) from t_menu_tvw_group Where FClass='" & sClass & "' And FParentID=" & iQueryMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    ' Filtering on FQueryType keeps query groups and where groups apart even
                    ' though they share a table and may share ID values. "W5" checks FQueryType=2
                    ' And FParentID=5.
                    sSql = "Select Count(*) from t_r_sql_query Where FQueryType=" & iTypeID & " And FParentID=" & iQueryMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='" & sClass & "' And FID=" & iQueryMainID)
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

                Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "P"
                    ' Prefix P maps to FClass 'Para', and its items are parameters in
                    ' t_r_sql_para.
                    iParaMainID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                    If Cnn.GetSingleValue("Select Count(*) from t_menu_tvw_group Where FClass='Para' And FParentID=" & iParaMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    sSql = "Select Count(*) from t_r_sql_para Where FParentID=" & iParaMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='Para' And FID=" & iParaMainID)
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

                Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1) = "N"
                    ' Prefix N maps to FClass 'Nvg', and its items are rows of t_menu_nvg_layer.
                    iNvgMainID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                    If Cnn.GetSingleValue("Select Count(*) from t_menu_tvw_group Where FClass='Nvg' And FParentID=" & iNvgMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    sSql = "Select Count(*) from t_menu_nvg_layer Where FParentID=" & iNvgMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='Nvg' And FID=" & iNvgMainID)
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

                Case Else
                    ' Any other tag is handled as a print-template group. Mid from position 4
                    ' skips a three-character prefix, so a three-character prefix followed by 7
                    ' gives ID 7.
                    iTemplatesMainID = Val(Mid(TreeView1.SelectedNode.Tag, 4))
                    If Cnn.GetSingleValue("Select Count(*) from t_menu_tvw_group Where FClass='UDFPrintTemplate' And FParentID=" & iTemplatesMainID) > 0 Then
                        MsgBox("此组已附有下级组，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                    ' Only t_pnt_form rows with FClass=3 count as items of a template group.
                    sSql = "Select Count(*) from t_pnt_form Where FClass=3 And FParentID=" & iTemplatesMainID
                    If Cnn.GetSingleValue(sSql) = 0 Then
                        If MsgBox("确定删除选定类别组？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Cnn.Execute("Delete From t_menu_tvw_group Where FClass='UDFPrintTemplate' And FID=" & iTemplatesMainID)
                            btnRefresh_Click(btnRefresh, e)
                        End If
                    Else
                        MsgBox("此组下已存在资料，无法删除！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    End If

            End Select

        Catch ex As Exception
            ' Any error from a query, a delete or the refresh is shown in a critical message box
            ' and ends the handler. A failure before the refresh leaves the tree as it was.
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "提示")
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilding discards every TreeNode, so expanded state and selection are carried across the
    ''' reload as Tag values only. Other members of the form can call this to redraw the tree after
    ''' changing groups.
    ''' </summary>
    Friend Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim Nodes() As String
        Dim SelectTag As String
        Dim i As Integer, oNode As TreeNode
        ' The tag is saved before Clear because the node objects themselves do not survive the
        ' reload. The test reads as (SelectedNode Is Nothing) = False.
        If TreeView1.SelectedNode Is Nothing = False Then SelectTag = TreeView1.SelectedNode.Tag

        ' Nodes starts as Nothing and is filled ByRef. It stays Nothing when no root node is
        ' expanded.
        Call GetExpandedNodes(TreeView1.Nodes, Nodes)

        TreeView1.Nodes.Clear()
        ' Nodes.Item(0) below requires LoadRoot to add at least one root node.
        LoadRoot()
        ' Nodes stays Nothing when no node was expanded. In that case nothing is expanded,
        ' and the previous selection is restored, falling back to the first root.
        If Nodes Is Nothing Then
            oNode = GetNode(TreeView1.Nodes, SelectTag)
            If oNode Is Nothing Then oNode = TreeView1.Nodes.Item(0)
            TreeView1.SelectedNode = oNode
        Else

            ' Tags were recorded parent before child, so each parent is expanded before its
            ' descendants are looked up and expanded. Tags no longer present, such as a
            ' just-deleted group, give Nothing and are skipped.
            For i = 0 To UBound(Nodes)
                oNode = GetNode(TreeView1.Nodes, Nodes(i))
                If oNode Is Nothing = False Then oNode.Expand()
            Next

            oNode = GetNode(TreeView1.Nodes, SelectTag)

            ' If the old selection is gone, the selection left by the reload is kept, and failing
            ' that the first root is selected.
            If oNode Is Nothing Then oNode = TreeView1.SelectedNode
            If oNode Is Nothing Then oNode = TreeView1.Nodes.Item(0)
            TreeView1.SelectedNode = oNode
        End If

    End Sub
    ''' <summary>
    ''' Depth-first pre-order search over the whole subtree. It returns the first node whose Tag
    ''' equals nodeTag, or Nothing if none matches. With duplicate tags, the node met first wins.
    ''' </summary>
    Private Function GetNode(ByVal Nodes As TreeNodeCollection, ByVal nodeTag As String) As TreeNode
        Dim FindNode As TreeNode
        For Each xNode As TreeNode In Nodes
            If xNode.Tag = nodeTag Then
                FindNode = xNode
                Exit For
            Else
                ' Recursing into each non-matching node's children means a child is found before
                ' the node's later siblings are checked.
                FindNode = GetNode(xNode.Nodes, nodeTag)
                If Not FindNode Is Nothing Then
                    FindNode = FindNode
                    Exit For
                End If
            End If
        Next
        GetNode = FindNode
    End Function
    ''' <summary>
    ''' Appends, parent before child, the tags of expanded nodes. It only descends into expanded
    ''' nodes, so an expanded node beneath a collapsed parent is not recorded.
    ''' </summary>
    Private Sub GetExpandedNodes(ByVal Nodes As Windows.Forms.TreeNodeCollection, ByRef ExpandedNodeArr As String())
        Dim Index As Integer
        Dim Node As TreeNode
        For Each Node In Nodes
            If Node.IsExpanded Then
                If ExpandedNodeArr Is Nothing Then
                    ' The first hit creates a one-element array at index 0.
                    ReDim Preserve ExpandedNodeArr(0)
                    Index = 0
                Else
                    ' Later hits grow the array by one. For example, at length 2, ReDim Preserve
                    ' to upper bound 2 gives length 3, and the new tag goes to index 2.
                    Index = ExpandedNodeArr.Length
                    ReDim Preserve ExpandedNodeArr(ExpandedNodeArr.Length)
                End If
                ExpandedNodeArr(Index) = Node.Tag
                ' The same array is passed on ByRef, so tags from deeper levels follow their
                ' parent in one flat list.
                GetExpandedNodes(Node.Nodes, ExpandedNodeArr)
            End If
        Next
    End Sub
End Class
