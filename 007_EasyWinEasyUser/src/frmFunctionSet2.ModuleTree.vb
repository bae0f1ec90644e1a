' Builds the function tree in tvwModule lazily, one level at a time. Each expandable node is
' created with a single blank placeholder child. When it is first expanded, AfterExpand removes
' the placeholder and queries the database through m_Cnn for the real children. The node's Name
' picks the branch that runs, and its Tag carries the key used in the queries: a group FID, an
' item class ID, a type ID, a template ID or a report ID. Child nodes get Names, sometimes with a
' value after a colon, and Tags, sometimes tab-separated, that a later expansion reads again. When
' the current language is not the default, labels come from t_LanguageData and fall back to the
' base name.
Imports Easy.Win.DB

Partial Friend Class frmFunctionSet2
    Inherits System.Windows.Forms.Form

#Region " 模块/功能树处理 "

    ''' <summary>
    ''' Runs after any node expands. The placeholder test at the top means each node is filled from
    ''' the database only on its first expansion; later expansions exit at once.
    ''' </summary>
    Private Sub tvwModule_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwModule.AfterExpand
        ' A child with empty Text is the placeholder. If the first child has text, the node was
        ' already filled. The test assumes an expanded node has at least one child, which holds
        ' because every node this code makes expandable gets a child.
        If e.Node.FirstNode.Text <> "" Then Exit Sub

        ' The blank placeholder must go before the real children are added; otherwise an empty
        ' entry stays at the top of the list.
        e.Node.Nodes(0).Remove()

        Dim newnode As TreeNode
        Dim rs As DataTable, sql As String
        Dim row As DataRow

        ' Select Case True runs only the first Case whose expression is True. A node whose Name
        ' matches no Case is left with no children once its placeholder has been removed.
        Select Case True
            ' The "Basics" root and its "B-Group" folders share this code. The Tag is the parent
            ' group ID; Val yields 0 for an empty or non-numeric Tag, so such a node lists rows
            ' whose FParentID is 0.
            Case e.Node.Name = "Basics", e.Node.Name = "B-Group"
                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Basic' And FParentID=" & CType(Val(e.Node.Tag), String) & " Order by FCode"
                Else
                    ' The left join looks up a translation keyed by table, class and FID: FID 5
                    ' gives the key 't_menu_tvw_group.Basic.5'. IsNull keeps FName when no
                    ' translation row exists. Single quotes in LanguageName are doubled so the
                    ' literal stays closed.
                    sql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Basic.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FClass='Basic' And a.FParentID=" & Val(e.Node.Tag) & " Order by a.FCode"
                End If
                rs = m_Cnn.GetDataTable(sql)
                For Each row In rs.Rows
                    ' Subfolders are named "B-Group" so that expanding them re-enters this same
                    ' Case, and their FID Tag becomes the FParentID for the next level.
                    newnode = e.Node.Nodes.Add("B-Group", row("FName"), "Folder", "Folder")
                    newnode.Tag = row("FID")
                    ' The blank child makes the node expandable and serves as the placeholder that
                    ' the test at the top of the method looks for.
                    newnode.Nodes.Add("")
                Next
                rs.Dispose()

                ' Item classes under the same parent are added after the subfolders, so folders
                ' always come first. Only rows with FProtect=1 are listed, ordered by FIndex.
                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FName,FItemClassID from t_ItemClass Where FParentID=" & CType(Val(e.Node.Tag), String) & " And FProtect=1 Order by FIndex"
                Else
                    ' Translations of item classes are keyed by the class's SQL table name, not by
                    ' its ID, for example 't_ItemClass.' followed by FSQLTableName.
                    sql = "Select IsNull(l.FText,a.FName) as FName,a.FItemClassID from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FParentID=" & Val(e.Node.Tag) & " And a.FProtect=1 Order by a.FIndex"
                End If
                rs = m_Cnn.GetDataTable(sql)
                For Each row In rs.Rows
                    ' Each class becomes a "Basic" node tagged with its FItemClassID; the "Basic"
                    ' Case below fills it.
                    newnode = e.Node.Nodes.Add("Basic", row("FName"), "Basic", "Basic")
                    newnode.Tag = row("FItemClassID")
                    newnode.Nodes.Add("")
                Next
                rs.Dispose()
                rs = Nothing

            ' A class node gets five fixed action leaves tagged with the class ID. Further
            ' children depend on flags in its t_ItemClass row and on related command, property and
            ' grid tables.
            Case e.Node.Name = "Basic"
                Dim classid As String = CType(e.Node.Tag, String)
                Dim itemclassrow As DataRow
                Dim newnode1 As TreeNode

                newnode = e.Node.Nodes.Add("BasicView", "查看", "View", "View")
                newnode.Tag = classid
                newnode = e.Node.Nodes.Add("BasicAdd", "新增", "Add", "Add")
                newnode.Tag = classid
                newnode = e.Node.Nodes.Add("BasicEdit", "修改", "Edit", "Edit")
                newnode.Tag = classid
                newnode = e.Node.Nodes.Add("BasicLogicDel", "禁用启用", "Disable", "Disable")
                newnode.Tag = classid
                newnode = e.Node.Nodes.Add("BasicDelete", "删除", "Delete", "Delete")
                newnode.Tag = classid

                ' This single row supplies the flags that decide which optional children appear
                ' below, and the values packed into the data-view node's Tag.
                itemclassrow = m_Cnn.GetSingleRow("Select FDataStyle,FSQLTableName,FCheckActive,FGroupAloneProtect,FRecordViewProtect from t_ItemClass Where FItemClassID='" & Replace(classid, "'", "''") & "'")

                ' The check and uncheck actions appear only when the class has FCheckActive set.
                If CBool(itemclassrow("FCheckActive")) Then
                    newnode1 = e.Node.Nodes.Add("BasicCheck", "审批", "Check", "Check")
                    newnode1.Tag = classid
                    newnode1 = e.Node.Nodes.Add("BasicUnCheck", "弃审", "UnCheck", "UnCheck")
                    newnode1.Tag = classid
                End If

                ' The separate group add, edit and delete actions appear only when
                ' FGroupAloneProtect is set.
                If CBool(itemclassrow("FGroupAloneProtect")) Then
                    newnode1 = e.Node.Nodes.Add("BasicGroupAdd", "新增组", "Add", "Add")
                    newnode1.Tag = classid
                    newnode1 = e.Node.Nodes.Add("BasicGroupEdit", "修改组", "Edit", "Edit")
                    newnode1.Tag = classid
                    newnode1 = e.Node.Nodes.Add("BasicGroupDel", "删除组", "Delete", "Delete")
                    newnode1.Tag = classid
                End If

                ' Commands with FForm=0 go under "BasicCommand0" and those with FForm=1 under
                ' "BasicCommand1". Each child's Name is the parent name plus ":" and FCommandName,
                ' for example "BasicCommand0:cmdX". A parent node is created only when at least
                ' one command row exists.
                rs = m_Cnn.GetDataTable("Select FCommandName,FCommandText from t_ItemCommand Where FItemClassID='" & Replace(classid, "'", "''") & "' And FForm=0 And FUsed=1 And FProtect=1 Order by FIndex")
                If rs.Rows.Count > 0 Then
                    newnode = e.Node.Nodes.Add("BasicCommand0", "管理窗口命令", "Command", "Command")
                    For Each row In rs.Rows
                        newnode1 = newnode.Nodes.Add("BasicCommand0:" & row("FCommandName"), row("FCommandText"), "Command", "Command")
                        newnode1.Tag = classid
                    Next
                End If
                rs.Dispose()

                rs = m_Cnn.GetDataTable("Select FCommandName,FCommandText from t_ItemCommand Where FItemClassID='" & Replace(classid, "'", "''") & "' And FForm=1 And FUsed=1 And FProtect=1 Order by FIndex")
                If rs.Rows.Count > 0 Then
                    newnode = e.Node.Nodes.Add("BasicCommand1", "编辑窗口命令", "Command", "Command")
                    For Each row In rs.Rows
                        newnode1 = newnode.Nodes.Add("BasicCommand1:" & row("FCommandName"), row("FCommandText"), "Command", "Command")
                        newnode1.Tag = classid
                    Next
                End If
                rs.Dispose()

                ' FRecordViewProtect above 0 adds the data-view node. Its Tag packs four
                ' tab-separated fields: class ID, FSQLTableName, FDataStyle and
                ' FRecordViewProtect, for example "1001<TAB>t_Item<TAB>0<TAB>2".
                If itemclassrow("FRecordViewProtect") > 0 Then
                    newnode = e.Node.Nodes.Add("BasicDatasView", "数据查看", "Data", "Data")
                    newnode.Tag = classid & vbTab & itemclassrow("FSQLTableName") & vbTab & itemclassrow("FDataStyle") & vbTab & itemclassrow("FRecordViewProtect")
                    ' This placeholder lets the data-view node be expanded, which runs the
                    ' "BasicDatasView" Case below.
                    newnode.Nodes.Add("")
                End If

                ' Each protected property becomes an unnamed node labelled with FName. Its view
                ' and edit leaves carry the column in their Name, for example
                ' "BasicFieldView:FNumber", and the class ID in their Tag.
                rs = m_Cnn.GetDataTable("Select FItemClassID,FIndex,FName,FSQLColumnName from t_ItemPropDesc Where FItemClassID='" & Replace(classid, "'", "''") & "' And FProtect=1 order by FIndex")
                If rs.Rows.Count > 0 Then
                    Dim newnode2 As TreeNode
                    newnode = e.Node.Nodes.Add("BasicFields", "属性", "Object", "Object")
                    newnode.Tag = classid
                    For Each row In rs.Rows
                        newnode1 = newnode.Nodes.Add("", row("FName"), "Data", "Data")

                        newnode2 = newnode1.Nodes.Add("BasicFieldView:" & row("FSQLColumnName"), "查看", "View", "View")
                        newnode2.Tag = classid
                        newnode2 = newnode1.Nodes.Add("BasicFieldEdit:" & row("FSQLColumnName"), "编辑", "Edit", "Edit")
                        newnode2.Tag = classid

                        ' Setting the variable to Nothing only drops the local reference; the node
                        ' stays in the tree.
                        newnode1 = Nothing
                    Next
                End If
                rs.Dispose()

                ' The class ID is matched against t_m_ctl_grid.FTemplateID. Empty FDescript falls
                ' back to FUpdateTableName. FColProtect counts protected columns that have a field
                ' name. A grid is listed if it is protected itself or has at least one such
                ' column.
                rs = m_Cnn.GetDataTable("Select FGridID,FUpdateTableName,FDescript=case FDescript when '' then FUpdateTableName else FDescript end,FProtect,FColProtect=(select count(*) from t_m_ctl_gridcol Where FTemplateID=t_m_ctl_grid.FTemplateID And FGridID=t_m_ctl_grid.FGridID And FProtect=1 And FFieldName<>'') from t_m_ctl_grid Where FTemplateID='" & Replace(classid, "'", "''") & "' And FUpdateTableName<>'' And (FProtect=1 Or exists (select * from t_m_ctl_gridcol Where FTemplateID=t_m_ctl_grid.FTemplateID And FGridID=t_m_ctl_grid.FGridID And FProtect=1 And FFieldName<>'')) order by FGridID")
                For Each row In rs.Rows
                    ' A protected grid gets a "BillGrid:" node with view and edit leaves, plus an
                    ' expandable column node only when FColProtect>0. An unprotected grid is
                    ' listed only through its protected columns: a single "BillGridCols:" node
                    ' directly under the class, labelled with the grid description.
                    If CBool(row("FProtect")) Then
                        newnode = e.Node.Nodes.Add("BillGrid:" & row("FGridID"), row("FDescript"), "Grid", "Grid")
                        newnode.Tag = classid
                        newnode1 = newnode.Nodes.Add("BillGridView:" & row("FGridID"), "查看", "View", "View")
                        newnode1.Tag = classid
                        newnode1 = newnode.Nodes.Add("BillGridEdit:" & row("FGridID"), "编辑", "Edit", "Edit")
                        newnode1.Tag = classid

                        If row("FColProtect") > 0 Then
                            newnode1 = newnode.Nodes.Add("BillGridCols:" & row("FGridID"), "列", "Col", "Col")
                            newnode1.Tag = classid
                            newnode1.Nodes.Add("")
                            newnode1 = Nothing
                        End If
                    Else
                        newnode1 = e.Node.Nodes.Add("BillGridCols:" & row("FGridID"), row("FDescript"), "Col", "Col")
                        newnode1.Tag = classid
                        newnode1.Nodes.Add("")
                        newnode1 = Nothing
                    End If
                Next
                rs.Dispose()
                rs = Nothing

            ' Both prefixes are exactly 14 characters, so Mid(Name,15) yields whatever follows
            ' them. For the "BasicDatasView" node that is empty, Val gives 0 and the top-level
            ' rows are listed; for "BasicDataGrou:12" it gives parent 12.
            Case Strings.Left(e.Node.Name, 14) = "BasicDatasView", Strings.Left(e.Node.Name, 14) = "BasicDataGrou:"
                ' GetSubString with index 1 takes the class ID from the tab-separated Tag. The
                ' parent's Tag always starts with the class ID, whether it came from the data-view
                ' node or from a group node.
                Dim classid As String = GetSubString(CType(e.Node.Tag, String), vbTab, 1)

                Dim datastyle As Short
                Dim viewprotect As Integer
                Dim tablename As String

                ' The data style and view mode are read again from t_ItemClass rather than taken
                ' from the Tag, since group nodes made below carry only the class ID and table
                ' name.
                datastyle = m_Cnn.GetSingleValue("Select FDataStyle from t_ItemClass Where FItemClassID='" & Replace(classid, "'", "''") & "'")
                viewprotect = m_Cnn.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FItemClassID='" & Replace(classid, "'", "''") & "'")

                ' With data style 0 the groups are read from the class's FGroupTableName; any
                ' other style reads the hierarchy from its FSQLTableName.
                If datastyle = 0 Then
                    tablename = m_Cnn.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(classid, "'", "''") & "'")
                Else
                    tablename = m_Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(classid, "'", "''") & "'")
                End If

                ' The shared t_ItemGroup table holds groups of many classes, so it is filtered by
                ' FItemClassID as well as by FParentID. The name test ignores case and surrounding
                ' spaces.
                If LCase(Trim(tablename)) = "t_itemgroup" Then
                    sql = "Select * from t_ItemGroup Where FItemClassID='" & Replace(classid, "'", "''") & "' And FParentID=" & Val(Mid(e.Node.Name, 15)) & " Order by FCode"
                    rs = m_Cnn.GetDataTable(sql)
                    For Each row In rs.Rows
                        ' With view mode 1 each group becomes a "BasicDataView:" node; otherwise
                        ' it becomes "BasicDataGrou:", which re-enters this Case on expansion. For
                        ' example, FID 7 gives "BasicDataGrou:7".
                        newnode = e.Node.Nodes.Add(IIf(viewprotect = 1, "BasicDataView:", "BasicDataGrou:") & row("FID"), row("FCode") & "(" & row("FName") & ")", "Group", "Group")
                        ' The Tag now keeps only the class ID and the table name. Mid(Name,15)
                        ' supplies the parent ID on the next expansion.
                        newnode.Tag = classid & vbTab & tablename
                        newnode.Nodes.Add("")
                    Next
                    rs.Dispose()
                    rs = Nothing
                Else
                    ' Looks up the class whose item table is this table name, to learn its own
                    ' data style and group table.
                    row = m_Cnn.GetSingleRow("Select FDataStyle,FGroupTableName from t_ItemClass Where FSQLTableName='" & Replace(tablename, "'", "''") & "'")

                    If row("FDataStyle") = 0 Then
                        ' The group table name goes into the SQL as text taken from t_ItemClass.
                        ' Groups from that table are listed first, then records of the item table
                        ' under the same parent.
                        sql = "Select * from " & row("FGroupTableName") & " Where FParentID=" & Val(Mid(e.Node.Name, 15)) & " Order by FCode"
                        rs = m_Cnn.GetDataTable(sql)
                        ' The lookup row is not needed after this point, because sql already holds
                        ' the group table name; row is reused as the loop variable.
                        For Each row In rs.Rows
                            newnode = e.Node.Nodes.Add(IIf(viewprotect = 1, "BasicDataView:", "BasicDataGrou:") & row("FID"), row("FCode") & "(" & row("FName") & ")", "Group", "Group")
                            newnode.Tag = classid & vbTab & tablename
                            newnode.Nodes.Add("")
                        Next
                        rs.Dispose()
                        rs = Nothing

                        sql = "Select * from " & tablename & " Where FParentID=" & Val(Mid(e.Node.Name, 15)) & " Order by FCode"
                        rs = m_Cnn.GetDataTable(sql)
                        For Each row In rs.Rows
                            newnode = e.Node.Nodes.Add(IIf(viewprotect = 1, "BasicDataView:", "BasicDataGrou:") & row("FID"), row("FCode") & "(" & row("FName") & ")", "Group", "Group")
                            newnode.Tag = classid & vbTab & tablename
                            newnode.Nodes.Add("")
                        Next
                        rs.Dispose()
                        rs = Nothing
                    Else
                        sql = "Select * from " & tablename & " Where FParentID=" & Val(Mid(e.Node.Name, 15)) & " Order by FCode"
                        rs = m_Cnn.GetDataTable(sql)
                        Dim datanodename As String
                        ' Style 1 or view mode 1 makes every row a "BasicDataView:" node;
                        ' otherwise every row is a "BasicDataGrou:" node that can be expanded
                        ' again.
                        If datastyle = 1 OrElse viewprotect = 1 Then
                            datanodename = "BasicDataView:"
                        Else
                            datanodename = "BasicDataGrou:"
                        End If
                        For Each row In rs.Rows
                            newnode = e.Node.Nodes.Add(datanodename & row("FID"), row("FCode") & "(" & row("FName") & ")", "Group", "Group")
                            newnode.Tag = classid & vbTab & tablename
                            newnode.Nodes.Add("")
                        Next
                        rs.Dispose()
                        rs = Nothing
                    End If
                End If

                ' Only style 0 with view mode 2 also lists individual records, as "Data" leaves
                ' next to the groups. They get no placeholder and so are not expandable.
                If datastyle = 0 Then
                    If viewprotect = 2 Then
                        Dim itemtable As String
                        ' The records come from the class's FSQLTableName, while the groups above
                        ' came from its FGroupTableName.
                        itemtable = m_Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(classid, "'", "''") & "'")
                        rs = m_Cnn.GetDataTable("Select FID,FCode,FName,FViewableUsers from " & itemtable & " Where FParentID=" & Val(Mid(e.Node.Name, 15)) & " Order by FCode")
                        For Each row In rs.Rows
                            newnode = e.Node.Nodes.Add("BasicDataView:" & row("FID"), row("FCode") & "(" & row("FName") & ")", "Data", "Data")
                            newnode.Tag = classid & vbTab & itemtable
                        Next
                        rs.Dispose()
                        rs = Nothing
                    End If
                End If

            ' Mirrors the "Basics" branch for the 'Ass' class: subfolders named "A-Group" re-enter
            ' this Case, and then protected t_SubMesType rows are added as "Ass" nodes.
            Case e.Node.Name = "Asss", e.Node.Name = "A-Group"
                Dim assgrouprows As DataTable
                Dim grouprow As DataRow, newnod As TreeNode

                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Ass' And FParentID=" & Val(e.Node.Tag) & " Order by FCode"
                Else
                    sql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Ass.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FClass='Ass' And a.FParentID=" & Val(e.Node.Tag) & " Order by a.FCode"
                End If
                assgrouprows = m_Cnn.GetDataTable(sql)
                For Each grouprow In assgrouprows.Rows
                    newnod = e.Node.Nodes.Add("A-Group", grouprow("FName"), "Folder", "Folder")
                    newnod.Tag = grouprow("FID")
                    newnod.Nodes.Add("")
                Next
                assgrouprows.Dispose()

                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FTypeID,FName from t_SubMesType Where FParentID=" & Val(e.Node.Tag) & " And FProtect=1 Order by FIndex"
                Else
                    ' The translation key concatenates FTypeID directly, with no cast as for FID
                    ' above, so FTypeID is joined as text.
                    sql = "Select a.FTypeID,IsNull(l.FText,a.FName) as FName from t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType.'+a.FTypeID And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FParentID=" & Val(e.Node.Tag) & " And a.FProtect=1 Order by a.FIndex"
                End If
                assgrouprows = m_Cnn.GetDataTable(sql)
                For Each grouprow In assgrouprows.Rows
                    newnod = e.Node.Nodes.Add("Ass", grouprow("FName"), "Ass", "Ass")
                    newnod.Tag = grouprow("FTypeID")
                    newnod.Nodes.Add("")
                Next
                assgrouprows.Dispose()
                assgrouprows = Nothing

            ' A type node needs no query: it gets the same five fixed action leaves as a class
            ' node, each tagged with the type ID.
            Case e.Node.Name = "Ass"
                Dim asstypeid As String, newnod As TreeNode

                asstypeid = CType(e.Node.Tag, String)
                newnod = e.Node.Nodes.Add("AssView", "查看", "View", "View")
                newnod.Tag = asstypeid
                newnod = e.Node.Nodes.Add("AssAdd", "新增", "Add", "Add")
                newnod.Tag = asstypeid
                newnod = e.Node.Nodes.Add("AssEdit", "修改", "Edit", "Edit")
                newnod.Tag = asstypeid
                newnod = e.Node.Nodes.Add("AssLogicDel", "禁用启用", "Disable", "Disable")
                newnod.Tag = asstypeid
                newnod = e.Node.Nodes.Add("AssDelete", "删除", "Delete", "Delete")
                newnod.Tag = asstypeid

            ' Folders of class 'Bill' come first. Then come protected forms from t_m_form whose
            ' FClass is 0 or 100, as "Bill" nodes tagged with FTemplateID.
            Case e.Node.Name = "Bills", e.Node.Name = "T-Group"
                Dim billgrouprows As DataTable
                Dim grouprow As DataRow, newnod As TreeNode

                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Bill' And FParentID=" & Val(e.Node.Tag) & " Order by FCode"
                Else
                    sql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Bill.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FClass='Bill' And a.FParentID=" & Val(e.Node.Tag) & " Order by a.FCode"
                End If
                billgrouprows = m_Cnn.GetDataTable(sql)
                For Each grouprow In billgrouprows.Rows
                    newnod = e.Node.Nodes.Add("T-Group", grouprow("FName"), "Folder", "Folder")
                    newnod.Tag = grouprow("FID")
                    newnod.Nodes.Add("")
                Next

                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FTemplateID,FTemplateName,FClass,FSourceString from t_m_form Where FParentID=" & Val(e.Node.Tag) & " And FProtect=1 And (FClass=0 or FClass=100) Order by FIndex"
                Else
                    sql = "Select a.FTemplateID,IsNull(l.FText,a.FTemplateName) as FTemplateName,a.FClass,a.FSourceString from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form.'+a.FTemplateID And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FParentID=" & Val(e.Node.Tag) & " And a.FProtect=1 And (a.FClass=0 or a.FClass=100) Order by a.FIndex"
                End If
                billgrouprows = m_Cnn.GetDataTable(sql)
                For Each grouprow In billgrouprows.Rows
                    newnod = e.Node.Nodes.Add("Bill", grouprow("FTemplateName"), "Bill", "Bill")
                    newnod.Tag = grouprow("FTemplateID")
                    newnod.Nodes.Add("")
                Next
                billgrouprows.Dispose()
                billgrouprows = Nothing

            ' A form node always gets a view leaf and an expandable command node. An expandable
            ' object node is added only if protected base or image controls exist. Grids are added
            ' as in the "Basic" Case.
            Case e.Node.Name = "Bill"
                Dim templateid As String
                Dim newnode1 As TreeNode, newnode2 As TreeNode

                templateid = CType(e.Node.Tag, String)

                newnode = e.Node.Nodes.Add("BillView", "查看", "View", "View")
                newnode.Tag = templateid

                newnode1 = e.Node.Nodes.Add("BillCommands", "命令按钮", "Command", "Command")
                newnode1.Tag = templateid
                ' The command node is always expandable, even if the "BillCommands" Case later
                ' finds no rows for it.
                newnode1.Nodes.Add("")

                ' OrElse stops after the first query when the base controls already give a count
                ' above 0, so the image count is queried only when needed.
                If _
                    m_Cnn.GetSingleValue("Select count(*) from t_m_ctl_base Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FProtect=1 And FFieldName<>''") > 0 OrElse _
                    m_Cnn.GetSingleValue("Select count(*) from t_m_ctl_image Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FProtect=1 And FFieldName<>''") > 0 _
                Then
                    newnode1 = e.Node.Nodes.Add("BillBaseObjs", "项目", "Object", "Object")
                    newnode1.Tag = templateid
                    newnode1.Nodes.Add("")
                End If

                Dim rs2 As DataTable, row2 As DataRow
                ' This is the same grid query as in the "Basic" Case, keyed here by the form's
                ' template ID. It builds the same node layout.
                rs2 = m_Cnn.GetDataTable("Select FGridID,FUpdateTableName,FDescript=case FDescript when '' then FUpdateTableName else FDescript end,FProtect,FColProtect=(select count(*) from t_m_ctl_gridcol Where FTemplateID=t_m_ctl_grid.FTemplateID And FGridID=t_m_ctl_grid.FGridID And FProtect=1 And FFieldName<>'') from t_m_ctl_grid Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FUpdateTableName<>'' And (FProtect=1 Or exists (select * from t_m_ctl_gridcol Where FTemplateID=t_m_ctl_grid.FTemplateID And FGridID=t_m_ctl_grid.FGridID And FProtect=1 And FFieldName<>'')) order by FGridID")
                For Each row2 In rs2.Rows
                    ' FProtect is used directly as the condition here, relying on implicit Boolean
                    ' conversion where the "Basic" Case uses CBool.
                    If row2("FProtect") Then
                        newnode1 = e.Node.Nodes.Add("BillGrid:" & row2("FGridID"), row2("FDescript"), "Grid", "Grid")
                        newnode1.Tag = templateid
                        newnode2 = newnode1.Nodes.Add("BillGridView:" & row2("FGridID"), "查看", "View", "View")
                        newnode2.Tag = templateid
                        newnode2 = newnode1.Nodes.Add("BillGridEdit:" & row2("FGridID"), "编辑", "Edit", "Edit")
                        newnode2.Tag = templateid

                        If row2("FColProtect") > 0 Then
                            newnode2 = newnode1.Nodes.Add("BillGridCols:" & row2("FGridID"), "列", "Col", "Col")
                            newnode2.Tag = templateid
                            newnode2.Nodes.Add("")
                            newnode2 = Nothing
                        End If
                    Else
                        newnode1 = e.Node.Nodes.Add("BillGridCols:" & row2("FGridID"), row2("FDescript"), "Col", "Col")
                        newnode1.Tag = templateid
                        newnode1.Nodes.Add("")
                        newnode1 = Nothing
                    End If
                Next
                rs2.Dispose()
                rs2 = Nothing

            ' Lists protected, used commands, except cmdNewCopy. Each label is FCommandText, else
            ' FButtonText, else FMenuText. Then protected buttons are listed in screen order, top
            ' then left, all tagged with the template ID.
            Case e.Node.Name = "BillCommands"
                Dim templateid As String
                Dim rs2 As DataTable, row2 As DataRow
                templateid = CType(e.Node.Tag, String)
                rs2 = m_Cnn.GetDataTable("Select FCommandName,FCommandText=case when FCommandText<>'' then FCommandText else case when FButtonText<>'' then FButtonText else FMenuText end end from t_m_Command Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FUsed=1 And FProtect=1 And FCommandName<>'cmdNewCopy' Order by FIndex")
                For Each row2 In rs2.Rows
                    newnode = e.Node.Nodes.Add("BillCommand:" & row2("FCommandName"), row2("FCommandText"), "Command", "Command")
                    newnode.Tag = templateid
                Next
                rs2.Dispose()
                rs2 = Nothing
                rs2 = m_Cnn.GetDataTable("Select FCommandName,FText from t_m_ctl_button Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FProtect=1 Order by FTop,FLeft")
                For Each row2 In rs2.Rows
                    newnode = e.Node.Nodes.Add("BillButton:" & row2("FCommandName"), row2("FText"), "Command", "Command")
                    newnode.Tag = templateid
                Next
                rs2.Dispose()
                rs2 = Nothing

            ' Each protected base control becomes an unnamed node with view and edit leaves named
            ' by field. Its label is FDescript, else FLabelText, else FFieldName, in tab order.
            ' Image controls follow, labelled FDescript or FFieldName, in screen order.
            Case e.Node.Name = "BillBaseObjs"
                Dim templateid As String, rs2 As DataTable, row2 As DataRow, newnode2 As TreeNode
                templateid = CType(e.Node.Tag, String)
                rs2 = m_Cnn.GetDataTable("Select FFieldName,case FDescript When '' Then case FLabelText When '' Then FFieldName Else FLabelText End Else FDescript End as FFieldDesc from t_m_ctl_base Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FProtect=1 And FFieldName<>'' Order By FTabIndex")
                For Each row2 In rs2.Rows
                    newnode = e.Node.Nodes.Add("", row2("FFieldDesc"), "Data", "Data")
                    newnode2 = newnode.Nodes.Add("BillBaseObjView:" & row2("FFieldName"), "查看", "View", "View")
                    newnode2.Tag = templateid
                    newnode2 = newnode.Nodes.Add("BillBaseObjEdit:" & row2("FFieldName"), "编辑", "Edit", "Edit")
                    newnode2.Tag = templateid
                Next
                rs2.Dispose()
                rs2 = Nothing

                rs2 = m_Cnn.GetDataTable("Select FFieldName,case FDescript When '' then FFieldName else FDescript end as FFieldDesc from t_m_ctl_image Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FProtect=1 And FFieldName<>'' Order By FTop,FLeft")
                For Each row2 In rs2.Rows
                    newnode = e.Node.Nodes.Add("", row2("FFieldDesc"), "Img", "Img")
                    newnode2 = newnode.Nodes.Add("BillBaseImgView:" & row2("FFieldName"), "查看", "View", "View")
                    newnode2.Tag = templateid
                    newnode2 = newnode.Nodes.Add("BillBaseImgEdit:" & row2("FFieldName"), "编辑", "Edit", "Edit")
                    newnode2.Tag = templateid
                Next
                rs2.Dispose()
                rs2 = Nothing

            ' "BillGridCols:" is 13 characters, so Mid(Name,14) is the grid ID that followed the
            ' colon. CShort throws if that text is not numeric. The Tag is the class ID or
            ' template ID set by the parent.
            Case Strings.Left(e.Node.Name, 13) = "BillGridCols:"
                Dim templateid As String, gridid As Short
                Dim rs2 As DataTable, row2 As DataRow
                Dim newnode1 As TreeNode
                templateid = CType(e.Node.Tag, String)
                gridid = CShort(Mid(e.Node.Name, 14))
                rs2 = m_Cnn.GetDataTable("Select FGridID,FFieldName,case FDescript When '' Then case FCaption When '' Then FFieldName Else FCaption End Else FDescript End as FFieldDesc from t_m_ctl_gridcol Where FTemplateID='" & Replace(templateid, "'", "''") & "' And FGridID=" & gridid & " And FProtect=1 And FFieldName<>'' Order By FIndex")
                For Each row2 In rs2.Rows
                    ' Every column node has the same Name and no placeholder. The view and edit
                    ' leaves carry the grid ID in their Name and the template ID plus field in
                    ' their Tag: grid 2 and field FQty give "BillGridColView:2" with Tag
                    ' "T1<TAB>FQty".
                    newnode1 = e.Node.Nodes.Add("BillGridCol", row2("FFieldDesc"), "Col", "Col")
                    newnode = newnode1.Nodes.Add("BillGridColView:" & gridid, "查看", "View", "View")
                    newnode.Tag = templateid & vbTab & row2("FFieldName")
                    newnode = newnode1.Nodes.Add("BillGridColEdit:" & gridid, "编辑", "Edit", "Edit")
                    newnode.Tag = templateid & vbTab & row2("FFieldName")
                Next
                rs2.Dispose()
                rs2 = Nothing

            ' Report folders re-enter this Case. Reports are listed with FReportStyle above -1 as
            ' "ReportView" nodes. Their visible, protected columns are loaded at once instead of
            ' through a placeholder.
            Case e.Node.Name = "Reports", e.Node.Name = "R-Group"
                Dim reportgrouprows As DataTable
                Dim grouprow As DataRow, newnod As TreeNode
                Dim coltable As DataTable = Nothing
                Dim colnode As TreeNode, colrow As DataRow, colviewnode As TreeNode

                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Report' And FParentID=" & Val(e.Node.Tag) & " Order by FCode"
                Else
                    sql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Report.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FClass='Report' And a.FParentID=" & Val(e.Node.Tag) & " Order by a.FCode"
                End If
                reportgrouprows = m_Cnn.GetDataTable(sql)
                For Each grouprow In reportgrouprows.Rows
                    newnod = e.Node.Nodes.Add("R-Group", grouprow("FName"), "Folder", "Folder")
                    newnod.Tag = grouprow("FID")
                    newnod.Nodes.Add("")
                Next

                If ModLanguage.IsDefaultLanguage Then
                    sql = "Select FReportID,FReportName,FReportStyle from t_r_main Where FParentID=" & Val(e.Node.Tag) & " And FProtect=1 And FReportStyle>-1 Order by FIndex"
                Else
                    sql = "Select a.FReportID,IsNull(l.FText,a.FReportName) as FReportName,a.FReportStyle from t_r_main a left outer join t_LanguageData l on l.FKey='t_r_main.'+a.FReportID And l.FClass=1 And l.FLanguageName='" & Replace(LanguageName, "'", "''") & "' Where a.FParentID=" & Val(e.Node.Tag) & " And a.FProtect=1 and a.FReportStyle>-1 Order by a.FIndex"
                End If
                reportgrouprows = m_Cnn.GetDataTable(sql)
                For Each grouprow In reportgrouprows.Rows
                    newnod = e.Node.Nodes.Add("ReportView", grouprow("FReportName"), "View", "View")
                    newnod.Tag = grouprow("FReportID")
                    ' FReportStyle picks the column source: 0 reads t_r_sql_query_field and uses
                    ' FIndex as the field name, 1 reads t_r_sp_colset, and 2 reads
                    ' t_r_ud_grid_col. Any other style leaves coltable as Nothing, so that report
                    ' gets no column node.
                    Select Case grouprow("FReportStyle")
                        Case 0
                            coltable = m_Cnn.GetDataTable("Select FIndex as FFieldName,case when FCaption<>'' then FCaption else FFieldName end as FText from t_r_sql_query_field Where FQueryID='" & Replace(grouprow("FReportID").ToString, "'", "''") & "' And FQueryType=0 And FVisible=1 And FProtect=1 Order by FIndex")
                        Case 1
                            coltable = m_Cnn.GetDataTable("Select FFieldName,case when FText<>'' then FText else FFieldName end as FText from t_r_sp_colset Where FReportID='" & Replace(grouprow("FReportID").ToString, "'", "''") & "' And FVisible=1 And FProtect=1 Order by FIndex")
                        Case 2
                            coltable = m_Cnn.GetDataTable("Select FFieldName,case when FCaption<>'' then FCaption else FFieldName end as FText from t_r_ud_grid_col Where FReportID='" & Replace(grouprow("FReportID").ToString, "'", "''") & "' And FVisible=1 And FProtect=1 Order by FIndex")
                    End Select
                    If coltable IsNot Nothing Then
                        If coltable.Rows.Count > 0 Then
                            ' The column folder has an empty Name and is only created when the
                            ' report has at least one visible, protected column.
                            colnode = newnod.Nodes.Add("", "列", "Col", "Col")
                            For Each colrow In coltable.Rows
                                colviewnode = colnode.Nodes.Add("ReportColView:" & colrow("FFieldName"), colrow("FText"), "View", "View")
                                ' Each column leaf is tagged with report ID and style separated by
                                ' a tab, for example "R01<TAB>1", so its source table can be told
                                ' apart later.
                                colviewnode.Tag = grouprow("FReportID") & vbTab & grouprow("FReportStyle")
                            Next
                        End If
                        coltable.Dispose()
                        ' Resetting coltable to Nothing keeps a report whose style matches no Case
                        ' from reusing the previous report's columns.
                        coltable = Nothing
                    End If
                Next
                reportgrouprows.Dispose()
                reportgrouprows = Nothing

            ' Custom functions form their own hierarchy under FParentID, ordered by FIndex then
            ' FCode. Folder rows are named "CustomFunctions" and get a placeholder, so expanding
            ' them re-enters this Case with their FID as the new parent.
            Case e.Node.Name = "CustomFunctions"
                Dim funcrows As DataTable, funcrow As DataRow, funcnode As TreeNode
                funcrows = m_Cnn.GetDataTable("Select * from t_CustomFunctions Where FParentID=" & Val(e.Node.Tag) & " Order by FIndex,FCode")
                For Each funcrow In funcrows.Rows
                    ' Nodes.Add with text only leaves the Name empty, so the Name and image keys
                    ' are set afterwards according to FIsFunction.
                    funcnode = e.Node.Nodes.Add(funcrow("FName"))
                    funcnode.Tag = funcrow("FID")
                    ' A function row becomes a "CustomFunction" leaf with no placeholder; any
                    ' other row is treated as a folder.
                    If CBool(funcrow("FIsFunction")) Then
                        funcnode.Name = "CustomFunction"
                        funcnode.ImageKey = "CustomFunction"
                        funcnode.SelectedImageKey = "CustomFunction"
                    Else
                        funcnode.Name = "CustomFunctions"
                        funcnode.Nodes.Add("")
                        funcnode.ImageKey = "Folder"
                        funcnode.SelectedImageKey = "Folder"
                    End If
                Next
                funcrows.Dispose()
                funcrows = Nothing
        End Select

    End Sub

#End Region

End Class
