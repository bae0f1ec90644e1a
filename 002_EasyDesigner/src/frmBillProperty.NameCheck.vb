' Reports whether a container under the given parent already uses a name, compared
' case-insensitively, other than the selected object itself. It walks Container.Controls and
' recurses into tab pages, group boxes, panels and both split panels; names of other controls are
' never compared. Option Strict Off lets it reach Name, TabPages and Panel1 through late binding.
Option Strict Off
Option Explicit On
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports System.Drawing.Printing
Imports System.Windows.Forms
Partial Public Class frmBillProperty
    Inherits System.Windows.Forms.Form
    Private Function ContainerNameExist(ByVal Container As Object, ByVal Name As String, ByVal SelObj As Object) As Boolean
        For Each a In Container.Controls
            If TypeOf (a) Is System.Windows.Forms.TabControl Then
                If LCase(a.Name) = LCase(Name) Then
                    ' A match on SelObj itself is skipped, so a control keeping its own name is
                    ' not a clash.
                    If Not a.Equals(SelObj) Then
                        Return True
                    End If
                End If
                ' Each tab page is compared by name and then searched, since it holds its own
                ' controls.
                For i As Integer = 0 To a.TabPages.Count - 1
                    If LCase(a.TabPages(i).Name) = LCase(Name) Then
                        If Not a.TabPages(i).Equals(SelObj) Then
                            Return True
                        End If
                    End If
                    If ContainerNameExist(a.TabPages(i), Name, SelObj) Then
                        Return True
                    End If
                Next
            ElseIf TypeOf (a) Is Easy.Win.Input.GroupBox OrElse TypeOf (a) Is Easy.Win.Input.Panel Then
                If LCase(a.Name) = LCase(Name) Then
                    If Not a.Equals(SelObj) Then
                        Return True
                    End If
                End If
                If ContainerNameExist(a, Name, SelObj) Then
                    Return True
                End If
            ElseIf TypeOf (a) Is Easy.Win.Input.SplitContainer Then
                ' The SplitContainer's own name is not compared; only its two panels are.
                If LCase(a.Panel1.Name) = LCase(Name) Then
                    If Not a.Panel1.Equals(SelObj) Then
                        Return True
                    End If
                End If
                If ContainerNameExist(a.Panel1, Name, SelObj) Then
                    Return True
                End If
                If LCase(a.Panel2.Name) = LCase(Name) Then
                    If Not a.Panel2.Equals(SelObj) Then
                        Return True
                    End If
                End If
                If ContainerNameExist(a.Panel2, Name, SelObj) Then
                    Return True
                End If
            End If
        Next
        ' An empty Controls collection returns False at once.
        Return False
    End Function
End Class
