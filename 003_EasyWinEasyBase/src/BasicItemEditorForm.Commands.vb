' Handles the editor form's commands, working on whatever control is stored in the selected
' property tab's Tag: an EasyGrid for the lookup combo handlers and colour buttons, an EasyImage
' for the image commands. Lookup combo events write SrcField, FilterField, DisplayField and Value
' into the current grid row. The navigation buttons release the current record's lock before
' reading another record. The image commands load, paste, capture, clear or manage a picture and
' keep the displayed Image and the stored bytes (StoreFileData) in step. Every handler that
' changes data enables cmdSave, which is how the form tracks unsaved edits.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win.MiriBex
Imports Easy.Win.C1FlexGrid
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column Tags in the grid are "|"-separated: part 2 names the combo field to copy into that
    ''' column, and part 3 of the DisplayField Tag is an optional "+"-joined display expression. For
    ''' "list:" sources, only a combo with more than one column copies fields, so a single-column
    ''' list leaves the row untouched here.
    ''' </summary>
    Private Sub EasyComboBox_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        Dim MyDisplayField As String
        Dim NewValue As String, MyField As String, i As Integer
        Dim MyGrid As EasyGrid

        ' The first five characters are lowercased before the comparison, so "LIST:" and "List:"
        ' take the same branch.
        If LCase(Strings.Left(sender.SourceString, 5)) <> "list:" Then
            MyGrid = PropPage.SelectedTab.Tag
            MyGrid.Item(MyGrid.Row, "SrcField") = sender.Field(EasyFC.GetSubString(MyGrid.Cell(MyGrid.Row, "SrcField").Tag, "|", 2))
            MyGrid.Item(MyGrid.Row, "FilterField") = sender.Field(EasyFC.GetSubString(MyGrid.Cell(MyGrid.Row, "FilterField").Tag, "|", 2))

            MyDisplayField = EasyFC.GetSubString(MyGrid.Cell(MyGrid.Row, "DisplayField").Tag, "|", 3)
            If MyDisplayField = "" Then
                NewValue = sender.Field(EasyFC.GetSubString(MyGrid.Cell(MyGrid.Row, "DisplayField").Tag, "|", 2))
            Else
                ' Both loop bounds are inclusive. A part that is blank after Trim is appended as
                ' literal text, and any other part is read as a field name. For example, "FNumber+
                ' +FName" yields the number, a space, then the name.
                For i = 0 To EasyFC.GetSubStringN(MyDisplayField, "+")
                    MyField = EasyFC.GetSubString(MyDisplayField, "+", i)
                    If Trim(MyField) = "" Then
                        NewValue = NewValue + MyField
                    Else
                        NewValue = NewValue & sender.Field(MyField)
                    End If
                Next
            End If
            MyGrid.Item(MyGrid.Row, "DisplayField") = NewValue
            ' Value mirrors the composed display text, so the row stores what the user sees.
            MyGrid.Item(MyGrid.Row, "Value") = MyGrid.Item(MyGrid.Row, "DisplayField")
            MyGrid = Nothing
        ElseIf sender.Cols.Count > 1 Then
            MyGrid = PropPage.SelectedTab.Tag
            MyGrid.Item(MyGrid.Row, "SrcField") = sender.Field(EasyFC.GetSubString(MyGrid.Cell(MyGrid.Row, "SrcField").Tag, "|", 2))
            MyGrid.Item(MyGrid.Row, "FilterField") = sender.Field(EasyFC.GetSubString(MyGrid.Cell(MyGrid.Row, "FilterField").Tag, "|", 2))
            MyGrid.Item(MyGrid.Row, "DisplayField") = sender.Field(EasyFC.GetSubString(MyGrid.Cell(MyGrid.Row, "DisplayField").Tag, "|", 2))
            MyGrid.Item(MyGrid.Row, "Value") = MyGrid.Item(MyGrid.Row, "DisplayField")
            MyGrid = Nothing
        End If
    End Sub

    ''' <summary>
    ''' F2 opens the same selector as a double-click. Nothing is passed as the event args because
    ''' the double-click handler never reads them.
    ''' </summary>
    Private Sub EasyComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.F2
                EasyComboBox_DoubleClick(sender, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Opens a selector for the row's source table and puts the first selected row's ValueField
    ''' into the combo. ComboDataChanged is cleared first, so only a change raised during this
    ''' selection marks the combo for a data reload at the end.
    ''' </summary>
    Private Sub EasyComboBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As DataTable

        ComboDataChanged = False

        ' Item groups use the tree node selector. Every other table goes through BaseSelect, but
        ' only after its FVisible flag passes.
        If LCase(CType(PropPage.SelectedTab.Tag, EasyGrid).Item(, "SrcTable", 0)) = "t_itemgroup" Then
            dt = NodeKeySelect(SQLTableName, DataMustAtLeaf, True, False)
        Else
            If LCase(CType(PropPage.SelectedTab.Tag, EasyGrid).Item(, "SrcTable", 0)) = "t_submessage" Then
                ' For sub-messages, visibility is looked up per message type, which is taken from
                ' the FTypeID in the combo's attached filter. Single quotes are doubled so the
                ' value stays inside the SQL literal.
                If Not CnnMain.GetSingleValue("Select FVisible from t_SubMesType Where FTypeID='" + Replace(GetFilterValueFromSQLWhere(sender.DB_AttachFilter, "FTypeID"), "'", "''") + "'") Then
                    Exit Sub
                End If
            Else
                ' For other tables, visibility comes from the t_ItemClass row matching the table
                ' name. A false flag exits before any dialog opens.
                If Not CnnMain.GetSingleValue("Select FVisible from t_ItemClass Where FSQLTableName='" & Replace(CType(PropPage.SelectedTab.Tag, EasyGrid).Item(, "SrcTable", 0) & "", "'", "''") & "'") Then
                    Exit Sub
                End If
            End If

            dt = BaseSelect(CType(PropPage.SelectedTab.Tag, EasyGrid).Item(, "SrcTable", 0), sender.DB_FilterAttachFilter, sender.DB_FilterTempAttachFilter, False, sender.Text, True, FormShowConstants.vbModal, Nothing, RetrieveAtOpenEnum.NoRetrieve, Nothing, Nothing, FormBorderStyle.Sizable, True, True, Nothing, True)
        End If
        ' A Nothing result or an empty table leaves the combo's value unchanged. Only row 0 is
        ' used, even if more rows come back.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            sender.Value = dt.Rows(0).Item(sender.ValueField)
            dt = Nothing
        End If

        If ComboDataChanged Then sender.DataLoaded = False
    End Sub

    ''' <summary>
    ''' Skipped while SetupEditor is set, so filling the editor programmatically does not mark it
    ''' dirty.
    ''' </summary>
    Private Sub EasyComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MyGrid As EasyGrid

        If SetupEditor Then Exit Sub
        MyGrid = PropPage.SelectedTab.Tag
        ' When the combo is not validating, typed free text becomes all four column values. Save
        ' is enabled either way.
        If Not sender.Validation Then
            MyGrid.Item(MyGrid.Row, "SrcField") = sender.Text
            MyGrid.Item(MyGrid.Row, "FilterField") = sender.Text
            MyGrid.Item(MyGrid.Row, "DisplayField") = sender.Text
            MyGrid.Item(MyGrid.Row, "Value") = sender.Text
        End If
        MyGrid = Nothing
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' The picked colour is applied to the shared "MustInputColor" CellStyle of every grid tab.
    ''' Changing the style object restyles every cell that uses it.
    ''' </summary>
    Private Sub btnSetColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetColor.Click
        Dim ColorDialog As New ColorDialog
        Dim i As Integer, MyGrid As EasyGrid, MsgMustInputColor As CellStyle

        ColorDialog.Color = lblMustInputColor.BackColor
        If ColorDialog.ShowDialog Then
            lblMustInputColor.BackColor = ColorDialog.Color

            For i = 0 To PropPage.TabPages.Count - 1
                If TypeOf PropPage.TabPages(i).Tag Is EasyGrid Then
                    MyGrid = PropPage.TabPages(i).Tag
                    MsgMustInputColor = MyGrid.Styles("MustInputColor")
                    MsgMustInputColor.BackColor = lblMustInputColor.BackColor
                    MyGrid = Nothing
                End If
            Next
        End If
        ColorDialog = Nothing

        ' The colour is persisted per user as an ARGB integer under the key
        ' "EasyBase-MustInputColor".
        EasyUser.SaveUserPrivateValue("EasyBase-MustInputColor", lblMustInputColor.BackColor.ToArgb)
    End Sub

    ''' <summary>
    ''' Restores the fixed default colour in the label and in every grid tab's MustInputColor style.
    ''' It then deletes the per-user value, so the stored colour no longer holds.
    ''' </summary>
    Private Sub btnSetDefMustInputColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetDefMustInputColor.Click
        Dim i As Integer, MyGrid As EasyGrid, MsgMustInputColor As CellStyle

        lblMustInputColor.BackColor = Color.FromArgb(-31)

        For i = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages(i).Tag Is EasyGrid Then
                MyGrid = PropPage.TabPages(i).Tag
                MsgMustInputColor = MyGrid.Styles("MustInputColor")
                MsgMustInputColor.BackColor = lblMustInputColor.BackColor
                MyGrid = Nothing
            End If
        Next

        EasyUser.DeleteUserPrivateValue("EasyBase-MustInputColor")
    End Sub

    ''' <summary>
    ''' After a save, the form moves straight to a new record when "auto add new" is checked.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        SaveData()
        If chkAutoAddNew.Checked Then AddNew(False, False)
    End Sub

    ''' <summary>
    ''' GetItemID returns the target record's ID and the move is skipped when it is not positive.
    ''' The current record is unlocked only in Edit mode with a real ItemID, and before ReadData
    ''' loads the new one.
    ''' </summary>
    Private Sub cmdTop_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMoveTop.Click
        Dim NewItemID As Integer

        NewItemID = GetItemID("Top")
        If NewItemID > 0 Then
            If EditMode = OperateModeEnum.Edit AndAlso ItemID > 0 Then
                EasyUser.UnLockData(SQLTableName, ItemID)
            End If
            ' The nested single-line If scrolls the locate grid only when ReadData returned True
            ' and a locate grid exists.
            If ReadData(NewItemID) Then If Not RecLocateGrid Is Nothing Then RecLocateGrid.ScrollToRow(_NewRow)
        End If

    End Sub

    ''' <summary>
    ''' Same sequence as Top, differing only in the direction passed to GetItemID.
    ''' </summary>
    Private Sub cmdPrior_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMovePrior.Click
        Dim NewItemID As Integer

        NewItemID = GetItemID("Prior")
        If NewItemID > 0 Then
            If EditMode = OperateModeEnum.Edit AndAlso ItemID > 0 Then
                EasyUser.UnLockData(SQLTableName, ItemID)
            End If
            If ReadData(NewItemID) Then If Not RecLocateGrid Is Nothing Then RecLocateGrid.ScrollToRow(_NewRow)
        End If
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMoveNext.Click
        Dim NewItemID As Integer

        NewItemID = GetItemID("Next")
        If NewItemID > 0 Then
            If EditMode = OperateModeEnum.Edit AndAlso ItemID > 0 Then
                EasyUser.UnLockData(SQLTableName, ItemID)
            End If
            If ReadData(NewItemID) Then If Not RecLocateGrid Is Nothing Then RecLocateGrid.ScrollToRow(_NewRow)
        End If
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEnd.Click
        Dim NewItemID As Integer

        NewItemID = GetItemID("End")
        If NewItemID > 0 Then
            If EditMode = OperateModeEnum.Edit AndAlso ItemID > 0 Then
                EasyUser.UnLockData(SQLTableName, ItemID)
            End If
            If ReadData(NewItemID) Then If Not RecLocateGrid Is Nothing Then RecLocateGrid.ScrollToRow(_NewRow)
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Serves both the image menu and the toolbar button. When the image is not editable, the
    ''' clicked command is disabled instead.
    ''' </summary>
    Private Sub cmdImageGetFile_Click( _
        ByVal sender As Object, _
        ByVal e As C1.Win.C1Command.ClickEventArgs _
    ) Handles cmdGetImageMenu.Click, cmdImageGetFile.Click

        Dim MyImage As EasyImage
        Dim MyMemoryStream As MemoryStream
        Dim MyOpenFileDialog As OpenFileDialog
        Dim MyFileInfo As FileInfo

        MyImage = PropPage.SelectedTab.Tag
        If MyImage.DB_Editable Then
            MyOpenFileDialog = New OpenFileDialog
            With MyOpenFileDialog
                .Filter = "图片文件（*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico）|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico|所有文件（*.*）|*.*"
                If .ShowDialog = DialogResult.OK Then
                    ' MaxSize is in kilobytes, and zero or less means no limit. Int floors the
                    ' size: with MaxSize 100, 102,900 bytes gives 100 and passes, while 103,424
                    ' bytes gives 101 and is rejected.
                    If MyImage.MaxSize > 0 Then
                        MyFileInfo = New FileInfo(.FileName)
                        If Int((MyFileInfo.Length / 1024)) > MyImage.MaxSize Then
                            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.ImageMaxSizePrompt", "选定图片文档超出限定的大小") & "（" & CStr(MyImage.MaxSize) & "k）！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            MyFileInfo = Nothing
                            MyOpenFileDialog = Nothing
                            Exit Sub
                        End If
                        MyFileInfo = Nothing
                    End If
                    ' The file is read once, and the same bytes become StoreFileData, so the saved
                    ' data is the original file rather than a re-encoded copy. The memory stream
                    ' stays open because Image.FromStream needs it for the image's lifetime.
                    Dim FileData As Byte() = File.ReadAllBytes(.FileName)
                    MyMemoryStream = New MemoryStream(FileData)
                    Try
                        MyImage.Image = Image.FromStream(MyMemoryStream)
                    Catch ex As ArgumentException
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        MyOpenFileDialog = Nothing
                        Exit Sub
                    End Try
                    MyImage.StoreFileData = FileData
                    MyMemoryStream = Nothing
                    ' The MultiField store type also records the source path in DB_ImageUrl.
                    If MyImage.DB_StoreType = EasyImage.StoreTypeEnum.MultiField Then MyImage.DB_ImageUrl = .FileName
                    cmdSave.Enabled = True
                End If
            End With
            MyOpenFileDialog = Nothing
        Else
            sender.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The clipboard image is re-encoded as JPEG. Both the size check and the stored bytes use that
    ''' JPEG data, not the clipboard's original format.
    ''' </summary>
    Private Sub cmdPaste_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPaste.Click
        Dim MyImage As EasyImage
        Dim MyClipImage As Image
        Dim MyMemoryStream As MemoryStream

        MyImage = PropPage.SelectedTab.Tag
        ' CommandStateQuery keeps this command enabled only while the clipboard holds an image.
        MyClipImage = Clipboard.GetImage
        MyMemoryStream = New MemoryStream
        MyClipImage.Save(MyMemoryStream, System.Drawing.Imaging.ImageFormat.Jpeg)
        If MyImage.MaxSize > 0 Then
            If Int((MyMemoryStream.Length / 1024)) > MyImage.MaxSize Then
                MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt5", "选定图片文档超出限定的大小") & "（" & CStr(MyImage.MaxSize) & "k）！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                MyMemoryStream = Nothing
                Exit Sub
            End If
        End If
        MyImage.Image = MyClipImage
        MyImage.StoreFileData = MyMemoryStream.ToArray
        MyMemoryStream = Nothing
        ' The MultiField type has no file path here, so the fixed name "ClipBoard.jpg" is
        ' recorded.
        If MyImage.DB_StoreType = EasyImage.StoreTypeEnum.MultiField Then MyImage.DB_ImageUrl = "ClipBoard.jpg"
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Polled by the command framework, so the Paste state follows the clipboard's contents.
    ''' </summary>
    Private Sub cmdPaste_CommandStateQuery(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles cmdPaste.CommandStateQuery
        cmdPaste.Enabled = Clipboard.ContainsImage
    End Sub

    ''' <summary>
    ''' The camera form gets the same kilobyte limit. On OK, its image and encoded bytes replace the
    ''' current picture, and the form is disposed either way.
    ''' </summary>
    Private Sub cmdCamera_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCamera.Click
        Dim MyImage As EasyImage
        Dim MyfrmCamera As frmCamera

        MyImage = PropPage.SelectedTab.Tag
        MyfrmCamera = New frmCamera
        MyfrmCamera.MaxSize = MyImage.MaxSize

        If MyfrmCamera.ShowDialog = Windows.Forms.DialogResult.OK Then
            MyImage.Image = MyfrmCamera.Image
            MyImage.StoreFileData = MyfrmCamera.ImageData
            If MyImage.DB_StoreType = EasyImage.StoreTypeEnum.MultiField Then MyImage.DB_ImageUrl = "Camera.jpg"
            cmdSave.Enabled = True
        End If
        MyfrmCamera.Dispose()
        MyfrmCamera = Nothing
    End Sub

    ''' <summary>
    ''' Clears the display, the location, the stored URL and the stored bytes together, so nothing
    ''' of the old picture is left to be saved.
    ''' </summary>
    Private Sub cmdImageClear_Click( _
        ByVal sender As Object, _
        ByVal e As C1.Win.C1Command.ClickEventArgs _
    ) Handles cmdImageClear.Click
        Dim MyImage As EasyImage

        MyImage = PropPage.SelectedTab.Tag
        If MyImage.DB_Editable Then
            MyImage.Image = Nothing
            MyImage.ImageLocation = ""
            MyImage.DB_ImageUrl = ""
            MyImage.StoreFileData = Nothing
            cmdSave.Enabled = True
        Else
            sender.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a screen point by adding the offsets of the toolbar button, toolbar, form,
    ''' TabControl1 and TabPage1, plus small fixed pixel adjustments, then shows the size-mode menu
    ''' there.
    ''' </summary>
    Private Sub cmdImageSizeMode_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode.Click
        C1ContextMenuImage.ShowContextMenu(Nothing, New System.Drawing.Point( _
            e.CallerLink.Bounds.Left + C1ToolBarImage.Left + Me.Left + Me.TabControl1.Left + Me.TabPage1.Left + 4, _
            C1ToolBarImage.Height + C1ToolBarImage.Top + Me.Top + Me.TabControl1.Top + Me.TabPage1.Top + 23))
    End Sub

    ''' <summary>
    ''' The dropdown arrow already supplies the link rectangle, so the menu opens just below it.
    ''' </summary>
    Private Sub cmdImageSizeMode_DropDownClicked(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.DropDownEventArgs) Handles cmdImageSizeMode.DropDownClicked
        C1ContextMenuImage.ShowContextMenu(Nothing, New System.Drawing.Point(e.LinkRect.Left, e.LinkRect.Bottom))
    End Sub

    ''' <summary>
    ''' Lends the current image to the manager, whose get and clear buttons match this form's
    ''' visibility. On OK, the size mode is always copied back, but the picture and bytes are copied
    ''' only when getting images is allowed.
    ''' </summary>
    Private Sub cmdImageMgr_Click( _
        ByVal sender As Object, _
        ByVal e As C1.Win.C1Command.ClickEventArgs _
    ) Handles cmdImageMgr.Click
        Dim MyImage As EasyImage
        Dim MyfrmImageMgr As frmImageMgr

        MyImage = PropPage.SelectedTab.Tag
        MyfrmImageMgr = New frmImageMgr

        MyfrmImageMgr._ActivePictureBox = MyImage
        MyfrmImageMgr.cmdGetImageFile.Visible = cmdGetImageMenu.Visible
        MyfrmImageMgr.cmdClearImage.Visible = cmdImageClear.Visible

        If MyfrmImageMgr.ShowDialog = Windows.Forms.DialogResult.OK Then
            MyImage.SizeMode = MyfrmImageMgr.PictureBox1.SizeMode
            If cmdGetImageMenu.Visible Then
                If MyImage.DB_StoreType = EasyImage.StoreTypeEnum.MultiField Then
                    ' In MultiField mode, the manager's PictureBox1.Tag supplies the URL, and
                    ' ImageLocation is cleared so that the assigned Image is what gets shown.
                    MyImage.DB_ImageUrl = MyfrmImageMgr.PictureBox1.Tag
                    MyImage.ImageLocation = ""
                End If
                MyImage.Image = MyfrmImageMgr.PictureBox1.Image
                MyImage.StoreFileData = MyfrmImageMgr.ImageData
                cmdSave.Enabled = True
            End If
        End If
        MyfrmImageMgr.Dispose()
        MyfrmImageMgr = Nothing
    End Sub
End Class
