' Shows context help for this form and copies a multi-selector's chosen text, value and
' description into the grid's current row.
Partial Friend Class FrmGetParameter
    Inherits System.Windows.Forms.Form

#Region " 危险 "
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ModMain.EasyUser.Help(Me, "EasyWhere", Me.Name, CType(QueryType, String) & "-" & QueryID, Me.Text)
    End Sub
#End Region

    Private Sub MultiSelector1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSelector1.ValueChanged

        ' Editing is closed before the cell is written and reopened after it.
        Grid.FinishEditing()
        Grid.Item(Grid.Row, Grid.Col) = sender.Text '正常情况下   在Excel应该是值变化而不是Text
        Grid.StartEditing()
        ' The same row also keeps the selector's value and description in named columns.
        Grid.Item(Grid.Row, "ReturnValue") = sender.Value
        Grid.Item(Grid.Row, "DescriptValue") = sender.Descript

    End Sub

End Class
