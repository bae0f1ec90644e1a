''' <summary>
''' Hosts DataWindow1 and, on load, fills it from TemplateID's template when one is set.
''' </summary>
Friend Class frmFixedPage

    Friend TemplateID As String

    Private Sub frmFixedPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If TemplateID <> "" Then
            Me.DataWindow1.LoadTemplate(TemplateID)
        End If
    End Sub
End Class
