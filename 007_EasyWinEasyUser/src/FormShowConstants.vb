''' <summary>
''' FormShowConstants 窗体显示方式
''' </summary>
Public Enum FormShowConstants
    '-----------------------------------------
    '无模式
    vbModeless = 0
    '-----------------------------------------
    '模式
    vbModal = 1
    '-----------------------------------------
End Enum
