''' <summary>
''' 闪示窗体：登录时显示程序的图片(FlashWinImage，大小 FlashWinWidth×FlashWinHeight)，登录窗体出现时隐藏。
''' </summary>
Friend Class FrmFlash
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblProgramName As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblProgramName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.Name = "PictureBox1"
        Me.lblProgramName.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblProgramName.Height = 30
        Me.lblProgramName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblProgramName.Name = "lblProgramName"
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblProgramName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "FrmFlash"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FrmFlash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The size comes from FlashWinWidth and FlashWinHeight at load and replaces the designer
        ' size.
        Me.ClientSize = New System.Drawing.Size(FlashWinWidth, FlashWinHeight)
        Me.PictureBox1.Image = FlashWinImage
        Me.lblProgramName.Text = ProgramName
        ' The name shows only when there is no image, so the window is never blank.
        Me.lblProgramName.Visible = FlashWinImage Is Nothing
    End Sub
End Class
