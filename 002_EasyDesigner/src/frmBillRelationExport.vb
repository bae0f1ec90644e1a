' Exports chosen bill relation rows from the grid into a new Jet database file, and imports such
' files back. Export picks a path, deletes any existing file, then has ExportRel create an empty
' database with ADOX, build the t_m_Rel_BillSet table and copy matching rows from Cnn. On load the
' grid is bound to Cnn and filled, and a successful import refreshes it.
Option Strict Off
Option Explicit On
Imports Easy.Win
Public Class frmBillRelationExport

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim SaveDlg As SaveFileDialog
        Dim ExportFileName As String
        ' The proposed file name; DefaultExt adds .reldat when the user types a name without an
        ' extension.
        ExportFileName = "关联项"
        SaveDlg = New SaveFileDialog
        With SaveDlg
            .DefaultExt = "reldat"
            .FileName = ExportFileName
            .Filter = "关联项文件(*.reldat)|*.reldat|所有文件(*.*)|*.*"
            ' Cancelling disposes the dialog and leaves without touching any file.
            If .ShowDialog = DialogResult.OK Then
                ExportFileName = .FileName
                .Dispose()
                SaveDlg = Nothing
            Else
                .Dispose()
                SaveDlg = Nothing
                Exit Sub
            End If
        End With
        Try
            Dim fs As IO.FileInfo
            fs = New IO.FileInfo(ExportFileName)
            ' Any existing file is removed first because ADOX Catalog.Create fails when the target
            ' already exists. A failed delete, such as on a locked file, stops the export with a
            ' message.
            If fs.Exists Then
                fs.Delete()
            End If
            fs = Nothing
        Catch ex As Exception
            MsgBox("删除文件：" & ExportFileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' The success message shows only when ExportRel returns True, since ExportRel reports its
        ' own errors.
        If Me.ExportRel(ExportFileName) Then
            MsgBox("导出成功！", MsgBoxStyle.Information, "提示")
        End If
    End Sub
    Private Function ExportRel(ByVal FileName As String) As Boolean
        Try
            ' Creating the catalog writes an empty Jet database. Its connection is closed so the
            ' OleDB connection below can open the file.
            Dim Cat As New ADOX.CatalogClass()
            Cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            Cat.ActiveConnection.Close()
            Cat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            ' Leaving here returns the default False.
            Exit Function
        End Try
        Dim AccessCnn As EasyDBConnection = New EasyDBConnection(Easy.Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            AccessCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            AccessCnn.Open()
            ' The target table must exist before CopyData writes into it.
            Me.CreateRelTable(AccessCnn)
            Dim index As Integer
            For index = 0 To Grid.Rows.Count - 1
                If Grid.Rows(index).Selected Then
                    ' Builds a filter from each selected row, for example FTemplateID 'A'B' with
                    ' FType 2 gives FTemplateID='A''B' And FType=2. Quotes are doubled to fit the
                    ' SQL literal, and FType is inserted unquoted as a number.
                    Cnn.CopyData("t_m_Rel_BillSet", AccessCnn, "FTemplateID='" & Convert.ToString(Grid.Item(index, "FTemplateID", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)).Replace("'", "''") & "' And FType=" & Grid.Item(index, "FType", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                End If
            Next
            AccessCnn.Dispose()
            AccessCnn = Nothing
            ' Reached only after every copy succeeds. Any exception disposes the connection and
            ' returns False.
            ExportRel = True
        Catch ex As Exception
            AccessCnn.Dispose()
            AccessCnn = Nothing
            MsgBox("导出查询条件定义出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
    End Function

    Private Sub frmExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid reads from Cnn, the same connection that serves as the copy source in
        ' ExportRel.
        Grid.Connection = Cnn
        Grid.Retrieve()
    End Sub
    ''' <summary>
    ''' Backquotes delimit Jet identifiers. Creating the table fails if it already exists, but
    ''' ExportRel runs this only on a freshly created file.
    ''' </summary>
    Public Sub CreateRelTable(ByVal AccessCnn As EasyDBConnection)
        Dim SQLStr As String = "CREATE TABLE `t_m_Rel_BillSet` (`FTemplateID` VarChar (50) NOT NULL, `FRelTemplateID` VarChar (50) NOT NULL, " & _
        "`FRelFieldName` VarChar (50) NOT NULL, " & _
        "`FGridID` Long NOT NULL, `FText` VarChar (255) NULL, `FDispGridID` Long NULL, `FOrder` Long NULL, `FComment` VarChar (255) NULL," & _
        "`FClass` VarChar(50) NULL," & _
        "`FRemoveComFilter` BIT NULL," & _
        "`FFilter` VarChar (255) NULL," & _
        "`FType` Long NULL, `FVisible` Bit NOT NULL)"
        AccessCnn.Execute(SQLStr)
    End Sub

    Private Sub ckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckAll.Click
        Dim index As Integer
        For index = 0 To Grid.Rows.Count - 1
            ' Every row takes the checkbox state, so one click selects or clears all rows.
            Grid.Rows(index).Selected = ckAll.Checked
        Next
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim ImportDlg As OpenFileDialog = New OpenFileDialog
        With ImportDlg
            .Multiselect = False
            .Filter = "关联项文件(*.reldat)|*.reldat|所有文件(*.*)|*.*"
            If .ShowDialog = DialogResult.OK Then
                If ImportRelDataSet(.FileName) Then
                    ' The grid is reloaded only after a successful import, so the imported rows
                    ' appear.
                    Grid.Retrieve()
                    MsgBox("导入成功！", MsgBoxStyle.Information, "提示")
                End If
                .Dispose()
                ImportDlg = Nothing
                System.GC.Collect()
            Else
                .Dispose()
                ImportDlg = Nothing
            End If
        End With
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub


End Class
