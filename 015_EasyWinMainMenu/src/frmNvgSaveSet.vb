''' <summary>
''' Where the navigation layers are read from (EasyMenu.NavigationSaveSet): the server, or the copy
''' that NavigationPanel.ShowLayer keeps in the local settings store. Saved per user as
''' "EasyMainMenu-Nvg-Save-&lt;UserID&gt;", 1 local and 0 server, the key frmOption also writes.
''' </summary>
Partial Friend Class frmNvgSaveSet

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub frmNvgSaveSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetFormLanguage("MainWin.EasyMenu.frmNvgSaveSet", Me)
        EasyUser.SetSkin(Me)
        ' With nothing saved the server stays selected.
        Me.rdoNvgLocal.Checked = IIf(EasyUser.ReadLocalValue("EasyMainMenu-Nvg-Save-" & UserID, 0) = 1, True, False)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        EasyUser.SaveLocalValue("EasyMainMenu-Nvg-Save-" & UserID, IIf(rdoNvgLocal.Checked, 1, 0))
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
