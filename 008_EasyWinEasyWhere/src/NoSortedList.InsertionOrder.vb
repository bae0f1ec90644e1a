' A SortedList that also records its keys in an ArrayList in Add order, and Keys returns that
' list, so enumerating keys follows insertion order while lookups still use the sorted base.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class NoSortedList
    Inherits SortedList

#Region "Construct"
    Public Sub New()
    End Sub
#End Region

#Region "Private membership variables"
    Private list As New ArrayList
#End Region

#Region "Public Overides"

    Public Overrides Sub Add(ByVal key As Object, ByVal value As Object)
        ' The base is added to first, so a duplicate key throws before the order list changes.
        MyBase.Add(key, value)
        list.Add(key)
    End Sub

    Public Overrides Sub Clear()
        MyBase.Clear()
        list.Clear()
    End Sub

    Public Overrides Sub Remove(ByVal key As Object)
        list.Remove(key)
        MyBase.Remove(key)
    End Sub

    Public Overrides ReadOnly Property Keys() As System.Collections.ICollection
        Get
            Return list
        End Get
    End Property
#End Region
End Class
