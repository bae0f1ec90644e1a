' Event handlers for the item editor form: a command dispatcher, a grid of per-field editor
' controls, and display settings saved per user. Each field editor's value is written back into
' the current row of the EasyGrid stored in the selected PropPage tab's Tag, and cmdSave.Enabled
' is set to flag unsaved changes. Command clicks pass through permission checks and condition
' checks, then to ModMain.IEventHandler, and only then to the built-in command code. The row
' height and drop-down options are applied to every grid held in a tab Tag, then saved under keys
' built from ItemClassID.
Imports Easy.Win.Input
Imports System.Reflection.Assembly
Imports System.Data.OleDb

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

#Region " Code"
#End Region

#Region " Designer"
#End Region

    ''' <summary>
    ''' The command's Category is a prefix ("Design:" or "User:") followed by data. For Design
    ''' commands, GetSubString reads the tab-separated fields: field 3 is a condition expression,
    ''' field 4 is the message shown when that condition fails, and field 5 set to "True" requests a
    ''' permission check.
    ''' </summary>
    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        ' When a grid row whose DataType is "颜色" is active, focus moves off the grid to TabPage1
        ' before the command runs.
        If TypeOf ActiveControl Is EasyGrid AndAlso CType(ActiveControl, EasyGrid).Item(, "DataType", , True) = "颜色" Then
            TabPage1.Focus()
        End If
        If Microsoft.VisualBasic.Left(e.Command.Category, 7) = "Design:" Then
            If GetSubString(e.Command.Category, vbTab, 5) = "True" AndAlso Not ModMain.EasyUser.CheckEnabledBasicCommand(ItemClassID, 1, e.Command.Name, True, 0) Then
                Exit Sub
            End If
            Dim Flag As String = GetSubString(e.Command.Category, vbTab, 3)
            ' If the condition fails and field 4 is empty, the whole If is skipped, so the command
            ' silently does nothing.
            If Flag <> "" AndAlso Not GetExpressionValue(Flag) Then
                Dim Text As String = GetSubString(e.Command.Category, vbTab, 4)
                If Text <> "" Then
                    MsgBox(Text, MsgBoxStyle.Information, "提示")
                    Exit Sub
                End If
            Else
                'raise event
                Dim cea As EventHandler.BasicDataEditorCommandClickEventArgs = New EventHandler.BasicDataEditorCommandClickEventArgs
                cea._ItemClassID = ItemClassID
                cea._ItemID = ItemID
                cea._CommandName = e.Command.Name
                ' External handlers see the command first; setting Handled stops the built-in
                ' processing below.
                ModMain.IEventHandler._BasicDataEditorCommandClick(Me, cea)
                If cea.Handled Then
                    cea = Nothing
                    Exit Sub
                Else
                    cea = Nothing
                End If

                ' Val reads the leading digits after "Design:" and stops at the first tab, so
                ' "Design:6" followed by a tab and more fields gives 6; a non-numeric start gives
                ' 0 and no built-in command runs.
                Dim Index As Short = CShort(Val(Mid(e.Command.Category, 8)))
                If Index > 0 Then
                    Dim bde As New BasicDataEditor(Me)
                    DoEditorFormCommandClass(ItemClassID, bde, e.Command, e.Command.Name, Index)
                    bde = Nothing
                    ' After built-in commands 6 and 7, the locate grid's current row is re-read by
                    ' FID = ItemID so it shows the changed record.
                    If Index = 6 OrElse Index = 7 Then
                        If Not RecLocateGrid Is Nothing Then
                            RecLocateGrid.RetrieveRow(RecLocateGrid.Row, SQLTableName & ".FID", ItemID)
                        End If
                    End If
                End If
            End If
        ElseIf Microsoft.VisualBasic.Left(e.Command.Category, 5) = "User:" Then
            ' The text after "User:" names an extension; it is checked only when non-empty.
            Dim ExtName As String = Mid(e.Command.Category, 6)
            If ExtName <> "" AndAlso Not ModMain.EasyUser.CheckEnabledExtend(ExtName, True, 0) Then
                Exit Sub
            End If
            Dim cea As EventHandler.BasicDataEditorCommandClickEventArgs = New EventHandler.BasicDataEditorCommandClickEventArgs
            Dim de As New BasicDataEditor(Me)
            cea._DataEditor = de
            cea._ItemClassID = ItemClassID
            cea._ItemID = ItemID
            cea._CommandName = e.Command.Name
            ' User commands exist only for external handlers, so the Handled flag is not read
            ' here.
            ModMain.IEventHandler._BasicDataEditorCommandClick(Me, cea)
            cea = Nothing
            de = Nothing
        End If
    End Sub

    Private Sub cmdPrintMenu_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintMenu.Click
        cmdPrint_Click(cmdPrint, e)
    End Sub

    ''' <summary>
    ''' Late-bound call, so the sender must expose OpenDropDown.
    ''' </summary>
    Private Sub EasyComboBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If chkAutoDropDownAtFocus.Checked Then
            sender.OpenDropDown()
        End If
    End Sub

    Private Sub EasyDatePicker_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' SetupEditor suppresses the dirty flag while editors are being loaded.
        If Not SetupEditor Then
            cmdSave.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The picker's text is copied into all four value columns of the current row.
    ''' </summary>
    Private Sub EasyDatePicker_ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)
        Dim Grd As EasyGrid
        Grd = CType(PropPage.SelectedTab.Tag, EasyGrid)
        Grd.Item(Grd.Row, "SrcField", , False) = sender.Text
        Grd.Item(Grd.Row, "FilterField", , False) = sender.Text
        Grd.Item(Grd.Row, "DisplayField", , False) = sender.Text
        Grd.Item(Grd.Row, "Value", , True) = sender.Text
        Grd = Nothing
    End Sub

    Private Sub EasyDatePicker_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Format <> "ShortTime" And sender.Format <> "LongTime" AndAlso chkAutoDropDownAtFocus.Checked Then
            sender.OpenDropDown()
        End If
    End Sub

    Private Sub EasyDocument_ValueChanged(ByVal sender As Object, ByVal e As Win.Input.ValueChangedEventArgs)
        Dim Grd As EasyGrid
        Grd = CType(PropPage.SelectedTab.Tag, EasyGrid)
        Grd.Item(Grd.Row, "SrcField", , False) = sender.Text
        Grd.Item(Grd.Row, "FilterField", , False) = sender.Text
        Grd.Item(Grd.Row, "DisplayField", , False) = sender.Text
        Grd.Item(Grd.Row, "Value", , True) = sender.Text
        ' Some documents also keep the user's file name in a second field of the item.
        If sender.DB_UserFileNameStoreField <> "" Then
            SetItemValue(Me, sender.DB_UserFileNameStoreField, sender.UserFileName)
        End If
        Grd.ItemState(Grd.Row, "Value") = EasyGrid.ModifiedStateEnum.DataModified
        cmdSave.Enabled = True
        Grd = Nothing
    End Sub

    ''' <summary>
    ''' NewValue is an ARGB integer kept in SrcField; the Value cell shows it as its background
    ''' colour.
    ''' </summary>
    Private Sub EasyColor_ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)
        Dim Grd As EasyGrid
        Dim Style As C1.Win.C1FlexGrid.CellStyle
        Grd = CType(PropPage.SelectedTab.Tag, EasyGrid)
        Grd.Item(Grd.Row, "SrcField", , False) = e.NewValue
        Style = Grd.Cell(Grd.Row, "Value").Style
        ' The cell style is created once, named after the row's SQLColumnName, and reused on later
        ' changes.
        If Style Is Nothing Then
            Style = Grd.Styles.Add(Grd.Item(Grd.Row, "SQLColumnName", , True))
            Grd.Cell(Grd.Row, "Value").Style = Style
        End If
        ' For example, NewValue -65536 (hex FFFF0000) gives opaque red.
        Style.BackColor = System.Drawing.Color.FromArgb(CType(e.NewValue, Integer))
        Grd.ItemState(Grd.Row, "Value") = EasyGrid.ModifiedStateEnum.DataModified
        Grd = Nothing
        cmdSave.Enabled = True
    End Sub

    Private Sub cmdLocate_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        ' Unsaved edits must be resolved first; if AskSaveData returns False, locating is
        ' cancelled and the current record stays.
        If cmdSave.Enabled Then
            If Not AskSaveData() Then
                Exit Sub
            End If
            cmdSave.Enabled = False
        End If
        ' The previous FilterParameters are passed back to GetWhere, and the accepted parameters
        ' are stored for the next search.
        If ModMain.EasyWhere.GetWhere(ItemClassID, 3, FilterParameters, Nothing, False, Nothing) Then
            Dim FID As Integer = ModMain.CnnMain.GetSingleValue("Select top 1 FID from " & SQLTableName & IIf(ModMain.EasyWhere.WhereString <> "", " Where " & ModMain.EasyWhere.WhereString, ""))
            FilterParameters = ModMain.EasyWhere.Parameters
            If FID > 0 Then
                ' The lock on the record being edited is released before another record is loaded.
                If EditMode = Win.MiriBex.OperateModeEnum.Edit AndAlso ItemID > 0 Then
                    ModMain.EasyUser.UnLockData(SQLTableName, ItemID)
                End If
                ReadData(FID)
                If Not RecLocateGrid Is Nothing Then
                    Dim Row As Integer
                    ' The locate grid, if present, is scrolled to the found record; a result below
                    ' 0 means the record is not listed.
                    Row = RecLocateGrid.FindRow(FID, 0, "FID", False, True, True)
                    If Row >= 0 Then
                        RecLocateGrid.ScrollToRow(Row)
                    End If
                End If
            Else
                MsgBox(ModMain.EasyUser.GetLanguageText("Basic.frmPointFind.Prompt1", "没有找到匹配的信息行！"), MsgBoxStyle.Information, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Sub

    Private Sub numRowHeight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numRowHeight.ValueChanged
        ' While BaseEvent is Nothing, nothing is applied or saved.
        If BaseEvent Is Nothing Then Exit Sub
        Dim I As Integer
        Dim Grd As EasyGrid
        For I = 0 To PropPage.TabPages.Count - 1
            If TypeOf CType(PropPage.TabPages(I), C1.Win.C1Command.C1DockingTabPage).Tag Is EasyGrid Then
                Grd = CType(CType(PropPage.TabPages(I), C1.Win.C1Command.C1DockingTabPage).Tag, EasyGrid)
                Grd.FlexGrid.Rows.MinSize = CInt(numRowHeight.Value)
                Grd = Nothing
            End If
        Next
        ' 18 is treated as the default, so only other heights are stored. For example, ItemClassID
        ' 5 and height 24 save 24 under "EasyBase-5-RowHeight".
        If numRowHeight.Value <> 18 Then
            ModMain.EasyUser.SaveUserPrivateValue("EasyBase-" & ItemClassID & "-RowHeight", Me.numRowHeight.Value)
        Else
            ModMain.EasyUser.DeleteUserPrivateValue("EasyBase-" & ItemClassID & "-RowHeight")
        End If
    End Sub

    Private Sub chkShowDropDownArrow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowDropDownArrow.CheckedChanged
        If BaseEvent Is Nothing Then Exit Sub
        Dim I As Integer
        Dim Grd As EasyGrid
        Dim J As Integer
        Dim Ctl As Object
        For I = 0 To PropPage.TabPages.Count - 1
            If TypeOf CType(PropPage.TabPages(I), C1.Win.C1Command.C1DockingTabPage).Tag Is EasyGrid Then
                Grd = CType(CType(PropPage.TabPages(I), C1.Win.C1Command.C1DockingTabPage).Tag, EasyGrid)
                For J = 0 To Grd.Rows.Count - 1
                    Ctl = Grd.Cell(J, "Value").Tag
                    ' Editor controls are held in the Tag of each row's Value cell; date pickers
                    ' are also given the EasyComboBox arrow enum value.
                    If TypeOf Ctl Is EasyComboBox Or TypeOf Ctl Is EasyDatePicker Then
                        Ctl.DropDownArrow = IIf(chkShowDropDownArrow.Checked, EasyComboBox.DropDownArrowEnum.Default, EasyComboBox.DropDownArrowEnum.None)
                    End If
                Next
                Grd = Nothing
            End If
        Next
        ' Auto drop-down is only selectable while arrows are shown.
        chkAutoDropDownAtFocus.Enabled = chkShowDropDownArrow.Checked
        If chkShowDropDownArrow.Checked Then
            ModMain.EasyUser.SaveUserPrivateValue("EasyBase-" & ItemClassID & "-DropDownStyle", "11")
        Else
            ' Checking this box fires its own handler, which saves the DropDownStyle key; the next
            ' line then deletes that key, so hidden arrows leave no stored setting.
            chkAutoDropDownAtFocus.Checked = True
            ModMain.EasyUser.DeleteUserPrivateValue("EasyBase-" & ItemClassID & "-DropDownStyle")
        End If
    End Sub

    Private Sub chkAutoDropDownAtFocus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoDropDownAtFocus.CheckedChanged
        If BaseEvent Is Nothing Then Exit Sub
        Dim I As Integer
        Dim Grd As EasyGrid
        Dim J As Integer
        Dim Ctl As Object
        For I = 0 To PropPage.TabPages.Count - 1
            If TypeOf CType(PropPage.TabPages(I), C1.Win.C1Command.C1DockingTabPage).Tag Is EasyGrid Then
                Grd = CType(CType(PropPage.TabPages(I), C1.Win.C1Command.C1DockingTabPage).Tag, EasyGrid)
                For J = 0 To Grd.Rows.Count - 1
                    Ctl = Grd.Cell(J, "Value").Tag
                    If TypeOf Ctl Is EasyComboBox Then
                        Ctl.OpenDropDownStyle = IIf(chkAutoDropDownAtFocus.Checked, EasyComboBox.OpenDropDownStyleEnum.Default, EasyComboBox.OpenDropDownStyleEnum.NeverAutoDropDown)
                    ElseIf TypeOf Ctl Is EasyDatePicker Then
                        Ctl.OpenDropDownStyle = IIf(chkAutoDropDownAtFocus.Checked, EasyDatePicker.OpenDropDownStyleEnum.Default, EasyDatePicker.OpenDropDownStyleEnum.NeverAutoDropDown)
                    End If
                Next
                Grd = Nothing
            End If
        Next
        ' The saved value is two characters: a leading "1" (written only while this handler runs)
        ' and then 1 or 0 for auto drop-down, giving "11" or "10".
        ModMain.EasyUser.SaveUserPrivateValue("EasyBase-" & ItemClassID & "-DropDownStyle", "1" & IIf(chkAutoDropDownAtFocus.Checked, 1, 0))
    End Sub

    Private Sub chkAutoAddNew_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoAddNew.CheckedChanged
        If BaseEvent Is Nothing Then Exit Sub
        ' Saved as a local value under a key without ItemClassID, so one setting covers every item
        ' class.
        ModMain.EasyUser.SaveLocalValue("EasyBase-AutoAddNew", CStr(IIf(chkAutoAddNew.Checked, 1, 0)))
    End Sub

    Private Sub EasyDocument_GetServerFileBytes(ByVal sender As Object, ByVal e As Easy.Win.Input.EasyDocument.GetServerFileBytesEventArgs)
        ' For example, a store path of "docs" and a value of "a.pdf" request "docs/a.pdf".
        e.FileBytes = GetServerFileBytes(CnnMain, sender.DB_ServerStorePath & "/" & sender.Value)
    End Sub

    Friend Sub EasyGridColEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
If Not ModMain.EasyUser.Skin Is Nothing Then
sender.BackColor = ModMain.EasyUser.Skin.EditorFocusBackColor
End If

' Only combo boxes whose source is a SELECT statement get their SQL rebuilt with dynamic filters
' on each entry.
If TypeOf sender Is Win.Input.EasyComboBox AndAlso LCase(Microsoft.VisualBasic.Left(sender.SourceString, 7)) = "select " Then
Dim cea As EventHandler.BasicItemSetDynamicFilterEventArgs = New EventHandler.BasicItemSetDynamicFilterEventArgs
Dim bde As New BasicDataEditor(Me)
Dim SourceString As String
Dim SourceCondFrom As Integer
Dim SourceCondString As String = ""
Dim ValidationString As String
Dim FilterString As Boolean
cea._DataEditor = bde
cea._ItemClassID = ItemClassID
cea._ItemID = ItemID
cea._SrcTable = CType(PropPage.SelectedTab.Tag, EasyGrid).Item(, "SrcTable", , True)
cea._ComboBox = CType(sender, Win.Input.EasyComboBox)
cea._FieldName = CType(PropPage.SelectedTab.Tag, EasyGrid).Item(, "SQLColumnName", , True)
' Handlers may set DynamicFixedFilter and DynamicTempFilter before the attached filters are merged
' in.
ModMain.IEventHandler._BasicItemSetDynamicFilter(Me, cea)
' Work starts from DB_SourceString, the unfiltered base SQL, so filters from an earlier entry are
' not stacked up.
SourceString = sender.DB_SourceString
' FindSQLWhere decides whether new conditions start with " Where " or " And ".
If ModMain.EasyWhere.FindSQLWhere(SourceString) > 0 Then
	FilterString = True
End If
' The ORDER BY tail, including its leading space, is cut off here and added back after the
' filters.
SourceCondFrom = InStr(LCase(SourceString), " order by ")
If SourceCondFrom > 0 Then
	SourceCondString = Mid(SourceString, SourceCondFrom)
	SourceString = Microsoft.VisualBasic.Left(SourceString, SourceCondFrom - 1)
End If
If sender.DB_DynFixedAttachFilter <> "" Then
	' Each attached filter goes through SetDynFilter, is wrapped in parentheses, and is ANDed with
	' the handler's filter of the same kind.
	cea.DynamicFixedFilter = "(" & SetDynFilter(bde, sender.DB_DynFixedAttachFilter) & ")" & IIf(cea.DynamicFixedFilter <> "", " And (" & cea.DynamicFixedFilter & ")", "")
End If
sender.DB_FilterAttachFilter = sender.DB_AttachFilter & IIf(sender.DB_AttachFilter <> "" AndAlso cea.DynamicFixedFilter <> "", " And ", "") & cea.DynamicFixedFilter
If sender.DB_DynTempAttachFilter <> "" Then
	cea.DynamicTempFilter = "(" & SetDynFilter(bde, sender.DB_DynTempAttachFilter) & ")" & IIf(cea.DynamicTempFilter <> "", " And (" & cea.DynamicTempFilter & ")", "")
End If
sender.DB_FilterTempAttachFilter = cea.DynamicTempFilter
If cea.DynamicFixedFilter <> "" Then
	' Fixed filters are added before the validation query is built; temporary filters are added
	' after, so validation ignores them.
	SourceString &= IIf(FilterString, " And ", " Where ") & "(" & cea.DynamicFixedFilter & ")"
	FilterString = True
End If
' For example, a source of "Select ID,Name from T" with fixed filter "A=1" and TextField Name
' gives "Select a.* from (Select ID,Name from T Where (A=1)) a Where Name='@'".
ValidationString = "Select a.* from (" & SourceString & ") a Where " & sender.TextField & "='@'"
If cea.DynamicTempFilter <> "" Then
	SourceString &= IIf(FilterString, " And ", " Where ") & "(" & cea.DynamicTempFilter & ")"
End If
cea = Nothing
SourceString &= SourceCondString
' The drop list is reloaded only when the rebuilt SQL differs from the current SQL.
If sender.SourceString <> SourceString Then
	sender.SourceString = SourceString
	sender.ValidationString = ValidationString
	sender.ReloadDropList(True)
End If
cea = Nothing
bde = Nothing
End If
End Sub

End Class
