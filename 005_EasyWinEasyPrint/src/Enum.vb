''' <summary>打印模板类型</summary>
Public Enum PrintTemplateTypeEnum
    ''' <summary>票据模板</summary>
    Bill
    ''' <summary>票据格式模板</summary>
    BillFormat
    ''' <summary>报表模板</summary>
    Report
    ''' <summary>报表格式模板</summary>
    ReportFormat
    ''' <summary>基础打印模板(没有实现IPPrintView接口,即无数据层接口等.)</summary>
    Basic
    ''' <summary>基础打印格式模板(没有实现IPPrintView接口,即无数据层接口)</summary>
    BasicFormat
    ''' <summary>XML模板(记事本修改)</summary>
    XML
    ''' <summary>xml格式模板(记事本修改)</summary>
    XMLFormat
    ''' <summary>其他</summary>
    Other
End Enum

''' <summary>打印模板类别</summary>
Public Enum PrintTemplateClassEnum
    ''' <summary>票据模板</summary>
    Bill
    ''' <summary>报表模板</summary>
    Report
    ''' <summary>基础打印模板(没有实现IPPrintView接口,即无数据层接口等.)</summary>
    Basic
    ''' <summary>其他</summary>
    Other
    ' Spellings the other parts use for the classes above (basic-item cards, bills and exports are
    ' basic print templates; report grids are report templates).
    eptcReport = Report
    Grid = Report
    BasicItem = Basic
    BasicItemBill = Basic
    Card = Basic
    ExportFormat = Basic
End Enum

''' <summary>导出类型</summary>
Public Enum ExportTypeEnum
    ''' <summary>
    ''' Preview is 0, so an ExportTypeEnum field that is never assigned means preview. The explicit
    ''' numbers stay fixed even if members are reordered, which matters wherever these values are
    ''' stored or cast.
    ''' </summary>
    Preview = 0
    ''' <summary>自动打印</summary>
    Print = 1
    ''' <summary>保存为PDF格式文档</summary>
    PDF = 2
End Enum

''' <summary>打印页面跟随方式</summary>
Public Enum PrintFollowTypeEnum
    ''' <summary>内联.</summary>
    InLine = 0
    ''' <summary>块.</summary>
    Block = 1
End Enum
