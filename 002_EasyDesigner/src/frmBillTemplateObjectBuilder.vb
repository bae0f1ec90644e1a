' Checks whether the linked designer page already has an EasyGrid writing to a given table.
Partial Public Class frmBillTemplateObjectBuilder
    Inherits System.Windows.Forms.Form

    Friend DesignForm As frmBillDesigner

    Public Function GridExists(ByVal TableName As String) As Boolean
        For Each ctr As Object In ModDesign.GetControls(Me.DesignForm.Page)
            If TypeOf ctr Is Easy.Win.EasyGrid Then
                ' Compared case-insensitively; if nothing matches, the function falls through and
                ' returns False.
                If LCase(ctr.UpdateTableName) = LCase(TableName) Then
                    Return True
                End If
            End If
        Next
    End Function

End Class
