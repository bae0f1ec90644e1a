' Reports whether a panel other than the selected object, directly inside the container, already
' has the given name, ignoring case.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports C1.Win.C1BarCode
Imports Easy.Win.DB
Imports C1.Win.C1Chart
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Partial Public Class frmPrintProperty
    Inherits System.Windows.Forms.Form

    Private Function ContainerNameExist(ByVal Container As Object, ByVal Name As String, ByVal SelObj As Object) As Boolean
        For Each obj In Container.Controls
            If TypeOf obj Is Easy.Win.Input.Panel Then
                If LCase(obj.Name) = LCase(Name) Then
                    ' Excluding SelObj lets the selected panel keep or re-case its own name
                    ' without counting it as a clash.
                    If Not obj.Equals(SelObj) Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function


End Class
