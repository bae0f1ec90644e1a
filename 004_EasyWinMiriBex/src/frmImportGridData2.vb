' Maps the columns of an Excel sheet onto the captions of the caller's grid, then copies the
' sheet's rows into that grid. The caller sets Grid, ColCaptionList, ColNameList and DataName
' before the form loads. Choosing a file fills the sheet list. Choosing a sheet lists its header
' cells as rows of GridDetail and matches them to targets. Named mapping schemes are kept in
' t_r_syspara under keys that begin with "MiriBex-Import-u-<DataName>-Proj-", and they can be
' loaded, saved and deleted. Import copies each visible data row through the mapping, saves the
' current scheme and closes the form.
Imports Easy.Win.EasyBase
Imports Easy.Win

Friend Class frmImportGridData2
    Friend Grid As Easy.Win.EasyGrid
    Friend ColCaptionList As String
    Friend ColNameList As String
    Friend DataName As String
    ''' <summary>
    ''' Captions split from ColCaptionList on "|"; a caption's position here is the index that
    ''' GetTargColIndex works from.
    ''' </summary>
    Dim Targ_Cols() As String

    Private Sub frmImportGridData2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Bill.frmGridDataImport", Me)
        If DataName <> "" Then
            Me.Text = Me.Text & "-" & DataName
        End If

        ' This must be filled before any sheet is chosen, because the sheet handler calls
        ' GetTargColIndex.
        Targ_Cols = Split(ColCaptionList, "|")
        GridDetail.Cols("FTargetColumn").ComboList = ColCaptionList

        ' The blank item at index 0 means "no scheme"; every handler treats SelectedIndex 0 or
        ' less as that case.
        cmbProj.Items.Add("")
        Dim tmpDT As DataTable
        Dim tmpDR As DataRow
        Dim tmpLen As Short = Len("MiriBex-Import-u-" & DataName & "-Proj-")
        ' SQL substring is 1-based, so the name starts at tmpLen + 1. For DataName "Order" the
        ' prefix "MiriBex-Import-u-Order-Proj-" is 29 long, and the name starts at 30.
        tmpDT = CnnMain.GetDataTable("Select substring(FKey," & tmpLen + 1 & ",len(FKey)-" & tmpLen & ") as FProjName from t_r_syspara Where FKey like 'MiriBex-Import-u-" & EasyFC.SQLEncode(DataName) & "-Proj-%'")
        For Each tmpDR In tmpDT.Rows
            cmbProj.Items.Add(tmpDR("FProjName"))
        Next
        cmbProj.SelectedIndex = 0
    End Sub

    Private Sub btnGetExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetExcelFile.Click
        Dim NewDlg As OpenFileDialog
        Dim iSheet As Integer

        NewDlg = New OpenFileDialog
        NewDlg.Filter = "Excel文档(*.xls;*.xlsx)|*.xls;*.xlsx"

        If NewDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtImportFile.Text = NewDlg.FileName
            ' The workbook is opened here only to read sheet names, and it is disposed at once.
            Dim NewBook As Easy.Win.EasyBase.XlsBook = New Easy.Win.EasyBase.XlsBook(NewDlg.FileName)
            cmbSheet.Items.Clear()
            For iSheet = 0 To NewBook.SheetsCount - 1
                cmbSheet.Items.Add(NewBook.SheetName(iSheet))
            Next
            ' Selecting the first sheet raises cmbSheet_SelectedIndexChanged, which builds the
            ' source column list.
            cmbSheet.SelectedIndex = 0
            cmbSheet.Enabled = True
            cmbProj.Enabled = True
            btnNewProj.Enabled = True
            btnSaveProj.Enabled = True
            btnDelProj.Enabled = True

            NewBook.Dispose()
            NewBook = Nothing
        End If

        NewDlg.Dispose()
        NewDlg = Nothing
    End Sub

    Private Sub cmbSheet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSheet.SelectedIndexChanged
        Dim NewBook As Easy.Win.EasyBase.XlsBook
        Dim iCol As Integer
        ' The handler also runs from cmbProj when no file is chosen yet, so it stops here until a
        ' file exists.
        If txtImportFile.Text = "" Then
            Exit Sub
        End If
        NewBook = New Easy.Win.EasyBase.XlsBook(txtImportFile.Text)

        GridDetail.Redraw = False
        GridDetail.Reset()
        Dim NewDR As Easy.Win.EasyGrid.RowCollection.Row
        ' Each header cell in sheet row 0 becomes one GridDetail row, so GridDetail row i stands
        ' for sheet column i; btnImport_Click relies on this.
        For iCol = 0 To NewBook.ColumnsCount(cmbSheet.SelectedIndex) - 1
            NewDR = GridDetail.Rows.Add
            NewDR("FSourceColumn", True) = Trim(NewBook.CellText(cmbSheet.SelectedIndex, 0, iCol))
            ' Auto-matches on exact caption text: with ColCaptionList "Code|Qty", a header "Qty"
            ' gets the target "Qty" and a header "Amount" stays blank.
            If GetTargColIndex(NewDR("FSourceColumn", True)) >= 0 Then
                NewDR("FTargetColumn", True) = NewDR("FSourceColumn", True)
            End If
            NewDR = Nothing
        Next
        GridDetail.Redraw = True
        GridDetail.ScrollToRow(0)

        NewBook.Dispose()
        NewBook = Nothing

        cmbProj.SelectedIndex = 0
    End Sub

    Private Sub cmbProj_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProj.SelectedIndexChanged
        Dim tmpStr As String
        If cmbProj.SelectedIndex > 0 Then
            tmpStr = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='MiriBex-Import-u-" & EasyFC.SQLEncode(DataName) & "-Proj-" & EasyFC.SQLEncode(cmbProj.Text) & "'")
            Dim i, j As Integer
            Dim Cols() As String
            Dim tmpCol, tmpTargCol As String
            Dim tmpRIndex As Integer
            ' A scheme saved with an empty value keeps the current mapping instead of clearing it.
            If tmpStr <> "" Then
                For i = 0 To GridDetail.Rows.Count - 1
                    GridDetail.Item(i, "FTargetColumn") = ""
                Next
                ' Stored pairs are separated by two tabs, and each pair holds source then target
                ' separated by one tab, for example "Code<tab>Code<tab><tab>Qty<tab>Qty".
                Cols = Split(tmpStr, vbTab & vbTab)
                For j = 0 To Cols.Length - 1
                    tmpCol = EasyFC.GetSubString(Cols(j), vbTab, 1)
                    tmpTargCol = EasyFC.GetSubString(Cols(j), vbTab, 2)
                    tmpRIndex = GridDetail.FindRow(tmpCol, 0, "FSourceColumn", False, True, True)
                    ' Source columns that the current sheet lacks are skipped.
                    If tmpRIndex >= 0 Then
                        GridDetail.Item(tmpRIndex, "FTargetColumn") = tmpTargCol
                    End If
                Next
            End If

            btnSaveProj.Enabled = True
            btnDelProj.Enabled = True
        Else
            btnSaveProj.Enabled = False
            btnDelProj.Enabled = False
            ' With no scheme selected, the mapping is rebuilt from the sheet headers by
            ' auto-matching.
            cmbSheet_SelectedIndexChanged(cmbSheet, e)
        End If
    End Sub

    Private Sub btnNewProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewProj.Click
        Dim tmpName As String
        tmpName = InputBox("方案名称", "新建方案")
        If tmpName = "" Then
            Exit Sub
        End If
        If cmbProj.Items.Contains(tmpName) Then
            MsgBox("方案已存在！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        cmbProj.Items.Add(tmpName)
        cmbProj.Text = tmpName
        ' An empty row is stored first; SaveProj then writes the mapping under the name that is
        ' now selected.
        EasyUser.SavePublicValue("MiriBex-Import-u-" & DataName & "-Proj-" & EasyFC.SQLEncode(tmpName), "")
        SaveProj()
    End Sub

    Private Sub btnSaveProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveProj.Click
        SaveProj()
    End Sub

    Private Sub SaveProj()
        ' A count of 1 means only the blank item exists, so a default scheme is created before the
        ' mapping is saved.
        If cmbProj.Items.Count = 1 Then
            cmbProj.Items.Add("默认方案")
            cmbProj.Text = "默认方案"
            EasyUser.SavePublicValue("MiriBex-Import-u-" & DataName & "-Proj-" & "默认方案", "")
        End If
        Dim i As Integer
        Dim tmpStr As String
        ' Nothing is written while the blank item is selected.
        If cmbProj.SelectedIndex > 0 Then
            tmpStr = ""
            For i = 0 To GridDetail.Rows.Count - 1
                If GridDetail.Item(i, "FTargetColumn") <> "" Then
                    ' Builds the same format that cmbProj_SelectedIndexChanged reads, and leaves
                    ' out rows with no target; rows Code->Code and Qty->Qty give
                    ' "Code<tab>Code<tab><tab>Qty<tab>Qty".
                    tmpStr = tmpStr & IIf(tmpStr <> "", vbTab & vbTab, "") & GridDetail.Item(i, "FSourceColumn") & vbTab & GridDetail.Item(i, "FTargetColumn")
                End If
            Next
            EasyUser.SavePublicValue("MiriBex-Import-u-" & DataName & "-Proj-" & EasyFC.SQLEncode(cmbProj.Text), tmpStr)
        End If
    End Sub

    Private Sub btnDelProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelProj.Click
        If cmbProj.SelectedIndex <= 0 Then
            Exit Sub
        End If
        If MsgBox("确定删除当前方案？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        CnnMain.Execute("Delete from t_r_syspara where FKey='MiriBex-Import-u-" & EasyFC.SQLEncode(DataName) & "-Proj-" & EasyFC.SQLEncode(cmbProj.Text) & "'")
        cmbProj.Items.RemoveAt(cmbProj.SelectedIndex)
        If cmbProj.Items.Count > 0 Then
            ' Returning to the blank item disables Save and Delete and rebuilds the auto mapping.
            cmbProj.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns -1 when no caption matches. Without ColNameList it returns the caption's position.
    ''' With ColNameList it takes the name at the same position and returns that name's column index
    ''' in Grid: for captions "Code|Qty", names "FCode|FQty" and "Qty", it looks up "FQty". Callers
    ''' use the result both as a match test and as the column to write into.
    ''' </summary>
    Private Function GetTargColIndex(ByVal name As String) As Integer
        Dim i As Integer
        For i = 0 To Targ_Cols.Length - 1
            If Targ_Cols(i) = name Then
                If ColNameList = "" Then
                    Return i
                Else
                    Return Grid.Cols.IndexOf(EasyFC.GetSubString(ColNameList, "|", i + 1), False)
                End If
            End If
        Next
        Return -1
    End Function


    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim i, j, k As Integer
        If txtImportFile.Text = "" Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt1", "请先指定导入文件！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If chkClear.Checked Then
            Grid.Rows.DeleteAll()
        End If
        Dim NewBook As Easy.Win.EasyBase.XlsBook
        NewBook = New Easy.Win.EasyBase.XlsBook(txtImportFile.Text)
        ' Row 0 holds the headers, so the sheet needs at least two rows to hold any data.
        If NewBook.RowsCount(cmbSheet.SelectedIndex) > 1 Then
            Dim IsAllowEditing As Boolean
            IsAllowEditing = Grid.AllowEditing
            ' Editing is turned off while rows are added in bulk, and the caller's setting is
            ' restored afterwards.
            Grid.AllowEditing = False
            ProgressBar1.Maximum = NewBook.RowsCount(cmbSheet.SelectedIndex) - 1
            ' Starts at 1 to skip the header row; hidden rows add no grid row but still move the
            ' progress bar.
            For k = 1 To NewBook.RowsCount(cmbSheet.SelectedIndex) - 1
                If NewBook.RowsVisible(cmbSheet.SelectedIndex, k) Then
                    Dim NewDR As Easy.Win.EasyGrid.RowCollection.Row
                    NewDR = Grid.Rows.Add
                    For i = 0 To GridDetail.Rows.Count - 1
                        If GridDetail.Item(i, "FSourceColumn") <> "" AndAlso GridDetail.Item(i, "FTargetColumn") <> "" Then
                            j = GetTargColIndex(GridDetail.Item(i, "FTargetColumn"))
                            If j >= 0 Then
                                ' i is the sheet column because GridDetail row i was built from
                                ' header column i, and j is the target index from GetTargColIndex.
                                NewDR(j, True) = NewBook.CellText(cmbSheet.SelectedIndex, k, i)
                            End If
                        End If
                    Next
                    NewDR = Nothing
                End If
                ProgressBar1.Value = k
                ProgressBar1.Refresh()
            Next
            Grid.AllowEditing = IsAllowEditing
        End If
        NewBook.Dispose()
        NewBook = Nothing
        ' The mapping is saved on every import, so a default scheme is created if none exists yet.
        SaveProj()
        Me.Close()
    End Sub
End Class
