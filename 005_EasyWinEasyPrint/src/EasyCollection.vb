' Keeps EasyItem objects in a Visual Basic Collection keyed by the lowercased Item name, so name
' lookups ignore case. Adding a name already present copies Value, Describe and tag onto the
' stored object instead of adding a second entry.
Option Explicit On 
Public Class EasyCollection
    
	Private m_Items As New Collection
	Public Sub New()
	End Sub

       Public ReadOnly Property Count() As Integer
           Get
               Return m_Items.Count
           End Get
       End Property

       Public ReadOnly Property Values() As Collection
           Get
               Return m_Items
           End Get
       End Property
       ''' <summary>
       ''' Gives Nothing for a missing name: the lookup exception is caught and the getter ends
       ''' without returning a value.
       ''' </summary>
       Default Public ReadOnly Property DefaultItem(ByVal name As String) As EasyItem
           Get
               Try
                   Return CType(m_Items(LCase(name)), EasyItem)
               Catch ex As Exception
               End Try

           End Get
       End Property
	Public ReadOnly Property Item(ByVal ItemName As String) As EasyItem
		Get
			ItemName = LCase(ItemName)
			Try
                   Return CType(m_Items(ItemName), EasyItem)
			Catch ex As Exception
                   Return Nothing
			End Try
		End Get
	End Property
       ''' <summary>
       ''' Index is 1-based, as in the Visual Basic Collection; 0 or past Count throws.
       ''' </summary>
       Public ReadOnly Property Item(ByVal Index As Integer) As EasyItem
           Get
               Return CType(m_Items(Index), EasyItem)
           End Get
       End Property
	''' <summary>
	''' objItem stays Nothing when the key is absent; a stored match keeps its own Item name.
	''' </summary>
	Public Sub Add(ByVal value As EasyItem)
           Dim objItem
		Try
               objItem = m_Items(LCase(value.Item))
		Catch ex As Exception
		End Try
		Try
			If IsNothing(objItem) Then
				m_Items.Add(value, LCase(value.Item), Nothing, Nothing)
			Else
				With CType(m_Items(value.Item), EasyItem)
					.Value = value.Value
					.Describe = value.Describe
                       .tag = value.tag
				End With
			End If
		Catch ex As Exception
		End Try
	End Sub
       Public Sub Clear()
           Do While m_Items.Count > 0
               m_Items.Remove(1)
           Loop

       End Sub

End Class
