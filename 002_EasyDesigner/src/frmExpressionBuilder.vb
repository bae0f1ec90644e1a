''' <summary>
''' Builds the value expression of a print field: TextBox1 holds the expression, the list offers the
''' fields of the print page (DesignerPage), a double-click inserts one as [field].
''' </summary>
Public Class frmExpressionBuilder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DesignerPage and SelObj must be set before Load. SelObj is the object being edited and is
    ''' left out of the field list.
    ''' </summary>
    Public DesignerPage As Object
    Public SelObj As Object
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lstFields As System.Windows.Forms.ListBox

    Public Sub New()
        MyBase.New()
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.TextBox1.Multiline = True
        Me.TextBox1.ScrollBars = ScrollBars.Vertical
        Me.TextBox1.SetBounds(8, 8, 384, 90)
        Me.lstFields.SetBounds(8, 104, 384, 150)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.lstFields)
        ModDesign.AddDialogButtons(Me, "表达式", 400, 296).DialogResult = DialogResult.OK
    End Sub

    Private Sub frmExpressionBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a page the list stays empty, but an expression can still be typed by hand.
        If DesignerPage Is Nothing Then Exit Sub
        For Each o As Object In ModDesign.GetControls(DesignerPage)
            If o Is SelObj Then Continue For
            If TypeOf o Is Easy.Win.EasyGrid Then
                ' o is late-bound here. A grid adds every column that has a non-empty FieldName,
                ' with no check for duplicates.
                For i As Integer = 0 To o.Cols.Count - 1
                    If o.Cols(i).FieldName <> "" Then lstFields.Items.Add(o.Cols(i).FieldName)
                Next
            Else
                Dim Found As Boolean
                ' Any other control adds its DB_FieldName when that property exists and is
                ' non-empty, and each name is added only once.
                Dim f As Object = ModDesign.GetPropertyValue(o, "DB_FieldName", Found)
                If Found AndAlso f & "" <> "" AndAlso Not lstFields.Items.Contains(f) Then lstFields.Items.Add(f)
            End If
        Next
    End Sub

    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.DoubleClick
        If lstFields.SelectedItem Is Nothing Then Exit Sub
        ' SelectedText replaces the current selection, or inserts at the caret if nothing is
        ' selected, so picking FQty inserts [FQty] there.
        TextBox1.SelectedText = "[" & lstFields.SelectedItem & "]"
        TextBox1.Focus()
    End Sub

End Class
