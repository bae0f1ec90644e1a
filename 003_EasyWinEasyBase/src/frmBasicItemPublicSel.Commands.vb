' Runs the command bar of a basic-item browse and selection form. Approve and unapprove act on the
' current row or on a batch of selected rows, and each row is reloaded from the database after it
' succeeds. Select copies the chosen rows into ReturnDt and closes the form. Export, preview and
' print first consult IEventHandler and then CheckPrintEnabled. The batch loops set the shared
' form flags BatchProcessing, BatchProcessFirst and CancelBatchProcess while they run, and
' Grid_RetrieveEnd refreshes row colouring, the edit menu and the record-count label after each
' grid load.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyPrint
Imports System.ComponentModel

Partial Public Class frmBasicItemPublicSel
    Inherits System.Windows.Forms.Form

#Region "事件处理程序"
    ''' <summary>
    ''' Approves records. The single path acts on the grid's current row, because Grid.Item(,
    ''' "FName") takes no row index. The batch path runs only when more than one row is selected and
    ''' the grid is not in row-selection mode.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheck.Click

        ' Data may change only when the account connection is the same object as the main
        ' connection; any other connection is treated as a history account and refused.
        If Not (CnnAccount Is CnnMain) Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return
        End If

        Dim I As Integer, SelectCount As Integer
        Dim FirstProcess As Boolean

        For I = 0 To Grid.Rows.Count - 1
            If Grid.Rows(I).Selected Then SelectCount += 1
        Next I

        ' Row selection mode always takes the single path, even with several rows highlighted. In
        ' other modes with zero rows selected, neither branch runs and nothing happens.
        If SelectCount = 1 Or Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt5", "确定审批") & """" & Grid.Item(, "FName") & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                ' On success, only this row is re-read from the update table by its FID, so the
                ' grid shows the new state without a full reload; SetEditMenu then runs against
                ' the refreshed row.
                If ModBase.BasicItemCheck(ItemClassID, Grid.Item(, "FID")) Then
                    Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID"))
                    SetEditMenu()
                End If
            End If
        Else
            If SelectCount > 1 Then
                ' The batch needs Check permission for the whole class before the user is asked to
                ' confirm; a failed check ends the handler.
                If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Check, False, True, 0) Then Return
                If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Folder.Prompt4", "确定审批选定的数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then

                    ' CancelBatchProcess is reset here so an earlier cancel cannot stop this run.
                    ' SelectCount is reused from here on to count successful approvals.
                    BatchProcessing = True
                    CancelBatchProcess = False
                    SelectCount = 0
                    For I = 0 To Grid.Rows.Count - 1
                        If Grid.Rows(I).Selected Then
                            ' BatchProcessFirst is True only for the first selected row and False
                            ' for every later one. For example, with rows 2, 5 and 7 selected, it
                            ' is True at row 2 and False at rows 5 and 7.
                            If FirstProcess Then
                                BatchProcessFirst = False
                            Else
                                FirstProcess = True
                                BatchProcessFirst = True
                            End If
                            If ModBase.BasicItemCheck(ItemClassID, Grid.Item(I, "FID"), False) Then
                                Grid.RetrieveRow(I, Grid.UpdateTableName & ".FID", Grid.Item(I, "FID"))
                                SelectCount += 1
                            Else
                                ' A failure alone does not stop the loop. The loop ends early only
                                ' if CancelBatchProcess is True after a failed item.
                                If CancelBatchProcess Then Exit For
                            End If
                        End If
                    Next I
                    ' BatchProcessing is cleared before SetEditMenu runs. The summary shows the
                    ' number of successes: with 3 rows selected and 1 failing without a cancel, it
                    ' reports 2. No summary appears after a cancel.
                    BatchProcessing = False
                    SetEditMenu()
                    If Not CancelBatchProcess Then MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt9", "成功审批") & CStr(SelectCount) & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmdCheck_Click, but calls BasicItemUnCheck and checks UnCheck permission. It follows
    ''' the same single-row versus batch rules and sets the same batch flags.
    ''' </summary>
    Private Sub cmdUnCheck_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnCheck.Click

        If Not (CnnAccount Is CnnMain) Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return
        End If

        Dim I As Integer, SelectCount As Integer
        Dim FirstProcess As Boolean

        For I = 0 To Grid.Rows.Count - 1
            If Grid.Rows(I).Selected Then SelectCount += 1
        Next I

        If SelectCount = 1 Or Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBase.Prompt6", "确定反审批") & """" & Grid.Item(, "FName") & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                If ModBase.BasicItemUnCheck(ItemClassID, Grid.Item(, "FID")) Then
                    Grid.RetrieveRow(Grid.Row, Grid.UpdateTableName & ".FID", Grid.Item(Grid.Row, "FID"))
                    SetEditMenu()
                End If
            End If
        Else
            If SelectCount > 1 Then
                If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.UnCheck, False, True, 0) Then Return
                If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Folder.Prompt5", "确定反审批选定的数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then

                    BatchProcessing = True
                    CancelBatchProcess = False
                    SelectCount = 0
                    ' The same first-row flag handling as the approve loop, so BatchProcessFirst
                    ' is True only for the first selected row.
                    For I = 0 To Grid.Rows.Count - 1
                        If Grid.Rows(I).Selected Then
                            If FirstProcess Then
                                BatchProcessFirst = False
                            Else
                                FirstProcess = True
                                BatchProcessFirst = True
                            End If
                            If ModBase.BasicItemUnCheck(ItemClassID, Grid.Item(I, "FID")) Then
                                Grid.RetrieveRow(I, Grid.UpdateTableName & ".FID", Grid.Item(I, "FID"))
                                SelectCount += 1
                            Else
                                If CancelBatchProcess Then Exit For
                            End If
                        End If
                    Next I
                    BatchProcessing = False
                    SetEditMenu()
                    If Not CancelBatchProcess Then MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt11", "成功反审批") & CStr(SelectCount) & EasyUser.GetLanguageText("Basic.frmBasicItemManager.Prompt3", "条记录！"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clone copies only the data source's column schema, so ReturnDt starts empty with matching
    ''' columns. The form closes at the end, so the caller reads ReturnDt after the form has closed.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelect.Click

        ReturnDt = Grid.DataSource.Clone

        Dim I As Integer, J As Integer
        Dim drRow As DataRow
        Dim img As Image
        Dim Buffer() As Byte
        Dim IStream As System.IO.MemoryStream

        ' In ListBox mode every selected row becomes a result row; in other modes only the current
        ' row is copied.
        If Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox Then
            For J = 0 To Grid.Rows.Count - 1
                If Grid.Rows(J).Selected Then
                    drRow = ReturnDt.NewRow
                    For I = 0 To Grid.Cols.Count - 1
                        ' Date columns whose cell does not parse as a date store DBNull. Image
                        ' columns with DB_EditorType 0 hold Image objects and are stored as JPEG
                        ' bytes. All other cells are copied as they are.
                        Select Case Grid.Cols(I).FieldType
                            Case Column.FieldTypeEnum.[Date]
                                If IsDate(Grid.Item(J, I)) Then
                                    drRow.Item(Grid.Cols(I).FieldName) = Grid.Item(J, I)
                                Else
                                    drRow.Item(Grid.Cols(I).FieldName) = DBNull.Value
                                End If
                            Case Column.FieldTypeEnum.Image
                                If Grid.Cols(I).DB_EditorType = 0 Then
                                    img = CType(Grid.Item(J, I), Image)
                                    ' An empty image cell skips to the next column, which leaves
                                    ' that field at the new row's default value.
                                    If img Is Nothing Then
                                        Continue For
                                    Else
                                        '图象转二进制
                                        IStream = New System.IO.MemoryStream()
                                        ' The image is re-encoded as JPEG whatever format it was
                                        ' loaded in, and the bytes come from the memory stream's
                                        ' contents.
                                        img.Save(IStream, System.Drawing.Imaging.ImageFormat.Jpeg)

                                        ReDim Buffer(IStream.Length - 1)
                                        Buffer = IStream.ToArray()
                                        drRow.Item(Grid.Cols(I).FieldName) = Buffer
                                    End If
                                Else
                                    drRow.Item(Grid.Cols(I).FieldName) = Grid.Item(J, I)
                                End If
                            Case Else
                                drRow.Item(Grid.Cols(I).FieldName) = Grid.Item(J, I)
                        End Select
                    Next I
                    ReturnDt.Rows.Add(drRow)
                End If
            Next J
        Else
            drRow = ReturnDt.NewRow
            For I = 0 To Grid.Cols.Count - 1
                Select Case Grid.Cols(I).FieldType
                    Case Column.FieldTypeEnum.[Date]
                        If IsDate(Grid.Item(, I)) Then
                            drRow.Item(Grid.Cols(I).FieldName) = Grid.Item(, I)
                        Else
                            drRow.Item(Grid.Cols(I).FieldName) = DBNull.Value
                        End If
                    Case Column.FieldTypeEnum.Image
                        If Grid.Cols(I).DB_EditorType = 0 Then
                            img = CType(Grid.Item(, I), Image)
                            If img Is Nothing Then
                                Continue For
                            Else
                                '图象转二进制
                                IStream = New System.IO.MemoryStream()
                                img.Save(IStream, System.Drawing.Imaging.ImageFormat.Jpeg)

                                ReDim Buffer(IStream.Length - 1)
                                Buffer = IStream.ToArray()
                                drRow.Item(Grid.Cols(I).FieldName) = Buffer
                            End If
                        Else
                            drRow.Item(Grid.Cols(I).FieldName) = Grid.Item(, I)
                        End If
                    Case Else
                        drRow.Item(Grid.Cols(I).FieldName) = Grid.Item(, I)
                End Select
            Next I
            ReturnDt.Rows.Add(drRow)
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Marks every grid row as selected; in ListBox mode, Select then returns all of them.
    ''' </summary>
    Private Sub cmdSelAll_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelAll.Click

        Dim I As Integer

        For I = 0 To Grid.Rows.Count - 1
            Grid.Rows(I).Selected = True
        Next I

    End Sub
