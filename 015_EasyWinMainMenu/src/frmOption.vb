' Shows the current user's main-menu options, loading saved values into the controls when the form
' opens and writing them back when OK is clicked. Most settings are local values whose key ends
' with UserID, so each user keeps separate settings. The two layer choices are user private values
' instead. On load, both layer combos get a default entry first and then one entry per row of
' t_menu_nvg_layer, in FIndex order, before the saved IDs are selected. Only btnOk_Click writes
' settings.
Imports Easy.Win.Input
Imports Easy.Share
Partial Friend Class frmOption

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub btnTvwFontSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTvwFontSet.Click
        ' Both controls open the same font dialog. The label's Font holds the chosen font until OK
        ' serializes it.
        Me.lblChangFont_Click(lblChangFont, e)
    End Sub

    Private Sub lblChangFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblChangFont.Click
        Dim objFontDialog As New FontDialog
        ' The dialog opens on the label's current font, so cancelling leaves it unchanged.
        objFontDialog.Font = lblChangFont.Font
        If objFontDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.lblChangFont.Font = objFontDialog.Font
        End If
        objFontDialog.Dispose()
        objFontDialog = Nothing
    End Sub
    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetFormLanguage("MainWin.EasyMenu.frmOption", Me)
        EasyUser.SetSkin(Me)
        ' A stored 0 means single click. With no saved value the default is 1, which selects
        ' double click.
        Me.rdoMouseClick.Checked = IIf(EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Action-" & UserID, 1) = 0, True, False)
        Me.rdoMouseDblClick.Checked = Not rdoMouseClick.Checked


        Dim str_fontString As String = EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Font-" & UserID, "")
        ' With no saved font string, the label keeps its designer font.
        If str_fontString <> "" Then
            Dim fs_FontConverter As New FontConverter
            Me.lblChangFont.Font = CType(fs_FontConverter.ConvertFromString(str_fontString), Font)
            fs_FontConverter = Nothing
        End If
        Me.rdoNvgLocal.Checked = IIf(EasyUser.ReadLocalValue("EasyMainMenu-Nvg-Save-" & UserID, 0) = 1, True, False)

        Dim dt_Layers As DataTable = Cnn.GetDataTable("Select FLayerID,FLayerName from t_menu_nvg_layer Order By FIndex")

        Dim str_Default As String = EasyUser.GetLanguageText("MainWin.EasyMenu.frmOption.DefaultNvg", "默认")

        ' The default entry's value is Nothing. VB treats Nothing as equal to "", so btnOk_Click
        ' deletes the saved key when this entry is chosen.
        Me.cmbMyWorkLayer.AddItem(str_Default, Nothing)
        Me.cmbMyReportLayer.AddItem(str_Default, Nothing)
        For Each dr_Layer As DataRow In dt_Layers.Rows
            Me.cmbMyWorkLayer.AddItem(dr_Layer.Item("FLayerName"), dr_Layer.Item("FLayerID"))
            Me.cmbMyReportLayer.AddItem(dr_Layer.Item("FLayerName"), dr_Layer.Item("FLayerID"))
        Next
        dt_Layers.Dispose()
        dt_Layers = Nothing

        Me.cmbMyWorkLayer.SelectedValue = EasyUser.ReadUserPrivateValue("EasyMenu.MyWorkActLayerID", "")
        Me.cmbMyReportLayer.SelectedValue = EasyUser.ReadUserPrivateValue("EasyMenu.MyReportActLayerID", "")

        ' This key uses an underscore and no hyphen before UserID. It must match the key in
        ' btnOk_Click exactly.
        Me.rdoLargeIcon.Checked = EasyUser.ReadLocalValue("EasyMainMenu_Lvw-View" & UserID, "") = "1"
        ' Only task style is set here; otherwise the radio buttons keep their designer state.
        If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask Then
            rdoTaskStyle.Checked = True
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        EasyUser.SaveLocalValue("EasyMainMenu-Tvw-Action-" & UserID, IIf(rdoMouseClick.Checked, 0, 1))

        Dim fc As FontConverter = New FontConverter
        EasyUser.SaveLocalValue("EasyMainMenu-Tvw-Font-" & UserID, fc.ConvertToString(lblChangFont.Font))
        fc = Nothing


        EasyUser.SaveLocalValue("EasyMainMenu-Nvg-Save-" & UserID, IIf(rdoNvgLocal.Checked, 1, 0))

        If cmbMyWorkLayer.SelectedValue = "" Then
            EasyUser.DeleteUserPrivateValue("EasyMenu.MyWorkActLayerID")
        Else
            EasyUser.SaveUserPrivateValue("EasyMenu.MyWorkActLayerID", cmbMyWorkLayer.SelectedValue)
        End If

        If cmbMyReportLayer.SelectedValue = "" Then
            EasyUser.DeleteUserPrivateValue("EasyMenu.MyReportActLayerID")
        Else
            EasyUser.SaveUserPrivateValue("EasyMenu.MyReportActLayerID", cmbMyReportLayer.SelectedValue)
        End If

        EasyUser.SaveLocalValue("EasyMainMenu_Lvw-View" & UserID, IIf(Me.rdoLargeIcon.Checked, 1, 0))
        ' Tab style is stored as 0 and any other choice as 1.
        EasyUser.SaveLocalValue("EasyMainMenu-WinLayoutStyle-" & UserID, IIf(rdoTabStyle.Checked, 0, 1))

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
