' Reads and writes named property values in PropGrid, matching names in column 2 and values in the
' PropValue column. It also blocks edits to node rows and ReadOnly rows, and toggles all tree
' nodes open or shut.
Option Strict Off
Option Explicit On
Imports C1.Win.C1Resizer
Imports Easy.DB
Imports Easy.WinControl
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class frmPrintProperty
    Inherits System.Windows.Forms.Form

    Public Sub SetPropertyToPropGrid(ByVal PropertyName As String, ByVal PropertyValue As String, Optional ByVal DoItemChange As Boolean = False)
        Dim I As Integer
        With PropGrid
            ' FindRow does a case-sensitive, whole-text search of column 2 from row 0; a match in
            ' row 0 is ignored here.
            I = PropGrid.FindRow(PropertyName, 0, 2, True, True, True)
            If I > 0 Then
                PropGrid(I, "PropValue") = PropertyValue
                If DoItemChange Then
                    ' Calling the AfterEdit handler directly gives a change made in code the same
                    ' handling as a user edit.
                    PropGrid_AfterEdit(PropGrid, New C1.Win.C1FlexGrid.RowColEventArgs(I, PropGrid.Cols("PropValue").Index))
                End If
            End If
        End With
    End Sub
    Public Function GetPropertyFromPropGrid(ByVal PropertyName As String)
        Dim I As Integer
        I = PropGrid.FindRow(PropertyName, 0, 2, True, True, True)
        If I >= 0 Then
            ' If no row matches, the result is never assigned, so Nothing is returned.
            GetPropertyFromPropGrid = PropGrid(I, "PropValue")
        End If
    End Function
    Private Sub PropGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.BeforeEdit
        With PropGrid
            If e.Col = 3 Then
                _BeforeEditValue = PropGrid(e.Row, e.Col)
                ' Node rows and rows whose PropEnum is ReadOnly cannot be edited.
                If PropGrid.Rows(e.Row).IsNode Then
                    e.Cancel = True
                End If
                If PropGrid(PropGrid.Row, "PropEnum") = "ReadOnly" Then
                    e.Cancel = True
                End If
            End If
        End With
    End Sub

    Private Sub frmPrintProperty_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Both modules drop their reference to this disposed form.
        ModPrintDesign.PropForm = Nothing
        ModDesign.PropForm = Nothing
    End Sub

    Private Sub btnExpandedAndCollapsedAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandedAndCollapsedAll.Click
        Dim nRow As Integer
        With PropGrid
            For nRow = 0 To PropGrid.Rows.Count - 1
                If PropGrid.Rows(nRow).IsNode Then
                    ' With an empty tag, every node collapses and the tag becomes Expanded, so the
                    ' next click expands.
                    If sender.tag = "Expanded" Then
                        PropGrid.Rows(nRow).Node.Expanded = True
                    Else
                        PropGrid.Rows(nRow).Node.Collapsed = True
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
