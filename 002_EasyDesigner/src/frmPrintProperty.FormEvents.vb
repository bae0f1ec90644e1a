' Handles the print-property window's events. It keeps the property grid's height tied to the
' splitter, sets the form's Tag while the form is active, and clears the chosen object's image
' after recording an undo step.
Partial Public Class frmPrintProperty
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

#End Region


    Private Sub Splitter1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        ' The grid ends where the splitter is dropped. For example, a drop at Y 300 with the grid
        ' top at 40 gives a height of 260.
        PropGrid.Height = e.Y - PropGrid.Top
    End Sub

    Private Sub frmPrintProperty_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Tag = "Actived"
    End Sub

    Private Sub frmPrintProperty_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Me.Tag = ""
    End Sub

    Private Sub cmdClearImage_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClearImage.Click
        Dim obj As Object
        ' The object comes from the combo's index into objs, but the undo step below is built from
        ' the page's current selection.
        obj = objs(Me.Combo_Obj.SelectedIndex)
        Dim e2 As Object() = GetSelObjs(DesignerForm.Page)
        ' The undo step is added before the image fields are cleared.
        AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(e2))


        obj.StoreFileData = Nothing
        obj.image = Nothing


        DesignerForm.Edited = True

    End Sub
End Class
