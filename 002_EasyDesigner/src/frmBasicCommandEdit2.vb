''' <summary>
''' Adds or edits one command of the basic-data class's data editor window (t_ItemCommand FForm 1)
''' in pForm.GridCommand2; its preview commands are named FCommandName & "_2" and appear on the
''' editor's second toolbar only. Otherwise the same dialog as frmBasicCommandEdit1.
''' </summary>
Public Class frmBasicCommandEdit2
    Inherits frmBasicCommandEdit1

    Public Sub New()
        MyBase.New()
        FormIndex = 1
    End Sub

End Class
