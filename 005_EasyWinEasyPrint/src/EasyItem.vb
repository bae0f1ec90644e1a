' Holds one named entry: a name fixed at construction plus a changeable Value, Describe text and
' an arbitrary tag object. Value and Describe default to empty strings and tag to Nothing, so an
' item can be built from its name alone.
Option Explicit On 

Public Class EasyItem
	Private m_Item As String
	Private m_Value As String
	Private m_Describe As String
       Private m_tag As Object
	Public Sub New(ByVal Item As String, Optional ByVal Value As String = "", Optional ByVal Describe As String = "", Optional ByVal tag As Object = Nothing)
		m_Item = Item
		m_Value = Value
		m_Describe = Describe
           m_tag = tag
	End Sub
	Public ReadOnly Property Item() As String
		Get
			Return m_Item
		End Get
	End Property
	Public Property Value() As String
		Get
			Return m_Value
		End Get
		Set(ByVal Value As String)
			m_Value = Value
		End Set
	End Property
       Public Property tag() As Object
           Get
               Return m_tag
           End Get
           Set(ByVal value As Object)
               m_tag = value
           End Set
       End Property
	Public Property Describe() As String
		Get
			Return m_Describe
		End Get
		Set(ByVal Value As String)
			m_Describe = Value
		End Set
	End Property
End Class
