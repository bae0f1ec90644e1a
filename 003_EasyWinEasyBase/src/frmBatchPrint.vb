''' <summary>
''' Dialog that collects a start and end row from the grid assigned to Grid, which must be set
''' before the form loads. The radio choice sets the start row to the first row, the row after
''' Grid.Row, or a value the user types. Load limits both boxes to the grid's row count and defaults
''' the end to the last row. OK closes with DialogResult.OK, and the caller then reads the two
''' boxes.
''' </summary>
Friend Class frmBatchPrint

    Friend Grid As EasyGrid

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Equal rows are allowed; start 5 with end 3 is rejected.
        If NumericUpDown2.Value < NumericUpDown1.Value Then
            MsgBox("结束行必须大于等于起始行！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            NumericUpDown2.Focus()
            Exit Sub
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub EasyRadioButton1_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles EasyRadioButton1.ValueChanged
        ' The start box is editable only for choice 2; the other choices fill it in and lock it.
        If EasyRadioButton1.Value = 2 Then
            Me.lblStartRow.Enabled = True
            Me.NumericUpDown1.Enabled = True
        Else
            Me.lblStartRow.Enabled = False
            Me.NumericUpDown1.Enabled = False
            If EasyRadioButton1.Value = 0 Then
                Me.NumericUpDown1.Value = 1
            Else
                ' Grid.Row 4 gives a start of 5.
                Me.NumericUpDown1.Value = Grid.Row + 1
            End If
        End If
    End Sub

    Private Sub frmBatchPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        If Not EasyUser.IsDefaultLanguage Then
            EasyUser.SetFormLanguage("Basic.frmBatchPrint", Me)
            EasyRadioButton1.RadioButtons(0).Text = EasyUser.GetLanguageText("Basic.frmBatchPrint.GroupBox1.r1", "从第一行开始")
            EasyRadioButton1.RadioButtons(1).Text = EasyUser.GetLanguageText("Basic.frmBatchPrint.GroupBox1.r2", "从当前行开始")
            EasyRadioButton1.RadioButtons(2).Text = EasyUser.GetLanguageText("Basic.frmBatchPrint.GroupBox1.r3", "指定行")
        End If
        ' With 10 rows, both boxes top out at 10 and the end starts at 10, so the whole grid is
        ' covered by default.
        Me.NumericUpDown1.Maximum = Grid.Rows.Count
        Me.NumericUpDown2.Maximum = Grid.Rows.Count
        Me.NumericUpDown2.Value = Grid.Rows.Count
    End Sub
End Class
