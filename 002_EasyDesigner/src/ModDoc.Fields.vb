Partial Module ModDoc

    ''' <summary>
    ''' The names of the text form fields of a Word document (field type 70), in document order; an
    ''' empty collection when there is no document.
    ''' </summary>
    Public Function GetDocControls(ByVal Doc As Object) As Collection
        Dim List As New Collection
        If Doc Is Nothing Then Return List
        Try
            For i As Integer = 1 To Doc.Fields.Count
                If CInt(Doc.Fields.Item(i).Type) = 70 Then List.Add(CStr(Doc.Fields.Item(i).FormField.Name))
            Next
        Catch ex As Exception
        End Try
        Return List
    End Function

End Module
