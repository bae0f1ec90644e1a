' Edits the pages of a C1 docking TabControl through a grid of FText (caption) and FName (page
' name) rows, then applies the edits on OK. Loading fills the grid and resets its change tracking,
' so rows added, inserted or removed afterwards carry new or deleted states. OK first removes
' pages for deleted rows by name. It then walks the remaining rows in order, creating pages for
' new rows and updating captions of modified ones, and renames the page at each row's index.
' Cancel closes without touching obj.
Imports Easy.Win

Public Class frmTabPagesEdit
    Friend obj As TabControl

    Private Sub frmTabPagesEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ltab As C1.Win.C1Command.C1DockingTabPage
        For Each ltab In obj.TabPages
            With EasyGrid1.Rows.Add
                .Item("FText") = ltab.Text
                .Item("FName") = ltab.Name
            End With
        Next
        ' Marks the loaded rows as unchanged, so on OK only rows added, edited or deleted
        ' afterwards are acted on.
        EasyGrid1.ResetDataStatus()
        EasyGrid1.Row = 0
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        With EasyGrid1.Rows.Add
            ' The caption uses the row count after the add, so with three rows the new one becomes
            ' 页框4; no FName is set here, and the page gets its name on OK.
            .Item("FText") = "页框" & CStr(EasyGrid1.Rows.Count)

        End With
    End Sub

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        ' Adds the new row at the current row's index rather than at the end, with the same
        ' default caption rule as btnAdd.
        With EasyGrid1.Rows.Add(EasyGrid1.Row)
            .Item("FText") = "页框" & CStr(EasyGrid1.Rows.Count)
        End With
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If EasyGrid1.Rows.Count > 0 Then
            ' Asks first because, as the prompt warns, removing a page on OK also removes every
            ' object inside it.
            If (MsgBox("删除页框将删除页框内的所有对象，确定删除？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes) Then
                EasyGrid1.Rows.Delete()
            End If
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If EasyGrid1.Rows.Count = 0 Then
            MsgBox("必须至少拥有一个页框！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If

        'tab中删除了页框的处理
        Dim i As Integer
        Dim ls_name As String
        Dim ltab As C1.Win.C1Command.C1DockingTabPage
        ' Deleted pages are found by the FName kept in the deleted buffer and removed before any
        ' page is added, so the page indexes used in the next loop follow the grid row positions.
        For i = 0 To EasyGrid1.Rows.DeletedRows - 1
            If EasyGrid1.ItemState(i, 1) = EasyGrid.ModifiedStateEnum.DataDeleted Then
                ls_name = EasyGrid1.Item(i, "FName", EasyGrid.BufferNameEnum.DeletedBuffer)
                ltab = obj.TabPages(ls_name)
                If Not (ltab Is Nothing) Then
                    ModDesign.RemoveTabPage(obj.FindForm, obj, ltab)
                End If
            End If
        Next

        For i = 0 To EasyGrid1.Rows.Count - 1
            ' A new row gets a fresh page inserted at index i; an edited row only has its caption
            ' copied to the existing page at that index.
            If EasyGrid1.ItemState(i, 0) = EasyGrid.ModifiedStateEnum.NewModified Then
                Dim ltabpage As New C1.Win.C1Command.C1DockingTabPage
                ltabpage.Text = EasyGrid1.Item(i, "FText")
                ModDesign.AddTabPage(obj.FindForm, obj, ltabpage, i)
            ElseIf EasyGrid1.ItemState(i, 0) = EasyGrid.ModifiedStateEnum.DataModified Then
                obj.TabPages(i).Text = EasyGrid1.Item(i, "FText")
            End If
            ' Each page is renamed from the control name and its index, e.g. tab1_0 and tab1_1, so
            ' the FName values loaded next time are unique and follow position.
            obj.TabPages(i).Name = obj.Name & "_" & i
        Next
        Me.DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
