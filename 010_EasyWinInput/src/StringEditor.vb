' Lets a string property be edited in a modal dialog. EditValue copies the current value into the
' dialog's text box and shows the dialog centered on the screen. It returns the edited text on OK
' and the original value otherwise.
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ComponentModel.Design
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class StringEditor
    Inherits System.Drawing.Design.UITypeEditor
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim objUITypeEditor As FrmStringEditor = New FrmStringEditor()
        Dim stringValue As String = CStr(value)
        objUITypeEditor.TextBox1.Text = stringValue
        objUITypeEditor.StartPosition = FormStartPosition.CenterScreen
        ' Any result other than OK, such as closing the dialog, leaves stringValue as the incoming
        ' text, so the property keeps its value.
        If objUITypeEditor.ShowDialog() = DialogResult.OK Then
            stringValue = objUITypeEditor.TextBox1.Text
        End If
        ' The text is read before Dispose, and the dialog is disposed whether or not OK was
        ' pressed.
        objUITypeEditor.Dispose()
        Return stringValue
    End Function
    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' Modal makes the property grid show an ellipsis button that calls EditValue.
        Return UITypeEditorEditStyle.Modal
    End Function 'GetEditStyle
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class
