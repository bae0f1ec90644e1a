' Fills a combo box with the layer and with certain kinds of controls from the designer page, and
' keeps a parallel objs array so that each combo index maps to its object. It can also turn a
' comma list of navigation node IDs into display names. ReadObjectList rebuilds the combo items
' and objs together, then calls LocateToObject to restore the selection, so objs and
' Combo_Obj.Items must stay aligned index for index. GetActiveNodeName resolves the group IDs by
' querying t_menu_tvw_group through ModMain.Cnn.
Partial Public Class frmNvgLayerProperty
    Inherits System.Windows.Forms.Form

    Sub ReadObjectList(Optional ByVal mainSelObj As Object = Nothing)
        ' Pending property grid edits are committed before the list and the selection change
        ' beneath the grid.
        Me.PropGrid.FinishEditing()
        Dim my_controls As Collection = GetControls(DesignerForm.Page)
        Dim o As Object
        With Me.Combo_Obj
            ' When no object is passed, the object chosen now is taken from objs before the list
            ' is cleared, so the same object can be chosen again after the rebuild.
            If mainSelObj Is Nothing AndAlso .Items.Count > 0 Then
                mainSelObj = objs(.SelectedIndex)
            End If
            .Items.Clear()
            .Items.Add("层")
            ' Index 0 always holds the designer form itself, paired with the layer item added on
            ' the line above.
            ReDim objs(0)
            objs(0) = Me.DesignerForm
            ' Each kind of control gets its own pass, so entries are grouped in a fixed order:
            ' commands, labels, images, lines, tab controls, split containers, data containers and
            ' task message grids. Each match adds one item and grows objs by one, which keeps the
            ' indexes aligned.
            For Each o In my_controls
                ' The first four kinds are matched by exact type name, so subclasses with other
                ' names are not listed. The last four use TypeOf, which also matches derived
                ' types.
                If o.GetType.Name = "MenuCommandAction" Then
                    .Items.Add("命令 " & IIf(o.UserText = "", o.ActiveCommandText, o.UserText))
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
            For Each o In my_controls
                If o.GetType.Name = "EasyLabel" Then
                    .Items.Add("标签" & IIf(o.name <> "", "<" & o.name & ">", "") & " " & o.Text)
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
            For Each o In my_controls
                If o.GetType.Name = "EasyImage" Then
                    .Items.Add("图片" & IIf(o.DB_FieldName <> "", "[" & o.DB_FieldName & "]" & IIf(o.name <> "", "<" & o.name & ">", ""), ""))
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
            For Each o In my_controls
                If o.GetType.Name = "Line" Then
                    .Items.Add("线条" & IIf(o.name <> "", "<" & o.name & ">", ""))
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
            For Each o In my_controls
                If TypeOf (o) Is TabControl Then
                    .Items.Add("页框")
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
            For Each o In my_controls
                If TypeOf (o) Is Global.Easy.Win.Input.SplitContainer Then
                    .Items.Add("分割容器")
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
            For Each o In my_controls
                If TypeOf (o) Is Global.Easy.Win.EasyReport.DataFormContainer Then
                    .Items.Add("数据容器")
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
            For Each o In my_controls
                If TypeOf (o) Is Global.Easy.Win.OA.TaskMsgGrid Then
                    .Items.Add("OA消息表格")
                    ReDim Preserve objs(UBound(objs) + 1)
                    objs(UBound(objs)) = o
                End If
            Next
        End With
        ' The remembered object is looked up again, because clearing the items reset the
        ' selection.
        LocateToObject(mainSelObj)
    End Sub

    Sub LocateToObject(ByVal obj As Object)
        ' Tag stays "locate" while SelectedIndex is set here in code, and it is cleared on every
        ' exit path.
        Me.Combo_Obj.Tag = "locate"
        Me.PropGrid.FinishEditing()
        If obj Is Nothing Then
            Me.Combo_Obj.SelectedIndex = 0
        Else
            For i As Integer = 0 To UBound(objs)
                ' Object.Equals uses the object's own Equals, which is reference identity unless
                ' the type overrides it.
                If Object.Equals(objs(i), obj) Then
                    Me.Combo_Obj.SelectedIndex = i
                    Me.Combo_Obj.Tag = ""
                    Exit Sub
                End If
            Next
            ' An object that is no longer in the list falls back to index 0, the layer.
            Me.Combo_Obj.SelectedIndex = 0
        End If
        Me.Combo_Obj.Tag = ""
    End Sub

    Private Function GetActiveNodeName(ByVal NodesID As String) As String
        Dim n, txt, NodeName As String
        ' Each comma-separated piece of NodesID is mapped to a name on its own.
        For i As Integer = 1 To Global.Easy.Win.EasyFC.GetSubStringN(NodesID, ",")
            n = Global.Easy.Win.EasyFC.GetSubString(NodesID, ",", i)
            Select Case True
                Case n = "UserMgr"
                    NodeName = "操作用户及权限设置"
                Case n = "AccountMgr"
                    NodeName = "帐套管理"
                Case n = "CodeFormatSet"
                    NodeName = "编码格式管理"
                Case n = "BasicSet"
                    NodeName = "所有基础资料"
                Case n = "Bas"
                    NodeName = "基础资料"
                Case n = "Ass"
                    NodeName = "辅助资料"
                ' The number after the prefix is read with Val. For example, "B-Group:5" queries
                ' the Basic class with FID=5.
                Case Microsoft.VisualBasic.Left(n, 8) = "B-Group:"
                    NodeName = ModMain.Cnn.GetSingleValue("Select FName from t_menu_tvw_group Where FClass='Basic' And FID=" & Val(Mid(n, 9)))
                Case Microsoft.VisualBasic.Left(n, 8) = "A-Group:"
                    NodeName = ModMain.Cnn.GetSingleValue("Select FName from t_menu_tvw_group Where FClass='Ass' And FID=" & Val(Mid(n, 9)))
                Case Microsoft.VisualBasic.Left(n, 8) = "T-Group:"
                    NodeName = ModMain.Cnn.GetSingleValue("Select FName from t_menu_tvw_group Where FClass='Bill' And FID=" & Val(Mid(n, 9)))
                ' This case does not collide with "T-Group:", because the first 8 characters of
                ' "T-Group-List:" are "T-Group-". The ID therefore starts at character 14.
                Case Microsoft.VisualBasic.Left(n, 13) = "T-Group-List:"
                    NodeName = ModMain.Cnn.GetSingleValue("Select FName from t_menu_tvw_group Where FClass='Bill' And FID=" & Val(Mid(n, 14)))
                Case Microsoft.VisualBasic.Left(n, 8) = "R-Group:"
                    NodeName = ModMain.Cnn.GetSingleValue("Select FName from t_menu_tvw_group Where FClass='Report' And FID=" & Val(Mid(n, 9)))
                Case Microsoft.VisualBasic.Left(n, 10) = "UDF-Group:"
                    NodeName = ModMain.Cnn.GetSingleValue("Select FName from t_menu_tvw_group Where FClass='UDFCmd' And FID=" & Val(Mid(n, 11)))
                ' IDs that are not recognised pass through unchanged as their own name.
                Case Else
                    NodeName = n
            End Select
            ' Commas go only between names, so "Bas,Ass" becomes the two names joined by one
            ' comma.
            txt = txt & IIf(txt <> "", ",", "") & NodeName
        Next
        Return txt
    End Function


End Class
