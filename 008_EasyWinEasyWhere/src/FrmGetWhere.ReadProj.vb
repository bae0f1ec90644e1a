' Lets the user choose sort fields for a query, and loads a saved filter scheme back into the
' form's condition grids and sort list. The sort buttons and double-clicks move a field between
' gridFields and gridOrderByFields by hiding the field row and showing it again. BuildSQLOrder
' turns gridOrderByFields into an ORDER BY text and a readable description. Selecting a scheme
' node in TreeView1 sets the scheme buttons, picks the local SQLite or the main connection, and
' calls ReadFilterProj. ReadFilterProj rebuilds each condition grid from t_filterprojDetail and
' the sort list from t_filterprojSortFields, using Item to match saved field aliases to combo
' entries.
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid

Partial Friend Class FrmGetWhere
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends to OrderByString and OrderByDepiction without clearing them, so any text already in
    ''' them is kept and continued after a comma. For example, rows (a, Name, 降序) and ("", ID, 升序)
    ''' add "a.Name Desc,ID". An empty table alias drops the dot, and only 降序 adds a suffix.
    ''' </summary>
    Private Sub BuildSQLOrder()
        Dim i As Integer
        For i = 0 To gridOrderByFields.Rows.Count - 1
            OrderByString = OrderByString & IIf(OrderByString <> "", ",", "") & _
            gridOrderByFields.Item(i, "FTableAlias") & IIf(gridOrderByFields.Item(i, "FTableAlias") <> "", ".", "") & gridOrderByFields.Item(i, "FFieldAlias") & IIf(gridOrderByFields.Item(i, "FSortType") = "降序", " Desc", "")
            OrderByDepiction = OrderByDepiction & IIf(OrderByDepiction <> "", ",", "") & gridOrderByFields.Item(i, "FCaption") & IIf(gridOrderByFields.Item(i, "FSortType") = "降序", " 降序", "")
        Next

    End Sub

    ''' <summary>
    ''' Acts only when the current field row is still visible, so a field already in the sort list
    ''' can't be added twice.
    ''' </summary>
    Private Sub btnAddOrder_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnAddOrder.Click
        Dim Row As Integer
        Dim n As Integer
        Dim i As Integer

        If gridFields.Rows(gridFields.Row).Visible = True Then
            With gridOrderByFields.Rows.Add
                .Item("FTableAlias") = gridFields.Item(, "FTableAlias")
                .Item("FFieldAlias") = gridFields.Item(, "FFieldAlias")
                .Item("FCaption") = gridFields.Item(, "FCaption")
                ' New sort fields always start with the 升序 sort type. BuildSQLOrder adds no suffix
                ' for it.
                .Item("FSortType") = "升序"
            End With
            ' The field is hidden rather than removed, so btnRemoveOrder_Click can show it again.
            gridFields.Rows(gridFields.Row).Visible = False
            ' Counts the visible rows left in n. It sets i only when the first visible row lies
            ' after the current row. Otherwise i stays 0. For example, with row 1 current and row
            ' 0 already hidden, the first visible row is 2, so the grid scrolls to 2. If row 0 is
            ' still visible, it scrolls to 0.
            For Row = 0 To gridFields.Rows.Count - 1
                If gridFields.Rows(Row).Visible = True Then
                    n = n + 1
                    If n = 1 And Row > gridFields.Row Then
                        i = Row
                    End If
                End If
            Next
            If n = 0 Then
                btnAddOrder.Enabled = False
            Else
                gridFields.ScrollToRow(i)
            End If
            btnRemoveOrder.Enabled = True
            ' The "(*)" suffix on the tab marks that at least one sort field is set.
            tbpOrderBy.Text = EasyUser.GetLanguageText("Report.CustomFilter.TabControl1.tbpOrderBy", "排序") & "(*)"
        End If
    End Sub

    Private Sub btnRemoveOrder_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnRemoveOrder.Click
        Dim Row As Integer
        ' Looks up the field only by FFieldAlias, starting at row 0. If two tables share an alias,
        ' the first matching row is the one shown again.
        Row = gridFields.FindRow(gridOrderByFields.Item(, "FFieldAlias"), 0, "FFieldAlias")
        gridFields.Rows(Row).Visible = True
        gridOrderByFields.Rows.Delete(gridOrderByFields.Row)
        ' When the last sort field is removed, the tab loses its "(*)" mark and there is nothing
        ' left to remove.
        If gridOrderByFields.Rows.Count = 0 Then
            btnRemoveOrder.Enabled = False
            tbpOrderBy.Text = EasyUser.GetLanguageText("Report.CustomFilter.TabControl1.tbpOrderBy", "排序")
        End If
        btnAddOrder.Enabled = True
    End Sub


    Private Sub gridFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridFields.DoubleClick
        btnAddOrder_Click(btnAddOrder, e)
    End Sub

    Private Sub gridOrderByFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridOrderByFields.DoubleClick
        btnRemoveOrder_Click(btnRemoveOrder, e)
    End Sub

    ''' <summary>
    ''' ReadProj stays True while the condition grids are filled and is set back to False once every
    ''' tab page is done. FilterID and ProjName have their quotes doubled before they go into the
    ''' SQL text. Pages whose Tag is an EasyGrid are filled directly. Any other page Tag is reached
    ''' late-bound through Panel1 and Panel2.
    ''' </summary>
    Private Sub ReadFilterProj(ByVal DBCnn As EasyDBConnection, ByVal ProjName As String, ByVal FilterID As String, ByVal InitSetParaGrid As Boolean)
        Dim rdr As DataRow
        Dim Dt As DataTable
        Dim i As Integer
        Dim g As EasyGrid
        Dim NewRow As EasyGrid.RowCollection.Row
        Dim g1 As EasyGrid
        Dim ParasFiltertmp As ParasFilter
        Dim g2 As EasyGrid

        ReadProj = True
        For i = 0 To TabControlWhere.TabPages.Count - 1
            If TypeOf TabControlWhere.TabPages(i).Tag Is EasyGrid Then
                g = TabControlWhere.TabPages(i).Tag
                ' Val(g.Tag) selects the detail rows that were saved for this grid. FIndex keeps
                ' their saved order.
                Dt = DBCnn.GetDataTable("Select * from t_filterprojDetail Where FFilterID='" & Replace(FilterID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FGridID=" & Val(g.Tag) & " Order by FIndex")
                g.Redraw = False
                g.AllowEditing = False
                g.Reset()

                For Each rdr In Dt.Rows
                    NewRow = g.Rows.Add()
                    ' The first row takes a saved join only when it is empty or "(", so a list
                    ' never starts with a join word.
                    If NewRow.Index = 0 Then
                        If rdr("FJoin") = "" Or rdr("FJoin") = "(" Then
                            NewRow.Item("Join", False) = rdr("FJoin")
                        End If
                    Else
                        NewRow.Item("Join", False) = rdr("FJoin")
                    End If
                    ' Stores the combo entry that Item finds for the alias, not the raw alias.
                    ' When no entry matches, Item returns Nothing.
                    NewRow.Item("Item") = Item(TabControlWhere.TabPages(i).Tag, Trim(rdr("FFieldAlias")))
                    NewRow.Item("Operater", False) = rdr("FOperater")
                    NewRow.Item("InputValue", False) = rdr("FInputValue")
                    NewRow.Item("ReturnValue", False) = rdr("FReturnValue")
                    NewRow.Item("DescriptValue", False) = rdr("FDescriptValue")
                Next
                ' A blank row with the 等于 operator always follows the saved rows. When there were
                ' saved rows, its join is 并且.
                NewRow = g.Rows.Add()
                NewRow.Cell("Operater").Style = GetOperator1(GridWhere)
                NewRow.Item("Operater") = "等于"
                If g.Rows.Count > 1 Then
                    g.Item(g.Rows.Count - 1, "Join") = "并且"
                End If
                g.Redraw = True
                g.AllowEditing = True
                If g.Rows.Count = 0 Then
                    g.Rows.Insert()
                End If
            Else
                ' Rows saved under FGridID -1 hold parameter values. They are read only when
                ' InitSetParaGrid is True.
                If InitSetParaGrid = True Then
                    Dt = DBCnn.GetDataTable("Select * from t_filterprojDetail Where FFilterID='" & Replace(FilterID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FGridID=-1 Order by FIndex")
                    If TypeOf TabControlWhere.TabPages(i).Tag.Panel1.Tag Is EasyGrid Then
                        g1 = TabControlWhere.TabPages(i).Tag.Panel1.Tag
                        For Each rdr In Dt.Rows
                            ' A saved index is only applied if that parameter row exists. The
                            ' operator is only overwritten where the cell's Tag is 0.
                            If rdr("FIndex") < g1.Rows.Count Then
                                If g1.Cell(rdr("FIndex"), "Operater").Tag = 0 Then
                                    g1.Item(rdr("FIndex"), "Operater", , False) = rdr("FOperater")
                                End If
                                g1.Item(rdr("FIndex"), "InputValue", , False) = rdr("FInputValue")
                                g1.Item(rdr("FIndex"), "ReturnValue", , False) = rdr("FReturnValue")
                                g1.Item(rdr("FIndex"), "DescriptValue", , False) = rdr("FDescriptValue")
                            End If
                        Next
                    Else
                        ' When Panel1 holds no EasyGrid, it is used as a ParasFilter, and each
                        ' saved row is passed to SetValue by its index.
                        ParasFiltertmp = TabControlWhere.TabPages(i).Tag.Panel1.Tag
                        For Each rdr In Dt.Rows
                            ParasFiltertmp.SetValue(rdr("FIndex"), rdr("FOperater"), rdr("FReturnValue"), rdr("FInputValue"), rdr("FDescriptValue"))
                        Next
                    End If
                    Dt.Dispose()
                    Dt = Nothing
                End If
                g2 = TabControlWhere.TabPages(i).Tag.Panel2.Tag
                g2.Reset()
                g2.Rows.Insert()
                g2 = TabControlWhere.TabPages(i).Tag.Panel2.Tag
                ' The Panel2 grid is filled the same way as a direct grid, keyed by Val(g2.Tag).
                Dt = DBCnn.GetDataTable("Select * from t_filterprojDetail Where FFilterID='" & Replace(FilterID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' And FGridID=" & Val(g2.Tag) & " Order by FIndex")
                g2.Redraw = False
                g2.AllowEditing = False
                g2.Reset()

                For Each rdr In Dt.Rows
                    NewRow = g2.Rows.Add()
                    If NewRow.Index = 0 Then
                        If rdr("FJoin") = "" Or rdr("FJoin") = "(" Then
                            NewRow.Item("Join", False) = rdr("FJoin")
                        End If
                    Else
                        NewRow.Item("Join", False) = rdr("FJoin")
                    End If
                    NewRow.Item("Item") = Item(TabControlWhere.TabPages(i).Tag.Panel2.Tag, Trim(rdr("FFieldAlias")))
                    NewRow.Item("Operater", False) = rdr("FOperater")
                    NewRow.Item("InputValue", False) = rdr("FInputValue")
                    NewRow.Item("ReturnValue", False) = rdr("FReturnValue")
                    NewRow.Item("DescriptValue", False) = rdr("FDescriptValue")
                Next
                NewRow = g2.Rows.Add()
                NewRow.Cell("Operater").Style = GetOperator1(GridWhere)
                NewRow.Item("Operater") = "等于"
                If g2.Rows.Count > 1 Then
                    g2.Item(g2.Rows.Count - 1, "Join") = "并且"
                End If
                g2.Redraw = True
                g2.AllowEditing = True
                If g2.Rows.Count = 0 Then
                    g2.Rows.Insert()
                End If
            End If
        Next
        ReadProj = False

        ' The sort list is restored only when TabControl1 has exactly two pages. All fields are
        ' shown first, so sort fields from the previous scheme are undone.
        If TabControl1.TabPages.Count = 2 Then
            gridOrderByFields.Reset()
            For i = 0 To gridFields.Rows.Count - 1
                gridFields.Rows(i).Visible = True
            Next
            Dt = DBCnn.GetDataTable("Select * from t_filterprojSortFields Where FFilterID='" & Replace(FilterID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' Order by FIndex")
            For Each rdr In Dt.Rows
                For i = 0 To gridFields.Rows.Count - 1
                    If gridFields.Item(i, "FTableAlias") = rdr("FTableAlias") AndAlso _
                        gridFields.Item(i, "FFieldAlias") = rdr("FFieldAlias") Then
                        Exit For
                    End If
                Next
                ' When the inner loop ends without Exit For, i equals the row count. So this test
                ' is true only if both the table alias and the field alias matched. Saved sort
                ' fields with no matching field are dropped.
                If i < gridFields.Rows.Count Then
                    With gridOrderByFields.Rows.Add
                        .Item("FTableAlias") = rdr("FTableAlias")
                        .Item("FFieldAlias") = rdr("FFieldAlias")
                        .Item("FCaption") = gridFields.Item(i, "FCaption")
                        .Item("FSortType") = rdr("FSortType")
                    End With
                    gridFields.Rows(i).Visible = False
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Root nodes have no scheme, so they can only be saved as a new one. The child 默认方案 under the
    ''' first root can be saved but not deleted or renamed.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim i As Integer
        If e.Node.Parent Is Nothing Then
            cmdDeleteProj.Enabled = False
            cmdEditProjName.Enabled = False
            cmdSave.Enabled = False
            cmdSaveAsProj.Enabled = True
        Else
            If e.Node.Parent Is TreeView1.Nodes(0) And e.Node.Name = "默认方案" Then
                cmdDeleteProj.Enabled = False
                cmdEditProjName.Enabled = False
                cmdSave.Enabled = True
                cmdSaveAsProj.Enabled = True
            Else
                cmdDeleteProj.Enabled = True
                cmdEditProjName.Enabled = True
                cmdSave.Enabled = True
                cmdSaveAsProj.Enabled = True
            End If
            Dim DBCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            ' Schemes under the first root are read from the local SQLite configuration. All other
            ' schemes are read through CnnMain.
            If e.Node.Parent Is TreeView1.Nodes(0) Then
                If EasyUser.GetLocalConfigConnection(DBCnn) = False Then
                    ' If the local connection can't be set up, the jump skips loading and every
                    ' step after it. Only the button states set above change.
                    GoTo NextLoop
                End If
                ' The filter ID is "w-", the numeric QueryType, "-", and QueryID, plus "-" and
                ' AttachFilterID when that is set. For example, QueryType 3, QueryID "12" and no
                ' attached ID give "w-3-12".
                ReadFilterProj(DBCnn, e.Node.Name, "w-" & CStr(CInt(QueryType)) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, ""), True)
            Else
                ReadFilterProj(CnnMain, e.Node.Name, "w-" & CStr(CInt(QueryType)) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, ""), True)
            End If
            DBCnn.Dispose()
            DBCnn = Nothing

            For i = 0 To TabControlWhere.TabPages.Count - 1
                SetGridFilterMark(i)
            Next
            ' Both order buttons follow the scheme just read, not the one selected before it.
            If gridOrderByFields.Rows.Count = 0 Then
                tbpOrderBy.Text = EasyUser.GetLanguageText("Report.CustomFilter.TabControl1.tbpOrderBy", "排序")
                btnRemoveOrder.Enabled = False
            Else
                tbpOrderBy.Text = EasyUser.GetLanguageText("Report.CustomFilter.TabControl1.tbpOrderBy", "排序") & "(*)"
                btnRemoveOrder.Enabled = True
            End If
            ' Adding a sort field stays possible only while at least one field row is visible.
            Dim Count As Integer
            For i = 0 To gridFields.Rows.Count - 1
                If gridFields.Rows(i).Visible = True Then
                    Count = Count + 1
                End If
            Next
            If Count = 0 Then
                btnAddOrder.Enabled = False
            Else
                btnAddOrder.Enabled = True
            End If
        End If
NextLoop:
    End Sub

    ''' <summary>
    ''' Splits the grid's Item combo list on "|" and takes the part of each entry that
    ''' EasyFC.GetSubString returns for ";" and index 1. It compares that part, from its fifth
    ''' character on, with FieldAlias, ignoring case. It returns the whole part for the first match.
    ''' With no match, it ends without Return and yields Nothing.
    ''' </summary>
    Private Function Item(ByVal Grid As EasyGrid, ByVal FieldAlias As String) As String
        Dim str1 As String
        Dim StrList() As String
        Dim i As Integer
        StrList = Split(Grid.Cols("Item").ComboList, "|")
        For i = 0 To StrList.Length - 1
            str1 = EasyFC.GetSubString(StrList(i), ";", 1)
            If LCase(FieldAlias) = LCase(Mid(str1, 5)) Then
                Return str1
            End If
        Next
    End Function
End Class
