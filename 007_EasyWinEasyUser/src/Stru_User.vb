''' <summary>
''' Stru_User 复制授权时保存的一个用户或用户组
''' </summary>
Public Structure Stru_User
    Public ID As Integer
    Public Name As String
End Structure
