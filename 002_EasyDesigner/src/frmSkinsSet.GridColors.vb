Imports system.Data.SqlClient
Imports Easy.Win.EasyBase
Imports Easy.Win
Partial Public Class frmSkinsSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the whole theme of the selected project in one transaction and returns True on
    ''' success; on any error it rolls back, shows the message and returns the Boolean default,
    ''' False.
    ''' </summary>
    Private Function SaveSkin() As Boolean
        '出错则回滚
        Cnn.BeginTrans()
        ' Every statement sits inside the Try, so a failure in any one of them rolls back all of
        ' them.
        Try
            ' Making this project the default first clears the flag on every project, and the
            ' update below sets it on this one alone, so at most one default remains; unchecked,
            ' only this project loses the flag.
            If chkProjIsDefault.Checked Then
                Cnn.Execute("Update t_skinproj set FIsDefault=0")
            End If
            ' IIf turns each check box into 1 or 0, and the name passes through SQLEncode before
            ' it is embedded; if no t_skinproj row has this name, nothing changes and no error is
            ' raised.
            Cnn.Execute("Update t_skinproj set FIsDefault=" & IIf(chkProjIsDefault.Checked, 1, 0) & ",FVisible=" & IIf(chkProjVisible.Checked, 1, 0) & " Where FProjName='" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "'")
            ' The detail rows are deleted and inserted again, so each save fully replaces the
            ' project's theme rather than merging with older rows.
            Cnn.Execute("Delete from t_skindetail Where FProjName='" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "'")
            '主窗口
            Dim SaveSql As String = "Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1,FIntValue2,FIntValue3,FImageValue1,FImageValue2,FImageValue3)Values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','主窗口','MainForm'," & C1CommandHolder1.LookAndFeel & "," & C1MainMenu1.BackColor.ToArgb & "," & MainMenu1.BackColor.ToArgb & ",@image1,@image2,@image3)"
            ' Each image is written into memory as a BMP and its bytes become an Image parameter.
            Dim ms1 As New System.IO.MemoryStream
            ' With no image the stream stays empty, so the parameter gets a zero-length array
            ' rather than NULL.
            If MainFormTopImage.BackgroundImage IsNot Nothing Then MainFormTopImage.BackgroundImage.Save(ms1, System.Drawing.Imaging.ImageFormat.Bmp)
            ' For an empty stream the upper bound is -1, which VB accepts as an empty array;
            ' ToArray then supplies the actual bytes.
            Dim bz1(ms1.Length - 1) As Byte
            bz1 = ms1.ToArray
            ' The parameters go onto Cnn.Command, the shared command that Execute runs, and their
            ' names must match @image1, @image2 and @image3 in SaveSql.
            Dim CmdValue1 = Cnn.NewParameter("@image1", SqlDbType.Image)
            CmdValue1.Value = bz1
            Cnn.Command.Parameters.Add(CmdValue1)
            Dim ms2 As New System.IO.MemoryStream
            If MainMenu1.LeftMenuButtonImage IsNot Nothing Then MainMenu1.LeftMenuButtonImage.Save(ms2, System.Drawing.Imaging.ImageFormat.Bmp)
            Dim bz2(ms2.Length - 1) As Byte
            bz2 = ms2.ToArray
            Dim CmdValue2 = Cnn.NewParameter("@image2", SqlDbType.Image)
            CmdValue2.Value = bz2
            Cnn.Command.Parameters.Add(CmdValue2)
            Dim ms3 As New System.IO.MemoryStream
            If MainMenu1.LeftBarImage IsNot Nothing Then MainMenu1.LeftBarImage.Save(ms3, System.Drawing.Imaging.ImageFormat.Bmp)
            Dim bz3(ms3.Length - 1) As Byte
            bz3 = ms3.ToArray
            Dim CmdValue3 = Cnn.NewParameter("@image3", SqlDbType.Image)
            CmdValue3.Value = bz3
            Cnn.Command.Parameters.Add(CmdValue3)
            ' This runs the main-window insert with the three image parameters now attached to the
            ' shared command.
            Cnn.Execute(SaveSql)
            ' Clearing is required because the login insert adds another parameter named @image1;
            ' a leftover one would clash with it.
            Cnn.Command.Parameters.Clear()
            ms1 = Nothing
            bz1 = Nothing
            CmdValue1 = Nothing
            ms2 = Nothing
            bz2 = Nothing
            CmdValue2 = Nothing
            ms3 = Nothing
            bz3 = Nothing
            CmdValue3 = Nothing
            '表格
            SaveSql = "Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1,FIntValue2,FIntValue3,FIntValue4,FIntValue5,FIntValue6,FIntValue7,FIntValue8,FIntValue9)Values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','表格','Grid'," & PreviewGrid.FixedBackColor.ToArgb & "," & PreviewGrid.FixedForeColor.ToArgb & "," & PreviewGrid.FooterBackColor.ToArgb & "," & PreviewGrid.FooterForeColor.ToArgb & "," & PreviewGrid.HighlightBackColor.ToArgb & "," & PreviewGrid.Styles.EmptyArea.BackColor.ToArgb & "," & PreviewGrid.Styles.Alternate.BackColor.ToArgb & "," & PreviewGrid.HighlightForeColor.ToArgb & "," & PreviewGrid.Styles.Alternate.ForeColor.ToArgb & ")"
            ' This insert has no parameters, which is possible because the collection was cleared
            ' after the last image insert.
            Cnn.Execute(SaveSql)
            '其它
            SaveSql = "Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1)Values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','其它','Form'," & lblFormBackColor.BackColor.ToArgb & ")"
            ' The form background colour is saved as a single ARGB value under the 其它 topic.
            Cnn.Execute(SaveSql)
            '按钮
            SaveSql = "Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1,FIntValue2,FIntValue3,FIntValue4)Values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','其它','Button'," & btnButtonStyleSample.FlatStyle & "," & btnButtonStyleSample.FlatAppearance.BorderColor.ToArgb & "," & btnButtonStyleSample.FlatAppearance.MouseDownBackColor.ToArgb & "," & btnButtonStyleSample.FlatAppearance.MouseOverBackColor.ToArgb & ")"
            ' Joining the FlatStyle into the SQL writes its numeric value (Popup gives 1), the
            ' same number as the combo index the Appearance handler casts to that enum.
            Cnn.Execute(SaveSql)
            'TabControl
            SaveSql = "Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1,FIntValue2,FIntValue3)Values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','其它','TabControl'," & C1DockingTabSample.TabStyle & "," & IIf(chkTabHotTrack.Checked, 1, 0) & "," & IIf(chkSelectedTabBold.Checked, 1, 0) & ")"
            ' The tab style is stored as its enum number, and the two check boxes as 1 or 0.
            Cnn.Execute(SaveSql)
            'ControlStyle
            SaveSql = "Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1,FIntValue2)Values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','其它','ControlStyle'," & cmbBorderStyle.SelectedIndex & "," & lblEditorFocusBackColor.BackColor.ToArgb & ")"
            ' SelectedIndex is stored as-is, so a combo with no selection writes -1.
            Cnn.Execute(SaveSql)
            '登录窗口
            SaveSql = "Insert Into t_skindetail(FProjName,FTopic,FKey,FIntValue1,FIntValue2,FIntValue3,FImageValue1)Values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','登录', 'LoginForm'," & IIf(chkCancelLogoImage.Checked, 1, 0) & "," & lblProgramName.ForeColor.ToArgb & "," & lblProgramName.Left & ",@image1)"

            ' The login image can reuse the name @image1 because the earlier @image1 was cleared
            ' from the shared command after the main-window insert.
            Dim ms1_1 As New System.IO.MemoryStream
            If pnlLoginForm.BackgroundImage IsNot Nothing Then pnlLoginForm.BackgroundImage.Save(ms1_1, System.Drawing.Imaging.ImageFormat.Bmp)
            Dim bz1_1(ms1_1.Length - 1) As Byte
            bz1_1 = ms1_1.ToArray
            Dim CmdValue1_1 = Cnn.NewParameter("@image1", SqlDbType.Image)
            CmdValue1_1.Value = bz1_1
            Cnn.Command.Parameters.Add(CmdValue1_1)
            Cnn.Execute(SaveSql)
            ' Clearing again means no parameter remains on the shared command once the save is
            ' done.
            Cnn.Command.Parameters.Clear()
            ms1_1 = Nothing
            bz1_1 = Nothing
            CmdValue1_1 = Nothing
            'irisskin
            Cnn.Execute("Insert Into t_skindetail(FProjName,FTopic,FKey)values('" & Win.EasyFC.SQLEncode(cmbSkinProj.Text) & "','IrisSkin','" & cmbIrisSkin2.ItemValue(cmbIrisSkin2.SelectedIndex) & "')")

            '结束保存
            Cnn.CommitTrans()
            ' True is returned only after the commit has succeeded.
            Return True
        Catch ex As Exception
            ' The catch clears the parameters too, because a failure between Add and Clear would
            ' otherwise leave them on the shared command for the next statement.
            Cnn.Command.Parameters.Clear()
            Cnn.RollbackTrans()
            MsgBox("保存皮肤设置错误，信息：" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The result is ignored because SaveSkin already reports its own failure.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        SaveSkin()
    End Sub

    Private Sub btnSkinMgr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Dlg As New frmSkinsMgr
        ' ShowDialog blocks until the manager closes, so the reload below sees what was saved
        ' there.
        Dlg.ShowDialog()
        Dlg.Dispose()
        Dlg = Nothing
        ' Reloads the form so that changes made in the manager dialog show up here.
        Me.frmSkinsSet_Load(Me, e)
    End Sub

    ''' <summary>
    ''' Each label acts as a colour swatch: the dialog starts from its current colour, and on OK the
    ''' label and the preview grid are both updated. Cancel leaves both unchanged.
    ''' </summary>
    Private Sub lblGridAlternateBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridAlternateBackColor.Click

        Dim dlg As New ColorDialog
        ' sender is read late-bound, so the handler uses whichever label raised Click; this needs
        ' Option Strict Off.
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' SaveSkin reads the colours from PreviewGrid, not from the labels, so this assignment
            ' is what makes the choice get saved.
            PreviewGrid.AlternateBackColor = dlg.Color
        End If
    End Sub

    ''' <summary>
    ''' For fore colours the chosen colour is still shown in the label's BackColor, because the
    ''' label is the swatch.
    ''' </summary>
    Private Sub lblGridAlternateForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridAlternateForeColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The preview gets the same colour, which SaveSkin then writes as FIntValue9 of the
            ' grid row.
            PreviewGrid.AlternateForeColor = dlg.Color
        End If
    End Sub

    Private Sub lblGridFixedBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridFixedBackColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The fixed back colour is saved as FIntValue1 of the grid row.
            PreviewGrid.FixedBackColor = dlg.Color
        End If
    End Sub

    Private Sub lblGridFixedForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridFixedForeColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The fixed fore colour is saved as FIntValue2.
            PreviewGrid.FixedForeColor = dlg.Color
        End If
    End Sub

    Private Sub lblGridFooterBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridFooterBackColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The footer back colour is saved as FIntValue3.
            PreviewGrid.FooterBackColor = dlg.Color
        End If
    End Sub

    Private Sub lblGridFooterForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridFooterForeColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The footer fore colour is saved as FIntValue4.
            PreviewGrid.FooterForeColor = dlg.Color
        End If
    End Sub

    Private Sub lblGridHighLightBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridHighLightBackColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The highlight back colour is saved as FIntValue5.
            PreviewGrid.HighlightBackColor = dlg.Color
        End If
    End Sub

    Private Sub lblGridHighLightForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridHighLightForeColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The highlight fore colour is saved as FIntValue8.
            PreviewGrid.HighlightForeColor = dlg.Color
        End If
    End Sub

    Private Sub lblGridEmpyAreaBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGridEmpyAreaBackColor.Click

        Dim dlg As New ColorDialog
        dlg.Color = sender.BackColor

        If dlg.ShowDialog = DialogResult.OK Then
            sender.BackColor = dlg.Color
            ' The empty-area colour is a style rather than a grid property, and SaveSkin reads it
            ' from the same style as FIntValue6.
            PreviewGrid.Styles.EmptyArea.BackColor = dlg.Color
        End If
    End Sub

    Private Sub btnGridResetAlternateBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetAlternateBackColor.Click

        ' A new EasyGrid supplies the default colour; the swatch and the preview are both reset to
        ' it.
        Dim Grid As New EasyGrid
        lblGridAlternateBackColor.BackColor = Grid.AlternateBackColor
        PreviewGrid.AlternateBackColor = Grid.AlternateBackColor
        ' The temporary grid is never added to a form; it exists only to supply its default
        ' colour.
        Grid = Nothing
    End Sub

    Private Sub btnGridResetAlternateForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetAlternateForeColor.Click

        Dim Grid As New EasyGrid
        lblGridAlternateForeColor.BackColor = Grid.AlternateForeColor
        PreviewGrid.AlternateForeColor = Grid.AlternateForeColor
        Grid = Nothing
    End Sub

    Private Sub btnGridResetFixedBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetFixedBackColor.Click

        Dim Grid As New EasyGrid
        lblGridFixedBackColor.BackColor = Grid.FixedBackColor
        ' The reset changes only the swatch and the preview, so the default reaches the database
        ' only at the next save.
        PreviewGrid.FixedBackColor = Grid.FixedBackColor
        Grid = Nothing
    End Sub

    Private Sub btnGridResetFixedForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetFixedForeColor.Click

        Dim Grid As New EasyGrid
        lblGridFixedForeColor.BackColor = Grid.FixedForeColor
        PreviewGrid.FixedForeColor = Grid.FixedForeColor
        Grid = Nothing
    End Sub

    Private Sub btnGridResetFooterBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetFooterBackColor.Click

        Dim Grid As New EasyGrid
        lblGridFooterBackColor.BackColor = Grid.FooterBackColor
        PreviewGrid.FooterBackColor = Grid.FooterBackColor
        Grid = Nothing
    End Sub

    Private Sub btnGridResetFooterForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetFooterForeColor.Click

        Dim Grid As New EasyGrid
        lblGridFooterForeColor.BackColor = Grid.FooterForeColor
        PreviewGrid.FooterForeColor = Grid.FooterForeColor
        Grid = Nothing
    End Sub

    Private Sub btnGridResetHighLightBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetHighLightBackColor.Click

        Dim Grid As New EasyGrid
        lblGridHighLightBackColor.BackColor = Grid.HighlightBackColor
        PreviewGrid.HighlightBackColor = Grid.HighlightBackColor
        Grid = Nothing
    End Sub

    Private Sub btnGridResetHighLightForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetHighLightForeColor.Click

        Dim Grid As New EasyGrid
        lblGridHighLightForeColor.BackColor = Grid.HighlightForeColor
        PreviewGrid.HighlightForeColor = Grid.HighlightForeColor
        Grid = Nothing
    End Sub

    Private Sub btnGridResetEmpyAreaBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridResetEmpyAreaBackColor.Click

        Dim Grid As New EasyGrid
        lblGridEmpyAreaBackColor.BackColor = Grid.Styles.EmptyArea.BackColor
        ' The empty-area default is read from the temporary grid's EmptyArea style, the same place
        ' the preview keeps it.
        PreviewGrid.Styles.EmptyArea.BackColor = Grid.Styles.EmptyArea.BackColor
        Grid = Nothing
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' ExportSkin receives only the path and the project name, so the theme is saved first.
        ' That way the export matches what is in the database, and nothing is exported when the
        ' save fails.
        If Not Me.SaveSkin Then
            '先保存，不成功就不导出
            Exit Sub
        End If
        Dim dlg As New SaveFileDialog
        ' DefaultExt adds .skn when the typed file name has no extension.
        dlg.DefaultExt = "skn"
        ' The suggested file name is the project name with a fixed prefix.
        dlg.FileName = "皮肤-" & cmbSkinProj.Text
        dlg.Filter = "皮肤(*.skn)|*.skn|所有文件(*.*)|*.*"
        Dim fName As String
        If dlg.ShowDialog = DialogResult.OK Then
            fName = dlg.FileName
            ' The dialog is disposed on both branches before the method continues or exits.
            dlg.Dispose()
            dlg = Nothing
        Else
            dlg.Dispose()
            dlg = Nothing
            Exit Sub
        End If
        '删除原文件
        Try
            ' An existing file is deleted first; if it cannot be deleted the export stops, so an
            ' old file is never partly overwritten.
            Dim fi As New IO.FileInfo(fName)
            If fi.Exists Then
                fi.Delete()
            End If
            fi = Nothing
        Catch ex As Exception
            MsgBox("删除文件：" & fName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' The project is passed by name only, so the file reflects what SaveSkin has just
        ' committed.
        ModData.ExportSkin(fName, cmbSkinProj.Text)
    End Sub

End Class
