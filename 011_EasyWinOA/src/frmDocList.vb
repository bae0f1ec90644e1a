' Lists the documents of one document type inside a document pack and lets the user open an
' existing one or create a new one from the type's template, working on the owning frmDocPackProc
' form. The owner sets DocPackID, FuncID, DocInfoID and InitOpen before the form loads. Opening
' locates the file in the owner's file grid or file tree and opens it there. Creating first checks
' prerequisite and quota rules, then inserts a t_OA_Files row, stores the content in the database
' or on the file server, and shows it in a frmOLEWord window laid over the owner's work area.
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports Easy.Win.MiriBex

Friend Class frmDocList
    '消息返回结构
    Friend DocPackID As String      '文书包ID
    Friend FuncID As String         '功能ID
    Friend DocInfoID As String      '公文ID
    Friend InitOpen As Boolean      '初始化显示

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' Fills the list for this pack and type, using the user key "G&lt;GroupID&gt;U&lt;UserID&gt;".
    ''' With InitOpen set, an empty list starts creation and a non-empty one opens the current row.
    ''' </summary>
    Private Sub frmDocList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve(DocPackID, DocInfoID, "G" & GroupID & "U" & UserID)
        If InitOpen Then
            If EasyGrid1.Rows.Count = 0 Then
                btnCreate_Click(btnCreate, e)
            Else
                btnOpen_Click(btnOpen, e)
            End If
        End If
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        If EasyGrid1.Rows.Count > 0 Then
            ' Owner must be a frmDocPackProc, or this cast fails.
            Dim frm As frmDocPackProc = Owner
            Dim Index As Integer = frm.GridFiles.FindRow(EasyGrid1.Item("FFileID"), 0, "FFileID") '在列表上定位
            If Index >= 0 Then
                ' The grid's Tag is "sys" only while this code scrolls and opens the file, and is
                ' reset to empty afterwards.
                frm.GridFiles.Tag = "sys"

                frm.GridFiles.ScrollToRow(Index)
                ' The result of OpenFile is kept on the grid row so the row stays tied to its
                ' opened file.
                frm.GridFiles.Rows(Index).Tag = frm.OpenFile(EasyGrid1.Item("FFileID"))
                frm.GridFiles.Tag = ""
            Else
                Dim Node As TreeNode = Nothing
                Dim nodes As TreeNode() = frm.tvwFiles.Nodes.Find(EasyGrid1.Item("FFileID"), True)
                If nodes.Length > 0 Then
                    Node = nodes(0)
                Else
                    '文件不在文件树上（例如是For Read的）
                    Node = FindFileNode(frm.tvwFiles, EasyGrid1.Item("FFileID"))
                End If
                If Not (Node Is Nothing) Then
                    frm.tvwFiles.SelectedNode = Node
                    Node.Tag = frm.OpenFile(EasyGrid1.Item("FFileID"))
                End If
            End If
            ' Tab index 1 of the owner's docking tab is where the opened file is shown.
            frm.C1DockingTab1.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Resolves a file node by walking up FParentID links in t_OA_Files until an ancestor is found
    ''' in the tree, then expanding back down. Example: file F has parent P, which is not in the
    ''' tree, and P's parent R is. The call for F recurses to P, finds R, expands R and returns P's
    ''' node; F is then searched under the expanded P. If the file is not found after expanding, the
    ''' nearest resolved ancestor is returned instead. An empty ParentID ends the walk with Nothing.
    ''' </summary>
    Private Function FindFileNode(ByVal tvwFiles As TreeView, ByVal FileID As String) As TreeNode
        Dim pNode As TreeNode = Nothing
        Dim ParentID As String = Cnn.GetSingleValue("Select FParentID from t_OA_Files Where FFileID='" & Replace(FileID, "'", "''") & "'")
        If ParentID <> "" Then
            Dim nodes As TreeNode() = tvwFiles.Nodes.Find(ParentID, True)
            If nodes.Length > 0 Then
                pNode = nodes(0)
            Else
                pNode = FindFileNode(tvwFiles, ParentID)
            End If
            If Not (pNode Is Nothing) Then
                pNode.Expand()
                Dim nodes2 As TreeNode() = pNode.Nodes.Find(FileID, True)
                If nodes2.Length > 0 Then
                    Return nodes2(0)
                End If
            End If
        End If
        Return pNode
    End Function

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        ' Reads the creation rules for this function and document type, with nulls turned into 0.
        Dim SQL As String = "Select IsNull(FMustHaveDoc,0) as FMustHaveDoc,IsNull(FMaxDocs,0) as FMaxDocs from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'"
        Dim Row As DataRow = Cnn.GetSingleRow(SQL)
        ' A prerequisite document type must already have content in this pack before this type can
        ' be created.
        If Row("FMustHaveDoc") <> "" Then
            SQL = "Select FDocInfoID,FDocInfoName,FNodeType,FSrcType,FSrcID from t_OA_DocInfo Where FDocInfoID='" & Row("FMustHaveDoc") & "'"
            Dim rowDocInof As DataRow = Cnn.GetSingleRow(SQL)
            If Not (rowDocInof Is Nothing) Then
                Select Case rowDocInof("FNodeType")
                    Case "form"
                        Select Case rowDocInof("FSrcType")
                            ' For form sources of type 4, the prerequisite counts as present when
                            ' the form's update table has a row for this pack.
                            Case 4
                                Dim Table As String = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & rowDocInof("FSrcID") & "'")
                                If Table <> "" Then
                                    If Cnn.GetSingleValue("Select count(*) from " & Table & " Where FDocPackID='" & Replace(DocPackID, "'", "''") & "'") = 0 Then
                                        MsgBox("请先输入" & rowDocInof("FDocInfoName") & "！", MsgBoxStyle.Information, "提示")
                                        Return
                                    End If
                                End If

                        End Select
                    Case "word"
                        ' For Word sources, the prerequisite counts as present when t_OA_Files has
                        ' a file of that type in this pack.
                        If Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FDocPackID='" & Replace(DocPackID, "'", "''") & "' And FDocInfoID='" & rowDocInof("FDocInfoID") & "'") = 0 Then
                            MsgBox("请先输入" & rowDocInof("FDocInfoName") & "！", MsgBoxStyle.Information, "提示")
                            Return
                        End If
                End Select
            End If
        End If
        '如果有最大数量的限制，则检查是否已达到数量
        If Row("FMaxDocs") > 0 Then
            ' Example: with FMaxDocs 2 and two files of this type already in the pack, the count
            ' is 2 >= 2, so creation is refused. A limit of 0 means no limit.
            If Cnn.GetSingleValue("Select count(*) from t_OA_Files Where FDocPackID='" & Replace(DocPackID, "'", "''") & "' And FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'") >= Row("FMaxDocs") Then
                MsgBox("已达到或超过最大公文数！", MsgBoxStyle.Information, "提示")
                Return
            End If
        End If

        ' The template is the file row whose FFileID equals the document type ID. Missing or empty
        ' content falls through to the "template not built" message.
        Dim Files As Byte() = Cnn.GetSingleValue("Select FFileContent from t_OA_Files Where FFileID='" & Replace(DocInfoID, "'", "''") & "'")
        If (Not (Files Is Nothing)) AndAlso Files.Length > 0 Then
            Dim frm As frmDocPackProc = Owner
            ' The new file ID is an upper-case GUID in braces. It also names the stored file,
            ' together with the template's extension.
            Dim FileID As String = "{" & System.Guid.NewGuid.ToString.ToUpper & "}"
            '文档复杂，锁定工作区
            frm.GridFiles.Tag = "loading"
            Dim Row2 As Easy.Win.EasyGrid.RowCollection.Row = frm.GridFiles.Rows.Add
            Row2.Item("FFileID") = FileID
            Row2.Item("FDocInfoID") = DocInfoID
            ' Files of types that have approval steps start as NotExamine; all others are NoNeed.
            If Cnn.GetSingleValue("Select count(*) from t_OA_DocChkStep Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'") > 0 Then
                Row2.Item("FStateDesc") = "未经审批"
                Row2.Item("FCheckState") = "NotExamine"
            Else
                Row2.Item("FStateDesc") = "无需审批"
                Row2.Item("FCheckState") = "NoNeed"
            End If
            Row2.Item("FFileDesc") = lblDocInfoName.Text
            Dim FFileExtension As String = Cnn.GetSingleValue("Select FFileExtension from t_OA_Files Where FFileID='" & Replace(DocInfoID, "'", "''") & "'")

            SQL = "Select FShareLevel,FEditable,FDelable from t_OA_FuncDocs Where FFuncID='" & Replace(FuncID, "'", "''") & "' And FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'"
            Dim Row3 As DataRow = Cnn.GetSingleRow(SQL)

            SQL = "Insert Into t_OA_Files(FDocPackID,FDocInfoID,FFileID,FFileDesc,FFileName,FFileExtension,FFileType,FCheckState,FIntoFolder,FCreateTime,FCreatorName,FCreatorID,FIndex,FViewableUsers,FEditableUsers,FDelableUsers"
            ' View rights are always "Level:<FShareLevel>". Edit and delete rights get the same
            ' level only when FEditable or FDelable is set, and are empty otherwise. FIndex comes
            ' from the new grid row.
            Dim SQLParam As String = "Values('" & Replace(DocPackID, "'", "''") & "','" & Replace(DocInfoID, "'", "''") & "','" & FileID & "','" & Replace(lblDocInfoName.Text, "'", "''") & "','" & FileID & FFileExtension & "','" & FFileExtension & "','file','" & Row2.Item("FCheckState") & "',0,getdate(),'" & Replace(EasyUser.GetLoginUserRealName, "'", "''") & "','G" & GroupID & "U" & UserID & "'," & Row2.Item("FIndex") & ",'Level:" & Row3("FShareLevel") & "','" & IIf(Row3("FEditable"), "Level:" & Row3("FShareLevel"), "") & "','" & IIf(Row3("FDelable"), "Level:" & Row3("FShareLevel"), "") & "'"

            If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then '文件类型
                ' Binary mode stores the content in the row through an Image parameter. The
                ' command's parameters are cleared after executing so later statements on the
                ' shared command don't carry it.
                SQL = SQL & ",FFileContent)" & SQLParam & ",@FileContent)"
                Dim Param As Object = Cnn.NewParameter("@FileContent", SqlDbType.Image)
                Param.Value = Files
                Cnn.Command.Parameters.Add(Param)
                Param = Nothing
                Cnn.Execute(SQL)
                Cnn.Command.Parameters.Clear()
            Else
                ' In the other storage mode, the row is inserted without content and the bytes are
                ' uploaded to the server path afterwards.
                SQL = SQL & ")" & SQLParam & ")"
                Cnn.Execute(SQL)
                Try
                    EasyFC.UploadServerFile(Cnn, Files, OA_DocPack_File_StorePath & "/" & FileID & FFileExtension)
                Catch ex As Exception
                    MsgBox("上传文件错误，信息：" & ex.Message)
                    ' If the upload fails, the inserted row is deleted, and the grid row and
                    ' loading flag are rolled back before returning.
                    Cnn.Command.Parameters.Add(Cnn.NewParameter("@FileID", FileID, SqlDbType.NVarChar))
                    Cnn.Execute("Delete from t_OA_Files Where FFileID=@FileID")
                    Cnn.Command.Parameters.Clear()
                    frm.GridFiles.Rows.Delete()
                    frm.GridFiles.Tag = ""
                    Return
                End Try
            End If

            Dim frmOLE As New frmOLEWord             '建立用来浏览文件内容的窗体
            Dim Rect As System.Drawing.Rectangle
            frmOLE.FileID = FileID
            frmOLE.FileContent = Files
            frmOLE.FileDesc = lblDocInfoName.Text
            frmOLE.FileExtension = FFileExtension

            ' PnlWorkArea bounds are relative to pnlRight, so they are converted through pnlRight
            ' to screen coordinates to place the viewer exactly over the work area.
            Rect = frm.pnlRight.RectangleToScreen(frm.PnlWorkArea.Bounds)
            frmOLE.Top = Rect.Top
            frmOLE.Left = Rect.Left
            frmOLE.Width = Rect.Width
            frmOLE.Height = Rect.Height

            frmOLE.Activate()
            frmOLE.Show(Me)
            '------------设置相关字段-----------

            Dim RowDocInfo As DataRow = Cnn.GetSingleRow("Select * from t_OA_DocInfo Where FDocInfoID='" & Replace(DocInfoID, "'", "''") & "'")
            ' The document type's source type decides how fields in the new Word document are
            ' filled.
            Select Case RowDocInfo("FSrcType")
                Case Easy.Win.EasyWhere.QueryTypeEnum.BillBase
                    Dim FormBill As BillDataWindow = Nothing
                    Dim frm2 As Form
                    ' An already open bill form with the same template is reused, so its current
                    ' data fills the document.
                    For Each frm2 In Me.Owner.OwnedForms
                        If TypeOf frm2 Is BillManagerForm Then
                            '如果已打开该单据，则获取该单据窗体
                            If CType(MiriBex.DataWindow(frm2), Easy.Win.MiriBex.DataWindow).TemplateID = RowDocInfo("FSrcID") Then
                                FormBill = MiriBex.DataWindow(frm2)
                                Exit For
                            End If
                        End If
                    Next
                    If FormBill Is Nothing Then
                        ' Otherwise a temporary data window loads the template and moves to the
                        ' bill whose FDocPackID is this pack. It fills the document and is then
                        ' disposed.
                        FormBill = New BillDataWindow
                        FormBill.LoadTemplate(RowDocInfo("FSrcID"))
                        Dim TableName As String = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & RowDocInfo("FSrcID") & "'")
                        FormBill.MoveToRecord(Cnn.GetSingleValue("Select FBillID from " & TableName & " Where " & TableName & ".FDocPackID='" & Replace(DocPackID, "'", "''") & "'"))
                        SetWordForDataWindow(RowDocInfo("FSrcID"), 4, DocInfoID, frmOLE.dso.ActiveDocument, FormBill)
                        FormBill.Dispose()
                        FormBill = Nothing
                    Else
                        SetWordForDataWindow(RowDocInfo("FSrcID"), 4, DocInfoID, frmOLE.dso.ActiveDocument, FormBill)
                    End If
                Case Easy.Win.EasyWhere.QueryTypeEnum.Report

                    ' For report sources, the query gets " And " appended if it already has a
                    ' WHERE clause, and " Where " otherwise.
                    SQL = EasyReport.GetQuerySQL(Cnn, RowDocInfo("FSrcID"), Easy.Win.EasyReport.QueryTypeEnum.QueryReport)
                    If EasyWhere.FindSQLWhere(SQL) > 0 Then
                        SQL = SQL & " And "
                    Else
                        SQL = SQL & " Where "
                    End If
                Case Easy.Win.EasyWhere.QueryTypeEnum.CustomFilter
                Case Else
                    SQL = ""
            End Select

            ' The new grid row keeps its viewer window in Tag. Clearing the "loading" flag then
            ' releases the work area.
            Row2.Tag = frmOLE
            Row2 = Nothing
            frm.GridFiles.Tag = ""
            EasyGrid1.RefreshData()

            ' Set-into-pack, delete and refer are enabled together, only while the owner's file
            ' grid has rows.
            frm.cmdSetIntoPack.Enabled = frm.GridFiles.Rows.Count > 0
            frm.cmdDelete.Enabled = frm.cmdSetIntoPack.Enabled
            frm.cmdRefer.Enabled = frm.cmdSetIntoPack.Enabled
            Dim nodes As TreeNode() = frm.tvwFuncDoc.Nodes.Find(DocInfoID, True)
            If nodes.Length > 0 AndAlso Not (nodes(0).Tag Is Nothing) Then
                ' A type node that has a Tag switches to its "created" icon by appending "2" to
                ' its state image key, for example "word" becomes "word2".
                nodes(0).ImageKey = nodes(0).StateImageKey & "2"
                nodes(0).SelectedImageKey = nodes(0).ImageKey
            End If
            frm.C1DockingTab1.SelectedIndex = 1
        Else
            MsgBox("该文书模板还未建立，请使用相关工具建立！", MsgBoxStyle.Information, "提示")
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens it the same way as the Open button.
    ''' </summary>
    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        btnOpen_Click(btnOpen, e)
    End Sub
#End Region

End Class
