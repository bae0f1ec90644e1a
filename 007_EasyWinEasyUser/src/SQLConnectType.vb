''' <summary>
''' SQLConnectType SQL服务器的连接类型
''' </summary>
Public Enum SQLConnectType
    '-----------------------------------------
    '客户端Windows身份
    Windows身份 = 0
    '-----------------------------------------
    '客户端SQLServer用户身份
    SQLServer身份 = 1
    '-----------------------------------------
End Enum
