''' <summary>
''' DBKeyDataType 关键字的数据类型: String 加引号比较, Numeric 按数字比较和递增
''' </summary>
Public Enum DBKeyDataType
    '-----------------------------------------
    '字符
    [String] = 0
    '-----------------------------------------
    '数字
    Numeric = 1
    '-----------------------------------------
End Enum
