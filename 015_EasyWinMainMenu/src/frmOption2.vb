''' <summary>
''' Shows the menu's icon-size and window-layout choices from per-user local settings, saves them on
''' OK, then has the assigned navigation panel reread its settings.
''' </summary>
Friend Class frmOption2
    Friend nvg As NavigationPanel
    Private Sub frmOption2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetFormLanguage("MainWin.EasyMenu.frmOption", Me)
        EasyUser.SetSkin(Me)

        ' Only a stored "1" selects large icons; a missing value reads as empty.
        Me.rdoLargeIcon.Checked = EasyUser.ReadLocalValue("EasyMainMenu_Lvw-View" & UserID, "") = "1"
        If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask Then
            Me.rdoTaskStyle.Checked = True
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        EasyUser.SaveLocalValue("EasyMainMenu_Lvw-View" & UserID, IIf(rdoLargeIcon.Checked, 1, 0))
        EasyUser.SaveLocalValue("EasyMainMenu-WinLayoutStyle-" & UserID, IIf(Me.rdoTabStyle.Checked = True, 0, 1))
        ' The caller must set nvg before OK is clicked.
        nvg.ReadSetting()
        Me.Close()
    End Sub
End Class
