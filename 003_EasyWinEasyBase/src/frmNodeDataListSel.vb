' Shows the records of one item class as a tree of parent nodes beside a grid. A user can pick
' records, which are handed back in ReturnDt, or add, edit, delete, disable, enable, approve and
' unapprove them on grid rows or on the tree node that was right-clicked. Load reads the local
' options, builds the grid columns and the base query into SourceString, adds the root node and
' selects it, which drives TreeView1_AfterSelect to append filters and retrieve. Every later query
' restarts from SourceString, so it must stay free of node filters and ordering. ActiveName tells
' each command whether its target is the tree node or the grid rows. The table t_itemgroup gets
' fixed columns and the node routines of ModBase.
Imports Easy.Win.DB
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyWhere

Public Class frmNodeDataListSel

    ''' <summary>
    ''' Compared case-insensitively with "t_itemgroup" throughout; that value switches the form to
    ''' fixed group columns and to node add and delete. It is also part of the local keys that store
    ''' the form size and state.
    ''' </summary>
    Friend TableName As String                  '表名
    ''' <summary>
    ''' Filters t_ItemPropDesc and t_ItemGroup, feeds FastFilter1 and EasyWhere, keys the local
    ''' settings and grid layout, and is passed to every ModBase operation.
    ''' </summary>
    Friend ItemClassID As String              '类ID
    Friend ItemClassName As String              '类名称
    ''' <summary>
    ''' Code matched against FCode on the first retrieval: scrolled to when everything is retrieved,
    ''' or the only row fetched when the first retrieval is suppressed.
    ''' </summary>
    Friend LocationCode As String               '显示的数据节点
    ''' <summary>
    ''' Starts as None and is resolved once from RetrieveAtOpen on the first AfterSelect; later
    ''' openings keep the resolved value.
    ''' </summary>
    Friend RetrieveAtOpenType As RetrieveAtOpenEnum '触发查询方式
    Friend RetrieveAtOpen As Boolean            '打开窗口就查询

    ''' <summary>
    ''' Appended in parentheses to the tree-driven query and to the search query, ahead of every
    ''' other filter.
    ''' </summary>
    Friend FixedAttachFilter As String         '附加过滤
    Friend TempAttachFilter As String          '临时附加过滤

    ''' <summary>
    ''' When False, every tree and search query adds FDisabled=0 and disabled rows are removed from
    ''' the grid instead of being painted red.
    ''' </summary>
    Private ShowDisabled As Boolean             '显示禁用
    ''' <summary>
    ''' When True, a non-root node lists all records whose FNodeKey starts with the node's key; when
    ''' False only records whose FParentID equals the node's FID.
    ''' </summary>
    Private ShowAllLever As Boolean             '显示所有子记录
    ''' <summary>
    ''' Makes BuildGrid select FFullName instead of FName for the own name column and for lookups
    ''' into the same table; changing it needs BuildGrid to run again.
    ''' </summary>
    Private ShowNodeDataFullPath As Boolean     '显示数据全名

    ''' <summary>
    ''' Shows or hides the approve and unapprove commands, both at build time and in each context
    ''' menu.
    ''' </summary>
    Friend CheckActive As Boolean               '支持审批
    Friend ManageEnable As Boolean              '管理功能
    ''' <summary>
    ''' A manager gets no select command, and a double click edits instead of selecting.
    ''' </summary>
    Friend Manager As Boolean                     '是管理员

    Friend NodeKeyLength As String              '每级长度
    ''' <summary>
    ''' Value 2 adds a viewable-users filter on this table to the grid query; any value above 0 adds
    ''' the same kind of filter when tree children are loaded.
    ''' </summary>
    Friend RecordViewProtect As Integer         '历史查看限制

    ''' <summary>
    ''' Parts separated by '+', each either a column of the tree query or literal text; split into
    ''' texts at load.
    ''' </summary>
    Friend GroupNodeFormat As String

    ''' <summary>
    ''' Pieces of GroupNodeFormat, left unset when that format is empty; AfterExpand reads them only
    ''' when the format is non-empty.
    ''' </summary>
    Private texts() As String

    ''' <summary>
    ''' Base select with joins and view-protection filters but no node filter and no ordering; each
    ''' retrieval and the final selection append their own clauses to it.
    ''' </summary>
    Private SourceString As String
    ''' <summary>
    ''' Result of cmdSelect_Click: the SourceString rows of the chosen FIDs; stays Nothing if the
    ''' form closes without a selection.
    ''' </summary>
    Public ReturnDt As DataTable

    ''' <summary>
    ''' "TreeView" after a right-click on the tree, "" otherwise; a command that finds "TreeView"
    ''' acts on the selected node and resets the value so the next toolbar click targets the grid.
    ''' </summary>
    Private ActiveName As String                          '调用的源

    ''' <summary>
    ''' Starts from the quick filter's parameters and is replaced by EasyWhere's after each search,
    ''' so the search dialog reopens with the last values.
    ''' </summary>
    Private FilterParameters As ParameterCollection                '快速过滤器的参数集
    ''' <summary>
    ''' Where text, its readable description and the ordering last taken from ModMain.EasyWhere;
    ''' AfterSelect and cmdSearch refresh them, and Grid_RetrieveEnd shows the description in the
    ''' status bar.
    ''' </summary>
    Private AttachWhereString As String               '附属条件
    Private AttachFilterDesc As String                  '附加过滤条件描述
    Private OrderByString As String                '排序字段

    ''' <summary>
    ''' The order matters: options are read before BuildGrid because ShowNodeDataFullPath shapes the
    ''' select, and BuildGrid runs before the tree exists because selecting the root retrieves
    ''' through SourceString. texts must be split before AddRoot, whose Expand loads children
    ''' formatted with it.
    ''' </summary>
    Private Sub frmNodeDataListSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
        stbUserName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName
        If EasyUser.AccountAction Then
            stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        End If
        stbAccountName.Visible = EasyUser.AccountAction

        Me.Text = EasyUser.GetLanguageText("Basic.Basic", "基础资料") & "-" & Me.ItemClassName

        Grid.SynLoadImage = True

        cmdNew.Text = EasyUser.GetLanguageText("Basic.FrmBasicNodeManager.StringAdd", "新增") & Me.ItemClassName
        cmdEdit.Text = EasyUser.GetLanguageText("Basic.FrmBasicNodeManager.StringEdit", "修改") & Me.ItemClassName
        cmdEdit2.Text = cmdEdit.Text
        cmdDelete.Text = EasyUser.GetLanguageText("Basic.FrmBasicNodeManager.StringDelete", "删除") & Me.ItemClassName
        cmdDelete2.Text = cmdDelete.Text

        ' Without management rights every editing command is disabled here; their visibility is
        ' still changed later by the context menus.
        If Not Me.ManageEnable Then
            cmdNew.Enabled = False
            cmdEdit.Enabled = False
            cmdEdit2.Enabled = False
            cmdDisable.Enabled = False
            cmdDelete.Enabled = False
            cmdDelete2.Enabled = False
            cmdUnDisable.Enabled = False
            cmdCheck.Enabled = False
            cmdUnCheck.Enabled = False
        End If
        ' The select command appears only for non-managers, which is the mode in which ReturnDt
        ' gets filled.
        cmdSelect.Visible = Not Me.Manager

        ' Stored sizes are read per table name, falling back to the current size; Val turns a
        ' missing or non-numeric value into 0.
        Me.Width = Val(EasyUser.ReadLocalValue("EasyBase-" & Me.TableName & "-FormWidth", Me.Width))
        Me.Height = Val(EasyUser.ReadLocalValue("EasyBase-" & Me.TableName & "-FormHeight", Me.Height))
        Me.WindowState = Val(EasyUser.ReadLocalValue("EasyBase-" & Me.TableName & "-FormWindowState", 0))

        Me.ReadRegOption()

        ' The group table has no quick filter; with FastFilter1 hidden, AfterSelect skips reading
        ' filter values.
        If LCase(Me.TableName) <> "t_itemgroup" Then
            Me.FastFilter1.QueryID = Me.ItemClassID
            Me.FastFilter1.InitFastFilter()
            Me.FilterParameters = Me.FastFilter1.Parameters
        Else
            Me.FastFilter1.Visible = False
        End If

        ' Grid and tree read through CnnAccount, while metadata, lookups and the final selection
        ' go through CnnMain; the two differ when a historical account is open, which blocks
        ' editing.
        Me.Grid.Connection = CnnAccount

        BuildGrid()

        If Me.GroupNodeFormat <> "" Then
            texts = Split(Me.GroupNodeFormat, "+")
        End If

        AddRoot()

        ' Selecting the root raises AfterSelect with TreeView1.Tag still empty, so the first
        ' retrieval follows RetrieveAtOpenType rather than the node.
        Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid columns and SourceString. For ordinary tables each row of t_ItemPropDesc,
    ''' images and documents excluded and ordered by FIndex, becomes the column with the same index,
    ''' so column i always matches row i. A column is either a plain field of the table, a lookup
    ''' through a left join, or an SQL expression taken from FExpress.
    ''' </summary>
    Private Sub BuildGrid()
        Grid.Cols.Clear()

        Dim i As Int32
        Dim sSelect, sFrom, sFilter As String
        Dim sSrcTable, sDisplayField As String
        Dim dt As DataTable
        Dim funstring As String
        Dim dataType As Object
        Dim level As Object
        ' Group table: five fixed columns, with FID, FParentID and FNodeKey hidden, and no search,
        ' disable or approve commands.
        If LCase(Me.TableName) = "t_itemgroup" Then
            Me.cmdSearch.Visible = False
            Me.cmdDisable.Visible = False
            Me.cmdUnDisable.Visible = False
            Me.cmdCheck.Visible = False
            Me.cmdUnCheck.Visible = False

            With Grid.Cols.Add
                .FieldName = "FID"
                .FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                .Visible = False
                .Visible2 = False

                .Caption = "内码"
            End With

            With Grid.Cols.Add
                .FieldName = "FParentID"
                .FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                .Visible = False
                .Visible2 = False
                .Caption = "上级组"
            End With

            With Grid.Cols.Add
                .FieldName = "FNodeKey"
                .Visible = False
                .Visible2 = False
                .Caption = "上级组代码"
            End With

            With Grid.Cols.Add
                .FieldName = "FCode"
                .Caption = "代码"
            End With

            With Grid.Cols.Add
                .FieldName = "FName"
                .Caption = "名称"
            End With

            ' The grid gets the ordered copy for immediate use, while SourceString stays unordered
            ' so conditions can still be appended; its " Where " makes later code join new
            ' conditions with " And ".
            SourceString = "Select * from t_ItemGroup Where FItemClassID='" & Replace(Me.ItemClassID, "'", "''") & "'"
            Grid.SourceString = "Select * from t_ItemGroup Where FItemClassID='" & Replace(Me.ItemClassID, "'", "''") & "' Order by FCode"
        Else
            Me.cmdCheck.Visible = Me.CheckActive
            Me.cmdUnCheck.Visible = Me.CheckActive

            sSelect = "Select "
            sFrom = "From " & Me.TableName

            ' Metadata is read from CnnMain with the class ID quoted, doubling single quotes.
            dt = CnnMain.GetDataTable("Select * from t_ItemPropDesc Where FItemClassID='" & Replace(Me.ItemClassID, "'", "''") & "' and FDataType<>'图像' and FDataType<>'文档' Order by FIndex")
            Grid.Cols.Clear()
            Grid.ShowFooter = False
            For i = 0 To dt.Rows.Count - 1
                Grid.Cols.Add()

                ' No "sql:" in FExpress means a stored column: plain when FSrcTable is empty or
                ' FSrcField is "fname", otherwise a lookup. Example: FSQLColumnName "FUnitID",
                ' FSrcTable "t_Unit", FSrcField "FID", FDisplayField "FName" selects
                ' FUnitID_FID.FName As FUnitID_FName through a join aliased FUnitID_FID.
                If InStr(LCase(dt.Rows(i).Item("FExpress")), "sql:") = 0 Then
                    If Trim(EasyFC.IsNull(dt.Rows(i).Item("FSrcTable"), "", "", False)) = "" OrElse LCase(Trim(dt.Rows(i).Item("FSrcField"))) = "fname" Then
                        If ShowNodeDataFullPath Then
                            ' With full paths on, the own name column reads FFullName but keeps
                            ' the alias FName so grid field names stay the same.
                            If LCase(Trim(dt.Rows(i).Item("FSQLColumnName"))) = "fname" Then
                                sSelect = sSelect & TableName & ".FFullName as FName,"
                            Else
                                sSelect = sSelect & TableName & "." & dt.Rows(i).Item("FSQLColumnName") & ","
                            End If
                        Else
                            sSelect = sSelect & TableName & "." & dt.Rows(i).Item("FSQLColumnName") & ","
                        End If

                        Grid.Cols.Item(i).FieldName = dt.Rows(i).Item("FSQLColumnName")

                        ' Numeric types are right-aligned and logical types become Boolean
                        ' columns; other types keep the grid defaults.
                        dataType = dt.Rows(i).Item("FDataType")
                        If dataType = "整数" Or dataType = "实数" Or dataType = "货币" Then
                            Grid.Cols.Item(i).TextAlign = EasyGrid.Column.AlignEnum.Right
                        ElseIf dataType = "逻辑" Then
                            Grid.Cols.Item(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                            Grid.Cols.Item(i).TextAlign = EasyGrid.Column.AlignEnum.Left
                        End If
                    Else
                        ' Aliases are built from the column name so two lookups into the same
                        ' source table get distinct join names.
                        sSrcTable = Trim(dt.Rows(i).Item("FSQLColumnName")) & "_" & Trim(dt.Rows(i).Item("FSrcField"))
                        sDisplayField = Trim(dt.Rows(i).Item("FSQLColumnName")) & "_" & Trim(dt.Rows(i).Item("FDisplayField"))
                        If ShowNodeDataFullPath Then
                            ' A lookup into this same table, such as a parent reference, shows
                            ' FFullName when full paths are on; other tables always show their
                            ' FDisplayField.
                            If LCase(Trim(dt.Rows(i).Item("FSrcTable"))) = LCase(Me.TableName) Then
                                sSelect = sSelect & sSrcTable & ".FFullName" & " As " & sDisplayField & ","
                            Else
                                sSelect = sSelect & sSrcTable & "." & dt.Rows(i).Item("FDisplayField") & " As " & sDisplayField & ","
                            End If
                        Else
                            sSelect = sSelect & sSrcTable & "." & dt.Rows(i).Item("FDisplayField") & " As " & sDisplayField & ","
                        End If

                        sFrom = sFrom & " Left Outer Join " & dt.Rows(i).Item("FSrcTable") & " " & sSrcTable & " On " & Me.TableName & "." & dt.Rows(i).Item("FSQLColumnName") & "=" & sSrcTable & "." & dt.Rows(i).Item("FSrcField")
                        ' Each looked-up class except the parent link may restrict rows by its
                        ' FRecordViewProtect in t_ItemClass: 1 requires the referenced record's
                        ' group in that class's group table to be viewable by the current user,
                        ' and 2 requires the referenced record itself to be viewable.
                        If dt.Rows(i).Item("FSQLColumnName") <> "FParentID" Then
                            level = ModMain.CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & Replace(dt.Rows(i).Item("FSrcTable"), "'", "''") & "'")
                            If level = 1 Then
                                sFilter = sFilter & IIf(sFilter = "", " Where ", " And ") & sSrcTable & ".FParentID In (Select FID from " & ModMain.CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FSQLTableName='" & Replace(dt.Rows(i).Item("FSrcTable"), "'", "''") & "'") & " Where dbo.OperateAllow(FViewableUsers," & ModMain.UserID & ")=1)"
                            ElseIf level = 2 Then
                                sFilter = sFilter & IIf(sFilter = "", " Where ", " And ") & "dbo.OperateAllow(" & sSrcTable & ".FViewableUsers," & ModMain.UserID & ")=1"
                            End If
                        End If
                        ' The grid column is bound to the display alias, not to the stored ID
                        ' column.
                        Grid.Cols.Item(i).FieldName = sDisplayField
                    End If
                Else
                    ' The expression runs from after "sql:" up to "local:" when "local:" follows
                    ' it, otherwise to the end. Example: "sql:isnull(A,0)local:x" has "sql:" at 1
                    ' and "local:" at 16, so Mid takes 16-1-4 = 11 characters from position 5,
                    ' giving "isnull(A,0)".
                    If InStr(LCase(dt.Rows(i).Item("FExpress")), "sql:") > InStr(LCase(dt.Rows(i).Item("FExpress")), "local:") Or InStr(LCase(dt.Rows(i).Item("FExpress")), "local:") = 0 Then
                        funstring = Mid(dt.Rows(i).Item("FExpress"), InStr(LCase(dt.Rows(i).Item("FExpress")), "sql:") + 4)
                    Else
                        funstring = Mid(dt.Rows(i).Item("FExpress"), InStr(LCase(dt.Rows(i).Item("FExpress")), "sql:") + 4, InStr(LCase(dt.Rows(i).Item("FExpress")), "local:") - InStr(LCase(dt.Rows(i).Item("FExpress")), "sql:") - 4)
                    End If

                    sSelect = sSelect & funstring & " As " & dt.Rows(i).Item("FSQLColumnName") & ","
                    Grid.Cols.Item(i).FieldName = dt.Rows(i).Item("FSQLColumnName")

                    dataType = dt.Rows(i).Item("FDataType")
                    If dataType = "整数" Or dataType = "实数" Or dataType = "货币" Then
                        Grid.Cols.Item(i).TextAlign = EasyGrid.Column.AlignEnum.Right
                    ElseIf dataType = "逻辑" Then
                        Grid.Cols.Item(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                        Grid.Cols.Item(i).TextAlign = EasyGrid.Column.AlignEnum.Left
                    End If
                End If

                Grid.Cols.Item(i).Caption = dt.Rows(i).Item("FName")
                ' A protected column is shown only when FVisible is set and EasyUser.CheckEnabled
                ' grants its FViewableUsers; an unprotected one follows FVisible alone.
                If dt.Rows(i).Item("FProtect") Then
                    Grid.Cols.Item(i).Visible = Not (Not dt.Rows(i).Item("FVisible") OrElse Not CBool(EasyUser.CheckEnabled(dt.Rows(i).Item("FViewableUsers"), 0)))
                Else
                    Grid.Cols.Item(i).Visible = dt.Rows(i).Item("FVisible")
                End If

                ' FID and FDisabled keep the default Visible2; FCheck copies Visible only when
                ' FPropType is above 0; every other column copies Visible.
                Select Case dt.Rows(i).Item("FSQLColumnName")
                    Case "FID", "FDisabled"
                    Case "FCheck"
                        If dt.Rows(i).Item("FPropType") > 0 Then
                            Grid.Cols.Item(i).Visible2 = Grid.Cols.Item(i).Visible
                        End If
                    Case Else
                        Grid.Cols.Item(i).Visible2 = Grid.Cols.Item(i).Visible
                End Select
            Next i

            ' Level 2 protection on this class itself restricts rows to those whose FViewableUsers
            ' allow the current user.
            If RecordViewProtect = 2 Then
                sFilter = sFilter & IIf(sFilter = "", " Where ", " And ") & "dbo.OperateAllow(" & TableName & ".FViewableUsers," & ModMain.UserID & ")=1"
            End If

            ' The first two columns are hidden whatever their metadata says.
            Grid.Cols.Item(0).Visible = False
            Grid.Cols.Item(1).Visible = False
            ' Left drops the trailing comma from the select list before FROM and the filters are
            ' added.
            SourceString = Strings.Left(sSelect, Len(sSelect) - 1) & " " & sFrom & sFilter
            Grid.SourceString = SourceString
            Grid.UpdateTableName = TableName
        End If

        ' The layout key "EasyBase-Group-" plus the class ID is shared with grid setup, preview
        ' and print, so all four use the same column settings.
        EasyUser.ReadGridSetting(Grid, "EasyBase-Group-" + ItemClassID)
    End Sub

    ''' <summary>
    ''' Clears the tree and adds a single root captioned with the class name. Its empty child gives
    ''' it an expand glyph, and the Expand call immediately raises AfterExpand, which swaps the
    ''' placeholder for real children.
    ''' </summary>
    Private Sub AddRoot()
        Me.TreeView1.Nodes.Clear()

        With Me.TreeView1.Nodes.Add(ItemClassName)
            .ImageIndex = 2
            .SelectedImageIndex = 2
            .Nodes.Add("")
        End With

        Me.TreeView1.Nodes(0).Expand()
    End Sub

    ''' <summary>
    ''' Grid mode collects the FIDs of all selected rows, skipping rows whose FID is not above 0.
    ''' Example: FIDs 3, 0 and 7 give "3,7". Tree mode uses the FID at the front of the node tag.
    ''' Nothing happens when no ID was gathered, so the form stays open.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelect.Click
        Dim nodeString As String = ""
        Dim i As Int32
        Dim position As Int32


        If ActiveName = "" Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    ' A comma is added only between two accepted IDs, so skipped rows leave no
                    ' empty entries.
                    If nodeString <> "" And Val(Grid.Item(i, "Fid", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) > 0 Then
                        nodeString = nodeString & ","
                    End If

                    If Val(Grid.Item(i, "Fid", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) > 0 Then
                        nodeString = nodeString & Trim(Grid.Item(i, "Fid", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                    End If
                End If
            Next i
        Else
            ActiveName = ""
            ' Val stops at the '|' in tags such as "15|0102", giving 15; the untagged root gives
            ' 0.
            nodeString = Val(Me.TreeView1.SelectedNode.Tag)
        End If

        If nodeString <> "" Then
            ' The last case-sensitive " Where " counts as the outer clause unless a " From "
            ' follows it, in which case it belongs to a subquery and a new WHERE is opened.
            ' Example: the group query "Select * from t_ItemGroup Where ..." has no " From " after
            ' its Where, so " And " is used.
            position = InStrRev(SourceString, " Where ", -1, CompareMethod.Binary)
            If position > 0 AndAlso InStr(position + 1, SourceString, " From ") > 0 Then
                position = 0
            End If

            ' The selection re-reads SourceString through CnnMain, so the returned rows ignore
            ' node, quick filter and disabled filters and contain only the requested FIDs.
            ReturnDt = ModMain.CnnMain.GetDataTable(SourceString & IIf(position = 0, " WHERE ", " And ") & TableName & ".FID In (" & nodeString & ")")
            Me.Close()
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdGridSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        ' Saved under the same key BuildGrid reads, so changes apply the next time the form is
        ' built.
        EasyUser.GridSet(Me.Grid, "EasyBase-Group-" & Me.ItemClassID, True, True, True, True)
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        RefreshData()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree while keeping its state: it saves the selected tag and the tags of
    ''' expanded nodes, recreates the root, re-expands each saved tag, and reselects. Setting
    ''' SelectedNode on the fresh tree raises AfterSelect, which reloads the grid.
    ''' </summary>
    Private Sub RefreshData()
        Dim ExpandedNodeArr() As String
        Dim TheNode As TreeNode
        Dim i As Integer
        Dim SelNodeTag As String

        If Not TreeView1.SelectedNode Is Nothing Then
            SelNodeTag = TreeView1.SelectedNode.Tag
        End If

        ' Collected before AddRoot clears the tree; the list holds parents before their children.
        GetExpandedNodes(TreeView1.Nodes, ExpandedNodeArr)

        AddRoot()

        If Not ExpandedNodeArr Is Nothing Then
            ' Expanding parents first lets the search find each child, because AfterExpand only
            ' creates a node's children when it expands.
            For i = 0 To ExpandedNodeArr.Length - 1
                TheNode = GetNode(TreeView1.Nodes, ExpandedNodeArr(i))
                If Not TheNode Is Nothing Then
                    TheNode.Expand()
                End If
            Next i
            ' The previous selection is restored only when some node had been expanded; if its tag
            ' no longer exists, the current selection is kept.
            TheNode = GetNode(TreeView1.Nodes, SelNodeTag)
            If TheNode Is Nothing Then TheNode = TreeView1.SelectedNode
            TreeView1.SelectedNode = TheNode
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that returns the first node whose tag equals nodeTag, or Nothing when
    ''' none does; the function name carries the result through the recursion.
    ''' </summary>
    Private Function GetNode(ByVal Nodes As TreeNodeCollection, ByVal nodeTag As String) As TreeNode
        Dim TmpNode As TreeNode

        For Each TmpNode In Nodes
            If TmpNode.Tag = nodeTag Then
                GetNode = TmpNode
                Exit Function
            End If
            GetNode = GetNode(TmpNode.Nodes, nodeTag)
            If Not GetNode Is Nothing Then Exit Function
        Next
    End Function

    ''' <summary>
    ''' Appends the tags of expanded nodes in pre-order, growing the array by one slot each time;
    ''' the children of collapsed nodes are not visited.
    ''' </summary>
    Private Sub GetExpandedNodes(ByVal Nodes As TreeNodeCollection, ByRef ExpandedNodeArr() As String)
        Dim X As Integer
        Dim TmpNode As TreeNode

        For Each TmpNode In Nodes
            If TmpNode.IsExpanded Then
                ' A Nothing array means no tag has been stored yet, so the first slot is created
                ' at index 0.
                If ExpandedNodeArr Is Nothing Then
                    ReDim Preserve ExpandedNodeArr(0)
                    X = 0
                Else
                    X = ExpandedNodeArr.Length
                    ReDim Preserve ExpandedNodeArr(ExpandedNodeArr.Length)
                End If
                ExpandedNodeArr(X) = TmpNode.Tag
                GetExpandedNodes(TmpNode.Nodes, ExpandedNodeArr)
            End If
        Next
    End Sub

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        ModMain.EasyPrint.Preview("EasyBase-Group-" + ItemClassID, Grid, Me.Text, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        ModMain.EasyPrint.Print("EasyBase-Group-" + ItemClassID, Grid, Me.Text, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True)
    End Sub

    Private Sub cmdSelAll_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelAll.Click
        Dim i As Integer

        For i = 0 To Grid.Rows.Count - 1
            Me.Grid.Rows(i).Selected = True
        Next i
    End Sub

    ''' <summary>
    ''' In grid mode the current row's FID is passed to BasicNodeAdd, in tree mode the node's FID; a
    ''' result above 0 refreshes tree and grid.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNew.Click
        If ActiveName = "" Then
            If ModBase.BasicNodeAdd(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) > 0 Then
                RefreshData()
            End If
        Else
            ActiveName = ""
            If ModBase.BasicNodeAdd(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag))) > 0 Then
                RefreshData()
            End If
        End If
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEdit.Click, cmdEdit2.Click
        If ActiveName = "" Then
            ' A grid edit needs a current row; a True result from BasicNodeEdit refreshes tree and
            ' grid.
            If Grid.Row >= 0 Then
                If ModBase.BasicNodeEdit(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) Then
                    RefreshData()
                End If
            End If
        Else
            ActiveName = ""
            If ModBase.BasicNodeEdit(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag))) Then
                RefreshData()
            End If
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click, cmdDelete2.Click
        ' Editing is refused while the account connection differs from CnnMain, the case the
        ' message calls a historical account; each changing command begins with this check.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If ActiveName = "" Then
            Dim i, reCount As Integer
            Dim reOK As Boolean
            Dim first As Boolean

            ' The selected-row count chooses the path: exactly one uses the single-record prompt
            ' and calls, more than one uses the batch, and zero does nothing.
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    reCount = reCount + 1
                End If
            Next

            ' The single path reads FName and FID with the row argument left out, while the batch
            ' passes each row index i.
            If reCount = 1 Then
                If MsgBox("确定删除""" & Grid.Item(, "FName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    If LCase(Me.TableName) = "t_itemgroup" Then
                        reOK = ModBase.BasicNodeDelete(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), True)
                    Else
                        reOK = ModBase.BasicItemDelete(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), False, True, True)
                    End If
                    If reOK Then
                        RefreshData()
                    End If
                End If
            ElseIf reCount > 1 Then
                ' The batch checks delete rights once for the whole class before asking, instead
                ' of per record.
                If Not EasyUser.CheckEnabledBasicClass(Me.ItemClassID, Easy.Win.EasyUser.Operate1Enum.Delete, LCase(Me.TableName) = "t_itemgroup", True, 0) Then
                    Exit Sub
                End If

                If MsgBox("确定删除选定的" & ItemClassName & "？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    ' Batch flags shared through ModBase: BatchProcessing marks the run,
                    ' CancelBatchProcess is cleared so a call can stop it, and BatchProcessFirst
                    ' is True only for the first selected row.
                    ModBase.BatchProcessing = True               '进入批量处理
                    ModBase.CancelBatchProcess = False
                    reCount = 0
                    For i = 0 To Grid.Rows.Count - 1
                        If Grid.Rows(i).Selected Then
                            If first Then
                                ModBase.BatchProcessFirst = False
                            Else
                                first = True
                                ModBase.BatchProcessFirst = True
                            End If

                            If LCase(Me.TableName) = "t_itemgroup" Then
                                reOK = ModBase.BasicNodeDelete(Me.ItemClassID, Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), False)
                            Else
                                reOK = ModBase.BasicItemDelete(Me.ItemClassID, Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), False, False, True)
                            End If

                            ' A failed record stops the loop only when CancelBatchProcess has been
                            ' set; otherwise the next selected row is tried.
                            If reOK Then
                                reCount = reCount + 1
                            ElseIf ModBase.CancelBatchProcess Then
                                Exit For
                            End If
                        End If
                    Next i

                    ' Rows stay in the grid during the loop, so indexes remain valid; one refresh
                    ' at the end shows the result.
                    If reCount > 0 Then
                        RefreshData()
                    End If

                    ModBase.BatchProcessing = False              '取消批量处理标志

                    ' The count message is skipped when the batch was cancelled.
                    If Not ModBase.CancelBatchProcess Then
                        MsgBox("成功删除" & reCount & "条记录！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                End If
            End If
        Else
            ' Tree mode deletes the node's record after confirming with the node caption.
            ActiveName = ""
            If MsgBox("确定删除""" & Me.TreeView1.SelectedNode.Text & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                Dim reOK As Boolean
                If LCase(Me.TableName) = "t_itemgroup" Then
                    reOK = ModBase.BasicNodeDelete(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag)), True)
                Else
                    reOK = ModBase.BasicItemDelete(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag)), False, True, True)
                End If
                If reOK Then
                    RefreshData()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disabling calls BasicItemDelete with True as its third argument and, unlike deletion,
    ''' updates rows in place instead of refreshing the whole tree.
    ''' </summary>
    Private Sub cmdDisable_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDisable.Click
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If ActiveName = "" Then
            Dim i, reCount As Integer
            Dim first As Boolean

            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    reCount = reCount + 1
                End If
            Next

            If reCount = 1 Then
                If MsgBox("确定禁用""" & Grid.Item(, "FName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    If ModBase.BasicItemDelete(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), True, True, True) Then
                        ' With disabled rows shown, the row is re-read and painted red; otherwise
                        ' it is removed from the grid.
                        If Me.ShowDisabled Then
                            Me.Grid.RetrieveRow(Me.Grid.Row, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(Me.Grid.Row, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                            Me.Grid.Rows(Me.Grid.Row).Style.ForeColor = Color.Red
                        Else
                            Me.Grid.Rows.Delete()
                        End If
                    End If
                End If
            ElseIf reCount > 1 Then
                If Not EasyUser.CheckEnabledBasicClass(Me.ItemClassID, Easy.Win.EasyUser.Operate1Enum.LogicDelete, False, True, 0) Then
                    Exit Sub
                End If

                If MsgBox("确定禁用选定的" & ItemClassName & "？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    ModBase.BatchProcessing = True               '进入批量处理
                    ModBase.CancelBatchProcess = False
                    reCount = 0
                    For i = 0 To Grid.Rows.Count - 1
                        ' The loop bound was fixed when the loop began, and rows removed below
                        ' shrink the grid, so this guard ends the loop once the index passes the
                        ' last row.
                        If i >= Grid.Rows.Count Then Exit For

                        If Grid.Rows(i).Selected Then
                            If first Then
                                ModBase.BatchProcessFirst = False
                            Else
                                first = True
                                ModBase.BatchProcessFirst = True
                            End If
                            If ModBase.BasicItemDelete(Me.ItemClassID, Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), True, False, True) Then
                                If Me.ShowDisabled Then
                                    Me.Grid.RetrieveRow(i, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                    Me.Grid.Rows(i).Style.ForeColor = Color.Red
                                Else
                                    ' Stepping i back makes the next pass read the row that moved
                                    ' up into the removed slot.
                                    Me.Grid.Rows.Delete(i)
                                    i = i - 1
                                End If
                                reCount = reCount + 1
                            ElseIf ModBase.CancelBatchProcess Then
                                Exit For
                            End If
                        End If
                    Next i

                    ModBase.BatchProcessing = False              '取消批量处理标志

                    If Not ModBase.CancelBatchProcess Then
                        MsgBox("成功禁用" & reCount & "条记录！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                End If
            End If
        Else
            ActiveName = ""
            If MsgBox("确定禁用""" & Me.TreeView1.SelectedNode.Text & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                If ModBase.BasicItemDelete(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag)), True, True, True) Then
                    Me.cmdRefresh_Click(Me.cmdRefresh, Nothing)                          '刷新列表
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enabling calls BasicItemUnDelete; successful rows are re-read and painted black, and the
    ''' batch is gated by the same LogicDelete right that disabling uses.
    ''' </summary>
    Private Sub cmdUnDisable_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnDisable.Click
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If ActiveName = "" Then
            Dim i, reCount As Integer
            Dim first As Boolean

            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    reCount = reCount + 1
                End If
            Next

            If reCount = 1 Then
                If MsgBox("确定启用""" & Grid.Item(, "FName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    If ModBase.BasicItemUnDelete(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) Then
                        Me.Grid.RetrieveRow(Me.Grid.Row, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(Me.Grid.Row, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                        Me.Grid.Rows(Me.Grid.Row).Style.ForeColor = Color.Black
                    End If
                End If
            ElseIf reCount > 1 Then
                If Not EasyUser.CheckEnabledBasicClass(Me.ItemClassID, Easy.Win.EasyUser.Operate1Enum.LogicDelete, False, True, 0) Then
                    Exit Sub
                End If

                If MsgBox("确定启用选定的" & ItemClassName & "？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    ModBase.BatchProcessing = True               '进入批量处理
                    ModBase.CancelBatchProcess = False
                    reCount = 0
                    For i = 0 To Grid.Rows.Count - 1
                        If Grid.Rows(i).Selected Then
                            If first Then
                                ModBase.BatchProcessFirst = False
                            Else
                                first = True
                                ModBase.BatchProcessFirst = True
                            End If
                            If ModBase.BasicItemUnDelete(Me.ItemClassID, Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) Then
                                Me.Grid.RetrieveRow(i, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                Me.Grid.Rows(i).Style.ForeColor = Color.Black
                                reCount = reCount + 1
                            ElseIf ModBase.CancelBatchProcess Then
                                Exit For
                            End If
                        End If
                    Next i

                    ModBase.BatchProcessing = False              '取消批量处理标志

                    If Not ModBase.CancelBatchProcess Then
                        MsgBox("成功启用" & reCount & "条记录！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                End If
            End If
        Else
            ActiveName = ""
            If MsgBox("确定启用""" & Me.TreeView1.SelectedNode.Text & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                If ModBase.BasicItemUnDelete(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag))) Then
                    Me.cmdRefresh_Click(Me.cmdRefresh, Nothing)                          '刷新列表
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Approval re-reads each approved row so its check columns update; the tree path passes True
    ''' and the batch passes False as the last argument of BasicItemCheck.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheck.Click
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If ActiveName = "" Then
            Dim i, reCount As Integer
            Dim reOK As Boolean
            Dim first As Boolean

            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    reCount = reCount + 1
                End If
            Next

            If reCount = 1 Then
                If MsgBox("确定审批""" & Grid.Item(, "FName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    reOK = ModBase.BasicItemCheck(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                    If reOK Then
                        Me.Grid.RetrieveRow(Me.Grid.Row, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(Me.Grid.Row, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                    End If
                End If
            ElseIf reCount > 1 Then
                If Not EasyUser.CheckEnabledBasicClass(Me.ItemClassID, Easy.Win.EasyUser.Operate1Enum.Check, False, True, 0) Then
                    Exit Sub
                End If

                If MsgBox("确定审批选定的" & ItemClassName & "？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    ModBase.BatchProcessing = True               '进入批量处理
                    ModBase.CancelBatchProcess = False
                    reCount = 0
                    For i = 0 To Grid.Rows.Count - 1
                        If Grid.Rows(i).Selected Then
                            If first Then
                                ModBase.BatchProcessFirst = False
                            Else
                                first = True
                                ModBase.BatchProcessFirst = True
                            End If

                            reOK = ModBase.BasicItemCheck(Me.ItemClassID, Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True), False)
                            If reOK Then
                                Me.Grid.RetrieveRow(i, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                reCount = reCount + 1
                            ElseIf ModBase.CancelBatchProcess Then
                                Exit For
                            End If
                        End If
                    Next i

                    ModBase.BatchProcessing = False              '取消批量处理标志

                    If Not ModBase.CancelBatchProcess Then
                        MsgBox("成功审批" & reCount & "条记录！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                End If
            End If
        Else
            ActiveName = ""
            If MsgBox("确定审批""" & Me.TreeView1.SelectedNode.Text & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                If ModBase.BasicItemCheck(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag)), True) Then
                    Me.cmdRefresh_Click(Me.cmdRefresh, Nothing)                          '刷新列表
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the approval flow with BasicItemUnCheck and the UnCheck right; successful rows are
    ''' re-read in place.
    ''' </summary>
    Private Sub cmdUnCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnCheck.Click
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If ActiveName = "" Then
            Dim i, reCount As Integer
            Dim reOK As Boolean
            Dim first As Boolean

            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    reCount = reCount + 1
                End If
            Next

            If reCount = 1 Then
                If MsgBox("确定反审批""" & Grid.Item(, "FName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    reOK = ModBase.BasicItemUnCheck(Me.ItemClassID, Grid.Item(, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                    If reOK Then
                        Me.Grid.RetrieveRow(Me.Grid.Row, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(Me.Grid.Row, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                    End If
                End If
            ElseIf reCount > 1 Then
                If Not EasyUser.CheckEnabledBasicClass(Me.ItemClassID, Easy.Win.EasyUser.Operate1Enum.UnCheck, False, True, 0) Then
                    Exit Sub
                End If

                If MsgBox("确定反审批选定的" & ItemClassName & "？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    ModBase.BatchProcessing = True               '进入批量处理
                    ModBase.CancelBatchProcess = False
                    reCount = 0
                    For i = 0 To Grid.Rows.Count - 1
                        If Grid.Rows(i).Selected Then
                            If first Then
                                ModBase.BatchProcessFirst = False
                            Else
                                first = True
                                ModBase.BatchProcessFirst = True
                            End If
                            reOK = ModBase.BasicItemUnCheck(Me.ItemClassID, Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                            If reOK Then
                                Me.Grid.RetrieveRow(i, Me.Grid.UpdateTableName & ".FID", Me.Grid.Item(i, "FID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                reCount = reCount + 1
                            ElseIf ModBase.CancelBatchProcess Then
                                Exit For
                            End If
                        End If
                    Next i

                    ModBase.BatchProcessing = False              '取消批量处理标志

                    If Not ModBase.CancelBatchProcess Then
                        MsgBox("成功反审批" & reCount & "条记录！", MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                End If
            End If
        Else
            ActiveName = ""
            If MsgBox("确定反审批""" & Me.TreeView1.SelectedNode.Text & """？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                If ModBase.BasicItemUnCheck(Me.ItemClassID, CInt(Val(Me.TreeView1.SelectedNode.Tag))) Then
                    Me.cmdRefresh_Click(Me.cmdRefresh, Nothing)                          '刷新列表
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads a node's children on its first expansion. A node still holding the untagged
    ''' placeholder has not been loaded, so the placeholder is removed and children are queried by
    ''' FParentID, which is 0 for the root. Each child gets its own placeholder so it can expand
    ''' later.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Dim i As Integer
        Dim sCode As String
        Dim dt As DataTable
        Dim sSql As String

        ' Loaded children carry tags like "15|0102", so a first child with a non-empty tag means
        ' the load already happened and is not repeated.
        If e.Node.FirstNode.Tag <> "" Then Exit Sub

        e.Node.FirstNode.Remove()

        If LCase(Me.TableName) = "t_itemgroup" Then
            ' Group nodes are limited to this class; ordinary tables leave out disabled records.
            ' Either way, protection above 0 limits children to those the current user may view.
            sSql = "Select FID,FCode,FName,FNodeKey from t_ItemGroup Where FItemClassID='" & Replace(Me.ItemClassID, "'", "''") & "' And FParentID=" & Val(e.Node.Tag) & IIf(RecordViewProtect > 0, " And dbo.OperateAllow(FViewableUsers," & ModMain.UserID & ")=1", "") & " Order by FCode"
        Else
            sSql = "Select FID,FCode,FName,FNodeKey from " & Me.TableName & " Where FParentID=" & Val(e.Node.Tag) & " And FDisabled=0" & IIf(RecordViewProtect > 0, " And dbo.OperateAllow(FViewableUsers," & ModMain.UserID & ")=1", "") & " Order by FCode"
        End If

        dt = ModMain.CnnAccount.GetDataTable(sSql)

        Dim Nod As TreeNode

        For i = 0 To dt.Rows.Count - 1
            ' Without a format the caption is FCode(FName). With the format "FCode+ - +FName", the
            ' parts FCode and FName are columns and " - " is literal, giving e.g. "01 - Cash".
            If Me.GroupNodeFormat = "" Then
                sCode = dt.Rows(i).Item("FCode") & "(" & dt.Rows(i).Item("FName") & ")"
            Else
                sCode = ""
                For j As Integer = 0 To Me.texts.Length - 1
                    If dt.Columns.IndexOf(Me.texts(j)) >= 0 Then
                        sCode = sCode & dt.Rows(i).Item(Me.texts(j))
                    Else
                        sCode = sCode & Me.texts(j)
                    End If
                Next
            End If

            Nod = e.Node.Nodes.Add(sCode)
            Nod.ImageIndex = 3
            Nod.SelectedImageIndex = 3
            ' The tag joins FID and the trimmed FNodeKey with '|'; the FID part feeds Val-based
            ' lookups and the key part the descendant filter.
            Nod.Tag = dt.Rows(i).Item("FID") & "|" & Trim(dt.Rows(i).Item("FNodeKey"))

            Nod.Nodes.Add("")
        Next i
    End Sub

    ''' <summary>
    ''' Rebuilds the grid query for the current node: base SourceString, then fixed filter, event
    ''' filter, quick-filter where text and the disabled filter, each joined with Where or And as
    ''' needed, then either the first-open rule or the node restriction with ordering.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim AttachFilter As String
        Dim position As Int32
        Dim firstWhere As Boolean

        ' An invalid quick-filter entry aborts the whole refresh, leaving the grid and status as
        ' they were.
        If FastFilter1.Visible Then
            If Not FastFilter1.GetValues Then
                Exit Sub
            End If

            AttachWhereString = ModMain.EasyWhere.WhereString
            AttachFilterDesc = ModMain.EasyWhere.WhereDepiction
            OrderByString = ModMain.EasyWhere.OrderByString
        End If

        stbState.Text = "正在查询数据..."

        ' The BasicOnRetrieveData hook may return an extra filter, which is wrapped in
        ' parentheses.
        Dim retrieveArgs As New EventHandler.BasicOnRetrieveDataEventArgs
        retrieveArgs._ItemClassID = Me.ItemClassID
        retrieveArgs._TableName = Me.TableName
        ModMain.IEventHandler._BasicOnRetrieveData(retrieveArgs)

        If retrieveArgs.AttachFilter IsNot Nothing Then
            AttachFilter = retrieveArgs.AttachFilter
        End If

        retrieveArgs = Nothing

        ' Same outer-Where test as cmdSelect_Click; firstWhere then tracks whether the next
        ' condition needs " And " or " Where ".
        position = InStrRev(SourceString, " Where ", -1, CompareMethod.Binary)
        If position > 0 AndAlso InStr(position + 1, SourceString, " From ") > 0 Then
            position = 0
        End If

        firstWhere = False
        If position > 0 Then
            firstWhere = True
        End If

        If FixedAttachFilter <> "" Then
            Grid.SourceString = SourceString & IIf(firstWhere, " And ", " Where ") & "(" & FixedAttachFilter & ")"
            firstWhere = True
        Else
            Grid.SourceString = SourceString
        End If

        If AttachFilter <> "" Then
            Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & "(" & AttachFilter & ")"
            firstWhere = True
        End If

        If AttachWhereString <> "" Then
            Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & AttachWhereString
            firstWhere = True
        End If

        If Not Me.ShowDisabled Then
            Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & Me.TableName & ".FDisabled=0"
            firstWhere = True
        End If

        ' An empty TreeView1.Tag marks the first retrieval since the form opened; that pass
        ' ignores the node and is decided by RetrieveAtOpenType.
        If Me.TreeView1.Tag = "" Then
            Select Case Me.RetrieveAtOpenType
                Case RetrieveAtOpenEnum.None
                    If Me.RetrieveAtOpen Then
                        Me.RetrieveAtOpenType = RetrieveAtOpenEnum.Retrieve
                    Else
                        Me.RetrieveAtOpenType = RetrieveAtOpenEnum.NoRetrieve
                    End If
            End Select

            Select Case Me.RetrieveAtOpenType
                Case RetrieveAtOpenEnum.Retrieve
                    Grid.SourceString = Grid.SourceString & " Order by " & Me.TableName & ".FCode"
                    Grid.Retrieve()

                    If Me.LocationCode <> "" Then
                        Grid.ScrollToRow(Grid.FindRow(Me.LocationCode, 0, "FCode", False, True, True))
                    End If
                ' Suppressed retrieval still runs a query, either only the LocationCode row or the
                ' always-false "1<>1", so the grid receives its columns with zero or one row.
                Case RetrieveAtOpenEnum.NoRetrieve
                    If Me.LocationCode <> "" Then
                        Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & Me.TableName & ".FCode='" & Replace(Me.LocationCode, "'", "''") & "'"
                        Grid.Retrieve()
                    Else
                        Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & "1<>1"
                        Grid.Retrieve()
                    End If
            End Select

            ' From "1" onward, node filtering applies; TreeView1_MouseUp moves the tag to "2"
            ' after the first click on the already selected node.
            Me.TreeView1.Tag = "1"
        Else
            ' For the root, ShowAllLever leaves the query unrestricted, so every record is listed.
            If Me.ShowAllLever Then
                If e.Node.Parent Is Nothing Then
                    Grid.SourceString = Grid.SourceString
                Else
                    Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & Me.TableName & ".FNodeKey Like '" & Replace(EasyFC.GetSubString(e.Node.Tag, "|", 2), "'", "''") & "%'"
                End If
            Else
                ' Direct-children mode: the root's tag gives 0, so only top-level records appear.
                Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & Me.TableName & ".FParentID=" & Val(e.Node.Tag)
            End If

            ' An ordering from the quick filter replaces the default FCode order.
            If OrderByString = "" Then
                Grid.SourceString = Grid.SourceString & " Order by " & Me.TableName & ".FCode"
            Else
                Grid.SourceString = Grid.SourceString & " Order by " & OrderByString
            End If

            Grid.Retrieve()
        End If
    End Sub

    ''' <summary>
    ''' Managers edit the row, others select it, provided the select command is enabled.
    ''' </summary>
    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        If Me.Manager Then
            Me.cmdEdit_Click(Me.cmdEdit, Nothing)
        Else
            If Me.cmdSelect.Enabled Then Me.cmdSelect_Click(Me.cmdSelect, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A grid right-click switches commands to grid mode and shows every row command, with select
    ''' hidden for managers and approval following CheckActive.
    ''' </summary>
    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ActiveName = ""

            Me.cmdSelAll.Visible = True
            Me.cmdSelect.Visible = Not Me.Manager
            Me.cmdSeparator.Visible = True
            Me.cmdEdit2.Visible = True
            Me.cmdDelete2.Visible = True

            Me.cmdDisable.Visible = True
            Me.cmdUnDisable.Visible = True

            Me.cmdCheck.Visible = Me.CheckActive
            Me.cmdUnCheck.Visible = Me.CheckActive

            Me.C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' A right-click first selects the node under the mouse, so commands act on that node. The root
    ''' gets no record commands, since it has no record behind it.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim mouseNode As TreeNode

            mouseNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
            If Not mouseNode Is Nothing Then Me.TreeView1.SelectedNode = mouseNode
            ActiveName = "TreeView"

            Me.cmdSelAll.Visible = False
            If TreeView1.SelectedNode.Parent Is Nothing Then
                Me.cmdSelect.Visible = False
                Me.cmdSeparator.Visible = False
                Me.cmdEdit2.Visible = False                '修改
                Me.cmdDisable.Visible = False              '禁用
                Me.cmdUnDisable.Visible = False              '启用
                Me.cmdDelete2.Visible = False                '删除

                Me.cmdCheck.Visible = False                '审批
                Me.cmdUnCheck.Visible = False                '反审批
            Else
                Me.cmdSelect.Visible = Not Me.Manager
                Me.cmdSeparator.Visible = True
                Me.cmdEdit2.Visible = True                '修改
                Me.cmdDelete2.Visible = True                '删除

                Me.cmdDisable.Visible = True                '禁用
                Me.cmdUnDisable.Visible = True                '启用

                Me.cmdCheck.Visible = Me.CheckActive                  '审批
                Me.cmdUnCheck.Visible = Me.CheckActive                '反审批
            End If

            Me.C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        ElseIf Me.TreeView1.Tag = "1" And Me.TreeView1.GetNodeAt(e.X, e.Y) Is Me.TreeView1.SelectedNode Then
            Me.TreeView1_AfterSelect(sender, New TreeViewEventArgs(Me.TreeView1.SelectedNode))
            Me.TreeView1.Tag = "2"
        End If
    End Sub


    ''' <summary>
    ''' Runs the advanced search when GetWhere returns True. The query is built from SourceString
    ''' plus fixed, disabled, where and event filters and the chosen ordering, without any tree-node
    ''' restriction. The chosen parameters are kept for the next search and pushed back into the
    ''' quick filter.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSearch.Click
        If ModMain.EasyWhere.GetWhere(Me.ItemClassID, Easy.Win.EasyWhere.QueryTypeEnum.Basic, Me.FilterParameters, Nothing, False, Nothing) Then
            Dim firstWhere As Boolean, position As Integer

            stbState.Text = "正在查询数据..."

            position = InStrRev(SourceString, " Where ", -1, CompareMethod.Binary)
            If position > 0 AndAlso InStr(position + 1, SourceString, " From ") > 0 Then
                position = 0
            End If

            If position > 0 Then
                firstWhere = True
            End If

            ' Unlike AfterSelect, the event filter is appended after the where text here, and the
            ' default FCode order is not added when no ordering was chosen.
            Grid.SourceString = SourceString
            If FixedAttachFilter <> "" Then
                Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & "(" & FixedAttachFilter & ")"
                firstWhere = True
            End If

            If Not Me.ShowDisabled Then
                Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & Grid.UpdateTableName & ".FDisabled=0"
                firstWhere = True
            End If

            AttachWhereString = ModMain.EasyWhere.WhereString
            AttachFilterDesc = ModMain.EasyWhere.WhereDepiction

            If AttachWhereString <> "" Then
                Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & AttachWhereString
                firstWhere = True
            End If

            Me.FilterParameters = ModMain.EasyWhere.Parameters

            Dim retrieveArgs As New EventHandler.BasicOnRetrieveDataEventArgs
            retrieveArgs._ItemClassID = Me.ItemClassID
            retrieveArgs._TableName = Grid.UpdateTableName
            ModMain.IEventHandler._BasicOnRetrieveData(retrieveArgs)

            ' A Nothing filter compares equal to "" here, so no clause is added.
            If retrieveArgs.AttachFilter <> "" Then
                Grid.SourceString = Grid.SourceString & IIf(firstWhere, " And ", " Where ") & "(" & retrieveArgs.AttachFilter & ")"
            End If
            retrieveArgs = Nothing

            OrderByString = ModMain.EasyWhere.OrderByString

            If OrderByString <> "" Then
                Grid.SourceString = Grid.SourceString & " Order by " & OrderByString
            End If

            If Me.FastFilter1.Visible Then
                Me.FastFilter1.SetValues()
            End If
            Grid.Retrieve()

            stbState.Text = "[" & AttachFilterDesc & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ") & Grid.Rows.Count & EasyUser.GetLanguageText("Basic.frmBase.String2", " 条记录")
        End If
    End Sub

    ''' <summary>
    ''' After each full retrieval the BasicAfterRetrieveData hook runs, then disabled rows of
    ''' ordinary tables are painted red when they are shown.
    ''' </summary>
    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RetrieveEnd
        Dim i As Int32
        Dim dataArgs As New EventHandler.BasicAfterRetrieveDataEventArgs

        dataArgs._ItemClassID = Me.ItemClassID
        dataArgs.m_Grid = Grid
        ModMain.IEventHandler._BasicAfterRetrieveData(dataArgs)

        dataArgs = Nothing

        If LCase(Me.TableName) <> "t_itemgroup" Then
            If Me.ShowDisabled Then
                For i = 0 To Grid.Rows.Count - 1
                    If Grid.Item(i, "FDisabled", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1 Then
                        Grid.Rows(i).Style.ForeColor = Color.Red
                    End If
                Next
            End If
        End If

        ' Shows the node caption, joined with " 并且 " and the filter description when there is one,
        ' unless the root is selected with a description, which then shows alone. IIf evaluates
        ' both branches, so a node must be selected whenever this runs.
        stbState.Text = "[" & IIf(AttachFilterDesc = "" OrElse Me.TreeView1.SelectedNode.Parent IsNot Nothing, Me.TreeView1.SelectedNode.Text & IIf(AttachFilterDesc <> "", " 并且 " & AttachFilterDesc, ""), AttachFilterDesc) & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ") & Grid.Rows.Count & EasyUser.GetLanguageText("Basic.frmBase.String2", " 条记录")
    End Sub

    ''' <summary>
    ''' Each option is read per class ID with default 1; only a stored value of 1 gives True.
    ''' </summary>
    Private Sub ReadRegOption()
        Me.ShowAllLever = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowAllLever-" & Me.ItemClassID, 1)) = 1, True, False)
        Me.ShowDisabled = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & Me.ItemClassID, 1)) = 1, True, False)
        Me.ShowNodeDataFullPath = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & Me.ItemClassID, 1)) = 1, True, False)
    End Sub

    Private Sub cmdOption_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOption.Click
        Dim fOptionForm As New FrmOption
        fOptionForm.ItemClassID = Me.ItemClassID
        If fOptionForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The old full-path flag is compared with the dialog's checkbox before re-reading. A
            ' change rebuilds columns and SourceString and refreshes; otherwise the re-read
            ' options apply from the next retrieval.
            If Me.ShowNodeDataFullPath <> fOptionForm.chkShowNodeDataFullPath.Checked Then
                ReadRegOption()
                BuildGrid()
                RefreshData()
            Else
                ReadRegOption()
            End If
        End If
        fOptionForm.Dispose()
        fOptionForm = Nothing
    End Sub

    Private Sub cmdFilterRow_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterRow.Click
        cmdFilterRow.Pressed = Not cmdFilterRow.Pressed
        Grid.ShowFilterRow = cmdFilterRow.Pressed
    End Sub

    ''' <summary>
    ''' The locate dialog gets the live grid, so it works on the rows already shown.
    ''' </summary>
    Private Sub cmdLocate_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        Dim pointFindForm As New frmPointFind
        pointFindForm.ItemClassID = Me.ItemClassID
        pointFindForm.Grid = Me.Grid

        pointFindForm.ShowDialog()
        pointFindForm.Dispose()
        pointFindForm = Nothing
    End Sub

    ''' <summary>
    ''' Runs after a single row is re-read, as disable, enable, approve and unapprove do, so the
    ''' BasicAfterRetrieveRow hook sees the refreshed row.
    ''' </summary>
    Private Sub Grid_RetrieveRowEnd(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RetrieveRowEventArgs) Handles Grid.RetrieveRowEnd
        Dim rowArgs As New EventHandler.BasicAfterRetrieveRowEventArgs
        rowArgs._ItemClassID = Me.ItemClassID
        rowArgs.m_Grid = Me.Grid
        rowArgs.m_Row = e.Row
        ModMain.IEventHandler._BasicAfterRetrieveRow(rowArgs)
        rowArgs = Nothing
    End Sub

    ''' <summary>
    ''' A quick-filter change re-runs the node refresh for the current node, as if it had just been
    ''' selected.
    ''' </summary>
    Private Sub FastFilter1_FilterValueChangedForActiveRetrieve(ByVal sender As Object, ByVal e As System.EventArgs) Handles FastFilter1.FilterValueChangedForActiveRetrieve
        Dim args As New TreeViewEventArgs(Me.TreeView1.SelectedNode)
        TreeView1_AfterSelect(Me.TreeView1, args)
        args = Nothing
    End Sub
End Class
