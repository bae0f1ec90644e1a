''' <summary>
''' Builds a condition (for example when an object is printed): TextBox1 holds it, the list offers
''' the fields of the print page, a double-click inserts one as [field].
''' </summary>
Public Class frmBooleanExpressionBuilder
    Inherits frmExpressionBuilder

    Public Sub New()
        MyBase.New()
        Me.Text = "条件表达式"
    End Sub

End Class
