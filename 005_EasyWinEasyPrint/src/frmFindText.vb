''' <summary>
''' Form that applies the program's shared skin to itself when loaded.
''' </summary>
Friend Class frmFindText

    Public Sub New()
        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub frmFindText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        EasyUser.SetSkin(Me)
    End Sub
End Class
