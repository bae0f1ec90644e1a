Public Class ObjInfo
    Public obj As Object '对象
    Public parent As Object '对象的所在祖父 在窗体插入控件的时候使用
    Public objPropertyInfos As New Collection '对象的属性
End Class

Public Class objInfoCollection
    Inherits CollectionBase
    Public Sub Add(ByVal NewObjInfo As ObjInfo)
        List.Add(NewObjInfo)
    End Sub
    ''' <summary>
    ''' A bad index only shows a warning and removes nothing; callers get no exception.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        ' Check to see if there is an item at the supplied index.
        If index > Count - 1 Or index < 0 Then
            MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    ''' <summary>
    ''' Unlike Remove, no range check here, so a bad index throws.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As ObjInfo
        Get
            Return CType(List.Item(index), ObjInfo)
        End Get
    End Property
End Class
