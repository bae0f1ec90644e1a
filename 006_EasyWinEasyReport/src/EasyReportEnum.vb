Public Enum FormShowConstants
    vbModeless = 0     ' 0 -Modeless 
    vbModal = 1      ' 1 - Modal 
End Enum

Public Enum QueryTypeEnum
Report = 0 '报表
Custom = 1 '组织指标项取数据
End Enum

Public Enum RetrieveAfterOpenEnum
    None = 0 '打开后不自动调用重新取数据
    ShowFilterDialog = 1 '打开后自动调用重新取数据,显示表头的过滤页面
    NotShowFilterDialog = 2 '打开后自动调用重新取数据,不显示表头的过滤页面
End Enum
