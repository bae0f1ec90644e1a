' Lets the user choose a grid's data source as plain SQL, a stored procedure or a query ID, all
' held in one prefixed string. The caller sets SourceString first. Load decodes the prefix to fill
' the matching control and radio value. ValueChanged shows only the control for the selected mode.
' OK writes the choice back into SourceString and returns DialogResult OK.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports Easy.Win.DB
Imports Easy.Win.EasyReport
Imports Easy.Win.Input
Public Class frmReportStyle3_GridSrc
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

#End Region

    ''' <summary>
    ''' Holds "storedprocedure:" plus a name, "queryid:" plus an ID, or anything else, which is
    ''' treated as plain SQL.
    ''' </summary>
    Friend SourceString As String

    Private Sub frmReportStyle3_GridSrc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmbSpList.Connection = Cnn
        Me.cmbQueryID.Connection = Cnn
        ' The prefix match ignores case: "StoredProcedure:spA" lowercases its first 16 characters
        ' to the prefix, and Mid from 17 gives "spA".
        If LCase(Microsoft.VisualBasic.Strings.Left(SourceString, 16)) = "storedprocedure:" Then
            Me.cmbSpList.Text = Mid(SourceString, 17)
            Me.EasyRadioButton1.Value = 1
        ElseIf LCase(Microsoft.VisualBasic.Strings.Left(SourceString, 8)) = "queryid:" Then
            Me.cmbQueryID.Text = Mid(SourceString, 9)
            Me.EasyRadioButton1.Value = 2
        Else
            txtSQL.Text = SourceString
            Me.EasyRadioButton1.Value = 0
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim sType As Object = Me.EasyRadioButton1.Value
        If sType = 0 Then
            ' Replace removes tab characters anywhere in the text, not only at the ends.
            SourceString = Replace(Trim(txtSQL.Text), Chr(9), "")
        ElseIf sType = 1 Then
            SourceString = "storedprocedure:" & Replace(Trim(cmbSpList.Text), Chr(9), "")
        ElseIf sType = 2 Then
            SourceString = "queryid:" & Replace(Trim(cmbQueryID.Text), Chr(9), "")
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub EasyRadioButton1_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles EasyRadioButton1.ValueChanged
        Dim nType As Object = Me.EasyRadioButton1.Value
        ' Only the SQL mode shows the test button.
        If nType = 0 Then
            txtSQL.Visible = True
            Me.cmbSpList.Visible = False
            Me.cmbQueryID.Visible = False
            btnTestSQL.Visible = True
        ElseIf nType = 1 Then
            txtSQL.Visible = False
            Me.cmbSpList.Visible = True
            Me.cmbQueryID.Visible = False
            btnTestSQL.Visible = False
        ElseIf nType = 2 Then
            txtSQL.Visible = False
            Me.cmbSpList.Visible = False
            Me.cmbQueryID.Visible = True
            btnTestSQL.Visible = False
        End If
    End Sub

    Private Sub btnTestSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestSQL.Click
    End Sub

End Class
