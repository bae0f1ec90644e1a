' Provides the event handlers of a skin-settings form. Each handler lets the user pick a color,
' image, style or file and applies it straight to a preview control on this form, such as the
' sample button, the sample docking tab, the login panel or a label. Every color handler follows
' one pattern: it opens a ColorDialog on the control's current color, writes the color back only
' when the user clicks OK, then disposes the dialog. Importing a skin reruns the form's load
' handler so the controls reflect what was imported. The edge-skin combo drives one IrisSkin
' engine, which is created on first use and reused afterward.
Imports System.Math

Imports VB = Microsoft.VisualBasic

Partial Public Class frmSkinsSet
    Inherits System.Windows.Forms.Form

    Friend WithEvents C1DockingTabSample As C1.Win.C1Command.C1DockingTab
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' Along with lblGroupBox1Back, this group box is made transparent whenever an edge skin is
    ''' activated.
    ''' </summary>
    Friend WithEvents groupLogin As System.Windows.Forms.GroupBox
    Friend WithEvents picFlag As System.Windows.Forms.PictureBox
    Friend WithEvents lblGroupBox1Back As System.Windows.Forms.Label

    '导入
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim oFile As New OpenFileDialog()
        oFile.Filter = "皮肤(*.skn)|*.skn|所有文件(*.*)|*.*"
        If oFile.ShowDialog = DialogResult.OK Then
            ' ImportSkin reports success as a Boolean. Only on success is the message shown and
            ' frmSkinsSet_Load called again, so every control is reloaded from the imported skin.
            ' A failed import shows nothing here.
            If Win.EasyUser.ModUpdate.ImportSkin(oFile.FileName) Then
                MsgBox("导入成功！", MsgBoxStyle.Information, "提示")
                Me.frmSkinsSet_Load(Me, e)
            End If
            ' The status bar resets to "就绪" whenever a file was chosen, whether or not the import
            ' succeeded.
            ModMain.MainWin.stbState.Text = "就绪"
        End If
        oFile.Dispose()
        oFile = Nothing
    End Sub
    '设置窗体背景色
    Private Sub btnSetFormBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFormBackColor.Click
        Dim oColor As New ColorDialog
        ' The dialog opens on the current color, so pressing Cancel leaves the label unchanged.
        oColor.Color = lblFormBackColor.BackColor
        If oColor.ShowDialog = DialogResult.OK Then
            lblFormBackColor.BackColor = oColor.Color
        End If
        oColor.Dispose()
        oColor = Nothing
    End Sub
    '按钮样式
    Private Sub cmbButtonFlatStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbButtonFlatStyle.SelectedIndexChanged
        ' The combo index is cast directly to the FlatStyle enum, so the item order must match the
        ' enum values. For example, index 2 gives FlatStyle.Standard.
        btnButtonStyleSample.FlatStyle = CType(cmbButtonFlatStyle.SelectedIndex, FlatStyle)
        ' The flat-appearance color group is disabled only for Standard. For index 2, the group
        ' greys out.
        grpFlatAppearance.Enabled = IIf(btnButtonStyleSample.FlatStyle = FlatStyle.Standard, False, True)
    End Sub
    '设置按钮边框颜色
    Private Sub btnBorderColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorderColor.Click
        Dim oColor As New ColorDialog
        oColor.Color = btnButtonStyleSample.FlatAppearance.BorderColor
        If oColor.ShowDialog = DialogResult.OK Then
            btnButtonStyleSample.FlatAppearance.BorderColor = oColor.Color
        End If
        oColor.Dispose()
        oColor = Nothing
    End Sub
    '设置按钮按下时背景颜色
    Private Sub btnMouseDownBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMouseDownBackColor.Click
        Dim oColor As New ColorDialog
        oColor.Color = btnButtonStyleSample.FlatAppearance.MouseDownBackColor
        If oColor.ShowDialog = DialogResult.OK Then
            btnButtonStyleSample.FlatAppearance.MouseDownBackColor = oColor.Color
        End If
        oColor.Dispose()
        oColor = Nothing
    End Sub
    '设置按钮悬空时背景颜色
    Private Sub btnMouseOverBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMouseOverBackColor.Click
        Dim oColor As New ColorDialog
        oColor.Color = btnButtonStyleSample.FlatAppearance.MouseOverBackColor
        If oColor.ShowDialog = DialogResult.OK Then
            btnButtonStyleSample.FlatAppearance.MouseOverBackColor = oColor.Color
        End If
        oColor.Dispose()
        oColor = Nothing
    End Sub
    '标签栏样式
    Private Sub cmbTabControlStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTabControlStyle.SelectedIndexChanged
        ' As with the button style, the combo index is cast straight to TabStyleEnum, so the item
        ' order must follow that enum's order.
        C1DockingTabSample.TabStyle = CType(cmbTabControlStyle.SelectedIndex, C1.Win.C1Command.TabStyleEnum)
    End Sub
    '设置当前有效编辑区的背景色
    Private Sub btnSetEditorFocusBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetEditorFocusBackColor.Click
        Dim oColor As New ColorDialog
        oColor.Color = lblEditorFocusBackColor.BackColor
        If oColor.ShowDialog = DialogResult.OK Then
            lblEditorFocusBackColor.BackColor = oColor.Color
        End If
        oColor.Dispose()
        oColor = Nothing
    End Sub
    '清除横幅图片
    Private Sub 清除横幅图片ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清除横幅图片ToolStripMenuItem.Click
        MainFormTopImage.BackgroundImage = Nothing
    End Sub
    '清除树型菜单按钮图片
    Private Sub 清除树型菜单按钮图片ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清除树型菜单按钮图片ToolStripMenuItem.Click
        MainMenu1.LeftMenuButtonImage = Nothing
    End Sub
    '清除树型菜单右侧图片
    Private Sub 清除树型菜单右侧图片ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清除树型菜单右侧图片ToolStripMenuItem.Click
        MainMenu1.LeftBarImage = Nothing
    End Sub
    '清除按钮上的图片
    Private Sub btnClearImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearImage.Click
        ' Drops the clear-image menu just below the clicked button, at offset x 0 and y equal to
        ' the button's height. sender.Height is resolved by late binding.
        ContextMenuStrip1.Show(CType(sender, Control), 0, sender.Height)
    End Sub
    '鼠标悬空标签高亮（是否）
    Private Sub chkTabHotTrack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTabHotTrack.CheckedChanged
        ' sender.Checked is late-bound, so this handler only works while sender is the check box.
        C1DockingTabSample.HotTrack = sender.Checked
    End Sub
    '选定标签加粗（是否）
    Private Sub chkSelectedTabBold_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectedTabBold.CheckedChanged
        C1DockingTabSample.SelectedTabBold = sender.Checked
    End Sub
    '帮助
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        EasyUser.Help(Me, "Designer", Me.Name, Me.Text)
    End Sub
    '更改登录窗体背景图片
    Private Sub btnChgLoginFormBackImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChgLoginFormBackImg.Click
        Dim oFile As New OpenFileDialog()
        oFile.Filter = "图片文件(*.jpg;*.bmp;*.png)|*.jpg;*.bmp;*.png|所有文件(*.*)|*.*"
        If oFile.ShowDialog = DialogResult.OK Then
            ' The old image is held so that it can be disposed only after the panel points at the
            ' new one. Disposing it first would leave the panel painting a disposed image.
            Dim oOldImage As System.Drawing.Image = Me.pnlLoginForm.BackgroundImage
            ' An image loaded with FromFile keeps its file locked for as long as the image lives.
            Me.pnlLoginForm.BackgroundImage = System.Drawing.Bitmap.FromFile(oFile.FileName)
            If oOldImage IsNot Nothing Then oOldImage.Dispose()
        End If
        oFile.Dispose()
        oFile = Nothing
    End Sub
    '清除登录窗体背景图片
    Private Sub btnClearLoginFormBackImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearLoginFormBackImg.Click
        ' The panel is detached from the image before disposal, for the same reason as in the
        ' change handler.
        Dim oOldImage As System.Drawing.Image = Me.pnlLoginForm.BackgroundImage
        Me.pnlLoginForm.BackgroundImage = Nothing
        If oOldImage IsNot Nothing Then oOldImage.Dispose()
    End Sub
    '更改登录窗体程序名前景色
    Private Sub btnSetProgramNameForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetProgramNameForeColor.Click
        Dim oColor As New ColorDialog
        oColor.Color = Me.lblProgramName.ForeColor
        If oColor.ShowDialog = DialogResult.OK Then
            Me.lblProgramName.ForeColor = oColor.Color
        End If
        oColor.Dispose()
        oColor = Nothing
    End Sub
    '是否取消LOGO图片
    Private Sub chkCancelLogoImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCancelLogoImage.CheckedChanged
        Me.picFlag.Visible = Not Me.chkCancelLogoImage.Checked
    End Sub
    '程序名位置
    Private Sub numProgramName_Left_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numProgramName_Left.ValueChanged
        ' NumericUpDown.Value is a Decimal, and it is converted implicitly to the Integer Left
        ' position.
        Me.lblProgramName.Left = Me.numProgramName_Left.Value
    End Sub
    '边缘皮肤选择
    Private Sub cmbIrisSkin2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIrisSkin2.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, and then nothing is changed.
        If Me.cmbIrisSkin2.SelectedIndex < 0 Then
            Exit Sub
        End If
        ' Index 0 means no edge skin. The skin file is cleared and the engine deactivated, but
        ' only if an engine was ever created.
        If Me.cmbIrisSkin2.SelectedIndex = 0 Then
            If Not IrisSkin Is Nothing Then
                IrisSkin.SkinFile = ""
                IrisSkin.Active = False
            End If
        Else
            ' The engine is built on the first non-zero selection. Later selections reuse it.
            If IrisSkin Is Nothing Then
                IrisSkin = New Sunisoft.IrisSkin.SkinEngine()
                '不让引擎自动管理界面上所有的Form的样式,而由我们自己管理
                '既可以完美地使用自定义的边框样式，又可以定制每一个Form
                IrisSkin.SkinAllForm = False
            End If
            ' Because SkinAllForm is False, only forms added explicitly are skinned. This form is
            ' added again on each selection.
            IrisSkin.AddForm(Me)
            ' The skin path is the startup folder plus "\skin\" plus the file name stored for the
            ' selected item. For example, selecting index 3 loads ItemValue(3) from that folder.
            IrisSkin.SkinFile = Application.StartupPath + "\skin\" & Me.cmbIrisSkin2.ItemValue(Me.cmbIrisSkin2.SelectedIndex)
            IrisSkin.Active = True
            ' These two backgrounds become transparent so the skinned form background shows
            ' through them.
            Me.lblGroupBox1Back.BackColor = System.Drawing.Color.Transparent
            Me.groupLogin.BackColor = System.Drawing.Color.Transparent
        End If
    End Sub
End Class
