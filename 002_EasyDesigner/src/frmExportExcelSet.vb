''' <summary>
''' The Excel model of a document type (the Excel counterpart of frmDesignDocModel): the workbook
''' the data are written into (t_OA_Files of the document type) and, per cell or range, the
''' source field or expression written there (t_OA_Files_Fields; FMultiLine for the detail rows).
''' The source fields offered are those of the document's source (SrcType/SrcID: bill, report,
''' basic data or query).
''' </summary>
Public Class frmExportExcelSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DocInfoID identifies the document type whose workbook is edited. It selects the t_OA_Files
    ''' row at load and on update, so it must be set before the form loads.
    ''' </summary>
    Friend DocInfoID As String
    ''' <summary>
    ''' SrcType chooses which field query SourceFields builds. SrcID is the template, query or
    ''' item-class ID passed to that query.
    ''' </summary>
    Friend SrcType As Object
    Friend SrcID As Object

    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents Grid As Easy.Win.EasyGrid
    Friend WithEvents cmbSrcField As Easy.Win.Input.EasyComboBox
    ''' <summary>
    ''' FileID stays empty until a t_OA_Files row exists for DocInfoID. While it is empty, Add is
    ''' refused, and it is filled by Load or by the first workbook selection.
    ''' </summary>
    Private FileID As String

    Public Sub New()
        ' Top is passed to AddLine and later becomes the height of the header panel.
        Dim Top As Integer = 8
        Dim Head As New System.Windows.Forms.Panel
        Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtFileName = ModReportData.AddLine(Head, "Excel模板：", New System.Windows.Forms.TextBox, Top, 420)
        Me.txtFileName.ReadOnly = True
        Me.btnSelectFile = New System.Windows.Forms.Button
        Me.btnSelectFile.Text = "选择..."
        Me.btnSelectFile.Location = New System.Drawing.Point(550, 7)
        Head.Controls.Add(Me.btnSelectFile)
        Head.Height = Top
        Me.Grid = New Easy.Win.EasyGrid
        Me.Grid.Name = "Grid"
        ' Load later calls Retrieve(FileID), which goes with the '@' in this filter, so the grid
        ' shows only the cell mappings of this workbook, ordered by FIndex.
        ModReportData.SetupGrid(Me.Grid, "t_OA_Files_Fields", "Select * from t_OA_Files_Fields Where FFileID='@' Order by FIndex")
        ModReportData.AddCol(Me.Grid, "FFileID", "文件", , 60, True, False)
        ModReportData.AddCol(Me.Grid, "FIndex", "顺序", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True, False)
        ModReportData.AddCol(Me.Grid, "FFieldName", "单元格", , 90)
        ModReportData.AddCol(Me.Grid, "FSrcField", "来源字段", , 110)
        ModReportData.AddCol(Me.Grid, "FSrcFieldDesc", "字段说明", , 110)
        ModReportData.AddCol(Me.Grid, "FExpression", "表达式", , 150)
        ModReportData.AddCol(Me.Grid, "FMultiLine", "明细", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 40)
        ModReportData.AddCol(Me.Grid, "FStopField", "结束列", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 50)
        ' FDataType offers the values 1 to 4, and new rows start at 1.
        ModReportData.AddCol(Me.Grid, "FDataType", "数据类型", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 60, , , "1|2|3|4").DefaultValue = "1"
        ' This single combo is given its source query in Load, installed there as the FSrcField
        ' editor, and read again in Grid_ItemChanged for the caption.
        Me.cmbSrcField = New Easy.Win.Input.EasyComboBox
        Me.cmbSrcField.TextField = "FName"
        Me.cmbSrcField.ValueField = "FField"
        Dim Body As System.Windows.Forms.Panel = ModReportData.GridWithButtons(Me.Grid, _
            ModReportData.NewButton("btnAdd", "添加", AddressOf btnAdd_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnSave", "保存", AddressOf btnSave_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click))
        Body.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(Body)
        ' Body is added before Head. WinForms docks the last-added control first, so Head takes
        ' the top strip and Body fills the rest of the form.
        Me.Controls.Add(Head)
        Me.ClientSize = New System.Drawing.Size(760, 420)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.Text = "Excel导出设置"
    End Sub

    ''' <summary>The fields of the document's source: FField the stored name, FName its caption.</summary>
    Private Function SourceFields() As String
        ' The ID is escaped once here because it is concatenated into every branch below.
        Dim ID As String = Easy.Win.EasyFC.SQLEncode(ModReportData.CellText(SrcID))
        ' Val of an empty SrcType is 0. Any type other than the three named cases falls to the
        ' item-class branch.
        Select Case CInt(Val(ModReportData.CellText(SrcType)))
            Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                ' Bill fields are the header controls (using the label text when FDescript is
                ' empty) joined with the grid columns of the same template by FGridID, all
                ' returned as one FField/FName list.
                Return "Select FFieldName as FField,case when FDescript<>'' then FDescript else FLabelText end as FName from t_m_ctl_base Where FTemplateID='" & ID & "'" & _
                       " Union All Select b.FFieldName,b.FCaption from t_m_ctl_grid a Inner Join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID And a.FGridID=b.FGridID Where a.FTemplateID='" & ID & "'"
            Case Easy.Win.EasyWhere.QueryTypeEnum.Report
                ' The report and custom-query branches differ only in FQueryType (0 and 1). In
                ' both, an alias takes the place of the field name when it is set.
                Return "Select case when FFieldAlias<>'' then FFieldAlias else FFieldName end as FField,FCaption as FName from t_r_sql_query_field Where FQueryType=0 And FQueryID='" & ID & "' Order by FIndex"
            Case Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                Return "Select case when FFieldAlias<>'' then FFieldAlias else FFieldName end as FField,FCaption as FName from t_r_sql_query_field Where FQueryType=1 And FQueryID='" & ID & "' Order by FIndex"
            Case Else
                Return "Select FSQLColumnName as FField,FName from t_ItemPropDesc Where FItemClassID='" & ID & "' Order by FIndex"
        End Select
    End Function

    Private Sub frmExportExcelSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only one workbook row is read per document type. If no row is found, FileID and the file
        ' name stay empty.
        Dim Row As DataRow = Cnn.GetSingleRow("Select FFileID,FFileName from t_OA_Files Where FDocInfoID='" & Easy.Win.EasyFC.SQLEncode(DocInfoID) & "'")
        If Row IsNot Nothing Then
            FileID = ModReportData.CellText(Row("FFileID"))
            Me.txtFileName.Text = ModReportData.CellText(Row("FFileName"))
        End If
        Me.Grid.Connection = Cnn
        ' New grid rows take this FFileID by default, so they belong to the workbook.
        Me.Grid.Cols("FFileID").DefaultValue = FileID
        Me.Grid.Retrieve(FileID)
        Me.cmbSrcField.Connection = Cnn
        Me.cmbSrcField.SourceString = SourceFields()
        ' The editor is attached only after its SourceString is set.
        Me.Grid.Cols("FSrcField").Editor = Me.cmbSrcField
    End Sub

    ''' <summary>Stores the chosen workbook as the model of the document type.</summary>
    Private Sub btnSelectFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Dim ofd As New System.Windows.Forms.OpenFileDialog
        ofd.Filter = "Excel文件(*.xls;*.xlsx)|*.xls;*.xlsx|所有文件(*.*)|*.*"
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Content() As Byte = IO.File.ReadAllBytes(ofd.FileName)
            Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
            Paras.Add("@Name", IO.Path.GetFileName(ofd.FileName), SqlDbType.NVarChar)
            ' The entire file content goes into the database as one Image parameter.
            Paras.Add("@Content", Content, SqlDbType.Image)
            Paras.Add("@Ext", IO.Path.GetExtension(ofd.FileName), SqlDbType.NVarChar)
            Paras.Add("@Length", Content.Length, SqlDbType.Int)
            Paras.Add("@DocInfoID", DocInfoID, SqlDbType.NVarChar)
            ' The first selection inserts a row with a new GUID as its file ID. Later selections
            ' replace the content of the document type's existing row and keep FileID.
            If FileID = "" Then
                FileID = System.Guid.NewGuid.ToString
                Paras.Add("@FileID", FileID, SqlDbType.NVarChar)
                Paras.Add("@UserID", CStr(UserID), SqlDbType.NVarChar)
                Cnn.Execute("Insert into t_OA_Files(FFileName,FFileContent,FFileExtension,FFileLength,FDocInfoID,FFileID,FCreatorID,FFileType,FCreateTime) " & _
                            "Values(@Name,@Content,@Ext,@Length,@DocInfoID,@FileID,@UserID,'excel',getdate())", Paras)
                ' The default and every row already in the grid are set to the new ID, so they are
                ' saved under it.
                Me.Grid.Cols("FFileID").DefaultValue = FileID
                For i As Integer = 0 To Me.Grid.Rows.Count - 1
                    Me.Grid.Item(i, "FFileID") = FileID
                Next
            Else
                Cnn.Execute("Update t_OA_Files Set FFileName=@Name,FFileContent=@Content,FFileExtension=@Ext,FFileLength=@Length Where FDocInfoID=@DocInfoID", Paras)
            End If
            Me.txtFileName.Text = IO.Path.GetFileName(ofd.FileName)
        End If
        ofd.Dispose()
    End Sub

    Private Sub Grid_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles Grid.ItemChanged
        ' A picked source field brings its caption along.
        If e.Col = Me.Grid.Cols.IndexOf("FSrcField", True) AndAlso Me.cmbSrcField.Field("FName") IsNot Nothing Then
            Me.Grid.Item(e.Row, "FSrcFieldDesc") = Me.cmbSrcField.Field("FName")
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' New mapping rows take their FFileID from FileID, so a workbook must be chosen first.
        If FileID = "" Then
            MsgBox("请先选择Excel模板！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        Me.Grid.Rows.Insert()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The guard makes Delete do nothing on an empty grid.
        If Me.Grid.Rows.Count > 0 Then Me.Grid.Rows.Delete()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The success message appears only when Update returns True.
        If Me.Grid.Update() Then MsgBox("保存成功！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
