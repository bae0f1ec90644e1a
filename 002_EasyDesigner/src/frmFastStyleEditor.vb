''' <summary>
''' Edits the style text of the current row of a parameter or query grid: the drop-down list style
''' (FStyle) when Type is ComboTypeEnum.List, else the quick filter style (FFastStyle). One
''' setting per line in the editor, stored separated by tabs.
''' </summary>
Public Class frmFastStyleEditor
    Inherits System.Windows.Forms.Form

    Public Grid As Easy.Win.EasyGrid
    Public Type As Integer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox1.Multiline = True
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.ScrollBars = ScrollBars.Both
        Me.TextBox1.SetBounds(8, 8, 384, 210)
        Me.TextBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.Add(Me.TextBox1)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "样式", 400, 260)
    End Sub

    Private ReadOnly Property ColName() As String
        Get
            Return IIf(Type = ComboTypeEnum.List, "FStyle", "FFastStyle")
        End Get
    End Property

    Private Sub frmFastStyleEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = IIf(Type = ComboTypeEnum.List, "下拉列表样式", "快速过滤样式")
        TextBox1.Text = Replace(Grid.Item(Grid.Row, ColName) & "", vbTab, vbCrLf)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim s As String = Replace(Replace(Trim(TextBox1.Text), vbCrLf, vbTab), vbLf, vbTab)
        Grid.Item(Grid.Row, ColName) = s
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
