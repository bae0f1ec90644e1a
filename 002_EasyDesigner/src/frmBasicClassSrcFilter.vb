' Lets the user tick item classes in EasyGrid1, loaded through Cnn. The caller fills SrcFilter
' with quoted FItemClassID values separated by commas. Loading ticks those rows, and OK rebuilds
' SrcFilter from the ticked rows in the same format.
Imports Easy.Win.DB

Public Class frmBasicClassSrcFilter
    Inherits System.Windows.Forms.Form
    Friend SrcFilter As String

    Private Sub frmBasicClassFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve()

        If SrcFilter <> "" Then
            Dim i As Integer
            Dim Arr() As String
            Dim lngRowNo As Integer

            Arr = Split(SrcFilter, ",")
            For i = 0 To Arr.Length - 1
                ' Mid drops the first and last characters, so 'A01' becomes A01 before the match.
                lngRowNo = EasyGrid1.FindRow(Mid(Arr(i), 2, Len(Arr(i)) - 2), 0, "FItemClassID", False, True, True)
                If lngRowNo >= 0 Then
                    EasyGrid1.Item(lngRowNo, "FSelected", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1
                End If
            Next
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim lngRowNo As Integer

        SrcFilter = ""
        For lngRowNo = 0 To EasyGrid1.Rows.Count - 1
            If EasyGrid1.Item(lngRowNo, "FSelected", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1 Then
                ' Builds a list such as 'A01','B02', which the load handler can split back.
                SrcFilter = SrcFilter & IIf(SrcFilter = "", "", ",") & "'" & EasyGrid1.Item(lngRowNo, "FItemClassID", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "'"
            End If
        Next

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
