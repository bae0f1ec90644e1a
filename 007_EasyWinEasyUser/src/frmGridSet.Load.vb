' Gives the grid settings dialog a way to load, list, save, delete and write back named style
' schemes for one grid, kept per grid, user and language in t_gridstyleproj and
' t_gridstyleproj_col. On load the dialog copies the live grid's (SetGrid) settings into
' PreviewGrid and the option controls, then fills the scheme list through LoadGridStyleProj.
' Scheme combo values always carry a three-character prefix, 共享- for shared rows (FUserID 0) or
' 私有- for the login user's private rows, and the delete and save handlers parse that prefix back
' out. UpdateGridStyle later writes PreviewGrid's state into the matching row, storing colours
' through the SkinColor helpers.
Imports Easy.Win.EasyFC
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win
Partial Friend Class frmGridSet
    Inherits System.Windows.Forms.Form

    Private Sub frmGridSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Localisation runs first, so the caption copied into Tag on the next line is the
        ' translated one.
        SetFormLanguage("User.frmGridSet", LanguageName, Me)
        btnDynStyleMgr.Tag = btnDynStyleMgr.Text

        SetSkin(Me, ModSkin.Skin)
        ' Points the settings grid at the shared connection and then limits which columns and
        ' buttons show or can be edited, according to the Allow* flags.
        grid.Connection = m_Cnn
        grid.Cols("FLanguageName").DefaultValue = LanguageName
        grid.Cols("FFooter1").Visible = AllowSetColFooter
        grid.Cols("FFooter2").Visible = AllowSetColFooter
        grid.Cols("FCaption").AllowEditing = AllowSetColCaption
        grid.Cols("FVisible").Visible = AllowSetColVisible
        btnShowAll.Visible = AllowSetColVisible
        btnHideAll.Visible = AllowSetColVisible
        btnRemoveCol.Visible = AllowSetColVisible
        grid.Cols("FFormat").Visible = AllowSetColFormat
        grid.Cols("FBackColorShow").Visible = AllowSetColumnColor
        grid.Cols("FForeColorShow").Visible = AllowSetColumnColor

        ' Unless the live grid allows column dragging, dragging is turned off on both the settings
        ' grid and the preview.
        If SetGrid.AllowDragging <> AllowDraggingEnum.Columns Then
            grid.AllowDragging = AllowDraggingEnum.None
            PreviewGrid.AllowDragging = AllowDraggingEnum.None
        End If
        rdoSubtotalPosition.Value(False) = SetGrid.FlexGrid.SubtotalPosition
        ' The subtotal group is shown only when the live grid has a tree column (Tree.Column >=
        ' 0). Styles 11 to 16, six in all, are copied into the subtotal preview by turning each
        ' into a string and parsing it back, so the preview gets its own style objects.
        If SetGrid.FlexGrid.Tree.Column >= 0 Then
            grpSubTotal.Visible = True
            PreviewGridSubtotal.SubtotalPosition = SetGrid.FlexGrid.SubtotalPosition
            For i As Integer = 0 To 5
                PreviewGridSubtotal.Styles(11 + i).ParseString(SetGrid.FlexGrid.Styles(11 + i).BuildString)
            Next
            BuildTotals()
            BuildTotals()
        End If
        PreviewGrid.AllowResizing = SetGrid.AllowResizing
        LoadGridStyleProj()

        PreviewGrid.ShowRowNumber = SetGrid.ShowRowNumber
        PreviewGrid.RowNumberCaption = SetGrid.RowNumberCaption
        ' With no scheme name or no saved schemes, a shared default entry is added and selected,
        ' and every preview setting and colour label is taken directly from the live grid.
        ' Otherwise the named scheme is only selected.
        If ProjName = "" Or cmbGridStyleProj.Items.Count = 0 Then
            ProjName = GetLanguageText("User.FrmGridSet.String3", "默认方案")
            cmbGridStyleProj.AddItem(strPublic & "-" & ProjName, "共享-" & ProjName)
            ProjName = "共享-" & ProjName
            cmbGridStyleProj.SelectedValue = ProjName
            PreviewGrid.RowNumberWidth = SetGrid.RowNumberWidth
            PreviewGrid.Cols.Frozen = SetGrid.Cols.Frozen
            PreviewGrid.AlternateBackColor = SetGrid.AlternateBackColor
            PreviewGrid.AlternateForeColor = SetGrid.AlternateForeColor
            PreviewGrid.FixedBackColor = SetGrid.FixedBackColor
            PreviewGrid.FixedForeColor = SetGrid.FixedForeColor
            PreviewGrid.FooterBackColor = SetGrid.FooterBackColor
            PreviewGrid.FooterForeColor = SetGrid.FooterForeColor
            PreviewGrid.HighlightBackColor = SetGrid.HighlightBackColor
            PreviewGrid.HighlightForeColor = SetGrid.HighlightForeColor
            PreviewGrid.Styles.EmptyArea.BackColor = SetGrid.Styles.EmptyArea.BackColor
            ' FooterText holds both footer lines split by "|". For example "Total|Avg" fills the
            ' first box with "Total" and the second with "Avg".
            txtFooter1Text.Text = GetSubString(SetGrid.FooterText, "|", 1)
            txtFooter2Text.Text = GetSubString(SetGrid.FooterText, "|", 2)
            lblAlternateBackColor.BackColor = SetGrid.Styles.Alternate.BackColor
            lblAlternateForeColor.BackColor = SetGrid.Styles.Alternate.ForeColor
            lblFixedBackColor.BackColor = SetGrid.FixedBackColor
            lblFixedForeColor.BackColor = SetGrid.FixedForeColor
            lblFooterBackColor.BackColor = SetGrid.FooterBackColor
            lblFooterForeColor.BackColor = SetGrid.FooterForeColor
            lblHighLightBackColor.BackColor = SetGrid.HighlightBackColor
            lblHighLightForeColor.BackColor = SetGrid.HighlightForeColor
            chkHighLightTransparent.Checked = IIf(SetGrid.HighLight = EasyGrid.HighLightEnum.Transparent, True, False)
            lblEmpyAreaBackColor.BackColor = SetGrid.Styles.EmptyArea.BackColor
            PreviewGrid.Font = SetGrid.Font
            PreviewGrid.FixedFont = SetGrid.Font
            PreviewGrid.FooterFont = SetGrid.Font
            lblGridFont.Font = SetGrid.Font
            ' A Rows.MinSize of 0 means row height is not fixed, so the checkbox shows the
            ' auto-size setting. A non-zero MinSize is shown as the row height, and the auto-size
            ' checkbox is hidden.
            If SetGrid.FlexGrid.Rows.MinSize = 0 Then
                chkAutoSizeRows.Checked = SetGrid.AutoSizeRowsHeight
            Else
                numRowHeight.Value = SetGrid.FlexGrid.Rows.MinSize
                chkAutoSizeRows.Visible = False
            End If
            ' Precedence is last column, then ExtendCols, then a named column. If none applies, no
            ' option is set here.
            If SetGrid.ExtendLastCol Then
                rdoExtendCol1.Checked = True
            ElseIf SetGrid.ExtendCols(False) Then
                rdoExtendCol2.Checked = True
            ElseIf SetGrid.ExtendColName(False) <> "" Then
                cmbExtendCol.SelectedValue = SetGrid.ExtendColName(False)
            End If

        Else
            cmbGridStyleProj.SelectedValue = ProjName
            ' With automatic private schemes on, a non-Admin user still on the shared default is
            ' moved to their own scheme for this grid and language. If no such row exists, a
            ' private default entry is added and selected.
            If GridSetAutoPrivate Then
                If m_LoginUserName <> "Admin" AndAlso ProjName = "共享-默认方案" Then
                    ProjName = m_Cnn.GetSingleValue("Select FProjName from t_gridstyleproj Where FGridID='" & _
                                                    GridID & "' And FUserID=" & m_LoginUserID & _
                                                    " And FLanguageName='" & LanguageName & "'")
                    If ProjName = "" Then
                        ProjName = GetLanguageText("User.FrmGridSet.String3", "默认方案")
                        cmbGridStyleProj.AddItem(strPrivate & "-" & ProjName, "私有-" & ProjName)
                        ProjName = "私有-" & ProjName
                        cmbGridStyleProj.SelectedValue = ProjName
                    Else
                        ' The value read from the database has no prefix, so it is prefixed here
                        ' to match the combo's values.
                        ProjName = "私有-" & ProjName
                    End If
                End If
            End If

        End If
        ' The preview always shows two data rows, whatever happened above.
        PreviewGrid.Rows.Count = 2
    End Sub

    ''' <summary>
    ''' Rebuilds the scheme combo from t_gridstyleproj for this grid and language. It lists the
    ''' shared rows (FUserID 0) and the login user's rows, sorted by FUserID and then FIndex, so
    ''' shared rows come before private rows with a larger ID.
    ''' </summary>
    Private Sub LoadGridStyleProj()
        cmbGridStyleProj.Clear()
        Dim d As DataRow
        Dim dtProj As DataTable = m_Cnn.GetDataTable("Select FUserID,FProjName from t_gridstyleproj Where FGridID='" & _
                                                    GridID & "' And (FUserID=0 Or FUserID=" & m_LoginUserID & ")" & _
                                                    " And FLanguageName='" & LanguageName & "' Order by FUserID,FIndex")
        For Each d In dtProj.Rows
            ' The display text uses the localized strPublic or strPrivate word, but the value
            ' always uses the fixed prefixes that the delete and save handlers test.
            cmbGridStyleProj.AddItem(IIf(d("FUserID") = 0, strPublic, strPrivate) & "-" & d("FProjName"), IIf(d("FUserID") = 0, "共享-", "私有-") & d("FProjName"))
        Next
        dtProj.Dispose()

        dtProj = Nothing
    End Sub

    Private Sub btnSaveAsStyle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSaveAsStyle.Click
        Dim f As New frmGridStyleProjNew
        f.pForm = Me
        ' After OK the list is reloaded so the new row appears. The new scheme is then selected by
        ' rebuilding its value: 私有- when RadioButton1 is checked, otherwise 共享-, plus the trimmed
        ' name.
        If f.ShowDialog = DialogResult.OK Then
            LoadGridStyleProj()
            cmbGridStyleProj.SelectedValue = IIf(f.RadioButton1.Checked, "私有-", "共享-") & Trim(f.txtProjName.Text)
            ModSkin.ReloadGridSettingMenu(SetGrid, GridID)
        End If
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub btnDeleteStyle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDeleteStyle.Click
        ' Nothing happens when no scheme is selected.
        If cmbGridStyleProj.SelectedIndex = -1 Then Exit Sub
        If MsgBox(GetLanguageText("User.FrmGridSet.Prompt1", "确定删除") & cmbGridStyleProj.Text & GetLanguageText("User.FrmGridSet.Prompt2", "方案") & "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then

            Try
                m_Cnn.BeginTrans()
                ' Mid(…, 4) drops the three-character prefix and Left(…, 2) decides the owner. For
                ' example "私有-A" deletes name "A" for m_LoginUserID, while "共享-A" deletes it for
                ' FUserID 0. Column rows are deleted before the scheme row, inside one
                ' transaction.
                Dim strSql As String = "Delete from t_gridstyleproj_col Where FGridID='" & GridID & "' And FProjName='" & _
                SQLEncode(Mid(cmbGridStyleProj.SelectedValue, 4)) & "' And FUserID=" & _
                IIf(Strings.Left(cmbGridStyleProj.SelectedValue, 2) = "共享", 0, m_LoginUserID) & _
                " And FLanguageName='" & LanguageName & "'"
                m_Cnn.Execute(strSql)

                strSql = "Delete from t_gridstyleproj Where FGridID='" & GridID & "' And FProjName='" & _
                SQLEncode(Mid(cmbGridStyleProj.SelectedValue, 4)) & "' And FUserID=" & _
                IIf(Strings.Left(cmbGridStyleProj.SelectedValue, 2) = "共享", 0, m_LoginUserID) & _
                " And FLanguageName='" & LanguageName & "'"
                m_Cnn.Execute(strSql)

                ' The combo is updated before the commit. After removing the item, the first
                ' remaining scheme, if any, becomes selected.
                cmbGridStyleProj.RemoveItem(cmbGridStyleProj.SelectedIndex)
                If cmbGridStyleProj.Items.Count > 0 Then cmbGridStyleProj.SelectedIndex = 0
                m_Cnn.CommitTrans()
            Catch ex As Exception
                ' On failure the transaction is rolled back and the handler exits, so the locally
                ' saved scheme name and the menu stay as they were.
                m_Cnn.RollbackTrans()
                MsgBox("删除方案出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                Exit Sub
            End Try

            If cmbGridStyleProj.SelectedIndex >= 0 Then
                ' The local key is the GridID, an optional "-Language" part, and "-ProjName". For
                ' example, GridID "G1" with language "EN" gives "G1-EN-ProjName", and an empty
                ' language gives "G1-ProjName". When the list is now empty, an empty string is
                ' stored.
                ModDB.SaveLocalValue(GridID & IIf(LanguageName <> "", "-" & LanguageName, "") & "-ProjName", cmbGridStyleProj.SelectedValue)
            Else
                ModDB.SaveLocalValue(GridID & IIf(LanguageName <> "", "-" & LanguageName, "") & "-ProjName", "")
            End If
            ModSkin.ReloadGridSettingMenu(SetGrid, GridID)
        End If
    End Sub

    ''' <summary>
    ''' Writes PreviewGrid's settings and the dialog options into the one t_gridstyleproj row that
    ''' matches this grid, language, UserID (0 for shared) and ProjName. ProjName is compared to
    ''' FProjName as given, so it must be passed without the 共享- or 私有- prefix.
    ''' </summary>
    Friend Sub UpdateGridStyle(ByVal ProjName As String, ByVal UserID As Integer)
        Dim fc As FontConverter = New FontConverter

        ' Colours are stored as ARGB integers after SkinColor. The font is stored as
        ' FontConverter's string form. FExtendCols is 0, 1 or 2 for the matching radio button and
        ' 3 when none of those is checked.
        Dim s As String = "Update t_gridstyleproj set FRowNumberWidth=" & PreviewGrid.RowNumberWidth & _
                                                        ",FFooterText='" & SQLEncode(PreviewGrid.FooterText) & "'," & _
                                                        "FAlternateBackColor=" & GetAlternateBackColor(PreviewGrid).ToArgb & _
                                                        ",FAlternateForeColor=" & GetAlternateForeColor(PreviewGrid).ToArgb & _
                                                        ",FFixedBackColor=" & GetFixedBackColor(PreviewGrid).ToArgb & "," & _
                                                        "FFixedForeColor=" & GetFixedForeColor(PreviewGrid).ToArgb & _
                                                        ",FFooterBackColor=" & GetFooterBackColor(PreviewGrid).ToArgb & "," & _
                                                        "FFooterForeColor=" & GetFooterForeColor(PreviewGrid).ToArgb & _
                                                        ",FHighLightBackColor=" & GetHighlightBackColor(PreviewGrid).ToArgb & _
                                                        ",FHighLightForeColor=" & GetHighlightForeColor(PreviewGrid).ToArgb & "," & _
                                                        "FEmptyAreaBackColor=" & GetEmptyAreaBackColor(PreviewGrid).ToArgb & _
                                                        ",FHighLightTransparent=" & IIf(chkHighLightTransparent.Checked, 1, 0) & "," & _
                                                        "FFrozenCols=" & PreviewGrid.Cols.Frozen & _
                                                        ",FFont='" & fc.ConvertToString(PreviewGrid.Font) & "',FAutoSizeRows=" & IIf(chkAutoSizeRows.Checked, 1, 0) & "," & _
                                                        "FRowHeight=" & numRowHeight.Value & ",FHeaderRowHeight=" & numHeaderRowHeight.Value & "," & _
                                                        "FSubtotalPosition=" & rdoSubtotalPosition.Value(True) & _
                                                        ",FSubtotalStyles='" & ModSkin.GetSubtotalsStyle(SetGrid, PreviewGridSubtotal) & "'," & _
                                                        "FDynamicRowStyleExpress='" & SQLEncode(DynamicRowStyleExpress) & "'," & _
                                                        "FExtendCols=" & IIf(rdoExtendCol0.Checked, 0, IIf(rdoExtendCol1.Checked, 1, IIf(rdoExtendCol2.Checked, 2, 3))) & _
                                                         ",FExtendColName='" & cmbExtendCol.SelectedValue & "'" & _
                                                        " Where FGridID='" & GridID & "' And FProjName='" & _
                                                        SQLEncode(ProjName) & "' And FUserID=" & UserID & _
                                                        " And FLanguageName='" & LanguageName & "'"
        fc = Nothing
        m_Cnn.Execute(s)
    End Sub

    ''' <summary>
    ''' The colours saved with a scheme: one equal to the current skin's is saved as the value that, read back, means
    ''' "the skin's colour" (the defaults frmGridSet.ReadGridInfo's reading compares with).
    ''' </summary>
    Private Function SkinColor(ByVal Value As Color, ByVal SkinValue As Color, ByVal DefaultArgb As Integer) As Color
        ' Colours are compared as ARGB values. For example, a preview colour equal to the skin's
        ' colour is stored as the DefaultArgb value, and any other colour is stored unchanged.
        If Value.ToArgb = SkinValue.ToArgb Then Return Color.FromArgb(DefaultArgb)
        Return Value
    End Function
    Private Function GetAlternateBackColor(ByVal Grid As EasyGrid) As Color
        ' Each getter below pairs one PreviewGrid colour with the skin's matching GridStyle colour
        ' and its own default ARGB value.
        Return SkinColor(Grid.AlternateBackColor, ModSkin.Skin.GridStyle.AlternateBackColor, -1)
    End Function
    Private Function GetAlternateForeColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.AlternateForeColor, ModSkin.Skin.GridStyle.AlternateForeColor, -16777216)
    End Function
    Private Function GetFixedBackColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.FixedBackColor, ModSkin.Skin.GridStyle.FixedBackColor, -2830136)
    End Function
    Private Function GetFixedForeColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.FixedForeColor, ModSkin.Skin.GridStyle.FixedForeColor, -16777216)
    End Function
    Private Function GetFooterBackColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.FooterBackColor, ModSkin.Skin.GridStyle.FooterBackColor, -1296)
    End Function
    Private Function GetFooterForeColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.FooterForeColor, ModSkin.Skin.GridStyle.FooterForeColor, -16777216)
    End Function
    Private Function GetHighlightBackColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.HighlightBackColor, ModSkin.Skin.GridStyle.HighlightBackColor, -5383962)
    End Function
    Private Function GetHighlightForeColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.HighlightForeColor, ModSkin.Skin.GridStyle.HighlightForeColor, -16777216)
    End Function
    Private Function GetEmptyAreaBackColor(ByVal Grid As EasyGrid) As Color
        Return SkinColor(Grid.Styles.EmptyArea.BackColor, ModSkin.Skin.GridStyle.EmptyAreaBackColor, -1)
    End Function

End Class
