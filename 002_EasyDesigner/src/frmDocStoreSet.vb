''' <summary>
''' Sets how a picture or document column of a query or report is stored: in the database (0) or
''' as files under a server path (1). It edits the current row of pGrid: FSrcEditorType and
''' FSrcTable (the server path).
''' </summary>
Public Class frmDocStoreSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' pGrid must be set before the dialog is shown. Load reads the current row (pGrid.Row) and OK
    ''' writes back to it, so the current row must stay the same while the dialog is open.
    ''' </summary>
    Public pGrid As Easy.Win.EasyGrid
    Friend WithEvents rdoDB As System.Windows.Forms.RadioButton
    Friend WithEvents rdoServer As System.Windows.Forms.RadioButton
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        ' Both radio buttons end up in the form's own Controls collection, so they form one group
        ' and checking one unchecks the other. rdoServer is placed by hand on the same row (top
        ' 14) that AddDialogLine uses for rdoDB.
        Me.rdoDB = New System.Windows.Forms.RadioButton
        Me.rdoServer = New System.Windows.Forms.RadioButton
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.rdoDB.Text = "数据库"
        Me.rdoDB.Size = New System.Drawing.Size(100, 20)
        Me.rdoServer.Text = "文件服务器"
        Me.rdoServer.SetBounds(210, 14, 100, 20)
        Me.txtPath.Size = New System.Drawing.Size(220, 21)
        ModDesign.AddDialogLine(Me, "存储方式：", Me.rdoDB, 14)
        Me.Controls.Add(Me.rdoServer)
        ModDesign.AddDialogLine(Me, "存储路径：", Me.txtPath, 42)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "存储设置", 340, 110)
    End Sub

    Private Sub frmDocStoreSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Appending "" turns a DBNull cell into an empty string, and Val of "" is 0. An empty or
        ' non-numeric FSrcEditorType therefore means database storage, and any non-zero value, for
        ' example 2, selects the server option.
        Dim StoreType As Integer = Val(pGrid.Item(pGrid.Row, "FSrcEditorType") & "")
        rdoDB.Checked = StoreType = 0
        rdoServer.Checked = StoreType <> 0
        txtPath.Text = pGrid.Item(pGrid.Row, "FSrcTable") & ""
        ' This is set here as well because CheckedChanged fires only when the value actually
        ' changes.
        txtPath.Enabled = rdoServer.Checked
    End Sub

    Private Sub rdoServer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoServer.CheckedChanged
        txtPath.Enabled = rdoServer.Checked
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Only the server option needs a path. A path of blanks counts as empty and keeps the
        ' dialog open.
        If rdoServer.Checked AndAlso Trim(txtPath.Text) = "" Then
            MsgBox("请指定存储路径！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        ' The values written back are normalised: 1 with the trimmed path, or 0 with an empty
        ' FSrcTable, so no old path stays behind for database storage.
        pGrid.Item(pGrid.Row, "FSrcEditorType") = IIf(rdoServer.Checked, 1, 0)
        pGrid.Item(pGrid.Row, "FSrcTable") = IIf(rdoServer.Checked, Trim(txtPath.Text), "")
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
