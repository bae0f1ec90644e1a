''' <summary>
''' How the selected rows of a report are summed in the status bar: not at all, every numeric
''' column, or one chosen column. Kept per report as the local value
''' EasyReport-&lt;ReportID&gt;-SumSelection ("0", "1" or "2,&lt;column&gt;"), which the report reads when it
''' opens; the command's Checked and UserData follow it at once.
''' </summary>
Friend Class frmSumSelectionNumSet

    Friend Grid As EasyGrid
    Friend cmdSumSelectionNum As C1.Win.C1Command.C1Command
    Friend ReportID As String

    Private Sub frmSumSelectionNumSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Report.frmSumSelectionNumSet", Me)
        If Grid IsNot Nothing Then
            For i As Integer = 0 To Grid.Cols.Count - 1
                If Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric Then cmbColumn.Items.Add(Grid.Cols(i).Name)
            Next
        End If
        Dim Setting As String = EasyUser.ReadLocalValue("EasyReport-" & ReportID & "-SumSelection", "1")
        Select Case Strings.Left(Setting, 1)
            Case "0"
                rdoNone.Checked = True
            Case "2"
                rdoColumn.Checked = True
                cmbColumn.Text = Mid(Setting, 3)
            Case Else
                rdoAll.Checked = True
        End Select
        cmbColumn.Enabled = rdoColumn.Checked
    End Sub

    Private Sub rdoColumn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoColumn.CheckedChanged
        cmbColumn.Enabled = rdoColumn.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Setting As String
        If rdoNone.Checked Then
            Setting = "0"
        ElseIf rdoColumn.Checked AndAlso cmbColumn.Text <> "" Then
            Setting = "2," & cmbColumn.Text
        Else
            Setting = "1"
        End If
        EasyUser.SaveLocalValue("EasyReport-" & ReportID & "-SumSelection", Setting)
        If cmdSumSelectionNum IsNot Nothing Then
            cmdSumSelectionNum.Checked = Setting <> "0"
            cmdSumSelectionNum.UserData = IIf(Strings.Left(Setting, 1) = "2", Mid(Setting, 3), Nothing)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
