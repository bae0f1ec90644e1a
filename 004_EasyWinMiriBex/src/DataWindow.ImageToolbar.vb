' Extends the DataWindow control with handlers that pass grid-editor and picture-box events on to
' subscribers and drive a floating image toolbar. Grid editor handlers recolor focused editors,
' filter combo editors and raise GridItemDoubeClick, falling back to FillDataToGrid when no
' subscriber handles it. Hovering over a picture box positions the toolbar and records the box in
' _ActivePictureBox, which the toolbar's mouse-leave and file-load handlers then act on, so a
' hover must come before them. Save, delete and undelete notifications only set ComboDataChanged.
' Each toolbar show or hide and each file load saves Page's scroll position and assigns it back.
Imports System.IO
Imports Easy.Win.Input
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser

Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

    Public Event GridItemDoubeClick As GridItemDoubeClickEventHandler
    Public Event GridColEditorEnter As GridColEditorEnterEventHandler
    Public Event GridColEditorLeave As GridColEditorLeaveEventHandler
    Public Event ImageDataChanged As ImageDataChangedEventHandler
    Public Event BaseImagePaint As BaseImagePaintEventHandler

    ''' <summary>
    ''' In browse mode a double-click does nothing. The combo's Tag must be the owning EasyGrid,
    ''' since its Row, Col and name are copied into the event args and it is cast to EasyGrid.
    ''' </summary>
    Friend Sub EasyGridColEditor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If m_OperateMode = OperateModeEnum.Brow Then Exit Sub

        If TypeOf sender Is EasyComboBox Then

            Dim myEventArgs As New GridItemDoubleClickEventArgs
            With myEventArgs
                .Row = sender.Tag.Row
                .Col = sender.Tag.Col
                ._Grid = CType(sender.Tag, EasyGrid)
                ' The name falls back to the grid's UpdateTableName when the grid has no Name.
                ._Name = IIf(sender.Tag.Name = "", sender.Tag.UpdateTableName, sender.Tag.Name)
                RaiseEvent GridItemDoubeClick(Me, myEventArgs)
                ' If no subscriber sets Handled, the grid column is filled by the default routine,
                ' with Nothing as the third argument.
                If .Handled = False Then
                    Call FillDataToGrid(CType(sender.Tag, EasyGrid), sender.Tag.Col, Nothing)
                End If
            End With
            myEventArgs = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The focus color comes from the skin only when a skin is set. Combo editors are filtered
    ''' before the event is raised, so subscribers see the filtered list.
    ''' </summary>
    Friend Sub EasyGridColEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

        If EasyUser.Skin IsNot Nothing Then
            sender.BackColor = EasyUser.Skin.EditorFocusBackColor
        End If

        If TypeOf sender Is EasyComboBox Then
            Call GridColEditorDynamicFilter(sender)
        End If

        RaiseEvent GridColEditorEnter(Me, e)

    End Sub

    Friend Sub EasyGridColEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaving always restores Page's back color rather than the editor's own earlier color,
        ' even when no skin was applied on Enter.
        sender.BackColor = Page.BackColor
        RaiseEvent GridColEditorLeave(Me, e)
    End Sub

    Private Sub BaseEvent_AssistantAfterDelete(ByVal sender As Object, ByVal e As EasyBase.EventHandler.AssistantDeleteEventArgs)
        ' Each of these six after-save, after-delete and after-undelete handlers does nothing but
        ' set ComboDataChanged.
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_AssistantAfterSave(ByVal sender As Object, ByVal e As EasyBase.EventHandler.AssistantSaveEventArgs)
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_AssistantAfterUnDelete(ByVal sender As Object, ByVal e As EasyBase.EventHandler.AssistantUnDeleteEventArgs)
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterDelete(ByVal sender As Object, ByVal e As EasyBase.EventHandler.BasicDeleteEventArgs)
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterSave(ByVal sender As Object, ByVal e As EasyBase.EventHandler.BasicSaveEventArgs)
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterUnDelete(ByVal sender As Object, ByVal e As EasyBase.EventHandler.BasicUnDeleteEventArgs)
        ComboDataChanged = True
    End Sub

