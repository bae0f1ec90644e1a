''' <summary>
''' Edits a longer text (an expression, a filter, a caption) of the property windows; the text
''' handed to the constructor is shown, OK keeps the edited TextBox1.Text.
''' </summary>
Public Class frmTextEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New(ByVal Text As Object)
        MyBase.New()
        InitializeComponent()
        ' Appending "" turns a Nothing argument into an empty text; any other value shows as its
        ' string form.
        TextBox1.Text = Text & ""
    End Sub

    Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.AcceptsTab = True
        Me.TextBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.TextBox1.Location = New System.Drawing.Point(4, 4)
        Me.TextBox1.MaxLength = 0
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(472, 262)
        Me.TextBox1.WordWrap = False
        Me.btnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnOk.DialogResult = DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(316, 272)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.Text = "确定(&O)"
        Me.btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(400, 272)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "取消(&C)"
        Me.AcceptButton = Nothing
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(480, 300)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimizeBox = False
        Me.Name = "frmTextEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "文本编辑"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
