' Reads and writes values in the PropGrid "PropValue" column by property name, and controls
' editing and node expansion in that grid. A value set from code can also run the AfterEdit
' handling of a user edit, and disposal clears the PropForm references held by both design
' modules.
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Public Class frmBillProperty
    Inherits System.Windows.Forms.Form

    Public Sub SetPropertyToPropGrid(ByVal PropertyName As String, ByVal PropertyValue As String, Optional ByVal DoItemChange As Boolean = False)
        Dim i As Integer
        With PropGrid
            i = PropGrid.FindRow(PropertyName, 0, 2, True, True, True)
            ' Only a match at a row index above 0 is written, and a miss leaves the grid
            ' unchanged.
            If i > 0 Then
                PropGrid.Item(i, "PropValue") = PropertyValue
                If DoItemChange Then
                    ' Calling the AfterEdit handler directly processes the change as if the user
                    ' had typed it.
                    PropGrid_AfterEdit(PropGrid, New C1.Win.C1FlexGrid.RowColEventArgs(i, PropGrid.Cols("PropValue").Index))
                End If
            End If
        End With
    End Sub
    Public Function GetPropertyFromPropGrid _
    (ByVal PropertyName As String) As Object
        Dim oReturn As Object
        Dim RI As Integer
        RI = PropGrid.FindRow(PropertyName, 0, 2, True, True, True)
        If RI >= 0 Then
            Return PropGrid.Item(RI, "PropValue")
        End If
        ' Reached only when no row matches, so the caller gets Nothing.
        Return oReturn
    End Function


    Private Sub PropGrid_BeforeEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.BeforeEdit
        With PropGrid
            ' Only edits in column 3 save the cell's previous text to _BeforeEditValue, and edits
            ' on tree node rows are cancelled.
            If e.Col = 3 Then
                _BeforeEditValue = CStr(.Item(e.Row, e.Col))
                If .Rows(e.Row).IsNode Then e.Cancel = True
            End If
        End With
    End Sub
    Private Sub frmBillProperty_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ModBillDesign.PropForm = Nothing
        ModDesign.PropForm = Nothing
    End Sub
    Private Sub btnExpandedAndCollapsedAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandedAndCollapsedAll.Click
        Dim i As Integer
        With PropGrid
            For i = 0 To .Rows.Count - 1
                If .Rows(i).IsNode Then
                    ' The tag picks the action before it is flipped below. With tag "", the first
                    ' click collapses every node and sets "Expanded", so the next click expands
                    ' them.
                    If sender.tag = "Expanded" Then
                        .Rows(i).Node.Expanded = True
                    Else
                        .Rows(i).Node.Collapsed = True
                    End If


                End If
            Next
        End With
        If sender.tag = "" Then
            sender.tag = "Expanded"
        Else
            sender.tag = ""
        End If

    End Sub



End Class