#End Region

    ''' <summary>
    ''' Width and height are saved only in the Normal state, so a maximized size never replaces the
    ''' restored size. The window state is saved unless the form is minimized. All keys use the
    ''' fixed "EasyBase-t_Item" prefix, whatever the item class.
    ''' </summary>
    Private Sub frmBasicItemPublicSel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If Me.WindowState = FormWindowState.Normal Then
            EasyUser.SaveLocalValue("EasyBase-t_Item-FormWidth", CStr(Me.Width))
            EasyUser.SaveLocalValue("EasyBase-t_Item-FormHeight", CStr(Me.Height))
        End If
        If Me.WindowState <> FormWindowState.Minimized Then EasyUser.SaveLocalValue("EasyBase-t_Item-FormWindowState", CStr(Me.WindowState))
        EasyUser.SaveLocalValue("EasyBase-t_Item-FormPanelLeftWidth", CStr(PanelLeft.Width))
    End Sub

    Private Sub cmdGridSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        ' The extension handler gets the first chance; if it returns True, the built-in layout
        ' dialog is skipped. Layouts are stored under the shared t_Item key when PublicGridCols is
        ' set, and otherwise under one key per table.
        If IEventHandler._BasicManagerFormCommandClick(ItemClassID, Grid, "cmdGridSet") Then Return
        If PublicGridCols Then
            EasyUser.GridSet(Grid, "EasyBase-t_Item", True, True, True, True)
        Else
            EasyUser.GridSet(Grid, "EasyBase-" & SQLTableName, True, True, True, True)
        End If
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click

        If IEventHandler._BasicManagerFormCommandClick(ItemClassID, Grid, "cmdExport") Then Return
        If Not CheckPrintEnabled() Then Return

        EasyPrint.ExportData("", "", Grid, False, False, ItemClassName)
    End Sub

    Private Sub cmdOption_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOption.Click

        ' A root tree node, one with no parent, opens the options dialog in t_Item mode. Any other
        ' node passes the class ID and shows the detail checkbox.
        Dim FrmOption As New FrmOption

        If TreeView1.SelectedNode.Parent Is Nothing Then
            FrmOption.t_Item = True
        Else
            FrmOption.ItemClassID = Me.ItemClassID
            FrmOption.chkShowDetail.Visible = True
        End If
        If FrmOption.ShowDialog <> Windows.Forms.DialogResult.OK Then
            FrmOption.Dispose()
            Return
        End If

        ' The current setting is compared with the dialog's checkbox before the stored values are
        ' re-read, and CurGridID is cleared when the full-path option changed.
        If Me.ShowNodeDataFullPath <> FrmOption.chkShowNodeDataFullPath.Checked Then
            CurGridID = ""
        End If
        If TreeView1.SelectedNode.Parent Is Nothing Then
            ' Each option is read back from local storage under a key ending in ItemClassID, with
            ' 1 as the default. A stored "0" gives False, and a missing value gives 1, which is
            ' True.
            Me.ShowDisabled = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & Me.ItemClassID, 1)) = 1, True, False)
            Me.ShowNodeDataFullPath = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & Me.ItemClassID, 1)) = 1, True, False)
        Else
            If Me.ShowDetail <> FrmOption.chkShowDetail.Checked Then
                CurGridID = ""
            End If
            Me.ShowAllLever = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowAllLever-" & Me.ItemClassID, 1)) = 1, True, False)
            Me.ShowDisabled = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & Me.ItemClassID, 1)) = 1, True, False)
            Me.ShowNodeDataFullPath = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & Me.ItemClassID, 1)) = 1, True, False)
            Me.ShowDetail = Val(EasyUser.ReadLocalValue("EasyBase-ShowDetail-" & Me.ItemClassID, 1)) = 1
        End If
        FrmOption.Dispose()
        FrmOption = Nothing
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSearch.Click

        ' This local ItemClassID shadows the form's field and comes from the tree's current
        ' selection, so the query and its permission check follow the selected node.
        Dim ItemClassID As String = TreeView1.SelectedItemClassID
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.View, False, True, 0) Then Return

        ' GetWhere returns True only when the user confirms a query. Its WHERE text, description,
        ' ORDER BY and parameters are then kept in form state for later reloads.
        If EasyWhere.GetWhere(ItemClassID, Easy.Win.EasyWhere.QueryTypeEnum.Basic, FilterParameters, Nothing, False, Nothing) Then

            AttachFilterSQL = EasyWhere.WhereString
            AttachFilterDesc = EasyWhere.WhereDepiction
            AttachOrderBy = EasyWhere.OrderByString
            FilterParameters = EasyWhere.Parameters
            ' TempAttachFilter is emptied while AfterSelect reloads the grid with the new filter,
            ' then restored from m_TempAttachFilter. The order matters, because the reload would
            ' otherwise see the old value.
            TempAttachFilter = ""
            TreeView1_AfterSelect(TreeView1, New TreeViewEventArgs(TreeView1.SelectedNode))
            TempAttachFilter = m_TempAttachFilter
        End If
    End Sub

    Private Sub cmdLocate_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click

        Dim ItemClassID As String = TreeView1.SelectedItemClassID

        ' The find dialog receives the live grid and the class ID, and it is disposed right after
        ' it closes.
        With New frmPointFind()
            .ItemClassID = ItemClassID
            .Grid = Grid
            .ShowDialog()
            .Dispose()
        End With

    End Sub

    ''' <summary>
    ''' Gates export, preview and print. The part of cmdPrint.Category at tab index 1 is an
    ''' expression evaluated against the current row after SetSysPara. When it is False, the part at
    ''' index 2, if not empty, is shown as the message, and False is returned. An empty expression
    ''' always allows the action.
    ''' </summary>
    Private Function CheckPrintEnabled() As Boolean

        Dim strCustomEnabled As String

        strCustomEnabled = EasyFC.GetSubString(cmdPrint.Category, vbTab, 1)
        If strCustomEnabled <> "" Then
            If Not Grid.GetExpressionValue(EasyWhere.SetSysPara(strCustomEnabled), Grid.Row) Then
                strCustomEnabled = EasyFC.GetSubString(cmdPrint.Category, vbTab, 2)
                If strCustomEnabled <> "" Then MsgBox(strCustomEnabled, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click

        If IEventHandler._BasicManagerFormCommandClick(ItemClassID, Grid, "cmdPreview") Then Return
        If CheckPrintEnabled() = False Then Return

        ' The layout key "EasyBase-" plus the class name keeps a separate print layout for each
        ' item class; lblRight's text is passed along with the grid.
        EasyPrint.Preview("EasyBase-" & ItemClassName, Grid, ItemClassName, lblRight.Text, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click

        If IEventHandler._BasicManagerFormCommandClick(ItemClassID, Grid, "cmdPrint") Then Return
        If CheckPrintEnabled() = False Then Return

        EasyPrint.Print("EasyBase-" & ItemClassName, Grid, ItemClassName, lblRight.Text, Nothing, Nothing, Nothing, Nothing, Nothing, True)


    End Sub

    ''' <summary>
    ''' Only commands whose Category starts with "User:" are forwarded. The text from the sixth
    ''' character on is the extension ID: "User:ABC" gives "ABC". A non-empty ID must pass
    ''' CheckEnabledExtend, and an empty ID skips the check.
    ''' </summary>
    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        If Strings.Left(e.Command.Category, 5) = "User:" Then
            Dim ExtendXmlID As String = Mid(e.Command.Category, 6)
            If ExtendXmlID <> "" Then If Not EasyUser.CheckEnabledExtend(ExtendXmlID, True, 0) Then Return
            Dim CommandClickArgs As New EventHandler.BasicManagerFormCommandClickEventArgs
            With CommandClickArgs
                ._ItemClassID = Me.ItemClassID
                ._CommandName = e.Command.Name
                ._Grid = Grid
                IEventHandler._BasicManagerFormCommandClick(Me, CommandClickArgs)
            End With
            CommandClickArgs = Nothing
        End If
    End Sub

    Private Sub Grid_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RetrieveEnd
        Dim i As Integer

        ' The after-retrieve extension hook runs only when a non-root tree node is selected.
        If TreeView1.SelectedNode IsNot Nothing AndAlso TreeView1.SelectedNode.Parent IsNot Nothing Then
            Dim RetrieveArgs As New EventHandler.BasicAfterRetrieveDataEventArgs
            With RetrieveArgs
                ._ItemClassID = Me.ItemClassID
                .m_Grid = Grid
                IEventHandler._BasicAfterRetrieveData(RetrieveArgs)
            End With
            RetrieveArgs = Nothing
        End If

        ' Rows whose FDisabled is 1 are painted red when either disabled-display flag is set; in
        ' all other cases the row colours are left unchanged.
        If Me.ShowDisabledPubSimple Or Me.ShowDisabled Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Item(i, "FDisabled") = 1 Then
                    Grid.Rows(i).Style.ForeColor = Color.Red
                End If
            Next i
        End If

        SetEditMenu()
        ' lblRight.Tag holds the label prefix, and the row count and localized suffix are appended
        ' after it on each reload.
        lblRight.Text = lblRight.Tag & Grid.Rows.Count & " " & EasyUser.GetLanguageText("Basic.frmBase.String2", "条记录")
    End Sub

    Private Sub cmdFilterRow_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterRow.Click

        ' The button's pressed state is toggled first, and the grid's filter row then follows that
        ' state.
        cmdFilterRow.Pressed = Not cmdFilterRow.Pressed
        Grid.ShowFilterRow = cmdFilterRow.Pressed
    End Sub

    Private Sub cmdMore_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMore.Click

        ' TreeView1.Tag is set and cmdMore is flipped before the refresh handler runs with the
        ' same event arguments, so the refresh sees both values.
        TreeView1.Tag = "1"

        cmdMore.Pressed = Not cmdMore.Pressed

        cmdRefresh_Click(cmdRefresh, e)
    End Sub

End Class
