' Fills a tree node's children from two queries, each filtered by the parent ID taken from the
' node's tag. The first adds sub-group nodes from t_menu_tvw_group and the second adds
' business-type nodes from t_submestype. For a non-default language, names come from
' t_LanguageData and fall back to the stored name. Group nodes get a blank child, and their tags
' carry the ID and the node key.
Imports Easy.Win.DB
Imports Easy.Win.MessageBox
Imports Easy.Data
Imports Easy.Win.EasyWhere
Imports System.Windows.Forms

Partial Public Class BaseManagerForm
    Inherits Form

    Private Sub LoadAss(ByVal node As TreeNode)
        Dim sSQL As String
        If EasyUser.IsDefaultLanguage Then
            ' Mid(node.Tag, 3) drops the two-character prefix. For example, the tag "GA12|001"
            ' gives Val("12|001") = 12, because Val stops at the first character that isn't a
            ' digit.
            sSQL = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Ass' And FParentID=" & Val(Mid(node.Tag, 3)) & " Order by FCode"
        Else
            sSQL = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a " & _
            "left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Ass.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language & "", "'", "''") & "' " & _
            "Where a.FClass='Ass' And a.FParentID=" & Val(Mid(node.Tag, 3)) & " Order by a.FCode"
        End If
        Dim objData As DataTable = CnnMain.GetDataTable(sSQL)
        Dim r As DataRow, n As TreeNode
        For Each r In objData.Rows
            If EasyUser.HiddenNotAbleData Then
                ' When hidden data is on, a group is skipped if no visible, permitted type exists
                ' anywhere under its node-key prefix.
                If CnnMain.GetSingleValue("Select count(FTypeID) from t_submestype a left outer join t_menu_tvw_group b on a.FParentID=b.FID Where b.FClass='Ass' And b.FNodeKey like '" & Replace(r!FNodeKey & "", "'", "''") & "%' And a.FVisible=1 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1") = 0 Then
                    Continue For
                End If
            End If
            n = node.Nodes.Add(r!FName)
            n.ImageIndex = 0
            n.SelectedImageIndex = 1
            n.Tag = "GA" & r!FID & "|" & r!FNodeKey
            ' The blank child gives the node an expand marker before its own children are loaded.
            n.Nodes.Add("")
        Next
        objData.Dispose()

        '加载业务
        If EasyUser.IsDefaultLanguage Then
            sSQL = "Select FTypeID,FName from t_submestype where FParentID=" & Val(Mid(node.Tag, 3)) & " And FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", "") & " Order by FIndex"
        Else
            sSQL = "Select a.FTypeID,IsNull(l.FText,a.FName) as FName from t_submestype a " & _
            "left outer join t_LanguageData l on l.FKey='t_SubMesType.'+a.FTypeID And l.FLanguageName='" & Replace(EasyUser.Language & "", "'", "''") & "' And l.FClass=1 " & _
            "where a.FParentID=" & Val(Mid(node.Tag, 3)) & " And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") & " Order by a.FIndex"
        End If
        objData = CnnMain.GetDataTable(sSQL)
        For Each r In objData.Rows
            n = node.Nodes.Add(r!FName)
            n.ImageIndex = 0
            n.SelectedImageIndex = 1
            ' Type node tags are "A" followed by the type ID, unlike the "GA" tags on group nodes.
            n.Tag = "A" & r!FTypeID
        Next
        objData.Dispose()
        objData = Nothing
    End Sub
End Class
