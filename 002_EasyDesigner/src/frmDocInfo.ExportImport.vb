' Exports the document-info tree to a Jet/Access file with the .docinfo extension and imports it
' back, alongside editor handlers that copy control values into the DocInfo and StepInfo objects
' kept in tree-node Tags. Export creates a new database, builds six tables in it, then uses
' CopyData to copy rows from the main connection Cnn; for folder nodes, ExportChild walks the
' descendants recursively, and t_ImportType records whether everything or one subtree was written.
' Import hands the file to ImportDocInfo and then rebuilds the tree with LoadChild. The edit
' handlers return early while IsLoading is set, and otherwise enable cmdSave, which serves as the
' unsaved-changes flag that export, import and model setup refuse to run under.
Imports Easy.Win
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports Easy.Win.Input
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Designer.ModMain
Imports C1.Win.C1Command

Partial Public Class frmDocInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Settings for one approval step. Handlers locate a step by using tvwStep.SelectedNode.Index
    ''' as its position in DocInfo.StepInfos, so list order and step-node order must agree.
    ''' </summary>
    Private Class StepInfo
        Public Name As String
        Public MustProc As Boolean
        Public MustProcConditionSQL As String
        Public MustProcConditionDesc As String
        Public OptionalStep As Boolean
        Public IntoDoc As Boolean
        Public CheckStateInto As String
        Public CheckerInto As String
        Public CheckCommentInto As String
        Public CheckDateInto As String
        Public CheckerIDInto As String
        Public MultiProc As Boolean
        Public Orgnize() As String      '一个步的多个组织机构
        Public DirectlyLeader As Boolean
    End Class
    ''' <summary>
    ''' Per-node configuration object stored in each tvwDocInfo node's Tag; the handlers below cast
    ''' SelectedNode.Tag to this type and change it in place, so edits live only in memory until
    ''' saved.
    ''' </summary>
    Private Class DocInfo
        Public IsNew As Boolean
        ''' <summary>
        ''' A new instance defaults to the bill-template source type.
        ''' </summary>
        Public SrcType As Easy.Win.EasyWhere.QueryTypeEnum = Easy.Win.EasyWhere.QueryTypeEnum.BillBase
        Public SrcID As String
        ''' <summary>
        ''' Untyped list; every item is cast back to StepInfo when read, so only StepInfo objects
        ''' may be added.
        ''' </summary>
        Public StepInfos As New ArrayList
        Public FinalIntoDoc As Boolean
        Public FinalStateIntoField As String
        Public FinalCheckerIntoField As String
        Public FinalCheckDateIntoField As String
        Public FinalCheckerIDIntoField As String
        Public FinalCheckCommentIntoField As String
        Public FilterFieldName As String
        Public FilterFieldType As Easy.Win.EasyFC.FieldType
        Public AttachFilter As String
    End Class


    ''' <summary>
    ''' Starts dragging the node under the mouse pointer rather than e.Item, selecting it first; the
    ''' TreeNode itself is the drag data, with the Move effect.
    ''' </summary>
    Private Sub tvwDocInfo_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwDocInfo.ItemDrag
        '获取拖动开始的节点
        Dim ptThePoint As Point = sender.PointToClient(Control.MousePosition)
        ' sender is typed Object, so PointToClient and GetNodeAt are late-bound calls. If no node
        ' lies under the pointer, the assignment below clears the selection and the Nothing check
        ' then skips the drag.
        Dim DragingNode As TreeNode = sender.GetNodeAt(ptThePoint.X, ptThePoint.Y)
        '如果不是当前选择的节点，则使之成为当前选择的节点
        If Not (tvwDocInfo.SelectedNode Is DragingNode) Then
            tvwDocInfo.SelectedNode = DragingNode
        End If
        '在拖动开始的节点不为空的时候(这里必须判断，可以不是当前节点，但一定要有节点！)
        If Not (tvwDocInfo.SelectedNode Is Nothing) Then
            '执行拖放
            tvwDocInfo.DoDragDrop(tvwDocInfo.SelectedNode, DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' Opens a designer for the document model and requires the current data to be saved first.
    ''' Word-type documents ("word" or "wordexport") get frmDesignDocModel, and every other type
    ''' gets frmExportExcelSet; both receive the doc info ID, the source type and a source ID.
    ''' </summary>
    Private Sub btnSetDocModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetDocModel.Click
        If Me.cmdSave.Enabled Then
            MsgBox("请先保存数据！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        If Me.cmbDocType.SelectedValue = "word" OrElse Me.cmbDocType.SelectedValue = "wordexport" Then
            Dim f As New frmDesignDocModel()
            With f
                .DocInfoID = Me.txtDocInfoID.Text
                .SrcType = Me.rdoSrcType.Value
                ' The source ID comes from the combo that matches the source type; value 13 reads
                ' the item class from cmbBasic, exactly as Basic does, and any unlisted type
                ' leaves SrcID unset.
                Select Case Me.rdoSrcType.Value
                    Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                        .SrcID = Me.cmbBillTemplate.Field("FTemplateID")
                    Case Easy.Win.EasyWhere.QueryTypeEnum.Report
                        .SrcID = Me.cmbReport.Field("FReportID")
                    Case Easy.Win.EasyWhere.QueryTypeEnum.Basic
                        .SrcID = Me.cmbBasic.Field("FItemClassID")
                    Case 13
                        .SrcID = Me.cmbBasic.Field("FItemClassID")
                    Case Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                        .SrcID = Me.cmbQuery.Field("FQueryID")
                End Select
                Try
                    ' The size is restored from registry settings stored under the product name
                    ' and the dialog's name, with defaults of 1140 by 700; if a stored value is
                    ' not numeric, the empty Catch keeps the designer size.
                    .Width = CInt(GetSetting(Application.ProductName, .Name, "Width", 1140))
                    .Height = CInt(GetSetting(Application.ProductName, .Name, "Height", 700))
                Catch ex As Exception

                End Try
                .WindowState = CInt(GetSetting(Application.ProductName, .Name, "WindowState", FormWindowState.Normal))
                .ShowDialog()
            End With
            ' ShowDialog does not dispose the form when it closes, so it is released explicitly
            ' after the modal session.
            f.Dispose()
            f = Nothing
        Else
            Dim f As New frmExportExcelSet
            f.DocInfoID = Me.txtDocInfoID.Text
            f.SrcType = Me.rdoSrcType.Value
            Select Case Me.rdoSrcType.Value
                Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                    f.SrcID = Me.cmbBillTemplate.Field("FTemplateID")
                Case Easy.Win.EasyWhere.QueryTypeEnum.Report
                    f.SrcID = Me.cmbReport.Field("FReportID")
                Case Easy.Win.EasyWhere.QueryTypeEnum.Basic
                    f.SrcID = Me.cmbBasic.Field("FItemClassID")
                Case 13
                    f.SrcID = Me.cmbBasic.Field("FItemClassID")
                Case Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery
                    f.SrcID = Me.cmbQuery.Field("FQueryID")
            End Select
            f.ShowDialog()
            f.Dispose()
            f = Nothing
        End If
    End Sub

    Private Sub chkDirectlyLeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDirectlyLeader.CheckedChanged
        If IsLoading Then Exit Sub
        ' Requires both a selected document node and a selected step node; the step object is
        ' taken from the document's list at the step node's index.
        Dim StepInfo As StepInfo = CType(CType(Me.tvwDocInfo.SelectedNode.Tag, DocInfo).StepInfos(Me.tvwStep.SelectedNode.Index), StepInfo)
        StepInfo.DirectlyLeader = Me.chkDirectlyLeader.Checked
        Me.cmdSave.Enabled = True
    End Sub

    '导出
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        ' Export reads straight from the database through Cnn, not from the in-memory DocInfo
        ' objects, so unsaved edits would be missing from the file.
        If Me.cmdSave.Enabled Then
            MsgBox("请先保存所做的修改！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        '获取导出类型
        Dim Type As Int16
        Dim dlgE As frmExportType = New frmExportType
        If dlgE.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' RadioButton1 means export everything (1) and the other choice means only the
            ' selected node (2); cancelling leaves Type at its default of 0, which stops below.
            Type = CType(IIf(dlgE.RadioButton1.Checked, 1, 2), Int16)
        End If
        dlgE.Dispose()
        dlgE = Nothing
        If Type = 0 Then Exit Sub
        '获取要导出数据到的access文件
        Dim fileDlg As SaveFileDialog = New SaveFileDialog
        fileDlg.Filter = "业务信息文件(*.docinfo)|*.docinfo"
        If Type = 1 Then
            fileDlg.FileName = "全部业务信息"
        Else
            ' For a single-node export, the suggested file name is the node's caption.
            fileDlg.FileName = tvwDocInfo.SelectedNode.Text
        End If
        Dim FileName As String = ""
        If fileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FileName = fileDlg.FileName
        End If
        fileDlg.Dispose()
        fileDlg = Nothing
        If FileName = "" Then Exit Sub
        '先删除文件
        Try
            ' ADOX Catalog.Create cannot overwrite an existing database, so any file already at
            ' that path is deleted first.
            If System.IO.File.Exists(FileName) Then
                System.IO.File.Delete(FileName)
            End If
        Catch ex As Exception
            MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        '创建数据文件
        Try
            Dim AccessCatalog As New ADOX.Catalog
            ' Creates an empty Jet 4.0 database, then closes its connection so the file is free to
            ' be reopened through EasyDBConnection below.
            AccessCatalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            AccessCatalog.ActiveConnection.Close()
            AccessCatalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        '创建数据结构
        Dim AccessCnn As Win.EasyDBConnection = New Win.EasyDBConnection(Easy.Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            AccessCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            AccessCnn.Open()
            ' The tables created here have the same names as the tables copied from Cnn below. Jet
            ' SQL quotes identifiers with backquotes, and LongText holds unbounded text.
            Dim CreateSQL As String = "CREATE TABLE `t_OA_DocInfo` (`FDocInfoID` VarChar (38) , `FDocInfoName` VarChar (255) , `FParentID` VarChar (38) , `FFullName` LongText , `FNodeKey` VarChar (255) , `FNodeType` VarChar (50) , `FSrcType` Long , `FSrcID` VarChar (50) , `FFinalIntoDoc` Bit,`FFinalStateIntoField` VarChar(255),`FFinalCheckerIntoField` VarChar(255),`FFinalCheckerIDIntoField` VarChar(255),`FFinalCheckDateIntoField` VarChar(255),`FFinalCheckCommentIntoField` VarChar(255),`FFilterFieldName` VarChar(255),`FFilterFieldType` Long,`FAttachFilter` LongText,`FIndex` Long , `FType` Long )"
            AccessCnn.Execute(CreateSQL)
            CreateSQL = "CREATE TABLE `t_OA_DocChkStep` (`FDocInfoID` VarChar (38) , `FStep` Long , `FStepName` VarChar (50) , `FMustProc` Bit , `FOptional` Bit , `FIntoDoc` Bit , `FMultiProc` Bit , `FMustProcConditionSQL` LongText,`FMustProcConditionDesc` LongText,`FProcPeoples` Long , `FDirectlyLeader` Bit , `FChkStateIntoField` VarChar (50) , `FChkNameIntoField` VarChar (50) , `FChkCmtIntoField` VarChar (50) , `FChkTimeIntoField` VarChar (50) , `FChkIDIntoField` VarChar (50) )"
            AccessCnn.Execute(CreateSQL)
            CreateSQL = "CREATE TABLE `t_OA_DocChkStepOrg` (`FDocInfoID` VarChar (38) , `FStep` Long , `FOrgnizeID` VarChar (50) , `FOrgnizeType` VarChar (10) , `FIndex` Long )"
            AccessCnn.Execute(CreateSQL)
            CreateSQL = "CREATE TABLE `t_OA_Files`(`FDocPackID` varchar (50) ,`FDocInfoID` varchar (50) NULL ,`FFileID` varchar (255) NULL ,`FFileName` LongText NULL ,`FFileDesc` LongText NULL ,`FFileContent` image NULL ,`FFileExtension` varchar (50) NULL ,`FFileType` varchar (50) ,`FFileLength` Long NULL ,`FCheckState` varchar (50) NULL ,`FCheckerID` varchar (50) ,`FCheckStep` Long NULL ,`FIntoFolder` bit NULL ,`FCreateTime` datetime NULL ,`FCreatorName` varchar (50) NULL ,`FCreatorID` varchar (50) NULL ,`FTempChkCmt` LongText NULL ,`FParentID` varchar (50) NULL ,`FNodeType` Long NULL ,`FIndex` Long NULL ,`FViewableUsers` LongText NULL ,`FEditableUsers` LongText NULL ,`FDelableUsers` LongText NULL )"
            AccessCnn.Execute(CreateSQL)
            CreateSQL = "CREATE TABLE `t_OA_Files_Fields` (`FFileID` varchar (50) NULL ,`FFieldName` varchar (50) NULL ,`FSrcDataSet` varchar (50) NULL ,`FSrcDataSetDesc` varchar (50) NULL ,`FSrcField` varchar (50) NULL ,`FSrcFieldDesc` varchar (250) NULL ,`FExpression` LongText NULL ,`FFillExpress` LongText NULL ,`FMultiLine` bit NULL ,`FStopField` bit NULL ,`FScript` LongText NULL ,`FDataType` Long NULL ,`FStatusText` varchar (250) NULL, `FGrid` Long NULL ,`FIndex` Long NULL)"
            AccessCnn.Execute(CreateSQL)
            ' t_ImportType records the export scope: FAll is 1 for a full export, or 0 together
            ' with the root FDocInfoID of a single-node export.
            CreateSQL = "CREATE TABLE `t_ImportType` (`FAll` Bit NULL, `FDocInfoID` VarChar(50) NULL )"
            AccessCnn.Execute(CreateSQL)
            '导出数据
            If Type = 1 Then    '导出所有信息
                ' A full export copies the three configuration tables and t_OA_Files_Fields, and
                ' limits t_OA_Files to rows whose FFileID equals some FDocInfoID.
                Cnn.CopyData("t_OA_DocInfo", AccessCnn, "")
                Cnn.CopyData("t_OA_DocChkStep", AccessCnn, "")
                Cnn.CopyData("t_OA_DocChkStepOrg", AccessCnn, "")
                Cnn.CopyData("t_OA_Files", AccessCnn, "FFileID In (Select FDocInfoID from t_OA_DocInfo)")
                Cnn.CopyData("t_OA_Files_Fields", AccessCnn, "")
                AccessCnn.Execute("Insert Into t_ImportType(FAll)Values(1)")
            Else                '导出指定信息
                ' The node's Name holds its FDocInfoID; single quotes are doubled so that the ID
                ' stays one SQL string literal, for example O'Neil becomes 'O''Neil'.
                Cnn.CopyData("t_OA_DocInfo", AccessCnn, "FDocInfoID='" & Replace(tvwDocInfo.SelectedNode.Name, "'", "''") & "'")
                Cnn.CopyData("t_OA_DocChkStep", AccessCnn, "FDocInfoID='" & Replace(tvwDocInfo.SelectedNode.Name, "'", "''") & "'")
                Cnn.CopyData("t_OA_DocChkStepOrg", AccessCnn, "FDocInfoID='" & Replace(tvwDocInfo.SelectedNode.Name, "'", "''") & "'")
                ' File rows are keyed by FFileID, which is matched against the doc info ID.
                Cnn.CopyData("t_OA_Files", AccessCnn, "FFileID='" & Replace(tvwDocInfo.SelectedNode.Name, "'", "''") & "'")
                Cnn.CopyData("t_OA_Files_Fields", AccessCnn, "FFileID='" & Replace(tvwDocInfo.SelectedNode.Name, "'", "''") & "'")
                ' Only the root node's folder status is read from its ImageKey; its descendants
                ' are found through the database in ExportChild.
                If tvwDocInfo.SelectedNode.ImageKey = "folder" Then
                    ExportChild(AccessCnn, tvwDocInfo.SelectedNode.Name)
                End If
                AccessCnn.Execute("Insert Into t_ImportType(FAll,FDocInfoID)Values(0,'" & Replace(tvwDocInfo.SelectedNode.Name, "'", "''") & "')")
            End If
            ' The connection is disposed on the success path and again in the Catch block, since
            ' there is no Finally.
            AccessCnn.Dispose()
            AccessCnn = Nothing
            MsgBox("导出成功！", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            AccessCnn.Dispose()
            AccessCnn = Nothing
            MsgBox("导出业务信息设置出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub
    ''' <summary>
    ''' Copies every child of ParentID, depth first, into the export file, using the same five
    ''' tables and ID filters as the single-node export. Children are read from Cnn by FParentID,
    ''' and a child whose FNodeType is "folder" recurses. Example: folder A holds folder B, which
    ''' holds document C. ExportChild(A) copies B and recurses into B, which then copies C.
    ''' </summary>
    Private Sub ExportChild(ByVal AccessCnn As Win.EasyDBConnection, ByVal ParentID As String)
        Dim dt As DataTable = Cnn.GetDataTable("Select FDocInfoID,FNodeType from t_OA_DocInfo Where FParentID='" & Replace(ParentID, "'", "''") & "'")
        For Each dr As DataRow In dt.Rows
            Cnn.CopyData("t_OA_DocInfo", AccessCnn, "FDocInfoID='" & Replace(Convert.ToString(dr.Item("FDocInfoID")), "'", "''") & "'")
            Cnn.CopyData("t_OA_DocChkStep", AccessCnn, "FDocInfoID='" & Replace(Convert.ToString(dr.Item("FDocInfoID")), "'", "''") & "'")
            Cnn.CopyData("t_OA_DocChkStepOrg", AccessCnn, "FDocInfoID='" & Replace(Convert.ToString(dr.Item("FDocInfoID")), "'", "''") & "'")
            Cnn.CopyData("t_OA_Files", AccessCnn, "FFileID='" & Replace(Convert.ToString(dr.Item("FDocInfoID")), "'", "''") & "'")
            Cnn.CopyData("t_OA_Files_Fields", AccessCnn, "FFileID='" & Replace(Convert.ToString(dr.Item("FDocInfoID")), "'", "''") & "'")
            If dr.Item("FNodeType") = "folder" Then
                ExportChild(AccessCnn, dr.Item("FDocInfoID"))
            End If
        Next
        ' The child table is released only after the loop, including all recursive calls made
        ' within it.
        dt.Dispose()
        dt = Nothing
    End Sub

    '导入
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImport.Click
        ' A successful import clears and reloads the whole tree, which would discard any unsaved
        ' in-memory edits.
        If Me.cmdSave.Enabled Then
            MsgBox("请先保存所做的修改！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        '获取要导入的access数据文件
        Dim fileDlg As OpenFileDialog = New OpenFileDialog
        fileDlg.Filter = "业务信息文件(*.docinfo)|*.docinfo"
        Dim FileName As String = ""
        If fileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FileName = fileDlg.FileName
        End If
        fileDlg.Dispose()
        fileDlg = Nothing
        If FileName = "" Then Exit Sub
        ' A False result from ImportDocInfo ends the handler and leaves the current tree in place.
        If Not ImportDocInfo(FileName, True) Then Exit Sub
        '重新加载所有节点
        Me.tvwDocInfo.Nodes.Clear()
        ' Rebuilds the tree from the roots, passing an empty parent ID, and selects the first root
        ' when any roots exist.
        LoadChild(Me.tvwDocInfo.Nodes, "")
        If Me.tvwDocInfo.Nodes.Count > 0 Then
            Me.tvwDocInfo.SelectedNode = Me.tvwDocInfo.Nodes.Item(0)
        End If
        MsgBox("导入成功！", MsgBoxStyle.Information, "提示")
    End Sub

    ''' <summary>
    ''' Edits a step's must-process condition. This is offered only for bill-template sources, and
    ''' the dialog receives the template ID taken from SrcID.
    ''' </summary>
    Private Sub btnSetMustProcCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetMustProcCondition.Click
        Dim DocInfo As DocInfo = CType(Me.tvwDocInfo.SelectedNode.Tag, DocInfo)
        If DocInfo.SrcType <> Easy.Win.EasyWhere.QueryTypeEnum.BillBase Then
            MsgBox("对不起，该类型不支持该功能！", MsgBoxStyle.Information, "提示")
        Else
            Dim f As New frmSetMustProcCondition
            f.TemplateID = DocInfo.SrcID
            Dim StepInfo As StepInfo = CType(DocInfo.StepInfos.Item(Me.tvwStep.SelectedNode.Index), StepInfo)
            f.txtConditionExpr.Text = StepInfo.MustProcConditionSQL
            f.txtConditionDesc.Text = StepInfo.MustProcConditionDesc
            ' Only OK copies the expression and description back to the step and to the label;
            ' Cancel leaves the step unchanged.
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.lblMustProcConditionDesc.Text = f.txtConditionDesc.Text
                StepInfo.MustProcConditionSQL = f.txtConditionExpr.Text
                StepInfo.MustProcConditionDesc = f.txtConditionDesc.Text
                Me.cmdSave.Enabled = True
            End If
            StepInfo = Nothing
            f.Dispose()
            f = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stores the newly chosen field that will receive the final state on the selected document and
    ''' marks the form dirty.
    ''' </summary>
    Private Sub cmbFinalStateInto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbFinalStateInto.ValueChanged
        If IsLoading Then Exit Sub
        Dim myDocInfo As DocInfo = Me.tvwDocInfo.SelectedNode.Tag
        myDocInfo.FinalStateIntoField = e.NewValue
        Me.cmdSave.Enabled = True
    End Sub

    Private Sub cmbFilterFieldName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFilterFieldName.TextChanged
        If IsLoading Then Exit Sub
        Dim myDocInfo As DocInfo = Me.tvwDocInfo.SelectedNode.Tag
        myDocInfo.FilterFieldName = cmbFilterFieldName.Text
        Me.cmdSave.Enabled = True
    End Sub

    Private Sub cmbFilterFieldType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilterFieldType.SelectedIndexChanged
        If IsLoading Then Exit Sub
        Dim myDocInfo As DocInfo = Me.tvwDocInfo.SelectedNode.Tag
        ' List positions start at 0 while the stored type starts at 1; for example, the third item
        ' (index 2) stores type 3, and no selection (-1) stores 0.
        myDocInfo.FilterFieldType = CType(Me.cmbFilterFieldType.SelectedIndex + 1, Easy.Win.EasyFC.FieldType)
        Me.cmdSave.Enabled = True
    End Sub

    Private Sub txtAttachFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAttachFilter.TextChanged
        If IsLoading Then Exit Sub
        Dim myDocInfo As DocInfo = Me.tvwDocInfo.SelectedNode.Tag
        myDocInfo.AttachFilter = Me.txtAttachFilter.Text
        Me.cmdSave.Enabled = True
    End Sub

    Private Sub cmbBasic_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbBasic.ValueChanged
        If IsLoading Then Exit Sub
        Dim myDocInfo As DocInfo = Me.tvwDocInfo.SelectedNode.Tag
        myDocInfo.SrcID = CType(e.NewValue, String)
        ' Changing the basic-data source updates SrcID and refreshes the field choices that check
        ' results can be written into, using the Basic source type.
        FillCheckIntoField(Easy.Win.EasyWhere.QueryTypeEnum.Basic, CType(e.NewValue, String))
        Me.cmdSave.Enabled = True
    End Sub

    Private Sub cmbFilterFieldName_SelectedIndexChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbFilterFieldName.ValueChanged
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As ClickEventArgs) Handles cmdHelp.Click
        EasyUser.Help(Me, "Designer", Me.Name, Me.Text)
    End Sub
End Class
