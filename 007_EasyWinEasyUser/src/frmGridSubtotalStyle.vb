''' <summary>
''' 合计行样式：在 PropertyGrid1 中直接修改调用者给的合计行样式(CellStyle)。
''' </summary>
Friend Class frmGridSubtotalStyle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing here copies the style; edits go straight to the object shown, and btnOK only closes
    ''' with OK.
    ''' </summary>
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents btnOK As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid : Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.PropertyGrid1.SetBounds(0, 0, 320, 360) : Me.PropertyGrid1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.btnOK.SetBounds(237, 368, 75, 25) : Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK" : Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ClientSize = New System.Drawing.Size(320, 400)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PropertyGrid1, Me.btnOK})
        Me.AcceptButton = Me.btnOK
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmGridSubtotalStyle"
        Me.Text = "合计行样式"
        Me.ResumeLayout(False)
    End Sub
End Class