#Region "图片工具条处理"

    Friend Sub PictureBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Eps shrinks the accepted area on the right and bottom by 5 pixels. For example, with a
        ' width of 100 and X at 97, 97 + 5 = 102 > 100, so the pointer counts as outside and the
        ' toolbar hides.
        Const Eps As Integer = 5

        If sender.DB_FieldName <> "" OrElse sender.Name <> "" Then
            If Not (sender.PointToClient(sender.MousePosition).X >= 0 _
               And sender.PointToClient(sender.MousePosition).Y >= 0 _
               And sender.PointToClient(sender.MousePosition).X + Eps <= sender.Width _
               And sender.PointToClient(sender.MousePosition).Y + Eps <= sender.Height) Then
                ' The scroll position is captured before Visible changes and assigned back
                ' afterwards.
                Dim cPosition As Point = New Point(Page.AutoScrollPosition.X, Page.AutoScrollPosition.Y)
                C1ToolBarImage.Visible = False
                Page.AutoScrollPosition = cPosition
                cPosition = Nothing
            End If
        End If
    End Sub

    Friend Sub PictureBox_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim IsUserData As Integer
        ' Only boxes with a bound field or a name get the toolbar, and only if DB_HideTools is
        ' off.
        If sender.DB_FieldName <> "" OrElse sender.Name <> "" Then
            IsUserData = 1
        Else
            IsUserData = 0
        End If

        If IsUserData <> 0 AndAlso Not sender.DB_HideTools Then
            C1ToolBarImage.Tag = sender
            ' The load and clear commands show only outside browse mode on an editable box. The
            ' AutoSize option shows only when the box's DB_SizeMode is AutoSize.
            cmdGetImageMenu.Visible = OperateMode <> OperateModeEnum.Brow And Not sender.ReadOnly
            cmdImageClear.Visible = cmdGetImageMenu.Visible
            cmdImageSizeMode_AutoSize.Visible = sender.DB_SizeMode = PictureBoxSizeMode.AutoSize

            ' Placement runs only while the toolbar is hidden. If it is already shown, it stays
            ' where it is, but its Tag and command visibility still switch to the newly hovered
            ' box.
            If Not C1ToolBarImage.Visible Then
                cmdImageSizeMode.Visible = True

                Dim cPosition As Point = New Point(Page.AutoScrollPosition.X, Page.AutoScrollPosition.Y)

                Page.SuspendLayout()

                ' The toolbar goes 5 pixels right of and below the pointer, in Page coordinates,
                ' and flips left or up when it would pass the control's width or height. For
                ' example, pointer X 380, toolbar width 100, control width 450: 485 > 450, so Left
                ' = 380 - 100 + 5 = 285.
                If Page.PointToClient(sender.MousePosition).X + 5 + C1ToolBarImage.Width <= Me.Width Then
                    C1ToolBarImage.Left = Page.PointToClient(sender.MousePosition).X + 5
                Else
                    C1ToolBarImage.Left = Page.PointToClient(sender.MousePosition).X - C1ToolBarImage.Width + 5
                End If
                If Page.PointToClient(sender.MousePosition).Y + 5 + C1ToolBarImage.Height <= Me.Height Then
                    C1ToolBarImage.Top = Page.PointToClient(sender.MousePosition).Y + 5
                Else
                    C1ToolBarImage.Top = Page.PointToClient(sender.MousePosition).Y + 5 - C1ToolBarImage.Height
                End If

                C1ToolBarImage.Visible = True
                Page.AutoScrollPosition = cPosition
                cPosition = Nothing

                Page.ResumeLayout()

            End If
            ' _ActivePictureBox is updated on every eligible hover, even when the toolbar was
            ' already visible.
            _ActivePictureBox = sender
        End If

    End Sub

    ''' <summary>
    ''' A double-click acts like the image manager command, but only while the toolbar is showing.
    ''' </summary>
    Friend Sub PictureBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If C1ToolBarImage.Visible Then
            cmdImageMgr_Click(cmdImageMgr, Nothing)
        End If

    End Sub

    Friend Sub PictureBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim myEventArgs As New BaseImagePaintEventArgs
        myEventArgs._Editor = sender
        ' The painted box is identified by its Name, or by DB_FieldName when Name is empty.
        myEventArgs._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
        myEventArgs._Graphics = e.Graphics
        RaiseEvent BaseImagePaint(Me, myEventArgs)
        myEventArgs = Nothing

    End Sub

    Private Sub C1ToolBarImage_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1ToolBarImage.MouseLeave
        If _ActivePictureBox.DB_FieldName <> "" OrElse _ActivePictureBox.Name <> "" Then
            ' The toolbar hides only when the pointer leaves it outside the active picture's
            ' rectangle, measured in the picture's own client coordinates. Moving back onto the
            ' picture keeps it shown.
            Dim pt As Point = _ActivePictureBox.PointToClient(sender.MousePosition)
            ' Unlike PictureBox_MouseLeave, there is no Eps margin here: a point exactly on the
            ' right or bottom edge still counts as inside.
            If pt.X < 0 Or pt.Y < 0 Or pt.X > _ActivePictureBox.Width Or pt.Y > _ActivePictureBox.Height Then
                Dim cPosition As Point = New Point(Page.AutoScrollPosition.X, Page.AutoScrollPosition.Y)
                C1ToolBarImage.Visible = False
                Page.AutoScrollPosition = cPosition
                cPosition = Nothing
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shared by the menu and file-load commands. In browse mode, or when the box is read-only, the
    ''' clicked command is disabled and no dialog opens.
    ''' </summary>
    Private Sub cmdImageGetFile_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGetImageMenu.Click, cmdImageGetFile.Click

        If OperateMode = OperateModeEnum.Brow Then
            sender.Enabled = False
            Exit Sub
        End If

        If _ActivePictureBox.ReadOnly = True Then
            sender.Enabled = False
            Exit Sub
        End If

        Dim cPosition As Point = New Point(Page.AutoScrollPosition.X, Page.AutoScrollPosition.Y)

        Dim myOpenDialog As OpenFileDialog = New OpenFileDialog
        With myOpenDialog
            .Filter = "图片文件（*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico）|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico|所有文件（*.*）|*.*"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' MaxSize is compared in whole kilobytes, and a value of 0 or less means no limit.
                ' Int truncates, so a 2,150-byte file gives 2 and passes a MaxSize of 2.
                If _ActivePictureBox.MaxSize > 0 Then
                    Dim myFileInf As New System.IO.FileInfo(.FileName)
                    If Int(myFileInf.Length / 1024) > _ActivePictureBox.MaxSize Then
                        MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt5", "选定图片文档超出限定的大小") _
                               & "（" & _ActivePictureBox.MaxSize & "k）！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        myFileInf = Nothing
                        myOpenDialog.Dispose()
                        myOpenDialog = Nothing
                        Exit Sub
                    End If
                    myFileInf = Nothing
                End If
                ' The bytes are read once and serve both for decoding and as StoreFileData.
                Dim fileData As Byte() = System.IO.File.ReadAllBytes(.FileName)
                Dim newImage As Image = Nothing
                ' Only single-field storage decodes the bytes. An ArgumentException from an
                ' undecodable file shows its message and leaves before StoreFileData or the image
                ' change. Other store types instead point ImageLocation and DB_ImageUrl at the
                ' chosen path.
                If _ActivePictureBox.DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                    Try
                        newImage = Bitmap.FromStream(New MemoryStream(fileData))
                    Catch ex As ArgumentException
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        myOpenDialog.Dispose()
                        myOpenDialog = Nothing
                        Exit Sub
                    End Try
                End If
                _ActivePictureBox.StoreFileData = fileData

                If _ActivePictureBox.DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                    _ActivePictureBox.Image = newImage
                Else
                    _ActivePictureBox.ImageLocation = .FileName
                    _ActivePictureBox.DB_ImageUrl = .FileName
                End If

                ' An optional companion field receives the full path, the file name or the
                ' extension, depending on DB_FileNameStoreType. An empty type is treated as the
                ' file name, and any other value writes nothing.
                If _ActivePictureBox.DB_FileNameStoreField <> "" Then
                    Select Case _ActivePictureBox.DB_FileNameStoreType
                        Case "全路径名称"
                            ModDW.BaseItemValue(Me, _ActivePictureBox.DB_FileNameStoreField) = .FileName

                        Case "文件名", ""
                            ModDW.BaseItemValue(Me, _ActivePictureBox.DB_FileNameStoreField) = System.IO.Path.GetFileName(.FileName)

                        Case "扩展名"
                            ModDW.BaseItemValue(Me, _ActivePictureBox.DB_FileNameStoreField) = System.IO.Path.GetExtension(.FileName)

                    End Select
                End If

                ' ImageDataChanged is raised only after a file has been accepted and stored.
                Dim myEventArgs As New BaseItemEventArgs
                myEventArgs._Editor = _ActivePictureBox
                myEventArgs._Name = IIf(_ActivePictureBox.Name = "", _ActivePictureBox.DB_FieldName, _ActivePictureBox.Name)
                RaiseEvent ImageDataChanged(Me, myEventArgs)
                myEventArgs = Nothing

            End If
        End With
        myOpenDialog.Dispose()
        myOpenDialog = Nothing

        ' The early exits for an oversized or undecodable file return before this scroll restore.
        Page.AutoScrollPosition = cPosition
        cPosition = Nothing

    End Sub

#End Region

End Class
