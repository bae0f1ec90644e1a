''' <summary>
''' Picks bills of a template (ModBillList.SelBill): the bill header fields as columns, the
''' template's quick filter, adding and opening bills and the bills they refer to.
''' </summary>
Public Class frmSelBill
    Inherits SelDataForm

    Public Sub New()
        MyBase.New()
        Me.Name = "frmSelBill"
    End Sub

    Protected Overrides ReadOnly Property SettingKey() As String
        Get
            Return "MiriBex-" & TemplateID & "-SelBillList"
        End Get
    End Property

    ''' <summary>
    ''' Without a quick filter the template's filter dialog gives the conditions.
    ''' </summary>
    Protected Overrides Function GetConditions(ByRef Where As String, ByRef Having As String) As Boolean
        If Not EasyWhere.GetWhere(TemplateID, Win.EasyWhere.QueryTypeEnum.BillBase, Nothing, False, Nothing) Then Return False
        Where = EasyWhere.WhereString
        Return True
    End Function

End Class
