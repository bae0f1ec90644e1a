' Event handlers for the per-tab property grids of the item editor, where each row describes one
' field and its "Value" column is the one edited. On entering a value cell, the row's editor
' control, kept in that cell's Tag, is installed and filled, and the status bar shows help text;
' on leaving, lookup rows show their display text again. The shared SetupEditor flag is raised
' while an editor is filled, so ChangeEdit enables Save only for user edits. BeforeEdit and
' ValidateEdit pass the field to ModMain.IEventHandler with a BasicDataEditor for this form, and
' the handler can cancel the edit. Pressing Return on the last row steps through the tabs and
' saves from the last tab.
Imports System
Imports System.Data
Imports Easy.Win
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.MiriBex
Imports Easy.Win.FC

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ctrl+Return is only marked handled. A plain Return on the last row moves to the next tab and
    ''' scrolls to its FName row. On the last tab it saves if Save is enabled; otherwise it wraps to
    ''' the first tab at the FParentID row.
    ''' </summary>
    Private Sub EasyGrid_KeyUpEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs)
        If e.KeyCode = Keys.Return Then
            If e.Control Then
                e.Handled = True
            ElseIf e.Row = sender.Rows.Count - 1 Then
                If Me.PropPage.SelectedIndex = Me.PropPage.TabCount - 1 Then
                    If cmdSave.Enabled Then
                        SaveData()
                    Else
                        Me.PropPage.SelectedTab = Me.PropPage.TabPages(0)
                        PropPage.SelectedTab.Tag.ScrollToRow(Me.PropPage.SelectedTab.Tag.FindRow("FParentID", 0, "SQLColumnName"))
                    End If
                Else
                    Me.PropPage.SelectedTab = Me.PropPage.TabPages(Me.PropPage.SelectedIndex + 1)
                    PropPage.SelectedTab.Tag.ScrollToRow(Me.PropPage.SelectedTab.Tag.FindRow("FName", 0, "SQLColumnName"))
                End If
            End If
        End If
    End Sub

    Private Sub EasyGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Editor As Object
        Dim Grid As EasyGrid

        Grid = sender
        If Grid.Col = Grid.Cols.IndexOf("Value", True) Then
            Editor = Grid.Cell(Grid.Row, Grid.Col).Tag
            ' The mask is cleared first so an installed editor does not keep the mask of the
            ' previous row. Rows without an editor get their mask from the SQLColumnName cell's
            ' Tag further down.
            Grid.Cols(Grid.Col).EditMask = ""
            If Not Editor Is Nothing Then
                Grid.Cols("Value").Editor = Editor
                ' SetupEditor is set before the editor is filled, so any ChangeEdit raised while
                ' filling it does not enable Save.
                SetupEditor = True
                If Grid.Item(Grid.Row, "SrcTable") <> "" Then
                    ' For lookup rows, the editor field named by the second "|" segment of the
                    ' SrcField Tag is set only when the editor's Validation is off. The text then
                    ' comes from FilterField and is written back to Value, with False as the
                    ' fourth argument.
                    If Not Editor.Validation Then Editor.Field(EasyFC.GetSubString(Grid.Cell(Grid.Row, "SrcField").Tag, "|", 2)) = Grid.Item(Grid.Row, "FilterField")
                    Editor.Text = Grid.Item(Grid.Row, "FilterField")
                    Grid.Item(Grid.Row, "Value", , False) = Editor.Text
                ElseIf Not TypeOf (Editor) Is EasyDocument Then
                    ' An EasyDocument editor is not given the cell text here.
                    Editor.Text = Grid.Item(Grid.Row, "Value")
                End If
                SetupEditor = False

                'SHOW Help
                If Grid.Cell(Grid.Row, "Name").Tag = "" AndAlso TypeOf (Editor) Is EasyComboBox Then
                    'SHOW Data Combo Help
                    If LCase(sender.Item(, "SrcTable")) = "t_itemgroup" Then
                    ElseIf LCase(sender.Item(, "SrcTable")) = "t_submessage" Then
                        ' Quotes are doubled before the value is put into the SQL. When the
                        ' message type's FVisible is false, only the row's own help is shown.
                        ' t_itemgroup skips the visibility check and falls through to the combo
                        ' prompt.
                        If Not ModMain.CnnMain.GetSingleValue("Select FVisible from t_SubMesType Where FTypeID='" & Replace(ModBase.GetFilterValueFromSQLWhere(Editor.DB_AttachFilter, "FTypeID"), "'", "''") & "'") Then
                            Me.stbHelp.Text = Grid.Cell(Grid.Row, "Name").Tag
                            Exit Sub
                        End If
                    Else
                        If Not ModMain.CnnMain.GetSingleValue("Select FVisible from t_ItemClass Where FSQLTableName='" & Replace(sender.Item(, "SrcTable") & "", "'", "''") & "'") Then
                            Me.stbHelp.Text = Grid.Cell(Grid.Row, "Name").Tag
                            Exit Sub
                        End If
                    End If
                    Me.stbHelp.Text = ModMain.EasyUser.GetLanguageText("Basic.BasicItemEditorForm.DataComboPrompt", "双击鼠标或按F2选取和管理关联数据。")
                Else
                    Me.stbHelp.Text = Grid.Cell(Grid.Row, "Name").Tag
                End If
            Else
                Grid.Cols("Value").Editor = Nothing
                Grid.Cols(Grid.Col).EditMask = Grid.Cell(Grid.Row, "SQLColumnName").Tag
                Me.stbHelp.Text = Grid.Cell(Grid.Row, "Name").Tag
                If Me.stbHelp.Text = "" Then
                    ' Memo rows, and text rows whose DataType Tag is 500 or more (for example a
                    ' Tag of "500" gives Val 500), get the Ctrl+Return line-break hint.
                    If Grid.Item(Grid.Row, "DataType") = "备注" _
                        Or (Grid.Item(Grid.Row, "DataType") = "文本" AndAlso Val(Grid.Cell(Grid.Row, "DataType").Tag) >= 500) Then
                        Me.stbHelp.Text = ModMain.EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbHelp2", "Ctrl+回车键输入换行符")
                    End If
                End If
            End If
        End If
        Grid = Nothing
    End Sub

    Private Sub EasyGrid_LeaveCell(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty fcode whose default is "自动" gets the localized auto-code text. Other lookup
        ' rows show DisplayField instead of the stored key.
        Select Case LCase(Trim(sender.Item(sender.Row, "SQLColumnName")))
            Case "fcode"
                If Trim(sender.Item(sender.Row, "Value")) = "" Then
                    If sender.Item(sender.Row, "DefaultValue") = "自动" Then
                        sender.Item(sender.Row, "Value") = ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动")
                    End If
                End If
            Case Else
                If sender.Item(sender.Row, "SrcTable") <> "" Then
                    sender.Item(sender.Row, "Value", , False) = sender.Item(sender.Row, "DisplayField")
                End If
        End Select
    End Sub

    Private Sub EasyGrid_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Save is enabled only by changes made outside the editor setup in EnterCell.
        If SetupEditor = False Then cmdSave.Enabled = True
    End Sub

    Private Sub EasyGrid_ValidateEdit(ByVal sender As Object, ByVal e As EasyGrid.ValidateEditEventArgs)
        ' Only column index 1 is sent to the external validation handler. Its Cancel decides
        ' whether the edit is rejected.
        If e.Col = 1 Then
            Dim ev As New EventHandler.BasicPropEditEventArgs
            Dim de As New BasicDataEditor(Me)

            ev._DataEditor = de
            ev._ItemClassID = ItemClassID
            ev._ItemID = ItemID
            ev._FieldName = sender.Item(e.Row, "SQLColumnName")
            ev._EditMode = EditMode
            ModMain.IEventHandler._BasicItemPropValidate(Me, ev)
            e.Cancel = ev.Cancel

            de = Nothing
            ev = Nothing
        End If
    End Sub

    Private Sub EasyGrid_BeforeEdit(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs)
        Dim ev As EventHandler.BasicPropEditEventArgs
        Dim de As BasicDataEditor
        Dim g As EasyGrid = sender

        If e.Col = g.Cols.IndexOf("Value", True) Then
            'Editable
            If g.Item(e.Row, "Editable") = 0 Then
                e.Cancel = True
            Else
                'Others
                If g.Item(e.Row, "Protect") = 1 Then
                    e.Cancel = Not ModMain.EasyUser.CheckEnabledBasicField(ItemClassID, g.Item(e.Row, "SQLColumnName"), Operate2Enum.Edit, False, 0)
                End If
                If Not e.Cancel Then
                    ev = New EventHandler.BasicPropEditEventArgs
                    de = New BasicDataEditor(Me)

                    ev._DataEditor = de
                    ev._ItemClassID = ItemClassID
                    ev._ItemID = ItemID
                    ev._FieldName = sender.Item(e.Row, "SQLColumnName")
                    ev._EditMode = EditMode
                    ModMain.IEventHandler._BasicItemPropBeforeEdit(Me, ev)
                    e.Cancel = ev.Cancel

                    de = Nothing
                    ev = Nothing
                End If
            End If
        End If
        g = Nothing
    End Sub

End Class
