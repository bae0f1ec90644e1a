''' <summary>
''' RegisterTypeEnum 注册类型
''' </summary>
Public Enum RegisterTypeEnum
    ''' <summary>
    ''' 服务器版
    ''' </summary>
    Server
    ''' <summary>
    ''' 客户端版
    ''' </summary>
    Client
    ''' <summary>
    ''' 服务器版(优先使用UKey)
    ''' </summary>
    ServerUKey
    ''' <summary>
    ''' 客户端版(优先使用UKey)
    ''' </summary>
    ClientUKey
    ''' <summary>
    ''' 服务器版(优先使用UKey)-无客户端销售信息
    ''' </summary>
    ServerUKeyWithoutClientInfo
    ''' <summary>
    ''' 客户端版(优先使用UKey)-无客户端销售信息
    ''' </summary>
    ClientUKeyWithoutClientInfo
End Enum
