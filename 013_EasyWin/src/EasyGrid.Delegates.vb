' Declares the signatures of the grid's event handler delegates, which all take the sender and
' either a grid-specific argument class or plain EventArgs, along with an enum that chooses which
' columns make up a where clause.
Partial Public Class EasyGrid : Inherits UserControl
    Public Delegate Sub RetrieveRowEndEventHandler(ByVal sender As Object, ByVal e As EasyGrid.RetrieveRowEventArgs)
    Public Delegate Sub RetrieveStartEventHandler(ByVal sender As Object, ByVal e As EasyGrid.RetrieveStartEventArgs)
    Public Delegate Sub SetupEditorEventHandler(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs)
    Public Delegate Sub ShowScrollTipEventHandler(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs)
    Public Delegate Sub UpdateEndEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub UpdateStartEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub ValidateEditEventHandler(ByVal sender As Object, ByVal e As EasyGrid.ValidateEditEventArgs)
    ''' <summary>
    ''' Each member has an explicit value of 0, 1 or 2, so code that stores or compares these as
    ''' integers keeps its meaning even if the members are reordered.
    ''' </summary>
    Public Enum WhereClauseEnum As Integer
        KeyColumns = 0
        KeyAndUpdateableColumns = 1
        KeyAndModifiedColumns = 2
    End Enum
End Class
