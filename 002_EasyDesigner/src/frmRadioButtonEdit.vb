''' <summary>
''' Lets the user edit the items of an EasyRadioButton in a grid with Text, Value and Name columns.
''' On OK it compares the grid rows against obj.RadioButtons and sets Changed if anything differs.
''' obj must be assigned before the form loads, and OK only records in Changed whether the rows
''' differ.
''' </summary>
Public Class frmRadioButtonEdit
    Public obj As Win.Input.EasyRadioButton
    Public Changed As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Adds one grid row per radio button in list order, so grid row i lines up with
    ''' RadioButtons(i) for the comparison done on OK.
    ''' </summary>
    Private Sub frmBillRadioButtonEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer, ls_row As Integer
        For i = 0 To obj.RadioButtons.Count - 1
            ls_row = Grid1.Rows.Insert
            Grid1.Item(ls_row, "Text") = obj.RadioButtons(i).Text
            Grid1.Item(ls_row, "Value") = obj.RadioButtons(i).Value
            Grid1.Item(ls_row, "Name") = obj.RadioButtons(i).Name
        Next
    End Sub

    Private Sub btnAddCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCol.Click
        Grid1.Rows.Insert()
    End Sub

    Private Sub btnInsertCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertCol.Click
        Grid1.Rows.Insert(Grid1.Row)
    End Sub


    Private Sub btnDelCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelCol.Click
        Grid1.Rows.Delete(Grid1.Row)
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub



    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim i As Integer
        ' A group needs at least two buttons; with fewer rows the dialog stays open and Changed is
        ' left as it was.
        If Grid1.Rows.Count < 2 Then
            MsgBox("单选按钮组不能小于2个！", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        With obj
            ' A different row count is enough to mark a change, without comparing the items.
            If .RadioButtons.Count <> Grid1.Rows.Count Then
                Changed = True
            Else
                For i = 0 To Grid1.Rows.Count - 1
                    ' Only the grid Text is trimmed before comparing, so a grid Text of "A "
                    ' matches a button Text of "A", while trailing spaces in Value or Name count
                    ' as a change.
                    If .RadioButtons(i).Text <> Trim(Grid1.Item(i, "Text")) _
                        Or .RadioButtons(i).Value <> Grid1.Item(i, "Value") _
                        Or .RadioButtons(i).Name <> Grid1.Item(i, "Name") Then
                        Changed = True
                        Exit For
                    End If
                Next
            End If
        End With
        Me.Close()
    End Sub
End Class
