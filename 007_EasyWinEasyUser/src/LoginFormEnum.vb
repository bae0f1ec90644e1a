''' <summary>
''' 登录窗口类型:两个窗口,1用户库登录,2数据中心登陆
''' </summary>
Public Enum LoginFormEnum
    ''' <summary>
    ''' Values are implicit: UserDB is 0, CenterDB 1; reordering renumbers them.
    ''' </summary>
    UserDB
    CenterDB
End Enum
