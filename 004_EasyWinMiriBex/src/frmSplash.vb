''' <summary>
''' The small borderless window that says what is being prepared (Label1) while a bill, a list or a
''' batch is loaded. The callers show it, refresh it and dispose it themselves.
''' </summary>
Friend Class frmSplash
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Label1.Dock = DockStyle.Fill
        Label1.TextAlign = ContentAlignment.MiddleCenter
        Label1.Font = New Font(SystemFonts.DefaultFont.FontFamily, 10.5!)
        Label1.Text = "正在处理，请稍等..."
        Me.Controls.Add(Label1)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(360, 70)
        Me.TopMost = True
        Me.Name = "frmSplash"
        Me.ResumeLayout(False)
    End Sub

End Class
