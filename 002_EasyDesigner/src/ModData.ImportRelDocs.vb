' Imports configuration from a Jet database file into the working database reached through the
' module's Cnn connection. Each public function opens the file through a Jet OLE DB connection and
' reads what it needs to import. Its deletes and CopyData calls run inside one Cnn transaction,
' which is committed at the end or rolled back on an exception, with the error shown in a message
' box. ImportRelDataSet imports relation settings and also registers a relation command for each
' affected template. ImportDocInfo and ImportFunc replace either whole tables or one node with its
' subtree, choosing by the t_ImportType row in the file, and DeleteChild supports ImportDocInfo by
' removing a node's descendants.
Imports Easy.Win
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Partial Friend Module ModData
    ''' <summary>
    ''' Returns True once the relation rows are copied and committed; on an error the function ends
    ''' without a return statement, so the result is False. For each distinct (FTemplateID, FType)
    ''' pair in the source, the target's rows for that pair are deleted and a 'cmdViewRelation'
    ''' command is added if the template has none, before the source table is copied in.
    ''' </summary>
    Public Function ImportRelDataSet(ByVal FileName As String) As Boolean
        Dim SourceCnn As EasyDBConnection
        Dim bs() As Byte
        ' The embedded Icon1 resource is serialized into a byte array once, then bound as the
        ' binary @FIcon parameter of every command insert below.
        Dim rt = My.Resources.Icon1
        Using ms As New System.IO.MemoryStream()
            rt.Save(ms)
            bs = ms.ToArray()
        End Using
        SourceCnn = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            SourceCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            SourceCnn.Open()
            Dim dt As DataTable = SourceCnn.GetDataTable("Select distinct FTemplateID,FType from t_m_Rel_BillSet")
            ' One parameter array is built before the loop and shared by both insert branches,
            ' since the icon bytes are the same for every template.
            Dim para(0) As SqlClient.SqlParameter
            para(0) = New SqlClient.SqlParameter("@FIcon", SqlDbType.Binary)
            para(0).Value = bs
            Cnn.BeginTrans()
            For Each dr As DataRow In dt.Rows
                Dim typePara(0) As SqlClient.SqlParameter
                typePara(0) = New SqlClient.SqlParameter("@FType", dr("FType"))
                ' FType goes through a parameter while FTemplateID is inlined with single quotes
                ' doubled, e.g. A'B becomes A''B, so it stays inside the SQL literal. Deleting per
                ' pair first means the later CopyData replaces, rather than adds to, the target's
                ' rows for templates present in the file.
                Cnn.Execute("Delete From t_m_Rel_BillSet Where FTemplateID='" & Replace(dr("FTemplateID").ToString(), "'", "''") & "' And FType=@FType", typePara)
                ' FType 0 registers the command in t_m_Command; any other value registers it in
                ' t_ItemCommand, keyed by FItemClassID.
                If dr("FType") = 0 Then             '单据关联项目
                    ' The insert is skipped when the template already has a command with that name
                    ' or with FCommandClass 16, so repeated imports do not stack duplicate
                    ' commands.
                    If Cnn.GetSingleValue("Select count(FIndex) From t_m_Command Where FTemplateID='" & Replace(dr("FTemplateID").ToString(), "'", "''") & "' And (FCommandName='cmdViewRelation' or FCommandClass=16)") = 0 Then
                        Dim strSql As String
                        strSql = "Insert Into t_m_Command(FTemplateID, FCommandName, FIndex, FCommandText, FToolTipText, FShortCut, FUsed, FType," _
                        & "FStateCommandName, FInMenuBar, FMenuIndex, FMenuText, FMenuDelimiter, FButtonIndex, FButtonText, FButtonDelimiter, FBatchProcessable, " _
                        & "FProtect, FDoableUsers, FEnabledExpress, FDisabledPrompt, FVisibleExpress, FCommandClass, FCommandDefined,FIcon) Values('" _
                        & Replace(dr("FTemplateID").ToString(), "'", "''") & "','cmdViewRelation'," _
                        & Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 From t_m_Command Where FTemplateID='" & Replace(dr("FTemplateID").ToString(), "'", "''") & "'") _
                        & ",'关联项管理','',0,1,1," _
                        & "'',2,0,'关联项管理',0,25,'关联项',0,0,0,'','FCheck1=1','','',16,'',@FIcon)"
                        Cnn.Execute(strSql, para)
                    End If
                Else                                '卡片关联项目
                    ' Same existence test as the bill branch, run against t_ItemCommand.
                    If Cnn.GetSingleValue("Select count(FIndex) From t_ItemCommand Where FItemClassID='" & Replace(dr("FTemplateID").ToString(), "'", "''") & "' And (FCommandName='cmdViewRelation' or FCommandClass=16)") = 0 Then
                        Dim strSql As String
                        strSql = "Insert Into t_ItemCommand(FItemClassID, FForm, FCommandName, FIndex, FCommandText, FShortCut, FInMenuBar, FMenuIndex, FMenuText, FMenuDelimiter, FContextMenuText, " _
                        & "FContextMenuIndex, FContextMenuIndexName, FContextMenuDelimiter, FButtonIndex, FButtonIndexName, FButtonText, FButtonDelimiter, " _
                        & "FToolTipText, FCommandClass, FCommandDefined, FUsed, FEnabledExpress, FDisabledPrompt, FVisibleExpress, FBatchProcessable, " _
                        & "FProtect, FDoableUsers, FFunctionID,FIcon) Values('" _
                        & Replace(dr("FTemplateID").ToString(), "'", "''") & "',0,'cmdViewRelation'," _
                        & Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 From t_ItemCommand Where FItemClassID='" & Replace(dr("FTemplateID").ToString(), "'", "''") & "'") _
                        & ",'关联项',0,0,0,'',0,'关联项',10,'cmdUnCheck',1,17,'cmdSelect','关联项',0,''," _
                        & "16,'',1,'','','',0,0,'','',@FIcon)"
                        Cnn.Execute(strSql, para)
                    End If
                End If
            Next
            ' Copying runs only after every pair's deletes and command inserts, all in the same
            ' transaction, so a failure here also undoes those.
            Cnn.CopyData("t_m_Rel_BillSet", SourceCnn, Cnn, "")
            Cnn.CommitTrans()
            SourceCnn.Dispose()
            SourceCnn = Nothing
            Return True
        Catch Ex As Exception
            ' The error may come from opening or reading the file before the transaction starts,
            ' so rollback is attempted only when one is active.
            If Cnn.TransBegined Then
                Cnn.RollbackTrans()
            End If
            SourceCnn.Dispose()
            SourceCnn = Nothing
            MsgBox("导入关联项错误，信息：" + Ex.Message, MsgBoxStyle.Information, "提示")
        End Try
    End Function

    ''' <summary>
    ''' Removes every descendant of ParentID from t_OA_DocInfo and its rows in the step, step-org,
    ''' file and file-field tables, recursing into each child whose FNodeType is 'folder'. The child
    ''' list is read fully before any delete, and the deletes run within the caller's open
    ''' transaction.
    ''' </summary>
    Private Sub DeleteChild(ByVal ParentID As String)
        Dim dt As DataTable = Cnn.GetDataTable("Select FDocInfoID,FNodeType from t_OA_DocInfo Where FParentID='" & Replace(ParentID, "'", "''") & "'")
        For Each dr As DataRow In dt.Rows
            Cnn.Execute("Delete from t_OA_DocInfo Where FDocInfoID='" & Replace(dr("FDocInfoID").ToString(), "'", "''") & "'")
            Cnn.Execute("Delete from t_OA_DocChkStep Where FDocInfoID='" & Replace(dr("FDocInfoID").ToString(), "'", "''") & "'")
            Cnn.Execute("Delete from t_OA_DocChkStepOrg Where FDocInfoID='" & Replace(dr("FDocInfoID").ToString(), "'", "''") & "'")
            ' File rows are matched by using the doc-info ID as FFileID.
            Cnn.Execute("Delete from t_OA_Files Where FFileID='" & Replace(dr("FDocInfoID").ToString(), "'", "''") & "'")
            Cnn.Execute("Delete from t_OA_Files_Fields Where FFileID='" & Replace(dr("FDocInfoID").ToString(), "'", "''") & "'")
            If dr("FNodeType") = "folder" Then
                DeleteChild(dr("FDocInfoID"))
            End If
        Next
        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Returns True after a committed import. When the user declines the confirmation, Exit
    ''' Function leaves the result False and nothing in the target has changed. Passing Prompt as
    ''' False skips every confirmation.
    ''' </summary>
    Public Function ImportDocInfo(ByVal FileName As String, ByVal Prompt As Boolean) As Boolean
        Dim SourceCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)
        Try
            SourceCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            SourceCnn.Open()
            Dim IsAll As Boolean
            ' The file's t_ImportType row decides the mode: a true FAll replaces all five tables,
            ' otherwise only the node named by its FDocInfoID is replaced.
            IsAll = SourceCnn.GetSingleValue("Select FAll from t_ImportType")
            If IsAll Then
                If Prompt Then
                    If MsgBox("确定清空并导入全部业务信息设置？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                        Exit Function
                    End If
                End If
                Cnn.BeginTrans()
                ' This delete runs before t_OA_DocInfo is emptied, because its subquery needs the
                ' doc-info IDs that are still present to select which file rows to remove.
                Cnn.Execute("Delete from t_OA_Files Where FFileID In (Select FDocInfoID from t_OA_DocInfo)")
                Cnn.Execute("Delete from t_OA_Files_Fields")
                Cnn.Execute("Delete from t_OA_DocInfo")
                Cnn.Execute("Delete from t_OA_DocChkStep")
                Cnn.Execute("Delete from t_OA_DocChkStepOrg")
                Cnn.CopyData("t_OA_DocInfo", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_DocChkStep", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_DocChkStepOrg", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_Files", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_Files_Fields", SourceCnn, Cnn, "")
                Cnn.CommitTrans()
            Else
                Dim FDocInfoID As String = SourceCnn.GetSingleValue("Select FDocInfoID from t_ImportType")
                ' A non-empty name means the node already exists in the target; only then is the
                ' user asked and the old node removed. Otherwise the import goes straight to
                ' copying.
                Dim FDocInfoName As String = Cnn.GetSingleValue("Select FDocInfoName from t_OA_DocInfo Where FDocInfoID='" & Replace(FDocInfoID, "'", "''") & "'")
                If FDocInfoName <> "" Then
                    If Prompt Then
                        If MsgBox("确定导入并覆盖【" & FDocInfoName & "】及其以下的信息？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                            Exit Function
                        End If
                    End If
                End If
                Cnn.BeginTrans()
                If FDocInfoName <> "" Then
                    Cnn.Execute("Delete from t_OA_DocInfo Where FDocInfoID='" & Replace(FDocInfoID, "'", "''") & "'")
                    Cnn.Execute("Delete from t_OA_DocChkStep Where FDocInfoID='" & Replace(FDocInfoID, "'", "''") & "'")
                    Cnn.Execute("Delete from t_OA_DocChkStepOrg Where FDocInfoID='" & Replace(FDocInfoID, "'", "''") & "'")
                    Cnn.Execute("Delete from t_OA_Files Where FFileID='" & Replace(FDocInfoID, "'", "''") & "'")
                    Cnn.Execute("Delete from t_OA_Files_Fields Where FFileID='" & Replace(FDocInfoID, "'", "''") & "'")
                    ' The node type is read from the source file, not the target, and only a
                    ' 'folder' node has its descendants removed through DeleteChild.
                    If SourceCnn.GetSingleValue("Select FNodeType from t_OA_DocInfo Where FDocInfoID='" & Replace(FDocInfoID, "'", "''") & "'") = "folder" Then
                        DeleteChild(FDocInfoID)
                    End If
                End If
                ' The deletes above and these copies share one transaction, so the node's old rows
                ' come back if any copy fails.
                Cnn.CopyData("t_OA_DocInfo", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_DocChkStep", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_DocChkStepOrg", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_Files", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_Files_Fields", SourceCnn, Cnn, "")
                Cnn.CommitTrans()
            End If
            ' Assigning to the function name sets the result without leaving; execution continues
            ' to the dispose below.
            ImportDocInfo = True
        Catch Ex As Exception
            If Cnn.TransBegined Then
                Cnn.RollbackTrans()
            End If
            MsgBox("导入业务信息设置错误，信息：" + Ex.Message, MsgBoxStyle.Information, "提示")
        End Try
        SourceCnn.Dispose()
        SourceCnn = Nothing
    End Function

    ''' <summary>
    ''' Works like ImportDocInfo for t_OA_Func and t_OA_FuncDocs, using FFuncID from t_ImportType
    ''' and FFuncName from the target. Returns True after commit, and False after a declined
    ''' confirmation or an error.
    ''' </summary>
    Public Function ImportFunc(ByVal FileName As String, ByVal Prompt As Boolean) As Boolean
        Dim SourceCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)
        Try
            SourceCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            SourceCnn.Open()
            Dim IsAll As Boolean
            IsAll = SourceCnn.GetSingleValue("Select FAll from t_ImportType")
            If IsAll Then
                If Prompt Then
                    If MsgBox("确定清空并导入全部功能环节定义？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                        Exit Function
                    End If
                End If
                Cnn.BeginTrans()
                Cnn.Execute("Delete from t_OA_Func")
                Cnn.Execute("Delete from t_OA_FuncDocs")
                Cnn.CopyData("t_OA_Func", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_FuncDocs", SourceCnn, Cnn, "")
                Cnn.CommitTrans()
            Else
                ' The variable names match those in ImportDocInfo but hold the function ID and the
                ' function name.
                Dim FDocInfoID As String = SourceCnn.GetSingleValue("Select FFuncID from t_ImportType")
                Dim FDocInfoName As String = Cnn.GetSingleValue("Select FFuncName from t_OA_Func Where FFuncID='" & Replace(FDocInfoID, "'", "''") & "'")
                If FDocInfoName <> "" Then
                    If Prompt Then
                        If MsgBox("确定导入并覆盖【" & FDocInfoName & "】及其以下的信息？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                            Exit Function
                        End If
                    End If
                End If
                Cnn.BeginTrans()
                If FDocInfoName <> "" Then
                    Cnn.Execute("Delete from t_OA_Func Where FFuncID='" & Replace(FDocInfoID, "'", "''") & "'")
                    Cnn.Execute("Delete from t_OA_FuncDocs Where FFuncID='" & Replace(FDocInfoID, "'", "''") & "'")
                    ' When the source gives FNodeType 0 for this function, frmFunction.DeleteChild
                    ' is called while the transaction is still open.
                    If SourceCnn.GetSingleValue("Select FNodeType from t_OA_Func Where FFuncID='" & Replace(FDocInfoID, "'", "''") & "'") = 0 Then
                        frmFunction.DeleteChild(FDocInfoID)
                    End If
                End If
                Cnn.CopyData("t_OA_Func", SourceCnn, Cnn, "")
                Cnn.CopyData("t_OA_FuncDocs", SourceCnn, Cnn, "")
                Cnn.CommitTrans()
            End If
            ImportFunc = True
        Catch Ex As Exception
            If Cnn.TransBegined Then
                Cnn.RollbackTrans()
            End If
            MsgBox("导入功能环节定义错误，信息：" + Ex.Message, MsgBoxStyle.Information, "提示")
        End Try
        ' Reached after both success and a caught error; the source connection is released here.
        SourceCnn.Dispose()
        SourceCnn = Nothing
    End Function

End Module
