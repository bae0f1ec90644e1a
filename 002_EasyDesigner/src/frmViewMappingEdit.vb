' A dialog that registers or edits the mapping of a database view to a related data table, with an
' optional filter, and writes the result into the parent manager form's grid. On load it fills the
' view list from sysobjects and the related-data list from a fixed empty entry, the t_Item entry
' and the t_itemclass rows. In edit mode it preselects both lists from the grid's current row.
' Each related-data value is stored as "table|filter" and split again on OK. pForm and AddOrEdit
' must be set before the form loads.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyFC
Public Class frmViewMappingEdit
    Friend pForm As frmViewMappingMgr
    Friend AddOrEdit As DBKeyAddOrEdit

    Private Sub frmViewMappingEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dt As DataTable
        dt = Cnn.GetDataTable("Select name from sysobjects Where xtype='V' and category=0 order by name")
        For Each dr As DataRow In dt.Rows
            cmbView.Items.Add(dr("name"))
        Next
        dt.Dispose()
        dt = Nothing

        ' Index 0 is the empty entry and index 1 is t_Item; the edit branch below and the fallback
        ' of SearchPropertyId both rely on these positions.
        CmbRelData.AddItem("----无----", "")
        CmbRelData.SelectedIndex = 0

        CmbRelData.AddItem("基础资料公共表", "t_Item")

        dt = Cnn.GetDataTable("SELECT FSQLTableName,FName FROM t_itemclass ORDER BY FIndex")
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            CmbRelData.AddItem(dt.Rows(i).Item("FName"), dt.Rows(i).Item("FSQLTableName"))
        Next
        dt.Dispose()
        dt = Nothing

        CmbRelData.SelectedIndex = 0

        If AddOrEdit = DBKeyAddOrEdit.Add Then
            Me.Text = "视图映射-注册"
        Else
            Me.Text = "视图映射-修改"

            cmbView.Text = pForm.EasyGrid1.Item(Nothing, "FViewName", BufferNameEnum.PrimaryBuffer, True)

            Select Case LCase(pForm.EasyGrid1.Item(Nothing, "FTableName", BufferNameEnum.PrimaryBuffer, True))
                Case "t_item"
                    CmbRelData.SelectedIndex = 1

                    ' For t_Item the saved filter is folded into the entry's value as
                    ' "t_Item|filter", so the filter button and OK can read it back.
                    CmbRelData.ItemValue(1) = "t_Item|" & pForm.EasyGrid1.Item(Nothing, "FFilter", BufferNameEnum.PrimaryBuffer, True)
                Case Else
                    ' Other tables are matched by their value, and a table that is not in the list
                    ' selects the empty entry.
                    CmbRelData.SelectedIndex = SearchPropertyId(CmbRelData, pForm.EasyGrid1.Item(Nothing, "FTableName", BufferNameEnum.PrimaryBuffer, True), pForm.EasyGrid1.Item(Nothing, "FFilter", BufferNameEnum.PrimaryBuffer, True))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns the first index whose trimmed, upper-cased value equals ListItem plus "|ItemData"
    ''' when ItemData is nonempty, or 0 when nothing matches; e.g. ListItem "t_Item" with ItemData
    ''' "" matches the value "t_Item".
    ''' </summary>
    Private Function SearchPropertyId(ByVal CmbRake As Win.Input.ComboBox, ByVal ListItem As String, ByVal ItemData As String) As Integer
        Dim i As Integer

        For i = 0 To CmbRake.Items.Count - 1
            If UCase(Trim(CmbRake.ItemValue(i))) = UCase(Trim(ListItem)) & IIf(ItemData = "", "", "|" & ItemData) Then
                Return i
            End If
        Next

        Return 0
    End Function

    Private Sub CmbRelData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbRelData.SelectedIndexChanged
        ' The width is reset on every change and narrowed only for t_Item, which leaves room for
        ' the filter button.
        CmbRelData.Width = cmbView.Width
        btnSetItemSrcFilter.Visible = False

        If GetSubString(CmbRelData.SelectedValue, "|", 1) = "t_Item" Then
            CmbRelData.Width = CmbRelData.Width - btnSetItemSrcFilter.Width

            btnSetItemSrcFilter.Visible = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbView.Text = "" Then
            MsgBox("请选择视图！", MsgBoxStyle.Exclamation, "提示")
            cmbView.Focus()
            Return
        End If

        Dim lngRow As Integer

        If AddOrEdit = DBKeyAddOrEdit.Add Then
            ' A nonnegative row means another mapping already uses this view.
            If pForm.EasyGrid1.FindRow(cmbView.Text, 0, "FViewName", False, True, True) >= 0 Then
                MsgBox("该视图已经存在映射设置！", MsgBoxStyle.Exclamation, "提示")
                Return
            End If

            With pForm.EasyGrid1.Rows.Add
                .Item("FViewName", True) = cmbView.Text
                ' Table and filter come from the two halves of the selected value, so the empty
                ' entry stores two blanks.
                .Item("FTableName", True) = GetSubString(CmbRelData.SelectedValue, "|", 1)
                .Item("FFilter", True) = GetSubString(CmbRelData.SelectedValue, "|", 2)
            End With
        Else
            lngRow = pForm.EasyGrid1.FindRow(cmbView.Text, 0, "FViewName", False, True, True)
            ' Finding the row being edited is allowed; only a different row counts as a duplicate.
            If lngRow >= 0 AndAlso lngRow <> pForm.EasyGrid1.Row Then
                MsgBox("该视图已经存在映射设置！", MsgBoxStyle.Exclamation, "提示")
                Return
            End If

            pForm.EasyGrid1.Item(Nothing, "FViewName", BufferNameEnum.PrimaryBuffer, True) = cmbView.Text
            pForm.EasyGrid1.Item(Nothing, "FTableName", BufferNameEnum.PrimaryBuffer, True) = GetSubString(CmbRelData.SelectedValue, "|", 1)
            pForm.EasyGrid1.Item(Nothing, "FFilter", BufferNameEnum.PrimaryBuffer, True) = GetSubString(CmbRelData.SelectedValue, "|", 2)
        End If

        ' Pushes the added or changed row to the database before the dialog closes.
        pForm.EasyGrid1.Update()

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSetItemSrcFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetItemSrcFilter.Click
        Dim Dlg As New frmBasicClassSrcFilter

        ' The filter dialog starts from the current filter, and on OK the t_Item value is rebuilt
        ' so that OK saves the new filter.
        Dlg.SrcFilter = GetSubString(CmbRelData.SelectedValue, "|", 2)
        If Dlg.ShowDialog = DialogResult.OK Then
            CmbRelData.ItemValue(CmbRelData.SelectedIndex) = "t_Item|" & Dlg.SrcFilter
        End If

        Dlg.Dispose()
        Dlg = Nothing
    End Sub
End Class
