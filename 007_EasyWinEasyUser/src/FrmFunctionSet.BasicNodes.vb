Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO
Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid
Partial Friend Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one level of the record-view tree under node, then recurses into each added row with
    ''' its FID as the next ParentID, so the whole tree loads depth-first until a level returns no
    ''' rows. FDataStyle 0 makes the class's group table the source, and any other value its SQL
    ''' table. FRecordViewProtect decides whether the nodes carry a rights list.
    ''' </summary>
    Private Sub LoadBasicNodes(ByVal ItemClassID As String, ByVal node As System.Windows.Forms.TreeNode, ByVal ParentID As Integer)
        Dim FDataStyle As Int16 = m_Cnn.GetSingleValue("Select FDataStyle from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
        Dim tmpTableName As String
        If FDataStyle = 0 Then
            tmpTableName = m_Cnn.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
        Else
            tmpTableName = m_Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
        End If
        Dim FRecordViewProtect As Integer = m_Cnn.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
        Dim tmpSQLString As String
        Dim tmpTable As DataTable
        Dim I As Integer
        Dim tmpRow As DataRow
        Dim tmpNode As System.Windows.Forms.TreeNode
        ' The shared group table holds the groups of many classes, so it is also filtered by
        ' FItemClassID.
        If LCase(Trim(tmpTableName)) = "t_itemgroup" Then
            tmpSQLString = "Select * from t_ItemGroup Where FItemClassID='" & SQLEncode(ItemClassID) & "' And FParentID=" & ParentID & " Order by FCode"
            tmpTable = m_Cnn.GetDataTable(tmpSQLString)
            For I = 0 To tmpTable.Rows.Count - 1
                ' The key joins FID and the viewer list with "|", as in "15|…", and the text reads
                ' "Code(Name)". Image 1 marks the node as a group.
                tmpNode = node.Nodes.Add(tmpTable.Rows(I)("FID") & "|" & tmpTable.Rows(I)("FViewableUsers"), tmpTable.Rows(I)("FCode") & "(" & tmpTable.Rows(I)("FName") & ")")
                tmpNode.ImageIndex = 1
                tmpNode.SelectedImageIndex = 1
                If FRecordViewProtect = 1 Then
                    ' A right held through a group (Type 1) or a parent group (Type 2) is checked
                    ' and drawn SteelBlue, and tvwBasicNode_BeforeCheck then refuses to change it.
                    ' Otherwise the box shows whether ID itself is in the list.
                    If (Type = 1 AndAlso GroupIdIsInList(tmpTable.Rows(I).Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(tmpTable.Rows(I).Item("FViewableUsers"), ID)) Then
                        tmpNode.Checked = True
                        tmpNode.ForeColor = Color.SteelBlue
                    Else
                        tmpNode.Checked = IDIsInList(tmpTable.Rows(I).Item("FViewableUsers"), ID, Type)
                    End If
                    ' Tag "1" marks a node that carries a viewer list.
                    tmpNode.Tag = "1"
                End If
                LoadBasicNodes(ItemClassID, tmpNode, tmpTable.Rows(I)("FID"))
            Next
            tmpTable.Dispose()
            tmpTable = Nothing
        Else
            ' Here tmpTableName is a class's SQL table. The t_ItemClass row of that table tells
            ' whether it keeps its groups in a separate group table (FDataStyle 0).
            tmpRow = m_Cnn.GetSingleRow("Select FDataStyle,FGroupTableName from t_ItemClass Where FSQLTableName='" & SQLEncode(tmpTableName) & "'")
            If tmpRow("FDataStyle") = 0 Then
                ' This level's groups are added first, each followed by its own subtree. The
                ' table's records with the same FParentID come after them, so groups are listed
                ' before records.
                tmpSQLString = "Select * from " & tmpRow("FGroupTableName") & " Where FParentID=" & ParentID & " Order by FCode"
                tmpTable = m_Cnn.GetDataTable(tmpSQLString)
                For Each tmpRow In tmpTable.Rows
                    If FRecordViewProtect = 1 Then
                        tmpNode = node.Nodes.Add(tmpRow.Item("FID") & "|" & tmpRow.Item("FViewableUsers"), tmpRow.Item("FCode") & "(" & tmpRow.Item("FName") & ")", 1, 1)
                        tmpNode.Tag = "1"
                        If (Type = 1 AndAlso GroupIdIsInList(tmpRow.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(tmpRow.Item("FViewableUsers"), ID)) Then
                            tmpNode.Checked = True
                            tmpNode.ForeColor = Color.SteelBlue
                        Else
                            tmpNode.Checked = IDIsInList(tmpRow.Item("FViewableUsers"), ID, Type)
                        End If
                    Else
                        ' Without record protection, the key is the FID alone, and neither a check
                        ' state nor a Tag is set.
                        tmpNode = node.Nodes.Add(tmpRow.Item("FID"), tmpRow.Item("FCode") & "(" & tmpRow.Item("FName") & ")", 1, 1)
                    End If
                    LoadBasicNodes(ItemClassID, tmpNode, tmpRow("FID"))
                Next
                tmpTable.Dispose()
                tmpTable = Nothing
                ' These are the table's own records at this level. Their nodes also use image 1.
                tmpSQLString = "Select * from " & tmpTableName & " Where FParentID=" & ParentID & " Order by FCode"
                tmpTable = m_Cnn.GetDataTable(tmpSQLString)
                For Each tmpRow In tmpTable.Rows
                    If FRecordViewProtect = 1 Then
                        tmpNode = node.Nodes.Add(tmpRow.Item("FID") & "|" & tmpRow.Item("FViewableUsers"), tmpRow.Item("FCode") & "(" & tmpRow.Item("FName") & ")", 1, 1)
                        tmpNode.Tag = "1"
                        If (Type = 1 AndAlso GroupIdIsInList(tmpRow.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(tmpRow.Item("FViewableUsers"), ID)) Then
                            tmpNode.Checked = True
                            tmpNode.ForeColor = Color.SteelBlue
                        Else
                            tmpNode.Checked = IDIsInList(tmpRow.Item("FViewableUsers"), ID, Type)
                        End If
                    Else
                        tmpNode = node.Nodes.Add(tmpRow.Item("FID"), tmpRow.Item("FCode") & "(" & tmpRow.Item("FName") & ")", 1, 1)
                    End If
                    LoadBasicNodes(ItemClassID, tmpNode, tmpRow("FID"))
                Next
                tmpTable.Dispose()
                tmpTable = Nothing
            Else
                tmpSQLString = "Select * from " & tmpTableName & " Where FParentID=" & ParentID & " Order by FCode"
                tmpTable = m_Cnn.GetDataTable(tmpSQLString)
                For Each tmpRow In tmpTable.Rows
                    ' For a class whose own FDataStyle is 1, the rights list is kept even when
                    ' FRecordViewProtect is not 1.
                    If FDataStyle = 1 OrElse FRecordViewProtect = 1 Then
                        tmpNode = node.Nodes.Add(tmpRow.Item("FID") & "|" & tmpRow.Item("FViewableUsers"), tmpRow.Item("FCode") & "(" & tmpRow.Item("FName") & ")", 1, 1)
                        tmpNode.Tag = "1"
                        If (Type = 1 AndAlso GroupIdIsInList(tmpRow.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(tmpRow.Item("FViewableUsers"), ID)) Then
                            tmpNode.Checked = True
                            tmpNode.ForeColor = Color.SteelBlue
                        Else
                            tmpNode.Checked = IDIsInList(tmpRow.Item("FViewableUsers"), ID, Type)
                        End If
                    Else
                        tmpNode = node.Nodes.Add(tmpRow.Item("FID"), tmpRow.Item("FCode") & "(" & tmpRow.Item("FName") & ")", 1, 1)
                    End If
                    LoadBasicNodes(ItemClassID, tmpNode, tmpRow("FID"))
                Next
                tmpTable.Dispose()
                tmpTable = Nothing
            End If
        End If
        ' At protection level 2, a group-style class also lists its records under each group level
        ' as leaves with image 2, checked by the same rule. These leaves are not recursed into.
        If FDataStyle = 0 Then
            If FRecordViewProtect = 2 Then
                Dim tmpSQLTableName As String = m_Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & SQLEncode(ItemClassID) & "'")
                tmpTable = m_Cnn.GetDataTable("Select FID,FCode,FName,FViewableUsers from " & tmpSQLTableName & " Where FParentID=" & ParentID & " Order by FCode")
                For I = 0 To tmpTable.Rows.Count - 1
                    tmpNode = node.Nodes.Add(tmpTable.Rows(I)("FID") & "|" & tmpTable.Rows(I)("FViewableUsers"), tmpTable.Rows(I)("FCode") & "(" & tmpTable.Rows(I)("FName") & ")")

                    tmpNode.ImageIndex = 2
                    tmpNode.SelectedImageIndex = 2
                    tmpNode.Tag = "1"
                    If (Type = 1 AndAlso GroupIdIsInList(tmpTable.Rows(I).Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(tmpTable.Rows(I).Item("FViewableUsers"), ID)) Then
                        tmpNode.Checked = True
                        tmpNode.ForeColor = Color.SteelBlue
                    Else
                        tmpNode.Checked = IDIsInList(tmpTable.Rows(I).Item("FViewableUsers"), ID, Type)
                    End If
                Next
                tmpTable.Dispose()
                tmpTable = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Setting Checked in code raises this event with Action Unknown. Returning here stops the
    ''' cascades below from re-entering themselves for every node they change.
    ''' </summary>
    Private Sub tvwBasicNode_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If e.Action = TreeViewAction.Unknown Then
            Exit Sub
        End If
        ' The clicked node's state goes down to every descendant that is not inherited.
        SetChildNodeChecked2(e.Node)
        ' From now on the node is drawn as a right of its own.
        e.Node.ForeColor = Color.Black
        ' Checking a node also checks each of its ancestors up to the root; unchecking leaves the
        ' ancestors as they are.
        If e.Node.Checked Then
            SetParentNodeChecked2(e.Node)
        End If
    End Sub

    Private Sub tvwBasicNode_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        ' m_SysSet is raised while SetParentNodeChecked2 writes a parent, so an inherited parent
        ' can be set without the warning.
        If m_SysSet Then Exit Sub
        ' A user click on an inherited (SteelBlue) node is refused, with a message that depends on
        ' Type.
        If e.Node.ForeColor.Equals(Color.SteelBlue) Then
            If Type = 1 Then
                MsgBox(GetLanguageText("User.frmFunctionSet.Prompt1", "不能撤销组所拥有权限，请修改所属组权限或用户所属组！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Else
                MsgBox(GetLanguageText("User.frmFunctionSet.Prompt1.1", "不能撤销上级组所拥有权限，请修改所属上级组权限！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            End If
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' An inherited child is skipped together with its whole subtree.
    ''' </summary>
    Private Sub SetChildNodeChecked2(ByVal Node As System.Windows.Forms.TreeNode)
        Dim ChildNode As System.Windows.Forms.TreeNode
        For Each ChildNode In Node.Nodes

            If Not ChildNode.ForeColor.Equals(Color.SteelBlue) Then
                ChildNode.Checked = Node.Checked
                SetChildNodeChecked2(ChildNode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Walks up to the root. m_SysSet is true only around each assignment, so the parent's
    ''' BeforeCheck lets that one change through.
    ''' </summary>
    Private Sub SetParentNodeChecked2(ByVal Node As System.Windows.Forms.TreeNode)
        If Not Node.Parent Is Nothing Then
            m_SysSet = True
            Node.Parent.Checked = Node.Checked
            m_SysSet = False
            SetParentNodeChecked2(Node.Parent)
        End If
    End Sub
    Private Sub flxgrdReport_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flxgrdReport.DoubleClick
        With flxgrdReport.FlexGrid
            ' Double-clicking a node row of the report grid opens or closes it.
            If .Rows(.Row).IsNode Then
                .Rows(.Row).Node.Expanded = Not .Rows(.Row).Node.Expanded
            End If
        End With
    End Sub


    Private Sub btnCustomPowerExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomPowerExport.Click
        Dim blnChildOnly As Boolean
        ' Only a group node (image 1) offers the choice of exporting just its branch.
        If Not tvwExtendPower.SelectedNode Is Nothing AndAlso tvwExtendPower.SelectedNode.ImageIndex = 1 Then
            If MsgBox("是否仅导出当前选中分支？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
                blnChildOnly = True
            End If
        End If
        Dim tmpSaveFileDlg As New System.Windows.Forms.SaveFileDialog
        With tmpSaveFileDlg
            .DefaultExt = "cmd"
            .FileName = "其它权限描述" & If(blnChildOnly, "-" & tvwExtendPower.SelectedNode.Text, "")
            .Filter = "其它权限描述(*.pwr)|*.pwr|所有文件(*.*)|*.*"
        End With
        Dim tmpExportFile As String
        If tmpSaveFileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            tmpExportFile = tmpSaveFileDlg.FileName
            tmpSaveFileDlg.Dispose()
            tmpSaveFileDlg = Nothing
        Else
            tmpSaveFileDlg.Dispose()
            tmpSaveFileDlg = Nothing
            Exit Sub
        End If
        ' Any old file is removed first, so that Catalog.Create below makes a new, empty database
        ' at this path. A file that cannot be removed stops the export.
        Try
            Dim tmpDeleteFile As New FileInfo(tmpExportFile)
            If tmpDeleteFile.Exists Then tmpDeleteFile.Delete()
            tmpDeleteFile = Nothing
        Catch ex As Exception
            MsgBox("删除文件：" & tmpExportFile & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try
        Try
            Dim cat As New ADOX.Catalog
            ' ADOX creates the empty Jet database file; the tables are then made over an OleDb
            ' connection on the same path.
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & tmpExportFile & ";")
            cat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & tmpExportFile & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try

        Dim tmpAccessCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            tmpAccessCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & tmpExportFile
            tmpAccessCnn.Open()
            Dim tmpSQLString As String
            ' Backticks quote the Jet names. The table takes the columns of t_CustomFunctions that
            ' CopyData fills from the server.
            tmpSQLString = "CREATE TABLE `t_CustomFunctions` (`FID` Long NOT NULL, `FParentID` Long NULL, `FCode` VarChar(50) NULL, `FName` VarChar(50) NULL, `FIsFunction` Bit NULL, `FIndex` Long NULL, `FAbleUsers` VarChar(255) NULL)"
            tmpAccessCnn.Execute(tmpSQLString)
            ' The flag table records whether only a branch was exported. ImportCustomPower reads
            ' it to choose between merging and replacing.
            tmpSQLString = "CREATE TABLE `ExportChildOnly`(`ExportChildOnly` Bit NULL)"
            tmpAccessCnn.Execute(tmpSQLString)
            If blnChildOnly Then
                tmpSQLString = "Insert Into ExportChildOnly(ExportChildOnly)values(1)"
                tmpAccessCnn.Execute(tmpSQLString)
                ' The selected node's Tag holds its FID. That node's own row is copied first, then
                ' all of its descendants.
                m_Cnn.CopyData("t_CustomFunctions", tmpAccessCnn, "FID=" & tvwExtendPower.SelectedNode.Tag)
                ExportChildCustomPower(tmpAccessCnn, tvwExtendPower.SelectedNode.Tag)
            Else
                m_Cnn.CopyData("t_CustomFunctions", tmpAccessCnn, "")
            End If
            tmpAccessCnn.Dispose()
            tmpAccessCnn = Nothing
        Catch ex As Exception
            tmpAccessCnn.Dispose()
            tmpAccessCnn = Nothing
            MsgBox("导出其它权限描述出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Copies the direct children of ID, then recurses into each of them. Every row below ID ends
    ''' up in the file, and a parent is always copied before its children.
    ''' </summary>
    Private Sub ExportChildCustomPower(ByVal AccessCnn As EasyDBConnection, ByVal ID As Integer)
        m_Cnn.CopyData("t_CustomFunctions", AccessCnn, "FParentID=" & ID)
        Dim tmpTable As DataTable
        tmpTable = m_Cnn.GetDataTable("Select FID from t_CustomFunctions Where FParentID=" & ID)
        For Each tmpRow As DataRow In tmpTable.Rows
            ExportChildCustomPower(AccessCnn, tmpRow("FID"))
        Next
        tmpTable.Dispose()
        tmpTable = Nothing
    End Sub
    Private Sub btnCustomPowerImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomPowerImport.Click
        Dim tmpOpenFile As New System.Windows.Forms.OpenFileDialog
        tmpOpenFile.Filter = "其它权限描述(*.pwr)|*.pwr|所有文件(*.*)|*.*"
        If tmpOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            If ImportCustomPower(tmpOpenFile.FileName) Then
                tvwExtendPower.Nodes.Clear()
                tvwExtendPower.Nodes.Add("权限")
                ' The tree is rebuilt from a new root "权限" with parent 0, so the imported rows
                ' appear.
                LoadCustomFunctionTree(tvwExtendPower.Nodes(0), 0)
                tvwExtendPower.SelectedNode = tvwExtendPower.Nodes(0)
                tvwExtendPower.Nodes(0).Expand()
            End If
        End If
        tmpOpenFile.Dispose()
        tmpOpenFile = Nothing
    End Sub

    ''' <summary>
    ''' Both modes run in one transaction on m_Cnn. True is returned only after the commit; every
    ''' failure rolls back and returns False.
    ''' </summary>
    Private Function ImportCustomPower(ByVal FileName As String) As Boolean
        Dim tmpAccessCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)
        m_Cnn.BeginTrans()
        Try
            tmpAccessCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            tmpAccessCnn.Open()
            Dim tmpExportChildOnly As Boolean = tmpAccessCnn.GetSingleValue("Select ExportChildOnly from ExportChildOnly")
            If tmpExportChildOnly Then
                ' Each row brings its parent's FCode from the file and comes in FParentID, FIndex
                ' order. Rows whose FCode already exists on the server are skipped, so a code is
                ' never imported twice.
                Dim tmpTable As DataTable = tmpAccessCnn.GetDataTable("Select a.*,b.FCode as FParentCode from t_CustomFunctions a left outer join t_CustomFunctions b on a.FParentID=b.FID order by a.FParentID,a.FIndex")
                For Each tmpRow As DataRow In tmpTable.Rows
                    If m_Cnn.GetSingleValue("Select count(*) from t_CustomFunctions Where FCode='" & SQLEncode(tmpRow("FCode")) & "'") = 0 Then
                        ' A NewID of 0 aborts the whole import: the transaction is rolled back and
                        ' nothing is kept.
                        Dim NewID As Integer = Val(GetDBKey("t_CustomFunctions", "FID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.recAdd, "", "", "", "此代码已使用！"))
                        If NewID = 0 Then
                            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                            tmpAccessCnn.Dispose()
                            Exit Function
                        End If
                        ' The parent is looked up by code in the server table, so the imported row
                        ' hangs under the function that has its file parent's code.
                        Dim ParentID As Integer = m_Cnn.GetSingleValue("Select FID from t_CustomFunctions Where FCode='" & SQLEncode(IsNull(tmpRow("FParentCode"), "", "", False)) & "'")
                        ' FAbleUsers is not imported, so new functions start with no users.
                        m_Cnn.Execute("Insert Into t_CustomFunctions(FID,FCode,FName,FParentID,FIsFunction,FIndex)" & _
                                      "Values(" & NewID & ",'" & SQLEncode(tmpRow("FCode")) & "','" & SQLEncode(tmpRow("FName")) & "'," & _
                                      ParentID & "," & IIf(tmpRow("FIsFunction"), 1, 0) & "," & CLng(tmpRow("FIndex")) & ")")
                    End If
                Next
                tmpTable.Dispose()
                tmpTable = Nothing
            Else
                ' Full replace: the current user list of each FID is saved first, then all rows
                ' are deleted and the file's rows copied in. The saved lists are then written back
                ' by FID, so a function keeps its users when the file has it under the same FID.
                Dim tmpTable As DataTable = m_Cnn.GetDataTable("Select FID,IsNull(FAbleUsers,'') as FAbleUsers from t_CustomFunctions")
                m_Cnn.Execute("Delete from t_CustomFunctions")
                tmpAccessCnn.CopyData("t_CustomFunctions", m_Cnn, "")
                For Each tmpRow As DataRow In tmpTable.Rows
                    m_Cnn.Execute("Update t_CustomFunctions set FAbleUsers='" & SQLEncode(tmpRow("FAbleUsers")) & "' Where FID=" & tmpRow("FID"))
                Next
                tmpTable = Nothing
            End If
            ' The commit is reached only after every row has been written.
            m_Cnn.CommitTrans()
            tmpAccessCnn.Dispose()
            tmpAccessCnn = Nothing
            Return True
        Catch ex As Exception
            ' Rolls back only while a transaction is still open. The file connection is disposed
            ' on every path.
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            tmpAccessCnn.Dispose()
            tmpAccessCnn = Nothing
            MsgBox("导入其它权限描述错误，信息：" & ex.Message, MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End Try
    End Function


    Private Sub cmdFunctionMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFunctionMgr.Click
        Dim tmpFunctionSetCustomNodeMgr As New frmFunctionSetCustomNodeMgr
        ' The selected node's Tag gives the manager dialog its parent ID, so a node has to be
        ' selected. The tree is reloaded after the dialog closes.
        tmpFunctionSetCustomNodeMgr.ParentID = Val(tvwExtendPower.SelectedNode.Tag)
        tmpFunctionSetCustomNodeMgr.ShowDialog()
        tmpFunctionSetCustomNodeMgr.Dispose()
        tmpFunctionSetCustomNodeMgr = Nothing
        RefreshCustomFunctionTree()
    End Sub
End Class
