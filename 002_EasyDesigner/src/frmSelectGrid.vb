''' <summary>
''' Picks one grid of a bill template; the caller fills ComboBox1 (text, grid ID) and reads
''' SelectedValue after OK.
''' </summary>
Public Class frmSelectGrid
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox1 As Easy.Win.Input.ComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        ' The label is kept only as a local; it stays alive through the form's Controls collection
        ' and is not reachable by name afterwards.
        Dim lbl As New System.Windows.Forms.Label
        Me.ComboBox1 = New Easy.Win.Input.ComboBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        lbl.Location = New System.Drawing.Point(12, 18)
        lbl.Size = New System.Drawing.Size(60, 18)
        lbl.Text = "显示表格："
        Me.ComboBox1.Location = New System.Drawing.Point(76, 14)
        Me.ComboBox1.Size = New System.Drawing.Size(200, 21)
        ' Because both buttons carry a DialogResult, a click closes the modal dialog with that
        ' result without any Click handler.
        Me.btnOk.DialogResult = DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(120, 50)
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.Text = "确定(&O)"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(201, 50)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "取消(&C)"
        ' Enter presses OK and Esc presses Cancel; OK does not require a selection first, so
        ' SelectedValue may hold nothing.
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(290, 84)
        Me.Controls.AddRange(New Control() {lbl, Me.ComboBox1, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        ' CenterParent takes effect when the caller shows the dialog with ShowDialog and an owner.
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "选择表格"
    End Sub

End Class
