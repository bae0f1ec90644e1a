' Handles the row editing of the filter-condition form. Switching tabs shows, hides and positions
' the shared edit-button panel. The add, insert, delete and clear buttons act on the condition
' grid that the selected tab holds, either directly in its Tag or in Panel2.Tag of the object in
' its Tag. Each edit seeds the Join and Operater cells with styles from the GetJoin functions and
' GetOperator1, then calls SetGridFilterMark so the tab caption's "(*)" suffix tracks whether any
' row names a real item. The Join styles are cached by name in GridWhere.Styles, so each is built
' once and shared by every grid.
Imports Easy.Win.EasyGrid
Imports Easy.Win.FC
Imports Easy.Win.DB

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A tab with no Tag leaves the buttons and the panel as they were. On a grid tab the panel is
    ''' pinned top-right at a fixed offset. On any other tab it is placed just below the splitter of
    ''' TabPageWhere.Tag and anchored only to the right.
    ''' </summary>
    Private Sub TabControlWhere_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlWhere.SelectedIndexChanged
        If TabControlWhere.SelectedTab.Tag Is Nothing Then Exit Sub
        btnAddRow.Visible = True
        btnInserRow.Visible = True
        btnDeleteRow.Visible = True
        btnEmpty.Visible = True

        If TypeOf TabControlWhere.SelectedTab.Tag Is EasyGrid Then
            pnlEditbtn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            pnlEditbtn.Top = 120 * rt
        Else
            pnlEditbtn.Anchor = AnchorStyles.Right
            pnlEditbtn.Top = TabPageWhere.Tag.SplitterDistance + TabControlWhere.TabPages(0).Top + 8 * rt
        End If

    End Sub

    ''' <summary>
    ''' Returning to the first outer tab replays the inner tab's layout logic. Any other tab hides
    ''' the four edit buttons.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 0 Then
            If TabControlWhere.SelectedTab IsNot Nothing Then
                TabControlWhere_SelectedIndexChanged(TabControlWhere, e)
            End If
        Else
            btnAddRow.Visible = False
            btnInserRow.Visible = False
            btnDeleteRow.Visible = False
            btnEmpty.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Scans tab i's grid from the top and stops at the first row whose trimmed Item is neither
    ''' blank nor the "000-无" placeholder, adding "(*)" to the caption once. If no row qualifies,
    ''' the suffix is stripped. For example, "Dept" with a row Item "010-Sales" becomes "Dept(*)",
    ''' and it becomes "Dept" again once that row is reset. Tabs whose Tag is not a grid are left
    ''' untouched.
    ''' </summary>
    Private Sub SetGridFilterMark(ByVal i As Integer)
        If TypeOf TabControlWhere.TabPages(i).Tag Is EasyGrid Then
            Dim aValueGrid As EasyGrid = TabControlWhere.TabPages(i).Tag
            Dim aTabPage As C1.Win.C1Command.C1DockingTabPage = TabControlWhere.TabPages(i)
            For row As Integer = 0 To aValueGrid.Rows.Count - 1
                If Trim(aValueGrid.Item(row, "Item")) <> "000-无" And Trim(aValueGrid.Item(row, "Item")) <> "" Then
                    If Strings.Right(aTabPage.Text, 3) <> "(*)" Then
                        aTabPage.Text = aTabPage.Text & "(*)"
                    End If
                    Exit Sub
                End If
            Next
            If Strings.Right(aTabPage.Text, 3) = "(*)" Then
                aTabPage.Text = Strings.Left(aTabPage.Text, Len(aTabPage.Text) - 3)
            End If
        End If

    End Sub


    Private Sub GridWhere_BeforeEdit(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs) Handles GridWhere.BeforeEdit

        ' Only grids without a Join column are guarded. There an Operater cell whose Tag converts
        ' to True refuses editing, while a Tag of Nothing converts to False and allows it.
        If sender.Cols.IndexOf("Join", False) = -1 Then
            Select Case e.Col
                Case sender.Cols.IndexOf("Operater")
                    e.Cancel = sender.Cell(e.Row, e.Col).Tag
            End Select
        End If

    End Sub

    Private Sub btnAddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRow.Click
        Dim aValueGrid As EasyGrid
        ' The selected tab carries either the grid itself or a container whose Panel2.Tag holds
        ' the grid. The same lookup repeats in every button handler.
        If TypeOf TabControlWhere.SelectedTab.Tag Is EasyGrid Then
            aValueGrid = TabControlWhere.SelectedTab.Tag
        Else
            aValueGrid = TabControlWhere.SelectedTab.Tag.Panel2.Tag
        End If
        ' The appended row gets the Join3 list, the only list that also offers a lone ")". Its
        ' Join value is left unset, and the operator defaults to "等于".
        With aValueGrid.Rows.Add
            .Cell("Join").Style = GetJoin3()
            .Cell("Operater").Style = GetOperator1(GridWhere)
            .Item("Operater") = "等于"
        End With

        SetGridFilterMark(TabControlWhere.SelectedIndex)

    End Sub
    Private Sub btnInserRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInserRow.Click
        Dim aValueGrid As EasyGrid
        If TypeOf TabControlWhere.SelectedTab.Tag Is EasyGrid Then
            aValueGrid = TabControlWhere.SelectedTab.Tag
        Else
            aValueGrid = TabControlWhere.SelectedTab.Tag.Panel2.Tag
        End If
        ' Inserts at the current row. If the new row lands at index 0 it becomes the first
        ' condition, so the row pushed to index 1 now needs a connector and gets the Join2 list
        ' with "并且". Otherwise the new row gets that list and value itself.
        With aValueGrid.Rows.Add(aValueGrid.Row)
            If .Index = 0 Then
                If aValueGrid.Rows.Count > 1 Then
                    aValueGrid.Cell(1, "Join").Style = GetJoin2()
                    aValueGrid.Item(1, "Join") = "并且"
                End If
            Else
                .Cell("Join").Style = GetJoin2()
                .Item("Join") = "并且"
            End If
            .Cell("Operater").Style = GetOperator1(GridWhere)
            .Item("Operater") = "等于"
        End With
        SetGridFilterMark(TabControlWhere.SelectedIndex)

    End Sub
    Private Sub btnDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click
        Dim aValueGrid As EasyGrid
        If TypeOf TabControlWhere.SelectedTab.Tag Is EasyGrid Then
            aValueGrid = TabControlWhere.SelectedTab.Tag
        Else
            aValueGrid = TabControlWhere.SelectedTab.Tag.Panel2.Tag
        End If
        With aValueGrid
            ' With more than one row, a row is removed and the row now first gets the first-row
            ' Join1 list with an empty connector, unless it already holds "(", which Join1 also
            ' allows. The last remaining row is never deleted; its cells are reset to the
            ' placeholder state instead, so the grid keeps one row.
            If .Rows.Count > 1 Then
                .Rows.Delete()
                If .Item(0, "Join") <> "(" Then
                    .Cell(0, "Join").Style = GetJoin1()
                    .Item(0, "Join") = ""
                End If
            Else
                .Item(, "Join") = ""
                .Item(, "Item") = "000-无"
                .Cell(.Row, "Operater").Style = GetOperator1(GridWhere)
                .Item(, "Operater") = "等于"
                .Item(, "InputValue") = ""
            End If

        End With
        SetGridFilterMark(TabControlWhere.SelectedIndex)

    End Sub

    Private Sub btnEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEmpty.Click
        Dim aValueGrid As EasyGrid
        If TypeOf TabControlWhere.SelectedTab.Tag Is EasyGrid Then
            aValueGrid = TabControlWhere.SelectedTab.Tag
        Else
            aValueGrid = TabControlWhere.SelectedTab.Tag.Panel2.Tag
        End If
        With aValueGrid
            ' Clearing leaves exactly one fresh row with only the operator seeded. If that row's
            ' Item is blank, SetGridFilterMark then removes the caption's "(*)".
            .Rows.DeleteAll()
            With .Rows.Add
                .Cell("Operater").Style = GetOperator1(GridWhere)
                .Item("Operater") = "等于"
            End With
        End With
        SetGridFilterMark(TabControlWhere.SelectedIndex)

    End Sub

    Private Sub GridWhere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GridWhere.Click
        ' Clicking reruns the enter-cell handling even when the clicked cell is already current.
        ' Because e is passed as Nothing, that handler must not read it.
        GridWhere_EnterCell(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Style for the first row, which offers only a blank or an opening parenthesis because no
    ''' earlier row precedes it to join to. It is created on the first request and reused by name
    ''' afterwards.
    ''' </summary>
    Private Function GetJoin1() As C1.Win.C1FlexGrid.CellStyle
        Dim re As C1.Win.C1FlexGrid.CellStyle = GridWhere.Styles("Join1")
        If re Is Nothing Then
            re = GridWhere.Styles.Add("Join1")
            Dim aList As New NoSortedList
            aList.Add(" ", " ")
            aList.Add("(", "(")
            re.DataMap = aList
        End If
        Return re
    End Function

    ''' <summary>
    ''' Connector list for rows after the first. The stored keys stay the fixed literal values,
    ''' while the display text comes from the language table and falls back to the same literal.
    ''' </summary>
    Private Function GetJoin2() As C1.Win.C1FlexGrid.CellStyle
        Dim re As C1.Win.C1FlexGrid.CellStyle = GridWhere.Styles("Join2")
        If re Is Nothing Then
            re = GridWhere.Styles.Add("Join2")
            Dim aList As New NoSortedList
            aList.Add("或者", EasyUser.GetLanguageText("Report.CustomFilter.Join.Or", "或者"))
            aList.Add("并且", EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且"))
            aList.Add("或者(", EasyUser.GetLanguageText("Report.CustomFilter.Join.Or", "或者") & "(")
            aList.Add("并且(", EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & "(")
            aList.Add(")或者", ")" & EasyUser.GetLanguageText("Report.CustomFilter.Join.Or", "或者"))
            aList.Add(")并且", ")" & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且"))
            re.DataMap = aList
        End If
        Return re
    End Function

    ''' <summary>
    ''' Same entries as Join2 plus a leading lone ")" option. This style is applied to rows appended
    ''' at the end of the grid.
    ''' </summary>
    Private Function GetJoin3() As C1.Win.C1FlexGrid.CellStyle
        Dim re As C1.Win.C1FlexGrid.CellStyle = GridWhere.Styles("Join3")
        If re Is Nothing Then
            re = GridWhere.Styles.Add("Join3")
            Dim aList As New NoSortedList
            aList.Add(")", ")")
            aList.Add("或者", EasyUser.GetLanguageText("Report.CustomFilter.Join.Or", "或者"))
            aList.Add("并且", EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且"))
            aList.Add("或者(", EasyUser.GetLanguageText("Report.CustomFilter.Join.Or", "或者") & "(")
            aList.Add("并且(", EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且") & "(")
            aList.Add(")或者", ")" & EasyUser.GetLanguageText("Report.CustomFilter.Join.Or", "或者"))
            aList.Add(")并且", ")" & EasyUser.GetLanguageText("Report.CustomFilter.Join.And", "并且"))
            re.DataMap = aList
        End If
        Return re
    End Function

End Class
