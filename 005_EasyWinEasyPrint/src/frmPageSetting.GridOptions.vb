' Edits the per-grid print options on the page setup form and previews their effect. Choosing a
' row in grdList runs FillGrdListData, which sets the shared GridID, loads that row's stored
' settings into the controls and calls FillgrdSimulationData to rebuild grdSimulation as a small
' sample of the source grid. That rebuild then selects the first preview column and lists its
' print properties in PropGrid through ReadProperty. Per-column settings live as GridColInfo
' objects in tmpColList under keys built from GridID, "-" and the source column index, and each
' preview column keeps that index in its Tag. PropGrid edits and the font buttons update those
' objects and the preview, while check box and text item handlers write straight back into the
' current grdList or grdItem row.
Option Explicit On 

Imports C1.C1PrintDocument
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmPageSetting
    Inherits System.Windows.Forms.Form

#Region " 读取显示属性 "
    ''' <summary>
    ''' Rebuilds grdSimulation from scratch from the source grid held in GridInfo: columns first,
    ''' then header row heights, then five body rows with heights and displayed values, and last the
    ''' property list for the first column.
    ''' </summary>
    Private Sub FillgrdSimulationData(ByVal GridInfo As GridInfo, Optional ByVal ShowHidden As Boolean = False)
        Dim x As Integer
        Dim cvColor As ColorConverter = New ColorConverter()
        Dim cvFont As FontConverter = New FontConverter()
        Dim col As GridColInfo
        Dim iRow As Integer
        Dim li As InfoItem
        Dim Grd As EasyGrid = CType(GridInfo.Grd, EasyGrid)
        Dim AutoSizeFlag As Boolean = Grd.PrintAutoWidth
        Dim RowIndex As Integer
        Dim O_W As Integer = 0 '原始宽度
        grdSimulation.Cols.Clear()
        grdSimulation.Rows.DeleteAll()
        grdSimulation.FixedFont = lblHeaderFont.Font
        Dim curCol As EasyGrid.Column
        Dim RowHeight As Single
        ' Source FlexGrid column 0 is the row number column, and any later column x corresponds to
        ' Grd.Cols(x - 1), so a later column needs both DB_Visible above zero on that entry and a
        ' visible FlexGrid column.
        For x = 0 To Grd.FlexGrid.Cols.Count - 1
            Dim cf1, cf2 As Integer
            '如果是第一列就只看第一个条件，，如果是其他列的话，就表示要显示OK的，
            If x = 0 AndAlso Grd.FlexGrid.Cols(x).Visible Then
                cf1 = 1
            Else
                cf1 = 0
            End If
            If x > 0 Then
                If Grd.Cols(x - 1).DB_Visible > 0 AndAlso Grd.FlexGrid.Cols(x).Visible Then
                    cf2 = 1
                Else
                    cf2 = 0
                End If
            Else
                cf2 = 0
            End If
            If cf1 + cf2 > 0 Then
                col = Nothing
                Try
                    ' A missing tmpColList entry throws and is swallowed, leaving col Nothing, so
                    ' that source column is simply left out of the preview.
                    li = tmpColList.item(GridID + "-" + x.ToString.Trim)
                    col = CType(li.Tag, GridColInfo)
                Catch ex As Exception
                End Try
                ' The column is added when its entry is found and it is either marked visible or
                ' ShowHidden is set. With ShowHidden set, every found column that passes the test
                ' above is added whatever its ColVisible.
                If Not IsNothing(col) AndAlso (col.ColVisible Or ShowHidden) Then
                    curCol = grdSimulation.Cols.Add()
                    ' ColWidth is kept in pixels (ReadProperty and PropGrid_AfterEdit convert it
                    ' to and from millimetres); ModMain.rt scales it to the preview width.
                    curCol.Width = col.ColWidth * ModMain.rt
                    curCol.HeaderAlign = GetEgColAlignFromHorizontalAlignment(col.ColFixedAlign)
                    curCol.TextAlign = GetEgColAlignFromHorizontalAlignment(col.ColAlign)
                    curCol.BackColor = Grd.FlexGrid.Cols(x).StyleDisplay.BackColor
                    curCol.ForeColor = Grd.FlexGrid.Cols(x).StyleDisplay.ForeColor
                    curCol.Font = col.ColFont
                    ' Each added column overwrites the Normal style font, so the last added
                    ' column's font is the one left on that style.
                    grdSimulation.FlexGrid.Styles.Normal.Font = col.ColFont
                    If x = 0 Then
                        curCol.Caption = Grd.RowNumberCaption
                    Else
                        curCol.Caption = Grd.Cols(x - 1).Caption
                    End If
                    ' Tag holds the source FlexGrid column index; ReadProperty, PropGrid_AfterEdit
                    ' and the value copy below use it to reach the source column and its
                    ' tmpColList entry.
                    curCol.Tag = x
                    O_W = O_W + col.ColWidth
                End If
            End If
        Next
        Dim udale As New Unit()
        ' Without ShowCaption the preview's fixed rows keep whatever height they already have.
        If Grd.ShowCaption Then
            For RowIndex = 0 To grdSimulation.FlexGrid.Rows.Fixed - 1
                If GridInfo.SpecifyHeaderFont Then
                    ' With a specified header font, the height typed in millimetres is converted
                    ' to twips; Val gives 0 for text that does not start with a number.
                    grdSimulation.FlexGrid.Rows(RowIndex).HeightDisplay = udale.ConvertUnit(Val(txtGrdHeaderRowHeight.Text), UnitTypeEnum.Mm, UnitTypeEnum.Twip)
                Else
                    ' Otherwise each preview header row copies the matching source fixed row's
                    ' height plus one.
                    grdSimulation.FlexGrid.Rows(RowIndex).HeightDisplay = Grd.FlexGrid.Rows(RowIndex).HeightDisplay + 1
                End If
            Next
        End If
        If grdSimulation.Cols.Count > 0 Then
            ' Always five sample rows. iRow shifts past the source's fixed rows so heights come
            ' from the matching source body row; the sample's own rows sit past its fixed rows, as the
            ' source may also hold its filter row (shown or hidden) among its fixed rows.
            For RowIndex = 0 To 4
                grdSimulation.Rows.Add()
                iRow = RowIndex + Grd.FlexGrid.Rows.Fixed
                If GridInfo.SpecifyBodyFont Then
                    ' The same millimetre to twip conversion applies to every body row when the
                    ' body font is specified, and RowHeight is then never set.
                    grdSimulation.FlexGrid.Rows(RowIndex + grdSimulation.FlexGrid.Rows.Fixed).HeightDisplay = udale.ConvertUnit(Val(txtGrdBodyRowHeight.Text), UnitTypeEnum.Mm, UnitTypeEnum.Twip)
                ElseIf Grd.Rows.Count > 0 And RowIndex < Grd.Rows.Count Then
                    grdSimulation.FlexGrid.Rows(RowIndex + grdSimulation.FlexGrid.Rows.Fixed).HeightDisplay = Grd.FlexGrid.Rows(iRow).HeightDisplay + 1
                    RowHeight = grdSimulation.FlexGrid.Rows(RowIndex + grdSimulation.FlexGrid.Rows.Fixed).HeightDisplay
                Else
                    grdSimulation.FlexGrid.Rows(RowIndex + grdSimulation.FlexGrid.Rows.Fixed).HeightDisplay = RowHeight
                End If
                ' Only sample rows backed by a source row get values, so a source with two rows
                ' leaves sample rows three to five empty; each value is the displayed text of the
                ' source column stored in Tag.
                If RowIndex <= Grd.Rows.Count - 1 Then
                    For x = 0 To grdSimulation.Cols.Count - 1
                        grdSimulation.Item(RowIndex, x) = Grd.FlexGrid.GetDataDisplay(iRow, grdSimulation.Cols(x).Tag)
                    Next
                End If
            Next
            ' Selecting column 0 and reading its properties keeps PropGrid in step with the
            ' preview selection; with no columns there is nothing to describe, so PropGrid is
            ' disabled.
            grdSimulation.Col = 0
            PropGrid.Enabled = True
            ReadProperty(0)
        Else
            PropGrid.Enabled = False
        End If
        udale = Nothing
    End Sub
    ''' <summary>
    ''' Fills PropGrid with the print properties of preview column col, found through the column's
    ''' Tag in tmpColList. Each row is tab-separated into display label, PropName key, current value
    ''' and an editor hint: ReadOnly, LIST: followed by choices split by |, or a Button-ReadOnly:
    ''' picker.
    ''' </summary>
    Private Sub ReadProperty(ByVal col As Integer)
        Dim index As Integer
        Dim cvColor As ColorConverter = New ColorConverter()
        Dim cvFont As FontConverter = New FontConverter()
        Dim ColInfo As GridColInfo
        Dim simCol As EasyGrid.Column = grdSimulation.Cols(col)
        Dim li As InfoItem
        index = CType(simCol.Tag, Integer)
        Try
            li = tmpColList.item(GridID + "-" + CStr(index))
            ColInfo = CType(li.Tag, GridColInfo)
        Catch ex As Exception
        End Try
        Dim curRow As Integer
        ' The selected property name and scroll position are saved before the rows are cleared so
        ' they can be restored after refilling, which keeps the same property selected when moving
        ' between columns.
        Dim oldPropName As String = CType(PropGrid(PropGrid.Row, "PropName"), String)
        Dim topRow As Integer = PropGrid.TopRow
        With PropGrid
            .Rows.Count = 0
            .AddItem("打印列" + vbTab + "Name" + vbTab + simCol.Caption + vbTab + "ReadOnly")
            .AddItem("标题对齐" + vbTab + "FixedAlign" + vbTab + GetTextAlignName(ColInfo.ColFixedAlign) + vbTab + "LIST:靠左|靠右|居中")
            .AddItem("格式" + vbTab + "Format" + vbTab + ColInfo.ColFormat + vbTab + "ReadOnly")
            .AddItem("字体" + vbTab + "Font" + vbTab + cvFont.ConvertToString(ColInfo.ColFont) + vbTab + "Button-ReadOnly:Font")
            .AddItem("颜色" + vbTab + "ForeColor" + vbTab + cvColor.ConvertToString(ColInfo.ColForeColor) + vbTab + "Button-ReadOnly:Color")
            ' Width is stored in pixels and shown here in whole millimetres.
            .AddItem("宽度(mm)" + vbTab + "Width" + vbTab + CStr(Math.Round(FromPixelsX(ColInfo.ColWidth, ScaleMode.Millimeters), 0)) + vbTab)
            .AddItem("内容对齐" + vbTab + "Align" + vbTab + GetTextAlignName(ColInfo.ColAlign) + vbTab + "LIST:靠左|靠右|居中")
            .AddItem("打印" + vbTab + "Visible" + vbTab + IIf(ColInfo.ColVisible, "是", "否") + vbTab + "LIST:是|否")
            .TopRow = topRow
            ' FindRow looks for an exact, case-sensitive match of the old PropName in the PropName
            ' column, starting at row 0 and wrapping; a negative result leaves the selection
            ' untouched.
            curRow = .FindRow(oldPropName, 0, .Cols("PropName").Index, True, True, True)
            If curRow >= 0 Then .Row = curRow
        End With
        cvFont = Nothing
        cvColor = Nothing
    End Sub
    ''' <summary>
    ''' Writes an edited property back to the GridColInfo of the selected preview column and mirrors
    ''' it on that column, doing nothing when the value equals _BeforeEditValue. Only Width, Align,
    ''' FixedAlign and Visible are handled here; the other rows are read-only or set through their
    ''' buttons.
    ''' </summary>
    Private Sub PropGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.AfterEdit
        Dim editValue As String = CType(PropGrid(e.Row, e.Col), String)
        If editValue = _BeforeEditValue Then Exit Sub
        Dim col As EasyGrid.Column = grdSimulation.Cols(grdSimulation.Col)
        Dim index As Integer
        Dim ColInfo As GridColInfo
        Dim li As InfoItem
        index = CType(col.Tag, Integer)
        Try
            li = tmpColList.item(GridID + "-" + CStr(index))
            ColInfo = CType(li.Tag, GridColInfo)
        Catch ex As Exception
        End Try
        Select Case PropGrid(e.Row, "PropName")
            Case "Width"
                ' The width typed in millimetres is rounded to whole pixels for storage, then
                ' scaled by ModMain.rt for the preview exactly as FillgrdSimulationData does.
                ColInfo.ColWidth = CInt(Math.Round(ToPixelsX(Val(editValue), ScaleMode.Millimeters), 0))
                col.Width = ColInfo.ColWidth * ModMain.rt
            Case "Align" '内容对齐"
                ' GetTextAlignID turns the list label back into an alignment, which is stored and
                ' also converted for the preview column.
                Dim objColInfo As Object = GetTextAlignID(editValue)
                ColInfo.ColAlign = objColInfo
                col.TextAlign = GetEgColAlignFromHorizontalAlignment(objColInfo)
            Case "FixedAlign" '标题对齐"
                Dim objColInfo As Object = GetTextAlignID(editValue)
                ColInfo.ColFixedAlign = objColInfo
                col.HeaderAlign = GetEgColAlignFromHorizontalAlignment(objColInfo)
            Case "Visible"
                ' Only the label "是" counts as printed; any other value hides the column.
                ColInfo.ColVisible = editValue = "是"
                ' A newly hidden column is removed by rebuilding the preview, unless all columns
                ' are being shown, in which case it stays in place.
                If Not btnShowAllCol.Checked And Not ColInfo.ColVisible Then
                    Dim gInfo As GridInfo = CType(ModPrint.GridInfoList.item(GridID).Tag, GridInfo)
                    FillgrdSimulationData(gInfo)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds the preview with hidden columns included or left out to match the button.
    ''' </summary>
    Private Sub btnShowAllCol_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowAllCol.CheckedChanged
        Dim gInfo As GridInfo = CType(ModPrint.GridInfoList.item(GridID).Tag, GridInfo)
        FillgrdSimulationData(gInfo, btnShowAllCol.Checked)
    End Sub
