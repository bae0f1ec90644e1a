Imports Easy.Win.EasyPrint

Partial Module ModFunctionLibs

    ''' <summary>
    ''' IsHaveRelationBill for the bill's main table: ExcludeBillType is a SQL list of quoted
    ''' template IDs.
    ''' </summary>
    Friend Function IsHaveRelationBillInTable(ByVal TemplateID As String, ByVal TableName As String, ByVal BillID As Integer, ByRef RelationTemplateID As String, ByRef RelationDataName As String, ByVal IncludeDisabled As Boolean, ByVal ExcludeBillType As String) As Boolean
        Return HaveReleationBill(TemplateID, TableName, BillID, RelationTemplateID, RelationDataName, IncludeDisabled, ExcludeBillType)
    End Function

    ''' <summary>
    ''' Prints, previews or exports to PDF (ExportType) the bill on Form through print format
    ''' FormatID: BeforePrint may refuse, the format is filled from the bill and handed to EasyPrint.
    ''' </summary>
    Public Sub PrintBill(ByVal Form As BillManagerForm, ByVal FormatID As String, ByVal ExportType As ExportTypeEnum, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String)
        Dim e As New EventHandler.BeforePrintEventArgs
        e._DataWindow = Form.DataWindow1
        e._BillID = Val(Form.DataWindow1.CurDataID & "")
        e._TemplateID = Form.DataWindow1.TemplateID
        e._PrintFormatID = FormatID
        IEventHandler._BeforePrint(Form, e)
        If e.Cancel Then Exit Sub
        Dim PrintDW As DataWindow = GetPrintDataWindow(PrintTemplateClassEnum.Bill, Form.TemplateID, FormatID)
        Try
            SetPrintData(Form.DataWindow1, PrintDW)
            Select Case ExportType
                Case ExportTypeEnum.Preview
                    EasyPrint.Preview(PrintTemplateClassEnum.Bill, Form.TemplateID, FormatID, "", PrintDW)
                Case ExportTypeEnum.Print
                    EasyPrint.Print(PrintTemplateClassEnum.Bill, Form.TemplateID, FormatID, "", PrintDW, True)
                Case ExportTypeEnum.PDF
                    EasyPrint.ExportToPDF(PrintTemplateClassEnum.Bill, Form.TemplateID, FormatID, PrintDW, ShowSaveAsDialog, FileName)
            End Select
            If ExportType = ExportTypeEnum.Print AndAlso EasyPrint.PrinterNameSendTo <> "" Then
                EasyUser.WriteOperateLog("打印数据" & Form.DataWindow1.TemplateName & "[" & Form.DataWindow1.BaseItemValue(Form.DataWindow1.UserPrimaryKey) & "]到" & EasyFC.SQLEncode(EasyPrint.PrinterNameSendTo) & "，内码：" & Form.DataWindow1.CurDataID, LogTypeEnum.Print)
            End If
        Finally
            If PrintDW.ParentForm IsNot Nothing Then PrintDW.ParentForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Where an editor's list comes from, told by its source table and attach filter: a custom
    ''' query ("query:ID", QueryID the query), a basic data class (QueryID its class), the header
    ''' of bills (QueryID the template, or the bill type the filter names) or the lines of bills
    ''' (QueryID the template and grid ID, tab separated); -1 when none. Filter is the condition
    ''' the filter adds.
    ''' </summary>
    Public Function GetSrcDataStyle(ByVal TableName As String, ByVal AttachFilter As String, ByRef QueryID As String, ByRef Filter As String) As Easy.Win.EasyWhere.QueryTypeEnum
        TableName = Trim(TableName & "")
        AttachFilter = Trim(AttachFilter & "")
        Filter = AttachFilter
        If LCase(Strings.Left(AttachFilter, 6)) = "query:" Then
            QueryID = EasyFC.GetSubString(Mid(AttachFilter, 7), vbTab, 1)
            Filter = EasyFC.GetSubString(Mid(AttachFilter, 7), vbTab, 2)
            Return Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
        End If
        Select Case LCase(Strings.Left(AttachFilter, 7))
            Case "select ", "order b"
                Filter = ""
        End Select
        If LCase(Strings.Left(AttachFilter, 5)) = "list:" Then Filter = ""
        If TableName = "" Then Return CType(-1, Easy.Win.EasyWhere.QueryTypeEnum)
        Select Case LCase(TableName)
            Case "t_submessage", "t_itemgroup", "t_item"
                QueryID = TableName
                Return Easy.Win.EasyWhere.QueryTypeEnum.Basic
        End Select
        QueryID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'") & ""
        If QueryID <> "" Then Return Easy.Win.EasyWhere.QueryTypeEnum.Basic
        QueryID = CnnMain.GetSingleValue("Select FTemplateID from t_m_form Where FUpdateTableName='" & Replace(TableName, "'", "''") & "' And FClass=0") & ""
        If QueryID <> "" Then
            Dim BillType As String = Win.EasyBase.GetFilterValueFromSQLWhere(Filter, "FBillType")
            If BillType <> "" Then QueryID = Replace(BillType, "'", "")
            Return Easy.Win.EasyWhere.QueryTypeEnum.BillBase
        End If
        Dim r As DataRow = CnnMain.GetSingleRow("Select FTemplateID,FGridID from t_m_ctl_grid Where FUpdateTableName='" & Replace(TableName, "'", "''") & "'")
        If r IsNot Nothing Then
            QueryID = r("FTemplateID") & vbTab & r("FGridID")
            Return Easy.Win.EasyWhere.QueryTypeEnum.BillDetail
        End If
        QueryID = ""
        Return CType(-1, Easy.Win.EasyWhere.QueryTypeEnum)
    End Function

End Module
