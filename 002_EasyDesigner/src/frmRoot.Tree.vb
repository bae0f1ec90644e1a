Imports Easy.Win

Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kinds of design objects shown under the root: the tag letter, the caption and the FClass of
    ''' their groups in t_menu_tvw_group. The other code reads a node's kind from the first letter
    ''' of its Tag and the group ID from the rest ("T12": bill templates of group 12; "T0": the
    ''' templates outside any group).
    ''' </summary>
    Private Shared ReadOnly Kinds(,) As String = { _
        {"B", "基础资料", "Basic"}, _
        {"A", "辅助资料", "Ass"}, _
        {"T", "单据模板", "Bill"}, _
        {"Q", "数据查询", "Query"}, _
        {"W", "查询条件", "Where"}, _
        {"P", "查询参数", "Para"}, _
        {"R", "报表", "Report"}, _
        {"N", "图形导航", "Nvg"}}

    ''' <summary>
    ''' Grid gets its connection before the tree is built, because selecting a node below fires
    ''' TreeView1_AfterSelect, and that handler queries through Grid at once.
    ''' </summary>
    Private Sub frmRoot_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Grid.Connection = Cnn
        Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        LoadRoot()
        If TreeView1.Nodes.Count > 0 Then
            TreeView1.Nodes(0).Expand()
            ' Kinds is never empty, so the root always has a first child. Selecting it (the
            ' basic-data node, Tag "B0") fills the grid with the basic-data classes that sit
            ' outside any group.
            TreeView1.SelectedNode = TreeView1.Nodes(0).Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Builds the tree: one root, a node per kind with its groups below it, and the print
    ''' templates by kind of owner (M0 bills, M1 reports, M2 basic-data classes, M3 free
    ''' templates with their groups "M3_" + ID).
    ''' </summary>
    Private Sub LoadRoot()
        ' The root's caption is the account database name. Its empty Tag matches no kind in
        ' TreeView1_AfterSelect, so selecting the root leaves an empty grid.
        Dim Root As TreeNode = TreeView1.Nodes.Add(EasyUser.AccountDBName)
        Root.Tag = ""
        Dim Node As TreeNode
        ' The kind nodes are added in the row order of Kinds. The print-template node is added
        ' right after reports, so it sits between reports and graphic navigation.
        For i As Integer = 0 To Kinds.GetUpperBound(0)
            Node = Root.Nodes.Add(Kinds(i, 1))
            ' Group ID 0 in the Tag means items outside any group. The same 0 is passed to
            ' AddGroups as the parent, so only top-level groups are attached here.
            Node.Tag = Kinds(i, 0) & "0"
            AddGroups(Node, Kinds(i, 2), Kinds(i, 0), "", 0)
            If Kinds(i, 0) = "R" Then AddPrintNodes(Root)
        Next
    End Sub

    ''' <summary>
    ''' Builds the group tree depth-first. Each group's FID becomes the FParentID for the next
    ''' query, and recursion stops at a group with no child rows.
    ''' </summary>
    Private Sub AddGroups(ByVal ParentNode As TreeNode, ByVal FClass As String, ByVal Prefix As String, ByVal Separator As String, ByVal ParentID As Integer)
        Dim dt As DataTable = Cnn.GetDataTable("Select FID,FName from t_menu_tvw_group Where FClass='" & FClass & "' And FParentID=" & ParentID & " Order by FCode")
        For Each dr As DataRow In dt.Rows
            ' Appending "" turns a null FName into an empty caption instead of failing on DBNull.
            Dim Node As TreeNode = ParentNode.Nodes.Add(dr("FName") & "")
            ' For kind nodes the separator is empty, so prefix "T" and FID 12 give "T12". For free
            ' print templates, "M3", "_" and 5 give "M3_5".
            Node.Tag = Prefix & Separator & dr("FID")
            AddGroups(Node, FClass, Prefix, Separator, dr("FID"))
        Next
    End Sub

    ''' <summary>
    ''' Each print-template Tag puts the owner class in its second character. Bill, report and
    ''' basic-data owners add ",|" and the owner ID, which TreeView1_AfterSelect splits on "|".
    ''' </summary>
    Private Sub AddPrintNodes(ByVal Root As TreeNode)
        Dim PrintNode As TreeNode = Root.Nodes.Add("打印模板")
        PrintNode.Tag = "M"
        Dim Node As TreeNode
        Node = PrintNode.Nodes.Add("单据打印模板")
        Node.Tag = "M0"
        For Each dr As DataRow In Cnn.GetDataTable("Select FTemplateID,FTemplateName from t_m_form Where FClass=0 Order by FIndex").Rows
            ' For example, bill template ID "X1" gives the Tag "M0,|X1".
            Node.Nodes.Add(dr("FTemplateName") & "").Tag = "M0,|" & dr("FTemplateID")
        Next
        Node = PrintNode.Nodes.Add("报表打印模板")
        Node.Tag = "M1"
        For Each dr As DataRow In Cnn.GetDataTable("Select FReportID,FReportName from t_r_main Order by FIndex").Rows
            Node.Nodes.Add(dr("FReportName") & "").Tag = "M1,|" & dr("FReportID")
        Next
        Node = PrintNode.Nodes.Add("基础资料打印模板")
        Node.Tag = "M2"
        For Each dr As DataRow In Cnn.GetDataTable("Select FItemClassID,FName from t_ItemClass Order by FIndex").Rows
            Node.Nodes.Add(dr("FName") & "").Tag = "M2,|" & dr("FItemClassID")
        Next
        Node = PrintNode.Nodes.Add("自定义打印模板")
        Node.Tag = "M3"
        ' Free print templates reuse the group table under FClass "UDFPrintTemplate", with "_"
        ' keeping the class digit apart from the group ID.
        AddGroups(Node, "UDFPrintTemplate", "M3", "_", 0)
    End Sub

    ''' <summary>
    ''' Lists the objects of the selected node in Grid; the columns the other code reads (IDs,
    ''' FClass, FParentID, FQueryType, FReportStyle …) are loaded, the keys hidden where a name
    ''' shows.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim Tag As String = e.Node.Tag & ""
        ' Val reads the leading number after the kind letter. "T12" gives 12, and "T0" or the
        ' root's empty Tag gives 0. Print-template kinds do not use this value.
        Dim ID As Integer = Val(Mid(Tag, 2))
        Dim SQL As String = ""
        ' Every selection rebuilds the grid from scratch. The update table and order column are
        ' cleared, and dragging falls back to columns only, so only kinds that call SetOrder can
        ' reorder rows.
        Grid.Cols.Clear()
        Grid.UpdateTableName = ""
        Grid.DataOrderColumn = ""
        Grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Columns
        Select Case Strings.Left(Tag, 1)
            Case "B"
                AddCol("FItemClassID", "内码", 80, True)
                AddCol("FName", "名称", 160)
                AddCol("FSQLTableName", "数据表", 140)
                AddCol("FComment", "说明", 200)
                AddCol("FParentID", "", 0)
                AddCol("FIndex", "", 0)
                SetOrder("t_ItemClass")
                SQL = "Select FItemClassID,FName,FSQLTableName,FComment,FParentID,FIndex from t_ItemClass Where FParentID=" & ID & " Order by FIndex"
            Case "A"
                AddCol("FTypeID", "代码", 100, True)
                AddCol("FName", "名称", 160)
                AddCol("FComment", "说明", 200)
                AddCol("FParentID", "", 0)
                AddCol("FIndex", "", 0)
                SetOrder("t_SubMesType")
                SQL = "Select FTypeID,FName,FComment,FParentID,FIndex from t_SubMesType Where FParentID=" & ID & " Order by FIndex"
            Case "T"
                AddCol("FTemplateID", "代码", 100, True)
                AddCol("FTemplateName", "名称", 180)
                AddCol("FClassName", "类别", 80)
                AddCol("FUpdateTableName", "数据表", 120)
                AddCol("FComment", "说明", 200)
                AddCol("FModiDate", "修改日期", 130)
                AddCol("FClass", "", 0)
                AddCol("FParentID", "", 0)
                AddCol("FIndex", "", 0)
                SetOrder("t_m_form")
                SQL = "Select FTemplateID,FTemplateName,case FClass when 0 then '单据' when 1 then '基础资料' else '菜单' end as FClassName,FUpdateTableName,FComment,FModiDate,FClass,FParentID,FIndex from t_m_form Where FParentID=" & ID & " Order by FIndex"
            ' Queries and query conditions share t_r_sql_query and differ only in FQueryType, 1
            ' for Q and 2 for W. These are the same numbers used as lock-key prefixes when opening
            ' them.
            Case "Q", "W"
                AddCol("FQueryID", "代码", 100, True)
                AddCol("FQueryName", "名称", 180)
                AddCol("FComment", "说明", 200)
                AddCol("FModiDate", "修改日期", 130)
                AddCol("FQueryType", "", 0)
                AddCol("FParentID", "", 0)
                SQL = "Select FQueryID,FQueryName,FComment,FModiDate,FQueryType,FParentID from t_r_sql_query Where FQueryType=" & IIf(Strings.Left(Tag, 1) = "Q", 1, 2) & " And FParentID=" & ID & " Order by FIndex"
            Case "P"
                AddCol("FQueryID", "代码", 100, True)
                AddCol("FQueryName", "名称", 180)
                AddCol("FComment", "说明", 200)
                AddCol("FModiDate", "修改日期", 130)
                AddCol("FQueryType", "", 0)
                AddCol("FParentID", "", 0)
                SQL = "Select FQueryID,FQueryName,FComment,FModiDate,FQueryType,FParentID from t_r_sql_para Where FParentID=" & ID & " Order by FIndex"
            Case "R"
                AddCol("FReportID", "代码", 100, True)
                AddCol("FReportName", "名称", 180)
                AddCol("FComment", "说明", 200)
                AddCol("FReportStyle", "", 0)
                AddCol("FParentID", "", 0)
                AddCol("FIndex", "", 0)
                SetOrder("t_r_main")
                SQL = "Select FReportID,FReportName,FComment,FReportStyle,FParentID,FIndex from t_r_main Where FParentID=" & ID & " Order by FIndex"
            Case "M"
                AddCol("FFormatID", "代码", 100)
                AddCol("FFormatName", "名称", 180)
                AddCol("FComment", "说明", 200)
                AddCol("FClass", "", 0)
                AddCol("FParentID", "", 0)
                ' The bare "M" node has a one-character Tag, so SQL stays empty and the grid is
                ' cleared.
                If Tag.Length >= 2 Then
                    ' The second character of the Tag is the print class 0–3.
                    Dim FormatClass As Integer = Val(Mid(Tag, 2, 1))
                    Dim ParentID As String
                    ' For class 3 the group ID begins at the fourth character. "M3_5" gives "5",
                    ' and the bare "M3" gives Val("") = 0, so ungrouped free templates match
                    ' FParentID "0".
                    If FormatClass = 3 Then
                        ParentID = CStr(Val(Mid(Tag, 4)))
                    Else
                        ParentID = EasyFC.GetSubString(Tag, "|", 2)
                    End If
                    ' FParentID is compared as quoted text here, so the owner ID is encoded before
                    ' being placed in the SQL. Rows with the same FIndex are ordered by FFormatID.
                    SQL = "Select FFormatID,FFormatName,FComment,FClass,FParentID from t_pnt_form Where FClass=" & FormatClass & " And FParentID='" & EasyFC.SQLEncode(ParentID) & "' Order by FIndex,FFormatID"
                End If
            Case "N"
                AddCol("FLayerID", "代码", 100, True)
                AddCol("FLayerName", "名称", 180)
                AddCol("FComment", "说明", 200)
                AddCol("FModiDate", "修改日期", 130)
                AddCol("FParentID", "", 0)
                AddCol("FIndex", "", 0)
                SetOrder("t_menu_nvg_layer")
                SQL = "Select FLayerID,FLayerName,FComment,FModiDate,FParentID,FIndex from t_menu_nvg_layer Where FParentID=" & ID & " Order by FIndex"
        End Select
        ' With no query, an empty DataTable is filled so that rows from the previous node do not
        ' stay on screen.
        If SQL = "" Then
            Grid.SourceString = ""
            Grid.Fill(New DataTable)
        Else
            Grid.SourceString = SQL
            Grid.Retrieve()
        End If
    End Sub

    ''' <summary>
    ''' A width of 0 or less hides the column but still loads it. Open and copy-code read hidden
    ''' fields such as FClass and FReportStyle from the current row this way.
    ''' </summary>
    Private Sub AddCol(ByVal FieldName As String, ByVal Caption As String, ByVal Width As Integer, Optional ByVal DBKey As Boolean = False)
        Dim Col As EasyGrid.Column = Grid.Cols.Add
        Col.FieldName = FieldName
        Col.Name = FieldName
        Col.Caption = Caption
        ' Key columns are also marked for update, so a row write can locate its record by them. No
        ' column is editable in the grid.
        Col.DBKey = DBKey
        Col.Update = DBKey
        Col.AllowEditing = False
        If Width > 0 Then
            Col.Width = Width
        Else
            Col.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Dragging rows writes their new order to FIndex of the listed table (Grid_AfterDragRow); the
    ''' rows are updated in place, as only their keys and FIndex are loaded for writing.
    ''' </summary>
    Private Sub SetOrder(ByVal TableName As String)
        ' Must run after AddCol("FIndex"), since the last line looks that column up by name. Each
        ' caller adds FIndex before calling this.
        Grid.UpdateTableName = TableName
        Grid.DataOrderColumn = "FIndex"
        ' Row dragging is enabled only here. Grid_AfterDragRow then saves the new order.
        Grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Both
        Grid.AllowUpdate = True
        Grid.Modification = EasyGrid.ModificationEnum.Update
        Grid.Cols("FIndex").Update = True
    End Sub

End Class
