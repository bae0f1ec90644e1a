' Climbs a user group's parent chain in t_UserGroup and reports whether any ancestor ID appears in
' the given comma-separated list.
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase

Partial Friend Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

    '判断是否有父类的用户在列表中,备注:返回True 列表中有父用户,False 无父用户
    Private Function ParentGroupIDsInList(ByVal List As Object, ByVal GroupID As Integer) As Boolean
        Dim i As Integer
        Dim sAry() As String
        Dim SearchID As Integer
        Dim ExistFlag As Boolean
        If IsDBNull(List) Then Return False
        sAry = Split(EasyFC.GetSubString(CStr(List), ";", 2), ",")

        SearchID = CInt(ModMain.m_Cnn.GetSingleValue("Select IsNull(FParentID,0) from t_UserGroup Where FID=" & GroupID))
        ' IsNull turns a missing parent into 0, which ends the climb; for example, group 5 with
        ' parent 3 whose parent is null checks only 3.
        While SearchID > 0
            For i = 0 To sAry.Length - 1
                ' Val reads each entry as a number.
                If Val(sAry(i)) = SearchID Then
                    Return True
                End If
            Next
            SearchID = CInt(ModMain.m_Cnn.GetSingleValue("Select IsNull(FParentID,0) from t_UserGroup Where FID=" & SearchID))
        End While
        ' This is reached only when no ancestor matched, and ExistFlag is never set, so it returns
        ' False.
        Return ExistFlag
    End Function

End Class
