''' <summary>
''' Asks what an export covers: everything (RadioButton1) or the selected node with what is under it
''' (RadioButton2).
''' </summary>
Public Class frmExportType
    Inherits System.Windows.Forms.Form

    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ' RadioButton1 starts checked, so confirming without changing anything selects the full
        ' export.
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(20, 16)
        Me.RadioButton1.Size = New System.Drawing.Size(220, 20)
        Me.RadioButton1.Text = "导出全部"
        Me.RadioButton2.Location = New System.Drawing.Point(20, 42)
        Me.RadioButton2.Size = New System.Drawing.Size(220, 20)
        Me.RadioButton2.Text = "导出选定节点及其下级"
        ' Both buttons close the modal dialog through their DialogResult, so no click handlers are
        ' needed. AcceptButton and CancelButton map Enter and Esc to them.
        Me.btnOk.DialogResult = DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(84, 76)
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.Text = "确定(&O)"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(166, 76)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "取消(&C)"
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(256, 110)
        ' Both radio buttons sit directly on the form, so they form one group and only one of them
        ' can be checked.
        Me.Controls.AddRange(New Control() {Me.RadioButton1, Me.RadioButton2, Me.btnOk, Me.btnCancel})
        ' The fixed border and the removed minimize and maximize boxes keep the dialog at a fixed
        ' size. CenterParent centres it on the owner passed to ShowDialog.
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "导出"
    End Sub

End Class
