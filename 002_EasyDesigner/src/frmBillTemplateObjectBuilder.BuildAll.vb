' Creates designer objects in bulk from table metadata. After the user confirms, it reads the
' column list for the designer's update table from one of three metadata sources, chosen by the
' table's type. It builds a base object for each column that does not already have one. For type-2
' tables in template class 0, it also builds a grid for each other table in the same group. All
' new objects go into one array and are registered as a single undo step. The context-menu
' commands reuse the button handlers.
Imports Easy.Win
Partial Public Class frmBillTemplateObjectBuilder
    Inherits System.Windows.Forms.Form
    Friend WithEvents btnBuildObject As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents btnBuildAllObj As System.Windows.Forms.Button
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu

    Private Sub btnBuildAllObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '创建所有一级对象
        If MsgBox("确定生成所有一级对象？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then
            Return
        End If
        Dim SQL As String
        Dim TableID As Integer
        Dim Row As DataRow
        Dim Table As DataTable
        Dim Count As Integer
        Dim Obj() As Object
        Dim GroupID As Integer
        ' A type of 1, 2 or 3 picks the metadata query. Any other value leaves SQL unassigned,
        ' which compares equal to "", so nothing is built but the completion message still
        ' appears.
        Select Case GetTableNameType(DesignForm.UpdateTableName)
            Case 1
                SQL = "Select b.FSQLColumnName,b.FName from t_ItemClass a Inner Join t_ItemPropDesc b on a.FItemClassID=b.FItemClassID Where a.FSQLTableName='" & Replace(DesignForm.UpdateTableName, "'", "''") & "' Order by b.FIndex"
            Case 2
                TableID = Cnn.GetSingleValue("Select FTableID from t_m_DBTable Where FSQLTableName='" & Replace(DesignForm.UpdateTableName, "'", "''") & "'")
                SQL = "Select FSQLColumnName,FName,FSrcTable from t_m_DBField Where FTableID=" & TableID & " Order by FIndex"
            Case 3
                TableID = Cnn.GetSingleValue("Select FTableID from t_CustomTable Where FSQLTableName='" & Replace(DesignForm.UpdateTableName, "'", "''") & "' And FSystemID=0")
                SQL = "Select FSQLColumnName,FName,FSrcTable from t_CustomTableField Where FTableID=" & TableID & " Order by FIndex"
        End Select
        If SQL <> "" Then

            '构建主项对象
            Table = Cnn.GetDataTable(SQL)
            For Each Row In Table.Rows
                '检测是否存在
                If BaseExists(Row.Item("FSQLColumnName")) Then

                Else
                    ' Grows the array by one slot for each new object, with Count as the next free
                    ' index. For example, after two builds Obj spans 0..1 and Count is 2. Columns
                    ' that already exist are skipped, so repeated runs do not duplicate objects.
                    ReDim Preserve Obj(Count)
                    Obj(Count) = BuildBaseOBj(Row.Item("FSQLColumnName"))
                    Count += 1
                End If
            Next

            ' Grids are added only in this case, and the step reuses the TableID found in Case 2.
            If DesignForm.TemplateClass = 0 AndAlso GetTableNameType(DesignForm.UpdateTableName) = 2 Then
                GroupID = Cnn.GetSingleValue("Select FGroupID from t_m_DBTable Where FTableID=" & TableID)
                ' Sibling tables in the same group with FOrder above 1 each become a grid, in
                ' FIndex order.
                Table = Cnn.GetDataTable("Select FSQLTableName,FTableID from t_m_DBTable Where FGroupID=" & GroupID & " And FOrder>1 Order by FIndex")
                For Each Row In Table.Rows
                    If GridExists(Row.Item("FSQLTableName")) Then
                    Else
                        ReDim Preserve Obj(Count)
                        Obj(Count) = BuildGrid(Row.Item("FSQLTableName"))
                        Count += 1
                    End If
                Next
            End If

            ' Obj stays Nothing when nothing new was built, so no undo entry is added and Edited
            ' is left unchanged.
            If Not Obj Is Nothing Then
                AddUnDoProcess(DesignForm, "DeleteControl", GetProcessObjInfos(Obj))
                DesignForm.Edited = True
            End If
        End If

        MsgBox("对象生成完毕！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub cmdBuilder_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        btnBuildObject_Click(btnBuildObject, Nothing)
    End Sub

    ''' <summary>
    ''' The node under the pointer is selected first, so the menu commands act on it.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim Node As TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
            If Not Node Is Nothing Then
                TreeView1.SelectedNode = Node
            End If
            ' The menu opens even when the click misses every node.
            C1ContextMenu1.ShowContextMenu(sender, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub cmdBuilderAll_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        btnBuildAllObj_Click(btnBuildAllObj, Nothing)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EasyUser.Help(Me, "Designer", Me.Name)
    End Sub
End Class
