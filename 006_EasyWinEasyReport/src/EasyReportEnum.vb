Public Enum FormShowConstants
    vbModeless = 0     ' 0 -Modeless 
    vbModal = 1      ' 1 - Modal 
    ' Spellings the other parts use.
    vbNormal = vbModeless
    Modaless = vbModeless
    Modal = vbModal
    OpenDialog = vbModal
End Enum

Public Enum QueryTypeEnum
Report = 0 '报表
Custom = 1 '组织指标项取数据
    ' Spellings the other parts use: report queries are FQueryType 0, custom (filter) queries 1.
    SQLTable = Report
    QueryReport = Report
    QueryFast = Report
    SQL = Custom
    FilterQuery = Custom
End Enum

Public Enum RetrieveAfterOpenEnum
    None = 0 '打开后不自动调用重新取数据
    ShowFilterDialog = 1 '打开后自动调用重新取数据,显示表头的过滤页面
    NotShowFilterDialog = 2 '打开后自动调用重新取数据,不显示表头的过滤页面
    ' Spellings the other parts use: a related report opened with its filter reads its data at once.
    AutoProcess = NotShowFilterDialog
    RetrieveBill = NotShowFilterDialog
    roMainDetail = NotShowFilterDialog
    RetrieveWithFilter = NotShowFilterDialog
    DoNothing = None
End Enum
