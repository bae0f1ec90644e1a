' On close, releases the record lock held by an editable saved item, then stores the form size and
' Name column width for that item class.
Option Explicit On
Imports Easy.Win.EasyUser
Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

#Region "Members"

#End Region

    Private Sub BasicItemEditorForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Editable AndAlso ItemID > 0 Then
            ModMain.EasyUser.UnLockData(SQLTableName, CStr(ItemID))
        End If
        ' Saved as comma-separated width, height and Name column width, keyed per ItemClassID.
        ModMain.EasyUser.SaveLocalValue("Basic.BasicItemEditorForm-" & ItemClassID, _
               CStr(Me.Width) & "," & CStr(Me.Height) & "," & PropPage.TabPages(0).Tag.Cols("Name").Width)
    End Sub


End Class