#End Region

#Region " 读/写表格项目属性 "
    ''' <summary>
    ''' Copies the text item editor state (font and colour as converter strings, text, fixed flag
    ''' and alignment) into row rowIndex of grdItem.
    ''' </summary>
    Private Sub GetgrdSimulationData(ByVal rowIndex As Integer)
        Dim cvColor As ColorConverter = New ColorConverter()
        Dim cvFont As FontConverter = New FontConverter()
        Dim itemRow As EasyGrid.RowCollection.Row = grdItem.Rows(rowIndex)
        With txtText
            itemRow.Item("FFont", True) = cvFont.ConvertToString(.Font)
            itemRow.Item("FColor", True) = cvColor.ConvertToString(.ForeColor)
            itemRow.Item("FText", True) = .Text
        End With
        itemRow.Item("FFixed", True) = ckTextFixed.Checked
        itemRow.Item("FAlign", True) = cmbTextAlign.SelectedValue
        cvColor = Nothing
        cvFont = Nothing
    End Sub
    '选择字体,颜色------------------------------------------------------------------------------
    Private Sub btnTextFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTextFont.Click
        ' The dialog starts from the current text font; on OK the font goes to txtText, to the
        ' current grdItem row's FFont as a converter string, and to the label as name and size in
        ' points. Cancel changes nothing.
        Dim fd As FontDialog = New FontDialog
        With fd
            .Font = txtText.Font
            If .ShowDialog() = DialogResult.OK Then
                txtText.Font = .Font
                Dim cvFont As FontConverter = New FontConverter()
                With grdItem.Rows(grdItem.Row)
                    .Item("FFont", True) = cvFont.ConvertToString(fd.Font)
                End With
                lblTextFontDesc.Text = .Font.Name & " " & .Font.Size & "pt"
                cvFont = Nothing
            End If
        End With
        fd = Nothing
    End Sub
    Private Sub btnTextColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTextColor.Click
        ' Same pattern for colour: the converter string shown in the label is also the value
        ' stored in FColor.
        Dim fd As ColorDialog = New ColorDialog
        With fd
            .Color = txtText.ForeColor
            If .ShowDialog() = DialogResult.OK Then
                txtText.ForeColor = .Color
                Dim cvColor As ColorConverter = New ColorConverter()
                With grdItem.Rows(grdItem.Row)
                    lblTextColorDesc.Text = cvColor.ConvertToString(fd.Color)
                    .Item("FColor", True) = lblTextColorDesc.Text
                End With
                cvColor = Nothing
            End If
        End With
        fd = Nothing
    End Sub
    ''' <summary>
    ''' This and the other text item handlers store each change at once in the grdItem row at
    ''' grdItem.Row, so these fields need no separate save step.
    ''' </summary>
    Private Sub txtText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtText.TextChanged
        With grdItem.Rows(grdItem.Row)
            .Item("FText", True) = txtText.Text
        End With
    End Sub
    Private Sub ckTextFixed_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckTextFixed.CheckedChanged
        With grdItem.Rows(grdItem.Row)
            .Item("FFixed", True) = ckTextFixed.Checked
        End With
    End Sub
    Private Sub cmbTextAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTextAlign.SelectedIndexChanged
        With grdItem.Rows(grdItem.Row)
            .Item("FAlign", True) = cmbTextAlign.SelectedValue
        End With
    End Sub
    Private Sub grdList_AfterRowColChange(ByVal sender As Object, ByVal e As EasyGrid.AfterRowColChangeEventArgs) Handles grdList.AfterRowColChange
        ' Reloads only when the row really changed and not while InitProcess is set.
        If e.NewRow = e.OldRow Or InitProcess Then Exit Sub
        FillGrdListData(e.NewRow)
    End Sub
    ''' <summary>
    ''' Loads the stored settings of grdList row rowIndex into the grid option controls and rebuilds
    ''' the preview; does nothing while isLoad is set.
    ''' </summary>
    Private Sub FillGrdListData(ByVal rowIndex As Integer)
        If isLoad Then Exit Sub
        Dim cvFont As New FontConverter
        Dim GridInfo As GridInfo
        With grdList.Rows(rowIndex)
            ' Every later lookup in ModPrint.GridInfoList and tmpColList on this form uses GridID,
            ' so it must be set before the preview is rebuilt.
            GridID = .Item("FName", True)
            GridInfo = CType(ModPrint.GridInfoList.item(GridID).Tag, Easy.Win.EasyPrint.GridInfo)
            ckGrdHeaderFont.Checked = .Item("FCkHeaderFont", True)
            txtFontDemo.Font = CType(cvFont.ConvertFromString(.Item("FHeaderFont", True)), Font)
            txtFontDemo.Text = "表头 " & txtFontDemo.Font.Name & " " & txtFontDemo.Font.Size & "pt"
            ' lblHeaderFont's font becomes the preview's FixedFont in FillgrdSimulationData.
            lblHeaderFont.Font = txtFontDemo.Font
            lblBodyFont.Font = CType(cvFont.ConvertFromString(.Item("FBodyFont", True)), Font)
            txtGrdHeaderRowHeight.Text = .Item("FHeaderRowHeight", True)
            txtGrdHeaderRowHeight.Enabled = ckGrdHeaderFont.Checked
            ckGrdBodyFont.Checked = .Item("FCkBodyFont", True)
            txtGrdBodyRowHeight.Text = .Item("FBodyRowHeight", True)
            txtGrdBodyRowHeight.Enabled = ckGrdBodyFont.Checked
            ' Setting Checked raises the CheckedChanged handlers below when the value changes, and
            ' they write into the grdList row at grdList.Row. The separator options follow
            ' ModPrint.SingleRow rather than the stored row.
            ckSingleRow.Checked = ModPrint.SingleRow
            ckSeperateLine.Enabled = ckSingleRow.Checked
            ckSeperateLine.Checked = .Item("FSeperateLine", True)
            txtSeperate.Enabled = ckSingleRow.Checked
            txtSeperate.Text = .Item("FSeperateHeight", True)
            ' Body line options are unavailable in single-row or fixed print mode; Enabled is set
            ' before Checked so that ckGrdBodyLines_CheckedChanged, if raised, sees the new
            ' Enabled when it recomputes txtGrdBodyLines.Enabled.
            ckGrdBodyLines.Enabled = Not (ModPrint.SingleRow Or ModPrint.PrintInfo.FixedPrint)
            ckGrdBodyLines.Checked = .Item("FCkBodyLines", True)
            txtGrdBodyLines.Text = .Item("FBodyLines", True)
            txtGrdBodyLines.Enabled = ckGrdBodyLines.Checked And ckGrdBodyLines.Enabled
            ckGrdBodyWrap.Checked = .Item("FBodyWrap", True)
            ' Page summary is offered only when not in single-row mode.
            ckPageSummary.Enabled = ModPrint.SingleRow = False
            ckPageSummary.Checked = .Item("FPageSummary", True)
            ckGrdRepeatHeaderDoc.Checked = .Item("FRepeatHeaderDoc", True)
            ckGrdRepeatFooterDoc.Checked = .Item("FRepeatFooterDoc", True)
            ckGrdAutoWidth.Checked = .Item("FFullWidth", True)
            numGridLineWidth.Value = .Item("FGridLineWidth", True)
        End With
        cvFont = Nothing
        FillgrdSimulationData(GridInfo, btnShowAllCol.Checked)
    End Sub
    Private Sub ckTextVisible_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckTextVisible.CheckedChanged
        With grdItem.Rows(grdItem.Row)
            .Item("FVisible", True) = ckTextVisible.Checked
        End With
    End Sub
    ''' <summary>
    ''' The demo box shows the stored header font before the dialog opens and keeps it if the dialog
    ''' is cancelled. On OK the font is stored in FHeaderFont and set on lblHeaderFont, which
    ''' FillgrdSimulationData uses as the preview header font, so the preview is rebuilt.
    ''' </summary>
    Private Sub btnGrdHeaderFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGrdHeaderFont.Click
        Dim fd As FontDialog = New FontDialog
        Dim cvFont As New FontConverter
        Dim listRow As EasyGrid.RowCollection.Row = grdList.Rows(grdList.Row)
        Dim EGInfo As GridInfo
        With fd
            .Font = CType(cvFont.ConvertFromString(listRow.Item("FHeaderFont", True)), Font)
            txtFontDemo.Font = .Font
            txtFontDemo.Text = "表头 " & txtFontDemo.Font.Name & " " & txtFontDemo.Font.Size & "pt"
            If .ShowDialog() = DialogResult.OK Then
                txtFontDemo.Font = .Font
                listRow.Item("FHeaderFont", True) = cvFont.ConvertToString(.Font)
                txtFontDemo.Text = "表头 " & txtFontDemo.Font.Name & " " & txtFontDemo.Font.Size & "pt"
                lblHeaderFont.Font = .Font
                EGInfo = CType(ModPrint.GridInfoList.item(GridID).Tag, Easy.Win.EasyPrint.GridInfo)
                FillgrdSimulationData(EGInfo, btnShowAllCol.Checked)
            End If
        End With
        fd = Nothing
        cvFont = Nothing
    End Sub
    ''' <summary>
    ''' Starts the dialog from lblBodyFont. On OK the font is stored in FBodyFont, pushed into the
    ''' ColFont of the source columns' GridColInfo entries, and the preview is rebuilt so its
    ''' columns pick up the new font.
    ''' </summary>
    Private Sub btnGrdBodyFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGrdBodyFont.Click
        Dim fd As FontDialog = New FontDialog
        Dim cvFont As New FontConverter
        Dim GridInfo As GridInfo = CType(ModPrint.GridInfoList.item(GridID).Tag, GridInfo)
        Dim Grd As EasyGrid = CType(GridInfo.Grd, EasyGrid)
        With grdList.Rows(grdList.Row)
            fd.Font = lblBodyFont.Font
            txtFontDemo.Font = fd.Font
            txtFontDemo.Text = "表体 " & txtFontDemo.Font.Name & " " & txtFontDemo.Font.Size & "pt"
            If fd.ShowDialog() = DialogResult.OK Then
                txtFontDemo.Font = fd.Font
                txtFontDemo.Text = "表体 " & txtFontDemo.Font.Name & " " & txtFontDemo.Font.Size & "pt"
                .Item("FBodyFont", True) = cvFont.ConvertToString(fd.Font)
                lblBodyFont.Font = fd.Font
                cvFont = Nothing
                Dim iCol As Integer
                Dim col As GridColInfo
                Dim li As InfoItem
                With Grd.FlexGrid
                    For iCol = 0 To .Cols.Count - 1
                        Dim cf1, cf2 As Integer
                        '如果是第一列就只看第一个条件，，如果是其他列的话，就表示要显示OK的，
                        If iCol = 0 AndAlso Grd.FlexGrid.Cols(iCol).Visible Then
                            cf1 = 1
                        Else
                            cf1 = 0
                        End If
                        ' Unlike the column test in FillgrdSimulationData, a later column only
                        ' needs DB_Visible above zero here, so columns hidden in the FlexGrid also
                        ' get the new font.
                        If iCol > 0 AndAlso Grd.Cols(iCol - 1).DB_Visible > 0 Then
                            cf2 = 1
                        Else
                            cf2 = 0
                        End If
                        If cf1 + cf2 > 0 Then
                            col = Nothing
                            Try
                                ' Entries missing from tmpColList are skipped through the
                                ' swallowed exception.
                                li = tmpColList.item(GridID + "-" + iCol.ToString.Trim)
                                col = CType(li.Tag, GridColInfo)
                                col.ColFont = fd.Font
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End With
                FillgrdSimulationData(GridInfo, btnShowAllCol.Checked)
            End If
        End With
        fd = Nothing
        cvFont = Nothing
    End Sub
    Private Sub ckGrdBodyLines_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckGrdBodyLines.CheckedChanged
        ' The body line count box is editable only when the check box is both ticked and enabled.
        txtGrdBodyLines.Enabled = ckGrdBodyLines.Checked And ckGrdBodyLines.Enabled
        With grdList.Rows(grdList.Row)
            .Item("FCkBodyLines", True) = ckGrdBodyLines.Checked
        End With
    End Sub
    ''' <summary>
    ''' This and the following handlers store each check box change at once in the grdList row at
    ''' grdList.Row; the header and body font check boxes also enable or disable their row height
    ''' boxes.
    ''' </summary>
    Private Sub ckGrdHeaderFont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckGrdHeaderFont.CheckedChanged
        With grdList.Rows(grdList.Row)
            .Item("FCkHeaderFont", True) = ckGrdHeaderFont.Checked
            txtGrdHeaderRowHeight.Enabled = ckGrdHeaderFont.Checked
        End With
    End Sub
    Private Sub ckGrdBodyFont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckGrdBodyFont.CheckedChanged
        With grdList.Rows(grdList.Row)
            .Item("FCkBodyFont", True) = ckGrdBodyFont.Checked
            txtGrdBodyRowHeight.Enabled = ckGrdBodyFont.Checked
        End With
    End Sub
    Private Sub ckGrdRepeatHeaderDoc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckGrdRepeatHeaderDoc.CheckedChanged
        With grdList.Rows(grdList.Row)
            .Item("FRepeatHeaderDoc", True) = ckGrdRepeatHeaderDoc.Checked
        End With
    End Sub
    Private Sub ckGrdBodyWrap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckGrdBodyWrap.CheckedChanged
        With grdList.Rows(grdList.Row)
            .Item("FBodyWrap", True) = ckGrdBodyWrap.Checked
        End With
    End Sub
    Private Sub ckPageSummary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckPageSummary.CheckedChanged
        With grdList.Rows(grdList.Row)
            .Item("FPageSummary", True) = ckPageSummary.Checked
        End With
    End Sub
#End Region

End Class
