''' <summary>
''' 进度提示窗口：Label1 显示当前正在做的事情(安装数据库、备份、还原、创建帐套)。
''' </summary>
Friend Class frmStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Docked to fill and centred. With ControlBox off, the user has no close button on this
    ''' window.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Name = "Label1"
        Me.ClientSize = New System.Drawing.Size(360, 80)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmStatus"
        Me.Text = "请稍候"
        Me.ResumeLayout(False)
    End Sub
End Class
