' Loads a saved grid style scheme into the form. ReadGridInfo fetches per-column settings rows
' into grid, reconciles them with the columns of SetGrid, and mirrors each row onto a matching
' column of PreviewGrid. It then reads the scheme-wide row from t_gridstyleproj to fill the
' colors, font, footer and layout controls. Row i of grid and column i of PreviewGrid are kept
' aligned throughout, so every reorder moves both. BuildTotals rebuilds the subtotal preview, and
' Shift+F4 toggles the field-name column of grid.
Partial Friend Class frmGridSet
    Inherits System.Windows.Forms.Form

#Region " 预览 "
    Private Sub ReadGridInfo()
        ' Any failing statement is skipped and execution continues with the next one, so a missing
        ' column, a DBNull value or a bad conversion leaves only that one setting unchanged
        ' instead of aborting the whole load.
        On Error Resume Next

        Dim intCols, intRows, intGridRows As Integer
        Dim lngUserID As Integer
        Dim strFieldName As String

        ' A selected value beginning with 共享 picks a shared scheme stored under user ID 0; any
        ' other value picks the logged-in user's own scheme. The same rule is repeated in the SQL
        ' further down.
        lngUserID = IIf(Strings.Left(cmbGridStyleProj.SelectedValue, 2) = "共享", 0, m_LoginUserID)
        ' Mid from position 4 skips the first three characters of the selected value, leaving the
        ' scheme name.
        grid.Retrieve(GridID, Mid(cmbGridStyleProj.SelectedValue, 4), LanguageName, lngUserID)

        ' Drawing is suspended on both grids while rows and columns are added and moved; it is
        ' turned back on near the end.
        PreviewGrid.Redraw = False
        grid.Redraw = False

        PreviewGrid.Cols.Clear()
        Dim c As EasyGrid.Column
        ' One preview column is created per SetGrid column, in the same order, and each is matched
        ' to its saved settings row by field name.
        For intCols = 0 To SetGrid.Cols.Count - 1
            c = PreviewGrid.Cols.Add()
            c.FieldName = SetGrid.Cols(intCols).FieldName
            c.Visible2 = SetGrid.Cols(intCols).Visible2
            c = Nothing

            strFieldName = SetGrid.Cols(intCols).FieldName
            ' Gives the index of the row whose FFieldName equals this column's field, or a
            ' negative value when the saved scheme has no row for it.
            intRows = grid.FindRow(strFieldName, 0, "FFieldName", False, True, True)
            If intRows >= 0 Then
                ' Tag "1" marks the row as matching a current column; rows left untagged are
                ' deleted after this loop.
                grid.Rows(intRows).Tag = "1"
                grid.Rows(intRows).Visible = SetGrid.Cols(intCols).Visible2
                ' When captions cannot be set by the user, the saved caption is replaced with the
                ' current column caption. Width is taken from SetGrid in either case.
                If Not AllowSetColCaption Then
                    grid.Item(intRows, "FCaption", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = SetGrid.Cols(intCols).Caption
                End If
                grid.Item(intRows, "FWidth", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = SetGrid.Cols(intCols).Width
            Else
                ' No saved row exists for this field, so a default row is built from the SetGrid
                ' column's current properties and inserted at index intCols.
                Dim r As EasyGrid.RowCollection.Row
                r = grid.Rows.Add(intCols)
                r.Tag = "1"
                r("FGridID", False) = GridID
                r("FProjName", False) = Mid(ProjName, 4)
                r("FUserID", False) = lngUserID
                r("FFieldName", False) = strFieldName
                r("FFieldType", False) = SetGrid.Cols(intCols).FieldType
                r("FCaption", False) = SetGrid.Cols(intCols).Caption
                ' Alignment is stored as a code: Left gives "1", Right gives "7", and any other
                ' alignment gives "4".
                r("FAlign", False) = IIf(SetGrid.Cols(intCols).TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.Left, "1", _
                                            IIf(SetGrid.Cols(intCols).TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.Right, "7", "4"))
                ' The saved visibility needs both flags, while the row itself is shown by Visible2
                ' alone, so columns with Visible2 False are hidden from the settings list.
                r("FVisible", False) = SetGrid.Cols(intCols).Visible2 And SetGrid.Cols(intCols).Visible
                r.Visible = SetGrid.Cols(intCols).Visible2
                r("FBackColor", False) = SetGrid.Cols(intCols).BackColor.ToArgb
                r("FForeColor", False) = SetGrid.Cols(intCols).ForeColor.ToArgb
                r("FFormat", False) = SetGrid.Cols(intCols).Format
                r("FFooter1", False) = SetGrid.Cols(intCols).Footer1
                r("FFooter2", False) = SetGrid.Cols(intCols).Footer2
                r("FWidth", False) = SetGrid.Cols(intCols).Width
                r = Nothing
                intRows = intCols
            End If
            ' Moving the row to index intCols makes the settings row order follow the SetGrid
            ' column order, so after this loop row i describes preview column i.
            grid.Rows(intRows).Move(intCols)

            ' Only Visible2 columns are offered in the extend-column list.
            If SetGrid.Cols(intCols).Visible2 Then
                cmbExtendCol.AddItem(SetGrid.Cols(intCols).Caption, SetGrid.Cols(intCols).FieldName)
            End If
        Next

        Dim intVisibleRows As Integer
        ' The loop's upper bound is fixed when the loop starts, so after deletions the trailing
        ' indexes run past the end; the inner check skips them. After a delete the index steps
        ' back, so the row that slid into this slot is checked as well.
        For intCols = 0 To grid.Rows.Count - 1
            If intCols < grid.Rows.Count Then
                If grid.Rows(intCols).Tag = "" Then
                    grid.Rows.Delete(intCols)
                    intCols = intCols - 1
                ElseIf grid.Rows(intCols).Visible = False Then
                    ' This counter tallies the rows whose Visible is False, and it bounds the
                    ' moves in the next loop.
                    intVisibleRows = intVisibleRows + 1
                End If
            End If
        Next


        intGridRows = 0
        ' Hidden rows are moved to the end, each together with the preview column at the same
        ' index so the two stay aligned. The index steps back to recheck the row that slid down.
        ' The move counter caps the work: once a hidden row sits last, moving it leaves it in
        ' place, and the step-back would revisit it endlessly. For example, five rows with rows 1
        ' and 3 hidden end in the order 0,2,4,3,1.
        For intRows = 0 To grid.Rows.Count - 1
            If intGridRows <= intVisibleRows Then
                If grid.Rows(intRows).Visible = False Then
                    grid.Rows(intRows).Move(grid.Rows.Count - 1)
                    PreviewGrid.Cols(intRows).Move(grid.Rows.Count - 1)
                    intRows = intRows - 1
                    intGridRows = intGridRows + 1
                End If
            End If
        Next

        Dim cs As C1.Win.C1FlexGrid.CellStyle
        For intCols = 0 To grid.Rows.Count - 1
            ' Each row gets named styles keyed by its index, which are reused on later loads; they
            ' color the swatch cells FBackColorShow and FForeColorShow.
            cs = grid.Styles("Col_" & intCols & "_BackColor")
            If cs Is Nothing Then
                cs = grid.Styles.Add("Col_" & intCols & "_BackColor")
            End If
            cs.BackColor = Color.FromArgb(grid.Item(intCols, "FBackColor", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            grid.Cell(intCols, "FBackColorShow").Style = cs
            PreviewGrid.Cols(intCols).BackColor = cs.BackColor

            cs = grid.Styles("Col_" & intCols & "_ForeColor")
            If cs Is Nothing Then
                cs = grid.Styles.Add("Col_" & intCols & "_ForeColor")
            End If
            ' The foreground color goes into the style's BackColor so the swatch cell shows it as
            ' a fill; the preview column then reads it back as its ForeColor.
            cs.BackColor = Color.FromArgb(grid.Item(intCols, "FForeColor", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            grid.Cell(intCols, "FForeColorShow").Style = cs
            ' A non-empty dynamic cell style expression is flagged with "*" in the
            ' FDynamicCellStyleSet cell.
            If grid.Item(intCols, "FDynamicCellStyleExpress", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "" Then
                grid.Item(intCols, "FDynamicCellStyleSet", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "*"
            End If

            PreviewGrid.Cols(intCols).ForeColor = cs.BackColor

            PreviewGrid.Cols(intCols).Caption = grid.Item(intCols, "FCaption", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            PreviewGrid.Cols(intCols).Width = grid.Item(intCols, "FWidth", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            ' A preview column is visible only when the column's Visible2 flag and the saved
            ' FVisible value are both True.
            PreviewGrid.Cols(intCols).Visible = PreviewGrid.Cols(intCols).Visible2 And grid.Item(intCols, "FVisible", EasyGrid.BufferNameEnum.PrimaryBuffer, True)

            ' When format or footer settings are not user-editable, the preview takes them from
            ' the SetGrid column at the same index instead of from the saved row.
            If AllowSetColFormat Then
                PreviewGrid.Cols(intCols).Format = grid.Item(intCols, "FFormat", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            Else
                PreviewGrid.Cols(intCols).Format = SetGrid.Cols(intCols).Format
            End If
            PreviewGrid.Cols(intCols).TextAlign = grid.Item(intCols, "FAlign", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            If AllowSetColFooter Then
                PreviewGrid.Cols(intCols).Footer1 = grid.Item(intCols, "FFooter1", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                PreviewGrid.Cols(intCols).Footer2 = grid.Item(intCols, "FFooter2", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            Else
                PreviewGrid.Cols(intCols).Footer1 = SetGrid.Cols(intCols).Footer1
                PreviewGrid.Cols(intCols).Footer2 = SetGrid.Cols(intCols).Footer2
            End If
        Next

        Dim dr As DataRow
        ' Scheme-wide settings come from one row matched on grid, scheme name, user ID and
        ' language, with single quotes doubled in each string value. When no row matches, the
        ' controls keep their current values.
        dr = m_Cnn.GetSingleRow("Select * from t_gridstyleproj Where FGridID='" & Replace(GridID, "'", "''") & _
                                "' And FProjName='" & Replace(Mid(cmbGridStyleProj.SelectedValue, 4), "'", "''") & "' And FUserID=" & _
                                IIf(Strings.Left(cmbGridStyleProj.SelectedValue, 2) = "共享", _
                                0, m_LoginUserID) & " And FLanguageName='" & Replace(LanguageName, "'", "''") & "'")
        If Not dr Is Nothing Then
            With PreviewGrid
                .FooterText = Trim(dr("FFooterText"))
                .RowNumberWidth = dr("FRowNumberWidth")
                .Cols.Frozen = dr("FFrozenCols")

                ' A stored color equal to its sentinel value counts as not customised. Without a
                ' skin it becomes a system known color; with a skin it takes the skin's GridStyle
                ' color. Any other stored value is used as an ARGB integer.
                If ModSkin.Skin Is Nothing Then
                    If dr("FAlternateBackColor") = -1 Then
                        .AlternateBackColor = Color.FromKnownColor(KnownColor.Window)
                    Else
                        .AlternateBackColor = Color.FromArgb(CInt(dr("FAlternateBackColor")))
                    End If
                    If dr("FAlternateForeColor") = -16777216 Then
                        .AlternateForeColor = Color.FromKnownColor(KnownColor.WindowText)
                    Else
                        .AlternateForeColor = Color.FromArgb(CInt(dr("FAlternateForeColor")))
                    End If
                    If dr("FFixedBackColor") = -2830136 Then
                        .FixedBackColor = Color.FromKnownColor(KnownColor.Control)
                    Else
                        .FixedBackColor = Color.FromArgb(CInt(dr("FFixedBackColor")))
                    End If
                    If dr("FFixedForeColor") = -16777216 Then
                        .FixedForeColor = Color.FromKnownColor(KnownColor.ControlText)
                    Else
                        .FixedForeColor = Color.FromArgb(CInt(dr("FFixedForeColor")))
                    End If
                    If dr("FFooterBackColor") = -1296 Then
                        .FooterBackColor = Color.FromKnownColor(KnownColor.FloralWhite)
                    Else
                        .FooterBackColor = Color.FromArgb(CInt(dr("FFooterBackColor")))
                    End If
                    If dr("FFooterForeColor") = -16777216 Then
                        .FooterForeColor = Color.FromKnownColor(KnownColor.WindowText)
                    Else
                        .FooterForeColor = Color.FromArgb(CInt(dr("FFooterForeColor")))
                    End If
                    If dr("FHighLightBackColor") = -5383962 Then
                        .HighlightBackColor = Color.FromKnownColor(KnownColor.LightBlue)
                    Else
                        .HighlightBackColor = Color.FromArgb(CInt(dr("FHighLightBackColor")))
                    End If
                    If dr("FHighLightForeColor") = -16777216 Then
                        .HighlightForeColor = Color.FromKnownColor(KnownColor.WindowText)
                    Else
                        .HighlightForeColor = Color.FromArgb(CInt(dr("FHighLightForeColor")))
                    End If
                    If dr("FEmptyAreaBackColor") = -1 Then
                        .FlexGrid.Styles.EmptyArea.BackColor = Color.FromKnownColor(KnownColor.Window)
                    Else
                        .FlexGrid.Styles.EmptyArea.BackColor = Color.FromArgb(CInt(dr("FEmptyAreaBackColor")))
                    End If
                Else
                    ' These are the same sentinels as in the branch above, with the defaults drawn
                    ' from the active skin.
                    If dr("FAlternateBackColor") = -1 Then
                        .AlternateBackColor = ModSkin.Skin.GridStyle.AlternateBackColor
                    Else
                        .AlternateBackColor = Color.FromArgb(CInt(dr("FAlternateBackColor")))
                    End If
                    If dr("FAlternateForeColor") = -16777216 Then
                        .AlternateForeColor = ModSkin.Skin.GridStyle.AlternateForeColor
                    Else
                        .AlternateForeColor = Color.FromArgb(CInt(dr("FAlternateForeColor")))
                    End If
                    If dr("FFixedBackColor") = -2830136 Then
                        .FixedBackColor = ModSkin.Skin.GridStyle.FixedBackColor
                    Else
                        .FixedBackColor = Color.FromArgb(CInt(dr("FFixedBackColor")))
                    End If
                    If dr("FFixedForeColor") = -16777216 Then
                        .FixedForeColor = ModSkin.Skin.GridStyle.FixedForeColor
                    Else
                        .FixedForeColor = Color.FromArgb(CInt(dr("FFixedForeColor")))
                    End If
                    If dr("FFooterBackColor") = -1296 Then
                        .FooterBackColor = ModSkin.Skin.GridStyle.FooterBackColor
                    Else
                        .FooterBackColor = Color.FromArgb(CInt(dr("FFooterBackColor")))
                    End If
                    If dr("FFooterForeColor") = -16777216 Then
                        .FooterForeColor = ModSkin.Skin.GridStyle.FooterForeColor
                    Else
                        .FooterForeColor = Color.FromArgb(CInt(dr("FFooterForeColor")))
                    End If
                    If dr("FHighLightBackColor") = -5383962 Then
                        .HighlightBackColor = ModSkin.Skin.GridStyle.HighlightBackColor
                    Else
                        .HighlightBackColor = Color.FromArgb(CInt(dr("FHighLightBackColor")))
                    End If
                    If dr("FHighLightForeColor") = -16777216 Then
                        .HighlightForeColor = ModSkin.Skin.GridStyle.HighlightForeColor
                    Else
                        .HighlightForeColor = Color.FromArgb(CInt(dr("FHighLightForeColor")))
                    End If
                    If dr("FEmptyAreaBackColor") = -1 Then
                        .Styles.EmptyArea.BackColor = ModSkin.Skin.GridStyle.EmptyAreaBackColor
                    Else
                        .Styles.EmptyArea.BackColor = Color.FromArgb(CInt(dr("FEmptyAreaBackColor")))
                    End If
                End If
                ' The font is stored as a FontConverter string, and the same font is used for the
                ' fixed rows and the footer.
                Dim f As New FontConverter
                .Font = f.ConvertFromString(dr("FFont"))
                f = Nothing
                .FixedFont = .Font
                .FooterFont = .Font

                Me.lblGridFont.Font = .Font

                Me.lblGridFont.Font = .Font

                ' FooterText holds both footer lines separated by "|"; parts 1 and 2 fill the two
                ' text boxes.
                txtFooter1Text.Text = GetSubString(.FooterText, "|", 1)
                txtFooter2Text.Text = GetSubString(.FooterText, "|", 2)

                ' The label swatches are read back from the grid after the assignments above, so
                ' they show the colors in effect, including skin defaults.
                lblAlternateBackColor.BackColor = .Styles.Alternate.BackColor
                lblAlternateForeColor.BackColor = .Styles.Alternate.ForeColor

                lblFixedBackColor.BackColor = .FixedBackColor
                lblFixedForeColor.BackColor = .FixedForeColor

                lblFooterBackColor.BackColor = .FooterBackColor
                lblFooterForeColor.BackColor = .FooterForeColor

                lblHighLightBackColor.BackColor = .HighlightBackColor
                lblHighLightForeColor.BackColor = .HighlightForeColor

                lblEmpyAreaBackColor.BackColor = .Styles.EmptyArea.BackColor

                chkHighLightTransparent.Checked = dr("FHighLightTransparent")
                chkAutoSizeRows.Checked = dr("FAutoSizeRows")
                numRowHeight.Value = dr("FRowHeight")
                numHeaderRowHeight.Value = dr("FHeaderRowHeight")
                ' Values 0 to 3 select the matching radio button; any other value leaves the radio
                ' buttons as they were.
                Select Case dr("FExtendCols")
                    Case 0
                        rdoExtendCol0.Checked = True
                    Case 1
                        rdoExtendCol1.Checked = True
                    Case 2
                        rdoExtendCol2.Checked = True
                    Case 3
                        rdoExtendCol3.Checked = True
                End Select
                cmbExtendCol.SelectedValue = dr("FExtendColName")

                ' Subtotal settings are loaded only when the preview's Tag is "Load" and SetGrid
                ' has a tree column.
                If .Tag = "Load" Then
                    If SetGrid.FlexGrid.Tree.Column >= 0 Then
                        Dim strSubtotalStyles As String
                        strSubtotalStyles = IIf(IsDBNull(dr("FSubtotalStyles")), "", dr("FSubtotalStyles"))
                        If strSubtotalStyles <> "" Then
                            Dim i As Integer
                            ' FSubtotalStyles holds six tab-separated style strings, which are
                            ' parsed into styles 11 to 16 of PreviewGridSubtotal. A DBNull value
                            ' is treated as empty and skips this step.
                            For i = 0 To 5
                                PreviewGridSubtotal.Styles(11 + i).ParseString(GetSubString(strSubtotalStyles, vbTab, i + 1))
                            Next
                        End If

                        ' A missing subtotal position defaults to 0.
                        Me.rdoSubtotalPosition.Value(True) = IIf(IsDBNull(dr("FSubtotalPosition")), 0, dr("FSubtotalPosition"))
                    End If
                End If

                Me.DynamicRowStyleExpress = EasyFC.IsNull(dr("FDynamicRowStyleExpress"), "", "", False)
                ' The button's base caption is kept in its Tag, and "(*)" is appended when a
                ' dynamic row style expression exists.
                Me.btnDynStyleMgr.Text = Me.btnDynStyleMgr.Tag & IIf(Me.DynamicRowStyleExpress <> "", "(*)", "")

            End With
        End If

        ' These lines replace the saved row number width and frozen column count read above, so
        ' the preview follows SetGrid for both.
        Me.PreviewGrid.RowNumberWidth = SetGrid.RowNumberWidth
        Me.PreviewGrid.Cols.Frozen = SetGrid.Cols.Frozen

        grid.Redraw = True
        PreviewGrid.Redraw = True

        ' With editable footers, footer visibility is decided by PreviewGridShowFooter; otherwise
        ' it is copied from SetGrid.
        If AllowSetColFooter Then
            PreviewGrid.ShowFooter = PreviewGridShowFooter()
        Else
            PreviewGrid.ShowFooter = SetGrid.ShowFooter
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the subtotal preview from scratch: the grid is cut to one row and existing
    ''' subtotals are cleared, so repeated calls do not stack totals.
    ''' </summary>
    Private Sub BuildTotals()
        Dim r, C As Integer
        Me.PreviewGridSubtotal.Rows.Count = 1
        Me.PreviewGridSubtotal.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)

        ' For each of six levels (0 to 5) and each column, a Sum subtotal is added that groups on
        ' and totals that same column, with a caption of 合计 followed by the {0} placeholder. Six
        ' is the same count as the subtotal styles parsed in ReadGridInfo.
        For r = 0 To 5
            For C = 0 To Me.PreviewGridSubtotal.Cols.Count - 1
                Me.PreviewGridSubtotal.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, r, C, C, "合计{0}")
            Next
        Next
    End Sub

#End Region


    ''' <summary>
    ''' Shift+F4 shows or hides the FFieldName column of the settings grid, so the raw field names
    ''' can be inspected.
    ''' </summary>
    Private Sub frmGridSet_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.Shift And e.KeyCode = Keys.F4 Then
            grid.Cols("FFieldName").Visible = Not grid.Cols("FFieldName").Visible
        End If
    End Sub
End Class
