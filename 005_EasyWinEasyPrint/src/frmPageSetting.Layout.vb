' Lets the user edit page and grid print settings for the grid selected in grdList, and previews
' column layout in grdSimulation. Each checkbox or text field writes straight into a field of
' grdList's current row. Per-column settings are GridColInfo objects kept in tmpColList under the
' key GridID & "-" & column tag, and grdSimulation and PropGrid read and write them. PropGrid's
' hidden "PropEnum" text picks each property's editor: "ReadOnly", "LIST:" choices, or
' "Button:"/"Button-ReadOnly:" dialogs. The printer combo fills the paper source and paper size
' combos from the chosen printer.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports C1.Win.C1Command
Imports Easy.Win.DB

Partial Friend Class frmPageSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Value of a property cell before a change starts, saved by BeforeEdit for column 2 and by
    ''' DoubleClick before it cycles a list value.
    ''' </summary>
    Private _BeforeEditValue As String

    ''' <summary>
    ''' numGridLineWidth_ValueChanged below has no Handles clause, so it runs only if it is attached
    ''' with AddHandler.
    ''' </summary>
    Friend WithEvents numGridLineWidth As System.Windows.Forms.NumericUpDown

    Private Sub grdSimulation_AfterResizeColumn(ByVal sender As System.Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs) Handles grdSimulation.AfterResizeColumn
        Dim I As GridColInfo
        Dim Item As InfoItem
        Try
            Item = tmpColList.Item(GridID & "-" & grdSimulation.Cols(e.Col).Tag)
            I = CType(Item.tag, GridColInfo)
        Catch ex As Exception

        End Try
        ' Stored width is the pixel width divided by rt, the same factor btnGrdDefault divides by
        ' when it restores widths.
        If I IsNot Nothing Then I.ColWidth = grdSimulation.Cols(e.Col).Width / rt
        ReadProperty(e.Col)

    End Sub

    Private Sub ckGrdRepeatFooterDoc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckGrdRepeatFooterDoc.CheckedChanged
        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        R.item("FRepeatFooterDoc", True) = ckGrdRepeatFooterDoc.Checked

    End Sub

    Private Sub grdSimulation_AfterRowColChange(ByVal sender As System.Object, ByVal e As Easy.Win.EasyGrid.AfterRowColChangeEventArgs) Handles grdSimulation.AfterRowColChange
        If e.NewCol <> e.OldCol Then ReadProperty(e.NewCol)
    End Sub

    Private Sub PropGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.BeforeEdit
        ' Tests the current row's PropEnum, so read-only properties can never be edited inline.
        If PropGrid(PropGrid.Row, "PropEnum") = "ReadOnly" Then
            e.Cancel = True
        ElseIf e.Col = 2 Then
            _BeforeEditValue = PropGrid(e.Row, e.Col)
        End If
    End Sub

    Private Sub PropGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.EnterCell
        Dim tmpList As String
        With PropGrid
            If .Row >= 0 AndAlso .Col = 2 Then

                ' Clears the list and editor first so the previous row's choices do not carry over
                ' to a row that needs none.
                .Cols(2).ComboList = ""
                .Cols(2).Editor = Nothing
                Select Case True
                    ' "LIST:Left|Center|Right" becomes the dropdown list "Left|Center|Right". In
                    ' C1FlexGrid "|..." gives an editable cell with an ellipsis button, while
                    ' "..." gives the button without typing.
                    Case Strings.Left(.Item(.Row, "PropEnum"), 5) = "LIST:"
                        tmpList = Mid(.Item(.Row, "PropEnum"), 6)
                        .Cols(2).ComboList = tmpList
                    Case Strings.Left(.Item(.Row, "PropEnum"), 7) = "Button:"
                        .Cols(2).ComboList = "|..."
                    Case Strings.Left(.Item(.Row, "PropEnum"), 16) = "Button-ReadOnly:"
                        .Cols(2).ComboList = "..."
                End Select
            End If
        End With
    End Sub

    Private Sub PropGrid_CellButtonClick(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.CellButtonClick
        Dim I As GridColInfo
        Dim J As GridInfo

        J = CType(GridInfoList.Item(GridID).tag, GridInfo)

        I = CType(tmpColList.Item(GridID & "-" & grdSimulation.Cols(grdSimulation.Col).Tag.ToString().Trim()).tag, GridColInfo)

        Dim tmpPropEnum As String
        ' Takes the text after the first colon: "Button:Font" gives "Font" and
        ' "Button-ReadOnly:Color" gives "Color". With no colon, InStr returns 0 and the whole
        ' string is used.
        tmpPropEnum = Mid(PropGrid.Item(PropGrid.Row, "PropEnum"), InStr(PropGrid.Item(PropGrid.Row, "PropEnum"), ":") + 1)
        Select Case tmpPropEnum
            Case "Font"
                Dim tmpFont As Font
                Dim fc As New System.Drawing.FontConverter
                With New FontDialog
                    ' A column with no font of its own starts the dialog from the grid's body
                    ' font.
                    If Not IsNothing(I.ColFont) Then
                        .Font = I.ColFont
                    Else
                        .Font = J.BodyFont
                    End If
                    tmpFont = .Font
                    If .ShowDialog() = DialogResult.OK Then
                        ' Writes only when the chosen font differs from the starting one. The
                        ' value is stored three times: as a FontConverter string in PropGrid, in
                        ' GridColInfo, and on the preview column.
                        If Not Object.Equals(.Font, tmpFont) Then
                            PropGrid.Item(PropGrid.Row, "PropValue") = fc.ConvertToString(.Font)
                            I.ColFont = .Font
                            grdSimulation.Cols(grdSimulation.Col).Font = .Font
                        End If
                    End If
                End With
            Case "Color"
                Dim tmpColor As Color
                Dim fc As New ColorConverter
                With New ColorDialog
                    ' Starts from the column's fore color, and stores the result only when it
                    ' differs, the same way as Font.
                    .Color = I.ColForeColor
                    tmpColor = .Color
                    If .ShowDialog() = DialogResult.OK Then
                        If Not Object.Equals(.Color, tmpColor) Then
                            PropGrid.Item(PropGrid.Row, "PropValue") = fc.ConvertToString(.Color)
                            I.ColForeColor = .Color
                            grdSimulation.Cols(grdSimulation.Col).ForeColor = .Color
                        End If

                    End If
                End With
        End Select
    End Sub

    Private Sub btnGrdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrdDefault.Click
        Dim J As GridInfo
        Dim grd As EasyGrid
        Dim I As GridColInfo
        Dim Item As InfoItem
        Dim R As EasyGrid.RowCollection.Row

        J = CType(GridInfoList.Item(GridID).tag, GridInfo)
        grd = J.Grd
        Dim fc As New System.Drawing.FontConverter

        R = grdList.Rows(grdList.Row)

        ' Header font comes from the source grid's FixedFont and body font from its Normal style.
        ' Both are saved to the grdList row as FontConverter strings.
        txtFontDemo.Font = grd.FixedFont
        lblHeaderFont.Font = grd.FixedFont
        lblBodyFont.Font = grd.Styles.Normal.Font
        R.Item("FHeaderFont", True) = fc.ConvertToString(txtFontDemo.Font)
        R.Item("FBodyFont", True) = fc.ConvertToString(lblBodyFont.Font)
        txtFontDemo.Text = "表头 " & txtFontDemo.Font.Name & " " & txtFontDemo.Font.Size & "pt"
        fc = Nothing

        With grd.FlexGrid
            For J1 As Integer = 0 To .Cols.Count - 1
                ' grd.Cols is indexed one below FlexGrid.Cols, so FlexGrid column J1 is checked
                ' against grd.Cols(J1 - 1).DB_Visible. Column 0 needs only to be visible.
                If (J1 = 0 AndAlso .Cols(J1).Visible) Or (J1 > 0 AndAlso grd.Cols(J1 - 1).DB_Visible > 0 AndAlso .Cols(J1).Visible) Then
                    Item = tmpColList.Item(GridID & "-" & J1.ToString().Trim)
                    I = CType(Item.tag, GridColInfo)
                    I.ColFixedAlign = CType(GetAlignHorz(.Cols(J1).TextAlignFixed), Integer)
                    I.ColAlign = GetAlignHorz(.Cols(J1).TextAlign)
                    I.ColBackColor = .Cols(J1).StyleDisplay.BackColor
                    I.ColFont = .Cols(J1).StyleDisplay.Font
                    I.ColForeColor = .Cols(J1).StyleDisplay.ForeColor
                    I.ColVisible = True
                    ' Example: WidthDisplay 150 with rt 1.5 gives 100 + 1 = 101.
                    I.ColWidth = .Cols(J1).WidthDisplay / rt + 1
                End If
            Next
        End With

        ' Rebuilds the preview from the restored column values.
        FillgrdSimulationData(J, False)
    End Sub

    Private Sub PropGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.Click

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub

    Private Sub PropGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.DoubleClick
        With Me.PropGrid
            Select Case True
                Case Strings.Left(.Item(.Row, "PropEnum"), 16) = "Button-ReadOnly:"
                    ' Passes Nothing as the event argument, since CellButtonClick uses only the
                    ' current grid positions and never reads e.
                    PropGrid_CellButtonClick(sender, Nothing)
                Case (.Col = .Cols.IndexOf("PropText")) And (Strings.Left(.Item(.Row, "PropEnum"), 5) = "LIST:")
                    _BeforeEditValue = CStr(.Item(.Row, "PropValue"))
                    Dim S() As String
                    S = Split(Mid(.Item(.Row, "PropEnum"), 6), "|")
                    Dim J As Integer
                    ' Cycles to the next choice. For "A|B|C" with value "B", J stops at 1 and
                    ' becomes 2, giving "C". A last-item or unmatched value wraps J to 0.
                    For J = 0 To S.Length - 1
                        If S(J) = .Item(.Row, "PropValue") Then
                            Exit For
                        End If
                    Next
                    J = J + 1
                    If J >= S.Length Then J = 0

                    .Item(.Row, "PropValue") = S(J)
                    ' Raises AfterEdit by hand because the value was set in code, not through the
                    ' cell editor.
                    PropGrid_AfterEdit(sender, New C1.Win.C1FlexGrid.RowColEventArgs(.Row, .Cols.IndexOf("PropValue")))

            End Select
        End With
    End Sub

    Private Sub ckGrdAutoWidth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckGrdAutoWidth.CheckedChanged
        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        R.item("FFullWidth", True) = ckGrdAutoWidth.Checked

    End Sub

    Private Sub btnGrdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrdExport.Click
        Dim G As EasyGrid
        Dim Grd As GridInfo
        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        ' Looks up the grid by the current grdList row's FName, not by GridID, and exports it
        ' under the print document's name.
        Grd = CType(GridInfoList.Item(R.Item("FName", True)).tag, GridInfo)
        G = Grd.Grd

        ExportData("", "", G, True, True, PrintInfo.DocumentName, False)
    End Sub

    Private Sub txtGrdHeaderRowHeight_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtGrdHeaderRowHeight.Validating
        ' Val reads only the leading number, so "abc" gives 0 and is raised to 3, and "12.9" is
        ' cut to 12. The stored height is 3 to 50.
        If Int(Val(txtGrdHeaderRowHeight.Text)) < 3 Then
            txtGrdHeaderRowHeight.Text = CStr(3)
        ElseIf Int(Val(txtGrdHeaderRowHeight.Text)) > 50 Then
            txtGrdHeaderRowHeight.Text = CStr(50)
        End If
        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        R.item("FHeaderRowHeight", True) = Int(Val(txtGrdHeaderRowHeight.Text))
    End Sub

    Private Sub txtGrdBodyRowHeight_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtGrdBodyRowHeight.Validating
        If Int(Val(txtGrdBodyRowHeight.Text)) < 3 Then
            txtGrdBodyRowHeight.Text = CStr(3)
        ElseIf Int(Val(txtGrdBodyRowHeight.Text)) > 50 Then
            txtGrdBodyRowHeight.Text = CStr(50)
        End If

        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        R.item("FBodyRowHeight", True) = Int(Val(txtGrdBodyRowHeight.Text))
    End Sub

    Private Sub txtGrdBodyLines_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtGrdBodyLines.Validating
        ' Compares the untruncated value, so "0.5" becomes 1 and "100.5" becomes 100. Int then
        ' stores a whole number from 1 to 100.
        If Val(txtGrdBodyLines.Text) < 1 Then
            txtGrdBodyLines.Text = CStr(1)
        ElseIf Val(txtGrdBodyLines.Text) > 100 Then
            txtGrdBodyLines.Text = CStr(100)
        End If

        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        R.item("FBodyLines", True) = Int(Val(txtGrdBodyLines.Text))
    End Sub

    Private Sub txtSeperate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSeperate.Validating
        ' Separator height is clamped to 2 to 30 and stored as a whole number.
        If Int(Val(txtSeperate.Text)) < 2 Then
            txtSeperate.Text = CStr(2)
        ElseIf Int(Val(txtSeperate.Text)) > 30 Then
            txtSeperate.Text = CStr(30)
        End If
        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        R.item("FSeperateHeight", True) = Int(Val(txtSeperate.Text))
    End Sub

    Private Sub ckSeperateLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckSeperateLine.CheckedChanged
        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        R.item("FSeperateLine", True) = ckSeperateLine.Checked
    End Sub

    Private Sub numGridLineWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim R As EasyGrid.RowCollection.Row
        R = grdList.Rows(grdList.Row)
        ' Stores the spinner value in the current grdList row.
        R.item("FGridLineWidth", True) = numGridLineWidth.Value
    End Sub

    Private Sub cmbPrinter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPrinter.SelectedIndexChanged
        Dim PrintSetting As PrinterSettings
        ' Setting PrinterName on a new PrinterSettings makes PaperSources and PaperSizes list what
        ' the chosen printer offers.
        PrintSetting = New PrinterSettings         '打印设置

        PrintSetting.PrinterName = cmbPrinter.Text
        cmbPaperSrc.Items.Clear()
        Dim intj As Integer
        For intj = 0 To PrintSetting.PaperSources.Count - 1  '填入纸张盘
            cmbPaperSrc.Items.Add(PrintSetting.PaperSources(intj).SourceName)
        Next

        ' Selecting index 0 first gives a fallback, then Text tries to show the source in the
        ' current PageSettings.
        If cmbPaperSrc.Items.Count > 0 Then cmbPaperSrc.SelectedIndex = 0
        cmbPaperSrc.Text = PageSettings.PaperSource.SourceName

        cmbPapers.Items.Clear()
        For intj = 0 To PrintSetting.PaperSizes.Count - 1    '纸张规格
            cmbPapers.Items.Add(PrintSetting.PaperSizes(intj).PaperName)
        Next
        ' Same pattern as the paper sources: first size first, then the current PageSettings paper
        ' name.
        cmbPapers.SelectedIndex = 0     '取默认打印机设置
        cmbPapers.Text = PageSettings.PaperSize.PaperName

        PrintSetting = Nothing
    End Sub

    Private Sub txtmarginsLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmarginsLeft.Click, txtmarginsTop.Click, txtmarginsRight.Click, txtmarginsBottom.Click
        ' A late-bound call on sender selects the whole margin value, so typing replaces it, on
        ' click or on focus.
        sender.SelectAll()
    End Sub
    Private Sub txtmarginsLeft_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmarginsLeft.Enter, txtmarginsTop.Enter, txtmarginsRight.Enter, txtmarginsBottom.Enter
        sender.SelectAll()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens help for this form, passing the form name, PrintID and caption.
        EasyUser.Help(Me, "EasyPrint", Me.Name, PrintID, Me.Text)
    End Sub


End Class
