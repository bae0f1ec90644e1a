Imports System.ComponentModel

''' <summary>
''' List box whose entries carry a value beside their text (as ComboBox does). SelectedRow is the
''' selected entry, with Text and Value.
''' </summary>
Public Class ListBox
    Inherits System.Windows.Forms.ListBox

    ''' <summary>
    ''' One entry: the text shown and the value kept with it.
    ''' </summary>
    Public Class ListItem
        Public Text As String
        Public Value As Object

        Public Sub New(ByVal Text As String, ByVal Value As Object)
            Me.Text = Text
            Me.Value = Value
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' Adds an entry. Given an entry of another list (such as its SelectedRow) a copy of it is
    ''' added; given a text without a value, the text is also the value.
    ''' </summary>
    Public Sub AddItem(ByVal Item As Object, Optional ByVal Value As Object = Nothing)
        Items.Add(MakeItem(Item, Value))
    End Sub

    Public Sub InsertItem(ByVal Index As Integer, ByVal Text As String, ByVal Value As Object)
        Items.Insert(Index, New ListItem(Text, Value))
    End Sub

    Public Sub RemoveItem(ByVal Index As Integer)
        Items.RemoveAt(Index)
    End Sub

    Public Sub Clear()
        Items.Clear()
    End Sub

    Private Shared Function MakeItem(ByVal Item As Object, ByVal Value As Object) As ListItem
        If TypeOf Item Is ListItem Then
            Return New ListItem(CType(Item, ListItem).Text, CType(Item, ListItem).Value)
        End If
        Dim s As String = CStr(EasyFC.IsNull(Item, ""))
        Return New ListItem(s, IIf(Value Is Nothing, s, Value))
    End Function

    <Browsable(False)> Public ReadOnly Property ItemCount() As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ''' <summary>
    ''' The text of the entry at this index.
    ''' </summary>
    Public Function Item(ByVal Index As Integer) As String
        Return Items(Index).ToString
    End Function

    Public Function ItemValue(ByVal Index As Integer) As Object
        If TypeOf Items(Index) Is ListItem Then Return CType(Items(Index), ListItem).Value
        Return Items(Index)
    End Function

    ''' <summary>
    ''' The index of the first entry with this value (compared as text); -1 when there is none.
    ''' </summary>
    Public Function FindValue(ByVal Value As Object) As Integer
        For i As Integer = 0 To Items.Count - 1
            If CStr(EasyFC.IsNull(ItemValue(i), "")) = CStr(EasyFC.IsNull(Value, "")) Then Return i
        Next
        Return -1
    End Function

    <Browsable(False), DefaultValue(GetType([Object]), Nothing)> Public Property SelectedRow() As ListItem
        Get
            Return TryCast(SelectedItem, ListItem)
        End Get
        Set(ByVal Value As ListItem)
            If Value Is Nothing Then SelectedIndex = -1 Else SelectedItem = Value
        End Set
    End Property

End Class
