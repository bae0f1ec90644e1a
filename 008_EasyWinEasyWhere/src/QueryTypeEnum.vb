''' <summary>
''' Six query kinds where only Report is set to 0, so the rest count up in order from CustomQuery as
''' 1 to BillDetail as 5.
''' </summary>
Public Enum QueryTypeEnum
    Report = 0
    CustomQuery
    CustomFilter
    Basic
    BillBase
    BillDetail
End Enum
