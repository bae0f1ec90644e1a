''' <summary>
''' Picks rows of a custom query (ModBillList.SelCustomData): the query's output fields as columns,
''' its quick filter or filter dialog.
''' </summary>
Public Class frmSelCustomData
    Inherits SelDataForm

    Public Sub New()
        MyBase.New()
        Me.Name = "frmSelCustomData"
        ' Custom data has no bills to add or open.
        cmdNew.Visible = False
        cmdOpenBill.Visible = False
    End Sub

    Protected Overrides ReadOnly Property SettingKey() As String
        Get
            Return "MiriBex-" & QueryType & "-" & QueryID & "-SelCustomDataList"
        End Get
    End Property

    Protected Overrides Function GetConditions(ByRef Where As String, ByRef Having As String) As Boolean
        If Not EasyWhere.GetWhere(QueryID, QueryType) Then Return False
        Where = EasyWhere.WhereString
        Having = EasyWhere.HavingString
        Return True
    End Function

End Class
