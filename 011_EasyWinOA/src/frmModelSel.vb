''' <summary>
''' Lets the user pick a document template registered for one source (SrcID, SrcType). The caller
''' sets the public fields before showing the form. Load then queries t_OA_DocInfo, adds one item
''' per template with its FDocInfoID in Tag, can append a default-template entry, and preselects the
''' first item. OK or double-click returns DialogResult.OK only with one item selected. The
''' large-icon or list view is saved on close and restored on the next load.
''' </summary>
Friend Class frmModelSel

    Friend SrcType As Short
    Friend SrcID As String
    Friend ModelType As String '模板类型，如果为""则为Excel导出模板和Word导出模板
    Friend DefModelVisible As Boolean

    Private Sub frmModelSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.frmPrintFormatSel", Me)

        Dim itm As ListViewItem = Nothing
        Dim dr As DataRow
        ' Quotes in SrcID and ModelType are doubled before going into the SQL text. An empty
        ' ModelType widens the filter to both Excel and Word export node types, ordered by FIndex.
        Dim dt As DataTable = Cnn.GetDataTable("Select FDocInfoID,FDocInfoName from t_OA_DocInfo " & _
                                    "Where FSrcID='" & Replace(SrcID, "'", "''") & "' And FSrcType=" & SrcType & " And " & IIf(ModelType = "", "FNodeType In ('excelexport','wordexport')", "FNodeType='" & Replace(ModelType, "'", "''") & "'") & " Order by FIndex")
        For Each dr In dt.Rows
            Dim itm2 As ListViewItem = ListView1.Items.Add(dr.Item("FDocInfoName"), 1)
            itm2.Tag = dr.Item("FDocInfoID")
        Next

        If DefModelVisible Then
            ' Its Tag stays Nothing, unlike the template rows, which carry their FDocInfoID.
            ListView1.Items.Add("缺省模板", 1)
        End If

        If ListView1.Items.Count > 0 Then
            If Not itm Is Nothing Then
                itm.Focused = True
                itm.Selected = True
            Else
                ListView1.Items(0).Focused = True
                ListView1.Items(0).Selected = True
            End If
        End If

        ' The view is stored as its View enum value, where 0 is LargeIcon and 3 is List. Any other
        ' value keeps the designer's view and menu checks.
        Dim SavedView As Double = Val(EasyUser.ReadLocalValue("EasyOA.ExportModelSel", 0))
        If SavedView = 0 Then
            cmdLargeIcon.Checked = True
            ListView1.View = View.LargeIcon
        ElseIf SavedView = 3 Then
            cmdSmallIcon.Checked = True
            ListView1.View = View.List
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' With nothing selected the click does nothing, so the dialog stays open.
        If ListView1.SelectedItems.Count = 1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        btnOk_Click(btnOk, e)
    End Sub

    Private Sub cmdLargeIcon_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLargeIcon.Click
        ListView1.View = View.LargeIcon
        cmdLargeIcon.Checked = True
        cmdSmallIcon.Checked = False
    End Sub

    Private Sub cmdSmallIcon_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSmallIcon.Click
        ListView1.View = View.List
        cmdLargeIcon.Checked = False
        cmdSmallIcon.Checked = True
    End Sub

    Private Sub frmModelSel_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        EasyUser.SaveLocalValue("EasyOA.ExportModelSel", ListView1.View)
    End Sub

End Class
