''' <summary>
''' UserTableTypeEnum 权限列表中的对象: Users 为当前登录用户(传作 UserID 时即 0, 表示当前用户)
''' </summary>
Public Enum UserTableTypeEnum
    Users = 0
End Enum
