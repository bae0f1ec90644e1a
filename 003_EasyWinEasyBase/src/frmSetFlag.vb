''' <summary>
''' The window of a flag command that has an update template: it shows the record KeyValue (found by
''' KeyFieldName) in the template TemplateID so its fields can be changed, and takes a remark in
''' txtComment when the command saves one (FlagCommentSaveField names that field; the caller writes
''' it). OK saves the record and closes with DialogResult.OK.
''' </summary>
Friend Class frmSetFlag
    Inherits System.Windows.Forms.Form

    Friend TemplateID As String
    Friend KeyFieldName As String
    Friend KeyValue As Object
    Friend FlagCommentSaveField As String

    Friend WithEvents DataWindow1 As Easy.Win.MiriBex.DataWindow
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.DataWindow1 = New Easy.Win.MiriBex.DataWindow
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.lblComment = New System.Windows.Forms.Label
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        Me.DataWindow1.Dock = DockStyle.Fill
        Me.DataWindow1.Name = "DataWindow1"
        Me.DataWindow1.TabIndex = 0
        Me.PanelBottom.Dock = DockStyle.Bottom
        Me.PanelBottom.Height = 64
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Controls.Add(Me.lblComment)
        Me.PanelBottom.Controls.Add(Me.txtComment)
        Me.PanelBottom.Controls.Add(Me.btnOK)
        Me.PanelBottom.Controls.Add(Me.btnCancel)
        Me.lblComment.AutoSize = True
        Me.lblComment.Location = New System.Drawing.Point(8, 12)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Text = "备注："
        Me.txtComment.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(56, 8)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(300, 21)
        Me.txtComment.TabIndex = 1
        Me.btnOK.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(200, 34)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定(&O)"
        Me.btnCancel.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(281, 34)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消(&C)"
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(364, 300)
        Me.Controls.Add(Me.DataWindow1)
        Me.Controls.Add(Me.PanelBottom)
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "frmSetFlag"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmSetFlag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.frmSetFlag", Me)
        ' The remark box is there only when the command keeps a remark.
        lblComment.Visible = Trim(FlagCommentSaveField & "") <> ""
        txtComment.Visible = lblComment.Visible
        DataWindow1.LoadTemplate(TemplateID)
        ' The record is found by the key the caller names, so MoveToRecord looks it up by that field.
        DataWindow1.DBPrimaryKey = KeyFieldName
        DataWindow1.UserPrimaryKey = KeyFieldName
        DataWindow1.MoveToRecord(KeyValue)
        DataWindow1.Edit(True)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The window stays open when the save fails.
        If DataWindow1.Save Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
