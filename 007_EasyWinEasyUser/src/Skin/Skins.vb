Namespace Skin
    Public Class Skins
        Inherits CollectionBase

        ''' <summary>
        ''' The getter and setter use the shared ModSkin.Skin, not a field of this collection; each
        ''' assignment also raises the skin-changed event with the new value.
        ''' </summary>
        Public Property Skin() As Skin
            Get
                Skin = ModSkin.Skin
            End Get
            Set(ByVal Value As Skin)
                ModSkin.Skin = Value
                m_EventHandler.RaiseEventSkinChanged(Value)
            End Set
        End Property

        Public Sub New()

        End Sub

        Public Sub Add(ByVal NewStyle As Skin)
            ' The skin gets a back-reference to this collection before it is stored. Names are not
            ' checked for duplicates, so a second skin with the same name is unreachable through
            ' the name indexer.
            NewStyle.Skins = Me
            List.Add(NewStyle)
        End Sub

        Public Sub Remove(ByVal index As Integer)
            'If Index is greater than number of items in collection, then raise and error
            If index > Count - 1 Or index < 0 Then
                System.Windows.Forms.MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
            End If
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Skin
            Get
                Item = CType(List.Item(index), Skin)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Skin
            Get
                Dim Idx As Integer = IndexOf(name)
                ' An unknown name yields Nothing rather than an exception.
                If Idx = -1 Then Return Nothing
                Item = CType(List.Item(Idx), Skin)
            End Get
        End Property

        Public Function IndexOf(ByVal name As String) As Integer
            Dim Cnt As Integer

            For Cnt = 0 To List.Count - 1
                ' The comparison ignores case, so "Blue" matches "BLUE", and the first match in
                ' list order wins.
                If LCase(List(Cnt).Name) = LCase(name) Then
                    Return Cnt
                End If
            Next
            Return -1
        End Function
    End Class
End Namespace
