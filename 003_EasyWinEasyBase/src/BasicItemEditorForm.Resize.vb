' Handles the item editor's form-level events. On resize, each property grid's Value column is
' widened to fill the space the Name column leaves, and its word-wrapped rows are re-fitted. Other
' handlers set which commands are visible or forward clicks to existing command handlers.
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyUser

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

    ' CommentMinHeight (50) is declared in BasicItemEditorForm.vb.

    Private Sub BasicItemEditorForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize

        Dim oCell As CellStyle

        ' Only tab pages whose Tag holds an EasyGrid are adjusted.
        For i As Int32 = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages(i).Tag Is EasyGrid Then
                Dim g As EasyGrid
                g = CType(PropPage.TabPages(i).Tag, EasyGrid)
                ' For example, a 400-wide grid with a 150-wide Name column gives Value 250.
                g.Cols("Value").Width = g.Width - g.Cols("Name").Width
                With g

                    For j As Int32 = 0 To .Rows.Count - 1
                        oCell = .Cell(j, "Value").Style
                        If oCell IsNot Nothing AndAlso oCell.WordWrap Then
                            .AutoSizeRow(j)
                            ' A wrapped row that auto-sizes to 20 is raised to CommentMinHeight,
                            ' 50.
                            If .Rows.Item(j).Height < CommentMinHeight Then
                                .Rows.Item(j).Height = CommentMinHeight
                            End If
                        End If
                    Next

                End With
            End If

        Next
    End Sub

    Private Sub cmdPrintMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintMenu.Popup
        cmdDownloadAllDoc.Visible = HaveDownloadableDoc(ItemClassID)
    End Sub

    Private Sub cmdDownloadAllDoc_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDownloadAllDoc.Click
        ' An ItemID of 0 means the item has not been saved, so the user is warned and nothing is
        ' downloaded.
        If ItemID = 0 Then
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        DownloadAllDoc(ItemClassID, ItemID)
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passes Nothing as event args, so cmdImageMgr_Click must not rely on them.
        cmdImageMgr_Click(cmdImageMgr, Nothing)
    End Sub

    Private Sub cmdSave_CommandStateQuery(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles cmdSave.CommandStateQuery
        Dim oCmd As C1.Win.C1Command.C1Command
        Dim objExpression As String
        For Each oCmd In C1CommandHolder1.Commands
            ' The second tab-separated field of a "Design:" category is an expression that sets
            ' the command's visibility. An empty field leaves visibility unchanged.
            If Strings.Left(oCmd.Category, 7) = "Design:" Then
                objExpression = EasyFC.GetSubString(oCmd.Category, vbTab, 2)
                If objExpression <> "" Then
                    oCmd.Visible = GetExpressionValue(objExpression)
                End If
            End If
        Next
    End Sub


End Class
