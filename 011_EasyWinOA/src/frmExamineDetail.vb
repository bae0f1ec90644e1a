''' <summary>
''' Shows the examine rows for one file in a grid, using the shared connection Cnn; FileID must be
''' set before Load.
''' </summary>
Friend Class frmExamineDetail
    Friend FileID As String

    Private Sub frmExamineDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        GridExamines.Connection = Cnn
        GridExamines.Retrieve(FileID)
        ' Sizes columns and rows only after Retrieve, so the widths fit the loaded data.
        GridExamines.AutoSizeCols(False)
        GridExamines.AutoSizeRows()
    End Sub
End Class
