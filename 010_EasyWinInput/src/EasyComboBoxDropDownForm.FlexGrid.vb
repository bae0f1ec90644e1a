' Drop-down form that closes itself when the user picks from its grid or presses a button, with
' hovering moving the grid's current cell under the pointer.
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid

#End Region

''' <summary>
''' Summary description for EasyComboBoxDropDownForm.
''' </summary>
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Partial Public Class EasyComboBoxDropDownForm

#Region " Component Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#End Region

	''' <summary>
	''' A Tag of "s" is a one-shot flag that cancels only the next scroll and is then cleared.
	''' </summary>
	Private Sub FlexGrid1_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexGrid1.BeforeScroll
		If FlexGrid1.Tag = "s" Then
			e.Cancel = True
			FlexGrid1.Tag = Nothing
		End If
	End Sub

	Private Sub C1FlexGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid1.Click
		' Row 0 does not close the drop-down, while -1 (no current row) does.
		If FlexGrid1.Row > 0 Or FlexGrid1.Row = -1 Then
			Me.CloseDropDown()
		End If
	End Sub


	Private Sub FlexGrid1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid1.MouseMove
		' Because hovering sets Row, the Click handler sees the row under the pointer.
		FlexGrid1.Row = FlexGrid1.MouseRow
		FlexGrid1.Col = FlexGrid1.MouseCol
	End Sub

	Private Sub btnEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.CloseDropDown()
	End Sub

	Private Sub btnOpenSrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.CloseDropDown()
	End Sub
End Class
