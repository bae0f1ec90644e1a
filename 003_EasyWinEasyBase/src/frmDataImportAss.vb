' Imports rows from one sheet of an Excel workbook into t_SubMessage under the type held in
' TypeID. Picking a file fills the sheet list. Choosing a sheet rebuilds a grid that maps each
' header cell to a target column, "代码" or "名称". Import then reads the data rows inside one
' transaction and inserts, updates or rejects each row, then offers a report. TypeID has to be set
' before the form loads, because the load step uses it for permission checks and for the title.
Imports Easy.Win.EasyUser
Imports C1.C1Excel
Imports Easy.Win.DB
Imports Easy.Win.FC

Public Class frmDataImportAss
    ''' <summary>
    ''' Type id set by the caller. It is put straight into every query filter here, so all reads,
    ''' deletes and inserts apply only to records of this type.
    ''' </summary>
    Friend TypeID As String

    Private Sub frmDataImportAss_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.frmDataImport", Me)

        ' Overwrite is enabled only when the user has edit rights on this type, and the clear
        ' option only when the user has delete rights.
        chkOverWrite.Enabled = EasyUser.CheckEnabledAssistantClass(TypeID, Easy.Win.EasyUser.Operate1Enum.Edit, False, 0)
        rdoClear.Enabled = EasyUser.CheckEnabledAssistantClass(TypeID, Easy.Win.EasyUser.Operate1Enum.Delete, False, 0)

        '更新窗体标题
        Me.Text = EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.String1", "数据导入") & "-[" & CnnMain.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & TypeID & "'") & "]"

    End Sub

    Private Sub btnGetExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetExcelFile.Click
        Dim objFile As New OpenFileDialog
        objFile.Filter = "Excel文档(*.xls;*.xlsx)|*.xls;*.xlsx"
        Dim i As Integer


        ' A cancelled dialog leaves the file path, sheet list and grid unchanged.
        If objFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtImportFile.Text = objFile.FileName
            Dim book As New XlsBook(objFile.FileName)

            ' Clearing the items resets the selection to -1, so setting index 0 below always
            ' raises SelectedIndexChanged and rebuilds the column mapping for the first sheet.
            cmbSheet.Items.Clear()

            For i = 0 To book.SheetsCount - 1
                cmbSheet.Items.Add(book.SheetName(i))

            Next

            cmbSheet.SelectedIndex = 0
            cmbSheet.Enabled = True

            ' The workbook is opened only to read sheet names. The sheet handler and the import
            ' handler each reopen the file from txtImportFile.Text.
            book.Dispose()
            book = Nothing


        End If


        objFile.Dispose()
        objFile = Nothing

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click

        ' Only an empty path is rejected here. A path the workbook cannot open fails later, when
        ' the file is opened.
        If txtImportFile.Text = "" Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt1", "请先指定导入文件！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If


        Dim FSubType As String = ""
        Dim FID As Integer
        Dim FNumFormat As String
        Dim iColName, iColSubType As Integer
        Dim i As Integer
        Dim SQL As String
        Dim sErr As Integer
        Dim iInsertRow As Integer
        Dim sErrExcelRows As String
        Dim iUpdateRow As Integer = 0

        If rdoAppend.Checked = True Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt2", "确定导入并追加数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then
                Exit Sub
            End If
        ElseIf rdoClear.Checked = True Then
            '先验证数据是否可删除
            '判断数据权限
            Dim DataTable1 As DataTable
            Dim DataRow1 As DataRow
            ' In clear mode, every existing record of this type must pass AllowDelete before
            ' anything is deleted. The first refusal ends the import with no change made.
            DataTable1 = CnnMain.GetDataTable("Select FID from t_SubMessage Where FTypeID='" & TypeID & "' order by FCode")

            For Each DataRow1 In DataTable1.Rows
                If AllowDelete("t_SubMessage", CInt(DataRow1("FID")), True) = False Then
                    DataTable1.Dispose()
                    DataTable1 = Nothing

                    Exit Sub
                End If
            Next

            DataTable1.Dispose()
            DataTable1 = Nothing

            ' DefaultButton2 makes No the default, because this choice deletes all existing
            ' records of the type.
            If MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt3", "确定导入并清除已有数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' The numbering format is used only to generate codes when the sheet has no code column.
        ' "##" is the fallback when the type stores none.
        FNumFormat = CnnMain.GetSingleValue("Select FNumFormat from t_SubMesType Where FTypeID='" & TypeID & "'")
        If FNumFormat = "" Then
            FNumFormat = "##"
        End If

        ' FindRow returns a grid row index. That index is also the Excel column index, because the
        ' sheet handler adds one grid row per sheet column in order. A name column is required; a
        ' code column is optional and gives -1 when absent.
        iColName = EasyGrid1.FindRow("名称", 0, "FTargetColumn", False, True, True)
        If iColName = -1 Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt4", "导入数据中缺少关键数据") & "[名称]！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If


        Dim xlsBook As New XlsBook(txtImportFile.Text)
        iColSubType = EasyGrid1.FindRow("代码", 0, "FTargetColumn", False, True, True)

        ' Row 0 is the header. A sheet with only a header does nothing, shows no message, and
        ' falls through to dispose the workbook.
        If xlsBook.RowsCount(cmbSheet.SelectedIndex) > 1 Then
            ProgressBar1.Maximum = xlsBook.RowsCount(cmbSheet.SelectedIndex) - 1

            ' One transaction covers the clear-mode delete and every row's insert or update, so
            ' any exception undoes all of them together.
            CnnMain.BeginTrans()
            Try
                If rdoClear.Checked = True Then
                    CnnMain.Execute("Delete from t_SubMessage Where FTypeID='" & TypeID & "'")
                End If
                Dim ValidRowFlag As Boolean
                Dim IsUpdateFlag As Boolean
                For i = 1 To xlsBook.RowsCount(cmbSheet.SelectedIndex) - 1
                    ValidRowFlag = True
                    ' A row with a blank name, or a blank code when a code column is mapped, is
                    ' skipped. It is not counted in sErr and not listed in the report.
                    If iColSubType >= 0 AndAlso Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColSubType)) = "" Then
                        ValidRowFlag = False
                    End If
                    If Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColName)) = "" Then
                        ValidRowFlag = False
                    End If

                    If ValidRowFlag = True Then
                        IsUpdateFlag = False
                        If iColSubType >= 0 Then
                            ' An existing code becomes an update when overwrite is checked and a
                            ' failure otherwise.
                            If CnnMain.GetSingleValue("Select count(*) from t_SubMessage Where FTypeID='" & TypeID & "' And FCode='" & SQLEncode(Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColSubType))) & "'") > 0 Then
                                If chkOverWrite.Checked = True Then
                                    IsUpdateFlag = True
                                    ValidRowFlag = True
                                Else
                                    ValidRowFlag = False
                                End If
                            End If
                        End If
                        If ValidRowFlag = True Then
                            ' A name that already exists under this type fails the row, in update
                            ' mode too. This query also sees names inserted earlier in this same
                            ' run.
                            If CnnMain.GetSingleValue("Select count(*) from t_SubMessage Where FTypeID='" & TypeID & "' And FName='" & SQLEncode(Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColName))) & "'") > 0 Then
                                ValidRowFlag = False
                            End If

                            If ValidRowFlag = True Then
                                If IsUpdateFlag = True Then
                                    ' An update changes only FName and finds the record by type
                                    ' and code.
                                    CnnMain.Execute("Update t_SubMessage set FName='" & SQLEncode(Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColName))) & "' Where FTypeID='" & TypeID & "' And FCode='" & SQLEncode(Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColSubType))) & "'")
                                    iUpdateRow = iUpdateRow + 1
                                Else
                                    ' The new FID comes from GetDBKey in numeric mode, and Val
                                    ' turns the returned text into an integer.
                                    FID = Val(EasyUser.GetDBKey("t_submessage", "FID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", 1, "此代码已使用！"))
                                    If iColSubType >= 0 Then
                                        FSubType = Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColSubType))
                                    Else
                                        ' Without a code column, the code is generated from
                                        ' FNumFormat and limited to this type by the FTypeID
                                        ' filter.
                                        FSubType = EasyUser.GetDBKey("t_submessage", "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], "自动", FNumFormat, "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FTypeID='" & TypeID & "'", "", "此代码已使用！")
                                    End If

                                    SQL = "Insert Into t_SubMessage(FID,FTypeID,FCode,FName,FDisabled)" & "Values(" & FID & ",'" & TypeID & "','" & SQLEncode(FSubType) & "','" & SQLEncode(Trim(xlsBook.CellText(cmbSheet.SelectedIndex, i, iColName))) & "',0)"
                                    CnnMain.Execute(SQL)

                                    iInsertRow = iInsertRow + 1
                                End If
                            End If
                        End If

                        If Not ValidRowFlag Then
                            sErr = sErr + 1
                            ' i is zero-based and the header occupies sheet row 1, so the reported
                            ' row is i + 1. For example, failures at i = 2 and i = 4 give "3,5".
                            sErrExcelRows = sErrExcelRows & IIf(sErrExcelRows <> "", ",", "") & i + 1
                        End If
                    End If

                    ProgressBar1.Value = i
                    ProgressBar1.Refresh()
                Next


                ' Commit happens before any message, so the user's answer to the report prompt
                ' cannot affect the saved data.
                CnnMain.CommitTrans()

                Dim MsgBoxResultTmp As MsgBoxResult

                ' With overwrite on, the message splits the total into inserted and updated
                ' counts. Otherwise only the total and the failure count are shown.
                If chkOverWrite.Checked = True Then
                    MsgBoxResultTmp = MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt5", "成功导入") & (iInsertRow + iUpdateRow) & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt6", "条记录！") & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt7", "其中新增") & iInsertRow & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt8", "，更新") & iUpdateRow & "。" & IIf(sErr > 0, EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt10", "失败") & sErr & "！", "") & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt9", "是否查看导入报告？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Else
                    MsgBoxResultTmp = MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt5", "成功导入") & (iInsertRow + iUpdateRow) & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt6", "条记录！") & IIf(sErr > 0, EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt10", "失败") & sErr & "！", "") & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt9", "是否查看导入报告？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If

                If MsgBoxResultTmp = MsgBoxResult.Yes Then


                    ' The report receives the counts and the comma-separated failed row numbers
                    ' collected during the loop.
                    Dim frm As New frmDataImportReport
                    frm.InsertedCount = iInsertRow
                    frm.UpdatedCount = iUpdateRow
                    frm.FailCount = sErr
                    frm.FailExcelRows = sErrExcelRows
                    frm.Type = 1
                    frm.Overwrite = chkOverWrite.Checked
                    frm.ShowDialog()

                    frm.Dispose()
                    frm = Nothing

                End If

                ' DialogResult OK is set only on the success path, so the caller can tell a
                ' completed import from a close or a failure.
                Me.DialogResult = Windows.Forms.DialogResult.OK


                Me.Close()

            Catch ee As Exception
                ' After a rollback the form stays open, so the user can change options and retry.
                CnnMain.RollbackTrans()
                MsgBox("数据导入失败，信息：" & ee.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End Try


        End If
        ' This runs after both success and failure, because the Catch block does not rethrow. On
        ' success it runs after Close has already been requested.
        xlsBook.Dispose()
        xlsBook = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the mapping grid from the header row of the selected sheet. This sets the
    ''' grid-row-to-column correspondence that the import relies on.
    ''' </summary>
    Private Sub cmbSheet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSheet.SelectedIndexChanged
        Dim xlsBook As New XlsBook(txtImportFile.Text)

        Dim i As Integer

        With EasyGrid1
            ' Redraw is off while the grid is rebuilt, and Reset drops the previous sheet's
            ' mapping.
            .Redraw = False
            .Reset()

            Dim DataRow1 As EasyGrid.RowCollection.Row

            For i = 0 To xlsBook.ColumnsCount(cmbSheet.SelectedIndex) - 1

                DataRow1 = .Rows.Add()
                ' The source header is stored trimmed.
                DataRow1("FSourceColumn", True) = Trim(xlsBook.CellText(cmbSheet.SelectedIndex, 0, i))
                ' The compare uses the untrimmed cell text, so a header with surrounding spaces
                ' gets no target and must be mapped in the grid by hand.
                If xlsBook.CellText(cmbSheet.SelectedIndex, 0, i) = "代码" Then
                    DataRow1("FTargetColumn", True) = "代码"
                ElseIf xlsBook.CellText(cmbSheet.SelectedIndex, 0, i) = "名称" Then
                    DataRow1("FTargetColumn", True) = "名称"
                End If
                DataRow1 = Nothing


            Next

            .Redraw = True
            .ScrollToRow(0)
        End With

        xlsBook.Dispose()
        xlsBook = Nothing
    End Sub
End Class
