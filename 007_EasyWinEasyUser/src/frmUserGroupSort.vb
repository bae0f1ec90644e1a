''' <summary>
''' Lets the user reorder the child groups of one parent group. Load lists them by their current
''' index, the move buttons shift the current row, and OK saves each row's position as the new
''' index.
''' </summary>
Friend Class frmUserGroupSort
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown.
    ''' </summary>
    Friend ParentID As Integer

    Private Sub frmUserGroupSort_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetSkin(Me, ModSkin.Skin)
        SetFormLanguage("User.frmUserGroupSort", LanguageName, Me)
        ' Groups with FID 1 and 2 are never listed, so they are never renumbered.
        Dim dt As DataTable = m_Cnn.GetDataTable("Select FID,FGroupName from t_UserGroup Where FParentID=" & ParentID & " And FID>2 Order By FIndex")
        For Each dr As DataRow In dt.Rows
            With EasyGrid1.Rows.Add()
                .Item(0) = dr("FGroupName")
                ' FID stays in the row Tag so OK can still find each group after rows move.
                .Tag = dr("FID")
            End With
        Next
        EasyGrid1.ScrollToRow(0)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim iRow As Integer
        For iRow = 0 To EasyGrid1.Rows.Count - 1
            ' FIndex becomes the zero-based grid position; the third row gets 2.
            m_Cnn.Execute("Update t_UserGroup set FIndex=" & iRow & " Where FID=" & Val(EasyGrid1.Rows(iRow).Tag))
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        If EasyGrid1.Row > 0 Then EasyGrid1.Rows.Move(EasyGrid1.Row, EasyGrid1.Row - 1)
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If EasyGrid1.Row < EasyGrid1.Rows.Count - 1 Then EasyGrid1.Rows.Move(EasyGrid1.Row, EasyGrid1.Row + 1)
    End Sub
End Class
