''' <summary>
''' The paper of a print format: size (a named paper or a custom one, in millimetres), direction,
''' number of pages and margins; OK writes them into DesignerForm.
''' </summary>
Public Class frmPrintPageSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form is shown, because Load reads every starting value from it and OK
    ''' writes the results back to it.
    ''' </summary>
    Public DesignerForm As frmPrintDesigner
    Friend WithEvents cmbPageName As System.Windows.Forms.ComboBox
    Friend WithEvents txtWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbDirection As System.Windows.Forms.ComboBox
    Friend WithEvents txtPageCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMarginLeft As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMarginRight As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMarginTop As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMarginBottom As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOk As System.Windows.Forms.Button

    ''' <summary>Named papers: name, width, height (millimetres).</summary>
    Private Shared ReadOnly Papers(,) As Object = {{"A4(210×297)", 210, 297}, {"A5(148×210)", 148, 210}, {"B5(182×257)", 182, 257}, _
        {"凭证(210×140)", 210, 140}, {"Letter(216×279)", 216, 279}}

    Public Sub New()
        MyBase.New()
        Me.cmbPageName = New System.Windows.Forms.ComboBox
        Me.cmbDirection = New System.Windows.Forms.ComboBox
        ' Width and height allow up to 2000, the page count up to 99 and each margin up to 200.
        ' Load clamps stored values into these ranges.
        Me.txtWidth = NewNumber(2000)
        Me.txtHeight = NewNumber(2000)
        Me.txtPageCount = NewNumber(99)
        Me.txtMarginLeft = NewNumber(200)
        Me.txtMarginRight = NewNumber(200)
        Me.txtMarginTop = NewNumber(200)
        Me.txtMarginBottom = NewNumber(200)
        ' Names are added in Papers row order, so combo index i matches Papers row i. The custom
        ' entry comes last, one past the table's final row.
        For i As Integer = 0 To Papers.GetUpperBound(0)
            Me.cmbPageName.Items.Add(Papers(i, 0))
        Next
        Me.cmbPageName.Items.Add("自定义")
        Me.cmbPageName.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbPageName.Size = New System.Drawing.Size(160, 21)
        Me.cmbDirection.Items.AddRange(New Object() {"纵向", "横向"})
        Me.cmbDirection.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbDirection.Size = New System.Drawing.Size(80, 21)
        ' AddDialogLine returns the y for the next row, so chaining the calls stacks the rows
        ' downward from 12.
        Dim y As Integer = ModDesign.AddDialogLine(Me, "纸张：", Me.cmbPageName, 12)
        y = ModDesign.AddDialogLine(Me, "宽度(毫米)：", Me.txtWidth, y)
        y = ModDesign.AddDialogLine(Me, "高度(毫米)：", Me.txtHeight, y)
        y = ModDesign.AddDialogLine(Me, "方向：", Me.cmbDirection, y)
        y = ModDesign.AddDialogLine(Me, "页数：", Me.txtPageCount, y)
        y = ModDesign.AddDialogLine(Me, "左边距：", Me.txtMarginLeft, y)
        y = ModDesign.AddDialogLine(Me, "右边距：", Me.txtMarginRight, y)
        y = ModDesign.AddDialogLine(Me, "上边距：", Me.txtMarginTop, y)
        ModDesign.AddDialogLine(Me, "下边距：", Me.txtMarginBottom, y)
        ' The returned button is kept so that its Click reaches btnOk_Click through WithEvents.
        Me.btnOk = ModDesign.AddDialogButtons(Me, "页面设置", 300, 310)
    End Sub

    Private Function NewNumber(ByVal Max As Integer) As System.Windows.Forms.NumericUpDown
        Dim n As New System.Windows.Forms.NumericUpDown
        n.Maximum = Max
        n.Size = New System.Drawing.Size(80, 21)
        Return n
    End Function

    Private Sub frmPrintPageSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With DesignerForm
            ' A name that is not in the list selects the custom entry. Setting SelectedItem raises
            ' SelectedIndexChanged, which loads a named paper's table size. The next two lines
            ' then overwrite it with the stored size.
            cmbPageName.SelectedItem = IIf(cmbPageName.Items.Contains(.PageName), .PageName, "自定义")
            ' Value throws outside Minimum..Maximum, so the stored value is clamped first. A
            ' stored width of 2500 shows as 2000.
            txtWidth.Value = Math.Min(Math.Max(.PageWidth, 0), 2000)
            txtHeight.Value = Math.Min(Math.Max(.PageHeight, 0), 2000)
            ' Any stored direction other than 横向 is shown as 纵向.
            cmbDirection.SelectedItem = IIf(.PageDirection = "横向", "横向", "纵向")
            ' The count is clamped to 1..99, so a stored 0 shows as 1.
            txtPageCount.Value = Math.Min(Math.Max(.PageCount, 1), 99)
            txtMarginLeft.Value = Math.Min(Math.Max(.MarginLeft, 0), 200)
            txtMarginRight.Value = Math.Min(Math.Max(.MarginRight, 0), 200)
            txtMarginTop.Value = Math.Min(Math.Max(.MarginTop, 0), 200)
            txtMarginBottom.Value = Math.Min(Math.Max(.MarginBottom, 0), 200)
        End With
    End Sub

    Private Sub cmbPageName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPageName.SelectedIndexChanged
        Dim i As Integer = cmbPageName.SelectedIndex
        ' Only named papers copy a size, so A5 at index 1 gives 148×210. The custom entry keeps
        ' whatever the boxes already hold.
        If i >= 0 AndAlso i <= Papers.GetUpperBound(0) Then
            txtWidth.Value = Papers(i, 1)
            txtHeight.Value = Papers(i, 2)
        End If
        ' The size boxes can be edited only while the custom entry is chosen.
        txtWidth.Enabled = cmbPageName.Text = "自定义"
        txtHeight.Enabled = txtWidth.Enabled
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' A zero width or height is refused. Because DialogResult is not set, the dialog stays
        ' open.
        If txtWidth.Value = 0 OrElse txtHeight.Value = 0 Then
            MsgBox("请指定纸张大小！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        With DesignerForm
            .PageName = cmbPageName.Text
            .PageWidth = txtWidth.Value
            .PageHeight = txtHeight.Value
            ' The direction is stored as the text shown in the combo.
            .PageDirection = cmbDirection.Text
            .PageCount = txtPageCount.Value
            .MarginLeft = txtMarginLeft.Value
            .MarginRight = txtMarginRight.Value
            .MarginTop = txtMarginTop.Value
            .MarginBottom = txtMarginBottom.Value
            ' Runs only after every page value has been written back.
            .ApplyPageSize()
            .Edited = True
        End With
        ' Setting DialogResult closes the modal dialog and returns OK to ShowDialog.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
