' Keeps EasyItem objects in a Hashtable keyed by the lowercased Item name, with the same
' add-or-merge behaviour, but a missing name gives Nothing instead of raising an exception.
Option Explicit On 
Public Class EasyList
	Private m_Items As New Hashtable
	Public Sub New()
	End Sub

       Public ReadOnly Property Count() As Integer
           Get
               Return m_Items.Count
           End Get
       End Property

       Public ReadOnly Property Values() As ICollection
           Get
               Return m_Items.Values
           End Get
       End Property
       Default Public ReadOnly Property DefaultItem(ByVal name As String) As EasyItem
           Get
               Return CType(m_Items(LCase(name)), EasyItem)
           End Get
       End Property
	Public ReadOnly Property Item(ByVal ItemName As String) As EasyItem
		Get
			Return CType(m_Items(LCase(ItemName)), EasyItem)
		End Get
	End Property
       ''' <summary>
       ''' Index counts from 0 in the Hashtable's enumeration order, which need not match insertion
       ''' order; an out-of-range index gives Nothing. Each call walks the values from the start.
       ''' </summary>
       Public ReadOnly Property Item(ByVal Index As Integer) As EasyItem
           Get
               Dim objItem As EasyItem
               Dim i As Integer = 0
               For Each objItem In m_Items.Values
                   If i = Index Then Return objItem
                   i += 1
               Next
               Return Nothing
           End Get
       End Property
	Public Sub Add(ByVal value As EasyItem)
		Try
			' A Hashtable lookup of an absent key yields Nothing.
			If IsNothing(m_Items.Item(LCase(value.Item))) Then
				m_Items.Add(LCase(value.Item), value)
			Else
				With CType(m_Items(LCase(value.Item)), EasyItem)
					.Value = value.Value
					.Describe = value.Describe
                       .tag = value.tag
				End With
			End If
		Catch ex As Exception
		End Try
	End Sub
	Public Sub Clear()
		Me.m_Items.Clear()
	End Sub
End Class
