''' <summary>
''' Shows the visible print templates of one class and parent from t_pnt_form in a list view, marks
''' and preselects a default, and closes with OK when exactly one item is selected; each item's Tag
''' holds its format ID. The default comes from DefaultFormatID when the caller sets it, otherwise
''' from the value saved under Key-DefaultFormatID, otherwise from the row flagged FDefault. The
''' view mode is saved under Key on close and restored on load. Other buttons save or delete
''' Key-BtnDefaultFormatID.
''' </summary>
Friend Class frmPrintFormatSel
    Friend [Class] As PrintTemplateClassEnum
    Friend ParentID As String
    Friend DefaultFormatID As String
    Friend ShowDefaultFormat As Boolean
    Friend Key As String
Private Sub frmPrintFormatSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Dim oi As ListViewItem
    EasyUser.SetSkin(Me)
    EasyUser.SetFormLanguage("Basic.frmPrintFormatSel", Me)

    Dim rs As DataTable
    Dim r, i As ListViewItem

    ' Single quotes in ParentID are doubled so the SQL string literal stays intact.
    rs = CnnMain.GetDataTable("Select FFormatID,FFormatName,FDefault from t_pnt_form " & _
                        "Where FClass=" & CStr([Class]) & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FVisible=1 Order by FIndex")
    Dim savedBuiltIn As Boolean = False
    If DefaultFormatID = "" Then
        ' The vbNullChar fallback tells "never saved" apart from a saved empty string, which means
        ' the built-in entry was chosen.
        DefaultFormatID = EasyUser.ReadLocalValue(Key & "-DefaultFormatID", vbNullChar)
        ' True only when the saved value was empty and the built-in entry will be shown, so the
        ' FDefault flag must not override that choice.
        savedBuiltIn = (DefaultFormatID = "") AndAlso [Class] <> PrintTemplateClassEnum.Other AndAlso ShowDefaultFormat
        If DefaultFormatID = vbNullChar Then DefaultFormatID = ""
    End If
    For Each rw As DataRow In rs.Rows
        ' Image index 1 is the default-marker icon.
        i = ListView1.Items.Add(rw("FFormatName"), IIf(rw("FDefault"), 1, 0))
        i.Tag = rw("FFormatID")
        ' Later matches overwrite oi, so if several rows are flagged FDefault, the last one is
        ' preselected.
        If DefaultFormatID = "" AndAlso Not savedBuiltIn Then
            If rw("FDefault") Then
                oi = i
            End If
        Else
            If rw("FFormatID") = DefaultFormatID Then
                oi = i
            End If
        End If
    Next

    If [Class] <> PrintTemplateClassEnum.Other AndAlso ShowDefaultFormat Then
        ' The built-in entry has an empty Tag and becomes the default only when no row matched.
        r = ListView1.Items.Insert(0, "缺省模板", IIf(oi Is Nothing, 1, 0))
        r.Tag = ""
        If oi Is Nothing Then oi = r
    End If
    ' If no item matched, for example when a saved ID is no longer visible, the first item is
    ' selected.
    If ListView1.Items.Count > 0 Then
        If Not oi Is Nothing Then
            oi.Focused = True
            oi.Selected = True
        Else
            ListView1.Items(0).Focused = True
            ListView1.Items(0).Selected = True
        End If
    End If
    ' A missing value falls back to 0, which is View.LargeIcon; any other value leaves the
    ' designer's view unchanged.
    Select Case Val(EasyUser.ReadLocalValue(Key, 0))
        Case View.LargeIcon
            cmdLargeIcon.Checked = True
            ListView1.View = View.LargeIcon
        Case View.List
            cmdSmallIcon.Checked = True
            ListView1.View = View.List
    End Select
End Sub

Private Sub btnSetAsDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetAsDefault.Click
    If ListView1.SelectedItems.Count = 1 Then
        ' Saving an empty Tag here makes the next load select the built-in entry.
        EasyUser.SaveLocalValue(Key & "-DefaultFormatID", ListView1.SelectedItems(0).Tag)
        Dim i As Int32
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).ImageIndex = 0
        Next
        ListView1.SelectedItems(0).ImageIndex = 1
    End If
End Sub

Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
    Me.Close()
End Sub

Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
    ' Without exactly one selection the click does nothing and the dialog stays open.
    If ListView1.SelectedItems.Count = 1 Then
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End If
End Sub

Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.DoubleClick
    btnOk_Click(btnOk, e)
End Sub

Private Sub cmdLargeIcon_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLargeIcon.Click
    ListView1.View = View.LargeIcon
    cmdLargeIcon.Checked = True
    cmdSmallIcon.Checked = False
End Sub

Private Sub cmdSmallIcon_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSmallIcon.Click
    ListView1.View = View.List
    cmdLargeIcon.Checked = False
    cmdSmallIcon.Checked = True
End Sub

Private Sub frmPrintFormatSel_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
    EasyUser.SaveLocalValue(Key, ListView1.View)
End Sub

Private Sub btnSetBtnDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetBtnDefault.Click
    If ListView1.SelectedItems.Count = 1 Then
        If MsgBox("设定按钮默认即在点击按钮[预览][打印]时直接使用选择的模板而不显示本对话框，可以使用文件菜单中的[预览][打印]重新调出本对话框，确定设定？", _
            MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            EasyUser.SaveLocalValue(Key & "-BtnDefaultFormatID", ListView1.SelectedItems(0).Tag)
        End If

    End If
End Sub

Private Sub btnClearBtnDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearBtnDefault.Click
    EasyUser.DeleteLocalValue(Key & "-BtnDefaultFormatID")
End Sub
End Class
