''' <summary>
''' Process pairs a name and description with its own objInfoCollection, and ProcessCollection
''' stores Process items in a typed list built on CollectionBase.
''' </summary>
Public Class Process
    Public ProcessName As String
    Public ProcessDescription As String
    Public ProcessObjInfos As New objInfoCollection
End Class

Public Class ProcessCollection
    Inherits CollectionBase
    Public Sub Add(ByVal NewProcess As Process)
        List.Add(NewProcess)
    End Sub
    Public Sub Remove(ByVal index As Integer)
        ' Check to see if there is an item at the supplied index.
        If index > Count - 1 Or index < 0 Then
            ' An out-of-range index only shows a message box, so nothing is removed and no
            ' exception reaches the caller; with three items, index 3 is rejected.
            MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Process
        Get
            ' Unlike Remove, this getter does not check the index, so a bad index makes List.Item
            ' throw.
            Return CType(List.Item(index), Process)
        End Get
    End Property
End Class
