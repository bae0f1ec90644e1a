''' <summary>
''' Chooses the printers a list print goes to: every installed printer is listed with a check box,
''' those already in ModPrint.PrinterList checked. The caller reads the checked items of Lv.
''' </summary>
Friend Class frmPrinterList

    Private Sub frmPrinterList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Print.frmPrinterList", Me)
        Dim i As Integer
        For i = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
            Dim Name As String = System.Drawing.Printing.PrinterSettings.InstalledPrinters(i)
            Dim Item As ListViewItem = Lv.Items.Add(Name)
            Item.Checked = ModPrint.PrinterList.Contains(Name)
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
