' Lets the user build a cell expression in a text box and writes it back to the property grid row
' that is currently selected. On load, a list is filled with the functions stored in the t_r_ud_fc
' table. Operator buttons and list double-clicks put their text in place of the current selection,
' leaving the caret after the new text. OK copies the result into the grid's PropValue cell and
' runs the grid's after-edit handler; Cancel just closes.
Imports System.Windows.Forms
Imports Easy.Win.FC

Public Class frmReportStyle3_CellExpBuilder
    Inherits System.Windows.Forms.Form

    Friend ReportForm As FrmReportStyle3
    Friend col As Integer

    Private Sub frmReportStyle3_CellExpBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dt As DataTable
        ' Each entry is built as "<name(params)> description". The brackets are left out when
        ' FParas is empty, and a null description becomes empty. Rows come in FIndex order.
        dt = Cnn.GetDataTable("Select FFunctionDesc=FFunctionName+case when FParas<>'' then '('+FParas+')' else '' end,isnull(FDescript,'') as FDescript from t_r_ud_fc order by FIndex")
        For Each dr As DataRow In dt.Rows
            Me.lstFunction.Items.Add("<" & dr("FFunctionDesc") & "> " & dr("FDescript"))
        Next
        dt.Dispose()
        dt = Nothing
    End Sub

    Private Sub btnOperator1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnOperator10.Click, btnOperator9.Click, btnOperator8.Click, btnOperator7.Click, btnOperator6.Click, btnOperator5.Click, btnOperator4.Click, btnOperator3.Click, btnOperator2.Click, btnOperator11.Click, btnOperator12.Click, btnOperator1.Click

        Dim cursorIndex As Integer = Me.TextBox1.SelectionStart
        ' Replaces the selected text with the button caption. With "a+b", caret at 1 and nothing
        ' selected, "*" gives "a*+b" and the caret moves to 2.
        Me.TextBox1.Text = Me.TextBox1.Text.Substring(0, Me.TextBox1.SelectionStart) & sender.Text & Me.TextBox1.Text.Substring(Me.TextBox1.SelectionStart + Me.TextBox1.SelectionLength)
        Me.TextBox1.SelectionStart = cursorIndex + Len(sender.Text)
        Me.TextBox1.Focus()
    End Sub

    Private Sub btnOperator13_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnOperator13.Click, btnOperator14.Click
        Dim cursorIndex As Integer = Me.TextBox1.SelectionStart
        ' These two captions get a space on each side, so the caret moves past the caption length
        ' plus 2.
        Me.TextBox1.Text = Me.TextBox1.Text.Substring(0, Me.TextBox1.SelectionStart) & " " & sender.Text & " " & Me.TextBox1.Text.Substring(Me.TextBox1.SelectionStart + Me.TextBox1.SelectionLength)
        Me.TextBox1.SelectionStart = cursorIndex + Len(sender.Text) + 2
        Me.TextBox1.Focus()
    End Sub

    Private Sub lstFunction_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles lstFunction.DoubleClick
        Dim fcName As String
        Dim cursorIndex As Integer
        Dim index As Integer

        If Me.lstFunction.SelectedItem Is Nothing Then Exit Sub
        cursorIndex = Me.TextBox1.SelectionStart
        index = InStr(CStr(Me.lstFunction.SelectedItem), " ")
        If index > 0 Then
            ' Keeps the text before the first space, which is the "<name(params)>" token with its
            ' angle brackets.
            fcName = Mid(CStr(Me.lstFunction.SelectedItem), 1, InStr(CStr(Me.lstFunction.SelectedItem), " ") - 1)
        Else
            fcName = CStr(Me.lstFunction.SelectedItem)
        End If
        Me.TextBox1.Text = Me.TextBox1.Text.Substring(0, Me.TextBox1.SelectionStart) & fcName & Me.TextBox1.Text.Substring(Me.TextBox1.SelectionStart + Me.TextBox1.SelectionLength)
        ' The -1 puts the caret just before the closing ">". Inserting "<Sum(x)>" at 0 leaves the
        ' caret at 7.
        Me.TextBox1.SelectionStart = cursorIndex + Len(fcName) - 1
        Me.TextBox1.Focus()
    End Sub

    Private Sub brnEmpty_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles brnEmpty.Click
        Me.TextBox1.Text = ""
        Me.TextBox1.Focus()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Enter Then
            ' The Enter key is marked handled, so the text box does not act on it.
            e.Handled = True
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnOk.Click
        ' The value is written back only when it has changed, so an unchanged expression does not
        ' trigger the after-edit logic.
        If Me.TextBox1.Text <> ModReportDesign.PropForm.PropGrid.Item(ModReportDesign.PropForm.PropGrid.Row, "PropValue") Then
            ModReportDesign.PropForm.PropGrid.Item(ModReportDesign.PropForm.PropGrid.Row, "PropValue") = Me.TextBox1.Text
            ' Calls the grid's after-edit handler by hand with the current row and the PropValue
            ' column index. This makes a programmatic change go through the same steps as an edit
            ' made in the grid.
            ModReportDesign.PropForm.PropGrid_AfterEdit(ModReportDesign.PropForm.PropGrid, New C1.Win.C1FlexGrid.RowColEventArgs(ModReportDesign.PropForm.PropGrid.Row, ModReportDesign.PropForm.PropGrid.Cols("PropValue").Index))
        End If
        Me.Close()
    End Sub
End Class
