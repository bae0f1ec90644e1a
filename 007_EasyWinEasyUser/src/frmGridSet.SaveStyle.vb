' Lets the user edit how a data grid's columns are shown and saves those settings as named display
' schemes. A settings grid (grid) holds one row per column of a live preview grid (PreviewGrid):
' row i describes preview column i, and the event handlers keep both in step as cells are edited,
' columns resized or dragged, and colors picked. SaveGridStyle writes the chosen scheme to the
' t_gridstyleproj table inside one transaction, reorders the target grid (SetGrid) to match the
' row order, and records the scheme name locally. Afterward the OK and Apply buttons reload the
' settings into SetGrid. PreviewGrid.Tag acts as a shared flag that mutes row-change handling
' while a scheme is loading.
Imports System.Windows.Forms
Imports Easy.Win.EasyGrid

Partial Friend Class frmGridSet
    Inherits System.Windows.Forms.Form

    ''' <summary>返回是否保存成功</summary>
    Private Function SaveGridStyle() As Boolean
        ' The scheme insert, the style update and the column reordering all run inside this
        ' transaction, so a failure in any of them rolls back the database writes.
        m_Cnn.BeginTrans()
        Try
            ' With no scheme selected, nothing is written to the database, and only the local
            ' setting is cleared.
            If cmbGridStyleProj.SelectedIndex >= 0 Then
                '如果当前选择的列显示方案是新方案,则在列方案表中插入一笔记录
                ProjName = cmbGridStyleProj.SelectedValue
                ' A name starting with "共享" is stored with FUserID 0, and any other name is stored
                ' under the logged-in user. The first three characters of ProjName are skipped to
                ' get the stored FProjName. Single quotes are doubled in every text value before
                ' it is concatenated into the SQL.
                If m_Cnn.GetSingleValue("Select count(*) from t_gridstyleproj Where FGridID='" & Replace(GridID, "'", "''") & "' And FProjName='" & Replace(Mid(ProjName, 4), "'", "''") & "' And FUserID=" & IIf(Microsoft.VisualBasic.Left(ProjName, 2) = "共享", 0, m_LoginUserID) & " And FLanguageName='" & Replace(LanguageName, "'", "''") & "'") = 0 Then
                    ' FIndex is one past the highest index among this grid's shared and own
                    ' schemes for the language. For example, existing indexes 1 and 2 give 3, and
                    ' with no rows isnull gives 0+1 = 1.
                    m_Cnn.Execute("Insert into t_gridstyleproj(FUserID,FGridID,FProjName,FLanguageName,FIndex)values(" & IIf(Microsoft.VisualBasic.Left(ProjName, 2) = "共享", 0, m_LoginUserID) & ",'" & Replace(GridID, "'", "''") & "','" & Replace(Mid(ProjName, 4), "'", "''") & "','" & Replace(LanguageName, "'", "''") & "'," & m_Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_gridstyleproj Where FGridID='" & Replace(GridID, "'", "''") & "' And (FUserID=0 Or FUserID=" & m_LoginUserID & ") And FLanguageName='" & Replace(LanguageName, "'", "''") & "'") & ")")
                End If

                '保存列显示方案
                UpdateGridStyle(Mid(ProjName, 4), IIf(Microsoft.VisualBasic.Left(ProjName, 2) = "共享", 0, m_LoginUserID))
                ' grid.Update runs after UpdateGridStyle, inside the same transaction, so its
                ' write is undone too if a later step fails.
                grid.Update()

                ' The key joins GridID, an optional language part and "-ProjName". For example,
                ' GridID "G1" with LanguageName "EN" gives "G1-EN-ProjName", and an empty language
                ' gives "G1-ProjName".
                SaveLocalValue(GridID & IIf(LanguageName <> "", "-" & LanguageName, "") & "-ProjName", ProjName)
            Else
                '将列显示方案设置为默认方案
                SaveLocalValue(GridID & IIf(LanguageName <> "", "-" & LanguageName, "") & "-ProjName", "")
            End If

            ' Any error during column reordering is swallowed here, so it never blocks the commit
            ' below.
            Try
                ' Columns are only reordered when SetGrid allows column dragging.
                If SetGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Columns Then
                    For i As Integer = 0 To grid.Rows.Count - 1
                        ' Each settings row's FFieldName names a SetGrid column, which is moved to
                        ' that row's index. Settings row 0 therefore becomes the first column, row
                        ' 1 the second, and so on.
                        SetGrid.Cols.Item(grid.Item(i, "FFieldName")).Move(i)
                    Next
                End If
            Catch ex As Exception
            End Try

            ' The commit comes before the menu reload, so the reload runs after the saved rows are
            ' committed.
            m_Cnn.CommitTrans()
            ReloadGridSettingMenu(SetGrid, GridID)
            Return True
        Catch ex As Exception
            ' After the rollback, the message shows the exception text, and the function falls
            ' through to return False.
            m_Cnn.RollbackTrans()
            MsgBox("保存方案错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function
    ''' <summary>
    ''' The form closes only when the save succeeds. On failure it stays open with the user's edits
    ''' intact.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If SaveGridStyle() Then
            ' The settings just saved are read back into SetGrid, and then its filter row is set
            ' up again.
            ReadGridSetting(SetGrid, GridID, False, AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, True, True)
            SetGrid.SetFilterRow()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' AllowSetCol is always True here, so each FVisible cell simply takes the Visible2 value of
    ''' the matching preview column.
    ''' </summary>
    Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
        Dim AllowSetCol As Boolean = True
        For i As Integer = 0 To grid.Rows.Count - 1
            grid.Item(i, "FVisible") = AllowSetCol And PreviewGrid.Cols.Item(i).Visible2
        Next
    End Sub
    Private Sub btnHideAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To grid.Rows.Count - 1
            grid.Item(i, "FVisible") = False
        Next
    End Sub
    ''' <summary>
    ''' The "Load" tag stops grid_AfterRowColChange from moving borders and the preview column while
    ''' ReadGridInfo refills the grids. The tag is cleared afterward so that normal handling
    ''' resumes.
    ''' </summary>
    Private Sub cmbGridStyleProj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGridStyleProj.SelectedIndexChanged
        PreviewGrid.Tag = "Load"
        ReadGridInfo()
        PreviewGrid.Tag = ""
    End Sub
    ''' <summary>
    ''' Apply does the same save and reload as OK but leaves the form open.
    ''' </summary>
    Private Sub btnApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApp.Click
        If SaveGridStyle() Then
            ReadGridSetting(SetGrid, GridID, False, AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, True, True)
            SetGrid.SetFilterRow()
        End If
    End Sub
    ''' <summary>
    ''' The edited settings row e.Row maps to preview column e.Row, so each change is mirrored there
    ''' right away.
    ''' </summary>
    Private Sub grid_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs) Handles grid.ItemChanged
        Select Case e.Col
            Case grid.Cols.IndexOf("FVisible", True)
                PreviewGrid.Cols.Item(e.Row).Visible = e.NewValue
            Case grid.Cols.IndexOf("FCaption", True)
                PreviewGrid.Cols.Item(e.Row).Caption = e.NewValue
            Case grid.Cols.IndexOf("FAlign", True)
                PreviewGrid.Cols.Item(e.Row).TextAlign = e.NewValue
            Case grid.Cols.IndexOf("FFooter1", True)
                PreviewGrid.Cols.Item(e.Row).Footer1 = Trim(e.NewValue)
                ' After either footer text changes, the preview footer visibility is worked out
                ' again from all columns.
                PreviewGrid.ShowFooter = PreviewGridShowFooter()
            Case grid.Cols.IndexOf("FFooter2", True)
                PreviewGrid.Cols.Item(e.Row).Footer2 = Trim(e.NewValue)
                PreviewGrid.ShowFooter = PreviewGridShowFooter()
            Case grid.Cols.IndexOf("FFormat", True)
                PreviewGrid.Cols.Item(e.Row).Format = Trim(e.NewValue)
            Case grid.Cols.IndexOf("FWordWrap", True)
                ' Word wrap is set on the underlying FlexGrid column e.Row + 1. For example,
                ' settings row 0 changes FlexGrid column 1.
                PreviewGrid.FlexGrid.Cols.Item(e.Row + 1).Style.WordWrap = e.NewValue
        End Select
    End Sub
    ''' <summary>
    ''' Returns True as soon as any preview column has a non-empty Footer1 or Footer2. If none do,
    ''' the loop ends and the Function returns its default, False.
    ''' </summary>
    Private Function PreviewGridShowFooter() As Boolean
        Dim i As Integer
        '当存在脚注行时返回True
        For i = 0 To PreviewGrid.Cols.Count - 1
            If PreviewGrid.Cols(i).Footer1 <> "" Or PreviewGrid.Cols(i).Footer2 <> "" Then Return True
        Next
    End Function
    Private Sub PreviewGrid_AfterResizeColumn(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs) Handles PreviewGrid.AfterResizeColumn
        ' The e.Col >= 0 check skips negative column indexes, so only a real column's width is
        ' copied into the FWidth cell of its settings row.
        If e.Col >= 0 Then
            grid.Item(e.Col, "FWidth") = PreviewGrid.Cols.Item(e.Col).Width
        End If
    End Sub
    Private Sub PreviewGrid_AfterDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles PreviewGrid.AfterDragColumn
        ' Moving the settings row to the drop position keeps row order the same as preview column
        ' order. SaveGridStyle later uses that row order to reorder SetGrid.
        grid.Rows.Item(e.Col).Move(e.Position)
    End Sub
    Private Sub txtFooter1Text_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFooter1Text.TextChanged
        ' Both footer lines are joined with "|". For example, "Total" and "Avg" give "Total|Avg".
        ' The same text is rebuilt when either box changes.
        PreviewGrid.FooterText = txtFooter1Text.Text & "|" & txtFooter2Text.Text
    End Sub
    Private Sub txtFooter2Text_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFooter2Text.TextChanged
        PreviewGrid.FooterText = txtFooter1Text.Text & "|" & txtFooter2Text.Text
    End Sub
    ''' <summary>
    ''' Each color label acts as a swatch. Its back color seeds the dialog and then shows the picked
    ''' color, which is also applied to the matching preview property.
    ''' </summary>
    Private Sub lblAlternateBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.AlternateBackColor = cd.Color
        End If
    End Sub
    Private Sub lblAlternateForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.AlternateForeColor = cd.Color
        End If
    End Sub
    Private Sub lblFixedBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.FixedBackColor = cd.Color
        End If
    End Sub
    Private Sub lblFixedForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.FixedForeColor = cd.Color
        End If
    End Sub
    Private Sub lblFooterBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.FooterBackColor = cd.Color
        End If
    End Sub
    Private Sub lblFooterForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.FooterForeColor = cd.Color
        End If
    End Sub
    Private Sub lblHighLightBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.HighlightBackColor = cd.Color
        End If
    End Sub
    Private Sub lblHighLightForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            PreviewGrid.HighlightForeColor = cd.Color
        End If
    End Sub
    Private Sub lblEmpyAreaBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        cd.Color = sender.BackColor
        If cd.ShowDialog Then
            sender.BackColor = cd.Color
            ' The empty-area color is set through the preview grid's EmptyArea style and not
            ' through a direct property.
            PreviewGrid.Styles.EmptyArea.BackColor = cd.Color
        End If
    End Sub
    ''' <summary>
    ''' With no skin loaded, a new EasyGrid instance supplies the default color. Otherwise the
    ''' skin's GridStyle does. Both the swatch label and the preview are reset.
    ''' </summary>
    Private Sub btnResetAlternateBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblAlternateBackColor.BackColor = CurrentGrid.AlternateBackColor
            PreviewGrid.AlternateBackColor = CurrentGrid.AlternateBackColor
            CurrentGrid = Nothing
        Else
            Me.lblAlternateBackColor.BackColor = ModSkin.Skin.GridStyle.AlternateBackColor
            PreviewGrid.AlternateBackColor = ModSkin.Skin.GridStyle.AlternateBackColor
        End If
    End Sub
    Private Sub btnResetAlternateForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblAlternateForeColor.BackColor = CurrentGrid.AlternateForeColor
            PreviewGrid.AlternateForeColor = CurrentGrid.AlternateForeColor
            CurrentGrid = Nothing
        Else
            Me.lblAlternateForeColor.BackColor = ModSkin.Skin.GridStyle.AlternateForeColor
            PreviewGrid.AlternateForeColor = ModSkin.Skin.GridStyle.AlternateForeColor
        End If
    End Sub
    Private Sub btnResetFixedBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFixedBackColor.Click
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblFixedBackColor.BackColor = CurrentGrid.FixedBackColor
            PreviewGrid.FixedBackColor = CurrentGrid.FixedBackColor
            CurrentGrid = Nothing
        Else
            Me.lblFixedBackColor.BackColor = ModSkin.Skin.GridStyle.FixedBackColor
            PreviewGrid.FixedBackColor = ModSkin.Skin.GridStyle.FixedBackColor
        End If
    End Sub
    Private Sub btnResetFixedForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFixedForeColor.Click
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblFixedForeColor.BackColor = CurrentGrid.FixedForeColor
            PreviewGrid.FixedForeColor = CurrentGrid.FixedForeColor
            CurrentGrid = Nothing
        Else
            Me.lblFixedForeColor.BackColor = ModSkin.Skin.GridStyle.FixedForeColor
            PreviewGrid.FixedForeColor = ModSkin.Skin.GridStyle.FixedForeColor
        End If
    End Sub
    Private Sub btnResetFooterBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFooterBackColor.Click
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblFooterBackColor.BackColor = CurrentGrid.FooterBackColor
            PreviewGrid.FooterBackColor = CurrentGrid.FooterBackColor
            CurrentGrid = Nothing
        Else
            Me.lblFooterBackColor.BackColor = ModSkin.Skin.GridStyle.FooterBackColor
            PreviewGrid.FooterBackColor = ModSkin.Skin.GridStyle.FooterBackColor
        End If
    End Sub
    Private Sub btnResetFooterForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFooterForeColor.Click
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblFooterForeColor.BackColor = CurrentGrid.FooterForeColor
            PreviewGrid.FooterForeColor = CurrentGrid.FooterForeColor
            CurrentGrid = Nothing
        Else
            Me.lblFooterForeColor.BackColor = ModSkin.Skin.GridStyle.FooterForeColor
            PreviewGrid.FooterForeColor = ModSkin.Skin.GridStyle.FooterForeColor
        End If
    End Sub
    Private Sub btnResetHighLightBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblHighLightBackColor.BackColor = CurrentGrid.HighlightBackColor
            PreviewGrid.HighlightBackColor = CurrentGrid.HighlightBackColor
            CurrentGrid = Nothing
        Else
            Me.lblHighLightBackColor.BackColor = ModSkin.Skin.GridStyle.HighlightBackColor
            PreviewGrid.HighlightBackColor = ModSkin.Skin.GridStyle.HighlightBackColor
        End If
    End Sub
    Private Sub btnResetHighLightForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            Me.lblHighLightForeColor.BackColor = CurrentGrid.HighlightForeColor
            PreviewGrid.HighlightForeColor = CurrentGrid.HighlightForeColor
            CurrentGrid = Nothing
        Else
            Me.lblHighLightForeColor.BackColor = ModSkin.Skin.GridStyle.HighlightForeColor
            PreviewGrid.HighlightForeColor = ModSkin.Skin.GridStyle.HighlightForeColor
        End If
    End Sub
    Private Sub btnResetEmpyAreaBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ModSkin.Skin Is Nothing Then
            Dim CurrentGrid As New EasyGrid
            ' The default empty-area color is read from the new grid's EmptyArea style.
            Me.lblEmpyAreaBackColor.BackColor = CurrentGrid.Styles.EmptyArea.BackColor
            PreviewGrid.Styles.EmptyArea.BackColor = CurrentGrid.Styles.EmptyArea.BackColor
            CurrentGrid = Nothing
        Else
            Me.lblEmpyAreaBackColor.BackColor = ModSkin.Skin.GridStyle.EmptyAreaBackColor
            PreviewGrid.Styles.EmptyArea.BackColor = ModSkin.Skin.GridStyle.EmptyAreaBackColor
        End If
    End Sub
    Private Sub grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.DoubleClick
        ' The action depends on the name of the current column of the settings grid. Double-clicks
        ' on any other column do nothing.
        Select Case grid.Cols.Item(grid.Col).Name
            Case "FBackColorShow"
                Dim cd As New ColorDialog
                ' Each settings row has a named style "Col_<row>_BackColor" whose back color is
                ' used as the swatch for that preview column.
                cd.Color = grid.Styles.Item("Col_" & grid.Row & "_BackColor").BackColor
                If cd.ShowDialog Then
                    grid.Styles.Item("Col_" & grid.Row & "_BackColor").BackColor = cd.Color
                    ' The color is stored as its ARGB integer in FBackColor, while the preview
                    ' column gets the Color itself.
                    grid.Item(grid.Row, "FBackColor") = cd.Color.ToArgb
                    PreviewGrid.Cols.Item(grid.Row).BackColor = cd.Color
                End If
                cd = Nothing
            Case "FForeColorShow"
                Dim cd As New ColorDialog
                ' The fore color is also shown through the style's BackColor, so the swatch
                ' displays the chosen text color.
                cd.Color = grid.Styles.Item("Col_" & grid.Row & "_ForeColor").BackColor
                If cd.ShowDialog Then
                    grid.Styles.Item("Col_" & grid.Row & "_ForeColor").BackColor = cd.Color
                    grid.Item(grid.Row, "FForeColor") = cd.Color.ToArgb
                    PreviewGrid.Cols.Item(grid.Row).ForeColor = cd.Color
                End If
                cd = Nothing
            Case "FDynamicCellStyleSet"
                Dim frm As New frmGridDynStyleMgr
                ' The dynamic style dialog is given the type "单元格" and the row's current
                ' expression. The expression is written back only when the dialog returns OK.
                frm.Type = "单元格"
                frm.DynamicStyleExpress = grid.Item(grid.Row, "FDynamicCellStyleExpress")
                If frm.ShowDialog = DialogResult.OK Then
                    grid.Item(grid.Row, "FDynamicCellStyleExpress") = frm.DynamicStyleExpress
                    ' The visible cell shows "*" when an expression exists and is blank otherwise,
                    ' while the expression itself stays in FDynamicCellStyleExpress.
                    grid.Item(grid.Row, grid.Col) = IIf(frm.DynamicStyleExpress <> "", "*", "")
                End If
                frm.Dispose()
                frm = Nothing
        End Select
    End Sub
    Private Sub grid_CellButtonClick(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs) Handles grid.CellButtonClick
        ' Reuses the double-click logic, which reads grid.Row and grid.Col and never uses its
        ' event argument, so Nothing is passed.
        grid_DoubleClick(sender, Nothing)
    End Sub
    Private Sub grid_AfterRowColChange(ByVal sender As Object, ByVal e As EasyGrid.AfterRowColChangeEventArgs) Handles grid.AfterRowColChange
        ' Skipped while the Tag holds "Load", so that refilling the grid doesn't move the border
        ' or the preview selection.
        If PreviewGrid.Tag = "" Then
            If e.OldRow >= 0 Then
                ' Only the border element is cleared from the old row's style, so its other style
                ' settings stay.
                grid.Rows.Item(e.OldRow).Style.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Border)
            End If
            If e.NewRow >= 0 Then
                grid.Rows.Item(e.NewRow).Style.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Double
                grid.Rows.Item(e.NewRow).Style.Border.Color = Drawing.Color.Blue
            End If
            If e.NewRow <> e.OldRow Then
                ' The selected settings row index is used directly as the preview column index,
                ' which follows the row-to-column mapping.
                PreviewGrid.Col = e.NewRow
            End If
        End If
    End Sub
End Class
