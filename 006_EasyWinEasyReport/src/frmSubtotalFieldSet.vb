''' <summary>
''' Lets the user pick which report fields to subtotal on, and in what order. On load it reads the
''' report's stored subtotal field list and captions, fills in any missing captions, and lists the
''' candidates in List1. Fields already named in SubtotalFields_Cur are then moved into List2. The
''' add, remove and move buttons shift items between or within the lists and call the list click
''' handlers to update button states. On OK, List2's values are joined with commas, saved as a
''' per-user value for the report, and the form closes with an OK result.
''' </summary>
Friend Class frmSubtotalFieldSet
    Friend ReportID As String
    Friend ReportStyle As Int16
    ''' <summary>
    ''' Comma-separated field names: on load it picks which fields start in List2, and after OK it
    ''' holds List2's values in their listed order.
    ''' </summary>
    Friend SubtotalFields_Cur As String

    ''' <summary>
    ''' Read only when ReportStyle is not 0 and no caption was found elsewhere.
    ''' </summary>
    Friend Grid As EasyGrid
    Private SubtotalField_Collection As New Collection

    Private Sub frmSubtotalFieldSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        EasyUser.SetFormLanguage("Report.frmSubtotalFieldSet", Me)

        Dim Str1 As String

        '快速取得所有的字段（查询字段或报表列）,作为可选的小计字段
        Dim Fields As String, Captions As String
        Dim arrField() As String, arrCaption() As String
        Dim I As Integer, J As Integer, FieldName As String

        ' The stored value has a field part and a caption part split by a tab. For example,
        ' ";Amount;Qty" with "Total,Count" gives the fields "Amount,Qty" once the leading ';' is
        ' dropped and the other ';' become commas.
        Str1 = CnnMain.GetSingleValue("Select FSubtotalFields from t_r_main Where FReportID='" & Replace(ReportID, "'", "''") & "'")
        Captions = EasyFC.GetSubString(Str1, vbTab, 2)
        ' Captions may be replaced with a language-specific text keyed by the report ID.
        Captions = EasyUser.GetLanguageText("Report." & ReportID & ".SubtotalFieldDescs", Captions)
        Str1 = EasyFC.GetSubString(Str1, vbTab, 1)
        If Strings.Left(Str1, 1) = ";" Then Str1 = Mid(Str1, 2)
        Fields = Replace(Str1, ";", ",")

        arrField = Split(Fields, ",")
        arrCaption = Split(Captions, ",")
        For I = 0 To arrField.Length - 1
            FieldName = Trim$(arrField(I))
            If FieldName <> "" Then
                ' Captions are matched to fields by position, so a shorter caption list leaves the
                ' trailing fields with an empty caption to look up.
                If arrCaption.Length > I Then
                    Str1 = Trim$(arrCaption(I))
                Else
                    Str1 = ""
                End If
                If Str1 = "" Then
                    ' Style 0 takes the caption from the report's query field definitions,
                    ' matching alias or name. Other styles try the column settings first and then
                    ' the grid column.
                    If ReportStyle = 0 Then
                        Str1 = CnnMain.GetSingleValue("Select FCaption from t_r_sql_query_field Where FQueryID='" & Replace(ReportID, "'", "''") & "' And FQueryType=0 And (FFieldAlias='" & Replace(FieldName, "'", "''") & "' Or FFieldName='" & Replace(FieldName, "'", "''") & "')")
                    Else
                        Str1 = CnnMain.GetSingleValue("Select FText from t_r_sp_colset Where FReportID='" & Replace(ReportID, "'", "''") & "' And FFieldName='" & Replace(FieldName, "'", "''") & "'")
                        If Str1 = "" Then
                            If Grid.Cols.IndexOf(FieldName, False) >= 0 Then
                                Str1 = Grid.Cols.Item(FieldName).Caption
                            End If
                        End If
                    End If
                End If
                ' A field for which no caption is found is left out of both lists.
                If Str1 <> "" Then
                    List1.AddItem(Str1, FieldName)
                End If
            End If
        Next

        ' Names not found in List1 are skipped. The others move to List2 in the order given here,
        ' not in List1's order.
        arrField = Split(SubtotalFields_Cur, ",")
        For I = 0 To arrField.Length - 1
            FieldName = Trim$(arrField(I))
            If FieldName <> "" Then
                J = List1.FindValue(FieldName)
                If J >= 0 Then
                    List2.AddItem(List1.Item(J), FieldName)
                    List1.RemoveItem(J)
                End If
            End If
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim I As Integer
        SubtotalFields_Cur = ""
        For I = 0 To List2.Items.Count - 1
            ' The IIf leaves out the comma before the first value, so "A" then "B" gives "A,B".
            SubtotalFields_Cur = SubtotalFields_Cur & IIf(SubtotalFields_Cur = "", "", ",") & List2.ItemValue(I)
        Next
        EasyUser.SaveUserPrivateValue("EasyReport.SubtotalFields." & ReportID, SubtotalFields_Cur)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Double-click calls this handler directly, so this check stops a move while the button is
        ' disabled.
        If sender.Enabled = False Then Exit Sub

        Dim I As Integer

        ' The old index is kept so the selection stays in place after removal. Removing index 2 of
        ' 3 leaves 2 items, so index 1 is selected.
        I = List1.SelectedIndex
        List2.AddItem(List1.SelectedRow)
        List1.RemoveItem(List1.SelectedIndex)
        If List1.Items.Count <= 0 Then
            sender.Enabled = False
        Else
            If I < List1.Items.Count Then
                List1.SelectedIndex = I
            Else
                List1.SelectedIndex = List1.Items.Count - 1
            End If
            ' This refreshes the button state. List1_Click only enables btnAdd and never disables
            ' it.
            List1_Click(List1, e)
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If sender.Enabled = False Then Exit Sub

        Dim I As Integer

        I = List2.SelectedIndex
        ' The row moves back to the end of List1, not to its original position.
        List1.AddItem(List2.SelectedRow)
        List2.RemoveItem(List2.SelectedIndex)
        If List2.Items.Count <= 0 Then
            sender.Enabled = False
        Else
            If I < List2.Items.Count Then
                List2.SelectedIndex = I
            Else
                List2.SelectedIndex = List2.Items.Count - 1
            End If
            ' This refreshes the Remove, Up and Down buttons for the new selection.
            List2_Click(List2, e)
        End If
    End Sub

    Private Sub List1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.Click
        If List1.SelectedIndex >= 0 Then
            btnAdd.Enabled = True
        End If
    End Sub

    Private Sub List2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List2.Click
        If List2.SelectedIndex >= 0 Then
            btnRemove.Enabled = True
        Else
            btnRemove.Enabled = False
        End If
        ' Up is disabled for the first item. Down is disabled for the last item or when nothing is
        ' selected.
        btnMoveUp.Enabled = List2.SelectedIndex > 0
        btnMoveDown.Enabled = List2.SelectedIndex >= 0 AndAlso List2.SelectedIndex < List2.ItemCount - 1
    End Sub

    Private Sub List1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.DoubleClick
        btnAdd_Click(btnAdd, Nothing)
    End Sub

    Private Sub List2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles List2.DoubleClick
        btnRemove_Click(btnRemove, Nothing)
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim I As Integer

        I = List2.SelectedIndex
        If I > 0 Then
            Dim Str1 As String
            Dim StrValue As String

            Str1 = List2.SelectedRow.text
            StrValue = List2.SelectedRow.value
            ' The move is done as a remove followed by an insert one place earlier, and the
            ' selection follows the item.
            List2.RemoveItem(I)
            List2.InsertItem(I - 1, Str1, StrValue)
            List2.SelectedIndex = I - 1
        End If
        List2_Click(List2, e)
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim I As Integer

        I = List2.SelectedIndex
        If I < List2.ItemCount - 1 Then
            Dim Str1 As String
            Dim StrValue As String

            Str1 = List2.SelectedRow.text
            StrValue = List2.SelectedRow.value
            List2.RemoveItem(I)
            ' The item is reinserted one place later, keeping its text and value pair.
            List2.InsertItem(I + 1, Str1, StrValue)
            List2.SelectedIndex = I + 1
        End If
        ' Called after the move so Up and Down reflect the item's new position.
        List2_Click(List2, e)
    End Sub
End Class
