''' <summary>
''' Shows the result of a data import from counts and ID lists that the caller puts into the Friend
''' fields before showing the form. Load builds a localised summary and shows or hides controls to
''' match. With Overwrite the summary splits into inserted and updated counts; without it only the
''' total appears and the updated-data button is hidden. The view buttons open BaseManager modally
''' on SQLTableName filtered by FID In (list), so InsertedIDs and UpdatedIDs are placed straight
''' into an SQL IN clause and must read as a comma-separated ID list.
''' </summary>
Friend Class frmDataImportReport
	
    ''' <summary>
    ''' A value of 1 hides both view buttons regardless of the counts.
    ''' </summary>
    Friend [Type] As Short
	
	Friend InsertedCount As Integer
	Friend UpdatedCount As Integer
	Friend FailCount As Integer
	''' <summary>
	''' Shown verbatim under a heading, and only when FailCount is above zero.
	''' </summary>
	Friend FailExcelRows As String
	Friend InsertedIDs As String
    Friend UpdatedIDs As String
	Friend Overwrite As Boolean
	Friend SQLTableName As String

    Private Sub frmDataImportReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call EasyUser.SetSkin(Me)
        Call EasyUser.SetFormLanguage("Basic.frmImportDataReport", Me)
        If Overwrite Then
            ' + binds tighter than &, so the counts are summed before joining: 3 inserted, 2
            ' updated and 1 failed give "成功导入5条记录！其中新增3，更新2。失败1！" with the default texts.
            lblMsg.Text = EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt5", "成功导入") & InsertedCount + UpdatedCount & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt6", "条记录！") & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt7", "其中新增") & InsertedCount & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt8", "，更新") & UpdatedCount & "。" & IIf(FailCount > 0, EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt10", "失败") & FailCount & "！", "")
        Else
            lblMsg.Text = EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt5", "成功导入") & InsertedCount + UpdatedCount & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt6", "条记录！") & IIf(FailCount > 0, EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt10", "失败") & FailCount & "！", "")
            btnViewUpdatedData.Visible = False
        End If
        ' A zero count disables its button, so no query runs with an empty ID list.
        If InsertedCount = 0 Then
            btnViewInsertedData.Enabled = False
        End If
        If UpdatedCount = 0 Then
            btnViewUpdatedData.Enabled = False
        End If
        If FailCount > 0 Then
            txtFailExcelRows.Visible = True
            txtFailExcelRows.Text = EasyUser.GetLanguageText("Basic.frmImportDataReport.FailExcelRows", "导入失败的行：") & vbCrLf & FailExcelRows
        End If
        ' Checked last, so it overrides the visibility set above.
        If [Type] = 1 Then
            btnViewUpdatedData.Visible = False
            btnViewInsertedData.Visible = False
        End If
    End Sub
	
	
	
	Private Sub btnViewInsertedData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnViewInsertedData.Click
		Call BaseManager(SQLTableName, SQLTableName & ".FID In (" & InsertedIDs & ")", "", "", FormShowConstants.vbModal, Nothing, RetrieveAtOpenEnum.Retrieve, Nothing, Nothing, FormBorderStyle.Sizable, True, True)
	End Sub
	
	
	Private Sub btnViewUpdatedData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnViewUpdatedData.Click
        Call BaseManager(SQLTableName, SQLTableName & ".FID In (" & UpdatedIDs & ")", "", "", FormShowConstants.vbModal, Nothing, RetrieveAtOpenEnum.Retrieve, Nothing, Nothing, FormBorderStyle.Sizable, True, True)
	End Sub
	
	Private Sub btnClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClose.Click
		Me.Close()
	End Sub

End Class
