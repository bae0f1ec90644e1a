''' <summary>
''' Picks lines of a bill grid (ModBillList.SelBillDetail): the grid's columns, opening the bill a
''' line belongs to.
''' </summary>
Public Class frmSelBillDetail
    Inherits SelDataForm

    Public Sub New()
        MyBase.New()
        Me.Name = "frmSelBillDetail"
        ' Lines are not added here.
        cmdNew.Visible = False
        mniOpenBill.Delimiter = True
    End Sub

    Protected Overrides ReadOnly Property SettingKey() As String
        Get
            Return "MiriBex-" & TemplateID & "-SelBillDetailList"
        End Get
    End Property

End Class
