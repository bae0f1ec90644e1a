''' <summary>
''' Reports the outcome of a data import, using counts, failed Excel rows and ID lists that the
''' caller assigns to the Friend fields before the form loads. On load it builds a localized summary
''' and enables, disables or hides the view buttons. Each view button opens a modal bill list
''' filtered to the inserted or updated records by FBillID.
''' </summary>
Friend Class frmDataImportReport
    Inherits System.Windows.Forms.Form
    Friend InsertedCount As Integer
    Friend UpdatedCount As Integer
    Friend FailCount As Integer
    Friend FailExcelRows As String
    ''' <summary>
    ''' InsertedIDs and UpdatedIDs are placed verbatim inside an SQL "In (...)" clause, so they are
    ''' expected to hold FBillID values separated by commas.
    ''' </summary>
    Friend InsertedIDs As String
    Friend UpdatedIDs As String
    Friend Overwrite As Boolean
    Friend TemplateID As String
    Friend SQLTableName As String

    Private Sub frmDataImportReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call EasyUser.SetSkin(Me)
        Call EasyUser.SetFormLanguage("Basic.frmImportDataReport", Me)

        '显示报告
        If Overwrite Then
            ' In VB, + binds tighter than &, so the total is added before concatenation. For
            ' example, 3 inserted and 2 updated reads as 5 records, 3 new and 2 updated. The
            ' failure text is appended only when FailCount is above zero.
            lblMsg.Text = EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt5", "成功导入") & InsertedCount + UpdatedCount & _
                EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt6", "条记录！") & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt7", "其中新增") & InsertedCount & _
                EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt8", "，更新") & UpdatedCount & "。" & _
                IIf(FailCount > 0, EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt10", "失败") & FailCount & "！", "")
        Else
            lblMsg.Text = EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt5", "成功导入") & InsertedCount + UpdatedCount & _
            EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt6", "条记录！") & IIf(FailCount > 0, EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt10", "失败") & FailCount & "！", "")
            ' Without overwrite, the summary omits the new/updated breakdown and the updated-data
            ' button is hidden.
            btnViewUpdatedData.Visible = False
        End If

        ' A view button with no matching records is disabled, which keeps an empty ID list out of
        ' its filter.
        If InsertedCount = 0 Then btnViewInsertedData.Enabled = False
        If UpdatedCount = 0 Then btnViewUpdatedData.Enabled = False

        If FailCount > 0 Then
            txtFailExcelRows.Visible = True
            txtFailExcelRows.Text = EasyUser.GetLanguageText("Basic.frmImportDataReport.FailExcelRows", "导入失败的行：") & vbNewLine & FailExcelRows
        End If
    End Sub

    Private Sub btnViewInsertedData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewInsertedData.Click
        ' Shows the template's bills whose FBillID appears in InsertedIDs, skipping the filter
        ' dialog.
        Call BillList(FormShowConstants.vbModal, Nothing, TemplateID, SQLTableName & ".FBillID In (" & InsertedIDs & ")", "新增", RetrieveAfterOpenEnum.NotShowFilterDialog, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub

    Private Sub btnViewUpdatedData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewUpdatedData.Click
        Call BillList(FormShowConstants.vbModal, Nothing, TemplateID, SQLTableName & ".FBillID In (" & UpdatedIDs & ")", "更新", RetrieveAfterOpenEnum.NotShowFilterDialog, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True, True)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Call Close()
    End Sub
End Class
